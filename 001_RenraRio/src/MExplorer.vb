''' <summary>
''' The library manager program: its start, the library catalogue and utility it shares with its
''' windows, and the look-ups from a library name to its files.
''' </summary>
Public Module MExplorer

    Public myLibrary As CLibraryList
    Public oUtility As HyDrawLibraryManager_Utility.CUtility
    Public showmsg As Integer

    ''' <summary>
    ''' Command line: [EditSymbols [SelectedLibrary [IsSubSystem]]], default False "" False.
    ''' </summary>
    <STAThread>
    Public Sub Main(ByVal Args() As String)
        Application.EnableVisualStyles()
        Dim oResManager As New VestLocalization.ResManager
        ComponentLibraryManager.SetResourceManager(oResManager)
        Dim bEditSymbols As Boolean = Args.Length > 0 AndAlso CBool(Args(0))
        Dim sSelectedLibrary As String = If(Args.Length > 1, Args(1), String.Empty)
        Dim bIsSubSystem As Boolean = Args.Length > 2 AndAlso CBool(Args(2))
        ' Shown as the host's dialog: under Mono, Application.Run would keep running after the window
        ' closes, since the model editor's DoEvents, disposed after the window, takes its quit message.
        Call New ComponentLibraryManager(bEditSymbols, sSelectedLibrary, bIsSubSystem).ShowDialog()
    End Sub

    ''' <summary>The full path of the library's database file.</summary>
    Public Function GetDataBasePathByLibraryName(ByVal LibraryName As String) As String
        Return myLibrary.GetDatatPathByLibraryID(myLibrary.GetLibraryIDByName(LibraryName))
    End Function

    ''' <summary>Returns the file name of the library's database and gives its full path in DatabasePath.</summary>
    Public Function GetDatabaseNamebyLibraryName(ByVal LibraryName As String, ByRef DataType As String, ByRef DatabasePath As String) As String
        DatabasePath = GetDataBasePathByLibraryName(LibraryName)
        Return oUtility.GetFileName(DatabasePath)
    End Function

    ''' <summary>The folder of the library's symbol files (its gif, dwg and vss folders); a library with a parent uses the parent's.</summary>
    Public Function GetSymbolLibraryPathByLibraryName(ByVal LibraryName As String) As String
        Return oUtility.SymbolLibraryPath & "\" & myLibrary.GetLibraryPathByLibraryID(myLibrary.GetLibraryIDByName(LibraryName)) & "\Symbols"
    End Function

    ''' <summary>The drawing names of all symbols of the library.</summary>
    Public Function GetSymbolDrawingNames(ByVal LibraryName As String) As Collection
        Dim oNames As New Collection
        Dim oLibData As New LibrariesData(GetDataBasePathByLibraryName(LibraryName), String.Empty, Nothing, 0)
        For Each oRow As DataRow In oLibData.GetAllSymbols().Rows
            If Not oNames.Contains(CStr(oRow("DrawingName"))) Then oNames.Add(CStr(oRow("DrawingName")), CStr(oRow("DrawingName")))
        Next
        oLibData.Dispose()
        Return oNames
    End Function

    ''' <summary>False for the characters Windows does not allow in folder names.</summary>
    Public Function IsValidCharaterForFolderName(ByVal Character As Char) As Boolean
        Return "\/:*?""<>|".IndexOf(Character) < 0
    End Function

End Module
