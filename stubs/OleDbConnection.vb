' Stands in for System.Data.OleDb.OleDbConnection (Microsoft's Access and SQL Server OLE DB providers, not usable
' under Mono): hands on to a SQLite file through Mono.Data.Sqlite. "Provider=Microsoft.ACE...;Data Source=<file>.mdb"
' is the SQLite file at that path; "Provider=MSOLEDBSQL;Data Source=<server>;Initial Catalog=<db>" is the SQLite
' file <db> in the folder <server>. A connection to the server's "master" (an empty in-memory database) answers the
' server statements of the SQL-library mode (see ServerStatement).
Public Class OleDbConnection
    Implements IDisposable
    Friend ReadOnly Inner As SqliteConnection
    Friend ReadOnly ServerFolder As String
    Public Property ConnectionString As String

    Public Sub New(ByVal connectionString As String)
        Me.ConnectionString = connectionString
        Dim Keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Part As String In connectionString.Split(";"c)
            Dim i As Integer = Part.IndexOf("="c)
            If i > 0 Then Keys(Part.Substring(0, i).Trim()) = Part.Substring(i + 1).Trim()
        Next
        Dim File As String = If(Keys.ContainsKey("Data Source"), Keys("Data Source"), "")
        If Keys.ContainsKey("Initial Catalog") Then
            ServerFolder = File
            File = If(Keys("Initial Catalog").Equals("master", StringComparison.OrdinalIgnoreCase), ":memory:", DatabaseFile(Keys("Initial Catalog")))
        End If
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

    Private Function DatabaseFile(ByVal Name As String) As String
        Return IO.Path.Combine(ServerFolder.Replace("\"c, "/"c), Name)
    End Function

    ''' <summary>
    ''' The SQLite text for a SQL Server statement: CREATE DATABASE [x], DROP DATABASE [x] and ALTER DATABASE [x]
    ''' MODIFY NAME = [y] make, delete and rename the file x in the server's folder; sys.databases lists the files
    ''' there, sys.tables the tables of this database; SELECT * INTO [t] FROM [db].dbo.[s] WHERE 1=0 makes table t
    ''' as table s of database db is defined. Other text is left as it is.
    ''' </summary>
    Friend Function ServerStatement(ByVal Sql As String) As String
        Dim Names As Match = Regex.Match(Sql, "^\s*(CREATE|DROP|ALTER) DATABASE \[([^\]]+)\](?: MODIFY NAME\s*=\s*\[([^\]]+)\])?\s*;?\s*$", RegexOptions.IgnoreCase)
        If Names.Success Then
            Dim Name As String = DatabaseFile(Names.Groups(2).Value)
            If IO.File.Exists(Name) = (Names.Groups(1).Value.ToUpper = "CREATE") Then Throw New OleDbException("Database '" & Names.Groups(2).Value & If(IO.File.Exists(Name), "' already exists.", "' does not exist."), Nothing)
            Select Case Names.Groups(1).Value.ToUpper
                Case "CREATE" : IO.File.Create(Name).Dispose()
                Case "DROP" : IO.File.Delete(Name)
                Case Else : IO.File.Move(Name, DatabaseFile(Names.Groups(3).Value))
            End Select
            Return "Select 0"
        End If
        Names = Regex.Match(Sql, "^\s*SELECT \* INTO \[([^\]]+)\] FROM \[([^\]]+)\]\.dbo\.\[([^\]]+)\] WHERE 1\s*=\s*0\s*$", RegexOptions.IgnoreCase)
        If Names.Success Then
            Using Source As New OleDbConnection("Provider=MSOLEDBSQL;Data Source=" & ServerFolder & ";Initial Catalog=" & Names.Groups(2).Value)
                Source.Open()
                Dim Cmd As New OleDbCommand("Select sql From sqlite_master Where type='table' And name=?", Source)
                Cmd.Parameters.Add(New OleDbParameter("name", Names.Groups(3).Value))
                Return Regex.Replace("" & Cmd.ExecuteScalar(), "^CREATE TABLE\s+(\[[^\]]+\]|""[^""]+""|\S+)", "CREATE TABLE [" & Names.Groups(1).Value & "]", RegexOptions.IgnoreCase)
            End Using
        End If
        If Sql.Contains("sys.databases") Then
            Sql = Sql.Replace("sys.databases", "(Select '' As name Where 0" & String.Concat(IO.Directory.GetFiles(ServerFolder.Replace("\"c, "/"c)).Select(Function(f) " Union All Select '" & IO.Path.GetFileName(f).Replace("'", "''") & "'")) & ")")
        End If
        Return Sql.Replace("sys.tables", "(Select name From sqlite_master Where type='table' And name Not Like 'sqlite%')")
    End Function
End Class
