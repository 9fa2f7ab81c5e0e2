' Stands in for System.Data.OleDb.OleDbDataReader: reads the rows the command fetched from SQLite (see OleDbCommand).
Public Class OleDbDataReader
    Implements IDisposable
    ''' <summary>
    ''' Unlike the real reader, this one walks rows already fetched, so it never keeps the
    ''' connection busy.
    ''' </summary>
    Private ReadOnly Rows As DataTableReader

    Friend Sub New(ByVal table As DataTable)
        Rows = table.CreateDataReader()
    End Sub

    Public ReadOnly Property HasRows As Boolean
        Get
            Return Rows.HasRows
        End Get
    End Property

    Public ReadOnly Property FieldCount As Integer
        Get
            Return Rows.FieldCount
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return Rows(i)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return Rows(name)
        End Get
    End Property

    Public Function Read() As Boolean
        Return Rows.Read()
    End Function

    Public Function GetValue(ByVal i As Integer) As Object
        Return Rows.GetValue(i)
    End Function

    Public Function GetName(ByVal i As Integer) As String
        Return Rows.GetName(i)
    End Function

    Public Function IsDBNull(ByVal i As Integer) As Boolean
        Return Rows.IsDBNull(i)
    End Function

    Public Sub Close()
        Rows.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Rows.Close()
    End Sub
End Class
