' Stands in for System.Data.OleDb.OleDbConnection (Microsoft's Access and SQL Server OLE DB providers, not usable
' under Mono): hands on to a SQLite file through Mono.Data.Sqlite. "Provider=Microsoft.ACE...;Data Source=<file>.mdb"
' is the SQLite file at that path; "Provider=MSOLEDBSQL;Data Source=<server>;Initial Catalog=<db>" is the SQLite
' file <db> in the folder <server>.
Public Class OleDbConnection
    Implements IDisposable
    Friend ReadOnly Inner As SqliteConnection
    Public Property ConnectionString As String

    Public Sub New(ByVal connectionString As String)
        Me.ConnectionString = connectionString
        Dim Keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Part As String In connectionString.Split(";"c)
            Dim i As Integer = Part.IndexOf("="c)
            If i > 0 Then Keys(Part.Substring(0, i).Trim()) = Part.Substring(i + 1).Trim()
        Next
        Dim File As String = If(Keys.ContainsKey("Data Source"), Keys("Data Source"), "")
        If Keys.ContainsKey("Initial Catalog") Then File = IO.Path.Combine(File, Keys("Initial Catalog"))
        ' SQLite opens the file natively, so MONO_IOMAP does not mend a Windows path here; like Access it never
        ' creates a missing database.
        Inner = New SqliteConnection("Data Source=" & File.Replace("\"c, "/"c) & ";FailIfMissing=True")
    End Sub

    Public ReadOnly Property State As ConnectionState
        Get
            Return Inner.State
        End Get
    End Property

    Public Sub Open()
        Try
            Inner.Open()
        Catch ex As Exception When Not TypeOf ex Is InvalidOperationException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Sub

    Public Sub Close()
        Inner.Close()
    End Sub

    Public Function BeginTransaction() As OleDbTransaction
        Return New OleDbTransaction(OleDbException.Wrap(Function() Inner.BeginTransaction()))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Inner.Dispose()
    End Sub
End Class
