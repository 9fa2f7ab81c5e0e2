''' <summary>
''' What the data classes share: one connection per instance (public oConn, whose State callers
''' check), Dispose, and commands that take their values as parameters ("?").
''' </summary>
Public MustInherit Class CDataManger
    Implements IDisposable
    'Make the connection global for this class
    '-----------------------------------------
    Public oConn As OleDbConnection
    Private disposedValue As Boolean = False ' To detect redundant calls

    ''' <summary>
    ''' Opens the Access file DataSource, or in SQL-library mode the database SQLDB of the
    ''' server. A failed open is not raised: oConn then stays closed, which callers check.
    ''' </summary>
    Protected Sub OpenConnection(ByVal DataSource As String, ByVal SQLDB As String, ByVal HydrawUtility As Object)
        Dim strConn As String
        If HydrawUtility Is Nothing Then HydrawUtility = New HyDrawLibraryManager_Utility.CUtility
        If Not HydrawUtility.UseSQLLibrary Then
            strConn = "Provider=Microsoft.ACE.OLEDB.16.0;OLE DB Services = -4; Data Source=" & DataSource
        Else
            strConn = "Provider=MSOLEDBSQL;Data Source=" & HydrawUtility.SQLServerName & ";Initial Catalog=" & SQLDB & ";"
        End If
        oConn = New OleDbConnection(strConn)
        Try
            oConn.Open()
        Catch ex As Exception
        End Try
    End Sub

#Region " Dispose "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue AndAlso disposing Then
            Try
                oConn.Close()
            Catch Err As Exception
            Finally
                oConn = Nothing
            End Try
        End If
        Me.disposedValue = True
    End Sub
#End Region

    Private Function NewCommand(ByVal sqlText As String, ByVal Values() As Object) As OleDbCommand
        Dim oCmd As New OleDbCommand(sqlText, oConn)
        For Each Value As Object In Values
            oCmd.Parameters.Add(New OleDbParameter("?", Value))
        Next
        Return oCmd
    End Function

    ''' <summary>The rows of a select; Nothing when the database refuses it.</summary>
    Protected Function FillDataTable(ByVal sqlSelect As String, ByVal TableName As String, ByVal ParamArray Values() As Object) As DataTable
        Dim oTable As New DataTable(TableName)
        Try
            Using oAdapter As New OleDbDataAdapter(NewCommand(sqlSelect, Values))
                oAdapter.Fill(oTable)
            End Using
            Return oTable
        Catch ex As OleDbException
            Return Nothing
        End Try
    End Function

    ''' <summary>The first value of a select, or Nothing when there is no row.</summary>
    Protected Function GetScalar(ByVal sqlSelect As String, ByVal ParamArray Values() As Object) As Object
        Dim oValue As Object = NewCommand(sqlSelect, Values).ExecuteScalar()
        If IsDBNull(oValue) Then Return Nothing
        Return oValue
    End Function

    ''' <summary>Runs each statement in one transaction; all are rolled back when one fails.</summary>
    Protected Function TransactedCommandExicuteNonQuery(ByVal sqlCommandText As String, ByVal ParamArray Values() As Object) As Boolean
        Dim oTrans As OleDbTransaction = oConn.BeginTransaction
        Try
            Dim oCmd As OleDbCommand = NewCommand(sqlCommandText, Values)
            oCmd.Transaction = oTrans
            oCmd.ExecuteNonQuery()
            oTrans.Commit()
            Return True
        Catch ex As OleDbException
            oTrans.Rollback()
            Return False
        Finally
            oTrans.Dispose()
        End Try
    End Function

    ''' <summary>The bare drawing name of a symbol given by name or by the path of one of its files.</summary>
    Protected Shared Function GetDrawingName(ByVal Symbol As String) As String
        Dim sName As String = Path.GetFileName(Symbol.Replace("\"c, Path.DirectorySeparatorChar))
        Select Case Path.GetExtension(sName).ToLower
            Case ".gif", ".dwg", ".vss"
                Return Path.GetFileNameWithoutExtension(sName)
        End Select
        Return sName
    End Function
End Class
