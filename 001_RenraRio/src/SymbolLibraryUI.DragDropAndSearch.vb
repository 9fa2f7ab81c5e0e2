' Handles the symbol library control's folder tree, linked-model actions and symbol search.
' Dragging a tree node or a list item onto the tree moves a folder or a symbol. The handler writes
' the new parent, sort order or symbol folder through a LibrariesData object and then changes the
' tree to match. Folder order, model links and search all work on the library picked by
' mvarCurrentLibraryName and mvarCurrentLibraryID, or on mvarParentLibraryID when that is above 0.
' The symbol whose links are shown is held in dgvLinkedModels.Tag. Each database action creates
' its own LibrariesData or ComponentData object and disposes it before the handler returns.
Imports HyDrawDataManger
Imports HyDraw_ImportModelData

Partial Public Class SymbolLibraryUI
    Inherits System.Windows.Forms.UserControl

#Region "Drag Drop Events"
    ''' <summary>
    ''' Runs when something is dropped on the folder tree. The drag data holds either a ListViewItem
    ''' (a symbol from the list) or a TreeNode (a folder started by ItemDrag), and only one of
    ''' ChildItem and ChildNode is set. The drop point comes in screen coordinates, so it is
    ''' converted to client coordinates before the node under it is looked up.
    ''' </summary>
    Private Sub TreeViewHyDwExplorer_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeViewHyDwExplorer.DragDrop
        Try
            Dim sConnString As String = String.Empty
            Dim sDatabaseName As String = String.Empty
            sDatabaseName = String.Empty
            Dim ChildItem As System.Windows.Forms.ListViewItem
            Dim ChildNode As System.Windows.Forms.TreeNode
            ChildItem = e.Data.GetData(GetType(System.Windows.Forms.ListViewItem))
            ChildNode = e.Data.GetData(GetType(System.Windows.Forms.TreeNode))
            Dim p As Point
            Dim selNode As TreeNode
            p = New Point(e.X, e.Y)
            selNode = TreeViewHyDwExplorer.GetNodeAt(TreeViewHyDwExplorer.PointToClient(p))
            ' A symbol dropped below the folders stays where it is.
            If selNode Is Nothing AndAlso ChildNode Is Nothing Then Exit Sub

            Dim oSymbolList As New CSymbolList
            Dim oLibData As LibrariesData

            'Finding the DatabaseName
            GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, sConnString, sDatabaseName)

            ' LibrariesData works on the database found for the current library. Every branch
            ' below, including the early exits, disposes it.
            oLibData = New LibrariesData(sDatabaseName, String.Empty, Nothing, 0)
            ' Because of the early exit above, no node under the mouse means a folder was dropped
            ' on empty space, so ChildNode is set here. The folder becomes the last root folder.
            If selNode Is Nothing Then
                Dim iMax As Integer
                ' The new sort order is one more than that of the current last root folder. For
                ' example, if that folder has sort order 7, the dragged folder gets 8. If the
                ' dragged folder is itself last, it gets its own order plus one.
                iMax = oLibData.GetMenuSortOrder(TreeViewHyDwExplorer.Nodes(TreeViewHyDwExplorer.GetNodeCount(False) - 1).Tag)
                oLibData.UpdateMenuSortOrder(ChildNode.Tag, iMax + 1)
                If ChildNode.Parent IsNot Nothing Then
                    ' A parent of 0 is written only when the folder was a child, which matches it
                    ' becoming a root node below.
                    oLibData.ChangeParentFolder(0, ChildNode.Tag)
                End If
                ChildNode.Remove()
                ' After Remove, GetNodeCount(False) counts the root nodes without the dragged one,
                ' so the insert appends it at the end.
                TreeViewHyDwExplorer.Nodes.Insert(TreeViewHyDwExplorer.GetNodeCount(False), ChildNode)
                TreeViewHyDwExplorer.SelectedNode = ChildNode
                ViewPageDetails(ChildNode.Tag)
            Else
                Dim strFolderID As String
                ' Folder IDs are held in node Tags. The target folder's ID is used as a string
                ' both for the symbol move and for comparing with the dragged folder.
                strFolderID = selNode.Tag.ToString

                If Not ChildItem Is Nothing Then
                    ' The symbol's Tag holds a file path. Its file name without extension is the
                    ' key passed to UpdateSymbolFolder.
                    Dim p_sourceName As String = oUtility.GetFileName(ChildItem.Tag)
                    p_sourceName = oUtility.GetFileNameWithOutExt(p_sourceName)
                    oLibData.UpdateSymbolFolder(p_sourceName, strFolderID)
                    ' The folder shown (DragOver already showed the one under the mouse) is shown
                    ' again with the move.
                    ViewPageDetails(mvarTreeNodeID)
                    ' Blocks the UI thread for 100 ms after the list is shown again.
                    Call Threading.Thread.Sleep(100)
                ElseIf Not ChildNode Is Nothing Then
                    ' Dropping a folder onto itself does nothing, and the dialog is not shown.
                    If Not strFolderID = ChildNode.Tag Then
                        If MsgBox(oResManager.GetString("AreYouSureYouWantToMoveThe") & " " & ChildNode.Text & " " & oResManager.GetString("Folder"), MsgBoxStyle.OkCancel, DIALOUGEMESSAGE) = MsgBoxResult.Ok Then

                            ' A root target has no ancestors, so it cannot lie inside the dragged
                            ' folder, and the move needs no check.
                            If selNode.Parent Is Nothing Then
                                ChildNode.Remove()
                                selNode.Nodes.Add(ChildNode)
                                oLibData.ChangeParentFolder(strFolderID, ChildNode.Tag)
                            Else
                                ' Refuses the move when the target lies inside the dragged folder.
                                Dim oAncestor As TreeNode = selNode.Parent
                                ' Walks up from the target's parent. For example, dropping A onto
                                ' its grandchild C (A > B > C) goes from B to A, finds the dragged
                                ' node and stops, so oAncestor is not Nothing and the move is
                                ' refused.
                                Do Until oAncestor Is Nothing OrElse oAncestor Is ChildNode : oAncestor = oAncestor.Parent : Loop
                                If oAncestor Is Nothing Then
                                    ChildNode.Remove()
                                    selNode.Nodes.Add(ChildNode)
                                    oLibData.ChangeParentFolder(strFolderID, ChildNode.Tag)
                                Else
                                    MsgBox(oResManager.GetString("ParentFolderCanNotMoveToItsOwnChildFolder"), MsgBoxStyle.Information, DIALOUGEMESSAGE)
                                    oLibData.Dispose() : oLibData = Nothing
                                    If Not DragSelectedNode Is Nothing Then
                                        ' Resets the drag highlight the same way DragLeave does,
                                        ' because the handler leaves before the common cleanup.
                                        DragSelectedNode.ImageIndex = 0
                                    End If
                                    Exit Sub
                                End If
                            End If
                        Else
                            oLibData.Dispose() : oLibData = Nothing
                            If Not DragSelectedNode Is Nothing Then
                                DragSelectedNode.ImageIndex = 0
                            End If
                            Exit Sub
                        End If
                    End If

                End If
            End If
            ' The Exit Sub branches above dispose oLibData themselves.
            oLibData.Dispose()
            oLibData = Nothing
        Catch ex As Exception
            ' Any failure shows the full exception text. The tree is left as it was at the point
            ' of failure.
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Every drag over the tree is offered as a move, whatever data it carries. DragDrop then
    ''' decides what the data is.
    ''' </summary>
    Private Sub TreeViewHyDwExplorer_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeViewHyDwExplorer.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub TreeViewHyDwExplorer_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeViewHyDwExplorer.DragLeave
        ' Clears the drag highlight when the mouse leaves the tree without dropping.
        If Not DragSelectedNode Is Nothing Then
            DragSelectedNode.ImageIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Called over and over while a drag moves across the tree. The folder under the mouse is
    ''' selected and its symbols are reloaded into the list each time, which is why DragDrop shows
    ''' the list again after a symbol move.
    ''' </summary>
    Private Sub TreeViewHyDwExplorer_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeViewHyDwExplorer.DragOver
        Dim p As Point
        Dim selNode As TreeNode
        p = New Point(e.X, e.Y)
        selNode = TreeViewHyDwExplorer.GetNodeAt(TreeViewHyDwExplorer.PointToClient(p))
        If Not selNode Is Nothing Then
            TreeViewHyDwExplorer.SelectedNode = selNode
            ' The flag is set here but not cleared in this handler.
            NodeSelectedProgramatcally = True
            Try
                ListViewHyDwExplorer.Clear()
                ViewPageDetails(selNode.Tag)
                tsbAddNewSymbol.Enabled = True
                ListViewHyDwExplorer.Refresh()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Me.ParentForm.Text)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws each tree node by hand: a highlight for the selected node, an expand or collapse image
    ''' for nodes with children, a folder image (open when selected) and the node text. Nodes
    ''' without children get the same folder image and text but no expand image.
    ''' </summary>
    Private Sub TreeViewHyDwExplorer_DrawNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeViewHyDwExplorer.DrawNode
        Dim rect As Rectangle
        rect = e.Node.Bounds


        If e.Node.IsSelected Then
            ' The highlight is moved 35 px right and widened by 10 px, so it starts where the text
            ' starts. X is moved back afterwards so the images below use the node's own X.
            rect.Width = rect.Width + 10
            rect.X = rect.X + 35
            Dim original_left As Integer = rect.Left
            Dim PB_Brush As New SolidBrush(Color.LightSkyBlue)
            e.Graphics.FillRectangle(PB_Brush, rect)
            PB_Brush.Dispose()
            rect.X = rect.X - 35
        End If
        If (e.Node.Nodes.Count > 0) Then
            ' The expand or collapse image sits 1 px left of the node bounds. The folder image
            ' sits 17 px right of them, and both are 2 px below the top.
            Dim ptImg As Point = New Point(rect.Location.X - 1, rect.Location.Y + 2)
            Dim bmEx As Image = Nothing

            ' Nodes with empty bounds (not laid out) are not drawn; under Mono a root node starts
            ' at X 0.
            If (Not e.Node.Bounds.IsEmpty) Then
                ' The collapse image is shown for an expanded node, the expand image for a
                ' collapsed one.
                If (e.Node.IsExpanded Or e.Node.Nodes.Count < 1) Then
                    bmEx = My.Resources.collapse_16
                Else
                    bmEx = My.Resources.Expand
                End If
                Dim gctEx As Graphics
                gctEx = Graphics.FromImage(bmEx)
                Dim hdc = gctEx.GetHdc()    ' a pointer to an HDC
                gctEx.ReleaseHdc()
                gctEx.Dispose()
                e.Graphics.DrawImage(bmEx, ptImg)
                bmEx.Dispose()

                Dim ptImg2 As Point = New Point(rect.Location.X + 17, rect.Location.Y + 2)
                Dim bmEx2 As Image
                If e.Node.IsSelected Then
                    bmEx2 = My.Resources.Open_standing_folder
                Else
                    bmEx2 = My.Resources.Closed_standing_folder_64_32_24_16
                End If
                gctEx = Graphics.FromImage(bmEx2)
                hdc = gctEx.GetHdc()    ' a pointer to an HDC
                gctEx.ReleaseHdc()
                gctEx.Dispose()
                e.Graphics.DrawImage(bmEx2, ptImg2)
                bmEx2.Dispose()


                Dim nodeFont As Font = e.Node.NodeFont
                If (nodeFont Is Nothing) Then nodeFont = TreeViewHyDwExplorer.Font
                Dim foreBrush As Brush = SystemBrushes.WindowText
                Dim customColor As Color = Color.Red
                Dim rectext As Rectangle
                rectext = rect
                ' The text box is widened by 95 px and then shrunk by 35 px on each side. For
                ' example, bounds with X 20 and width 60 give text from X 55 with width 85.
                rectext.Width = rectext.Width + 95
                e.Graphics.DrawString(e.Node.Text, nodeFont, foreBrush, Rectangle.Inflate(rectext, -35, 0))
            End If
        Else
            ' Leaf nodes skip the expand image but keep the same folder and text positions as
            ' nodes with children.
            If (Not e.Node.Bounds.IsEmpty) Then
                Dim ptImg2 As Point = New Point(rect.Location.X + 17, rect.Location.Y + 2)
                Dim bmEx2 As Image
                If e.Node.IsSelected Then
                    bmEx2 = My.Resources.Open_standing_folder
                Else
                    bmEx2 = My.Resources.Closed_standing_folder_64_32_24_16
                End If
                e.Graphics.DrawImage(bmEx2, ptImg2)
                bmEx2.Dispose()
                Dim nodeFont As Font = e.Node.NodeFont
                If (nodeFont Is Nothing) Then nodeFont = TreeViewHyDwExplorer.Font
                Dim foreBrush As Brush = SystemBrushes.WindowText
                Dim rectext As Rectangle
                rectext = rect
                rectext.Width = rectext.Width + 95
                e.Graphics.DrawString(e.Node.Text, nodeFont, foreBrush, Rectangle.Inflate(rectext, -35, 0))
            End If
        End If

    End Sub

    Private Sub TreeViewHyDwExplorer_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeViewHyDwExplorer.ItemDrag
        ' Starts a move drag with the TreeNode itself as the data, which DragDrop reads back as
        ' ChildNode.
        TreeViewHyDwExplorer.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub


    Private Sub TreeViewHyDwExplorer_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewHyDwExplorer.MouseDown
        'Select the clicked node
        Dim clickedNode As TreeNode = Me.TreeViewHyDwExplorer.GetNodeAt(e.X, e.Y)
        ' A click on empty space sets SelectedNode to Nothing, and the folder buttons are disabled
        ' to match.
        TreeViewHyDwExplorer.SelectedNode = clickedNode
        If clickedNode Is Nothing Then
            tsbDeleteFolder.Enabled = False
            tsbRenameFolder.Enabled = False
            tsmMoveDown.Enabled = False
            tsmMoveUp.Enabled = False
            tsbMoveUp.Enabled = False
            tsbMoveDown.Enabled = False
        Else
            tsbDeleteFolder.Enabled = True
            tsbRenameFolder.Enabled = True
            tsmMoveDown.Enabled = True
            tsmMoveUp.Enabled = True
            tsbMoveUp.Enabled = True
            tsbMoveDown.Enabled = True
        End If
    End Sub

    Private Sub TreeViewHyDwExplorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewHyDwExplorer.MouseUp
        ' Right-click selects the node under the mouse, sets up the folder context menu for it and
        ' shows the menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'show the context menu
            Dim clickedNode As TreeNode = Me.TreeViewHyDwExplorer.GetNodeAt(e.X, e.Y)
            TreeViewHyDwExplorer.SelectedNode = clickedNode
            If mvarIsSubSystem Then
                ' The same menu item is labelled for subsystem types or component types, depending
                ' on mvarIsSubSystem.
                tsmEditComponentType.Text = oResManager.GetString("EditSubSystemType")
            Else
                tsmEditComponentType.Text = oResManager.GetString("EditComponentType")
            End If

            If clickedNode Is Nothing Then
                tsmDeleteFolder.Enabled = False
                tsmRenameFolder.Enabled = False
                tsmAddNewFolder.Enabled = True
                tsmEditComponentType.Enabled = False
                tsmMoveDown.Enabled = False
                tsmMoveUp.Enabled = False
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
            Else
                ' Move up is offered only when the node has a sibling before it, and move down
                ' only when it has one after it. These are the same checks the move handlers use.
                If clickedNode.PrevNode Is Nothing Then
                    tsmMoveUp.Enabled = False
                    tsbMoveUp.Enabled = False
                Else
                    tsmMoveUp.Enabled = True
                    tsbMoveUp.Enabled = True
                End If
                If clickedNode.NextNode Is Nothing Then
                    tsmMoveDown.Enabled = False
                    tsbMoveDown.Enabled = False
                Else
                    tsmMoveDown.Enabled = True
                    tsbMoveDown.Enabled = True
                End If

                tsmDeleteFolder.Enabled = True
                tsmRenameFolder.Enabled = True
                tsmAddNewFolder.Enabled = True
                tsmEditComponentType.Enabled = True
            End If

            If (Not clickedNode Is Nothing) Then
                'Sets click's node same asdouble click
                ' This is specially use for "root node" which is very small 
                'and double click sometimes are not working for this node 
                If clickedNode.Nodes.Count > 0 And e.Clicks = 1 Then
                    If (clickedNode.IsExpanded) Then
                        clickedNode.Collapse()
                    Else
                        clickedNode.Expand()
                    End If
                End If
                ' With a node clicked, the menu opens at the node's top edge rather than at the
                ' exact mouse height.
                ContextMenuFolder.Show(TreeViewHyDwExplorer, New Point(e.X, clickedNode.Bounds.Y))
            Else
                ContextMenuFolder.Show(TreeViewHyDwExplorer, New Point(e.X, e.Y))
            End If
        End If
    End Sub
