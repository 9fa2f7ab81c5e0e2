' Stands in for System.Data.OleDb.OleDbException: a SQLite error (see OleDbConnection).
Public Class OleDbException
    Inherits Common.DbException

    ''' <summary>
    ''' The real OleDbException has no public constructor.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

    Friend Shared Function Wrap(Of T)(ByVal work As Func(Of T)) As T
        Try
            Return work()
        Catch ex As SqliteException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Function
End Class
