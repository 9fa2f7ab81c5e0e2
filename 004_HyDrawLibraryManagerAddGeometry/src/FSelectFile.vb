' A modal picker for a file somewhere below a root folder. On load it fills the tree with every
' subfolder, recursively, and selects the node for the initial subfolder. Selecting a node or
' toggling the checkbox refills the file list. OK stores the chosen name, the folder path relative
' to the root and the file path relative to that folder, all with backslash separators, and then
' returns DialogResult.OK. SetResourceManager must run before any instance is built, because the
' constructor calls the shared resManager.
Imports System.IO
Imports VestLocalization
Imports System.Windows.Forms

Friend Class FSelectFile
    Dim ostrFileName As String
    Dim strRootFolder As String
    Dim strFileName As String
    Dim strSubFolder As String
    Dim strSelectedSubFolder As String = String.Empty
    ''' <summary>
    ''' Shared by every instance and set once through SetResourceManager; it is used for control
    ''' captions and for the culture in the OK path comparison.
    ''' </summary>
    Private Shared resManager As ResManager
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    Public Sub New(RootFolder As String, SubFolder As String, filename As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        strFileName = filename
        strSubFolder = SubFolder
        strRootFolder = RootFolder
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Empty when the root itself was chosen, otherwise a root-relative path such as "A\B"; it is
    ''' set only by OK.
    ''' </summary>
    Public ReadOnly Property SelectedFolder As String
        Get
            SelectedFolder = strSelectedSubFolder
        End Get
    End Property
    ''' <summary>
    ''' Path relative to the selected folder, set by OK; it stays Nothing if the search finds no
    ''' match.
    ''' </summary>
    Public ReadOnly Property SelectedFile As String
        Get
            SelectedFile = ostrFileName
        End Get
    End Property
    ''' <summary>
    ''' Holds the constructor's name until OK replaces it with the list choice.
    ''' </summary>
    Public ReadOnly Property SelectedFileName As String
        Get
            SelectedFileName = strFileName
        End Get
    End Property

    Private Sub fEditCADFileProperty_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadFolderList(strSubFolder)
        If trvSubFolder.SelectedNode IsNot Nothing Then
            PopulateFileList(trvSubFolder.SelectedNode.Name, cbIncludeSubFolders.Checked)
        End If
    End Sub
    ''' <summary>
    ''' Each node's key is the folder's full path and its text is the short name. The root gets no
    ''' node of its own, so its direct subfolders become top-level nodes. An exception, such as
    ''' denied access, silently ends the scan of that branch only.
    ''' </summary>
    Private Sub ScanFolderForSubFolder(ByRef Folder As System.IO.DirectoryInfo, Node As TreeNode)

        Try
            Dim SubFolder() As System.IO.DirectoryInfo = Folder.GetDirectories
            If SubFolder.Length > 0 Then
                Dim objsubfolder As System.IO.DirectoryInfo
                For Each objsubfolder In SubFolder
                    ' Lets the form repaint while a deep tree is being scanned.
                    Application.DoEvents()
                    Dim nuTV As TreeNode
                    If Node Is Nothing Then
                        nuTV = trvSubFolder.Nodes.Add(objsubfolder.FullName, objsubfolder.Name)
                        nuTV.ImageIndex = 0
                    Else
                        nuTV = Node.Nodes.Add(objsubfolder.FullName, objsubfolder.Name)
                        nuTV.ImageIndex = 0
                    End If
                    ScanFolderForSubFolder(objsubfolder, nuTV)

                Next
            End If
            SubFolder = Nothing
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadFolderList(SubFolderName As String)
        If System.IO.Directory.Exists(strRootFolder) Then
            Dim rootFolder As New System.IO.DirectoryInfo(strRootFolder)
            trvSubFolder.Nodes.Clear()
            ScanFolderForSubFolder(rootFolder, Nothing)
            ' For example, root "/data/lib" and subfolder "A\B" give "/data/lib\A\B", which
            ' becomes "/data/lib/A/B" on Unix. This matches the full-path node keys.
            Dim nodename = (rootFolder.FullName + "\" + SubFolderName).Replace("\"c, Path.DirectorySeparatorChar)
            ' Depth-first search that stops once SelectedNode is set. With no match nothing is
            ' selected, and the load handler leaves the list empty.
            For Each Node As TreeNode In trvSubFolder.Nodes
                If trvSubFolder.SelectedNode Is Nothing Then
                    If Node.Name = nodename Then
                        trvSubFolder.SelectedNode = Node
                        Node.EnsureVisible()
                        Exit Sub
                    End If
                    If Node.Nodes.Count > 0 Then
                        SelectNode(nodename, Node)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The guard at the top makes deeper calls do nothing once a match is found. Exit For leaves
    ''' only the current level, but keys are unique full paths, so no later node matches.
    ''' </summary>
    Private Sub SelectNode(Nodename As String, Node As TreeNode)
        If trvSubFolder.SelectedNode Is Nothing Then
            For i = 0 To Node.Nodes.Count - 1 Step 1
                If Node.Nodes(i).Name = Nodename Then
                    trvSubFolder.SelectedNode = Node.Nodes(i)
                    Node.Nodes(i).EnsureVisible()
                    Exit For
                End If
                If Node.Nodes(i).Nodes.Count > 0 Then
                    SelectNode(Nodename, Node.Nodes(i))
                End If
            Next

        End If
    End Sub
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' Closing a modal form without setting DialogResult returns Cancel to the caller.
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Empty when no list item is selected (the list's Text keeps the name it was last given).
        strFileName = If(lsbDocuments.SelectedIndex = -1, String.Empty, lsbDocuments.Text)
        If strFileName = String.Empty Then
            MsgBox(resManager.GetString("SelectFile"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        Else
            ' The node name is the folder's full path.
            Dim FolderInfo As New System.IO.DirectoryInfo(trvSubFolder.SelectedNode.Name)
            If strRootFolder.ToUpper(resManager.GetEnCurrentCulture()) = FolderInfo.FullName.ToUpper(resManager.GetEnCurrentCulture()) Then
                strSelectedSubFolder = String.Empty
            Else
                ' For example, root "C:\Lib" and folder "C:\Lib\A\B" give "A\B".
                strSelectedSubFolder = FolderInfo.FullName.Replace(strRootFolder + Path.DirectorySeparatorChar, String.Empty).Replace(Path.DirectorySeparatorChar, "\"c)
            End If
            Dim FileInfo As FileInfo
            ' The search spans all subfolders, so the file is found even when listed via "List
            ' files in subfolders". If several share the name, the first one found wins: the
            ' folder's own files come before those of its subfolders.
            For Each FileInfo In FolderInfo.GetFiles(strFileName, System.IO.SearchOption.AllDirectories)
                ' For example, folder "C:\Lib\A" and hit "C:\Lib\A\Sub\x.dwg" give "Sub\x.dwg".
                ostrFileName = FileInfo.FullName.Replace(FolderInfo.FullName + Path.DirectorySeparatorChar, String.Empty).Replace(Path.DirectorySeparatorChar, "\"c)
                Exit For
            Next
        End If
        ' Set here, not on the button: under Mono setting it closes a modal dialog at once.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only bare names are listed, so same-named files from different subfolders show as identical
    ''' entries.
    ''' </summary>
    Private Sub PopulateFileList(ByVal folderPath As String, ByVal IncludeSubFolders As Boolean)
        Dim FolderInfo As New System.IO.DirectoryInfo(folderPath)
        Dim FileInfo() As System.IO.FileInfo
        Dim SingleFile As System.IO.FileInfo
        If IncludeSubFolders Then
            FileInfo = FolderInfo.GetFiles("*", SearchOption.AllDirectories)
        Else
            FileInfo = FolderInfo.GetFiles("*", SearchOption.TopDirectoryOnly)
        End If
        lsbDocuments.Items.Clear()
        For Each SingleFile In FileInfo
            lsbDocuments.Items.Add(SingleFile.Name)
        Next
        Try
            ' Assigning Text selects the entry with that name, if there is one. Any exception is
            ' ignored, so a missing name just leaves nothing selected.
            lsbDocuments.Text = strFileName
        Catch ex As Exception

        End Try
    End Sub
    Private Sub trvSubFolder_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSubFolder.AfterSelect
        PopulateFileList(e.Node.Name, cbIncludeSubFolders.Checked)
    End Sub
    ''' <summary>
    ''' With no node selected there is no folder to list, so the change is ignored until a node is
    ''' chosen.
    ''' </summary>
    Private Sub cbIncludeSubFolders_CheckedChanged(sender As Object, e As EventArgs) Handles cbIncludeSubFolders.CheckedChanged
        If trvSubFolder.SelectedNode Is Nothing Then
        Else
            PopulateFileList(trvSubFolder.SelectedNode.Name, cbIncludeSubFolders.Checked)
        End If
    End Sub

End Class