#End Region

    Private Sub tsmEditComponentType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmEditComponentType.Click
        If Not TreeViewHyDwExplorer.SelectedNode Is Nothing Then
            ' The dialog gets the selected folder's ID from its Tag and the current library's
            ' database path. The resource manager is set on the class before the dialog is built.
            Dim sDatabasePath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
            EditComponentType.SetResourceManager(oResManager)
            Dim oEditComponentType As New EditComponentType(TreeViewHyDwExplorer.SelectedNode.Tag, sDatabasePath, mvarIsSubSystem)
            oEditComponentType.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected folder with the sibling before it, first in the database through
    ''' ChangeNodeOrder and then in the tree. NodeSelectedProgramatcally is set while the tree is
    ''' changed and cleared at the end.
    ''' </summary>
    Private Sub tsmMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmMoveUp.Click, tsbMoveUp.Click
        NodeSelectedProgramatcally = True
        If Not TreeViewHyDwExplorer.SelectedNode Is Nothing Then
            Dim sDatabasePath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
            Dim tvwPrecedingNode As TreeNode = TreeViewHyDwExplorer.SelectedNode.PrevNode
            ' 1st node 
            If Not tvwPrecedingNode Is Nothing Then
                ' Folder Tags hold numeric folder IDs and are converted to Integer here.
                Dim M_tvwSelectedNodeFolderID As Integer = TreeViewHyDwExplorer.SelectedNode.Tag
                Dim m_tvwPrecedingNodeFolderID As Integer = tvwPrecedingNode.Tag

                Dim m_Library As New LibrariesData(sDatabasePath, String.Empty, Nothing, 0)
                m_Library.ChangeNodeOrder(M_tvwSelectedNodeFolderID, m_tvwPrecedingNodeFolderID)
                m_Library.Dispose()
                m_Library = Nothing
                'swap nodes
                Dim newnode As TreeNode = TreeViewHyDwExplorer.SelectedNode
                TreeViewHyDwExplorer.SelectedNode.Remove()

                If tvwPrecedingNode.Parent Is Nothing Then
                    ' Inserting at the preceding node's index puts the moved node before it. For
                    ' example, siblings A, B, C with C selected: after Remove the list is A, B, B
                    ' has index 1, and the insert gives A, C, B.
                    TreeViewHyDwExplorer.Nodes.Insert(tvwPrecedingNode.Index, newnode)
                Else
                    tvwPrecedingNode.Parent.Nodes.Insert(tvwPrecedingNode.Index, newnode)
                End If

                TreeViewHyDwExplorer.SelectedNode = newnode
            End If
        End If
        NodeSelectedProgramatcally = False
    End Sub
    ''' <summary>
    ''' Swaps the selected folder with the sibling after it, in the database and then in the tree,
    ''' the same way as the move up handler.
    ''' </summary>
    Private Sub tsmMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmMoveDown.Click, tsbMoveDown.Click
        NodeSelectedProgramatcally = True
        If Not TreeViewHyDwExplorer.SelectedNode Is Nothing Then
            Dim sDatabasePath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
            Dim tvwNextNode As TreeNode = TreeViewHyDwExplorer.SelectedNode.NextNode

            If Not tvwNextNode Is Nothing Then
                Dim M_tvwSelectedNodeFolderID As Integer = TreeViewHyDwExplorer.SelectedNode.Tag
                Dim m_tvwNextNodeFolderID As Integer = tvwNextNode.Tag

                Dim m_Library As New LibrariesData(sDatabasePath, String.Empty, Nothing, 0)
                m_Library.ChangeNodeOrder(M_tvwSelectedNodeFolderID, m_tvwNextNodeFolderID)
                m_Library.Dispose()
                m_Library = Nothing
                'swap nodes
                Dim newnode As TreeNode = TreeViewHyDwExplorer.SelectedNode
                TreeViewHyDwExplorer.SelectedNode.Remove()

                If tvwNextNode.Parent Is Nothing Then
                    ' After Remove, the next node's index has already dropped by one, so inserting
                    ' at index + 1 puts the moved node after it. For example, A, B, C with A
                    ' selected: after Remove the list is B, C, B has index 0, and the insert at 1
                    ' gives B, A, C.
                    TreeViewHyDwExplorer.Nodes.Insert(tvwNextNode.Index + 1, newnode)
                Else
                    tvwNextNode.Parent.Nodes.Insert(tvwNextNode.Index + 1, newnode)
                End If

                TreeViewHyDwExplorer.SelectedNode = newnode
            End If
        End If
        NodeSelectedProgramatcally = False
    End Sub

    Private Sub lblResultStatus_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblResultStatus.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Right-click on the result label opens the linked-models menu at the mouse.
            ContextMenuLinkedModels.Show(lblResultStatus, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Opens the Excel import dialog and links every model code it created to the symbol in
    ''' dgvLinkedModels.Tag.
    ''' </summary>
    Private Sub ImportModelDataLinkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportModelDataLinkToolStripMenuItem.Click, ImportModelDataLinkToolStripMenuItem1.Click
        Dim sDrawingName As String = String.Empty
        Dim ExcelSheetName As String = String.Empty
        Dim sVendor As String = String.Empty
        Dim sDatabase As String = String.Empty
        Dim sctDatabase As String = String.Empty
        Dim tmpLibName As String = mvarCurrentLibraryName
        Dim tmpLibID As Integer = mvarCurrentLibraryID
        ' A sub-library reads its database and links under its parent library. The name and the ID
        ' are switched together.
        If mvarParentLibraryID > 0 Then
            tmpLibName = mvarParentLibraryName
            tmpLibID = mvarParentLibraryID
        End If
        GetDatabaseNamebyLibraryName(tmpLibName, sctDatabase, sDatabase)

        ' Reads the symbol's Excel sheet name and vendor. The sheet name gives the application ID
        ' that the import dialog is opened with.
        GetSymbolDetailsByDrawingName(sDatabase, dgvLinkedModels.Tag, sDrawingName, ExcelSheetName, sVendor)

        Dim oHyDrwGenData As HyDrawDataManger.HyDrawGenData
        oHyDrwGenData = New HyDrawDataManger.HyDrawGenData("", Nothing, 0)
        Dim mApplicationID As Integer = oHyDrwGenData.GetApplicationID(ExcelSheetName)
        oHyDrwGenData.Dispose()
        oHyDrwGenData = Nothing

        Try
            ImportfromExcel.SetResourceManager(oResManager)
            Dim objImportfromExcel As New ImportfromExcel(mApplicationID, sVendor, True, True)
            objImportfromExcel.ShowDialog()
            Try
                ' The created IDs are read only after the modal dialog closes. When no IDs come
                ' back, nothing is linked and the grid is not reloaded.
                Dim arrCodeID As Integer() = objImportfromExcel.NewModelCodeIDArray()
                If Not arrCodeID Is Nothing Then

                    Dim c_Component As New HyDrawDataManger.ComponentData("", Nothing, 0)

                    For iInd As Integer = 0 To arrCodeID.Length - 1
                        ' Each new model code is linked to the symbol under tmpLibID, and the grid
                        ' is reloaded once after all of them.
                        c_Component.LinkComponentToSymbol(dgvLinkedModels.Tag, arrCodeID(iInd), tmpLibID)
                    Next
                    c_Component.Dispose()
                    c_Component = Nothing
                    PopulateLinkedModelsData(dgvLinkedModels.Tag)
                End If

            Catch ex As Exception

            End Try

            objImportfromExcel = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tbsSaveDataDropDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbsSaveDataDropDown.Click
        saveModelData(True)
    End Sub
    ''' <summary>
    ''' Saves the model being edited. The model code ID is looked up from strSelectedmodelCode, and
    ''' EditModelProperties1 does the save. The function returns False when SaveModel fails. On
    ''' success it sets oIsDeleted and reloads the linked models grid before returning True.
    ''' </summary>
    Private Function saveModelData(ByVal ShowpromptForReqData As Boolean) As Boolean
        Dim oComponent As New HyDrawDataManger.ComponentData("", Nothing, 0)
        Dim ModelCodeID As Integer = oComponent.getModelCodeIDbyModelCode(strSelectedmodelCode)
        oComponent.Dispose()
        oComponent = Nothing

        If (EditModelProperties1.SaveModel(ModelCodeID, ShowpromptForReqData) = True) Then
            oIsDeleted = True
            PopulateLinkedModelsData(dgvLinkedModels.Tag)
        Else
            Return False
        End If

        Return True
    End Function

    Private Sub butManageLibrary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butManageLibrary.Click
        ' The grid is unbound and garbage collection is forced before the modal library manager
        ' opens.
        dgvLinkedModels.DataSource = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()
        fManageSymbolLibrary.SetResourceManager(oResManager)
        Dim frmManageSymbolLibrary As New fManageSymbolLibrary
        frmManageSymbolLibrary.ShowDialog(Me)
        ' The open library is found again by its ID, which a rename keeps.
        mvarCurrentLibraryName = myLibrary.GetNameByLibraryID(mvarCurrentLibraryID)
        ' The library drop-down is rebuilt after the dialog closes, because libraries may have
        ' been added, removed or renamed.
        PopulateLibraryDropDown()
    End Sub

    Private Sub tsmCopyAllLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCopyAllLink.Click
        ' Links are read by file name without extension, under the parent library ID when one is
        ' set, as they are shown and pasted.
        Dim sDrawingName As String = oUtility.GetFileName(dgvLinkedModels.Tag)
        sDrawingName = oUtility.GetFileNameWithOutExt(sDrawingName)
        Dim oComponent As New HyDrawDataManger.ComponentData("", Nothing, 0)
        Dim dt As DataTable = oComponent.GetModelDataLinkedToSymbol(sDrawingName, If(mvarParentLibraryID > 0, mvarParentLibraryID, mvarCurrentLibraryID))
        If dt.Rows.Count > 0 Then
            ' The links are put on the clipboard as a DataTable under the format name "CopieData",
            ' which tsmPastAllLink_Click reads back. An empty result leaves the clipboard and the
            ' paste item unchanged.
            Clipboard.SetData("CopieData", dt)
            tsmPaste.Enabled = True
        End If
        oComponent.Dispose()
        oComponent = Nothing
    End Sub

    Private Sub tsmPastAllLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmPaste.Click
        Dim dt As DataTable = Nothing
        ' The clipboard is cleared once it has been read, so each copy can be pasted only once.
        If Clipboard.ContainsData("CopieData") Then
            dt = CType(Clipboard.GetData("CopieData"), DataTable)
            Clipboard.Clear()
        End If
        If dt Is Nothing Then
            Exit Sub
        End If

        Dim tmpLibID As Integer = mvarCurrentLibraryID
        If mvarParentLibraryID > 0 Then
            tmpLibID = mvarParentLibraryID
        End If
        Dim ModelCodeID As String
        Dim oComponent As New HyDrawDataManger.ComponentData("", Nothing, 0)
        For iIndex As Integer = 0 To dt.Rows.Count - 1
            ' The first column of each copied row holds the model code ID that is linked to the
            ' symbol shown now.
            ModelCodeID = dt.Rows(iIndex)(0)
            oComponent.LinkComponentToSymbol(dgvLinkedModels.Tag, ModelCodeID, tmpLibID)
        Next
        oComponent.Dispose()
        oComponent = Nothing
        PopulateLinkedModelsData(dgvLinkedModels.Tag)
    End Sub

