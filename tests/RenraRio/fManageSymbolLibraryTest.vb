''' <summary>The library jobs of the Manage Symbol Library dialog, opened from the manager's window.</summary>
Public Class fManageSymbolLibraryTest
    Inherits RenraRioFixture

    ''' <summary>
    ''' Set by the dialog hook and used by Add and by the tests' job lambdas. It can be used only
    ''' while Jobs runs, because the dialog is closed right after.
    ''' </summary>
    Private oDialog As RenraRio.fManageSymbolLibrary

    ''' <summary>Opens the dialog as its button does, driven from a dialog hook; returns when it closes.</summary>
    Private Sub ManageLibraries(ByVal Jobs As Action)
        ' The hook is registered before the click because the dialog is modal. Jobs runs while the
        ' dialog is open, and closing it ends the modal loop so PerformClick returns.
        OnDialog(Sub(f)
                     oDialog = f
                     Jobs()
                     f.Close()
                 End Sub)
        CType(Item(UI, "butManageLibrary"), Button).PerformClick()
    End Sub

    Private Function Catalogue() As String
        Dim oList As New CLibraryList
        ' Each catalogue entry is written as name<parent, where the parent is found by mapping the
        ' name to its library ID and back to a name. A root library leaves the part after "<"
        ' empty, so "Mine<" is a root and "Child<Standard" hangs under Standard.
        Return String.Join(" ", Enumerable.Range(0, oList.GetCount).Select(Function(i) oList.GetLibraryName(i) & "<" & oList.GetNameByLibraryID(oList.BasLibraryIDByInternalName(oList.GetLibraryName(i)))))
    End Function

    ''' <summary>
    ''' Fills the name and parent boxes before clicking Add; the parent "None" makes a root library.
    ''' </summary>
    Private Sub Add(ByVal Name As String, ByVal Parent As String)
        CType(Item(oDialog, "TextBoxLibraryName"), TextBox).Text = Name
        CType(Item(oDialog, "comboParentLibrary"), ComboBox).Text = Parent
        CType(Item(oDialog, "ButtonAddNew"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub LibrariesAreAddedWithOrWithoutAParent()
        Open(False, "", False)
        ClickFolder("Valves")
        ManageLibraries(Sub()
                            Add("Mine", "None")
                            Add("Child", "Standard")
                        End Sub)
        Assert.Equal("Standard< SubSys< Mine< Child<Standard", Catalogue())
        ' The root library gets its own database and Symbols folder, while the child gets its
        ' database but no Symbols folder.
        Assert.True(File.Exists(DataPath & "/Mine/MenuData/Mine.mdb"))
        Assert.True(Directory.Exists(DataPath & "/Mine/Symbols"))
        Assert.True(File.Exists(DataPath & "/Child/MenuData/Child.mdb"))
        Assert.False(Directory.Exists(DataPath & "/Child/Symbols"))
        ' The main window's library combo lists Standard and both new libraries, but not SubSys.
        Assert.Equal({"Standard", "Mine", "Child"}, CType(Item(UI, "cmboLibrary"), ComboBox).Items.Cast(Of String))
        Assert.Equal("", Symbols())
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub AnExistingOrEmptyNameIsRefusedAndFolderCharactersCannotBeTyped()
        Open(False, "", False)
        Dim bAddEnabled As Boolean = True
        Dim sRefused As String = String.Empty
        ManageLibraries(Sub()
                            ' The answer is queued before Add, so the box refusing "standard" is
                            ' answered. The refusal shows that the name check ignores case against
                            ' the existing Standard.
                            Answer(DialogResult.OK)
                            Add("standard", "None")
                            CType(Item(oDialog, "TextBoxLibraryName"), TextBox).Text = "  "
                            ' A name of only spaces must disable Add.
                            bAddEnabled = CType(Item(oDialog, "ButtonAddNew"), Button).Enabled
                            ' "a" must pass, and each of the other nine characters, all of them
                            ' not allowed in folder names, must be marked Handled. sRefused
                            ' gathers the handled characters, so it has to equal exactly those
                            ' nine.
                            For Each cKey As Char In "a\/:*?""<>|"
                                Dim oKey As New KeyPressEventArgs(cKey)
                                Raise(CType(Item(oDialog, "TextBoxLibraryName"), TextBox), "KeyPress", oKey)
                                If oKey.Handled Then sRefused &= cKey
                            Next
                        End Sub)
        Assert.False(bAddEnabled)
        Assert.Equal("\/:*?""<>|", sRefused)
        Assert.Equal("Standard< SubSys<", Catalogue())
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub AUserLibraryIsRenamedAndDeletedWithItsFiles()
        Open(False, "", False)
        ManageLibraries(Sub() Add("Mine", "None"))
        ' Takes the number of Yes answers to queue, one for each message box the rename raises.
        Dim RenameMine As Action(Of Integer) = Sub(Messages)
                                                   CType(Item(oDialog, "ListLibraries"), ListBox).SelectedItem = "Mine"
                                                   CType(Item(oDialog, "TextBoxLibraryName"), TextBox).Text = "Yours"
                                                   For i As Integer = 1 To Messages : Answer(DialogResult.Yes) : Next
                                                   CType(Item(oDialog, "ButtonRename"), Button).PerformClick()
                                               End Sub
        ' Without its file the rename is refused (a second message) and the library stays as it was.
        File.Move(DataPath & "/Mine/MenuData/Mine.mdb", DataPath & "/Mine.mdb")
        ' Two answers are queued, one for the confirmation and one for the refusal that follows
        ' it.
        ManageLibraries(Sub() RenameMine(2))
        Assert.Equal("Standard< SubSys< Mine<", Catalogue())
        ' The MenuData folder is still in place, so nothing was moved.
        Assert.True(Directory.Exists(DataPath & "/Mine/MenuData"))
        File.Move(DataPath & "/Mine.mdb", DataPath & "/Mine/MenuData/Mine.mdb")
        ' Mine is selected in the main window first, so the next step can check that the rename
        ' carries over to the combo.
        CType(Item(UI, "cmboLibrary"), ComboBox).SelectedItem = "Mine"
        ManageLibraries(Sub() RenameMine(1))
        Assert.Equal("Standard< SubSys< Yours<", Catalogue())
        Assert.True(File.Exists(DataPath & "/Yours/MenuData/Yours.mdb"))
        Assert.Equal("Yours", CType(Item(UI, "cmboLibrary"), ComboBox).Text)
        ' After a reopen the combo still shows Yours, so the renamed selection is kept.
        Open(False, "", False)
        Assert.Equal("Yours", CType(Item(UI, "cmboLibrary"), ComboBox).Text)
        ManageLibraries(Sub()
                            CType(Item(oDialog, "ListLibraries"), ListBox).SelectedItem = "Yours"
                            ' An emptied name box leaves Delete enabled; the files go all the same.
                            CType(Item(oDialog, "TextBoxLibraryName"), TextBox).Text = ""
                            ' The single Yes answers the delete confirmation.
                            Answer(DialogResult.Yes)
                            CType(Item(oDialog, "ButtonDelete"), Button).PerformClick()
                        End Sub)
        Assert.Equal("Standard< SubSys<", Catalogue())
        ' The whole library folder is removed, not only its database.
        Assert.False(Directory.Exists(DataPath & "/Yours"))
        Assert.Empty(Unanswered)
    End Sub

End Class
