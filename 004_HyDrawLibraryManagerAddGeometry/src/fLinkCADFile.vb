' A dialog for picking a CAD file from the geometry library. Loading fills the category combo box
' from GeometryData, and each category change or filter keystroke queries again and refills the
' results grid. Entering a row shows a thumbnail, through an Inventor Apprentice server for part
' and assembly files, with the shell thumbnail as fallback. OK turns the selected row into a
' LinkedDocument that callers read through SelectedCADFile once DialogResult is OK.
' SetResourceManager must run before the form is constructed, because the constructor localizes
' controls through the shared resManager.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports HyDrawLibraryManager_Utility
Imports HyDrawSystem
Imports Microsoft.WindowsAPICodePack.Shell
Imports VestLocalization

Public Class fLinkCADFile

    ''' <summary>
    ''' Shared by every instance of the form and Nothing until SetResourceManager is called; the
    ''' constructor, Load and OK all dereference it.
    ''' </summary>
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Set a resource manager which was instanitated in main project
    ''' </summary>
    ''' <param name="oResourceManager"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Assigned only by OK, so it stays Nothing when the dialog is cancelled or closed.
    ''' </summary>
    Private SelectedLnkdDoc As LinkedDocument
    ''' <summary>
    ''' Created on Load, replaced after Add New, and disposed when the form is disposed.
    ''' </summary>
    Private dataGeometry As GeometryData
    Private oSymbolType As String
    Private imageLeftPos As Double
    Private imageTopPos As Double
    Private imageWidthLen As Double
    Private imageHeightLen As Double
    Private DIALOGBOXCAPTION As String
    Private oGeoData As GeometryData

    Public ReadOnly Property SelectedCADFile() As LinkedDocument
        Get
            SelectedCADFile = SelectedLnkdDoc
        End Get
    End Property

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butOK.Click
        ' Without this guard, the row lookups below would fail on an empty selection.
        If Me.DGVSearchResults.SelectedRows.Count = 0 Then
            MsgBox(resManager.GetString("SelectFile"), , Me.Text)
            Exit Sub
        End If
        SelectedLnkdDoc = New LinkedDocument
        SelectedLnkdDoc.FileName = DGVSearchResults.SelectedRows().Item(0).Cells("FileName").Value
        SelectedLnkdDoc.Description = DGVSearchResults.SelectedRows().Item(0).Cells("CategoryName").Value
        Dim subfolder As String = DGVSearchResults.SelectedRows().Item(0).Cells("FolderName").Value
        Dim rootfolder As String = DGVSearchResults.SelectedRows().Item(0).Cells("FolderPath").Value
        SelectedLnkdDoc.FolderPath = rootfolder + "\" + subfolder
        ' The root decides the separator: a web folder joins with "/" and any other root with "\".
        ' A separator is added only when the subfolder lacks one. For example, "C:\Lib" with
        ' "Pipes" gives "C:\Lib\Pipes", and with "\Pipes" it also gives "C:\Lib\Pipes".
        If dataGeometry.isWebFolder(rootfolder) = False Then
            If (Not subfolder.StartsWith("\")) Then
                SelectedLnkdDoc.FolderPath = rootfolder + "\" + subfolder
            Else
                SelectedLnkdDoc.FolderPath = rootfolder + subfolder
            End If
        Else
            If (Not subfolder.StartsWith("/")) Then
                SelectedLnkdDoc.FolderPath = rootfolder + "/" + subfolder
            Else
                SelectedLnkdDoc.FolderPath = rootfolder + subfolder
            End If
        End If

        ' Setting DialogResult lets the caller of ShowDialog tell OK apart from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub fLinkCADFile_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        dataGeometry.Dispose()
        dataGeometry = Nothing
        oGeoData = Nothing
    End Sub

    Private Sub FInsertGeometry_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        dataGeometry = New GeometryData("", Nothing, 0)

        ' The localized "all categories" entry sits at index 0, and PopulateGeometryData reads
        ' index 0 as no category filter.
        cmbCategory.Items.Add(resManager.GetString("AllCategories"))
        Dim oCategoriesTable As DataTable = dataGeometry.GetCategories()

        Dim n As Integer
        For n = 0 To oCategoriesTable.Rows.Count - 1
            cmbCategory.Items.Add(oCategoriesTable.Rows(n).Item("CategoryName"))
        Next n
        ' Setting SelectedIndex raises SelectedIndexChanged, which fills the grid for the first
        ' time.
        cmbCategory.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rebuilds the category list after the library changes and tries to keep the category the user
    ''' had chosen.
    ''' </summary>
    Private Sub populateCategories()
        Dim oCategoriesTable As DataTable = dataGeometry.GetCategories
        Dim currentCategoryText As String = Me.cmbCategory.Text
        cmbCategory.Items.Clear()
        cmbCategory.Items.Add(resManager.GetString("AllCategories"))
        Dim n As Integer
        For n = 0 To oCategoriesTable.Rows.Count - 1
            cmbCategory.Items.Add(oCategoriesTable.Rows(n).Item(0))
        Next
        ' Empty text means there is nothing to restore. A failure to set the old text is ignored,
        ' so the list stays as rebuilt.
        If Not (currentCategoryText = String.Empty) Then
            Try
                cmbCategory.Text = currentCategoryText
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub PopulateGeometryData()
        Dim oSelCategory As String = String.Empty
        ' Index 0, or no selection at all, passes an empty category, which asks for all
        ' categories.
        If Me.cmbCategory.SelectedIndex > 0 Then
            oSelCategory = Me.cmbCategory.Text
        End If

        DGVSearchResults.Rows.Clear()

        Dim oTable As DataTable = dataGeometry.GetGeometry(oSelCategory, TxtfilterFileName.Text)

        If Not oTable Is Nothing Then
            If oTable.Rows.Count > 0 Then
                Dim n, rowIndex, i, remainder As Integer
                For n = 0 To oTable.Rows.Count - 1
                    rowIndex = Me.DGVSearchResults.Rows.Add()
                    For i = 0 To oTable.Columns.Count - 1
                        ' Grid cells are matched by column name, so each column of the query
                        ' result needs a grid column with the same name. Values are stored as
                        ' strings.
                        Me.DGVSearchResults.Rows(rowIndex).Cells(oTable.Columns(i).ColumnName).Value = oTable.Rows(n)(i).ToString()
                    Next i
                    ' Odd row indexes get shaded. Because the grid was cleared first, rowIndex
                    ' equals n, so rows 1, 3, 5 turn WhiteSmoke.
                    Math.DivRem(rowIndex, 2, remainder)
                    If remainder > 0 Then
                        Me.DGVSearchResults.Rows(n).DefaultCellStyle.BackColor = Drawing.Color.WhiteSmoke
                    End If
                Next n
                lblResultStatus.Visible = False
            Else
                ' Shown when the query returns a table with no rows.
                lblResultStatus.Visible = True
            End If
            oTable = Nothing
        End If

        'Deselect first row 
        If DGVSearchResults.RowCount > 0 Then
            ' Leaves no row selected or current, so OK reports that a file must be chosen instead
            ' of taking the first row by default, and a click on the first row shows its preview.
            DGVSearchResults.Rows(0).Selected = False
            DGVSearchResults.CurrentCell = Nothing
        End If

        'Set MinimumWidth to Width
        Dim col As DataGridViewColumn
        ' Each column's current width becomes its minimum before autosizing is turned on, so no
        ' column shrinks below it.
        For Each col In DGVSearchResults.Columns
            col.MinimumWidth = col.Width
        Next

        DGVSearchResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub DGVSearchResults_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DGVSearchResults.RowEnter
        ' Builds the full path with "\" separators. For example, root "C:\Lib", folder "Pipes" and
        ' file "a.ipt" give "C:\Lib\Pipes\a.ipt".
        Dim strFileName As String = DGVSearchResults.Rows(e.RowIndex).Cells("FileName").Value
        Dim strFolder As String = DGVSearchResults.Rows(e.RowIndex).Cells("FolderName").Value
        Dim rootfolder As String = DGVSearchResults.Rows(e.RowIndex).Cells("FolderPath").Value
        Image1.Image = Nothing
        If strFileName <> String.Empty Then
            strFileName = rootfolder + "\" + strFolder + "\" + strFileName
            If File.Exists(strFileName) Then
                ' Matches ".ipt" or ".iam" anywhere in the path. Those files go through Inventor,
                ' and all others go straight to the shell thumbnail.
                If (strFileName.Contains(".ipt") Or strFileName.Contains(".iam")) Then
                    ShowPreviewWinAPI_IPT(strFileName, Image1)
                Else
                    ShowPreviewWinAPI(strFileName, Image1)
                End If
            Else
                Image1.Image = Nothing
                Image1.BackgroundImage = Nothing
            End If
        End If
    End Sub

    Private Sub ShowPreviewWinAPI_IPT(strFileName As String, ByRef oPictureBox As PictureBox)
        Dim oInventorApp As ApprenticeServerComponent = Nothing
        Dim oDocument As Object = Nothing
        Try
            ' The Apprentice server is created late-bound from its class ID, so no installed
            ' interop registration is needed at compile time.
            oInventorApp = Activator.CreateInstance(Marshal.GetTypeFromCLSID(New Guid("C343ED84-A129-11D3-B799-0060B0F159EF")))
            oDocument = oInventorApp.Open(strFileName)
            ' The preview comes from the Thumbnail property stored in the document's summary
            ' information property set.
            Dim disp As IPictureDisp = oDocument.PropertySets.Item("Inventor Summary Information").Item("Thumbnail").Value
            Dim image As System.Drawing.Image
            image = Microsoft.VisualBasic.Compatibility.VB6.Support.IPictureDispToImage(disp)
            ' The thumbnail is scaled to the picture box size and drawn as a zoomed background
            ' image.
            oPictureBox.BackgroundImage = CType(image.GetThumbnailImage(oPictureBox.Width, oPictureBox.Height, Nothing, Nothing), Bitmap)
            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom
            oPictureBox.Refresh()

        Catch ex As Exception
            ' On any failure, such as the server being unavailable or the thumbnail missing, the
            ' shell thumbnail is tried instead.
            ShowPreviewWinAPI(strFileName, Image1)
        Finally
            ' The document and the preview server are closed, so no file stays open per row.
            If oDocument IsNot Nothing Then oDocument.Close()
            If oInventorApp IsNot Nothing Then oInventorApp.Close()
        End Try

    End Sub

    Private Sub ShowPreviewWinAPI(strFileName As String, ByRef oPictureBox As PictureBox)

        Dim oImage As Bitmap
        Dim ShellFile1 As ShellFile = Nothing
        Try
            ShellFile1 = Microsoft.WindowsAPICodePack.Shell.ShellFile.FromFilePath(strFileName)
            oImage = ShellFile1.Thumbnail.ExtraLargeBitmap
            ' The colour at pixel (2, 2) is taken as the background and made transparent.
            oImage.MakeTransparent(oImage.GetPixel(2, 2))
            oPictureBox.BackgroundImage = oImage
            oPictureBox.BackgroundImageLayout = ImageLayout.Zoom
            oPictureBox.Refresh()
            oImage = Nothing
        Catch ex As Exception
            ' Shell failures are reported in a message box, and the picture box keeps the image
            ' cleared by RowEnter.
            MsgBox(ex.Message)
        Finally
            If ShellFile1 IsNot Nothing Then ShellFile1.Dispose()
        End Try

    End Sub

    Private Sub DGVComponentDataSearchResults_Sorted(sender As Object, e As EventArgs) Handles DGVSearchResults.Sorted
        Dim index As Integer
        ' Sorting reorders rows, so striping is reapplied by position. Even rows are reset to the
        ' window colour so that rows carried over from odd positions lose their shading.
        For index = 0 To sender.Rows.Count - 1
            Dim y As Integer
            Math.DivRem(index, 2, y)
            If y > 0 Then
                sender.Rows(index).DefaultCellStyle.BackColor = Drawing.Color.WhiteSmoke
            Else
                sender.Rows(index).DefaultCellStyle.BackColor = SystemColors.Window
            End If
        Next

    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        PopulateGeometryData()
    End Sub

    Private Sub TxtfilterFileName_TextChanged(sender As Object, e As EventArgs) Handles TxtfilterFileName.TextChanged
        PopulateGeometryData()
    End Sub

    Private Sub butAddNew_Click(sender As Object, e As EventArgs) Handles butAddNew.Click
        ' The add form gets the same resource manager before construction, since its own
        ' constructor may rely on it.
        AddGeometryForm.SetResourceManager(resManager)
        Dim oAddGeometry As New AddGeometryForm
        oAddGeometry.ShowDialog()
        oAddGeometry.Dispose()
        ' The data source is recreated after the add dialog closes, so the category and grid
        ' refreshes below can see the new entries.
        dataGeometry.Dispose()
        dataGeometry = Nothing
        dataGeometry = New GeometryData("", Nothing, 0)
        populateCategories()
        PopulateGeometryData()
    End Sub

    Public Sub New()
        ' This call is required by the designer. 
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call. 
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
    End Sub

End Class
