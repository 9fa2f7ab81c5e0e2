''' <summary>
''' Asks for the name of a new folder and adds it to the library file under ParentNodeID
''' (0 = at the root). NodeID is the new folder's ID.
''' </summary>
Public Class FNewUserMenuItem

    Protected Shared oResManager As VestLocalization.ResManager
    Public ParentNodeID As Integer = 0
    Public LibraryName As String = String.Empty
    Public NodeID As Integer = 0

    Public Sub New()
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If TextBoxNodeName.Text.Trim = String.Empty Then
            MsgBox(oResManager.GetString("EnterFolderName"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        TextBoxNodeName.Text = TextBoxNodeName.Text.Trim
        Dim oLibraries As New CLibraryList
        Dim oLibData As New LibrariesData(oLibraries.GetDatatPathByLibraryID(oLibraries.GetLibraryIDByName(LibraryName)))
        SaveFolder(oLibData)
        oLibData.Dispose()
        Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overridable Sub SaveFolder(ByVal oLibData As LibrariesData)
        NodeID = oLibData.AddMenuItem(TextBoxNodeName.Text, ParentNodeID)
    End Sub

End Class
