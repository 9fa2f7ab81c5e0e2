''' <summary>The jobs of the CAD-file catalogue (004), driven through its forms.</summary>
Public Class AddGeometryTest

    ''' <summary>
    ''' Gives "root|subfolder" by joining CADFiles, SubFolders and FolderPath; with no matching row
    ''' ExecuteScalar gives Nothing, which the tests read as "not catalogued".
    ''' </summary>
    Private Function FolderOf(ByVal FileName As String) As Object
        Return Scalar("Select FolderPath || '|' || FolderName From CADFiles c, SubFolders s, FolderPath p Where c.SubFolderID = s.SubFolderID And s.FolderID = p.ID And FileName = '" & FileName & "'")
    End Function

    ''' <summary>
    ''' The category name of a catalogued file, or Nothing when the file has no row.
    ''' </summary>
    Private Function CategoryOf(ByVal FileName As String) As Object
        Return Scalar("Select CategoryName From CADFiles c, Category k Where c.CategoryID = k.CategoryID And FileName = '" & FileName & "'")
    End Function

    ''' <summary>Adds the ticked files of a folder of the tree (with or without its subfolders) under a category.</summary>
    Private Sub AddFiles(ByVal oForm As AG.AddGeometryForm, ByVal Root As String, ByVal SubFolders As Boolean, ByVal Category As String)
        F(oForm, "txtFolderPath").Text = Root
        Dim oTree As TreeView = F(oForm, "trvSubFolder")
        ' Tree nodes are looked up by their key, the folder's full path, so Root\Pumps finds the
        ' top-level Pumps node.
        oTree.SelectedNode = oTree.Nodes(Path.Combine(Root, "Pumps"))
        ' The opposite value is set first so the second assignment is a real change, and the box's
        ' change event runs with the wanted value even if it already held it.
        F(oForm, "cbIncludeSubFolders").Checked = Not SubFolders
        F(oForm, "cbIncludeSubFolders").Checked = SubFolders
        F(oForm, "butSelectAll").PerformClick()
        F(oForm, "cmbCategory").Text = Category
        F(oForm, "butOK").PerformClick()
    End Sub

    <Fact>
    Public Sub AddsFolderTreeAndAsksBeforeOverwriting()
        Dim sDir As String = NewCatalogue("Pumps", "Valves")
        Dim sRoot As String = Path.Combine(sDir, "Lib")
        Using oForm = Shown(New AG.AddGeometryForm)
            F(oForm, "DocumentOnLAN").Checked = True
            ' Without subfolders only Pump1.ipt, which sits directly in Pumps, is added; Pump2.ipt
            ' in Pumps\Small is not.
            AddFiles(oForm, sRoot, False, "Pumps")
            Assert.Equal(sRoot & "|Pumps", FolderOf("Pump1.ipt"))
            Assert.Null(FolderOf("Pump2.ipt"))
            ' with subfolders; Pump1.ipt exists: kept when the answer is No, Pump2.ipt is added
            Answer("No", "CustomMsgBox")
            AddFiles(oForm, sRoot, True, "Valves")
            ' The subfolder is stored relative to the root, with Small included.
            Assert.Equal(sRoot & "|Pumps\Small", FolderOf("Pump2.ipt"))
            Assert.Equal("Valves", CategoryOf("Pump2.ipt"))
            Assert.Equal("Pumps", CategoryOf("Pump1.ipt"))
            Answer("Yes", "CustomMsgBox")
            AddFiles(oForm, sRoot, False, "Valves")
            Assert.Equal("Valves", CategoryOf("Pump1.ipt"))
        End Using
        ' Disposes the answered boxes and rethrows any failure raised inside them.
        CheckDialogs()
    End Sub

    <Fact>
    Public Sub AddsWebDocumentsAndFilesStayingOpenUntilDone()
        Dim sDir As String = NewCatalogue("Manuals")
        Dim bClosed As Boolean
        ' The dialog below is modal, so all these steps run from WhenShown's timer while
        ' ShowDialog waits; bClosed records whether a step closed it too early.
        WhenShown("AddGeometryForm", Sub(oForm)
                                         AddHandler oForm.FormClosed, Sub() bClosed = True
                                         F(oForm, "WebDocument").Checked = True
                                         F(oForm, "url").Text = "www.example.com/docs/pumps/pump.pdf"
                                         F(oForm, "cmbWebCategory").Text = "Manuals"
                                         F(oForm, "AddWebDoc").PerformClick()
                                         Assert.False(bClosed)
                                         ' files ticked without a category: asked for one, the dialog stays open
                                         F(oForm, "DocumentOnLAN").Checked = True
                                         Answer("OK")
                                         ' An empty category makes OK show the message box
                                         ' answered above instead of adding the files.
                                         AddFiles(oForm, Path.Combine(sDir, "Lib"), False, "")
                                         Assert.False(bClosed)
                                         F(oForm, "cmbCategory").Text = "Manuals"
                                         ' With a category set, OK adds the files and closes the
                                         ' dialog, so ShowDialog ends with OK.
                                         F(oForm, "butOK").PerformClick()
                                     End Sub)
        Using oForm As New AG.AddGeometryForm
            oForm.ShowDialog()
            ' Called before the asserts so that a failure inside the timer's action is reported as
            ' the cause.
            CheckDialogs()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)
        End Using
        Assert.Equal("http://www.example.com|/docs/pumps/", FolderOf("pump.pdf"))
        ' The web document and its root make exactly one web folder row.
        Assert.Equal(1L, Convert.ToInt64(Scalar("Select Count(*) From FolderPath Where isWebFolder <> 0")))
        Assert.Equal(Path.Combine(sDir, "Lib") & "|Pumps", FolderOf("Pump1.ipt"))
    End Sub

    <Fact>
    Public Sub ListsFilesOfAFolderSelectedWithTheKeys()
        Dim sPumps As String = Path.Combine(NewCatalogue(), "Lib", "Pumps")
        Using oForm = Shown(New AG.AddGeometryForm)
            F(oForm, "txtFolderPath").Text = Path.GetDirectoryName(sPumps)
            Dim oTree As TreeView = F(oForm, "trvSubFolder")
            oTree.SelectedNode = oTree.Nodes(sPumps)
            ' Node keys are full paths at every level, so Small is found under the Pumps node by
            ' Lib\Pumps\Small.
            oTree.SelectedNode = oTree.SelectedNode.Nodes(Path.Combine(sPumps, "Small"))
            ' Only Pump2.ipt, the one file in Small, is listed; Pump1.ipt in its parent folder is
            ' not.
            Assert.Equal({"Pump2.ipt"}, CType(F(oForm, "ListView1"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SortsFileListByNameAndDate()
        Dim sDir As String = NewCatalogue()
        Dim sValves As String = Path.Combine(sDir, "Lib", "Valves")
        ' Valve.dwg is dated 2001 and Ball.png 1999, so name order and date order are opposite and
        ' each click below changes the list.
        For Each Dated In {Tuple.Create("Valve.dwg", 2001), Tuple.Create("Ball.png", 1999)}
            ' Mono takes the creation time of a file as the earlier of its change and write times
            File.SetCreationTime(Path.Combine(sValves, Dated.Item1), New Date(Dated.Item2, 1, 1))
            File.SetLastWriteTime(Path.Combine(sValves, Dated.Item1), New Date(Dated.Item2, 1, 1))
        Next
        Using oForm = Shown(New AG.AddGeometryForm)
            F(oForm, "txtFolderPath").Text = Path.Combine(sDir, "Lib")
            Dim oTree As TreeView = F(oForm, "trvSubFolder")
            oTree.SelectedNode = oTree.Nodes(sValves)
            Dim oList As ListView = F(oForm, "ListView1")
            F(oForm, "cbIncludeSubFolders").Checked = Not F(oForm, "cbIncludeSubFolders").Checked
            Dim Names As Func(Of String) = Function() String.Join(",", oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("Ball.png,Valve.dwg", Names())
            ' OnColumnClick is protected, so it is invoked through reflection to raise ColumnClick
            ' as a header click would.
            Dim OnColumnClick As Reflection.MethodInfo = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' name descending, then date ascending and descending
            For Each Click As Tuple(Of Integer, String) In {Tuple.Create(0, "Valve.dwg,Ball.png"), Tuple.Create(1, "Ball.png,Valve.dwg"), Tuple.Create(1, "Valve.dwg,Ball.png")}
                ' Column 0 is the name and column 1 the date, as the expected orders show.
                OnColumnClick.Invoke(oList, {New ColumnClickEventArgs(Click.Item1)})
                Assert.Equal(Click.Item2, Names())
            Next
        End Using
    End Sub

End Class
