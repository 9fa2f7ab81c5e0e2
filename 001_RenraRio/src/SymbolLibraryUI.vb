' Lets the user browse and edit a symbol library: a list of libraries, a tree of folders, a list
' of symbol pictures, and a grid of the models linked to the chosen symbol with an editor for that
' model's properties. Choosing a library saves it as the default, reloads the component types and
' calls SelectDatabase, which rebuilds the data layer and the folder tree. Choosing a folder fills
' the picture list through ViewPageDetails and ShowSymbols. Choosing a symbol fills the model grid
' through PopulateLinkedModelsData, and the grid's selection then fills the model editor. When the
' current library has a parent library, links are read and written under the parent's ID, and the
' grid's Tag holds the symbol's .gif path that every link action uses. The shared resource manager
' must be set through SetResourceManager before the control loads, because Load and every dialog
' read their texts from it.
Imports HyDrawDataManger
Imports HyDrawLibraryManager_AddGeometry
Imports System.Windows.Forms
Imports VestLocalization
Imports System.IO
Imports HyDraw_Library_Manager_Utility

Partial Public Class SymbolLibraryUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pictures keyed by list item index. Escape after a cut empties it, and deleting a symbol
    ''' drops the entry stored under that symbol's index.
    ''' </summary>
    Private itemImgIndxNImg As Dictionary(Of Integer, Image)
    ''' <summary>
    ''' Subsystem mode sets the texts and hidden items in Load, decides which libraries the combo
    ''' lists, and decides how the database path for editing a symbol is built.
    ''' </summary>
    Private mvarIsSubSystem As Boolean
    Private mvarCurrentLibraryName As String
    ''' <summary>
    ''' The ID of the current library. Links use it only when the parent library ID below is 0 or
    ''' less.
    ''' </summary>
    Private mvarCurrentLibraryID As Integer
    ''' <summary>
    ''' Above 0 when the current library is based on another library. Link lookups, link writes and
    ''' link deletes then use this ID and the parent's name instead of the current ones.
    ''' </summary>
    Private mvarParentLibraryID As Integer
    Private mvarParentLibraryName As String
    ''' <summary>
    ''' True while the grid's data source is being replaced, so that SelectionChanged shows no model
    ''' for the transient rows.
    ''' </summary>
    Private mvarUpdatingLinkedModelList As Boolean
    ''' <summary>
    ''' True while PopulateLibraryDropDown sets the combo's selection itself, so that this selection
    ''' is not saved as the default library.
    ''' </summary>
    Private mvarListingLibraries As Boolean
    ''' <summary>
    ''' Used as the title of the confirmation message boxes.
    ''' </summary>
    Private DIALOUGEMESSAGE As String
    ''' <summary>
    ''' Set False when a folder's symbols are shown. While it is True, emptying the symbol selection
    ''' also clears the tree selection.
    ''' </summary>
    Private SearchedSymbolsViews As Boolean
    ''' <summary>
    ''' Drawing names of the parent library. A deleted symbol's files stay on disk when its name
    ''' appears here. SelectDatabase sets it to an empty collection when there is no parent.
    ''' </summary>
    Private ParentLibraryDrawingNames As Collection
    ''' <summary>
    ''' Set True by every delete and save action, and reset to False when a model row is shown in
    ''' the editor.
    ''' </summary>
    Private oIsDeleted As Boolean
    ''' <summary>
    ''' Shared, so one resource manager serves every instance of the control and every dialog it
    ''' opens.
    ''' </summary>
    Private Shared oResManager As ResManager
    ''' <summary>
    ''' Model code from the first cell of the first selected grid row.
    ''' </summary>
    Private strSelectedmodelCode As String
    ''' <summary>
    ''' True while more than one symbol is selected.
    ''' </summary>
    Private MultiplSymblSelectd As Boolean
    ''' <summary>
    ''' The value 1 is the one checked. With it, Escape clears the copy stores, an empty selection
    ''' keeps Copy enabled, and deleting a symbol also trims the picture store.
    ''' </summary>
    Private cutSymbol As Integer
    ''' <summary>
    ''' Follows the Control modifier on every key down and key up in the symbol list.
    ''' </summary>
    Private ctrlKeyDown As Boolean
    ''' <summary>
    ''' Drawing names held for pasting. A symbol's name is removed when that symbol is deleted.
    ''' </summary>
    Private dwgsList As Collection
    ''' <summary>
    ''' Copied symbol tables keyed by .gif path. When a delete leaves it empty, Paste is disabled.
    ''' </summary>
    Private copiedSymbolsGif As Dictionary(Of String, DataTable)
    ''' <summary>
    ''' While True, selecting symbols does not enable Copy, Cut, Edit or Delete.
    ''' </summary>
    Private SymblSearched As Boolean

    Friend WithEvents tsbEditSymbolProp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsmCutSymbl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmCopySymbl As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Its Tag is compared with the chosen library name when the library changes, so that Paste
    ''' stays enabled only within that library.
    ''' </summary>
    Friend WithEvents TsmPasteSymbl As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Keyboard shortcuts of the symbol list. Ctrl+C, Ctrl+X and Ctrl+V click the matching menu
    ''' items, so they share one code path with the menus and with drag and drop. Ctrl+A selects
    ''' every item, Delete runs the delete handler, and Escape abandons a pending cut.
    ''' </summary>
    Private Sub ListViewHyDwExplorer_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewHyDwExplorer.KeyDown
        Cursor = Cursors.WaitCursor
        Me.ctrlKeyDown = e.Control
        ' Multiple selection is allowed only while Ctrl is held. Any key pressed without Ctrl
        ' turns it off again, and KeyUp does not change it.
        ListViewHyDwExplorer.MultiSelect = e.Control
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    TsmCopySymbl.PerformClick()
                Case Keys.X
                    TsmCutSymbl.PerformClick()
                Case Keys.V
                    ' Ctrl+V does nothing while Paste is disabled, for example after switching to
                    ' another library.
                    If TsmPasteSymbl.Enabled Then TsmPasteSymbl.PerformClick()
                Case Keys.A
                    ' Batching the updates makes the list repaint once instead of once per item.
                    ' Each item's Selected change still raises SelectedIndexChanged.
                    ListViewHyDwExplorer.BeginUpdate()
                    For Each lstItm As ListViewItem In ListViewHyDwExplorer.Items
                        lstItm.Selected = True
                    Next
                    ListViewHyDwExplorer.EndUpdate()
            End Select
        ElseIf e.KeyCode = Keys.Delete AndAlso tsbDeleteSymbol.Enabled Then
            ' Goes through the same handler as the button. That handler ignores its sender and
            ' arguments, so passing Nothing for the arguments is harmless.
            tsbDeleteSymbol_Click(tsmDeleteSymbol, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            Me.chngSymbolClrToWindow()
            ' Only after a cut are the three stores emptied and Paste disabled. Each store is
            ' tested for Nothing first, since it may never have been created.
            If Me.cutSymbol = 1 Then
                If IsNothing(Me.itemImgIndxNImg) = False AndAlso Me.itemImgIndxNImg.Count > 0 Then Me.itemImgIndxNImg.Clear()
                If IsNothing(Me.dwgsList) = False AndAlso Me.dwgsList.Count > 0 Then Me.dwgsList.Clear()
                If IsNothing(Me.copiedSymbolsGif) = False AndAlso Me.copiedSymbolsGif.Count > 0 Then Me.copiedSymbolsGif.Clear()
                Me.TsmPasteSymbl.Enabled = False
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub ListViewHyDwExplorer_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListViewHyDwExplorer.KeyUp
        ' Keeps the Ctrl flag correct after Ctrl is released. MultiSelect stays as KeyDown left
        ' it.
        Me.ctrlKeyDown = e.Control
    End Sub

    ''' <summary>
    ''' Sets the toolbar and menu state from the number of selected symbols. With none selected, the
    ''' grid and its Tag are cleared, so link actions have no symbol to act on. With one or more,
    ''' the models of the first selected symbol are loaded. For example, selecting three items
    ''' disables Edit Properties, sets the multiple-selection flag and shows the first item's
    ''' models.
    ''' </summary>
    Private Sub ListViewHyDwExplorer_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListViewHyDwExplorer.SelectedIndexChanged
        Dim iSelectdItmCount As Integer = ListViewHyDwExplorer.SelectedItems.Count
        If iSelectdItmCount = 0 Then
            If Me.cutSymbol = 1 Then
                ' After a cut, Copy stays enabled even when nothing is selected.
                TsmCopySymbl.Enabled = True
            Else
                TsmCopySymbl.Enabled = False
            End If
            TsmCutSymbl.Enabled = False
            tsbEditSymbolProp.Enabled = False
            tsbDeleteSymbol.Enabled = False
            ' Setting the source to Nothing raises DataSourceChanged, which disables the Link and
            ' Delete Link buttons.
            dgvLinkedModels.DataSource = Nothing
            dgvLinkedModels.Tag = ""
            lblResultStatus.Visible = False
            tsmEditSymbolProperties.Enabled = False
            tsmCopyAllLink.Enabled = False
            If SearchedSymbolsViews Then
                TreeViewHyDwExplorer.SelectedNode = Nothing
            End If
            MultiplSymblSelectd = False
        Else
            If iSelectdItmCount = 1 Then
                ' Edit Properties works on a single symbol, so it is enabled only when exactly one
                ' is selected.
                tsmEditSymbolProperties.Enabled = True
            Else
                tsmEditSymbolProperties.Enabled = False
            End If
            If Me.SymblSearched = False Then
                Me.TsmCopySymbl.Enabled = True : Me.TsmCutSymbl.Enabled = True : tsbEditSymbolProp.Enabled = True : tsbDeleteSymbol.Enabled = True
            End If
            MultiplSymblSelectd = If(ListViewHyDwExplorer.SelectedItems.Count > 1, True, False)
            tsmCopyAllLink.Enabled = True
            ' Called directly to focus the list and refill the grid from the first selected
            ' symbol, because a selection change made by keyboard raises no Click.
            ListViewHyDwExplorer_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Link Model is enabled whenever the grid has a source. Delete Link is only turned off here,
    ''' because enabling it depends on a current row and is left to SelectionChanged.
    ''' </summary>
    Private Sub dgvLinkedModels_DataSourceChanged(sender As Object, e As System.EventArgs) Handles dgvLinkedModels.DataSourceChanged
        If dgvLinkedModels.DataSource Is Nothing Then
            tsbDeleteLink.Enabled = False
            tsbLinkModel.Enabled = False
        Else
            tsbLinkModel.Enabled = True
        End If
    End Sub

    Private Sub dgvLinkedModels_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvLinkedModels.MouseUp
        ' The menu opens only for the right button and only when the grid has data. Its Delete
        ' Link item is enabled by whether a row is selected.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If dgvLinkedModels.SelectedRows.Count > 0 Then
                tsmDeleteLink.Enabled = True
            Else
                tsmDeleteLink.Enabled = False
            End If
            If dgvLinkedModels.DataSource IsNot Nothing Then

                ContextMenuLinkedModels.Show(dgvLinkedModels, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub dgvLinkedModels_RowLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLinkedModels.RowLeave
    End Sub


    Private Sub dgvLinkedModels_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvLinkedModels.SelectionChanged
        ' Pending edits of the model that was shown are saved first, because the editor is cleared
        ' just after. The editor panel then stays disabled unless a selected row is found.
        SaveModelDataChanges()
        EditModelProperties1.Clear()
        tsbDeleteLink.Enabled = False
        SplitContainerLinkedModels.Panel2.Enabled = False
        ' While the grid is being refilled, everything stays cleared. PopulateLinkedModelsData
        ' calls this handler again once the flag is reset.
        If mvarUpdatingLinkedModelList = False Then
            If dgvLinkedModels.CurrentRow Is Nothing = False AndAlso dgvLinkedModels.CurrentRow.Index >= 0 Then
                tsbDeleteLink.Enabled = True
                If dgvLinkedModels.SelectedRows.Count > 0 Then
                    ' Column 0 is ModelCode, because PopulateLinkedModelsData builds the grid with
                    ' ModelCode, Description and Manufacturer in that order.
                    strSelectedmodelCode = CStr(dgvLinkedModels.SelectedRows(0).Cells(0).Value)
                    EditModelProperties1.ShowModelProperties(strSelectedmodelCode)
                    SplitContainerLinkedModels.Panel2.Enabled = True
                    oIsDeleted = False
                Else
                    EditModelProperties1.Clear()
                    tsbDeleteLink.Enabled = False
                    SplitContainerLinkedModels.Panel2.Enabled = False
                End If
            Else
                EditModelProperties1.Clear()
                tsbDeleteLink.Enabled = False
                SplitContainerLinkedModels.Panel2.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Links an existing model to the symbol in the grid's Tag. The library name, its database path
    ''' and the symbol's type and component type are looked up first, because the link dialog needs
    ''' them. The grid is refilled only when the dialog returns OK.
    ''' </summary>
    Private Sub tsbLinksModel_ButtonClick(sender As System.Object, e As System.EventArgs) Handles tsbLinkModel.ButtonClick, LinkAnExistingModeldropdwn.Click, tsmLinkExistingModel.Click
        Dim libraryDatabasePath As String = String.Empty
        Dim symbolType As String = String.Empty
        Dim componentType As String = String.Empty
        Dim databasePath As String = String.Empty
        Dim dataType As String = String.Empty
        Dim LibraryName As String
        ' With a parent library ID of 5, the parent's name is used. With 0, the current library's
        ' name is used.
        LibraryName = If(mvarParentLibraryID > 0, mvarParentLibraryName, mvarCurrentLibraryName)
        GetDatabaseNamebyLibraryName(LibraryName, dataType, databasePath)
        GetSymbolDetailsByDrawingName(databasePath, CStr(dgvLinkedModels.Tag), libraryDatabasePath, symbolType, componentType)
        Dim oSymbolDataLink As AddSymbolDataLink
        ' The shared resource manager is handed over before the dialog is built, since the dialog
        ' reads its texts while being constructed.
        AddSymbolDataLink.SetResourceManager(oResManager)
        oSymbolDataLink = New AddSymbolDataLink(symbolType, LibraryName, componentType, CStr(dgvLinkedModels.Tag), mvarIsSubSystem)
        If oSymbolDataLink.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PopulateLinkedModelsData(CStr(dgvLinkedModels.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Returns the Path, application name and component type of the symbol through the ByRef
    ''' arguments. When a connection is closed, the method returns early and leaves the outputs as
    ''' the caller passed them. When there are several rows, the last one wins. With no rows, the
    ''' outputs are unchanged. A failed field, such as a null or non-numeric ID, yields an empty
    ''' string for that field only.
    ''' </summary>
    Private Sub GetSymbolDetailsByDrawingName(ByVal strDatabasePath As String, ByVal strDrawingName As String, ByRef strPath As String, ByRef strSymbolType As String, ByRef strComponentType As String)
        Dim oHyDrGenData As HyDrawGenData = New HyDrawGenData
        If oHyDrGenData.oConn.State = ConnectionState.Closed Then Exit Sub
        Dim oCompData As ComponentData = New ComponentData
        If oCompData.oConn.State = ConnectionState.Closed Then oHyDrGenData.Dispose() : Exit Sub
        Dim oLibData As LibrariesData = New LibrariesData(strDatabasePath)
        If oLibData.oConn.State = ConnectionState.Closed Then oCompData.Dispose() : oHyDrGenData.Dispose() : Exit Sub
        Dim oSymbolDetails As DataTable = oLibData.GetSymbolDetailsByDrawingName(strDrawingName)
        ' The library connection is released right after the query. The other two stay open for
        ' the per-row name lookups and are disposed after the loop.
        oLibData.Dispose() : oLibData = Nothing
        For i As Integer = 0 To oSymbolDetails.Rows.Count - 1
            Try
                strPath = CStr(oSymbolDetails.Rows(i)("Path"))
            Catch ex As Exception
                strPath = ""
            End Try
            Try
                ' Application ID and component type ID are turned into names through the general
                ' and component data objects.
                strSymbolType = oHyDrGenData.GetApplicationName(CInt(oSymbolDetails.Rows(i)("ApplicationID")))
            Catch ex As Exception
                strSymbolType = ""
            End Try
            Try
                strComponentType = oCompData.GetCompTypeFromCompTypeID(CInt(oSymbolDetails.Rows(i)("ComponentTypeID")))
            Catch ex As Exception
                strComponentType = ""
            End Try
        Next
        oCompData.Dispose() : oCompData = Nothing
        oHyDrGenData.Dispose() : oHyDrGenData = Nothing
    End Sub

    Private Sub SymbolLibraryUI_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The display-properties toggle runs first, as if it had been clicked. The rest of the
        ' method sets texts from the resource manager, so SetResourceManager must have been called
        ' before Load.
        ExColButtonDisplayProp_Click(ExColButtonDisplayProp, Nothing)
        ' Subsystem mode renames the edit actions to subsystem type, disables library management
        ' and the library combo, and hides model-link import, search options and symbol import.
        If mvarIsSubSystem Then
            tsmEditSymbolProperties.Text = oResManager.GetString("EditSubSystemType")
            tsbEditSymbolProp.Text = oResManager.GetString("EditSubSystemType")
            butManageLibrary.Enabled = False
            cmboLibrary.Enabled = False
            Label5.Text = oResManager.GetString("SubSystemType")
            tsbEditSymbolProp.ToolTipText = oResManager.GetString("EditSubSystemType")
            ImportModelDataLinkToolStripMenuItem1.Visible = False
            ImportModelDataLinkToolStripMenuItem.Visible = False
            SplitContainerSearchOptions.Visible = False
            tsmImportSymbol.Visible = False
        Else
            tsmEditSymbolProperties.Text = oResManager.GetString("EditComponentType")
            tsbEditSymbolProp.Text = oResManager.GetString("EditComponentType")
            tsbEditSymbolProp.ToolTipText = oResManager.GetString("EditComponentType")
            butManageLibrary.Enabled = True
            cmboLibrary.Enabled = True
        End If
        ' Both splitters are widened to 7 pixels. The list splitter is then placed at 329/716 of
        ' the width, using integer division: a width of 1432 gives 658.
        SplitContainerListView.SplitterWidth = 7
        SplitContainerLinkedModels.SplitterWidth = 7
        ' Mono's autoscaling squeezes the linked models to 25 px; they get back their designed share.
        SplitContainerListView.SplitterDistance = SplitContainerListView.Width * 329 \ 716
    End Sub

    ''' <summary>
    ''' Creates a folder under the selected folder, or at the root when nothing is selected, in
    ''' which case ParentNodeID keeps the dialog's default. On OK, the new node's Tag gets the
    ''' dialog's NodeID, so later selection and deletion work with the folder's ID.
    ''' </summary>
    Private Sub CreateNewFolder(sender As Object, e As System.EventArgs) Handles tsbCreateNewFolder.Click, tsmAddNewFolder.Click
        FNewUserMenuItem.SetResourceManager(oResManager)
        Dim oForm As New FNewUserMenuItem
        If TreeViewHyDwExplorer.SelectedNode IsNot Nothing Then
            oForm.ParentNodeID = CInt(TreeViewHyDwExplorer.SelectedNode.Tag)
        End If
        oForm.LibraryName = mvarCurrentLibraryName
        If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim oNode As TreeNode
            ' A parent ID above 0 came from the selected node, so the new node is added under that
            ' same node.
            If oForm.ParentNodeID > 0 Then
                oNode = TreeViewHyDwExplorer.SelectedNode.Nodes.Add(oForm.TextBoxNodeName.Text)
            Else
                oNode = TreeViewHyDwExplorer.Nodes.Add(oForm.TextBoxNodeName.Text)
            End If
            oNode.Tag = oForm.NodeID
        End If
    End Sub

    ''' <summary>
    ''' Renames the selected folder. The dialog gets the folder's ID, its parent's ID (a root folder
    ''' leaves ParentNodeID unset) and the library name. Only the node's text is changed here, after
    ''' OK.
    ''' </summary>
    Private Sub RenameFolder(sender As Object, e As System.EventArgs) Handles tsbRenameFolder.Click, tsmRenameFolder.Click
        FEditUserMenuItem.SetResourceManager(oResManager)
        If TreeViewHyDwExplorer.SelectedNode Is Nothing Then Exit Sub
        Dim oForm As New FEditUserMenuItem(TreeViewHyDwExplorer.SelectedNode.Text)
        If TreeViewHyDwExplorer.SelectedNode IsNot Nothing Then
            oForm.NodeID = CInt(TreeViewHyDwExplorer.SelectedNode.Tag)
        End If
        If TreeViewHyDwExplorer.SelectedNode.Parent IsNot Nothing Then
            oForm.ParentNodeID = CInt(TreeViewHyDwExplorer.SelectedNode.Parent.Tag)
        End If
        oForm.LibraryName = mvarCurrentLibraryName
        If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            TreeViewHyDwExplorer.SelectedNode.Text = oForm.TextBoxName.Text
        End If
    End Sub

    ''' <summary>
    ''' Creates a new model and links it to the symbol in the grid's Tag, under the parent library
    ''' when there is one. The symbol's application name is turned into an ID for the new-model
    ''' dialog. On OK, the returned model ID is linked and the grid refilled.
    ''' </summary>
    Private Sub tsbCreateNewModelAndLink_Click(sender As System.Object, e As System.EventArgs) Handles tsbCreateNewModelAndLink.Click, tsmCreateNewModelLink.Click
        Dim libraryDatabasePath As String = String.Empty
        Dim symbolType As String = String.Empty
        Dim componentType As String = String.Empty
        Dim databasePath As String = String.Empty
        Dim dataType As String = String.Empty
        Dim LibraryName As String
        Dim LibraryID As Integer
        LibraryName = mvarCurrentLibraryName : LibraryID = mvarCurrentLibraryID
        If mvarParentLibraryID > 0 Then
            LibraryName = mvarParentLibraryName : LibraryID = mvarParentLibraryID
        End If
        GetDatabaseNamebyLibraryName(LibraryName, dataType, databasePath)
        GetSymbolDetailsByDrawingName(databasePath, CStr(dgvLinkedModels.Tag), libraryDatabasePath, symbolType, componentType)

        Dim oHyDrGenData As New HyDrawGenData
        ' The type name found by GetSymbolDetailsByDrawingName is turned back into its application
        ' ID. When no details were found, the name is empty.
        Dim intSymbolTypeID As Integer = oHyDrGenData.GetApplicationID(symbolType)
        oHyDrGenData.Dispose() : oHyDrGenData = Nothing

        Dim oFrmNewModel As fAddNewModelProperties
        fAddNewModelProperties.SetResourceManager(oResManager)
        oFrmNewModel = New fAddNewModelProperties(intSymbolTypeID, componentType, mvarIsSubSystem)
        If oFrmNewModel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim intNewModelID As Integer = oFrmNewModel.NewModelID
            Dim oCompData As New ComponentData
            oCompData.LinkComponentToSymbol(CStr(dgvLinkedModels.Tag), intNewModelID, LibraryID)
            oCompData.Dispose() : oCompData = Nothing
            PopulateLinkedModelsData(CStr(dgvLinkedModels.Tag))
        End If
    End Sub

    Private Sub cmboLibrary_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmboLibrary.SelectedIndexChanged
        Try
            ' The user's choice is saved as default before component types and the database are
            ' reloaded; the program's own selection (PopulateLibraryDropDown) is not. Any failure
            ' is shown in a message box, and the remaining steps do not run.
            SelectedLibrary = cmboLibrary.Text
            If Not mvarListingLibraries Then SaveselectedLibrary(SelectedLibrary)
            populateComponentType()
            SelectDatabase()
            ' Paste stays enabled only when the library named in its Tag is the library just
            ' chosen. With no Tag, Paste is left as it was.
            If TsmPasteSymbl.Tag IsNot Nothing Then TsmPasteSymbl.Enabled = TsmPasteSymbl.Tag.ToString.Equals(cmboLibrary.Text)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the library that was the default so far with flag 0, then the chosen library with
    ''' flag 1. ReadDefaultLibrary opens its own connection, so the old default is read before
    ''' either write.
    ''' </summary>
    Private Sub SaveselectedLibrary(ByVal SelectedLibrary As String)
        Dim oHyDrGenData As New HyDrawGenData
        If IsNothing(oHyDrGenData) = True Then Exit Sub
        oHyDrGenData.SetDefaultLibrary(ReadDefaultLibrary, 0)
        oHyDrGenData.SetDefaultLibrary(SelectedLibrary, 1)
        oHyDrGenData.Dispose() : oHyDrGenData = Nothing
    End Sub

    Private Function ReadDefaultLibrary() As String
        ' Using disposes the connection even though Return leaves the block.
        Using oHyDrGenData As New HyDrawGenData
            Return oHyDrGenData.GetDefaultLibrary()
        End Using
    End Function

    ''' <summary>
    ''' Asks to delete the selected folder and everything in it. On Yes, the database records are
    ''' deleted recursively first and the node is removed from the tree afterwards. The deleted flag
    ''' is set even when the user answers No.
    ''' </summary>
    Private Sub tsbDeleteFolder_Click(sender As System.Object, e As System.EventArgs) Handles tsbDeleteFolder.Click, tsmDeleteFolder.Click
        oIsDeleted = True
        If TreeViewHyDwExplorer.SelectedNode IsNot Nothing Then
            If MsgBox(oResManager.GetString("AreYouSureYouWantToDeleteTheFolder") & " " & TreeViewHyDwExplorer.SelectedNode.Text & " " & oResManager.GetString("AndItsContents"), MsgBoxStyle.YesNo, DIALOUGEMESSAGE) = MsgBoxResult.Yes Then
                DeleteFolderAndContents(TreeViewHyDwExplorer.SelectedNode)
                TreeViewHyDwExplorer.SelectedNode.Remove()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes depth first, so every subfolder goes before its parent. For folder A with subfolders
    ''' B and C, the order is B (with its own subfolders), C, then A. Each folder opens and disposes
    ''' its own library connection and passes its ID, the symbol folder path and the library name.
    ''' </summary>
    Private Sub DeleteFolderAndContents(ByVal Node As TreeNode)
        If Node.Nodes.Count > 0 Then
            For no As Integer = 0 To Node.Nodes.Count - 1
                DeleteFolderAndContents(Node.Nodes(no))
            Next
        End If
        Dim odbPath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
        Dim ldLibrary As New LibrariesData(odbPath)
        Dim LibraryPath As String = GetSymbolLibraryPathByLibraryName(mvarCurrentLibraryName)
        ldLibrary.DeleteFolderAndSymbol(CInt(Node.Tag), LibraryPath, mvarCurrentLibraryName)
        ldLibrary.Dispose() : ldLibrary = Nothing
    End Sub

    Private Sub tsbDeleteLink_Click(sender As System.Object, e As System.EventArgs) Handles tsbDeleteLink.Click, tsmDeleteLink.Click
        'Delete the Model Link
        oIsDeleted = True
        ' Only the first selected row is deleted. Its model code is turned into an ID, and the
        ' link is removed for the symbol's drawing name under the parent library when one exists.
        If dgvLinkedModels.SelectedRows.Count > 0 Then

            If MsgBox(oResManager.GetString("ModelLinkWillBeDeletedPermanentlyClickOkToContinue"), MsgBoxStyle.OkCancel, DIALOUGEMESSAGE) = MsgBoxResult.Ok Then
                Dim modelCode As String = CStr(dgvLinkedModels.Item(0, dgvLinkedModels.SelectedRows(0).Index).Value)
                ' The drawing name is taken from the .gif path in the grid's Tag by stripping the
                ' directory and then the extension.
                Dim symbolDrawingName As String = oUtility.GetFileName(CStr(dgvLinkedModels.Tag))
                symbolDrawingName = oUtility.GetFileNameWithOutExt(symbolDrawingName)
                Dim libid As Integer = mvarCurrentLibraryID
                If mvarParentLibraryID > 0 Then libid = mvarParentLibraryID
                Dim CompData As New ComponentData
                Dim modelCodeID As Integer = CompData.getModelCodeIDbyModelCode(modelCode)
                Dim bIsDelSuccess As Boolean = CompData.DeleteModelCodeSymbolLink(modelCodeID, symbolDrawingName, libid)
                ' The grid is refilled only when the delete reports success, so a failed delete
                ' leaves the list as it was.
                If bIsDelSuccess = True Then PopulateLinkedModelsData(CStr(dgvLinkedModels.Tag))
                CompData.Dispose()
                CompData = Nothing
            End If
        End If
    End Sub

    Private Sub tbsSaveData_ButtonClick(sender As System.Object, e As System.EventArgs) Handles tbsSaveData.ButtonClick
        ' Saves the editor's changes to the model in the first selected row. The component
        ' connection is closed before SaveModel runs. On success, the grid is refilled, and the
        ' refill shows the model again through SelectionChanged.
        If dgvLinkedModels.SelectedRows.Count > 0 Then
            Dim modelCode As String = CStr(dgvLinkedModels.Item(0, dgvLinkedModels.SelectedRows(0).Index).Value)
            Dim CompData As New ComponentData
            Dim modelCodeID As Integer = CompData.getModelCodeIDbyModelCode(modelCode)
            CompData.Dispose()
            CompData = Nothing
            Dim bIsSaved As Boolean = EditModelProperties1.SaveModel(modelCodeID, True)
            If bIsSaved = True Then
                oIsDeleted = True
                PopulateLinkedModelsData(CStr(dgvLinkedModels.Tag))
            End If
        End If
    End Sub

    Private Sub tbsSaveAsNewModel_Click(sender As System.Object, e As System.EventArgs) Handles tbsSaveAsNewModel.Click
        Dim intNewModelID As Integer
        ' The editor stores a new model and returns its ID through the ByRef argument. Only on
        ' success is that ID linked to the current symbol, under the parent library when there is
        ' one.
        Dim bIsSaved As Boolean = EditModelProperties1.SaveAsNewModel(intNewModelID)
        If bIsSaved = True Then
            Dim libid As Integer = mvarCurrentLibraryID
            If mvarParentLibraryID > 0 Then libid = mvarParentLibraryID
            Dim CompData As New ComponentData
            CompData.LinkComponentToSymbol(CStr(dgvLinkedModels.Tag), intNewModelID, libid)
            CompData.Dispose()
            CompData = Nothing
            oIsDeleted = True
            PopulateLinkedModelsData(CStr(dgvLinkedModels.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected symbols after confirmation. One library connection and one component
    ''' connection serve the whole loop. Each symbol loses its database record, its links in the
    ''' current library, and, when the parent library does not use the name, its .vss, .dwg and .gif
    ''' files. Copy stores are trimmed, then the picture and the item are removed from the list.
    ''' </summary>
    Private Sub tsbDeleteSymbol_Click(sender As Object, e As System.EventArgs) Handles tsbDeleteSymbol.Click, tsmDeleteSymbol.Click
        oIsDeleted = True
        If ListViewHyDwExplorer.SelectedItems.Count > 0 Then
            Dim answer As MsgBoxResult = MsgBox(oResManager.GetString("AreYouSureYouWantToDeleteTheSelectedSymbols"), MsgBoxStyle.YesNo, DIALOUGEMESSAGE)
            If answer = MsgBoxResult.Yes Then
                Cursor = Cursors.WaitCursor
                Dim odbPath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
                Dim symbolsDrawingNamesList As CSymbolList = New CSymbolList()
                Dim currentSymblDwgFilePath As String = String.Empty
                Dim oCompData As New ComponentData
                Dim ldLibrary As New LibrariesData(odbPath)
                Dim oItem As ListViewItem
                ListViewHyDwExplorer.BeginUpdate()
                For Each oItem In ListViewHyDwExplorer.SelectedItems
                    ' The item's place is looked up after the removals before it: under Mono, Index
                    ' is not updated while updates are suspended.
                    Dim iIndex As Integer = ListViewHyDwExplorer.Items.IndexOf(oItem)
                    Dim fileName As String = CStr(oItem.Tag)
                    ' Sibling files are derived by text replacement on the .gif path: gif becomes
                    ' vss, and then vss becomes dwg.
                    Dim dwgFile As String = fileName.Replace("gif", "vss")
                    ' Get the component name.
                    Dim symbolDrawingName As String = oUtility.GetFileName(fileName)
                    symbolDrawingName = oUtility.GetFileNameWithOutExt(symbolDrawingName)

                    ' Delete the symbols and the links with the component.
                    ldLibrary.DeleteSymbolDrawingName(symbolDrawingName)
                    ' Links are deleted under the current library's ID, not the parent's.
                    oCompData.DeleteModelCodeSymbolLink(symbolDrawingName, mvarCurrentLibraryID)

                    ' A name used by the parent library keeps its files. When the collection is
                    ' Nothing, no files are deleted at all.
                    If IsNothing(ParentLibraryDrawingNames) = False AndAlso ParentLibraryDrawingNames.Contains(symbolDrawingName) = False Then

                        Try
                            ' Handle any exceptions from missing files or/and I/O.
                            If File.Exists(dwgFile) Then File.Delete(dwgFile)
                            dwgFile = dwgFile.Replace("vss", "dwg")
                            If File.Exists(dwgFile) Then File.Delete(dwgFile)
                            File.Delete(fileName)
                        Catch ex As Exception
                            ' A file error is shown with the form's title, and the loop goes on
                            ' with the next symbol.
                            MsgBox(ex.Message, , FindForm().Text)
                        End Try
                    End If


                    ' Picture entries are keyed by list index, so the index looked up above is
                    ' used here.
                    If Me.cutSymbol = 1 AndAlso Me.itemImgIndxNImg IsNot Nothing AndAlso Me.itemImgIndxNImg.Count > 0 Then
                        If itemImgIndxNImg.ContainsKey(iIndex) Then
                            itemImgIndxNImg.Remove(iIndex)
                        End If
                    End If
                    If Me.dwgsList IsNot Nothing AndAlso Me.dwgsList.Contains(symbolDrawingName) Then
                        Me.dwgsList.Remove(symbolDrawingName)
                    End If
                    If Me.copiedSymbolsGif IsNot Nothing AndAlso Me.copiedSymbolsGif.Keys.Contains(fileName) Then
                        Me.copiedSymbolsGif.Remove(fileName)
                    End If
                    ' ShowSymbols gives each item the image whose index equals its own position.
                    ' Removing image i moves every later image down one place, so later items'
                    ' ImageIndex values are lowered by one to keep each item on its own picture.
                    ' Example: items 0 to 4, deleting item 2 makes items 3 and 4 use images 2 and
                    ' 3.
                    For indx As Integer = iIndex + 1 To ListViewHyDwExplorer.Items.Count - 1
                        ListViewHyDwExplorer.Items(indx).ImageIndex -= 1
                    Next
                    ListViewHyDwExplorer.LargeImageList.Images.RemoveAt(iIndex)
                    ListViewHyDwExplorer.Items.RemoveAt(iIndex)

                Next
                ListViewHyDwExplorer.EndUpdate()
                ' The list is invalidated and updated so it repaints at once, rather than waiting
                ' for the next paint.
                ListViewHyDwExplorer.Invalidate()
                ListViewHyDwExplorer.Update()
                If copiedSymbolsGif Is Nothing OrElse copiedSymbolsGif.Count = 0 Then TsmPasteSymbl.Enabled = False
                ldLibrary.Dispose()
                ldLibrary = Nothing
                oCompData.Dispose()
                oCompData = Nothing
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the property editor for the first selected symbol only, using the current library's
    ''' database path and ID. Nothing is refreshed after the dialog closes.
    ''' </summary>
    Private Sub EditPropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsmEditSymbolProperties.Click
        Dim oItem As ListViewItem = Nothing
        If ListViewHyDwExplorer.SelectedItems.Count > 0 Then
            oItem = ListViewHyDwExplorer.SelectedItems.Item(0)
            Dim odbPath As String = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
            Dim drawingName As String = oUtility.GetFileName(CStr(oItem.Tag))
            drawingName = oUtility.GetFileNameWithOutExt(drawingName)
            Dim oEditForm As EditSymbolProperties
            EditSymbolProperties.SetResourceManager(oResManager)
            oEditForm = New EditSymbolProperties(drawingName, odbPath, mvarCurrentLibraryID, mvarIsSubSystem)
            oEditForm.ShowDialog()
        End If
    End Sub

    Private Sub tsbAddNewSymbol_ButtonClick(sender As System.Object, e As System.EventArgs) Handles tsbAddNewSymbol.ButtonClick, AddNewSymbolDrpDwn.Click, tsmAddNewSymbol.Click
        'Add New Symbol
        If TreeViewHyDwExplorer.SelectedNode Is Nothing Then
            MsgBox(oResManager.GetString("SelectFolderToAddSymbol"), MsgBoxStyle.OkOnly, ParentForm.Text)
        End If
    End Sub

    Private Sub tsbBuildNewSymbol_Click(sender As System.Object, e As System.EventArgs) Handles tsbBuildNewSymbol.Click, tsmBuildNewSymbol.Click

    End Sub

    ''' <summary>
    ''' Same editor as above, but in subsystem mode the database path is built from the subsystem
    ''' data path, the MenuData folder and the database name that GetDatabaseNamebyLibraryName
    ''' returns for the current library.
    ''' </summary>
    Private Sub tsbEditSymbolProp_ButtonClick(sender As System.Object, e As System.EventArgs) Handles tsmEditSymbol.Click
        'Edit the Symbol Properties
        Dim oItem As ListViewItem = Nothing
        Dim odbPath, dataType As String
        If ListViewHyDwExplorer.SelectedItems.Count > 0 Then
            oItem = ListViewHyDwExplorer.SelectedItems.Item(0)
            If mvarIsSubSystem Then
                Dim dbName As String = GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, dataType, odbPath)
                odbPath = oUtility.SubSystemDataPath & "\MenuData\" & dbName
            Else
                odbPath = GetDataBasePathByLibraryName(mvarCurrentLibraryName)
            End If
            Dim drawingName As String = oUtility.GetFileName(CStr(oItem.Tag))
            drawingName = oUtility.GetFileNameWithOutExt(drawingName)
            Dim oEditForm As EditSymbolProperties
            EditSymbolProperties.SetResourceManager(oResManager)
            oEditForm = New EditSymbolProperties(drawingName, odbPath, mvarCurrentLibraryID, mvarIsSubSystem)
            oEditForm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' One value serves every instance. It must be set before Load and before any dialog is opened.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResMgr As ResManager)
        oResManager = oResMgr
    End Sub

    ''' <summary>The current library; the library list sets it when another is chosen.</summary>
    Public Property SelectedLibrary() As String
        Get
            Return mvarCurrentLibraryName
        End Get
        Set(ByVal value As String)
            mvarCurrentLibraryName = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before ShowTreview and Load, since both the library list and the texts depend on
    ''' it.
    ''' </summary>
    Public Property IsSubSystem() As Boolean
        Get
            Return mvarIsSubSystem
        End Get
        Set(ByVal value As Boolean)
            mvarIsSubSystem = value
        End Set
    End Property

    ''' <summary>In edit-symbols-only mode the linked models and their properties are hidden.</summary>
    Public Property EditSymbolsOnly() As Boolean
        Get
            ' Backed by the collapse state of the list splitter's second panel, with no field of
            ' its own.
            Return SplitContainerListView.Panel2Collapsed
        End Get
        Set(ByVal value As Boolean)
            SplitContainerListView.Panel2Collapsed = value
        End Set
    End Property

    ''' <summary>Opens the selected library, else the default library, else the first in the list.</summary>
    Public Sub ShowTreview()
        ' An empty name falls back to the stored default. Filling the combo then selects a
        ' library, and that selection loads it through the combo's handler.
        If String.IsNullOrEmpty(mvarCurrentLibraryName) Then mvarCurrentLibraryName = ReadDefaultLibrary()
        PopulateLibraryDropDown()
    End Sub

    ''' <summary>Lists the libraries of this mode (subsystem or not) and selects the current one, or the first.</summary>
    Private Sub PopulateLibraryDropDown()
        ' The handler is detached while the items are cleared and refilled, so those changes load
        ' nothing. It is attached again before the selection is set, so that setting the selection
        ' loads the library.
        RemoveHandler cmboLibrary.SelectedIndexChanged, AddressOf cmboLibrary_SelectedIndexChanged
        cmboLibrary.Items.Clear()
        For i As Integer = 0 To myLibrary.GetCount - 1
            If myLibrary.IsSubSystem(i) = mvarIsSubSystem Then cmboLibrary.Items.Add(myLibrary.GetLibraryName(i))
        Next
        AddHandler cmboLibrary.SelectedIndexChanged, AddressOf cmboLibrary_SelectedIndexChanged
        mvarListingLibraries = True
        ' If the current name is at index 2, then Max(2, Min(0, n-1)) is 2. If the name is missing
        ' (-1) and there are items, the result is 0, the first library. If the combo is empty,
        ' Min(0, -1) is -1, so nothing is selected and nothing is loaded.
        cmboLibrary.SelectedIndex = Math.Max(cmboLibrary.Items.IndexOf(mvarCurrentLibraryName), Math.Min(0, cmboLibrary.Items.Count - 1))
        mvarListingLibraries = False
    End Sub

    ''' <summary>Opens the current library: its ID, its parent and the parent's drawing names, its data layer and its folder tree.</summary>
    Private Sub SelectDatabase()
        ' The parent name and the parent's drawing names are fetched only when a parent ID above 0
        ' is found. Otherwise an empty name and an empty collection are used, so later checks
        ' never meet Nothing.
        mvarCurrentLibraryID = myLibrary.GetLibraryIDByName(mvarCurrentLibraryName)
        mvarParentLibraryID = myLibrary.BasLibraryIDByInternalName(mvarCurrentLibraryName)
        mvarParentLibraryName = If(mvarParentLibraryID > 0, myLibrary.GetNameByLibraryID(mvarParentLibraryID), String.Empty)
        ParentLibraryDrawingNames = If(mvarParentLibraryID > 0, GetSymbolDrawingNames(mvarParentLibraryName), New Collection)
        ' The old data layer is disposed before the new one replaces it.
        If oDataLayer IsNot Nothing Then oDataLayer.Dispose()
        oDataLayer = New LibrariesData(GetDataBasePathByLibraryName(mvarCurrentLibraryName), String.Empty, Nothing, 0)
        ' Under Mono, clearing the tree selects the next folder of the old one first.
        TreeViewHyDwExplorer.Nodes.Clear()
        ListViewHyDwExplorer.Clear()
        ' Clearing the grid raises DataSourceChanged, which disables the link buttons until a
        ' symbol is chosen.
        dgvLinkedModels.DataSource = Nothing
        ' Root folders are those whose ParentMenuID is 0.
        AddFolderNodes(TreeViewHyDwExplorer.Nodes, oDataLayer.GetMenuItems(), 0)
    End Sub

    ''' <summary>Adds the folders whose parent is ParentID, in their sort order, each with its subfolders; the Tag holds the folder ID.</summary>
    Private Sub AddFolderNodes(ByVal Nodes As TreeNodeCollection, ByVal dtFolders As DataTable, ByVal ParentID As Integer)
        ' Each level is selected with a filter on ParentMenuID and sorted by SortOrder, then each
        ' folder recurses on its own ID. For rows 1 (parent 0), 2 (parent 1) and 3 (parent 0), the
        ' tree is root 1 with child 2, then root 3. Rows whose chain of parents does not reach 0
        ' are not shown.
        For Each oRow As DataRow In dtFolders.Select("ParentMenuID = " & ParentID, "SortOrder")
            Dim oNode As TreeNode = Nodes.Add(CStr(oRow("MenuName")))
            oNode.Tag = CInt(oRow("MenuID"))
            AddFolderNodes(oNode.Nodes, dtFolders, CInt(oNode.Tag))
        Next
    End Sub

    Private Sub TreeViewHyDwExplorer_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewHyDwExplorer.AfterSelect
        ' The Tag is the folder ID placed there by AddFolderNodes or CreateNewFolder.
        ViewPageDetails(e.Node.Tag)
    End Sub

    ''' <summary>Shows the symbols of the folder in their display order.</summary>
    Private Sub ViewPageDetails(ByVal FolderID As Integer)
        ' The folder is remembered in mvarTreeNodeID and the view is marked as a folder view
        ' rather than a search result. A MaxCount of 0 means no limit.
        mvarTreeNodeID = FolderID
        SearchedSymbolsViews = False
        ShowSymbols(oDataLayer.GetSymbolListForNodeID(FolderID), 0)
    End Sub

    ''' <summary>
    ''' Shows the symbols of the table (columns DrawingName, Path) in its order, each with its .gif picture
    ''' cropped to its drawing; the item Tag holds the .gif path and ImageIndex the item's index.
    ''' A MaxCount above 0 limits the number shown.
    ''' </summary>
    Private Sub ShowSymbols(ByVal dtSymbols As DataTable, ByVal MaxCount As Integer)
        ' The sorter is put back only after the list is filled, so it applies to the finished
        ' list.
        Dim sSymbolsFolder As String = GetSymbolLibraryPathByLibraryName(mvarCurrentLibraryName)
        ' The position sorter is taken off while the list fills: Mono sorts the new items by their
        ' changing positions at EndUpdate and mixes them up.
        Dim oSorter As IComparer = ListViewHyDwExplorer.ListViewItemSorter
        ListViewHyDwExplorer.ListViewItemSorter = Nothing
        ListViewHyDwExplorer.BeginUpdate()
        ListViewHyDwExplorer.Clear()
        ListViewHyDwExplorer.LargeImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(64, 64)}
        For Each oRow As DataRow In dtSymbols.Rows
            ' With MaxCount 10 and 25 rows, only the first 10 rows are shown.
            If MaxCount > 0 AndAlso ListViewHyDwExplorer.Items.Count >= MaxCount Then Exit For
            Dim sGif As String = LibrariesData.SymbolFilePath(sSymbolsFolder, oRow("Path").ToString, CStr(oRow("DrawingName")), "gif")
            ' When GetItemImage returns Nothing, a blank 64 by 64 bitmap keeps the image positions
            ' in step with the item positions.
            ListViewHyDwExplorer.LargeImageList.Images.Add(If(GetItemImage(sGif), New Bitmap(64, 64)))
            ' The item count before the add is both the new item's position and the index of the
            ' image just added.
            ListViewHyDwExplorer.Items.Add(CStr(oRow("DrawingName")), ListViewHyDwExplorer.Items.Count).Tag = sGif
        Next
        ListViewHyDwExplorer.EndUpdate()
        ListViewHyDwExplorer.ListViewItemSorter = oSorter
    End Sub

    ''' <summary>Lists the models linked to the symbol (under the parent library when there is one) and keeps its path in the grid's Tag.</summary>
    Private Sub PopulateLinkedModelsData(ByVal SymbolPath As String)
        ' ToTable keeps only ModelCode, Description and Manufacturer, in that order, which is why
        ' other handlers read the model code from column 0.
        Dim libid As Integer = If(mvarParentLibraryID > 0, mvarParentLibraryID, mvarCurrentLibraryID)
        Dim oCompData As New ComponentData
        Dim dtModels As DataTable = oCompData.GetModelDataLinkedToSymbol(SymbolPath, libid)
        oCompData.Dispose()
        mvarUpdatingLinkedModelList = True
        dgvLinkedModels.DataSource = dtModels.DefaultView.ToTable(False, "ModelCode", "Description", "Manufacturer")
        mvarUpdatingLinkedModelList = False
        dgvLinkedModels.Tag = SymbolPath
        ' The status label is shown exactly when the symbol has no linked models.
        lblResultStatus.Visible = dtModels.Rows.Count = 0
        ' Called explicitly because SelectionChanged skipped its work while the update flag was
        ' set.
        dgvLinkedModels_SelectionChanged(dgvLinkedModels, EventArgs.Empty)
    End Sub

    ''' <summary>Shows the models linked to the first selected symbol; the list takes the keys (Mono gives it no focus on a click).</summary>
    Private Sub ListViewHyDwExplorer_Click(sender As Object, e As EventArgs) Handles ListViewHyDwExplorer.Click
        ListViewHyDwExplorer.Focus()
        ' The first selected item's Tag, its .gif path, is the symbol path for the grid and for
        ' every link action.
        If ListViewHyDwExplorer.SelectedItems.Count > 0 Then PopulateLinkedModelsData(CStr(ListViewHyDwExplorer.SelectedItems(0).Tag))
    End Sub

    ''' <summary>The right button opens the symbol menu; the point is kept as the paste position.</summary>
    Private Sub ListViewHyDwExplorer_MouseUp(sender As Object, e As MouseEventArgs) Handles ListViewHyDwExplorer.MouseUp
        ' The position is kept on every button release, not only the right one, so a later paste
        ' uses the last click point.
        MousePointrLocn = e.Location
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu's Delete item mirrors the toolbar button, which the selection handler
            ' enables.
            tsmDeleteSymbol.Enabled = tsbDeleteSymbol.Enabled
            ContextMenuSymbols.Show(ListViewHyDwExplorer, e.Location)
        End If
    End Sub

    ''' <summary>A symbol is dragged onto a folder of the tree, which moves it there, or to another place in the list.</summary>
    Private Sub ListViewHyDwExplorer_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListViewHyDwExplorer.ItemDrag
        ' The item itself is the drag data, which DragDrop reads back by type.
        ListViewHyDwExplorer.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub ListViewHyDwExplorer_DragEnter(sender As Object, e As DragEventArgs) Handles ListViewHyDwExplorer.DragEnter
        ' Any drag is accepted here. DragDrop ignores data that is not a list item.
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>The point under the mouse is kept as the paste position of the drop.</summary>
    Private Sub ListViewHyDwExplorer_DragOver(sender As Object, e As DragEventArgs) Handles ListViewHyDwExplorer.DragOver
        ' Drag event coordinates are in screen pixels, so they are turned into list coordinates
        ' before hit-testing and pasting.
        MousePointrLocn = ListViewHyDwExplorer.PointToClient(New Point(e.X, e.Y))
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>A symbol dropped in the list is cut and pasted at the drop position (before or after the symbol there).</summary>
    Private Sub ListViewHyDwExplorer_DragDrop(sender As Object, e As DragEventArgs) Handles ListViewHyDwExplorer.DragDrop
        Dim oDropped As ListViewItem = e.Data.GetData(GetType(ListViewItem))
        Dim oAnchor As ListViewItem = ListViewHyDwExplorer.GetItemAt(MousePointrLocn.X, MousePointrLocn.Y)
        ' Data that is not a list item, or a drop onto the dragged item itself, changes nothing.
        If oDropped Is Nothing OrElse oDropped Is oAnchor Then Exit Sub
        ' The selection is reduced to the dragged item so the cut takes only that item. The item
        ' under the drop point is then selected for the paste, and MousePointrLocn still holds the
        ' drop point. A drop on empty space selects no anchor.
        ListViewHyDwExplorer.SelectedItems.Clear()
        oDropped.Selected = True
        TsmCutSymbl.PerformClick()
        If oAnchor IsNot Nothing Then oAnchor.Selected = True
        TsmPasteSymbl.PerformClick()
    End Sub

    ''' <summary>
    ''' The edge of the drawing on the given side: 1 top (first row), 2 left (first column),
    ''' 3 bottom and 4 right (one past the last row or column) with a pixel that is neither white
    ''' nor transparent; 0 when there is none.
    ''' </summary>
    Private Function GetNonWhitePixel(ByVal oBitmap As Bitmap, ByVal Side As Integer) As Integer
        ' Sides 1 and 3 scan rows, and the other sides scan columns. Sides 1 and 2 scan from the
        ' start, and sides 3 and 4 from the end. A pixel counts as drawing when its alpha is above
        ' 0 and any channel is below 255. For a 64-pixel-high picture with drawing in rows 10 to
        ' 50, top gives 10 and bottom gives 51, so the height is 41. Top and left also give 0 when
        ' the drawing touches row or column 0. Bottom and right give 0 only when no such pixel
        ' exists.
        Dim bRows As Boolean = Side = 1 OrElse Side = 3
        Dim iLength As Integer = If(bRows, oBitmap.Height, oBitmap.Width)
        For i As Integer = 0 To iLength - 1
            Dim iLine As Integer = If(Side <= 2, i, iLength - 1 - i)
            For j As Integer = 0 To If(bRows, oBitmap.Width, oBitmap.Height) - 1
                Dim oColor As Color = If(bRows, oBitmap.GetPixel(j, iLine), oBitmap.GetPixel(iLine, j))
                ' Bottom and right return one past the line found, so end minus start is the
                ' drawing's size.
                If oColor.A > 0 AndAlso (oColor.R < 255 OrElse oColor.G < 255 OrElse oColor.B < 255) Then Return If(Side <= 2, iLine, iLine + 1)
            Next
        Next
        Return 0
    End Function

    Private DragSelectedNode As TreeNode

End Class
