' Wraps a PropertyGrid subclass in the second panel of a collapsible split container. It exposes
' the grid's selection and the visibility and enabled state of its buttons as properties, and
' re-raises grid and button activity as its own events, carrying the selected grid row or its
' value. Load configures and adds the grid, then finds its inner view and edit box by type name;
' the cut, copy, paste and delete methods and the click and key handlers need those lookups to
' have run first. The control's height is worked out from the number of visible grid rows scaled
' by DPI, and is recomputed on selection, click and expand. One shared Graphics object supplies
' the DPI for every instance.
Imports System.Reflection

Partial Public Class Editproperties
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Localizes texts and tooltips, then scales the column width and the splitter distance by the
    ''' horizontal DPI factor. The grid itself is only set up later, in Load.
    ''' </summary>
    Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        ' The field initializer has already set this to 100, so at 120 dpi it becomes 125 and at
        ' 144 dpi 150, rounded to Integer on assignment.
        m_InitialColumnWidth = ChangeDimValueAccordingToDPI(m_InitialColumnWidth, Me)

        HighDpiHelper.AdjustControlImagesDpiScale(Me)

        ' Keeps the first panel 25 pixels tall at 96 dpi, or 50 at 192 dpi.
        PropSplContainer.SplitterDistance = ChangeDimValueAccordingToDPI(25, Me)
    End Sub

    ''' <summary>
    ''' Width in pixels of the grid's name column, applied in Load and again whenever
    ''' InitialColumnWidth is set.
    ''' </summary>
    Private m_InitialColumnWidth As Integer = 100

    ''' <summary>
    ''' Both fields stay Nothing until Load finds the grid's inner view and its edit box.
    ''' </summary>
    Private m_PropertyGridView As Control
    Private m_PropertyGridViewEdit As TextBox
    Private resManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Shared by all instances and created from whichever control first asks for it, so later DPI
    ''' readings come from that control's Graphics.
    ''' </summary>
    Private Shared ographics As Graphics

    ''' <summary>
    ''' hwnd is a window handle written as a decimal string; the method acts only when it matches
    ''' the grid's edit box. Values whose text starts with an opening brace are left alone.
    ''' </summary>
    Friend Sub PasteText(ByVal hwnd As String)
        If m_PropertyGridViewEdit.Handle.ToString() = hwnd Then
            If m_PropertyGridViewEdit.Text.StartsWith("{") Then Exit Sub
            Dim iStart As Integer = m_PropertyGridViewEdit.SelectionStart
            Dim iLength As Integer = m_PropertyGridViewEdit.SelectionLength
            m_PropertyGridViewEdit.Paste()
        End If
    End Sub
    ''' <summary>
    ''' Same handle and brace guards as PasteText; with nothing selected there is nothing to cut, so
    ''' nothing happens.
    ''' </summary>
    Friend Sub CutText(ByVal hwnd As String)
        If m_PropertyGridViewEdit.Handle.ToString() = hwnd Then
            If m_PropertyGridViewEdit.Text.StartsWith("{") Then Exit Sub
            Dim iStart As Integer = m_PropertyGridViewEdit.SelectionStart
            Dim iLength As Integer = m_PropertyGridViewEdit.SelectionLength
            If m_PropertyGridViewEdit.SelectionLength > 0 Then
                m_PropertyGridViewEdit.Cut()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same guards as CutText, but it copies the selection to the clipboard instead of removing it.
    ''' </summary>
    Friend Sub CopyText(ByVal hwnd As String)
        If m_PropertyGridViewEdit.Handle.ToString() = hwnd Then
            If m_PropertyGridViewEdit.Text.StartsWith("{") Then Exit Sub
            Dim iStart As Integer = m_PropertyGridViewEdit.SelectionStart
            Dim iLength As Integer = m_PropertyGridViewEdit.SelectionLength
            If m_PropertyGridViewEdit.SelectionLength > 0 Then
                m_PropertyGridViewEdit.Copy()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like the Delete key: it removes the selected text or, with no selection, the one
    ''' character after the caret. For example, "abcd" with the caret at 2 becomes "abd" with the
    ''' caret still at 2.
    ''' </summary>
    Friend Sub DeleteText(ByVal hwnd As String)
        If m_PropertyGridViewEdit.Handle.ToString() = hwnd Then
            If m_PropertyGridViewEdit.Text.StartsWith("{") Then Exit Sub
            Dim iStart As Integer = m_PropertyGridViewEdit.SelectionStart
            Dim iLength As Integer = m_PropertyGridViewEdit.SelectionLength
            If m_PropertyGridViewEdit.SelectionLength > 0 Then
                m_PropertyGridViewEdit.Text = m_PropertyGridViewEdit.Text.Remove(iStart, iLength)
                ' Assigning Text moves the caret to the start, so it is put back; when it was
                ' already at 0 nothing is needed.
                If iStart > 0 Then
                    m_PropertyGridViewEdit.SelectionStart = iStart
                End If
            ElseIf iStart < m_PropertyGridViewEdit.Text.Length Then
                m_PropertyGridViewEdit.Text = m_PropertyGridViewEdit.Text.Remove(iStart, 1)
                If iStart > 0 Then
                    m_PropertyGridViewEdit.SelectionStart = iStart
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the first top-level row whose label matches. It does nothing when the grid panel is
    ''' collapsed or no row is selected, because the root is found from the current selection.
    ''' </summary>
    Friend Sub HighligtItem(ByVal ItemLabel As String)
        Dim gi As GridItem = getGridRoot(Me.propgrid.SelectedGridItem)
        If Not gi Is Nothing And PropSplContainer.Panel2Collapsed = False Then
            Dim iCount As Integer = gi.GridItems.Count
            For Each item As GridItem In gi.GridItems
                If item.Label = ItemLabel Then
                    Me.propgrid.SelectedGridItem = item
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The setter applies the width at once and without DPI scaling; only the starting value is
    ''' scaled in the constructor.
    ''' </summary>
    Public Property InitialColumnWidth As Integer
        Get
            Return m_InitialColumnWidth
        End Get
        Set(ByVal value As Integer)
            m_InitialColumnWidth = value
            SetPropertyGridColumnWidth(m_InitialColumnWidth)
        End Set
    End Property

    ''' <summary>
    ''' Only toggles the panel, unlike ExpandORCollapse, which also swaps the button image and
    ''' resizes the control.
    ''' </summary>
    Public Property PropertyVisible As Boolean
        Get
            ' True means the grid panel is shown, not collapsed.
            Return Not PropSplContainer.Panel2Collapsed
        End Get
        Set(ByVal value As Boolean)
            PropSplContainer.Panel2Collapsed = Not value
        End Set
    End Property

    ''' <summary>
    ''' PropertyGrid whose Tab key steps through the visible property rows instead of moving focus
    ''' away from the grid.
    ''' </summary>
    Public Class MyPropertygrid

        Inherits PropertyGrid

        Private Const WM_KEYDOWN As Integer = &H100
        Private Const VK_TAB As Integer = 9

        ''' <summary>
        ''' On Tab, it walks up to the root, flattens the rows in display order, selects the row
        ''' after the current one and sends F4 to it. On the last row nothing moves, but True is
        ''' still returned, so Tab never leaves the grid; other keys go to the base class.
        ''' </summary>
        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean

            If m.Msg = WM_KEYDOWN AndAlso m.WParam = New IntPtr(VK_TAB) Then
                Dim item As GridItem = Me.SelectedGridItem
                If item Is Nothing Then Return False
                'Get the root
                Dim root As GridItem = item
                ' The root is the one ancestor whose type is Root; this loop relies on every
                ' selected row having one.
                While (root.GridItemType <> GridItemType.Root)
                    root = root.Parent
                End While
                ' Make your list and populate it with all the GridItems
                Dim items As New List(Of GridItem)()
                FindItems(root, items)
                ' Find the index if the current selected item
                Dim index As Integer = items.IndexOf(item)
                If index + 1 < items.Count Then
                    ' Interlocked.Increment adds one to the local index and returns the new value,
                    ' which is the same as index + 1.
                    Me.SelectedGridItem = items(System.Threading.Interlocked.Increment(index))
                    Me.SelectedGridItem.Select()
                    ' SendWait puts F4 into the input queue and waits until it has been processed.
                    SendKeys.SendWait("{F4}")
                End If
                Return True
            Else
                Return MyBase.ProcessKeyPreview(m)
            End If

        End Function

        Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As GridItem)


            Dim proprect As Rectangle = RectangleToScreen(ClientRectangle)

            If proprect.Contains(Cursor.Position) Then


            End If

        End Sub

        ''' <summary>
        ''' Depth-first. Root and category items are never added, but all their children are, even
        ''' under a collapsed category. A property is added, and its children only if it is
        ''' expanded. For example, P1 (expanded, child S1) and P2 give P1, S1, P2.
        ''' </summary>
        Private Sub FindItems(ByVal item As GridItem, ByVal gridItems As List(Of GridItem))
            Select Case item.GridItemType
                Case GridItemType.Category, GridItemType.Root
                    For Each child As GridItem In item.GridItems
                        FindItems(child, gridItems)
                    Next
                    Exit Select
                Case GridItemType.Property

                    gridItems.Add(item)
                    If item.Expanded Then
                        For Each child As GridItem In item.GridItems
                            FindItems(child, gridItems)
                        Next
                    End If
                    Exit Select
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the grid; it is sized, styled and added to
    ''' a panel in Load.
    ''' </summary>
    Public WithEvents propgrid As New MyPropertygrid

#Region "Caption"
    ''' <summary>
    ''' Clearing before assigning makes the grid rebuild even when the same array is given again.
    ''' Unlike SelectedObject, this does not resize the control or touch ChkIncludePartList.
    ''' </summary>
    Public Property SelectedObjects As Object()
        Get
            Return propgrid.SelectedObjects
        End Get
        Set(ByVal value As Object())
            Try
                ' DoEvents lets queued window messages, including repaints and other handlers of
                ' this control, run before the grid is rebuilt and again after it.
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                propgrid.SelectedObjects = Nothing
                propgrid.SelectedObjects = value
                ' With no objects, the five action buttons are disabled; any exception in the
                ' block leaves them as they were.
                If value Is Nothing Then
                    SaveButton.Enabled = False
                    NewButton.Enabled = False
                    FetchButton.Enabled = False
                    DeleteButton.Enabled = False
                    NoteButton.Enabled = False
                Else
                    NoteButton.Enabled = True
                    SaveButton.Enabled = True
                    NewButton.Enabled = True
                    FetchButton.Enabled = True
                    DeleteButton.Enabled = True
                End If

                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                propgrid.Refresh()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()

            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Clears the grid and assigns only a non-null value, then recomputes the height. The Finally
    ''' block sets the buttons from what the grid actually holds, so if the assignment throws, they
    ''' reflect the cleared grid.
    ''' </summary>
    Public Property SelectedObject As Object
        Get
            Return propgrid.SelectedObject
        End Get
        Set(ByVal value As Object)
            Try
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                propgrid.SelectedObject = Nothing
                If Not value Is Nothing Then
                    propgrid.SelectedObject = value
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                    propgrid.Refresh()
                    Application.DoEvents()
                    Application.DoEvents()
                    Application.DoEvents()
                End If
                ' With Nothing selected there is no root, so SetGridMinHeight falls back to the
                ' single-row height.
                SetGridMinHeight()
            Catch ex As Exception

            Finally
                If propgrid.SelectedObject Is Nothing Then
                    SaveButton.Enabled = False
                    NewButton.Enabled = False
                    FetchButton.Enabled = False
                    DeleteButton.Enabled = False
                    NoteButton.Enabled = False
                    ChkIncludePartList.Enabled = False
                Else
                    NoteButton.Enabled = True
                    SaveButton.Enabled = True
                    NewButton.Enabled = True
                    FetchButton.Enabled = True
                    DeleteButton.Enabled = True
                    ChkIncludePartList.Enabled = True
                End If
            End Try
        End Set
    End Property
    Public Property CaptionFontBold() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' The new font keeps the label's family and size but sets only Bold or Regular, so any
            ' other style such as italic is lost.
            If value = True Then
                Me.lblCatagory.Font = New Font(Me.lblCatagory.Font, FontStyle.Bold)
            Else
                Me.lblCatagory.Font = New Font(Me.lblCatagory.Font, FontStyle.Regular)
            End If
        End Set
    End Property
    Public Property FetchButtonVisible As Boolean
        Get
            Return FetchButton.Visible
        End Get
        Set(ByVal value As Boolean)
            FetchButton.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Whatever is set here is overwritten the next time SelectedObject or SelectedObjects is
    ''' assigned.
    ''' </summary>
    Public Property FetchButtonEnabled As Boolean
        Get
            Return FetchButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            FetchButton.Enabled = value
        End Set
    End Property
    Public Property ExpandCollapseButtonVisible As Boolean
        Get
            Return ExColButton.Visible
        End Get
        Set(ByVal value As Boolean)
            ExColButton.Visible = value

        End Set
    End Property
    Public Property NewButtonVisible As Boolean
        Get
            Return NewButton.Visible
        End Get
        Set(ByVal value As Boolean)
            NewButton.Visible = value
        End Set
    End Property
    Public Property IncludeinPartListVisible As Boolean
        Get
            Return ChkIncludePartList.Visible
        End Get
        Set(ByVal value As Boolean)
            ChkIncludePartList.Visible = value
        End Set
    End Property
    Public Property SaveButtonVisible As Boolean
        Get
            Return SaveButton.Visible
        End Get
        Set(ByVal value As Boolean)
            SaveButton.Visible = value
        End Set
    End Property

    Public Property NoteButtonVisible As Boolean
        Get
            Return NoteButton.Visible
        End Get
        Set(ByVal value As Boolean)
            NoteButton.Visible = value
        End Set
    End Property
    Public Property DeleteButtonVisible As Boolean
        Get
            Return DeleteButton.Visible
        End Get
        Set(ByVal value As Boolean)
            DeleteButton.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Like FetchButtonEnabled, this is reset whenever a selection is assigned.
    ''' </summary>
    Public Property DeleteButtonEnabled As Boolean
        Get
            Return DeleteButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            DeleteButton.Enabled = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return lblCatagory.Text
        End Get
        Set(ByVal value As String)
            lblCatagory.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Bound to CheckStateChanged; an Indeterminate state raises nothing, only Checked (True) and
    ''' Unchecked (False) do.
    ''' </summary>
    Public Sub ChkPluggedPort_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkPlugPort.CheckStateChanged
        If ChkPlugPort.CheckState = CheckState.Checked Then
            Dim PortPlugged As Boolean = True
            RaiseEvent PortPluggedClick(PortPlugged)
        ElseIf ChkPlugPort.CheckState = CheckState.Unchecked Then
            Dim PortPlugged As Boolean = False
            RaiseEvent PortPluggedClick(PortPlugged)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Called once from Load after the lookups, because it dereferences both fields; a second call
    ''' would attach every handler twice.
    ''' </summary>
    Private Sub AddChildControlHandlers()

        For Each obj As Control In propgrid.Controls
            AddHandler obj.MouseClick, AddressOf OnChildControlMouseDown
        Next

        ' Under Mono the view is not a direct child of the grid, so it gets its own handler.
        If m_PropertyGridView.Parent IsNot propgrid Then AddHandler m_PropertyGridView.MouseClick, AddressOf OnChildControlMouseDown
        AddHandler m_PropertyGridViewEdit.KeyDown, AddressOf OnChildControlKeyDown

    End Sub

    ''' <summary>
    ''' Clicking can expand or collapse rows, so the height is recomputed with grid layout suspended
    ''' before the click is passed on.
    ''' </summary>
    Private Sub OnChildControlMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        propgrid.SuspendLayout()
        If Not SelectedObject Is Nothing Then
            Dim m_propertiesNames() As System.Reflection.PropertyInfo = propgrid.SelectedObject.GetType().GetProperties()
            SetGridMinHeight()
        End If

        propgrid.ResumeLayout()

        RaiseEvent GridMouseClick(Me, propgrid.SelectedGridItem)

    End Sub
    ''' <summary>
    ''' Unlike the other grid events, the sender passed on is the edit box, not this control.
    ''' </summary>
    Private Sub OnChildControlKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        RaiseEvent GridKeyDown(sender, propgrid.SelectedGridItem)

    End Sub
    ''' <summary>
    ''' Collapsing shrinks the control to 24 pixels scaled by DPI; expanding sizes it from the
    ''' visible rows.
    ''' </summary>
    Private Sub ExpandORCollapse(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.DoubleClick, Panel1.DoubleClick, ExColButton.Click
        If PropSplContainer.Panel2Collapsed = False Then
            PropSplContainer.Panel2Collapsed = True
            ExColButton.Image = ImageList1.Images(0)
            Me.Height = ChangeDimValueAccordingToDPI(24, Me)
        Else
            PropSplContainer.Panel2Collapsed = False
            ExColButton.Image = ImageList1.Images(1)
            SetGridMinHeight()
        End If
    End Sub

    ''' <summary>
    ''' Height = f × (16 × (rows + 1) + 14), where f = DpiY / 96 rounded to two decimals and rows =
    ''' top-level rows plus the visible descendants of expanded ones. At 96 dpi with three top-level
    ''' rows, one of them expanded with two children, rows = 5 and the height is 110; at 144 dpi it
    ''' is 165. Any exception leaves the height unchanged.
    ''' </summary>
    Public Function SetGridMinHeight() As Integer
        Try
            If ographics Is Nothing Then ographics = Me.CreateGraphics()

            ' DpiY is converted to Integer before dividing; at 120 dpi the factor is 1.25.
            Dim iPerc As Double = Math.Round(CInt(ographics.DpiY) / 96, 2)
            Dim gi As GridItem = getGridRoot(Me.propgrid.SelectedGridItem)

            If Not gi Is Nothing And PropSplContainer.Panel2Collapsed = False Then
                Dim iCount As Integer = gi.GridItems.Count
                For Each item As GridItem In gi.GridItems
                    ' getGridCount adds each expanded row's visible descendants to the top-level
                    ' count.
                    iCount = iCount + getGridCount(item)
                Next
                Me.Height = iPerc * 16 * (iCount + 1) + iPerc * 20 - (iPerc * 6)
            Else
                ' 16 + 20 - 12 gives 24 at 96 dpi, the same as the collapsed height in
                ' ExpandORCollapse.
                Me.Height = iPerc * 16 * 1 + iPerc * 20 - (iPerc * 12)
            End If
        Catch ex As Exception

        End Try

    End Function

    Private Sub Editproperties_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' This flag is shared, so it turns off cross-thread checks for every control in the
        ' process, not just this one.
        Control.CheckForIllegalCrossThreadCalls = False

        propgrid.BackColor = System.Drawing.SystemColors.ButtonFace
        propgrid.Dock = System.Windows.Forms.DockStyle.Fill
        propgrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        propgrid.HelpVisible = False

        propgrid.LineColor = System.Drawing.SystemColors.Control
        propgrid.Location = New System.Drawing.Point(0, 0)
        propgrid.Name = "PropGrid"
        ' NoSort shows properties without categories, so all top-level properties are direct
        ' children of the root, which is where HighligtItem searches.
        propgrid.PropertySort = System.Windows.Forms.PropertySort.NoSort
        propgrid.SelectedObject = Nothing

        propgrid.Size = New System.Drawing.Size(ChangeDimValueAccordingToDPI(463, Me), ChangeDimValueAccordingToDPI(54, Me))
        propgrid.TabIndex = 0
        propgrid.TabStop = False
        propgrid.ToolbarVisible = False
        ' The grid's child controls are looked up only after it has been added to the panel.
        Me.PropSplContainer.Panel2.Controls.Add(propgrid)

        For Each ctrl As Control In AllControls(propgrid)
            ' The grid's inner view and edit box are found by type name, at any depth: Mono nests
            ' the view one level deeper and names its edit box PGTextBox. If either is not found,
            ' the field stays Nothing, and the cut, copy, paste and delete methods then cannot
            ' run.
            If ctrl.GetType().Name.ToUpper(resManager.GetEnCurrentCulture()) = "PROPERTYGRIDVIEW" Then
                m_PropertyGridView = ctrl
                For Each ctrl2 As Control In AllControls(ctrl)
                    If ctrl2.GetType().Name.ToUpper(resManager.GetEnCurrentCulture()) = "GRIDVIEWEDIT" OrElse ctrl2.GetType().Name = "PGTextBox" Then
                        m_PropertyGridViewEdit = ctrl2
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
        ' Handlers are attached only after the lookups above have filled both fields. The column
        ' width is set last, because Mono's branch divides by the view's current width.
        AddChildControlHandlers()
        SetPropertyGridColumnWidth(m_InitialColumnWidth)
    End Sub

    Public Event SelectedGridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs)

    ''' <summary>
    ''' Raised on both Enter and GotFocus, so subscribers may get it twice for one focus change.
    ''' </summary>
    Friend Event GridEnter(ByVal sender As Object, ByVal e As GridItem)
    Friend Event GridMouseClick(ByVal sender As Object, ByVal e As GridItem)
    Friend Event GridKeyDown(ByVal sender As Object, ByVal e As GridItem)
    Public Event DeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event IncludeInPartListClick(ByVal checkedstatus As Boolean)
    Friend Event ConfigureCartridge(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event CompleteCartridgeInfo(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event ConnectionLineSize(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event EditPortConnectionData(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event FetchDocument(ByVal sender As Object, ByVal e As EventArgs)
    Friend Event FetchCADFiles(ByVal sender As Object, ByVal e As EventArgs)
    Friend Event NewButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FetchButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Friend Event SaveButtonClick(ByVal sender As Object, ByVal e As EventArgs, ByVal SelectedItem As Object)
    Friend Event NoteButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Friend Event PortPluggedClick(ByVal checkedstatus As Boolean)

    Private Sub PropGrid_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles propgrid.Enter

        RaiseEvent GridEnter(Me, propgrid.SelectedGridItem)

    End Sub

    Private Sub PropGrid_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles propgrid.GotFocus

        RaiseEvent GridEnter(Me, propgrid.SelectedGridItem)

    End Sub

    Private Sub PropGrid_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles propgrid.SelectedGridItemChanged

        RaiseEvent SelectedGridItemChanged(Me, e)

    End Sub

    ''' <summary>
    ''' Repainting after an edit lets other rows show values that depend on the changed property.
    ''' </summary>
    Private Sub PropGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propgrid.PropertyValueChanged

        propgrid.Refresh()

    End Sub
    ''' <summary>
    ''' Climbs parent links until it reaches a Root item and returns Nothing for Nothing. A
    ''' sub-property under a top-level property reaches the root in two steps.
    ''' </summary>
    Private Function getGridRoot(ByVal Item As GridItem) As GridItem
        If Not Item Is Nothing Then
            If Item.GridItemType = GridItemType.Root Then
                Return Item
            ElseIf Item.Parent.GridItemType = GridItemType.Root Then
                Return Item.Parent
            Else
                Return getGridRoot(Item.Parent)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts the visible descendants of an item, but not the item itself. An expanded item adds
    ''' all its children plus, recursively, the children of those that are expanded; a collapsed
    ''' item or Nothing gives 0. For example, an expanded row with A (expanded, 2 children) and B
    ''' (collapsed) gives 2 + 2 + 0 = 4.
    ''' </summary>
    Private Function getGridCount(ByVal Item As GridItem) As Integer
        Dim iCount As Integer
        If Not Item Is Nothing Then
            If Item.Expanded = True Then
                iCount = iCount + Item.GridItems.Count
                For Each itm As GridItem In Item.GridItems
                    iCount = iCount + getGridCount(itm)
                Next
            Else
                Return 0
            End If
        Else
            Return 0
        End If
        Return iCount
    End Function

    Private Sub NoteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NoteButton.Click
        RaiseEvent NoteButtonClick(Me, e)
    End Sub
    Private Sub FetchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FetchButton.Click
        RaiseEvent FetchButtonClick(Me, e)
    End Sub
    ''' <summary>
    ''' Passes the selected row's Value rather than the selected object, so a row must be selected.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        RaiseEvent SaveButtonClick(Me, e, propgrid.SelectedGridItem.Value)
    End Sub
    Public Sub SetPropertyGridColumnWidth(ByVal width As Integer)
        ' Find returns the first descendant whose type name matches, or Nothing if none does, in
        ' which case the next line throws.
        Dim svGridView As Control = AllControls(propgrid).Find(Function(c) c.GetType().Name = "PropertyGridView")
        ' Calls a non-public method of the grid's view through reflection; width is in pixels.
        ' Mono's view has no such method and takes the splitter as a share of its width instead.
        Dim oSplitter As PropertyInfo = svGridView.GetType().GetProperty("SplitterPercent", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Writing a fraction of the view's width: 100 pixels on a 400-pixel view sets 0.25. VB's /
        ' operator gives a Double here.
        If oSplitter IsNot Nothing Then oSplitter.SetValue(svGridView, width / svGridView.Width) : Exit Sub
        ' MoveSplitterTo is reached with public and non-public instance binding flags and gets the
        ' width in pixels.
        RunInstanceMethod(svGridView.GetType(), "MoveSplitterTo", svGridView, New Object() {width})
    End Sub
    ''' <summary>
    ''' The control's children and all their descendants, each parent before its children.
    ''' </summary>
    Private Shared Function AllControls(ByVal oParent As Control) As List(Of Control)
        Dim oControls As New List(Of Control)
        For Each oChild As Control In oParent.Controls
            oControls.Add(oChild)
            oControls.AddRange(AllControls(oChild))
        Next
        Return oControls
    End Function
    Private Shared Function RunInstanceMethod(ByVal t As Type, ByVal strMethod As String, ByVal objInstance As Object, ByVal aobjParams() As Object) As Object
        Dim eFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Return RunMethod(t, strMethod, objInstance, aobjParams, eFlags)
    End Function
    ''' <summary>
    ''' If the method is not found, m is Nothing and Invoke throws. Exceptions thrown inside the
    ''' invoked method arrive wrapped in TargetInvocationException and are rethrown unchanged.
    ''' </summary>
    Private Shared Function RunMethod(ByVal t As Type, ByVal strMethod As String, ByVal objInstance As Object, ByVal aobjParams() As Object, ByVal eFlags As BindingFlags) As Object
        Dim m As System.Reflection.MethodInfo
        Try
            m = t.GetMethod(strMethod, eFlags)
            Return m.Invoke(objInstance, aobjParams)

        Catch
            Throw
        End Try
    End Function

    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewButton.Click
        RaiseEvent NewButtonClick(Me, e)
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        RaiseEvent DeleteButtonClick(Me, e, propgrid.SelectedGridItem.Value)
    End Sub

    ''' <summary>
    ''' As with the plug-port box, only the Checked and Unchecked states raise the event.
    ''' </summary>
    Private Sub ChkIncludePartList_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkIncludePartList.CheckedChanged
        If ChkIncludePartList.CheckState = CheckState.Checked Then
            Dim includedonPartsList As Boolean = True
            RaiseEvent IncludeInPartListClick(includedonPartsList)

        ElseIf ChkIncludePartList.CheckState = CheckState.Unchecked Then
            Dim includedonPartsList As Boolean = False
            RaiseEvent IncludeInPartListClick(includedonPartsList)
        End If
    End Sub

    ''' <summary>
    ''' This and the other button handlers below that have no Handles clause run only if attached
    ''' elsewhere. Each one forwards the selected row's Value, which needs a row to be selected.
    ''' </summary>
    Private Sub BtnConfCartridge_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ConfigureCartridge(Me, e, propgrid.SelectedGridItem.Value)
    End Sub

    Private Sub BtncmpCardInfo_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CompleteCartridgeInfo(Me, e, propgrid.SelectedGridItem.Value)
    End Sub

    Private Sub BtnLineSize_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ConnectionLineSize(Me, e, propgrid.SelectedGridItem.Value)
    End Sub

    Private Sub BtnEditData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnEditData.Click
        RaiseEvent EditPortConnectionData(Me, e, propgrid.SelectedGridItem.Value)
    End Sub

    Private Sub BtnDocument_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent FetchDocument(Me, e)
    End Sub

    Private Sub BtnCADFiles_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent FetchCADFiles(Me, e)
    End Sub


    ''' <summary>
    ''' Multiplies by DpiX / 96 of the shared Graphics, which is created from the first control
    ''' passed in; later calls do not read the given control's own DPI. For example, 463 at 120 dpi
    ''' gives 578.75. A Nothing control returns the value unchanged.
    ''' </summary>
    Public Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As System.Windows.Forms.Control) As Double
        Try
            If Not oControl Is Nothing Then
                If ographics Is Nothing Then ographics = oControl.CreateGraphics()
                Dim nScaleFactorX As Double = ographics.DpiX / 96.0!
                Return Value * nScaleFactorX
            Else
                Return Value
            End If

        Catch ex As Exception

        End Try

    End Function

End Class
