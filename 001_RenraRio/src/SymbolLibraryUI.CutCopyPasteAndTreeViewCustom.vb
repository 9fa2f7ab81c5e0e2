' Adds symbol management to the library browser: importing symbols from the parent library,
' editing symbol properties, and cut, copy and paste of symbols between tree folders, plus a tree
' view subclass. Cut or copy records the selected list items in shared fields: image originals
' keyed by image index, drawing paths mapped to linked model tables, and drawing names. Paste
' reads those fields back. A copy duplicates the .gif and .dwg files under a new GUID name, adds a
' new database row and relinks its models. A cut moves the existing row to the target folder. Both
' then shift the display orders of later items and reload and reselect the list.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports HyDrawDataManger
Imports HyDrawLibraryManager_UtilityPaths
Imports System.Linq
Imports HyDrawControls
Imports createHydrawLibrary

Imports VestLocalization
Imports HyDrawLibraryManager_utility
Imports System.IO
Imports System.Text
Imports HyDrawSystem
Imports System.Runtime.CompilerServices
Imports System.Drawing.Drawing2D


Partial Public Class SymbolLibraryUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' This variable will contain the tree nodeID. The selected node in the tree view.
    ''' </summary>
    Private mvarTreeNodeID As Integer

    ''' <summary>
    ''' Set to True after a paste, so that the next NodeMouseClick clears and reloads the list for
    ''' the clicked node before resetting the flag.
    ''' </summary>
    Private NodeSelectedProgramatcally As Boolean

    ''' <summary>
    ''' Row of dgvLinkedModels that UpdateDGVLinkedModel writes into; it must be a valid row index
    ''' when that method runs.
    ''' </summary>
    Private oSelectedRow As Integer


    ''' <summary>
    ''' Shared data layer used by paste, createCopy and UpdateListViewItemsOrder, and released in
    ''' SymbolLibraryUI_Disposed; the import handler declares a local of the same name, so it never
    ''' touches this field.
    ''' </summary>
    Private oDataLayer As LibrariesData
    ''' <summary>
    ''' Created for each cut, copy or paste and disposed at the end of the same handler, so it holds
    ''' no state between operations.
    ''' </summary>
    Private DataComponent As ComponentData

    ''' <summary>
    ''' Drop point read by UpdateListViewItemsOrder to decide whether pasted symbols go before or
    ''' after an item.
    ''' </summary>
    Private MousePointrLocn As Point
    ''' <summary>
    ''' Tree node tag of the folder of the last cut or copy; the cut/copy handler compares it with
    ''' the current node to drop saved images from another folder, and paste overwrites it with the
    ''' target folder.
    ''' </summary>
    Private crntNodeID As Integer


    Private Sub TreeViewHyDwExplorer_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewHyDwExplorer.NodeMouseClick
        Dim oMsg As String = String.Empty
        Dim oTitle As String = String.Empty

        ' Any click other than a right click on a node with children selects that node and toggles
        ' it: one click on an expanded folder collapses it, one on a collapsed folder expands it.
        If e.Button.Equals(Windows.Forms.MouseButtons.Right) = False Then
            If e.Node.Nodes.Count > 0 And e.Clicks = 1 Then
                Dim onode As TreeNode = e.Node
                onode.TreeView.SelectedNode = e.Node


                If onode.IsExpanded() Then
                    onode.Collapse()
                Else
                    onode.Expand()
                End If

            End If
        End If


        ' The list is reloaded here only after a paste has set the flag; it is reset before
        ' reloading, so a failure in ViewPageDetails cannot trigger a second reload.
        If NodeSelectedProgramatcally = True Then

            NodeSelectedProgramatcally = False
            Try
                Me.ListViewHyDwExplorer.Clear()
                ViewPageDetails(e.Node.Tag)
                tsbAddNewSymbol.Enabled = True

                Me.ListViewHyDwExplorer.Refresh()
            Catch ex As Exception

                MessageBox.Show(ex.Message, Me.ParentForm.Text)
            End Try
        End If
        ' Every click, whatever its button, leaves search mode and enables cut, copy and paste
        ' again.
        SymblSearched = False
        TsmCutSymbl.Enabled = True
        TsmCopySymbl.Enabled = True
        TsmPasteSymbl.Enabled = True
    End Sub


    Private Sub tsmImportSymbol_Click(sender As Object, e As EventArgs) Handles tsmImportSymbol.Click, tsbImportSymbol.Click, tsImportSymbol.Click

        ' A target folder must be selected, because the imported rows are stored under
        ' mvarTreeNodeID.
        If TreeViewHyDwExplorer.SelectedNode Is Nothing Then
            MsgBox(oResManager.GetString("SelectFolderToImportSymbol"), MsgBoxStyle.OkOnly, Me.ParentForm.Text)
            Return
        End If
        ' Names already in the current library are passed to the dialog, which lists symbols of
        ' the parent library.
        Dim symbolsList As Collection = GetSymbolDrawingNames(mvarCurrentLibraryName)
        ImportSymbol.SetResourceManager(oResManager)

        'dbName of parentlibrary 
        Dim oImportSymbol As New ImportSymbol(mvarParentLibraryName, symbolsList)
        If oImportSymbol.ShowDialog = DialogResult.OK Then
            'user is importing symbol in this code
            Dim selectedSymbols As Collection = oImportSymbol.SelectedSymbols
            If selectedSymbols.Count > 0 Then
                Dim databasePath As String = String.Empty
                Dim databaseName As String = String.Empty
                ' The source rows come from the parent library's database; the same two variables
                ' are reused at 105 for the current library, so the first data layer is disposed
                ' before they are overwritten.
                GetDatabaseNamebyLibraryName(mvarParentLibraryName, databaseName, databasePath)
                Dim oDataLayer As New LibrariesData(databasePath, String.Empty, Nothing, Nothing)
                Dim dTable As DataTable = oDataLayer.FetchDataTablebyDrawingNames(selectedSymbols)
                oDataLayer.Dispose()
                oDataLayer = Nothing

                If dTable.Rows.Count > 0 Then

                    GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, databaseName, databasePath)
                    Dim newDataLayer As New LibrariesData(databasePath, String.Empty, Nothing, Nothing)

                    ' Each imported row keeps its path, application, component type, stackable
                    ' flag and dates, and gets the selected folder as its node.
                    For Each row1 As DataRow In dTable.Rows
                        Dim drawingName As String = row1("DrawingName")
                        Dim path1 As String = row1("Path")
                        Dim isstackable As Boolean = row1("IsStackable")
                        Dim CompunantTypeID As Integer = row1("ComponentTypeID")
                        Dim applicationID As Integer = row1("ApplicationID")
                        Dim dateCreated As Date = row1("DateCreated")
                        Dim dateModified As Date = row1("DateModified")
                        Dim displayOrder As Integer = 0
                        ' An empty DisplayOrder becomes 0; otherwise the string is converted
                        ' implicitly, e.g. "12" gives 12.
                        If row1("DisplayOrder").ToString <> String.Empty Then
                            displayOrder = row1("DisplayOrder").ToString
                        End If

                        newDataLayer.AddNewSymbolData(drawingName, mvarTreeNodeID, path1, applicationID, CompunantTypeID, isstackable, dateCreated, dateModified, displayOrder)
                    Next
                    newDataLayer.Dispose()
                    newDataLayer = Nothing
                    ' Reloads the list so the imported symbols appear in the selected folder.
                    ViewPageDetails(mvarTreeNodeID)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns False only when the user agrees to save and saveModelData fails; declining, having
    ''' no pending change or an earlier completed save all return True.
    ''' </summary>
    Public Function SaveModelDataChanges() As Boolean
        ' Once oIsDeleted is True, later calls skip the prompt entirely, so the user is asked at
        ' most once until the flag is cleared elsewhere.
        If oIsDeleted = False Then
            DeletePastedSymbolsAfterCut()
            If EditModelProperties1.IsAnyChange = True Then
                If MsgBox(oResManager.GetString("DoYouWantToSaveChangesof") & " " & Me.Parent.Text & "?", MsgBoxStyle.YesNo, Me.Parent.Text) = MsgBoxResult.Yes Then
                    If saveModelData(False) = True Then
                        oIsDeleted = True
                        Return True
                    Else
                        oIsDeleted = False
                        Return False
                    End If
                Else
                    oIsDeleted = True
                    Return True
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' This method will update the DGV the the description and model code after saving the changes in the model.
    ''' It will need the returned model data throw the params.
    ''' </summary>
    Private Sub UpdateDGVLinkedModel()
        ' Columns 0, 1 and 2 of the grid hold model code, description and manufacturer, in that
        ' order.
        Dim modelData As Properties = EditModelProperties1.oReturnModelData()
        dgvLinkedModels.Rows(oSelectedRow).Cells(0).Value = modelData("ModelCode").Value
        dgvLinkedModels.Rows(oSelectedRow).Cells(1).Value = modelData("Description").Value
        dgvLinkedModels.Rows(oSelectedRow).Cells(2).Value = modelData("Manufacturer").Value
    End Sub


    Private Sub SplitContnrMain_Leave(sender As Object, e As EventArgs) Handles SplitContnrMain.Leave
        ' Leaving the main split container always shows the second panel of the search options
        ' again.
        SplitContainerSearchOptions.Panel2Collapsed = False
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click

        Try
            Dim ProdTestTimep As String = "ProductionTestTime"
            Dim ModelCodeID As String

            Dim modelComponentData As New ComponentData("")

            ' Column 0 of each linked model row holds the model code, which is mapped to its ID
            ' before the property is written with a fixed value.
            For Each Row As DataGridViewRow In dgvLinkedModels.Rows
                Dim MCode As String = Row.Cells(0).Value
                ModelCodeID = modelComponentData.getModelCodeIDbyModelCode(MCode)

                ' Update Test time
                modelComponentData.UpdatePropertyValue(ProdTestTimep, ModelCodeID, "180")
            Next

            modelComponentData = Nothing
            MsgBox("Data updated.")

        Catch ex As Exception
            MsgBox("Error! " & ex.Message)

        End Try


    End Sub


    ''' <summary>
    ''' Releases the shared data layer when the control goes away; the field is set to Nothing so a
    ''' second pass does not dispose it again.
    ''' </summary>
    Private Sub SymbolLibraryUI_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        DeletePastedSymbolsAfterCut()
        If Not oDataLayer Is Nothing Then
            oDataLayer.Dispose()
            oDataLayer = Nothing
        End If
    End Sub

End Class




Partial Public Class SymbolLibraryUI

    Private Sub tsbEditSymbolProp_Click(sender As Object, e As EventArgs) Handles tsbEditSymbolProp.Click

        Dim oItem As ListViewItem = Nothing

        ' Only the first selected item is edited; with no selection the handler returns.
        If Me.ListViewHyDwExplorer.SelectedItems.Count > 0 Then
            oItem = Me.ListViewHyDwExplorer.SelectedItems(0)
        Else
            Return
        End If
        Dim itemDatabasePath As String = String.Empty
        Dim itemDatabaseName As String = String.Empty


        ' For sub systems the database sits under the sub system data path in a MenuData folder,
        ' named by the value GetDatabaseNamebyLibraryName returns; other libraries resolve their
        ' path directly by library name.
        If mvarIsSubSystem = True Then
            Dim dbName As String = GetDatabaseNamebyLibraryName(mvarCurrentLibraryName, itemDatabaseName, itemDatabasePath)

            itemDatabasePath = oUtility.SubSystemDataPath & "\MenuData\" & dbName
        Else

            itemDatabasePath = MExplorer.GetDataBasePathByLibraryName(mvarCurrentLibraryName)

        End If
        ' The item tag holds the symbol's image path, so the file name without its extension is
        ' the drawing name.
        Dim DrawingName As String = oUtility.GetFileName(oItem.Tag)

        DrawingName = oUtility.GetFileNameWithOutExt(DrawingName)
        'call class to fetch the colection based on the search paramateres and the drawing name
        EditSymbolProperties.SetResourceManager(oResManager)
        Dim oEditForm As New EditSymbolProperties(DrawingName, itemDatabasePath, mvarCurrentLibraryID, mvarIsSubSystem)
        oEditForm.ShowDialog()

    End Sub


#Region "Cut/Copy/Paste"

    Private Sub tsmCutCopySymbl_Click(sender As Object, e As EventArgs) Handles TsmCutSymbl.Click, TsmCopySymbl.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim dwgPath As String
            Dim img As Bitmap
            Dim imgIndx As Integer

            Dim itmCnt As Integer = ListViewHyDwExplorer.SelectedItems.Count

            ' The selection was made in another folder since the last cut or copy, so the saved
            ' image originals no longer match this list.
            If crntNodeID <> TreeViewHyDwExplorer.SelectedNode.Tag Then itemImgIndxNImg = Nothing

            DeletePastedSymbolsAfterCut()
            ' Restores the images greyed by a previous cut before the new operation records its
            ' own.
            chngSymbolClrToWindow()

            ' cutSymbol is 1 for cut and 0 for copy; paste sets it to 2 after a successful cut so
            ' the same items cannot be moved twice.
            If sender.Equals(TsmCutSymbl) Then cutSymbol = 1 Else cutSymbol = 0
            crntNodeID = TreeViewHyDwExplorer.SelectedNode.Tag

            If ListViewHyDwExplorer.SelectedItems IsNot Nothing AndAlso itmCnt > 0 Then
                DataComponent = New ComponentData("")
                itemImgIndxNImg = New Dictionary(Of Integer, Image)
                dwgsList = New Collection
                copiedSymbolsGif = New Dictionary(Of String, DataTable)
                ' A cut only greys the images and records paths with no model table, because paste
                ' then moves the existing rows instead of duplicating them.
                If cutSymbol = 1 Then
                    ListViewHyDwExplorer.BeginUpdate()
                    For Each item1 As ListViewItem In ListViewHyDwExplorer.SelectedItems
                        imgIndx = item1.ImageIndex
                        img = ListViewHyDwExplorer.LargeImageList.Images(imgIndx)
                        ' The original image is kept under its image index so
                        ' chngSymbolClrToWindow can put it back; two items sharing one image index
                        ' would make Add throw and disable paste.
                        itemImgIndxNImg.Add(imgIndx, img)
                        'change the color to highlighted (greyed out) for the cut symbol
                        ListViewHyDwExplorer.LargeImageList.Images(imgIndx) = changeSymbolColor(img.Clone(), SystemColors.ControlLight)

                        'adding the diagram name to the dictionary for getting model linked to the diagram and then for duplicating the associated model
                        dwgPath = item1.Tag.ToString
                        Dim dwgName As String = System.IO.Path.GetFileNameWithoutExtension(dwgPath)
                        copiedSymbolsGif.Add(dwgPath, Nothing)

                    Next
                    ' Clearing the selection keeps the greyed images visible rather than
                    ' highlighted.
                    ListViewHyDwExplorer.SelectedItems.Clear()
                    ListViewHyDwExplorer.EndUpdate()
                Else
                    AddDataForCopy()
                End If
            Else
                ' Copy with nothing selected reselects the items saved by the last cut in this
                ' folder, using each saved image index as the item index, and copies those.
                If cutSymbol = 0 AndAlso itemImgIndxNImg IsNot Nothing AndAlso itemImgIndxNImg.Count > 0 Then
                    ListViewHyDwExplorer.BeginUpdate()
                    For Each imgIndx In itemImgIndxNImg.Keys
                        Dim item1 As ListViewItem = ListViewHyDwExplorer.Items(imgIndx)
                        item1.Selected = True
                    Next
                    ListViewHyDwExplorer.EndUpdate()
                    AddDataForCopy()
                End If

            End If

            ' Stores the library name shown when the data was taken in the paste item's Tag.
            TsmPasteSymbl.Tag = cmboLibrary.Text
            TsmPasteSymbl.Enabled = True
            If DataComponent IsNot Nothing Then
                DataComponent.Dispose()
                DataComponent = Nothing
            End If
        Catch ex As Exception
            ' Any failure while recording leaves nothing usable to paste, so paste is disabled.
            TsmPasteSymbl.Enabled = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' For each selected item, fetches the models linked to its drawing in the current library and
    ''' stores them under the drawing path, so paste can link the same models to the new copy.
    ''' </summary>
    Private Sub AddDataForCopy()

        DataComponent = New ComponentData("")
        For Each item1 As ListViewItem In ListViewHyDwExplorer.SelectedItems
            'adding the diagram name to the dictionary for getting model linked to the diagram and then for duplicating the associated model
            Dim dwgPath As String = item1.Tag.ToString
            Dim dwgName As String = System.IO.Path.GetFileNameWithoutExtension(dwgPath)
            Dim DTable As DataTable = DataComponent.GetModelDataLinkedToSymbol(dwgName, mvarCurrentLibraryID)
            ' dwgsList collects the drawing names; paste fetches their database rows in one call
            ' from this list.
            dwgsList.Add(dwgName)
            ' An existing key, for example from a cut recorded just before, is overwritten with
            ' the fetched table instead of added twice.
            If copiedSymbolsGif.Keys IsNot Nothing AndAlso copiedSymbolsGif.Keys.Contains(dwgPath) Then
                copiedSymbolsGif(dwgPath) = DTable
            Else
                copiedSymbolsGif.Add(dwgPath, DTable)
            End If
        Next


    End Sub

    Private Sub chngSymbolClrToWindow()
        ' Only a pending cut has greyed images; each saved original is written back at its image
        ' index.
        If cutSymbol = 1 AndAlso itemImgIndxNImg IsNot Nothing AndAlso itemImgIndxNImg.Count > 0 Then
            ListViewHyDwExplorer.BeginUpdate()
            For Each imgIndx In itemImgIndxNImg.Keys
                ListViewHyDwExplorer.Items(imgIndx).ImageList.Images(imgIndx) = itemImgIndxNImg(imgIndx)
            Next
            ListViewHyDwExplorer.EndUpdate()
        End If
    End Sub
    ''' <summary>
    ''' Changes the color for all the grey collor pixel (200,200,200) in the given ico with a given color 
    ''' </summary>
    Private Function changeSymbolColor(ByVal img As Bitmap, ByVal clr As Color) As Bitmap
        Try

            For i As Integer = 0 To img.Width - 1
                For j As Integer = 0 To img.Height - 1
                    Dim red As Byte = img.GetPixel(i, j).R
                    Dim green As Byte = img.GetPixel(i, j).G
                    Dim blue As Byte = img.GetPixel(i, j).B
                    ' Only pixels with all three channels above 200 are replaced, e.g. (210, 230,
                    ' 255) becomes the given colour while (200, 255, 255) stays.
                    If red > 200 And blue > 200 And green > 200 Then
                        img.SetPixel(i, j, clr)
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        Return img
    End Function

    ''' <summary>
    ''' Returns the image at the given path cropped to its non white area, or Nothing when the file
    ''' cannot be opened or decoded, since the exception is swallowed and the function has no value
    ''' set.
    ''' </summary>
    Private Function GetItemImage(ByVal imgPath As String) As Bitmap
        Dim strmImgLarge As FileStream

        Try
            strmImgLarge = New FileStream(imgPath, FileMode.Open, FileAccess.Read)
            Dim img As Bitmap = Bitmap.FromStream(strmImgLarge)

            Dim imgCropped As Bitmap = RemoveWhiteSpaceFromImage(img)
            ' The cropped bitmap is a separate copy, so the decoded image and its stream can be
            ' released before returning it.
            img.Dispose()
            strmImgLarge.Close()
            strmImgLarge.Dispose()

            Return imgCropped
        Catch ex As Exception
            'do nothing. Eat all the exceptions.
        Finally
            If strmImgLarge IsNot Nothing Then strmImgLarge.Dispose()
            strmImgLarge = Nothing
        End Try
    End Function

    Private Sub tsmPasteSymbl_Click(sender As Object, e As EventArgs) Handles TsmPasteSymbl.Click

        Me.Cursor = Cursors.WaitCursor
        Dim pastedCnt As Integer = 0
        Dim dwgName As String
        Dim createdGifName As String
        Dim newDwgName As String
        Dim firstPastedGif As String
        Dim firstGifIndx As Integer = -1
        Dim anyCopiedFilena As Boolean = False
        Dim dtSymbol As DataTable
        Dim slctItemCnt As Integer = ListViewHyDwExplorer.SelectedItems.Count
        Dim pastedAfterItem As ListViewItem
        ' The last selected item is the anchor after which pasted symbols are placed; it is read
        ' before the selection is cleared. With no selection the anchor is Nothing and the drop
        ' position decides.
        If slctItemCnt > 0 Then
            pastedAfterItem = ListViewHyDwExplorer.SelectedItems(slctItemCnt - 1)
        End If
        If ListViewHyDwExplorer.SelectedItems IsNot Nothing Then
            ListViewHyDwExplorer.SelectedItems.Clear()
        End If
        Try
            ' Nothing recorded to paste; the Finally block still restores the cursor.
            If copiedSymbolsGif Is Nothing OrElse copiedSymbolsGif.Count < 1 Then Return
            ' The folder selected now is the target of the paste.
            crntNodeID = TreeViewHyDwExplorer.SelectedNode.Tag

            For Each copiedDgmName As String In copiedSymbolsGif.Keys
                Try
                    If String.IsNullOrWhiteSpace(copiedDgmName) Then
                        Continue For
                    End If
                    dwgName = System.IO.Path.GetFileNameWithoutExtension(copiedDgmName)
                    ' In copy mode every symbol is duplicated on disk under a new GUID name; a
                    ' symbol whose files cannot be copied is skipped.
                    If cutSymbol = 0 Then
                        dtSymbol = oDataLayer.FetchDataTablebyDrawingNames(dwgsList)
                        If dtSymbol Is Nothing OrElse dtSymbol.Rows.Count < 1 Then Continue For
                        DataComponent = New ComponentData("")
                        createdGifName = createCopy(copiedDgmName, dwgName)
                        If createdGifName.Equals(String.Empty) Then Continue For
                        newDwgName = System.IO.Path.GetFileNameWithoutExtension(createdGifName)

                    End If
                    ' Only the first symbol to get here computes a position and shifts the
                    ' following items by the total count; the rest take consecutive orders, also
                    ' when that first one then fails to paste. For example, with a first order of
                    ' 6 and three symbols, they get 6, 7 and 8.
                    If firstGifIndx < 0 Then
                        firstGifIndx = UpdateListViewItemsOrder(copiedSymbolsGif.Count, pastedAfterItem)
                        firstPastedGif = If(cutSymbol = 0, createdGifName, copiedDgmName)
                    Else
                        firstGifIndx += 1
                    End If

                    If firstGifIndx >= 0 Then
                        If cutSymbol = 0 Then

                            ' Apostrophes are doubled for the filter expression, so a name like
                            ' A'B is searched as 'A''B'.
                            Dim selectedRow As DataRow() = dtSymbol.Select("DrawingName = '" & dwgName.Replace("'", "''") & "'")

                            ' Ensures the database has the columns the new row needs, then copies
                            ' ModifiedBy only when the fetched table has that column.
                            oDataLayer.CheckMissingColumnAndInsertNew()
                            Dim ModifiedBy As String = String.Empty
                            If dtSymbol.Columns.Contains("ModifiedBy") Then
                                ModifiedBy = selectedRow(0)("ModifiedBy").ToString
                            End If
                            'add it to database befor pasting operation
                            If oDataLayer.AddNewSymbolDataNew(newDwgName, crntNodeID, selectedRow(0)("Path").ToString, selectedRow(0)("ApplicationID"), selectedRow(0)("ComponentTypeID"), selectedRow(0)("IsStackable"), Date.Now, Date.Now, firstGifIndx, Date.Now, ModifiedBy) Then
                                ' The models recorded at copy time for the source drawing are
                                ' linked to the new drawing name in the current library.
                                Dim dtModel As DataTable = copiedSymbolsGif.Item(copiedDgmName)
                                If dtModel IsNot Nothing AndAlso dtModel.Rows.Count > 0 Then
                                    For Each modelRow As DataRow In dtModel.AsEnumerable()
                                        DataComponent.LinkComponentToSymbol(newDwgName, modelRow("ModelCodeID"), mvarCurrentLibraryID)
                                    Next
                                End If
                            Else
                                Continue For
                            End If
                        ElseIf cutSymbol = 1 AndAlso oDataLayer.UpdateSymbolFolder(dwgName, CStr(crntNodeID)) AndAlso oDataLayer.UpdateDisplayOrder(firstGifIndx, dwgName) Then
                            anyCopiedFilena = True

                        End If
                        ' Counts each symbol that reached this point, whether or not its cut
                        ' updates succeeded.
                        pastedCnt += 1
                    End If
                Catch ex As Exception

                    ' A failure shows its message and the loop goes on with the next symbol, but
                    ' it clears the success flag, so a single failure after a successful cut
                    ' leaves paste enabled.
                    MsgBox(ex.Message)
                    anyCopiedFilena = False
                End Try
            Next
            ' After a successful cut the data is consumed: paste is disabled and cutSymbol becomes
            ' 2.
            If anyCopiedFilena = True Then
                TsmPasteSymbl.Enabled = False
                cutSymbol = 2
            End If

            ' Makes the next node click reload the list; the reload below already shows the target
            ' folder with its new display orders.
            NodeSelectedProgramatcally = True

            ViewPageDetails(crntNodeID)
            SelectPastedItems(firstPastedGif)
            If DataComponent IsNot Nothing Then
                DataComponent.Dispose()
                DataComponent = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Copies a symbol's .gif and .dwg under a new GUID name and returns the new .gif path, or an
    ''' empty string when the .dwg folder is missing or any step throws.
    ''' </summary>
    Private Function createCopy(ByVal oldGif As String, ByVal oldDwgName As String) As String
        Try
            Dim newName As String = Guid.NewGuid.ToString
            Dim directoryName As String = Path.GetDirectoryName(oldGif)
            ' A name already used by a .gif in the folder or by a database row makes the function
            ' call itself with a fresh GUID.
            If Directory.GetFiles(directoryName).Contains(newName & ".gif") OrElse oDataLayer.GetCountByDrawingName(newName) > 0 Then Return createCopy(oldGif, oldDwgName)
            Dim newDgmPath As String
            Dim dwgDirectoryPath As String

            ' The .dwg folder is the .gif folder with its last three characters replaced, e.g.
            ' C:\Lib\gif becomes C:\Lib\dwg.
            dwgDirectoryPath = directoryName.Remove(directoryName.Length - 3, 3) & "dwg"

            If Directory.Exists(dwgDirectoryPath) Then

                ' The .gif is copied before the .dwg; if the .dwg copy throws, the function
                ' returns an empty string with the new .gif already on disk.
                newDgmPath = directoryName & "\" & newName & ".gif"
                File.Copy(oldGif, newDgmPath)
                Dim oldDwgPath As String = dwgDirectoryPath & "\" & oldDwgName & ".dwg"
                Dim newDwgPath As String = dwgDirectoryPath & "\" & newName & ".dwg"
                File.Copy(oldDwgPath, newDwgPath)
                Return newDgmPath
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Computes the display order for the first pasted symbol and shifts the stored order of every
    ''' list item from the insertion point on by the pasted count, making room for them. Returns -1
    ''' when no insertion point is found; any exception is swallowed and the value reached so far is
    ''' returned.
    ''' </summary>
    Private Function UpdateListViewItemsOrder(ByVal totalItemPasted As Integer, ByVal selectedItem As ListViewItem) As Integer
        Dim newIndex As Integer = -1
        Dim bound As RectangleF
        Dim dRow() As DataRow
        Dim pnt As Point = MousePointrLocn
        Dim nxtItemIndx As Integer = -1
        Dim lastItemIndx As Integer = ListViewHyDwExplorer.Items.Count - 1
        Try
            Dim lastItem As ListViewItem
            ' Display orders are read from the database rows of the target folder, matched to list
            ' items by drawing name.
            Dim dtSymbol As DataTable = oDataLayer.GetSymbolListForNodeID(TreeViewHyDwExplorer.SelectedNode.Tag)
            If lastItemIndx > -1 Then
                If selectedItem IsNot Nothing Then
                    ' The width of the item's cropped image, not of its whole cell, decides which
                    ' half of the anchor the drop point is on.
                    bound = getItemBounds(selectedItem)
                    dRow = dtSymbol.Select("DrawingName = '" & System.IO.Path.GetFileNameWithoutExtension(selectedItem.Tag.ToString).Replace("'", "''") & "'")
                    If Not String.IsNullOrWhiteSpace(dRow(0)("DisplayOrder").ToString) Then
                        ' Dropping on the left half of the anchor takes its place: with
                        ' DisplayOrder 5 the result is 5, and the anchor itself moves to 5 +
                        ' count. On the right half the result is 5 + 1 = 6, and shifting starts at
                        ' the next item.
                        newIndex = CInt(dRow(0)("DisplayOrder").ToString)
                    Else
                        ' Without a stored order, the item's list position stands in for it.
                        newIndex = selectedItem.Index
                    End If

                    nxtItemIndx = selectedItem.Index
                    If pnt.X >= selectedItem.Position.X + bound.Width / 2 Then
                        newIndex += 1
                        nxtItemIndx += 1
                    End If
                Else
                    ' With no anchor, placement is relative to the last item and to the item
                    ' nearest the drop point.
                    lastItem = ListViewHyDwExplorer.Items(lastItemIndx)
                    nxtItemIndx = ListViewHyDwExplorer.InsertionMark.NearestIndex(MousePointrLocn)
                    bound = getItemBounds(lastItem)
                    Dim displyOrder As Integer
                    ' The last row's stored order is used, or the last item's index if it has
                    ' none.
                    If Not String.IsNullOrWhiteSpace(dtSymbol.Rows(dtSymbol.Rows.Count - 1)("DisplayOrder").ToString) Then
                        displyOrder = dtSymbol.Rows(dtSymbol.Rows.Count - 1)("DisplayOrder").ToString
                    Else
                        displyOrder = lastItemIndx
                    End If
                    If nxtItemIndx = lastItemIndx Then    'insert in befor the last symbol
                        ' A point below the last item's image or right of it appends after it,
                        ' e.g. last order 9 gives 10 and no item is shifted.
                        If pnt.Y >= lastItem.Bounds.Y + bound.Height OrElse pnt.X >= lastItem.Position.X + bound.Width Then
                            newIndex = displyOrder + 1
                            nxtItemIndx = lastItemIndx + 1
                        Else
                            ' Otherwise the point is over the last item, giving its order minus
                            ' one and shifting the last item itself.
                            newIndex = displyOrder - 1
                            nxtItemIndx = lastItemIndx
                        End If
                    Else
                        If pnt.Y >= lastItem.Bounds.Y + bound.Height OrElse pnt.X >= lastItem.Position.X + bound.Width Then
                            newIndex = displyOrder + 1
                            nxtItemIndx = lastItemIndx + 1
                        Else
                            dRow = dtSymbol.Select("DrawingName = '" & System.IO.Path.GetFileNameWithoutExtension(ListViewHyDwExplorer.Items(nxtItemIndx).Tag.ToString).Replace("'", "''") & "'")
                            If String.IsNullOrWhiteSpace(dRow(0)("DisplayOrder").ToString) Then
                                newIndex = nxtItemIndx
                            Else
                                ' Dropping before a nearer item takes its order plus one; the item
                                ' itself is shifted only when the point lies right of its left
                                ' edge.
                                newIndex = CInt(dRow(0)("DisplayOrder").ToString) + 1
                            End If
                            If pnt.X > ListViewHyDwExplorer.Items(nxtItemIndx).Bounds.X Then
                                nxtItemIndx += 1
                            End If
                        End If
                    End If
                End If
                ' NearestIndex returns -1 when no item is near the point.
                If nxtItemIndx = -1 Then
                    Return -1
                End If
            Else
                ' An empty folder puts the first pasted symbol at order 0 and shifts nothing.
                newIndex = 0
                nxtItemIndx = 0

            End If

            ' Items at and after the insertion index move by the pasted count, e.g. with two
            ' symbols pasted, stored orders 3, 4 and 5 become 5, 6 and 7; an item with no stored
            ' order takes its index plus the count.
            For Itm1 As Integer = nxtItemIndx To ListViewHyDwExplorer.Items.Count - 1
                Dim itemTag As String = ListViewHyDwExplorer.Items(Itm1).Tag.ToString
                itemTag = System.IO.Path.GetFileNameWithoutExtension(itemTag)

                dRow = dtSymbol.Select("DrawingName = '" & itemTag.Replace("'", "''") & "'")
                Dim newOrder As Integer
                If Not String.IsNullOrWhiteSpace(dRow(0)("DisplayOrder").ToString) Then
                    newOrder = CInt(dRow(0)("DisplayOrder").ToString) + totalItemPasted
                Else
                    newOrder = Itm1 + totalItemPasted
                End If
                oDataLayer.UpdateDisplayOrder(newOrder, itemTag)
            Next
        Catch ex As Exception

        End Try

        Return newIndex
    End Function

    ''' <summary>
    ''' Returns the bounds of the item's cropped image, or the item's list bounds when the image
    ''' cannot be loaded; the loaded image is disposed either way.
    ''' </summary>
    Private Function getItemBounds(ByVal item As ListViewItem) As RectangleF
        Using img As Bitmap = GetItemImage(item.Tag.ToString)
            If img IsNot Nothing Then
                Return img.GetBounds(GraphicsUnit.Display)
            Else
                Return item.Bounds
            End If
        End Using
    End Function

    Private Sub SelectPastedItems(ByVal firstPastedGif As String)
        Try
            ' Finds the first pasted item by its image path and selects that many consecutive
            ' items, e.g. first index 4 with three symbols selects 4 to 6 and scrolls to and
            ' focuses 6.
            If Not String.IsNullOrWhiteSpace(firstPastedGif) Then
                Dim firstIndex As Integer

                ' If no tag matches, firstIndex stays 0 and selection starts at the first item.
                For Each Item1 As ListViewItem In Me.ListViewHyDwExplorer.Items
                    If Item1.Tag.ToString.Equals(firstPastedGif) Then
                        firstIndex = Item1.Index
                        Exit For
                    End If
                Next

                Dim selectTo As Integer = firstIndex - 1 + copiedSymbolsGif.Count
                Me.ListViewHyDwExplorer.MultiSelect = True
                Me.ListViewHyDwExplorer.BeginUpdate()
                For i As Integer = firstIndex To selectTo

                    Me.ListViewHyDwExplorer.Items(i).Selected = True

                Next
                Me.ListViewHyDwExplorer.Items(selectTo).EnsureVisible()
                Me.ListViewHyDwExplorer.Items(selectTo).Focused = True

                Me.ListViewHyDwExplorer.EndUpdate()
            End If
        Catch
        End Try
    End Sub

    Private Sub DeletePastedSymbolsAfterCut()

    End Sub

    ''' <summary>
    ''' Sorts list items by their current position, e.g. indices 2 and 5 give -3, so 2 comes first.
    ''' </summary>
    Private Class ListViewIndexComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return CType(x, ListViewItem).Index - CType(y, ListViewItem).Index
        End Function
    End Class

    ''' <summary>
    ''' Crops the image to the extents GetNonWhitePixel reports for the four modes; e.g. extents 10
    ''' and 50 on one axis give a width of 40.
    ''' </summary>
    Private Function RemoveWhiteSpaceFromImage(ByVal myImage As Image) As Bitmap
        Dim bmpFromImg As Bitmap = New Bitmap(myImage)
        Dim yMax As Integer = GetNonWhitePixel(bmpFromImg, 3)
        Dim xMin As Integer = GetNonWhitePixel(bmpFromImg, 2)
        Dim yMin As Integer = GetNonWhitePixel(bmpFromImg, 1)
        Dim xMax As Integer = GetNonWhitePixel(bmpFromImg, 4)

        Try
            ' An empty or out of range rectangle makes Clone throw, and the uncropped copy is
            ' returned instead.
            Dim cropRect As New Rectangle(xMin, yMin, xMax - xMin, yMax - yMin)
            RemoveWhiteSpaceFromImage = bmpFromImg.Clone(cropRect, bmpFromImg.PixelFormat)
            bmpFromImg.Dispose()
        Catch ex As Exception
            Return bmpFromImg
        End Try


    End Function

#End Region

End Class

Public Class TreeViewCustom
    Inherits TreeView
    ''/// <summary>
    ''/// Draw mode is set to owner draw all
    ''/// </summary>
    Public Sub New()
        MyBase.New()
        ' With OwnerDrawAll the control draws no nodes itself, so the DrawNode event must paint
        ' every node.
        Me.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
    End Sub
    ''/// <summary>
    ''/// Overriding window procsdure and eating the exception that is thrwoing by windnon procedure in soem case 
    ''/// In non necessary case or no other way around to fix the exception remove try catch  block and iither upgrade 
    ''/// to higher version of .net framework  or call this dll with some  other Consumer
    ''/// </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Only a NullReferenceException raised during message processing is swallowed; any other
        ' exception still reaches the caller.
        Try
            MyBase.WndProc(m)
        Catch ex As NullReferenceException
        End Try

    End Sub
End Class
