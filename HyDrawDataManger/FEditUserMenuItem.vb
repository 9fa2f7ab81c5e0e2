''' <summary>
''' Renames the folder NodeID of the library file to the name typed in TextBoxName.
''' </summary>
Public Class FEditUserMenuItem

    Private Shared oResManager As VestLocalization.ResManager
    Public NodeID As Integer = 0
    Public ParentNodeID As Integer = 0
    Public LibraryName As String = String.Empty

    Public Sub New(ByVal CurrentName As String)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        TextBoxName.Text = CurrentName
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If TextBoxName.Text.Trim = String.Empty Then
            MsgBox(oResManager.GetString("EnterFolderName"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        TextBoxName.Text = TextBoxName.Text.Trim
        Dim oLibraries As New CLibraryList
        Dim oLibData As New LibrariesData(oLibraries.GetDatatPathByLibraryID(oLibraries.GetLibraryIDByName(LibraryName)))
        oLibData.RenameMenuItem(NodeID, TextBoxName.Text)
        oLibData.Dispose()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
