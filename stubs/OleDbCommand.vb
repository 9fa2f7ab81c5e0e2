' Stands in for System.Data.OleDb.OleDbCommand: runs its SQL on SQLite (see OleDbConnection); the "?" parameters
' are bound in order.
Public Class OleDbCommand
    Implements IDisposable
    Public Property CommandText As String
    Public Property Connection As OleDbConnection
    Public Property Transaction As OleDbTransaction
    Public ReadOnly Property Parameters As New OleDbParameterCollection

    Public Sub New()
    End Sub

    Public Sub New(ByVal cmdText As String, Optional ByVal connection As OleDbConnection = Nothing, Optional ByVal transaction As OleDbTransaction = Nothing)
        CommandText = cmdText
        Me.Connection = connection
        Me.Transaction = transaction
    End Sub

    ' Runs the work on a SQLite command made from this one, and frees its statement after.
    Friend Function Run(Of T)(ByVal work As Func(Of SqliteCommand, T)) As T
        Using Cmd As New SqliteCommand(CommandText, Connection.Inner)
            If Transaction IsNot Nothing Then Cmd.Transaction = Transaction.Inner
            For Each P As OleDbParameter In Parameters
                Cmd.Parameters.Add(New SqliteParameter() With {.Value = P.Value})
            Next
            Return OleDbException.Wrap(Function() work(Cmd))
        End Using
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return Run(Function(c) c.ExecuteNonQuery())
    End Function

    Public Function ExecuteScalar() As Object
        Return Run(Function(c) c.ExecuteScalar())
    End Function

    ' The rows are read at once, so no SQLite statement stays open and locks the file (callers need not close it).
    Public Function ExecuteReader() As OleDbDataReader
        Dim Table As New DataTable()
        Call New OleDbDataAdapter(Me).Fill(Table)
        Return New OleDbDataReader(Table)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
