''' <summary>
''' The SQL-library mode (UseSQLLibrary) on the SQL Server stand-in: the server is a temporary
''' folder, each database a file in it; the user and password are stored as the code's own
''' EncryptText makes them.
''' </summary>
Public Class SQLLibraryTest
    Implements IDisposable

    ''' <summary>
    ''' A fresh temp folder for each test instance serves as the server name, so tests never share
    ''' databases.
    ''' </summary>
    Private ReadOnly Server As String = Path.Combine(Path.GetTempPath(), "SQLServer" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The module is found by name in the assembly that holds GeometryData, because the test
    ''' reaches its members only by reflection.
    ''' </summary>
    Private Shared ReadOnly Geometry As Type = GetType(AG.GeometryData).Assembly.GetType("HyDrawLibraryManager_AddGeometry.MAddGeometry")
    ''' <summary>
    ''' Texts of the message boxes that the timer closed, in the order they appeared.
    ''' </summary>
    Private ReadOnly Shown As New List(Of String)
    ''' <summary>
    ''' Polls every 50 ms for message boxes; WithEvents lets oBoxes_Tick handle its Tick.
    ''' </summary>
    Private WithEvents oBoxes As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(Server)
        ' The database is stored as a file without an extension, named GeometryData;
        ' AMissingGeometryDatabaseIsReportedOnce deletes this same file.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GeometryData.mdb"), Path.Combine(Server, "GeometryData"))
        ' SetEncryptor must run before EncryptText, which then encrypts "sa" for both the user and
        ' the password settings.
        Call Geometry.GetMethod("SetEncryptor", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, Nothing)
        Dim sSecret As String = Geometry.GetMethod("EncryptText", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {"sa"})
        With HyDrawLibraryManager_Utility.My.MySettings.Default
            .UseSQLLibrary = True
            .SQLServerName = Server
            .SQLUserName = sSecret
            .SQLPassword = sSecret
        End With
        ' Cached state is cleared after the settings change, so the next connection reads the new
        ' values.
        ResetGeometry()
        ResMan()
        ' Polling starts only once the settings are in place.
        oBoxes.Start()
    End Sub

    ''' <summary>The geometry part reads the settings afresh and has reported nothing yet.</summary>
    Private Shared Sub ResetGeometry()
        ' Clearing outility forces the utility to be built again from the settings. Resetting
        ' ConnErrorMsgShown lets the once-only connection report show again.
        Geometry.GetField("outility").SetValue(Nothing, Nothing)
        Geometry.GetField("ConnErrorMsgShown").SetValue(Nothing, False)
        GetType(AG.GeometryData).GetField("PrevLibName", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, String.Empty)
    End Sub

    ''' <summary>
    ''' The timer stops first so no Tick runs during teardown. Server mode is switched off and the
    ''' cache cleared before the folder is deleted, because the settings are shared and would
    ''' otherwise carry server mode into other tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        oBoxes.Dispose()
        HyDrawLibraryManager_Utility.My.MySettings.Default.UseSQLLibrary = False
        ResetGeometry()
        Directory.Delete(Server, True)
    End Sub

    ''' <summary>Notes and closes every message box that shows.</summary>
    Private Sub oBoxes_Tick(sender As Object, e As EventArgs) Handles oBoxes.Tick
        ' ToArray takes a snapshot, because closing a box changes Application.OpenForms while it
        ' is being enumerated.
        For Each oBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm").ToArray()
            Shown.Add(oBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oBox))
            oBox.Close()
        Next
    End Sub

    <Fact>
    Public Sub TheCADFileCatalogueTakesFilesOnTheServer()
        Dim sRoot As String = Path.Combine(Server, "Files")
        Directory.CreateDirectory(Path.Combine(sRoot, "Pumps"))
        ' The CAD file sits in a Pumps subfolder under Files on the server folder.
        File.WriteAllText(Path.Combine(sRoot, "Pumps", "Pump1.ipt"), "CAD")
        Using oData As New AG.GeometryData()
            Assert.Equal(ConnectionState.Open, oData.oConn.State)
            ' The connection must open, and the Pumps category must exist before the add dialog's
            ' category box names it.
            oData.InsertCategory("Pumps")
        End Using
        Using oForm = AddGeometryUI.Shown(New AG.fManageCADFiles)
            WhenShown("AddGeometryForm", Sub(oAdd)
                                             F(oAdd, "DocumentOnLAN").Checked = True
                                             F(oAdd, "txtFolderPath").Text = sRoot
                                             Dim oTree As TreeView = F(oAdd, "trvSubFolder")
                                             oTree.SelectedNode = oTree.Nodes(Path.Combine(sRoot, "Pumps"))
                                             F(oAdd, "cbIncludeSubFolders").Checked = True
                                             ' The box ends unticked, so only the files directly
                                             ' in Pumps are offered.
                                             F(oAdd, "cbIncludeSubFolders").Checked = False
                                             F(oAdd, "butSelectAll").PerformClick()
                                             F(oAdd, "cmbCategory").Text = "Pumps"
                                             F(oAdd, "butOK").PerformClick()
                                         End Sub)
            F(oForm, "tbsAddDoc").PerformClick()
            CheckDialogs()
            ' The added file appears as the first row of the search results.
            Assert.Equal("Pump1.ipt", CType(F(oForm, "DGVSearchResults"), DataGridView).Rows(0).Cells("FileName").Value)
        End Using
        ' The stored row ties Pump1.ipt to the Pumps subfolder.
        Assert.Equal("Pumps", Scalar("Select FolderName From CADFiles c, SubFolders s Where c.SubFolderID = s.SubFolderID And FileName = 'Pump1.ipt'"))
        Assert.Empty(Shown)
    End Sub

    <Fact>
    Public Sub AMissingGeometryDatabaseIsReportedOnce()
        File.Delete(Path.Combine(Server, "GeometryData"))
        Using oForm = AddGeometryUI.Shown(New AG.fManageCADFiles)
            Using oData As New AG.GeometryData()
                ' With its database file gone, the connection stays closed rather than throwing.
                Assert.Equal(ConnectionState.Closed, oData.oConn.State)
            End Using
            ' Messages are pumped for about 5 × 20 = 100 ms, which covers two 50 ms timer
            ' intervals, so the error box is shown and closed.
            For i As Integer = 1 To 5
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Next
        End Using
        ' Assert.Single requires exactly one box, although both the form and GeometryData
        ' attempted a connection. Its text holds the database name followed by the localized
        ' DoesNotExist text.
        Assert.Contains("GeometryData " & New VestLocalization.ResManager().GetString("DoesNotExist"), Assert.Single(Shown))
    End Sub

End Class

''' <summary>
''' The library jobs of the manager (001) in SQL-library mode: the catalogue, the components and
''' each library are databases of the server (a folder); the main database also holds the
''' library tables, which a new library's database copies.
''' </summary>
Public Class SQLLibraryManagerTest
    Inherits RenraRioFixture
    Implements IDisposable

    ''' <summary>
    ''' The trailing slash lets database names be appended directly to form file paths.
    ''' </summary>
    Private ReadOnly Server As String = DataPath & "/Server/"

    Public Sub New()
        Directory.CreateDirectory(Server)
        ' Each database is a file without an extension. The main database also gets the library
        ' tables from the template script, which a new library's database copies.
        File.Copy(DataPath & "/HyDrawGenData.mdb", Server & "HyDrawGenData")
        HyDrawDataMangerTest.CreateDatabase("SymbolLibraryTemplate.sql", Server & "HyDrawGenData")
        File.Copy(DataPath & "/ComponentData.mdb", Server & "ComponentData")
        File.Copy(DataPath & "/Standard/MenuData/Standard.mdb", Server & "Standard")
        ' Server mode is switched on only after all the databases are in place.
        HyDrawLibraryManager_Utility.My.MySettings.Default.UseSQLLibrary = True
        HyDrawLibraryManager_Utility.My.MySettings.Default.SQLServerName = Server
    End Sub

    ''' <summary>
    ''' Switches server mode off, then runs the inherited Dispose. The settings are shared, so
    ''' leaving the mode on would affect later tests.
    ''' </summary>
    Private Sub DisposeServer() Implements IDisposable.Dispose
        HyDrawLibraryManager_Utility.My.MySettings.Default.UseSQLLibrary = False
        Dispose()
    End Sub

    Private Function Tables(ByVal Database As String) As String
        Using oConn As New OleDbConnection("Data Source=" & Server & Database)
            Dim oTable As New DataTable
            ' Lists the user tables from SQLite's catalogue, sorted by name with SQLite's own
            ' tables left out, joined by spaces.
            Call New OleDbDataAdapter("Select name From sqlite_master Where type = 'table' And name Not Like 'sqlite%' Order By name", oConn).Fill(oTable)
            Return String.Join(" ", oTable.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        End Using
    End Function

    <Fact>
    Public Sub ALibraryIsAddedRenamedAndDeletedOnTheServer()
        Open(False, "", False)
        Assert.Equal("Valves Pumps", String.Join(" ", Tree().Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
        Dim sAdded As String = Nothing, sRenamed As String = Nothing, sRefused As String = Nothing
        OnDialog(Sub(oDialog)
                     Dim oName As TextBox = Item(oDialog, "TextBoxLibraryName")
                     Dim oList As ListBox = Item(oDialog, "ListLibraries")
                     ' ComponentData collides with an existing server database. The nested hook
                     ' records that database's tables while the refusal box is open, showing they
                     ' are still the component tables, and then answers OK.
                     oName.Text = "ComponentData"
                     CType(Item(oDialog, "comboParentLibrary"), ComboBox).Text = "None"
                     OnDialog(Sub(oBox)
                                  sRefused = Tables("ComponentData")
                                  oBox.DialogResult = DialogResult.OK
                              End Sub)
                     CType(Item(oDialog, "ButtonAddNew"), Button).PerformClick()
                     oName.Text = "Mine"
                     CType(Item(oDialog, "comboParentLibrary"), ComboBox).Text = "None"
                     CType(Item(oDialog, "ButtonAddNew"), Button).PerformClick()
                     ' The new root library's database holds the library tables copied from the
                     ' main database.
                     sAdded = Tables("Mine")
                     oList.SelectedItem = "Mine"
                     oName.Text = "Yours"
                     Answer(DialogResult.Yes)
                     CType(Item(oDialog, "ButtonRename"), Button).PerformClick()
                     ' Lists the sorted server files and whether a local Yours folder exists: the
                     ' Mine file must have become Yours, and a Yours folder must exist under
                     ' DataPath.
                     sRenamed = String.Join(" ", Directory.GetFiles(Server).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)) & " " & Directory.Exists(DataPath & "/Yours")
                     oList.SelectedItem = "Yours"
                     Answer(DialogResult.Yes)
                     CType(Item(oDialog, "ButtonDelete"), Button).PerformClick()
                     oDialog.Close()
                 End Sub)
        CType(Item(UI, "butManageLibrary"), Button).PerformClick()
        Assert.Equal("ComponentTypes Manufacturers ModelSymbolLinks Models Properties PropertyValues", sRefused)
        Assert.Equal("Applications Libraries MenuItems Symbols", sAdded)
        Assert.Equal("ComponentData HyDrawGenData Standard Yours True", sRenamed)
        ' Deleting the library removes its database file from the server.
        Assert.False(File.Exists(Server & "Yours"))
        Dim oCatalogue As New CLibraryList
        ' The catalogue is back to its two original libraries.
        Assert.Equal({"Standard", "SubSys"}, Enumerable.Range(0, oCatalogue.GetCount).Select(Function(i) oCatalogue.GetLibraryName(i)))
        Assert.Empty(Unanswered)
    End Sub

End Class