#Region "Search"
    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        MonthCalendar1.Hide()
        butCloseCalender.Hide()
        ' A range is shown as "start .. end", and a single day as one date. btnSearch_Click reads
        ' the dates from the calendar, not from this text.
        If Not MonthCalendar1.SelectionStart.ToShortDateString = MonthCalendar1.SelectionEnd.ToShortDateString Then
            txtDate.Text = MonthCalendar1.SelectionStart.ToShortDateString + " .. " + MonthCalendar1.SelectionEnd.ToShortDateString
        Else
            txtDate.Text = MonthCalendar1.SelectionStart.ToShortDateString
        End If

    End Sub

    Private Sub btnSelectDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDate.Click
        If MonthCalendar1.Visible Then
            MonthCalendar1.Hide()
            butCloseCalender.Hide()
        Else
            MonthCalendar1.Show()
            ' Places the calendar so that its right edge lines up with the date button's right
            ' edge. The close button goes in the calendar's lower right corner, 4 px in from each
            ' side.
            MonthCalendar1.Left = btnSelectDate.Left - MonthCalendar1.Width + btnSelectDate.Width
            butCloseCalender.Top = MonthCalendar1.Top + MonthCalendar1.Height - butCloseCalender.Height - 4
            butCloseCalender.Left = MonthCalendar1.Left + MonthCalendar1.Width - butCloseCalender.Width - 4
            butCloseCalender.Show()
            butCloseCalender.BringToFront()
        End If
    End Sub

    Private Sub ExColButtonDisplayProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExColButtonDisplayProp.Click
        ' Collapsing the search options leaves 25 px below the splitter, and expanding them gives
        ' 240 px.
        If SplitContainerSearchOptions.Panel2Collapsed = False Then
            SplitContnrLibSearch.SplitterDistance = SplitContnrLibSearch.Height - 25
            SplitContainerSearchOptions.Panel2Collapsed = True
            ExColButtonDisplayProp.ImageIndex = 1
        Else
            SplitContnrLibSearch.SplitterDistance = SplitContnrLibSearch.Height - 240
            SplitContainerSearchOptions.Panel2Collapsed = False
            ExColButtonDisplayProp.ImageIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs a symbol search with any mix of date range, component type and model code or
    ''' description. The results are shown in the symbol list instead of a folder's contents, and
    ''' the search button is disabled until the search ends.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        dgvLinkedModels.DataSource = Nothing
        dgvLinkedModels.Tag = ""
        btnSearch.Enabled = False
        Dim sConnString As String = String.Empty
        Dim sDatabaseName As String = String.Empty
        sDatabaseName = String.Empty
        'Finding the DatabaseName
        GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, sConnString, sDatabaseName)

        Dim oLibData As LibrariesData
        oLibData = New LibrariesData(sDatabaseName, String.Empty, Nothing, 0)
        ' When no date is chosen, both dates keep the Date default, 1/1/0001, and are passed on
        ' that way.
        Dim SearchStartDate, SearchEndDate As Date
        Dim CurrentDate As Date = Date.Now
        Dim currentShortDate As String = CurrentDate.ToShortDateString
        If Not txtDate.Text = String.Empty Then
            SearchStartDate = MonthCalendar1.SelectionStart
            SearchEndDate = MonthCalendar1.SelectionEnd
            ' SelectionEnd is midnight of the chosen day. When that day is today, the end becomes
            ' the current time, so symbols made earlier today still fall within the range.
            If txtDate.Text.Equals(currentShortDate) Then
                SearchEndDate = CurrentDate
            End If
        End If

        ' -1 means no component type was chosen. Otherwise SelectedValue is taken from the combo's
        ' ID column.
        Dim ComponentTypeid As Integer = -1
        If cmbComponentType.Text.Trim <> String.Empty Then
            ComponentTypeid = cmbComponentType.SelectedValue
        End If

        Dim dtModels As DataTable = Nothing
        Dim oComponentData As New HyDrawDataManger.ComponentData("", Nothing, 0)
        ' A model table is built only when a code or a description is given. Otherwise dtModels
        ' stays Nothing when it is passed to SearchForSymbols.
        If TxtModelCode.Text.Trim <> String.Empty Or txtModelDescription.Text.Trim <> String.Empty Then
            Dim libID As Integer = mvarCurrentLibraryID
            If mvarParentLibraryID <> 0 Then
                libID = mvarParentLibraryID
            End If
            dtModels = oComponentData.GetSymbolsLinkedToModelCode(TxtModelCode.Text.Trim, txtModelDescription.Text.Trim, ComponentTypeid, libID)
        End If

        oComponentData.Dispose()
        oComponentData = Nothing

        Dim dtSearchedSymbol As DataTable = oLibData.SearchForSymbols(SearchStartDate, SearchEndDate, ComponentTypeid, dtModels)
        If Not dtSearchedSymbol Is Nothing Then
            If dtSearchedSymbol.Rows.Count > 0 Then

                Dim iSearchedItems As Integer = dtSearchedSymbol.Rows.Count
                Const SearchItemsMaxCount = 1000
                ' At most 1000 results are shown. For example, 1500 matches gives a message naming
                ' 1500, and ShowSymbols is called with 1000. Otherwise it is called with 0.
                If iSearchedItems > SearchItemsMaxCount Then
                    Dim strsearchComplete As String = oResManager.GetString("ThereAre") & " " & dtSearchedSymbol.Rows.Count & " " & oResManager.GetString("SymbolsMatchingToSearchCriteria")
                    strsearchComplete = strsearchComplete & Environment.NewLine & oResManager.GetString("First1000ItemsAreDisplayedRefineTheSearchCriteriaForMoreAccurateResult")
                    MsgBox(strsearchComplete, MsgBoxStyle.OkOnly, DIALOUGEMESSAGE)
                    SearchedSymbolsViews = True
                    ShowSymbols(dtSearchedSymbol, SearchItemsMaxCount)
                Else
                    SearchedSymbolsViews = True
                    ShowSymbols(dtSearchedSymbol, 0)
                End If

                SymblSearched = True
                ' Cut, copy and paste of symbols are turned off while search results are shown.
                TsmCutSymbl.Enabled = False
                TsmCopySymbl.Enabled = False
                TsmPasteSymbl.Enabled = False
            Else
                MsgBox(oResManager.GetString("SearchIsCompleteThereIsNoResultToDisplay") & Environment.NewLine & oResManager.GetString("ChangeTheSearchCriteriaAndTryAgain"), MsgBoxStyle.OkOnly, DIALOUGEMESSAGE)
                ListViewHyDwExplorer.Items.Clear()
            End If
        Else
            MsgBox(oResManager.GetString("SearchIsCompleteThereIsNoResultToDisplay") & Environment.NewLine & oResManager.GetString("ChangeTheSearchCriteriaAndTryAgain"), MsgBoxStyle.OkOnly, DIALOUGEMESSAGE)
            ListViewHyDwExplorer.Items.Clear()
        End If
        ' No folder stays selected, since the list no longer shows one folder's contents.
        TreeViewHyDwExplorer.SelectedNode = Nothing
        oLibData.Dispose()
        oLibData = Nothing
        btnSearch.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the component type combo with the types that the current library's symbols use. The
    ''' folder actions are enabled only when the library's connection is open.
    ''' </summary>
    Private Sub populateComponentType()
        Dim sConnString As String = String.Empty
        Dim sDatabaseName As String = String.Empty
        sDatabaseName = String.Empty
        'Finding the DatabaseName
        GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, sConnString, sDatabaseName)

        Dim oLibData As LibrariesData
        oLibData = New LibrariesData(sDatabaseName, String.Empty, Nothing, 0)
        If oLibData Is Nothing Then
            Exit Sub
        End If
        ' Open is 1 and Closed is 0 in ConnectionState, so assigning it to Enabled turns these
        ' controls on only for an open connection.
        tsbCreateNewFolder.Enabled = oLibData.oConn.State
        ContextMenuFolder.Enabled = oLibData.oConn.State
        Dim dtLibTypes As DataTable = oLibData.GetComponentTypeIDsUsed()
        oLibData.Dispose()
        oLibData = Nothing
        cmbComponentType.DataSource = Nothing
        cmbComponentType.Items.Clear()

        If Not dtLibTypes Is Nothing AndAlso dtLibTypes.Rows.Count > 0 Then
            Dim oComponentData As New HyDrawDataManger.ComponentData("", Nothing, 0)
            If oComponentData Is Nothing Then
                Exit Sub
            End If
            Dim datatablecomponetType As DataTable = oComponentData.GetComponentTypeNames(dtLibTypes)
            oComponentData.Dispose()
            oComponentData = Nothing

            ' Rows with ComponentTypeID 0 have no type name to look up, so a "None" entry with
            ' value 0 is put at the top. Column 0 holds the shown name and column 1 the ID, as
            ' bound below.
            Dim alltypes As DataRow() = dtLibTypes.Select("ComponentTypeID = 0")
            If alltypes.Length > 0 Then
                Dim dr As DataRow = datatablecomponetType.NewRow
                dr(0) = "None"
                dr(1) = 0
                datatablecomponetType.Rows.InsertAt(dr, 0)
            End If

            cmbComponentType.DataSource = datatablecomponetType
            cmbComponentType.ValueMember = datatablecomponetType.Columns(1).ColumnName
            cmbComponentType.DisplayMember = datatablecomponetType.Columns(0).ColumnName
            ' Nothing is selected at first, which leaves the search disabled until a criterion is
            ' given.
            cmbComponentType.SelectedIndex = -1
            tsbMoveDown.Enabled = True
            tsbMoveUp.Enabled = True
        Else
            ' The move buttons are turned off when the library has no component types in use.
            tsbMoveDown.Enabled = False
            tsbMoveUp.Enabled = False
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' The date text is emptied, but the calendar selection is kept. btnSearch_Click only reads
        ' the calendar when this text is not empty.
        txtDate.Text = String.Empty
        ' Set twice: on the data-bound combo the first -1 selects the first entry again (Mono).
        cmbComponentType.SelectedIndex = -1
        cmbComponentType.SelectedIndex = -1
        TxtModelCode.Text = String.Empty
        txtModelDescription.Text = String.Empty
        ListViewHyDwExplorer.Items.Clear()
        TreeViewHyDwExplorer.SelectedNode = Nothing
    End Sub

    Private Sub butCloseCalender_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCloseCalender.Click
        MonthCalendar1.Hide()
        butCloseCalender.Hide()
    End Sub

    ''' <summary>
    ''' Search and Clear are disabled only when the date, model code and description are all blank
    ''' and no component type is selected. Any one criterion enables both.
    ''' </summary>
    Private Sub enableOrDisableSearch()
        If txtDate.Text.Trim = String.Empty And TxtModelCode.Text.Trim = String.Empty And txtModelDescription.Text.Trim = String.Empty And cmbComponentType.SelectedIndex < 0 Then
            btnSearch.Enabled = False
            btnClear.Enabled = False
        Else
            btnSearch.Enabled = True
            btnClear.Enabled = True
        End If
    End Sub

    Private Sub cmbComponentType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbComponentType.SelectedIndexChanged
        enableOrDisableSearch()
    End Sub

    Private Sub txtDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        enableOrDisableSearch()
    End Sub

    Private Sub TxtModelCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtModelCode.TextChanged, _
         txtModelDescription.TextChanged
        enableOrDisableSearch()
    End Sub

#End Region

End Class
