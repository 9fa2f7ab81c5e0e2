''' <summary>The jobs of the library manager's window, from its start.</summary>
Public Class SymbolLibraryUITest
    Inherits RenraRioFixture

    <Fact>
    Public Sub OpensInNormalEditSymbolsOnlyAndSubsystemMode()
        Open(False, "", False)
        Dim oLibraries As ComboBox = Item(UI, "cmboLibrary")
        Assert.Equal({"Standard"}, oLibraries.Items.Cast(Of String))
        ' Check valves is a subfolder of Valves, so only two top-level folders appear.
        Assert.Equal("Valves Pumps", String.Join(" ", Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
        Assert.NotNull(Folder("Valves\Check valves"))
        ' The right-hand panel is shown in normal mode and collapsed when the manager only edits
        ' symbols.
        Assert.False(CType(Item(UI, "SplitContainerListView"), SplitContainer).Panel2Collapsed)
        Open(True, "", False)
        Assert.True(CType(Item(UI, "SplitContainerListView"), SplitContainer).Panel2Collapsed)
        ' In subsystem mode, only the subsystem library is offered and it cannot be changed.
        Open(False, "", True)
        oLibraries = Item(UI, "cmboLibrary")
        Assert.Equal({"SubSys"}, oLibraries.Items.Cast(Of String))
        Assert.False(oLibraries.Enabled)
        ClickFolder("Pumps")
        Assert.Equal("P1", Symbols())
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub TheChosenLibraryIsTheDefaultNextTime()
        AddLibrary("Other", False, 0, {"Other folder"})
        Open(False, "", False)
        Assert.Equal("Standard", CType(Item(UI, "cmboLibrary"), ComboBox).Text)
        ClickFolder("Valves")
        CType(Item(UI, "cmboLibrary"), ComboBox).SelectedItem = "Other"
        Assert.Equal("Other folder", Tree.Nodes(0).Text)
        Assert.Equal("", Symbols())
        ' Opening in subsystem mode in between must not overwrite the normal-mode choice restored
        ' next.
        Open(False, "", True)
        Open(False, "", False)
        Assert.Equal("Other", CType(Item(UI, "cmboLibrary"), ComboBox).Text)
        Assert.Equal("Other folder", Tree.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub AFolderShowsItsSymbolsWithTheirPictures()
        Open(False, "", False)
        ClickFolder("Valves")
        Assert.Equal("V1 V2 V3", Symbols())
        ' Items(2) is V3. The gif drawn for it is white at its corner, yet the list's image there
        ' must not be white.
        Dim oPicture As Drawing.Bitmap = List.LargeImageList.Images(List.Items(2).ImageIndex)
        Assert.True(oPicture.GetPixel(0, 0).R < 250)
        Assert.True(File.Exists(CStr(List.Items(0).Tag)))
        ClickFolder("Valves\Check valves")
        Assert.Equal("C1", Symbols())
        Dim oList As New CLibraryList
        Using oLib As New LibrariesData(oList.GetDatatPathByLibraryID(oList.GetLibraryIDByName("Standard")))
            For i As Integer = 2 To 20
                ' The added symbols get display orders 2 to 20 in Pumps (folder 2).
                oLib.AddNewSymbolData("P" & i, 2, "", 1, 0, False, Now, Now, i)
            Next
        End Using
        ClickFolder("Pumps")
        ' The list follows display order, not text order. A text sort would put P10 right after
        ' P1, but the expected text is "P1 P2 … P20".
        Assert.Equal(String.Join(" ", Enumerable.Range(1, 20).Select(Function(i) "P" & i)), Symbols())
    End Sub

    <Fact>
    Public Sub FoldersAreAddedRenamedMovedAndDeletedWithTheirContents()
        Open(False, "", False)
        ClickFolder("Pumps")
        ' The dialog is modal, so its answer is queued before the button that opens it.
        OnDialog(Sub(f)
                     CType(f, FNewUserMenuItem).TextBoxNodeName.Text = "Motors"
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        CType(Item(UI, "tsbCreateNewFolder"), ToolStripButton).PerformClick()
        ClickFolder("Pumps\Motors")
        OnDialog(Sub(f)
                     CType(f, FEditUserMenuItem).TextBoxName.Text = "Drives"
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        CType(Item(UI, "tsbRenameFolder"), ToolStripButton).PerformClick()
        ClickFolder("Pumps")
        ' Moving Pumps up and back down, then reopening, checks that the order and the renamed
        ' Drives folder were stored in the file.
        CType(Item(UI, "tsbMoveUp"), ToolStripButton).PerformClick()
        Assert.Equal("Pumps Valves", String.Join(" ", Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
        CType(Item(UI, "tsbMoveDown"), ToolStripButton).PerformClick()
        Open(False, "", False)
        Assert.Equal("Valves Pumps", String.Join(" ", Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
        Assert.NotNull(Folder("Pumps\Drives"))
        ClickFolder("Valves\Check valves")
        Answer(DialogResult.Yes)
        CType(Item(UI, "tsbDeleteFolder"), ToolStripButton).PerformClick()
        Assert.Null(Folder("Valves\Check valves"))
        ' Folder ID 3 is Check valves; deleting it removes C1's row and its picture file.
        Assert.Equal("", SymbolsInFile("Standard", 3))
        Assert.False(File.Exists(DataPath & "/Standard/Symbols/gif/C1.gif"))
        Assert.Empty(Unanswered)
    End Sub

    ''' <summary>Drags a folder or symbol over a folder of the tree and drops it there (Nothing: below the folders).</summary>
    Private Sub DropOn(ByVal Dragged As Object, ByVal Target As TreeNode)
        ' DragEventArgs takes screen coordinates, so tree points are converted. With no target,
        ' the point is near the tree's bottom-left, below the nodes.
        Dim oPoint As Drawing.Point = Tree.PointToScreen(If(Target Is Nothing, New Drawing.Point(5, Tree.Height - 5), New Drawing.Point(Target.Bounds.X + 5, Target.Bounds.Y + 5)))
        Dim oDrag As New DragEventArgs(New DataObject(Dragged), 0, oPoint.X, oPoint.Y, DragDropEffects.Move, DragDropEffects.Move)
        ' The same arguments go to DragOver first, so the tree sees the target before the drop.
        Raise(Tree, "DragOver", oDrag)
        Raise(Tree, "DragDrop", oDrag)
    End Sub

    <Fact>
    Public Sub FoldersAreDraggedButNotIntoTheirOwnSubfolders()
        Using oLib As New LibrariesData(DataPath & "/Standard/MenuData/Standard.mdb")
            ' Inline goes under Check valves (menu ID 3), and a second top-level Valves is added.
            ' Folder("Valves") finds the first one, and Tree.Nodes(2) is the second.
            oLib.AddMenuItem("Inline", 3)
            oLib.AddMenuItem("Valves", 0)
        End Using
        Open(False, "", False)
        For Each sTarget As String In {"Valves\Check valves", "Valves\Check valves\Inline"}
            ' Two answers are queued because a queued answer skips a dialog that already has a
            ' result. Each drop can therefore answer up to two messages.
            Answer(DialogResult.OK)
            Answer(DialogResult.OK)
            DropOn(Folder("Valves"), Folder(sTarget))
            ' Dropping a folder into its own subfolder must leave the tree unchanged.
            Assert.NotNull(Folder("Valves\Check valves\Inline"))
        Next
        Answer(DialogResult.OK)
        DropOn(Tree.Nodes(2), Folder("Valves\Check valves"))
        Answer(DialogResult.OK)
        DropOn(Folder("Valves\Check valves"), Folder("Pumps"))
        Answer(DialogResult.OK)
        DropOn(Folder("Valves"), Folder("Pumps"))
        ' Reopening reads the tree back from the file. Pumps must now hold both Valves folders,
        ' with the second inside Check valves.
        Open(False, "", False)
        Assert.NotNull(Folder("Pumps\Valves"))
        Assert.NotNull(Folder("Pumps\Check valves\Inline"))
        Assert.NotNull(Folder("Pumps\Check valves\Valves"))
    End Sub

    <Fact>
    Public Sub TheComponentTypeOfAFolderIsSet()
        Open(False, "", False)
        ClickFolder("Valves")
        OnDialog(Sub(f)
                     Dim oTypes As ComboBox = Item(f, "ComboComponentType")
                     ' Check valve is type ID 2, so every symbol of Valves (folder 1) must read 2
                     ' afterwards.
                     oTypes.SelectedIndex = oTypes.FindStringExact("Check valve")
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        CType(Item(UI, "tsmEditComponentType"), ToolStripMenuItem).PerformClick()
        Using oLib As New LibrariesData(DataPath & "/Standard/MenuData/Standard.mdb")
            Assert.Equal({2, 2, 2}, oLib.GetSymbolListForNodeID(1).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ComponentTypeID"))))
        End Using
    End Sub

    <Fact>
    Public Sub SelectedSymbolsAreDeletedByButtonMenuAndDeleteKey()
        Open(False, "", False)
        ClickFolder("Valves")
        SelectSymbols("V1", "V2")
        Answer(DialogResult.Yes)
        CType(Item(UI, "tsbDeleteSymbol"), ToolStripButton).PerformClick()
        Assert.Equal("V3", Symbols())
        ' After the deletion, V3's picture is at index 0 of the image list.
        Assert.Equal(0, List.Items(0).ImageIndex)
        SelectSymbols("V3")
        ' The right mouse-up opens the symbols' context menu, which the test closes after
        ' deleting.
        Raise(List, "MouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Answer(DialogResult.Yes)
        CType(Item(UI, "tsmDeleteSymbol"), ToolStripMenuItem).PerformClick()
        CType(Item(UI, "ContextMenuSymbols"), ContextMenuStrip).Close()
        ClickFolder("Pumps")
        SelectSymbols("P1")
        Answer(DialogResult.Yes)
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal("", Symbols())
        Assert.Equal("", SymbolsInFile("Standard", 1) & SymbolsInFile("Standard", 2))
        ' Each deletion also removed the symbol's gif, so only C1's is left.
        Assert.Equal({"C1.gif"}, Directory.GetFiles(DataPath & "/Standard/Symbols/gif").Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub AClickOnASymbolAfterAMessageGivesTheListTheKeys()
        Open(False, "", False)
        ClickFolder("Valves")
        SelectSymbols("V1")
        Answer(DialogResult.Yes)
        CType(Item(UI, "tsbDeleteSymbol"), ToolStripButton).PerformClick()
        SelectSymbols("V2")
        ' The click follows a confirmation message and must give the list focus so keys reach it.
        Raise(List, "Click", EventArgs.Empty)
        Assert.True(List.Focused)
    End Sub

    <Fact>
    Public Sub TheComponentTypeOfASymbolIsEditedFromToolbarAndMenu()
        Open(False, "", False)
        ClickFolder("Valves")
        ' V1 is edited from the toolbar and V2 from the menu. V3 keeps 0, giving {2, 2, 0}.
        For Each sMenu As String In {"tsbEditSymbolProp", "tsmEditSymbolProperties"}
            SelectSymbols(If(sMenu.StartsWith("tsb"), "V1", "V2"))
            OnDialog(Sub(f)
                         Dim oTypes As ComboBox = Item(f, "ComboComponentType")
                         oTypes.SelectedIndex = oTypes.FindStringExact("Check valve")
                         CType(Item(f, "ButtonOK"), Button).PerformClick()
                     End Sub)
            CType(Item(UI, sMenu), ToolStripItem).PerformClick()
        Next
        Using oLib As New LibrariesData(DataPath & "/Standard/MenuData/Standard.mdb")
            Assert.Equal({2, 2, 0}, oLib.GetSymbolListForNodeID(1).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ComponentTypeID"))))
        End Using
    End Sub

    <Fact>
    Public Sub SymbolsOfTheParentLibraryAreImportedIntoTheFolder()
        ' Mine's parent is Standard (ID 1). With one folder, it starts with no symbols.
        AddLibrary("Mine", False, 1, {"My valves"})
        Open(False, "Mine", False)
        ClickFolder("My valves")
        OnDialog(Sub(f)
                     Dim oSymbols As CheckedListBox = Item(f, "CheckedListBoxSymbols")
                     oSymbols.SetItemChecked(oSymbols.Items.IndexOf("V2"), True)
                     oSymbols.SetItemChecked(oSymbols.Items.IndexOf("P1"), True)
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        CType(Item(UI, "tsmImportSymbol"), ToolStripMenuItem).PerformClick()
        Assert.Equal("P1 V2", SymbolsInFile("Mine", 1))
        Assert.Equal("P1 V2", Symbols())
        Assert.True(File.Exists(CStr(List.Items(1).Tag)))
    End Sub

    <Fact>
    Public Sub SymbolsAreCopiedAndPastedInPlaceKeepingTheOrder()
        Open(False, "", False)
        ClickFolder("Valves")
        SelectSymbols("V3")
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.C))
        SelectSymbols("V2")
        ' The copy is pasted before the selected V2 under a name not starting with V. The expected
        ' order is V1, copy, V2, V3.
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
        Dim sNames() As String = SymbolsInFile("Standard", 1).Split(" "c)
        Assert.Equal({"V1", "?", "V2", "V3"}, sNames.Select(Function(s) If(s.StartsWith("V"), s, "?")))
        Assert.True(File.Exists(DataPath & "/Standard/Symbols/dwg/" & sNames(1) & ".dwg"))
        Assert.Equal(String.Join(" ", sNames), Symbols())
    End Sub

    <Fact>
    Public Sub SymbolsAreCutAndPastedIntoAnotherFolderBeforeTheSelectedOne()
        Open(False, "", False)
        ClickFolder("Valves")
        SelectSymbols("V1", "V2")
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.X))
        ' Escape cancels the cut, so Paste is disabled until the next cut.
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Escape))
        Assert.False(CType(Item(UI, "TsmPasteSymbl"), ToolStripMenuItem).Enabled)
        SelectSymbols("V2", "V3")
        CType(Item(UI, "TsmCutSymbl"), ToolStripMenuItem).PerformClick()
        ClickFolder("Pumps")
        SelectSymbols("P1")
        ' The cut symbols go before the selected P1, and the list now shows Pumps.
        CType(Item(UI, "TsmPasteSymbl"), ToolStripMenuItem).PerformClick()
        Assert.Equal("V1", SymbolsInFile("Standard", 1))
        Assert.Equal("V2 V3 P1", SymbolsInFile("Standard", 2))
        Assert.Equal("V2 V3 P1", Symbols())
    End Sub

    <Fact>
    Public Sub ASymbolIsDraggedOntoAnotherFolderOrPlace()
        Open(False, "", False)
        ClickFolder("Valves")
        ' The drop point is just inside the first item, so V3 (Items(2)) lands before V1.
        Dim oPoint As Drawing.Point = List.PointToScreen(List.Items(0).Position + New Drawing.Size(3, 3))
        Dim oDrag As New DragEventArgs(New DataObject(List.Items(2)), 0, oPoint.X, oPoint.Y, DragDropEffects.Move, DragDropEffects.Move)
        Raise(List, "DragOver", oDrag)
        Raise(List, "DragDrop", oDrag)
        Assert.Equal("V3 V1 V2", Symbols())
        DropOn(List.Items(1), Nothing)
        DropOn(List.Items(1), Folder("Pumps"))
        Assert.Equal("V3 V2", SymbolsInFile("Standard", 1))
        ' Only membership of Pumps is checked, so the moved V1's position there does not matter.
        Assert.Equal({"P1", "V1"}, SymbolsInFile("Standard", 2).Split(" "c).OrderBy(Function(s) s))
        ' After the drop onto the folder, the list shows that folder's contents.
        Assert.Equal(SymbolsInFile("Standard", 2), Symbols())
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub CtrlASelectsAllSymbols()
        Open(False, "", False)
        ClickFolder("Valves")
        ' Ctrl+A must select all three symbols of Valves.
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        Assert.Equal(3, List.SelectedItems.Count)
    End Sub

End Class
