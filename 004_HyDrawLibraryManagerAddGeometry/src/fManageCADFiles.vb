' A Windows Forms screen that lists geometry file records from GeometryData in a grid filtered by
' category and file name. It shows the selected record's root folder, relative path and category
' for editing, with a thumbnail preview, and lets the user add, save, delete and open records.
' Selecting a row copies its values into the detail controls and into each control's Tag. Change
' handlers then compare each control's text with its Tag and clear oIsPopulating when they differ.
' Before the row, a filter or the form is left, IsAnyChange offers to save, and a refused save
' sets oLeaveRow, which the caller resets while cancelling its action. SetResourceManager must be
' called before the form is created.
Imports System.IO

''' <summary>
''' Form to manage geometry (CAD) files: list, add, edit and delete them.
''' </summary>
''' <remarks>This form is presented to the user on click of the toolbar button in the Library Manager
''' </remarks>
Public Partial Class fManageCADFiles
    Inherits System.Windows.Forms.Form

    Private Const RootFolderExp As String = "..." & "\"
    ''' <summary>
    ''' Replaced by a new GeometryData in PopulateCategories and after each child dialog closes, so
    ''' later queries go through the newest instance.
    ''' </summary>
    Private dataGeometry As GeometryData
    Private FileSelected As String
    Private SubFolderFileSelected As String
    Private isWebFolder As Boolean
    ''' <summary>
    ''' False means a detail field was edited away from the value stored in its Tag, and only then
    ''' does IsAnyChange prompt. It is set True by PopulateGeometryData, by a completed save and by
    ''' a declined prompt.
    ''' </summary>
    Dim oIsPopulating As Boolean = False
    ''' <summary>
    ''' Set True by tbsSaveDoc_Click when a save is refused. Every caller of IsAnyChange checks it,
    ''' resets it and abandons its own action, leaving focus on ButBrowseRootFolder.
    ''' </summary>
    Dim oLeaveRow As Boolean = False
    ''' <summary>
    ''' Row count of the last non-empty load. Deleting rows does not update it, and
    ''' EnableBrowseButton compares it with the grid's current row count.
    ''' </summary>
    Private RowCount As Integer = 0

    ''' <summary>
    ''' Shared by all instances and used from the constructor on, so it must be assigned before New
    ''' runs; otherwise the first call on it throws a NullReferenceException.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#Region "Windows"

    ''' <summary>
    ''' Localizes the control texts and tooltips through resManager. The edit-category button then
    ''' gets its own tooltip key, set after the general pass.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        resManager.UpdateFromResourceFile(Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)
        ToolTip1.SetToolTip(Me.butEditCategory, resManager.GetString("EditCADFileCategory"))

    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Add a new CAD file and refresh the list.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddGeometry(eventSender As System.Object, eventArgs As System.EventArgs) Handles tbsAddDoc.Click

        ' Unsaved edits are offered for saving first. If that save was refused, adding is
        ' abandoned so the user can correct the path.
        IsAnyChange()
        If oLeaveRow = True Then
            oLeaveRow = False
            oIsPopulating = False
            Me.ButBrowseRootFolder.Focus()
            Exit Sub
        End If

        AddGeometryForm.SetResourceManager(resManager)
        Dim oAddGeometryForm As New AddGeometryForm
        oAddGeometryForm.ShowDialog(Me)

        ' The dialog is modal, so these reloads run only after it closes. This lets a file added
        ' there appear in the category lists and the grid.
        dataGeometry = New GeometryData()
        PopulateCategories()
        PopulateGeometryData()

        ' Index 0 is the all-categories entry. The change handler reloads only if its Tag differs
        ' from this text, so the explicit reload above keeps the grid current either way.
        If cmbCategory.Items.Count > 0 Then
            cmbCategory.SelectedIndex = 0
        End If

    End Sub

    Private Sub CmdCancel_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles CmdCancel.Click

        Close()

    End Sub

    Private Sub CmdExpExcel_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles CmdExpExcel.Click

    End Sub

    ''' <summary>
    ''' Delete the selected CAD file and, if confirmed, its component link.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteCADFile(eventSender As System.Object, eventArgs As System.EventArgs) Handles tbsDeleteDoc.Click

        ' With no selected row the button does nothing. Rows are identified to GeometryData only
        ' by the value in the FileName column.
        If Me.DGVSearchResults.SelectedRows.Count > 0 Then

            Dim rowIndex As Integer = Me.DGVSearchResults.SelectedRows(0).Index
            Dim fileName As String = Me.DGVSearchResults.Rows(rowIndex).Cells("FileName").Value

            ' For a file linked to a component, the link is deleted before the geometry; answering
            ' No leaves both. The file's row is removed from the grid's data, without a refill, and the
            ' details are shown again for the row then selected (Mono shows them while it removes).
            If dataGeometry.isGeometryAttached(fileName) Then
                If MsgBox(resManager.GetString("TheFileIsLinkedToComponentDoYouWantDeleteTheFileAndComponentLink"), MsgBoxStyle.YesNo, Text) = MsgBoxResult.Yes Then
                    dataGeometry.DeleteLinkData(fileName)
                    dataGeometry.DeleteGeometry(fileName)
                    CType(Me.DGVSearchResults.DataSource, BindingSource).RemoveAt(rowIndex)
                    DGVSearchResults_SelectionChanged(Nothing, Nothing)
                    Exit Sub
                End If
            ElseIf MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheFile"), MsgBoxStyle.YesNo, Text) = MsgBoxResult.Yes Then
                dataGeometry.DeleteGeometry(fileName)
                CType(Me.DGVSearchResults.DataSource, BindingSource).RemoveAt(rowIndex)
                DGVSearchResults_SelectionChanged(Nothing, Nothing)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fill the data grid view with the CAD files matching the category and file name filters.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateGeometryData()

        ' Marks the detail fields as unedited, so the row changes caused by rebinding do not
        ' trigger the save prompt.
        oIsPopulating = True

        Dim categoryFilter As String = String.Empty
        ' The all-categories entry at index 0 gives an empty filter; any other entry filters by
        ' its displayed name.
        If cmbCategory.SelectedIndex > 0 Then
            categoryFilter = cmbCategory.Text
        End If

        ' Unbinding first empties the grid. A null table therefore leaves it empty with the status
        ' label untouched, and an empty one shows the label.
        DGVSearchResults.DataSource = Nothing

        Dim geometryTable As DataTable = dataGeometry.GetGeometry(categoryFilter, TxtfilterFileName.Text)

        If geometryTable IsNot Nothing Then
            If geometryTable.Rows.Count > 0 Then
                RowCount = geometryTable.Rows.Count
                Dim oBindingSource As New BindingSource(geometryTable, Nothing)
                DGVSearchResults.DataSource = oBindingSource

                ' Column 0 keeps its designer header. Each other column's header comes from its
                ' name plus "ColCAD", e.g. a CategoryName column reads key "CategoryNameColCAD".
                For i As Integer = 1 To DGVSearchResults.ColumnCount - 1
                    DGVSearchResults.Columns(i).HeaderText = resManager.GetString(DGVSearchResults.Columns(i).Name & "ColCAD")
                    DGVSearchResults.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Next

                ' Column 0 stays at index 0 but is displayed last. It is hidden when there are no
                ' rows.
                DGVSearchResults.Columns(0).Visible = True
                DGVSearchResults.Columns(0).DisplayIndex = DGVSearchResults.Columns.Count - 1
                lblResultStatus.Visible = False
            Else
                lblResultStatus.Visible = True
                DGVSearchResults.Columns(0).Visible = False
            End If
            geometryTable = Nothing
        End If

        DGVSearchResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

    ''' <summary>
    ''' Load form components with data from the db.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FGeometryReport_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        resManager.UpdateFromResourceFile(Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)

        ' Setting index 0 raises SelectedIndexChanged. Its Tag is still unset then, so the
        ' comparison there differs and the first grid load happens through that handler.
        PopulateCategories()
        Me.SplitContainer2.SplitterWidth = 7
        Me.cmbCategory.SelectedIndex = 0

        If DGVSearchResults.SelectedRows.Count > 0 Then
            DGVSearchResults.SelectedRows(0).Selected = False 'to clear default selected
        End If


    End Sub

    ''' <summary>
    ''' Populate the category combo boxes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateCategories()

        ' Rebuilds both category lists from scratch with a fresh GeometryData.
        cmbCategory.Items.Clear()
        cmbSelecteditemCategory.Items.Clear()
        dataGeometry = New GeometryData()
        Try
            ' If the localized text can't be read, a fixed English label is used so index 0 is
            ' always the all-categories entry.
            cmbCategory.Items.Add(resManager.GetString("AllCategories"))
        Catch
            cmbCategory.Items.Add("All Categories")
        End Try

        Dim CategoryData As DataTable = dataGeometry.GetCategories

        ' With no category table, only the filter list's all-categories entry remains and the
        ' details list stays empty.
        If IsNothing(CategoryData) = True Then
            Exit Sub
        End If

        If CategoryData.Rows.Count >= 1 Then
            For i As Integer = 0 To CategoryData.Rows.Count - 1
                ' Both lists receive the same names, but only the filter list has the extra entry,
                ' so their indexes are offset by one.
                cmbCategory.Items.Add(CategoryData.Rows(i).Item("CategoryName"))
                cmbSelecteditemCategory.Items.Add(CategoryData.Rows(i).Item("CategoryName"))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Release memory when closing form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FGeometryReport_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        dataGeometry = Nothing
        Finalize()

    End Sub

    ''' <summary>
    ''' Actions of the user selecting a selection in the data grid view control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DGVSearchResults_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles DGVSearchResults.SelectionChanged

        ' Tags are emptied before the texts are reloaded, so the change handlers, which ignore an
        ' empty Tag, don't count the loading as an edit. Each Tag is set again right after its
        ' control's text.
        Me.TxtFolderPath.Tag = String.Empty
        Me.cmbSelecteditemCategory.Tag = String.Empty
        Me.txtRelativeFilepath.Tag = String.Empty

        If Me.DGVSearchResults.SelectedRows.Count > 0 Then

            Dim rowIndex As Integer
            rowIndex = Me.DGVSearchResults.SelectedRows(0).Index

            'make sure cmbSelecteditemCategory populate with all category
            Me.cmbSelecteditemCategory.Text = Me.DGVSearchResults.Rows(rowIndex).Cells("CategoryName").Value
            Me.cmbSelecteditemCategory.Tag = Me.cmbSelecteditemCategory.Text

            Me.TxtFolderPath.Text = Me.DGVSearchResults.Rows(rowIndex).Cells("FolderPath").Value
            Me.TxtFolderPath.Tag = Me.TxtFolderPath.Text 'For detecting change of textbox

            'Get file name and directory from database
            SubFolderFileSelected = Me.DGVSearchResults.Rows(rowIndex).Cells("FolderName").Value

            'File selected in the data grid view
            FileSelected = Me.DGVSearchResults.Rows(rowIndex).Cells("FileName").Value

            ' With no file name the method returns early, leaving the panel, the delete button and
            ' the grid's button cells as they were.
            If IsNothing(FileSelected) Then Exit Sub

            'Web Folder
            isWebFolder = dataGeometry.isWebFolder(Me.TxtFolderPath.Text)

            ' The relative path always starts with a separator and has exactly one separator
            ' between folder and file. For example, FolderName "parts" or "\parts\" with FileName
            ' "a.ipt" both give "\parts\a.ipt".
            If isWebFolder = False Then

                Me.ButBrowseRootFolder.Enabled = True
                Me.butBrowseSubFolder.Enabled = True

                'Preview - make sure SubFolderFileSelected always start and end with "\"
                If SubFolderFileSelected.StartsWith("\") = False Then
                    If SubFolderFileSelected.EndsWith("\") = False Then
                        Me.txtRelativeFilepath.Text = "\" & SubFolderFileSelected & "\" & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    Else
                        Me.txtRelativeFilepath.Text = "\" & SubFolderFileSelected & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    End If
                Else
                    If SubFolderFileSelected.EndsWith("\") = False Then
                        Me.txtRelativeFilepath.Text = SubFolderFileSelected & "\" & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    Else
                        Me.txtRelativeFilepath.Text = SubFolderFileSelected & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    End If
                End If

                ' The preview path is root plus relative path, e.g. "C:\CAD" and "\parts\a.ipt"
                ' give "C:\CAD\parts\a.ipt".
                If Me.TxtFolderPath.Text <> String.Empty Then
                    DisplyImage(Me.TxtFolderPath.Text & Me.txtRelativeFilepath.Text)
                End If

            Else 'WebFolder

                ' Web folders can't be browsed or previewed. Their paths are built the same way
                ' with "/", e.g. "parts" gives "/parts/a.ipt", and the preview label is shown
                ' instead of an image.
                Me.ButBrowseRootFolder.Enabled = False
                Me.butBrowseSubFolder.Enabled = False

                If SubFolderFileSelected.StartsWith("/") = False Then

                    If SubFolderFileSelected.EndsWith("/") = False Then
                        Me.txtRelativeFilepath.Text = "/" & SubFolderFileSelected & "/" & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    Else
                        Me.txtRelativeFilepath.Text = "/" & SubFolderFileSelected & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    End If
                Else
                    If SubFolderFileSelected.EndsWith("/") = False Then
                        Me.txtRelativeFilepath.Text = SubFolderFileSelected & "/" & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    Else
                        Me.txtRelativeFilepath.Text = SubFolderFileSelected & FileSelected
                        Me.txtRelativeFilepath.Tag = Me.txtRelativeFilepath.Text

                    End If
                End If

                Image1.Image = Nothing
                Image1.BackgroundImage = Nothing
                Me.lblPreview.Visible = True

            End If

            ' Editing and deleting are enabled only once a row with a file name has been loaded
            ' into the details.
            SplitContainer2.Panel2.Enabled = True
            tbsDeleteDoc.Enabled = True

        Else
            ClearSelectedItemProps()
        End If

        EnableBrowseButton()

    End Sub

    ''' <summary>
    ''' Keeps one Openfile button visible, on the selected row, by pushing the button out of every
    ''' other row's cell with left padding.
    ''' </summary>
    Private Sub EnableBrowseButton()

        ' Make button visible for selected row
        ' Check all rows and set the button to colapsed on the rows that should not be seen
        For Each row As DataGridViewRow In DGVSearchResults.Rows

            Dim btnCell As DataGridViewButtonCell = row.Cells("Openfile")

            ' iSelect is recomputed for each row. With one row left but RowCount not 1 (three rows
            ' loaded, two deleted), the selection is cleared and every button is hidden.
            Dim iSelect As Integer = -1  'Value for nothing selected
            If DGVSearchResults.SelectedRows.Count > 0 Then
                If DGVSearchResults.Rows.Count <> 1 Then
                    iSelect = DGVSearchResults.SelectedRows.Item(0).Index
                ElseIf DGVSearchResults.Rows.Count = 1 And RowCount = 1 Then
                    iSelect = 0
                Else
                    DGVSearchResults.ClearSelection()
                End If

            End If
            If row.Index <> iSelect Then

                ' Padding of the column width plus 1000 pixels moves the button beyond the cell's
                ' right edge, so it isn't drawn.
                Dim myBtnWidth As Integer = DGVSearchResults.Columns("OpenFile").Width

                ' Create a variable to store our cell style (so we can reset it if we want)
                Dim c As New DataGridViewCellStyle

                ' Set the padding to be the width of the column plus a large offset
                ' to push the button off to the side.
                c.Padding = New Padding(myBtnWidth + 1000, 0, 0, 0)
                ' Set this cell's style to our new custom style
                btnCell.Style = c

            Else
                ' Create a variable to store our cell style (so we can reset it if we want)
                Dim c As New DataGridViewCellStyle

                ' No padding, so the button is shown
                c.Padding = New Padding(0, 0, 0, 0)
                ' Set this cell's style to our new custom style
                btnCell.Style = c
                btnCell.ToolTipText = resManager.GetString("Openfile")

            End If

        Next


    End Sub

    ''' <summary>
    ''' Empties and disables the detail panel and the delete button but leaves the Tags unchanged.
    ''' </summary>
    Private Sub ClearSelectedItemProps()

        Me.SplitContainer2.Panel2.Enabled = False

        Me.TxtFolderPath.Text = String.Empty

        Me.tbsDeleteDoc.Enabled = False

        Me.txtRelativeFilepath.Text = String.Empty
        Me.cmbSelecteditemCategory.SelectedItem = Nothing
        Me.Image1.Image = Nothing
        Me.Image1.BackgroundImage = Nothing

        ' Deselecting raises SelectionChanged, which empties the Tags and, finding no selected
        ' row, calls this method once more.
        If Me.DGVSearchResults.SelectedRows.Count > 0 Then
            Me.DGVSearchResults.SelectedRows(0).Selected = False 'clear default selected
        End If

    End Sub

    Private Sub displayImage(ByVal fileName As String)

    End Sub

    ''' <summary>
    ''' An empty name keeps whatever image is already shown. A missing file clears the image and
    ''' shows the preview label.
    ''' </summary>
    Private Sub DisplyImage(strFileName As String)

        If strFileName = String.Empty Then
            Exit Sub
        End If

        If File.Exists(strFileName) = False Then  'file does not exist
            Image1.Image = Nothing
            Image1.BackgroundImage = Nothing
            Me.lblPreview.Visible = True
            Exit Sub
        End If

        Me.Image1.Image = Nothing
        Me.Image1.BackgroundImage = Nothing
        Me.lblPreview.Visible = False
        ' Contains matches ".ipt" or ".iam" anywhere in the path and is case-sensitive, so ".IPT"
        ' files take the shell route.
        If strFileName.Contains(".ipt") Or strFileName.Contains(".iam") Then 'Inventor only
            ShowPreviewWinAPI_IPT(strFileName, Me.Image1)
        Else
            ShowPreviewWinAPI(strFileName, Me.Image1)
        End If

    End Sub

    ''' <summary>
    ''' Reads an Inventor file's stored thumbnail through Apprentice, falls back to the shell
    ''' thumbnail on any error, and always closes the document and the server.
    ''' </summary>
    Private Sub ShowPreviewWinAPI_IPT(strFileName As String, ByRef oPictureBox As PictureBox)
        Dim inventorApp As Inventor.ApprenticeServerComponent = Nothing
        Dim oDocument As Object = Nothing
        Try

            inventorApp = New Inventor.ApprenticeServerComponent
            Dim ipic As Inventor.IPictureDisp
            oDocument = inventorApp.Open(strFileName)
            ' The thumbnail is the "Thumbnail" property in the "Inventor Summary Information" set.
            ' It arrives as an IPictureDisp and is converted with the VB6 compatibility helper.
            ipic = oDocument.PropertySets.Item("Inventor Summary Information").Item("Thumbnail").Value
            Dim imgA As Image = Microsoft.VisualBasic.Compatibility.VB6.Support.IPictureDispToImage(ipic)

            ' The image is scaled to the box's size and then zoomed, which keeps it inside the
            ' box.
            oPictureBox.BackgroundImage = CType(imgA.GetThumbnailImage(oPictureBox.Width, oPictureBox.Height, Nothing, Nothing), Bitmap)
            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom
            oPictureBox.Refresh()

        Catch ex As Exception 'Something wrong
            ' The fallback draws into Image1, which is the box every caller in this file passes.
            ShowPreviewWinAPI(strFileName, oPictureBox:=Me.Image1)
        Finally
            If oDocument IsNot Nothing Then oDocument.Close()
            If inventorApp IsNot Nothing Then inventorApp.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Uses the Windows API Code Pack shell thumbnail. Any failure is ignored, leaving the box as
    ''' DisplyImage cleared it, and the shell file is disposed either way.
    ''' </summary>
    Private Sub ShowPreviewWinAPI(strFileName As String, ByRef oPictureBox As PictureBox)
        Dim oShellFile As Microsoft.WindowsAPICodePack.Shell.ShellFile = Nothing
        Try

            oShellFile = Microsoft.WindowsAPICodePack.Shell.ShellFile.FromFilePath(strFileName)
            Dim oB As System.Drawing.Bitmap = (oShellFile.Thumbnail.ExtraLargeBitmap)
            ' The colour at pixel (2,2) is taken as the background and made transparent.
            oB.MakeTransparent(oB.GetPixel(2, 2))
            oPictureBox.BackgroundImage = CType(oB, Image)
            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom
            oPictureBox.Refresh()
            oB = Nothing

        Catch ex As Exception
        Finally
            If oShellFile IsNot Nothing Then oShellFile.Dispose()
        End Try

    End Sub

    Private Sub DGVComponentDataSearchResults_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVSearchResults.Sorted

    End Sub

    Private Sub ButSave_Click(sender As System.Object, e As System.EventArgs)

        ClearSelectedItemProps()

    End Sub

    ''' <summary>
    ''' Every keystroke in the file-name filter runs a new query and rebinds the grid.
    ''' </summary>
    Private Sub TxtSearch_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtfilterFileName.TextChanged

        PopulateGeometryData()

    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCategory.SelectedIndexChanged

        ' Tag holds the last category that was loaded, so choosing the same text again does not
        ' reload.
        If cmbCategory.Tag <> cmbCategory.Text Then
            PopulateGeometryData()
            cmbCategory.Tag = cmbCategory.Text

        End If


    End Sub

    ''' <summary>
    ''' Choosing a root folder changes TxtFolderPath, which marks the details as edited through its
    ''' change handler, and enables saving.
    ''' </summary>
    Private Sub ButBrowseRootFolder_Click(sender As System.Object, e As System.EventArgs) Handles ButBrowseRootFolder.Click

        FolderBrowserDialog1.Description = resManager.GetString("SelectRootFolder")
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        FolderBrowserDialog1.SelectedPath = Me.TxtFolderPath.Text

        ' Any result other than Cancel accepts the chosen path.
        If FolderBrowserDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Me.TxtFolderPath.Text = FolderBrowserDialog1.SelectedPath
            Me.tbsSaveDoc.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Reachable only for local folders, since SelectionChanged disables this button for web
    ''' folders, so "\" is the separator used.
    ''' </summary>
    Private Sub butBrowseSubFolder_Click(sender As System.Object, e As System.EventArgs) Handles butBrowseSubFolder.Click

        FSelectFile.SetResourceManager(resManager)

        Dim oSelectFileForm = New FSelectFile(Me.TxtFolderPath.Text, Me.SubFolderFileSelected, Me.FileSelected)

        ' Only an OK with a selected file changes the relative path.
        If oSelectFileForm.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If oSelectFileForm.SelectedFile Is Nothing Then Exit Sub

        ' Examples: no folder gives "\" plus SelectedFileName. Folder "parts" with SelectedFile
        ' "parts\a.ipt" gives "\parts\a.ipt", and with SelectedFile "a.ipt" also gives
        ' "\parts\a.ipt".
        If oSelectFileForm.SelectedFolder = String.Empty Then
            Me.txtRelativeFilepath.Text = "\" & oSelectFileForm.SelectedFileName

        Else

            If oSelectFileForm.SelectedFile.Contains(oSelectFileForm.SelectedFolder.Trim) Then
                Me.txtRelativeFilepath.Text = "\" & oSelectFileForm.SelectedFile
            Else
                Me.txtRelativeFilepath.Text = "\" & oSelectFileForm.SelectedFolder & "\" & oSelectFileForm.SelectedFile
            End If
        End If

    End Sub

    ''' <summary>
    ''' After categories are edited, both lists are rebuilt and the previous choices are restored by
    ''' their text.
    ''' </summary>
    Private Sub butEditCategory_Click(sender As System.Object, e As System.EventArgs) Handles butEditCategory.Click


        fEditCategory.SetResourceManager(resManager)

        Dim oCategoryForm As New fEditCategory
        oCategoryForm.ShowDialog(Me)

        ' PopulateCategories replaces dataGeometry again, so the instance created and disposed
        ' here is not the one used afterwards.
        dataGeometry = Nothing
        dataGeometry = New GeometryData()
        dataGeometry.Dispose()

        ' The details choice is kept before the lists are cleared. The filter is restored from its
        ' Tag, the last category loaded into the grid.
        Dim current As String = Me.cmbSelecteditemCategory.Text
        Me.cmbSelecteditemCategory.Items.Clear()
        Me.cmbCategory.Items.Clear()

        PopulateCategories()

        Try
            cmbSelecteditemCategory.Text = current
            ' Failures while restoring the texts are ignored, leaving whatever the rebuilt lists
            ' selected.
            cmbCategory.Text = cmbCategory.Tag
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Validates and stores the detail fields for the selected row. Each refusal sets oLeaveRow,
    ''' which makes the caller abandon its action.
    ''' </summary>
    Private Sub tbsSaveDoc_Click(sender As System.Object, e As System.EventArgs) Handles tbsSaveDoc.Click

        Dim newFileName As String
        Dim newDirectory As String

        If isWebFolder = False Then

            ' For a local folder the root must exist. A blank root is left out of the message, and
            ' a non-blank one is followed by a space.
            If Directory.Exists(Me.TxtFolderPath.Text) = False Then

                Dim RootFolder As String
                If Me.TxtFolderPath.Text.Trim = "" Then
                    RootFolder = ""
                Else
                    RootFolder = Me.TxtFolderPath.Text & " "
                End If

                MsgBox(resManager.GetString("RootFolder") & " " &
                        RootFolder & resManager.GetString("DoesNotExist"), MsgBoxStyle.OkOnly, Me.Text)
                oLeaveRow = True
                Exit Sub
            End If

            ' The file at root plus relative path must exist, e.g. "C:\CAD" and "\parts\a.ipt".
            If File.Exists(Me.TxtFolderPath.Text & Me.txtRelativeFilepath.Text) = False Then
                MsgBox("'" & Me.TxtFolderPath.Text & Me.txtRelativeFilepath.Text & " " & resManager.GetString("DoesNotExist"), MsgBoxStyle.OkOnly, Me.Text)
                oLeaveRow = True
                Exit Sub
            End If

            'NewFile
            Dim arrayRString() As String = Me.txtRelativeFilepath.Text.Trim.Split("\")
            ' The last "\" segment is the file name and the rest, without its outer separators, is
            ' the directory: "\parts\sub\a.ipt" gives "a.ipt" and "parts\sub".
            newFileName = arrayRString(arrayRString.Length - 1)

            'newDirectory
            newDirectory = Me.txtRelativeFilepath.Text.Trim.Remove(Me.txtRelativeFilepath.Text.Trim.Length - newFileName.Length)
            If newDirectory.StartsWith("\") Then newDirectory = newDirectory.Remove(0, 1)
            If newDirectory.EndsWith("\") Then newDirectory = newDirectory.Remove(newDirectory.Length - 1, 1)


        Else
            ' Web directories keep their slashes, e.g. "/parts/a.ipt" gives "/parts/", because
            ' CellContentClick joins web parts without adding separators.
            Dim arrayRString() As String = Me.txtRelativeFilepath.Text.Trim.Split("/")
            newFileName = arrayRString(arrayRString.Length - 1)

            'newDirectory
            newDirectory = Me.txtRelativeFilepath.Text.Trim.Remove(Me.txtRelativeFilepath.Text.Trim.Length - newFileName.Length)

        End If


        ' With an unchanged name only the category, folder or root changed, so no duplicate check
        ' is needed.
        If Me.FileSelected = newFileName Then 'Same data - or just folder changes
            dataGeometry.UpdateGeometry(Me.FileSelected, newFileName, Me.cmbSelecteditemCategory.Text, newDirectory, Me.TxtFolderPath.Text, Me.isWebFolder)
        Else

            ' File names identify records, so a rename onto an existing name is refused.
            If dataGeometry.isGeometryExists(newFileName) = True Then
                MsgBox(resManager.GetString("CadFile") & " " & newFileName & " " & resManager.GetString("AlreadyExist"), MsgBoxStyle.OkOnly, Me.Text)
                oLeaveRow = True
                Exit Sub
            End If

            dataGeometry.UpdateGeometry(Me.FileSelected, newFileName, Me.cmbSelecteditemCategory.Text, newDirectory, Me.TxtFolderPath.Text, Me.isWebFolder) 'New CAD file
        End If

        ' The grid cells are updated in place instead of requerying, which keeps the filters and
        ' row position.
        If Me.DGVSearchResults.SelectedRows.Count > 0 Then
            Me.DGVSearchResults.SelectedRows(0).Cells("FileName").Value = newFileName
            Me.DGVSearchResults.SelectedRows(0).Cells("CategoryName").Value = Me.cmbSelecteditemCategory.Text
            Me.DGVSearchResults.SelectedRows(0).Cells("FolderPath").Value = Me.TxtFolderPath.Text
            Me.DGVSearchResults.SelectedRows(0).Cells("FolderName").Value = newDirectory
        End If

        ' Marks the details as unedited and clears the failure flag. Clearing the details then
        ' deselects the row.
        oIsPopulating = True

        oLeaveRow = False

        ClearSelectedItemProps()


    End Sub

    ''' <summary>
    ''' Root folders are edited in a separate dialog after any pending edit has been handled. The
    ''' grid is then reloaded because root paths may have changed.
    ''' </summary>
    Private Sub tsbEditRootFolder_Click(sender As System.Object, e As System.EventArgs) Handles tsbEditRootFolder.Click

        IsAnyChange()
        If oLeaveRow = True Then
            oLeaveRow = False
            oIsPopulating = False
            Me.ButBrowseRootFolder.Focus()
            Exit Sub
        End If

        fEditFolder.SetResourceManager(resManager)
        Dim oFolderForm As New fEditFolder

        ' Root folders are cleaned before the dialog shows them.
        dataGeometry.CleanRootFolders()
        oFolderForm.ShowDialog()

        ' A fresh GeometryData is created after the dialog, and the grid is reloaded with it.
        dataGeometry.Dispose()
        dataGeometry = Nothing
        dataGeometry = New GeometryData()

        PopulateGeometryData()

    End Sub

    Private Sub DGVSearchResults_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVSearchResults.CellContentClick

        ' Only clicks on data rows of the button column open a file; e.RowIndex is -1 for the
        ' header. The path is joined with "\" (a web folder's parts, which hold their "/", as they
        ' are) and opened through the shell with its associated program, and errors are shown to
        ' the user.
        If TypeOf sender.Columns(e.ColumnIndex) Is System.Windows.Forms.DataGridViewButtonColumn AndAlso _
            e.RowIndex >= 0 Then

            Dim fileColumn As DataGridViewColumn = DGVSearchResults.Columns("FileName")
            Dim folderColumn As DataGridViewColumn = DGVSearchResults.Columns("FolderName")
            Dim rootColumn As DataGridViewColumn = DGVSearchResults.Columns("FolderPath")
            Dim fileName As String = DGVSearchResults.Rows(e.RowIndex).Cells(fileColumn.Index).Value
            Dim folderName As String = DGVSearchResults.Rows(e.RowIndex).Cells(folderColumn.Index).Value
            Dim filePath As String = DGVSearchResults.Rows(e.RowIndex).Cells(rootColumn.Index).Value & "\" & folderName & "\" & fileName
            If dataGeometry.isWebFolder(DGVSearchResults.Rows(e.RowIndex).Cells(rootColumn.Index).Value) Then filePath = DGVSearchResults.Rows(e.RowIndex).Cells(rootColumn.Index).Value & folderName & fileName
            If filePath <> String.Empty Then
                Try
                    HyDrawSystem.LinkedDocEditor.OpenFile(filePath)
                Catch ex As System.Exception

                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "HyDraw Library Manager")
                End Try

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Over the OpenFile column, cell tooltips are shown only if that column is at index 0. Over
    ''' other columns, and anywhere on the current row, they are shown.
    ''' </summary>
    Private Sub DGVSearchResults_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DGVSearchResults.CellMouseEnter
        ' If mouse over a column other than the Openfile column then dont show tool tips
        ' so the full text can be seen
        If DGVSearchResults.Rows.Count > 0 Then
            Dim colOpenFile As DataGridViewColumn = DGVSearchResults.Columns("OpenFile")
            If colOpenFile.Index = e.ColumnIndex Then
                DGVSearchResults.ShowCellToolTips = colOpenFile.Index = 0
            Else
                DGVSearchResults.ShowCellToolTips = True
            End If
            If DGVSearchResults.CurrentCell IsNot Nothing AndAlso
                e.RowIndex = DGVSearchResults.CurrentCell.RowIndex Then
                DGVSearchResults.ShowCellToolTips = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Offers to save when a detail field differs from the value stored in its Tag. A refused save
    ''' leaves oLeaveRow set for the caller to act on.
    ''' </summary>
    Private Sub IsAnyChange()

        If Not oIsPopulating Then
            ' The category is compared through SelectedItem, while the two text boxes compare
            ' their Text.
            If TxtFolderPath.Tag <> TxtFolderPath.Text Or
                cmbSelecteditemCategory.Tag <> cmbSelecteditemCategory.SelectedItem Or
                txtRelativeFilepath.Tag <> txtRelativeFilepath.Text Then
                ' make sure all changes saved!
                If MsgBox(resManager.GetString("DoYouWantToSaveTheChanges"),
                       MsgBoxStyle.YesNo, Text) = vbYes Then

                    ' Saving may refuse and set oLeaveRow; a successful save clears the details.
                    tbsSaveDoc_Click(Nothing, Nothing)

                Else
                    ' Declining discards the edits by marking the details unedited and clearing
                    ' them.
                    oIsPopulating = True
                    ClearSelectedItemProps()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving a row checks for unsaved edits to that row's details.
    ''' </summary>
    Private Sub DGVSearchResults_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DGVSearchResults.RowLeave
        IsAnyChange()
    End Sub

    ''' <summary>
    ''' After a refused save the grid stays on the row. oIsPopulating is set True, so IsAnyChange
    ''' won't prompt again until a field's change handler clears it.
    ''' </summary>
    Private Sub DGVSearchResults_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DGVSearchResults.RowValidating
        If oLeaveRow Then
            e.Cancel = True
            oLeaveRow = False
            oIsPopulating = True
            ButBrowseRootFolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Entering a filter control first handles unsaved edits. After a refused save, focus moves
    ''' back and the edit stays flagged through oIsPopulating False.
    ''' </summary>
    Private Sub cmbCategory_Enter(sender As Object, e As EventArgs) Handles cmbCategory.Enter
        IsAnyChange()
        If oLeaveRow Then
            oLeaveRow = False
            oIsPopulating = False
            ButBrowseRootFolder.Focus()
        End If
    End Sub
    Private Sub TxtfilterFileName_Enter(sender As Object, e As EventArgs) Handles TxtfilterFileName.Enter
        IsAnyChange()
        If oLeaveRow Then
            oLeaveRow = False
            oIsPopulating = False
            ButBrowseRootFolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty Tag means no row is loaded or one is loading, so the change is ignored. Otherwise
    ''' the edited flag follows whether the text differs from the loaded value, so typing the
    ''' original back clears it.
    ''' </summary>
    Private Sub TxtFolderPath_TextChanged(sender As Object, e As EventArgs) Handles TxtFolderPath.TextChanged
        If TxtFolderPath.Tag <> String.Empty Then
            If TxtFolderPath.Tag <> TxtFolderPath.Text Then
                oIsPopulating = False
            Else
                oIsPopulating = True
            End If
        End If
    End Sub
    Private Sub txtRelativeFilepath_TextChanged(sender As Object, e As EventArgs) Handles txtRelativeFilepath.TextChanged
        If txtRelativeFilepath.Tag <> String.Empty Then
            If txtRelativeFilepath.Tag <> txtRelativeFilepath.Text Then
                oIsPopulating = False
            Else
                oIsPopulating = True
            End If
        End If
    End Sub

    Private Sub cmbSelecteditemCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelecteditemCategory.SelectedIndexChanged
        If cmbSelecteditemCategory.Tag <> String.Empty Then 'Make sure it is not null
            If cmbSelecteditemCategory.Tag <> cmbSelecteditemCategory.Text Then
                oIsPopulating = False
            Else
                oIsPopulating = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A refused save during closing cancels the close so the user can correct the path.
    ''' </summary>
    Private Sub fManageCADFiles_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        IsAnyChange()
        If oLeaveRow Then
            oLeaveRow = False
            oIsPopulating = False
            Me.ButBrowseRootFolder.Focus()
            e.Cancel = True

        End If

    End Sub
End Class
