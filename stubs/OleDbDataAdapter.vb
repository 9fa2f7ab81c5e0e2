' Stands in for System.Data.OleDb.OleDbDataAdapter: fills from SQLite (see OleDbConnection).
Public Class OleDbDataAdapter
    Implements IDisposable
    ''' <summary>
    ''' Dispose does nothing here; the real adapter, a Component, also raises its Disposed event.
    ''' </summary>
    Public Property SelectCommand As OleDbCommand

    Public Sub New(ByVal selectCommand As OleDbCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
        SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
    End Sub

    Public Function Fill(ByVal dataTable As DataTable) As Integer
        Return SelectCommand.Run(Function(c) New SqliteDataAdapter(c).Fill(dataTable))
    End Function

    Public Function Fill(ByVal dataSet As DataSet, Optional ByVal srcTable As String = "Table") As Integer
        Return SelectCommand.Run(Function(c) New SqliteDataAdapter(c).Fill(dataSet, srcTable))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
