''' <summary>
''' Checks that ResManager.GetString finds a key in its table and returns the key itself when it is
''' absent. UpdateFromResourceFile walks a control collection into nested containers, replacing the
''' text of each control whose name is a key and leaving the others as they are. It also translates
''' the caption it is passed, so that argument is taken by reference. UpdateContexControls does the
''' same for named context menu items.
''' </summary>
Public Class VestLocalizationTest

    <Fact>
    Public Sub GetStringReadsTheTableAndGivesBackAnUnknownKey()
        Dim oResManager As New VestLocalization.ResManager()
        Assert.Equal("Are you sure you want to delete the folder?", oResManager.GetString("AreYouSureYouWantToDeleteTheFolder"))
        Assert.Equal("NoSuchKey", oResManager.GetString("NoSuchKey"))
    End Sub

    <Fact>
    Public Sub UpdateFromResourceFileSetsTheTextsOfNamedControlsAndMenus()
        Dim oResManager As New VestLocalization.ResManager()
        Dim oPanel As New Panel()
        Dim oButton As New Button() With {.Name = "SelectAll", .Text = "x"}
        Dim oOther As New Label() With {.Name = "Label1", .Text = "kept"}
        oPanel.Controls.Add(oButton)
        Dim oForm As New Form()
        oForm.Controls.Add(oPanel)
        oForm.Controls.Add(oOther)
        Dim sCaption As String = "ManageSymbolLibrary"
        oResManager.UpdateFromResourceFile(oForm.Controls, sCaption)
        Assert.Equal("Select all", oButton.Text)
        Assert.Equal("kept", oOther.Text)
        Assert.Equal("Manage symbol library", sCaption)
        Dim oMenu As New ContextMenuStrip()
        oMenu.Items.Add(New ToolStripMenuItem("y") With {.Name = "SelectFolder"})
        oResManager.UpdateContexControls(oMenu)
        Assert.Equal("Select folder", oMenu.Items(0).Text)
    End Sub

End Class
