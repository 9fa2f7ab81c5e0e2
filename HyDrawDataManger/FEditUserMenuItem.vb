''' <summary>
''' Renames the folder NodeID of the library file to the name typed in TextBoxName: the new-folder
''' dialog FNewUserMenuItem with the folder's current name.
''' </summary>
Public Class FEditUserMenuItem
    Inherits FNewUserMenuItem

    Public Sub New(ByVal CurrentName As String)
        Me.Text = oResManager.GetString("RenameFolder")
        TextBoxName.Text = CurrentName
    End Sub

    Public ReadOnly Property TextBoxName() As TextBox
        Get
            Return TextBoxNodeName
        End Get
    End Property

    Protected Overrides Sub SaveFolder(ByVal oLibData As LibrariesData)
        oLibData.RenameMenuItem(NodeID, TextBoxName.Text)
    End Sub

End Class
