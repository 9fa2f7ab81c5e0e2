' Stands in for System.Data.OleDb.OleDbTransaction: a SQLite transaction (see OleDbConnection).
Public Class OleDbTransaction
    Implements IDisposable
    Friend ReadOnly Inner As SqliteTransaction

    Friend Sub New(ByVal inner As SqliteTransaction)
        Me.Inner = inner
    End Sub

    Public Sub Commit()
        OleDbException.Wrap(Function()
                                Inner.Commit()
                                Return 0
                            End Function)
    End Sub

    Public Sub Rollback()
        Inner.Rollback()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Inner.Dispose()
    End Sub
End Class
