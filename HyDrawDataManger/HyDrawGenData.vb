''' <summary>
''' The main HyDraw database (HyDrawGenData.mdb in CUtility.DataPath): the libraries catalogue and
''' the applications (symbol types).
''' </summary>
Public Class HyDrawGenData
    Inherits CDataManger

    Private Const DataBaseName As String = "HyDrawGenData"

    ''' <param name="DataFolder">Folder of HyDrawGenData.mdb; empty for CUtility.DataPath</param>
    Public Sub New(Optional ByVal DataFolder As String = "", Optional ByVal HydrawUtility As Object = Nothing, Optional ByVal showMsg As Short = 0)
        If DataFolder.Trim = String.Empty Then DataFolder = New HyDrawLibraryManager_Utility.CUtility().DataPath
        OpenConnection(DataFolder & "\" & DataBaseName & ".mdb", DataBaseName, HydrawUtility)
    End Sub

    ''' <summary>The name of the main database, the schema source of a new SQL library.</summary>
    Public Function GetDataBaseName() As String
        Return DataBaseName
    End Function

    Public Function GetApplicationName(ByVal ApplicationID As Integer) As String
        Return "" & GetScalar("Select ApplicationName From Applications Where ApplicationID=?", ApplicationID)
    End Function

    ''' <summary>The ID of an application (symbol type); 0 when unknown.</summary>
    Public Function GetApplicationID(ByVal ApplicationName As String) As Integer
        Return CInt(GetScalar("Select ApplicationID From Applications Where ApplicationName=?", ApplicationName))
    End Function

    ''' <summary>The library marked as default; empty when none is.</summary>
    Public Function GetDefaultLibrary() As String
        Return "" & GetScalar("Select LibraryName From Libraries Where IsDefault<>0")
    End Function

    ''' <summary>Marks (1) or unmarks (0) a library as the default one.</summary>
    Public Function SetDefaultLibrary(ByVal LibraryName As String, ByVal IsDefault As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Libraries Set IsDefault=? Where LibraryName=?", IsDefault <> 0, LibraryName)
    End Function

    ''' <summary>Library names are unique regardless of case (they name folders and files).</summary>
    Public Function isLibraryExist(ByVal LibraryName As String) As Boolean
        Return CInt(GetScalar("Select Count(*) From Libraries Where LibraryName=?", LibraryName)) > 0
    End Function

    Public Function AddLibrary(ByVal LibraryName As String, ByVal DatabaseName As String, ByVal LibraryPath As String, ByVal IsUserData As Integer, ByVal IsSubSystem As Integer, ByVal BaseLibraryID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Insert Into Libraries (LibraryName,DatabaseName,LibraryPath,IsUserData,IsSubSystem,BaseLibraryID) Values(?,?,?,?,?,?)",
                                                LibraryName, DatabaseName, LibraryPath, IsUserData <> 0, IsSubSystem <> 0, BaseLibraryID)
    End Function

    Public Function UpdateLibrary(ByVal OldLibraryName As String, ByVal NewLibraryName As String, ByVal DatabaseName As String, ByVal LibraryPath As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Libraries Set LibraryName=?,DatabaseName=?,LibraryPath=? Where LibraryName=?",
                                                NewLibraryName, DatabaseName, LibraryPath, OldLibraryName)
    End Function

    Public Function DeleteLibrary(ByVal LibraryName As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From Libraries Where LibraryName=?", LibraryName)
    End Function

    ''' <summary>The catalogue, in the order the libraries were added.</summary>
    Public Function GetLibraries() As DataTable
        Return FillDataTable("Select LibraryID,LibraryName,DatabaseName,LibraryPath,IsUserData,IsSubSystem,BaseLibraryID,IsDefault From Libraries Order By LibraryID", "Libraries")
    End Function

#Region " SQL library "
    ' The SQL-library mode (CUtility.UseSQLLibrary) keeps each library in a database of the
    ' server (named after the library) instead of a file. A new library's database gets the
    ' tables of the main database, which on the server holds the library tables with the
    ' catalogue.

    Public Function CreateNewSQLDatabase(ByVal DatabaseName As String) As Boolean
        Return ExecuteOnServer("master", "CREATE DATABASE [" & DatabaseName & "]")
    End Function

    ''' <summary>Gives the database the (empty) tables of the source database, by default of the server's SymbolLibraryTemplate.</summary>
    Public Function CopyParentSchema(ByVal DatabaseName As String, ByVal SourceDatabaseName As String) As Boolean
        If String.IsNullOrEmpty(SourceDatabaseName) Then SourceDatabaseName = "SymbolLibraryTemplate"
        Dim oTables As New DataTable
        Try
            Using oSource As New OleDbConnection(ServerConnectionString(SourceDatabaseName))
                oSource.Open()
                Call New OleDbDataAdapter("Select name From sys.tables", oSource).Fill(oTables)
            End Using
        Catch ex As OleDbException
            Return False
        End Try
        For Each oRow As DataRow In oTables.Rows
            ExecuteOnServer(DatabaseName, "SELECT * INTO [" & oRow("name") & "] FROM [" & SourceDatabaseName & "].dbo.[" & oRow("name") & "] WHERE 1=0")
        Next
        Return True
    End Function

    Public Function RenameDatabase(ByVal OldDatabaseName As String, ByVal NewDatabaseName As String) As Boolean
        Return ExecuteOnServer("master", "ALTER DATABASE [" & OldDatabaseName & "] MODIFY NAME = [" & NewDatabaseName & "]")
    End Function

    Public Function DeleteDatabase(ByVal DatabaseName As String) As Boolean
        Return ExecuteOnServer("master", "DROP DATABASE [" & DatabaseName & "]")
    End Function

    ''' <summary>This connection's server with another database (master for the server's own statements).</summary>
    Private Function ServerConnectionString(ByVal Catalog As String) As String
        Return oConn.ConnectionString.Replace("Initial Catalog=" & DataBaseName & ";", "Initial Catalog=" & Catalog & ";")
    End Function

    ''' <summary>Runs a statement on a database of the server; when the server refuses it, its error is raised for the caller to show.</summary>
    Private Function ExecuteOnServer(ByVal Catalog As String, ByVal sqlText As String) As Boolean
        Using oServer As New OleDbConnection(ServerConnectionString(Catalog))
            oServer.Open()
            Call New OleDbCommand(sqlText, oServer).ExecuteNonQuery()
        End Using
        Return True
    End Function
#End Region

End Class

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

    ''' <summary>Runs the statement in a transaction, rolled back when it fails; False then.</summary>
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
