''' <summary>The jobs of the catalogue manager (fManageCADFiles) and the dialogs it opens, and the link picker.</summary>
Public Class ManageCADFilesTest

    ''' <summary>
    ''' Initialised before the constructor body runs, so RootOf already has the catalogue folder
    ''' when the rows below are inserted; every root path in these tests is built from it.
    ''' </summary>
    Private sDir As String = NewCatalogue("Pumps", "Valves")

    Public Sub New()
        ' Four rows, which the grid counts rely on: three under the root Lib (Pump1.ipt in Pumps,
        ' Valve.dwg and Ball.png in Valves) and Other.dwg in Valves under a second root, Lib2.
        Using oData As New AG.GeometryData()
            oData.InsertGeometry("Pump1.ipt", "Pumps", RootOf(), "Pumps", False)
            oData.InsertGeometry("Valve.dwg", "Valves", RootOf(), "Valves", False)
            oData.InsertGeometry("Ball.png", "Valves", RootOf(), "Valves", False)
            oData.InsertGeometry("Other.dwg", "Valves", RootOf("Lib2"), "Valves", False)
        End Using
    End Sub

    Private Function RootOf(Optional ByVal Name As String = "Lib") As String
        ' With no argument this is the Lib root; RootOf("Lib2") is the catalogue folder combined
        ' with Lib2.
        Return Path.Combine(sDir, Name)
    End Function

    Private Function Count(ByVal Sql As String) As Long
        ' Scalar returns an Object; converting to Int64 lets the counts be compared with Long
        ' literals such as 0L.
        Return Convert.ToInt64(Scalar(Sql))
    End Function

    Private Function Grid(ByVal oForm As Form) As DataGridView
        ' The search result grid, looked up by name, which both the manager and the link picker
        ' have.
        Return F(oForm, "DGVSearchResults")
    End Function

    ''' <summary>Selects the grid row of this file as a click does, which fills the details panel and the preview.</summary>
    Private Sub SelectFile(ByVal oForm As Form, ByVal FileName As String)
        ' First throws when no row shows the file, so a missing row fails the test here. Setting
        ' CurrentCell before Selected mirrors what a click does.
        Dim oRow As DataGridViewRow = Grid(oForm).Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("FileName").Value = FileName)
        Grid(oForm).CurrentCell = oRow.Cells("FileName")
        oRow.Selected = True
    End Sub

    <Fact>
    Public Sub FiltersChangesAndDeletesFiles()
        Using oData As New AG.GeometryData()
            ' A component link for Valve.dwg, so the delete below must remove it as well; the
            ' ComponentCADFile count has to end at zero.
            oData.InsertLinkData("Valve.dwg", 7)
        End Using
        Using oForm = Shown(New AG.fManageCADFiles)
            ' All four inserted files before any filter.
            Assert.Equal(4, Grid(oForm).Rows.Count)
            F(oForm, "cmbCategory").SelectedItem = "Valves"
            ' Valve.dwg, Ball.png and Other.dwg: the category filter spans both roots.
            Assert.Equal(3, Grid(oForm).Rows.Count)
            F(oForm, "TxtfilterFileName").Text = "va"
            ' The name filter ignores case: "va" matches Valve.dwg, while Ball.png and Other.dwg
            ' contain no "va", so a single row is left.
            Assert.Equal("Valve.dwg", Grid(oForm).Rows.Cast(Of DataGridViewRow).Single().Cells("FileName").Value)
            SelectFile(oForm, "Valve.dwg")
            ' Moving the file to Pumps in the details panel reaches the database only when saved.
            F(oForm, "cmbSelecteditemCategory").SelectedItem = "Pumps"
            F(oForm, "tbsSaveDoc").PerformClick()
            Assert.Equal("Pumps", Scalar("Select CategoryName From CADFiles c, Category k Where c.CategoryID = k.CategoryID And FileName = 'Valve.dwg'"))
            ' delete, with its component link, after asking; the list shows the other files
            F(oForm, "cmbCategory").SelectedIndex = 0
            ' With the first category entry chosen and the name filter emptied, every remaining
            ' file is listed again.
            F(oForm, "TxtfilterFileName").Text = ""
            SelectFile(oForm, "Valve.dwg")
            ' The answer is set before the click, since the confirmation box opens within it.
            Answer("Yes")
            F(oForm, "tbsDeleteDoc").PerformClick()
            CheckDialogs()
            Assert.Equal(0L, Count("Select Count(*) From CADFiles Where FileName = 'Valve.dwg'"))
            Assert.Equal(0L, Count("Select Count(*) From ComponentCADFile"))
            ' The three remaining files keep the order they were inserted in.
            Assert.Equal({"Pump1.ipt", "Ball.png", "Other.dwg"}, Grid(oForm).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("FileName").Value).ToArray())
            ' After the delete a Valves file is selected and its details shown; with Ball.png the
            ' relative path reads \Valves\Ball.png, which Pump1.ipt in Pumps would not match.
            Assert.Equal("\Valves\" & Grid(oForm).SelectedRows(0).Cells("FileName").Value, F(oForm, "txtRelativeFilepath").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpensAFileWithTheDesktopsProgram()
        ' xdg-open hands a file of no known type to $BROWSER: a script that writes down what it was given
        Dim sOpener As String = Path.Combine(sDir, "opener.sh"), sOpened As String = Path.Combine(sDir, "opened.txt")
        ' vbLf line ends so sh can read the script; it writes its first argument, the path it is
        ' asked to open, into opened.txt.
        File.WriteAllText(sOpener, "#!/bin/sh" & vbLf & "echo ""$1"" > '" & sOpened & "'" & vbLf)
        ' Waiting for chmod makes the script executable before the form can hand it a file.
        Diagnostics.Process.Start("chmod", "+x """ & sOpener & """").WaitForExit()
        ' Set on this process, so the programs it starts inherit it.
        Environment.SetEnvironmentVariable("BROWSER", sOpener)
        Using oForm = Shown(New AG.fManageCADFiles)
            Dim oRow As DataGridViewRow = Grid(oForm).Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("FileName").Value = "Valve.dwg")
            ' A click in the OpenFile column of the Valve.dwg row.
            Dim oClick As New DataGridViewCellEventArgs(Grid(oForm).Columns("OpenFile").Index, oRow.Index)
            ' OnCellContentClick is protected, so it is called by reflection; it raises
            ' CellContentClick as a click on the button cell would.
            GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Grid(oForm), {oClick})
            ' The opener runs in its own process, so the file is awaited for up to 50 × 100 ms,
            ' five seconds, before it is read.
            For i As Integer = 1 To 50
                If File.Exists(sOpened) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            CheckDialogs()
        End Using
        ' The form opened the full path: root, subfolder and file name joined.
        Assert.Equal(Path.Combine(RootOf(), "Valves", "Valve.dwg"), File.ReadAllText(sOpened).Trim())
    End Sub

    <Fact>
    Public Sub AddsFilesFromTheManager()
        Using oForm = Shown(New AG.fManageCADFiles)
            ' Registered before the click, because the add dialog is shown modally from within it.
            WhenShown("AddGeometryForm", Sub(oAdd)
                                             ' A web document needs no file on disk: a URL and a
                                             ' category are enough.
                                             F(oAdd, "WebDocument").Checked = True
                                             F(oAdd, "url").Text = "http://example.com/a/b.pdf"
                                             F(oAdd, "cmbWebCategory").Text = "Pumps"
                                             F(oAdd, "butOK").PerformClick()
                                         End Sub)
            F(oForm, "tbsAddDoc").PerformClick()
            CheckDialogs()
            ' The grid is refilled after the add: the four files plus the new one.
            Assert.Equal(5, Grid(oForm).Rows.Count)
            ' the file selected after the refill is saved with its own category
            F(oForm, "tbsSaveDoc").PerformClick()
            ' Finds any CADFiles row whose CategoryID has no Category row; saving the row selected
            ' after the refill must leave none.
            Assert.Equal(0L, Count("Select Count(*) From CADFiles Where CategoryID Not In (Select CategoryID From Category)"))
        End Using
    End Sub

    ''' <summary>Opens the Select CAD File dialog on the row of this file and runs Act in it.</summary>
    Private Sub BrowseFile(ByVal oForm As Form, ByVal FileName As String, ByVal Act As Action(Of Form))
        ' Order matters: the row is selected first so the dialog opens on that file, and the
        ' handler is registered before the click that shows the modal dialog.
        SelectFile(oForm, FileName)
        WhenShown("FSelectFile", Act)
        F(oForm, "butBrowseSubFolder").PerformClick()
        CheckDialogs()
    End Sub

    <Fact>
    Public Sub ChoosesFileUnderRootFolderAsNewPath()
        Using oForm = Shown(New AG.fManageCADFiles)
            BrowseFile(oForm, "Pump1.ipt", Sub(oSelect)
                                               ' The dialog opens on the file's current folder,
                                               ' Pumps under the root, with the file already
                                               ' chosen.
                                               Dim oTree As TreeView = F(oSelect, "trvSubFolder")
                                               Assert.Equal(Path.Combine(RootOf(), "Pumps"), oTree.SelectedNode.Name)
                                               Assert.Equal("Pump1.ipt", F(oSelect, "lsbDocuments").Text)
                                               ' With subfolders included the list also offers
                                               ' Pump2.ipt from Pumps\Small.
                                               F(oSelect, "cbIncludeSubFolders").Checked = True
                                               F(oSelect, "lsbDocuments").SelectedItem = "Pump2.ipt"
                                               F(oSelect, "butOK").PerformClick()
                                           End Sub)
            ' Saving repoints the existing row: Pump2.ipt is stored in Pumps\Small and no
            ' Pump1.ipt row is left.
            F(oForm, "tbsSaveDoc").PerformClick()
        End Using
        Assert.Equal("Pumps\Small", Scalar("Select FolderName From CADFiles c, SubFolders s Where c.SubFolderID = s.SubFolderID And FileName = 'Pump2.ipt'"))
        Assert.Equal(0L, Count("Select Count(*) From CADFiles Where FileName = 'Pump1.ipt'"))
    End Sub

    <Fact>
    Public Sub ChoosesFileOfTheSelectedFolderOnly()
        ' A second Pump1.ipt in Pumps\Small, so two files share the name and the chosen path shows
        ' which one was taken.
        File.WriteAllText(Path.Combine(RootOf(), "Pumps", "Small", "Pump1.ipt"), "CAD")
        Using oForm = Shown(New AG.fManageCADFiles)
            BrowseFile(oForm, "Pump1.ipt", Sub(oSelect)
                                               Dim oTree As TreeView = F(oSelect, "trvSubFolder")
                                               ' the list follows a folder selected with the keys
                                               oTree.SelectedNode = oTree.Nodes(Path.Combine(RootOf(), "Valves"))
                                               ' Tree nodes are keyed by their full folder path.
                                               Assert.Contains("Valve.dwg", CType(F(oSelect, "lsbDocuments"), ListBox).Items.Cast(Of String))
                                               ' OK with no file chosen there: asked for one, the dialog stays open
                                               Answer("OK")
                                               F(oSelect, "butOK").PerformClick()
                                               ' None shows the dialog was not closed.
                                               Assert.Equal(DialogResult.None, oSelect.DialogResult)
                                               oTree.SelectedNode = oTree.Nodes(Path.Combine(RootOf(), "Pumps"))
                                               F(oSelect, "lsbDocuments").SelectedItem = "Pump1.ipt"
                                               F(oSelect, "butOK").PerformClick()
                                           End Sub)
            ' the file of the folder itself, not its namesake in a subfolder
            Assert.Equal("\Pumps\Pump1.ipt", F(oForm, "txtRelativeFilepath").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EditsCategoriesAndRefusesOneInUse()
        Using oForm = Shown(New AG.fManageCADFiles)
            ' Gears is added, then renamed to Gear. Renaming it to the existing Valves, and
            ' deleting Pumps, which Pump1.ipt uses, are both refused with a message. Gear is
            ' deleted after a Yes, then Seals is added.
            WhenShown("fEditCategory", Sub(oEdit)
                                           Dim oList As ListBox = F(oEdit, "lsCategories")
                                           F(oEdit, "TxtCategoryName").Text = "Gears"
                                           F(oEdit, "ButAddCategory").PerformClick()
                                           oList.SelectedItem = "Gears"
                                           F(oEdit, "TxtCategoryName").Text = "Gear"
                                           F(oEdit, "ButModifyCategory").PerformClick()
                                           oList.SelectedItem = "Gear"
                                           F(oEdit, "TxtCategoryName").Text = "Valves"
                                           Answer("OK")
                                           F(oEdit, "ButModifyCategory").PerformClick()
                                           oList.SelectedItem = "Pumps"
                                           Answer("OK")
                                           F(oEdit, "ButDelCategory").PerformClick()
                                           oList.SelectedItem = "Gear"
                                           Answer("Yes")
                                           F(oEdit, "ButDelCategory").PerformClick()
                                           ' PerformClick does nothing on a disabled button, so
                                           ' the add button is enabled before adding Seals.
                                           F(oEdit, "ButAddCategory").Enabled = True
                                           F(oEdit, "TxtCategoryName").Text = "Seals"
                                           F(oEdit, "ButAddCategory").PerformClick()
                                           F(oEdit, "butOK").PerformClick()
                                       End Sub)
            SelectFile(oForm, "Pump1.ipt")
            F(oForm, "butEditCategory").PerformClick()
            CheckDialogs()
            ' The file's category list is reloaded after the dialog, in name order and without
            ' Gear.
            Assert.Equal({"Pumps", "Seals", "Valves"}, CType(F(oForm, "cmbSelecteditemCategory"), ComboBox).Items.Cast(Of Object).ToArray())
        End Using
        ' Pumps, Valves and Seals.
        Assert.Equal(3L, Count("Select Count(*) From Category"))
    End Sub

    <Fact>
    Public Sub RenamesAndMergesRootFolders()
        ' Lib3 already exists with a Valves folder, so the first rename targets an existing
        ' folder.
        Directory.CreateDirectory(Path.Combine(RootOf("Lib3"), "Valves"))
        Using oForm = Shown(New AG.fManageCADFiles)
            ' Lib2 is renamed to Lib3, then Lib3 to Lib, which is already a root, so the two roots
            ' merge.
            WhenShown("fEditFolder", Sub(oEdit)
                                         Dim oList As ListBox = F(oEdit, "lsFolders")
                                         oList.SelectedItem = RootOf("Lib2")
                                         F(oEdit, "txtFolderName").Text = RootOf("Lib3")
                                         F(oEdit, "butUpdate").PerformClick()
                                         oList.SelectedItem = RootOf("Lib3")
                                         F(oEdit, "txtFolderName").Text = RootOf()
                                         F(oEdit, "butUpdate").PerformClick()
                                         F(oEdit, "CmdOK").PerformClick()
                                     End Sub)
            F(oForm, "tsbEditRootFolder").PerformClick()
            CheckDialogs()
        End Using
        ' Only the Lib root is left.
        Assert.Equal(RootOf(), Scalar("Select FolderPath From FolderPath"))
        ' The merge leaves a single Valves subfolder, holding Valve.dwg, Ball.png and Other.dwg.
        Assert.Equal(1L, Count("Select Count(*) From SubFolders Where FolderName = 'Valves'"))
        Assert.Equal(3L, Count("Select Count(*) From CADFiles c, SubFolders s Where c.SubFolderID = s.SubFolderID And FolderName = 'Valves'"))
    End Sub

    <Fact>
    Public Sub PicksCADFileToLinkWithPreview()
        Dim oForm = Shown(New AG.fLinkCADFile)
        ' OK closes the form, which disposes it when not shown as a dialog
        Dim oGrid As DataGridView = Grid(oForm)
        F(oForm, "cmbCategory").SelectedItem = "Valves"
        ' The three Valves files in insertion order, so row 2 is Other.dwg.
        Assert.Equal(3, oGrid.Rows.Count)
        ' Other.dwg is selected first; the name filter then removes it from the grid.
        oGrid.CurrentCell = oGrid.Rows(2).Cells("FileName")
        oGrid.Rows(2).Selected = True
        ' the one row the filter leaves shows its own preview when clicked
        F(oForm, "TxtfilterFileName").Text = "Ba"
        ' "Ba" leaves only Ball.png.
        Assert.Equal(1, oGrid.Rows.Count)
        oGrid.CurrentCell = oGrid.Rows(0).Cells("FileName")
        oGrid.Rows(0).Selected = True
        ' The png preview is a 256 by 192 image.
        Assert.Equal(New Size(256, 192), F(oForm, "Image1").BackgroundImage.Size)
        F(oForm, "butOK").PerformClick()
        Assert.Equal(DialogResult.OK, oForm.DialogResult)
        ' The chosen file's folder path is the root joined to its subfolder.
        Assert.Equal({"Ball.png", "Valves", RootOf() & "\Valves"}, {oForm.SelectedCADFile.FileName, oForm.SelectedCADFile.Description, oForm.SelectedCADFile.FolderPath})
    End Sub

    <Fact>
    Public Sub ShowsThumbnailsOfImageAndOtherFiles()
        Using oForm = Shown(New AG.fManageCADFiles)
            Dim oPreview As PictureBox = F(oForm, "Image1")
            SelectFile(oForm, "Ball.png")
            ' An image file is shown as a 256 by 192 thumbnail, with the preview label hidden.
            Assert.Equal(New Size(256, 192), oPreview.BackgroundImage.Size)
            Assert.False(F(oForm, "lblPreview").Visible)
            SelectFile(oForm, "Pump1.ipt")
            ' A non-image file still gets a preview image, and the label stays hidden.
            Assert.NotNull(oPreview.BackgroundImage)
            Assert.False(F(oForm, "lblPreview").Visible)
        End Using
    End Sub

End Class
