' Lets the user point a stored library folder path at a new location. Load fills the list from
' GeometryData's folder paths. Picking an entry copies it into the text box and allows browsing
' only for non-web folders. Update validates the new path, then either merges the old folder into
' an existing one or rewrites its path. The GeometryData instance is created at Load, used by the
' selection and update handlers, and dropped on Disposed; resManager must be set through
' SetResourceManager before browsing or updating.
Imports System.IO
Friend Class fEditFolder

    'Library Data
    Dim dataGeometry As GeometryData
    ''' <summary>
    ''' Shared, so one resource manager serves every instance of this form.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#Region "Control Events"
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdChangeFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butBrowse.Click
        On Error Resume Next

        ' The dialog opens at the current text, so browsing does nothing until a folder path is in
        ' the box.
        If txtFolderName.Text = String.Empty Then Exit Sub
        FolderBrowserDialog1.Description = resManager.GetString("SelectFolder")
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.SelectedPath = txtFolderName.Text
        ' Any result other than Cancel is taken as the new path.
        If FolderBrowserDialog1.ShowDialog() <> DialogResult.Cancel Then
            txtFolderName.Text = FolderBrowserDialog1.SelectedPath
            butUpdate.Enabled = True
        End If
    End Sub


    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Me.Close()
    End Sub

#End Region


    Private Sub fEditFolder_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        dataGeometry = Nothing
    End Sub

    Private Sub FFolderMgmt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim dtRes As DataTable
        dataGeometry = New GeometryData("", Nothing, 0)

        'build WebFolder List
        dtRes = dataGeometry.GetFoldersPath()

        For i = 0 To dtRes.Rows.Count - 1
            lsFolders.Items.Add(dtRes.Rows(i).Item("FolderPath"))
        Next i
    End Sub


    Private Sub lsFolders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsFolders.SelectedIndexChanged
        If lsFolders.SelectedItem Is Nothing = False Then
            txtFolderName.Text = lsFolders.SelectedItem.ToString
            txtFolderName.Enabled = True

            ' Web folders are not on disk, so their new path has to be typed rather than browsed.
            If dataGeometry.isWebFolder(txtFolderName.Text) = True Then
                butBrowse.Enabled = False
            Else
                butBrowse.Enabled = True
            End If
        End If

    End Sub

    Private Sub butUpdate_Click(sender As Object, e As EventArgs) Handles butUpdate.Click

        ' Case-insensitive match after trimming, so "C:\Lib" against "c:\lib " counts as unchanged
        ' and only resets the controls.
        If lsFolders.SelectedItem.ToString.ToUpper(resManager.GetEnCurrentCulture) = txtFolderName.Text.Trim.ToUpper(resManager.GetEnCurrentCulture) Then
            txtFolderName.Text = String.Empty
            txtFolderName.Enabled = False
            butUpdate.Enabled = False
            Exit Sub
        End If

        If dataGeometry.isWebFolder(lsFolders.SelectedItem.ToString()) Then
            'WebFolder check if selected WebPath is valid
            If Not dataGeometry.isValidWebpath(txtFolderName.Text) Then
                MsgBox(resManager.GetString("InvalidRootPathPleaseSelectAValidPath"), MsgBoxStyle.OkOnly, Me.Text)
                ' Keeps the dialog open after an invalid web path.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Else
            'LocalFolder check
            If IO.Directory.Exists(txtFolderName.Text) Then
                ' A local target must exist and hold at least one subdirectory.
                If IO.Directory.GetDirectories(txtFolderName.Text).Length = 0 Then
                    MsgBox(resManager.GetString("TheSelectedPathHasNoSubdirectoriesPleaseSelectAValidDirectory"), MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If
            Else
                MsgBox(resManager.GetString("TheSelectedPathDoesnotExistPleaseSelectAValidDirectory"), MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
        End If

        ' If the target is already a known folder, ChangeRootFolder gets the old and new paths
        ' before the old folder is deleted, and only the old entry leaves the list.
        If dataGeometry.isFolderExists(txtFolderName.Text) = True Then
            dataGeometry.ChangeRootFolder(lsFolders.SelectedItem.ToString, txtFolderName.Text)
            dataGeometry.DeleteFolder(lsFolders.SelectedItem.ToString)
            lsFolders.Items.RemoveAt(lsFolders.SelectedIndex)
            CmdCancel.Enabled = False
            CmdOK.Text = resManager.GetString("Close")

        ElseIf dataGeometry.UpdateFolderPath(lsFolders.SelectedItem.ToString, txtFolderName.Text) Then
            lsFolders.Items.RemoveAt(lsFolders.SelectedIndex)
            lsFolders.Items.Add(txtFolderName.Text)
            ' Once a change is applied, Cancel is disabled and OK reads Close, since both buttons
            ' only close the form.
            CmdCancel.Enabled = False
            CmdOK.Text = resManager.GetString("Close")
        End If

        ' Stays locked until another list selection re-enables the text box.
        txtFolderName.Enabled = False
        butUpdate.Enabled = False
    End Sub

    Private Sub txtFolderName_TextChanged(sender As Object, e As EventArgs) Handles txtFolderName.TextChanged
        ' Also fires when a selection fills the box, so picking an entry enables Update.
        butUpdate.Enabled = True
    End Sub
End Class
