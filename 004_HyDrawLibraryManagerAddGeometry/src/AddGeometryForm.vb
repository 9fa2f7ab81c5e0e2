' Registers CAD geometry files in a catalogue through GeometryData, either from a LAN folder or
' from a web URL. Choosing a folder rebuilds a tree of its subfolders, keyed by full path.
' Selecting a tree node fills the list view with that folder's files, sorted once by the column
' sorter. Checking files enables OK and the category box. On OK each checked file is found again
' under the selected node and inserted, or updated after the user agrees to overwrite; in web mode
' the URL is split into host, path and file name instead. SetResourceManager must run before the
' constructor, and GeometryData is only created in Shown.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports HyDrawLibraryManager_Utility
Imports VestLocalization
Imports System.IO

Public Class AddGeometryForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One field is reused in two places: Load holds each new header in it, and PopulateFileList
    ''' uses it as its For Each variable, so afterwards it refers to the last column visited.
    ''' </summary>
    Private columnheader As ColumnHeader

    ' variable to hold the list view column sorter
    Private lvwColumnSorter As ListViewColumnSorter

#Region "AddGeometry Form Declaration"

    ''' <summary>
    ''' Created in the Shown handler, so every handler that reads categories or writes geometry
    ''' depends on Shown having run first.
    ''' </summary>
    Private dataGeometry As GeometryData

    Private Declare Function SendMessageA Lib "User32" (ByVal hWnd As IntPtr, ByVal m As Int32, _
                                                        ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' TV_FIRST (&amp;H1100) plus 44 is the Win32 tree-view message that sets extended styles; its
    ''' wParam is the mask of bits to change and its lParam holds their new values.
    ''' </summary>
    Private Const TVM_SETEXTENDEDSTYLE As Int32 = &H1100 + 44
    ''' <summary>
    ''' This extended style makes the tree view paint through an off-screen buffer, which reduces
    ''' flicker while the owner-drawn nodes repaint.
    ''' </summary>
    Private Const TVS_EX_DOUBLEBUFFER As Int32 = &H4

    ''' <summary>
    ''' Shared by every instance and set only through SetResourceManager; the constructor already
    ''' reads it, so it must be assigned before New.
    ''' </summary>
    Private Shared resManager As ResManager

    ''' <summary>
    ''' Both fields are Shared, so they outlive one dialog. Once the user ticks the box not to be
    ''' asked again, ShowCustomMsgBox becomes False and the last stored answer is applied to every
    ''' later duplicate in this process.
    ''' </summary>
    Private Shared CustomMsgBoxRslt As MsgBoxResult
    Private Shared ShowCustomMsgBox As Boolean = True

    ''' <summary>
    ''' Builds the style from the form's DoubleBuffered flag, which the constructor's
    ''' OptimizedDoubleBuffer style turns on. It passes only the double-buffer bit as the mask, so
    ''' no other extended style of the tree view is changed.
    ''' </summary>
    Private Sub UpdateExtendedStyles()
        Dim style As Int32 = 0
        If DoubleBuffered Then
            style = style Or TVS_EX_DOUBLEBUFFER
        End If
        If style <> 0 Then
            SendMessageA(Me.trvSubFolder.Handle, TVM_SETEXTENDEDSTYLE, TVS_EX_DOUBLEBUFFER, style)
        End If
    End Sub

    ''' <summary>
    ''' Runs once the form's window exists, so the handles the message needs are available.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        UpdateExtendedStyles()
    End Sub

    ''' <summary>
    ''' Opens the folder dialog at the last used path. Any result other than Cancel stores and saves
    ''' the choice, and assigning txtFolderPath.Text fires TextChanged, which rebuilds the folder
    ''' tree.
    ''' </summary>
    Private Sub CmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectFolder")
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        FolderBrowserDialog1.SelectedPath = My.Settings.AddGeometryLastPath

        If FolderBrowserDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            txtFolderPath.Text = FolderBrowserDialog1.SelectedPath
            My.Settings.AddGeometryLastPath = FolderBrowserDialog1.SelectedPath
            My.Settings.Save()
            If Not (txtFolderPath.Text = "") Then
            End If
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' In LAN mode every checked file is written with the chosen category. In web mode the work
    ''' goes to AddNewCADWebFile, and a False result returns early so the dialog stays open.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butOK.Click
        Try
            ' Save the values to the database

            If DocumentOnLAN.Checked = True Then

                Dim CadFileFullName As String
                If cmbCategory.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("SelectCadFileCategory"), MsgBoxStyle.OkOnly, Text)
                    ' Leaving before DialogResult is set keeps the dialog open for the user to
                    ' pick a category.
                    Exit Sub
                End If

                ' Walks the checked items from last to first. Nothing is removed from the list, so
                ' the direction only sets the order of inserts and prompts.
                For i As Integer = ListView1.CheckedItems.Count - 1 To 0 Step -1
                    CadFileFullName = ListView1.CheckedItems(i).Text

                    ' The selected node's Name is a full folder path. The file is searched for
                    ' again by its name under that path, recursively when the box is ticked, and
                    ' the first match supplies its folder.
                    Dim CurrentDir As New DirectoryInfo(trvSubFolder.SelectedNode.Name)
                    Dim GeomFiles() As IO.FileInfo
                    If cbIncludeSubFolders.Checked Then
                        GeomFiles = CurrentDir.GetFiles(CadFileFullName, SearchOption.AllDirectories)
                    Else
                        GeomFiles = CurrentDir.GetFiles(CadFileFullName, SearchOption.TopDirectoryOnly)
                    End If

                    If GeomFiles.Length > 0 Then
                        Dim SubFolder As String = GeomFiles(0).DirectoryName
                        ' Strips the chosen root and normalises separators to backslashes. For
                        ' example, root C:\Geo and file folder C:\Geo\A\B give A\B; on a platform
                        ' whose separator is "/", a folder a/b becomes a\b.
                        SubFolder = SubFolder.Replace(txtFolderPath.Text & Path.DirectorySeparatorChar, String.Empty).Replace(Path.DirectorySeparatorChar, "\"c)

                        ' Duplicates are detected by file name alone; a new entry is inserted with
                        ' the web flag False.
                        If dataGeometry.isGeometryExists(CadFileFullName) = False Then
                            dataGeometry.InsertGeometry(CadFileFullName, cmbCategory.Text, txtFolderPath.Text, SubFolder, False)
                        Else
                            ' If Cad File with same name already exists then ask to overwrite it from selected path

                            If ShowCustomMsgBox = True Then
                                ' new custom message box
                                Dim cust_msgbox As CustomMsgBox = New CustomMsgBox(Me.Text, CadFileFullName & " " & resManager.GetString("AlreadyExistsDoYouWantToOverwrite"), resManager.GetString("DoNotAskAgain"), MsgBoxStyle.YesNo)
                                CustomMsgBoxRslt = cust_msgbox.ShowDialog()
                                ' Reads back whether the user still wants the prompt; False stops
                                ' all later prompts and keeps CustomMsgBoxRslt for reuse.
                                ShowCustomMsgBox = cust_msgbox.ShowMsgBox
                            End If

                            If CustomMsgBoxRslt = MsgBoxResult.Yes Then
                                ' The name is passed twice, and subfolder and root come in the
                                ' opposite order from InsertGeometry.
                                dataGeometry.UpdateGeometry(CadFileFullName, CadFileFullName, cmbCategory.Text, SubFolder, txtFolderPath.Text, False)
                            End If
                        End If
                    Else
                        ' A checked name with no match under the node is reported, and the loop
                        ' goes on with the remaining items.
                        MsgBox(resManager.GetString("File") & " " & CadFileFullName & " " & resManager.GetString("DoesNotExistInTheSelectedFolder"), MsgBoxStyle.OkOnly, Text)
                    End If
                Next
            ElseIf Not AddNewCADWebFile() Then
                Exit Sub
            End If

        Catch ex As Exception
            ' After the message, control falls through to the DialogResult line below, so an
            ' exception still closes the dialog with OK.
            MsgBox(ex.Message)
        End Try
        ' Set here, not on the button: under Mono setting it closes a modal dialog at once.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub GetFileNameAndFolderFromUrl(ByRef FileName As String, ByRef Folder As String, ByRef SubFolder As String, ByVal uri As Uri)
        Try
            Folder = uri.AbsoluteUri.Replace(uri.PathAndQuery, String.Empty)
            Dim TullyPathAndQuery() = uri.PathAndQuery.Split(New Char() {"/"c})
            FileName = TullyPathAndQuery(TullyPathAndQuery.Length - 1)

            SubFolder = uri.PathAndQuery.Remove(uri.PathAndQuery.Length - FileName.Length)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the last mode; setting a radio button fires its CheckedChanged, which sets the
    ''' height and the visible panel. Assigning txtFolderPath.Text at the end fires TextChanged,
    ''' which loads the tree for the saved path.
    ''' </summary>
    Private Sub AddGeometryForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If My.Settings.IsWebDocSelected = True Then
            WebDocument.Checked = True
        Else
            DocumentOnLAN.Checked = True
            WebDocument.Checked = False
        End If

        columnheader = New ColumnHeader
        columnheader.Text = resManager.GetString("FileName")
        ListView1.Columns.Add(columnheader)
        columnheader = New ColumnHeader
        columnheader.Text = resManager.GetString("DateCreated")
        ListView1.Columns.Add(columnheader)

        ' At runtime to set dynamic column width
        columnheader.Width = -2

        txtFolderPath.Text = My.Settings.AddGeometryLastPath
    End Sub

    ''' <summary>
    ''' Does not clear the list itself, so every caller clears it first. Each file adds a row with
    ''' its name and creation time, which Option Strict Off converts to text. Directory errors are
    ''' not caught here.
    ''' </summary>
    Private Sub PopulateFileList(ByVal folderPath As String, ByVal IncludeSubFolders As Boolean)

        Dim CurrentDir As New DirectoryInfo(folderPath)
        Dim GeomFiles() As IO.FileInfo
        If IncludeSubFolders Then
            GeomFiles = CurrentDir.GetFiles("*", SearchOption.AllDirectories)
        Else
            GeomFiles = CurrentDir.GetFiles("*", SearchOption.TopDirectoryOnly)
        End If
        For Each Geom As IO.FileInfo In GeomFiles
            ListView1.Items.Add(Geom.Name).SubItems.Add(Geom.CreationTime)
        Next

        ' At runtime to set dynamic column width
        ListView1.Columns(0).Width = 120
        ' The date column is found by its localized header text, which must match what Load set.
        For Each columnheader In ListView1.Columns
            If columnheader.Text.Equals(resManager.GetString("DateCreated")) Then
                columnheader.Width = -2
            End If
        Next

        ' perform sort of list view items
        If lvwColumnSorter.Order = SortOrder.None Then
            lvwColumnSorter.Order = SortOrder.Ascending
        End If
        SortListView()

        ' Tag 1 means the next Select All click checks everything. The tag is reset here because a
        ' new listing starts with nothing checked.
        butSelectAll.Tag = 1
        butSelectAll.Text = resManager.GetString("SelectAll")
    End Sub
    ''' <summary>
    ''' Builds the tree depth-first. Each child gets a node keyed by its full path and labelled with
    ''' its short name, and children of the root folder become top-level nodes, so the root itself
    ''' never appears. A folder whose subfolders cannot be read just gets no children.
    ''' </summary>
    Private Sub ScanFolderForSubFolder(ByRef Folder As DirectoryInfo, ByVal Node As TreeNode)
        Dim subFolders As DirectoryInfo()
        Try
            ' Get all immediate sub folders of the parent folder. 
            subFolders = Folder.GetDirectories
        Catch ex As Exception
            Exit Sub
        End Try

        If subFolders.Length > 0 Then
            Dim childFolder As DirectoryInfo
            For Each childFolder In subFolders
                ' RECURSION 
                ' Allow Windows to process it's message queue. 
                ' This allows the UI to repaint, etc. 
                Application.DoEvents()

                Dim newNode As TreeNode
                If Node Is Nothing Then
                    newNode = trvSubFolder.Nodes.Add(childFolder.FullName, childFolder.Name)
                    newNode.ImageIndex = 0
                Else
                    newNode = Node.Nodes.Add(childFolder.FullName, childFolder.Name)
                    newNode.ImageIndex = 0
                End If
                ScanFolderForSubFolder(childFolder, newNode)

            Next
        End If

        ' Free the pointer to the array of sub folders. 
        subFolders = Nothing
    End Sub
    ''' <summary>
    ''' Clears both the tree and the file list. A path with no readable subfolders leaves the tree
    ''' empty, because the scan swallows the error.
    ''' </summary>
    Private Sub LoadFolderList()
        Dim RootFolder As New DirectoryInfo(txtFolderPath.Text)

        trvSubFolder.Nodes.Clear()

        ' Scan the folder from the root and build out the TreeView 
        ScanFolderForSubFolder(RootFolder, Nothing)

        'Clear the file in list view
        ListView1.Items.Clear()
    End Sub

    ''' <summary>
    ''' A single click on a node with children selects it and toggles its expansion. Any click then
    ''' lists the node's files, which is why AfterSelect skips mouse selections.
    ''' </summary>
    Private Sub trvSubFolder_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvSubFolder.NodeMouseClick
        ' Set the selected node in the TreeView 
        If Not e.Node Is Nothing Then
            If e.Node.Nodes.Count > 0 And e.Clicks = 1 Then
                e.Node.TreeView.SelectedNode = e.Node
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If
            End If

            ' Any click (a right-click too) selects the node whose files are listed.
            e.Node.TreeView.SelectedNode = e.Node
            ListView1.Items.Clear()
            PopulateFileList(e.Node.Name, cbIncludeSubFolders.Checked)
        End If
    End Sub

    ''' <summary>
    ''' A folder selected otherwise than by a click (with the arrow keys) lists its files too; a
    ''' click lists them in NodeMouseClick.
    ''' </summary>
    Private Sub trvSubFolder_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSubFolder.AfterSelect
        If e.Action <> TreeViewAction.ByMouse Then
            ListView1.Items.Clear()
            PopulateFileList(e.Node.Name, cbIncludeSubFolders.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Every text change, including each typed character, triggers a full rescan. The form stays
    ''' disabled meanwhile because the scan pumps messages.
    ''' </summary>
    Private Sub txtFolderPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFolderPath.TextChanged
        Me.Enabled = False

        'Load the list of folders in the tree view and the CAD file of current folder into the list view 
        LoadFolderList()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' The Tag toggles between 1 (check all) and 0 (uncheck all), converted to Boolean under Option
    ''' Strict Off. When unchecking, each item is first checked and then unchecked, so ItemChecked
    ''' fires for both changes.
    ''' </summary>
    Private Sub butSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSelectAll.Click
        If ListView1.Items.Count > 0 Then
            Dim Select_All As Boolean = butSelectAll.Tag
            For i As Integer = 0 To ListView1.Items.Count - 1
                ListView1.Items(i).Checked = True
                If Select_All = False Then ListView1.Items(i).Checked = False

            Next
            If Select_All = True Then
                butSelectAll.Tag = 0
                butSelectAll.Text = resManager.GetString("None")
            Else
                butSelectAll.Tag = 1
                butSelectAll.Text = resManager.GetString("SelectAll")
            End If

            ' Called directly with Nothing arguments, which the handler never reads, to refresh OK
            ' and the category box after the bulk change.
            ListView1_ItemChecked(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Relists the selected folder with the new subfolder setting; with no node selected, the list
    ''' stays empty.
    ''' </summary>
    Private Sub cbIncludeSubFolders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIncludeSubFolders.CheckedChanged
        ListView1.Items.Clear()
        If trvSubFolder.SelectedNode Is Nothing = False Then
            PopulateFileList(trvSubFolder.SelectedNode.Name, cbIncludeSubFolders.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Shared by both Edit buttons. After the editor closes, both combos are reloaded from the
    ''' database and each gets its previous text back. The Try guards that restore.
    ''' </summary>
    Private Sub butEditCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEditCategory.Click, butWebEditCategory.Click
        fEditCategory.SetResourceManager(resManager)
        Dim ff As New fEditCategory
        ff.ShowDialog(Me)

        'Populate the category
        Dim curcat, CurrWebCat As String
        curcat = cmbCategory.Text
        CurrWebCat = cmbWebCategory.Text

        cmbCategory.Items.Clear()
        cmbWebCategory.Items.Clear()
        Dim tblCategories As DataTable = dataGeometry.GetCategories
        For i As Integer = 0 To tblCategories.Rows.Count - 1
            cmbCategory.Items.Add(tblCategories.Rows(i).Item("CategoryName"))
            cmbWebCategory.Items.Add(tblCategories.Rows(i).Item("CategoryName"))
        Next

        Try
            cmbCategory.Text = curcat
            cmbWebCategory.Text = CurrWebCat
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the URL without closing, whether or not the add succeeded, then disables OK and renames
    ''' Cancel to Close so the user leaves through Close.
    ''' </summary>
    Private Sub AddWebDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWebDoc.Click
        AddNewCADWebFile()
        butOK.Enabled = False
        butCancel.Text = resManager.GetString("Close")
    End Sub

    ''' <summary>
    ''' Also reached from OK, which closes the dialog only when this returns True.
    ''' </summary>
    Private Function AddNewCADWebFile() As Boolean
        ' Add WEB CadFile
        If cmbWebCategory.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("SelectCADCategory"), MsgBoxStyle.OkOnly, Text)
            Return False
        End If

        ' The local variable shadows the url text box; Me.url is still needed to reach the
        ' control.
        Dim url As String = Me.url.Text

        ' check if url is valid
        Dim uri As Uri = Nothing
        ' isValidWebpath hands back the parsed Uri through its ByRef argument, and later steps use
        ' only that Uri.
        If dataGeometry.isValidWebpath(url, uri) = False Then
            MsgBox(resManager.GetString("InvalidCadFilePath"), MsgBoxStyle.OkOnly, Text)
            Return False
        End If

        Dim fld As String = String.Empty
        Dim filename As String = String.Empty
        Dim subfld As String = String.Empty

        GetFileNameAndFolderFromUrl(filename, fld, subfld, uri)

        If filename.ToString Is String.Empty Then
            MsgBox(resManager.GetString("InvalidCadFilePath"), MsgBoxStyle.OkOnly, Text)
            Return False
        End If

        ' Duplicates are checked by file name, as in LAN mode, but the ordinary message box is
        ' used, so every duplicate is asked about separately.
        If dataGeometry.isGeometryExists(filename) = False Then
            dataGeometry.InsertGeometry(filename, cmbWebCategory.Text, fld, subfld, True)
        Else
            If MsgBox(filename & " " & resManager.GetString("AlreadyExistDoYouWantToOverwrite"), MsgBoxStyle.YesNo, Text) = MsgBoxResult.Yes Then
                dataGeometry.UpdateGeometry(filename, filename, cmbWebCategory.Text, subfld, fld, True)
            End If
        End If
        ' Returns True even when the user declines to overwrite, so OK still closes the dialog.
        Return True
    End Function

    ''' <summary>
    ''' LAN layout: the taller form, Panel1 (web) collapsed and Panel2 shown. The choice is saved
    ''' for the next Load, and OK is re-evaluated from the checked files.
    ''' </summary>
    Private Sub DocumentOnLAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentOnLAN.CheckedChanged
        Me.Height = 560

        SplitContainer1.Panel1Collapsed = True
        SplitContainer1.Panel2Collapsed = False
        My.Settings.IsWebDocSelected = False
        My.Settings.Save()

        ListView1_ItemChecked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Web layout: the shorter form with only Panel1. OK is enabled outright because this mode
    ''' needs no checked files.
    ''' </summary>
    Private Sub WebDocument_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebDocument.CheckedChanged
        Me.Height = 230

        SplitContainer1.Panel2Collapsed = True
        SplitContainer1.Panel1Collapsed = False
        My.Settings.IsWebDocSelected = True
        My.Settings.Save()
        butOK.Enabled = True

    End Sub

    ''' <summary>
    ''' The add button is only usable while the URL box has text.
    ''' </summary>
    Private Sub url_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles url.TextChanged
        If url.Text <> "" Then
            AddWebDoc.Enabled = True
        Else
            AddWebDoc.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The data layer is created here, after the form is visible, and both category combos are
    ''' filled from the CategoryName column.
    ''' </summary>
    Private Sub AddGeometryForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        dataGeometry = New GeometryData("", Nothing, 0)

        'Populate the category
        cmbCategory.Items.Clear()
        cmbWebCategory.Items.Clear()
        Dim tblCategories As DataTable = dataGeometry.GetCategories
        For i As Integer = 0 To tblCategories.Rows.Count - 1
            cmbCategory.Items.Add(tblCategories.Rows(i).Item("CategoryName"))
            cmbWebCategory.Items.Add(tblCategories.Rows(i).Item("CategoryName"))
        Next
    End Sub

    ''' <summary>
    ''' Driven only by the checked count, so it works both as the event handler and when called
    ''' directly with Nothing arguments. At least one checked file enables OK and the category
    ''' controls.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If ListView1.CheckedItems.Count > 0 Then
            butOK.Enabled = True
            lblcategory.Enabled = True
            cmbCategory.Enabled = True
        Else
            butOK.Enabled = False
            lblcategory.Enabled = False
            cmbCategory.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clicking the current sort column reverses its direction; clicking another column switches to
    ''' it in ascending order. Either way, one sort is then run.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine what kind of sort to do
        If e.Column = lvwColumnSorter.SortColumn Then

            ' Reverse the current sort direction
            If lvwColumnSorter.Order = SortOrder.Ascending Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else

            ' Set to sort by the column clicked on by the user
            ' The column indices match the array indices
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If
        ' Perform the sort
        SortListView()
    End Sub
    ''' <summary>
    ''' Requires resManager to be set already, since the first lines after InitializeComponent
    ''' localize the controls and tooltips.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' update the form with resource strings
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        ' Set the DoubleBuffered property of the form.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)

        ' Create an instance of a ListView column sorter and assign it 
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter()
        ' Attached here and detached again by SortListView after each sort.
        Me.ListView1.ListViewItemSorter = lvwColumnSorter

    End Sub
    ''' <summary>
    ''' Shared, so one call serves every later instance and must come before New.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Paints each node by hand: the highlight, the expand or collapse glyph when the node has
    ''' children, a folder icon and the text. Nodes with empty bounds are skipped.
    ''' </summary>
    Private Sub trvSubFolder_DrawNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles trvSubFolder.DrawNode
        Dim bounds As System.Drawing.Rectangle
        Dim NodeBackCol As Color

        bounds = e.Node.Bounds

        'If node is seleted change fore color ( Back color of seleted node)

        If e.Node.IsSelected Then

            ' The highlight starts 35 pixels right of the node and is 10 wider. For example, X=20
            ' and W=60 fill X=55 with W=70, and X is restored so the icons keep their places.
            bounds.Width = bounds.Width + 10
            bounds.X = bounds.X + 35
            Dim newBrush As SolidBrush = New SolidBrush(Color.LightSkyBlue)
            e.Graphics.FillRectangle(newBrush, bounds)
            newBrush.Dispose()
            bounds.X = bounds.X - 35
        End If

        If e.Node.Nodes.Count > 0 Then
            ' The glyph sits one pixel left of the node bounds and two pixels down.
            Dim TreePoint As Point = New Point(bounds.Location.X - 1, bounds.Location.Y + 2)
            Dim NodeImage As Image = Nothing

            ' A node that is not laid out (empty bounds) is not drawn
            If e.Node.Bounds.IsEmpty Then
                'do not do any thing

            Else
                If e.Node.IsExpanded OrElse e.Node.Nodes.Count < 1 Then
                    NodeImage = My.Resources.collapse_16
                Else
                    NodeImage = My.Resources.Expand
                End If

                Dim ExpandImage As Graphics = Graphics.FromImage(NodeImage)
                ExpandImage.GetHdc()
                ExpandImage.ReleaseHdc()
                ExpandImage.Dispose()
                e.Graphics.DrawImage(NodeImage, TreePoint)
                ' Each read of My.Resources returns a new bitmap, so the copy is disposed once
                ' drawn.
                NodeImage.Dispose()

                'Draw the folder image
                Dim OnePoint As Point = New Point(bounds.Location.X + 17, bounds.Location.Y + 2)
                Dim ImageFolder As Image

                If e.Node.IsSelected Then
                    ImageFolder = My.Resources.Open_standing_folder
                Else
                    ImageFolder = My.Resources.Closed_standing_folder_64_32_24_16
                End If

                Dim FolderImage As Graphics = Graphics.FromImage(ImageFolder)
                FolderImage.GetHdc()
                FolderImage.ReleaseHdc()
                FolderImage.Dispose()
                e.Graphics.DrawImage(ImageFolder, OnePoint)
                ImageFolder.Dispose()

                'draw the Text
                Dim nodeCount As String = ""
                ' Falls back to the tree's font when the node has none of its own.
                Dim LeFont As Font = e.Node.NodeFont

                If LeFont Is Nothing Then
                    LeFont = trvSubFolder.Font
                End If

                Dim LeBrush As Brush = SystemBrushes.WindowText

                If e.Node.IsSelected Then
                    NodeBackCol = Color.Red
                Else
                    NodeBackCol = Color.Transparent
                End If

                Dim NewBounds As System.Drawing.Rectangle = bounds
                ' Widened by 95 and then inflated by -35 on each side, so the text box is 25 wider
                ' than the node and starts 35 to its right. For example, X=20 and W=60 give X=55
                ' and W=85.
                NewBounds.Width = NewBounds.Width + 95

                e.Graphics.DrawString(e.Node.Text & nodeCount, LeFont, LeBrush, Rectangle.Inflate(NewBounds, -35, 0))



            End If
        Else
            ' A node that is not laid out (empty bounds) gets neither icon nor text.
            If e.Node.Bounds.IsEmpty Then
                ' Leaf nodes without bounds are left undrawn, as in the branch above.
                Exit Sub
            End If

            'because the node Count< 0 we draw the regula Folder with offset but no + and -

            Dim OnePoint As Point = New Point(bounds.Location.X + 17, bounds.Location.Y + 2)
            Dim ImageFolder As Image
            If e.Node.IsSelected Then
                ImageFolder = My.Resources.Open_standing_folder
            Else
                ImageFolder = My.Resources.Closed_standing_folder_64_32_24_16
            End If

            e.Graphics.DrawImage(ImageFolder, OnePoint)
            ImageFolder.Dispose()

            'draw the Text
            Dim nodeCount As String = ""
            Dim LeFont As Font = e.Node.NodeFont
            If LeFont Is Nothing Then
                LeFont = trvSubFolder.Font
            End If
            Dim LeBrush As Brush = SystemBrushes.WindowText

            Dim NewBounds As System.Drawing.Rectangle = bounds
            NewBounds.Width = NewBounds.Width + 95

            e.Graphics.DrawString(e.Node.Text & nodeCount, LeFont, LeBrush, Rectangle.Inflate(NewBounds, -35, 0))
        End If
    End Sub

    ''' <summary>
    ''' The sorter is attached only for this one Sort call. Items added later by PopulateFileList
    ''' therefore stay in insertion order until this method runs again.
    ''' </summary>
    Private Sub SortListView()
        ' Set the ListViewItemSorter property to the column sorter
        Me.ListView1.ListViewItemSorter = lvwColumnSorter

        ' Call the sort method to manually sort.
        ListView1.Sort()

        ' Set the ListViewItemSorter property to Nothing to prevent the user from
        ' clicke column header to sort the items
        Me.ListView1.ListViewItemSorter = Nothing

    End Sub

#End Region
End Class
