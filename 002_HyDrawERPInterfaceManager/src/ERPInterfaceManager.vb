' Lets the user pick an Excel workbook and a sheet, choose some of its columns, map each chosen
' column to a component property and save that mapping as an XML file beside the workbook. The
' form has two pages in one split container. On the first page, a late-bound Excel instance opens
' the workbook and lists its sheets, and the chosen sheet's non-empty rows are read into a
' DataTable; the first such row supplies the column headers. On the second page, one grid row is
' shown for each checked header. Picking a sheet triggers the read, Button1 moves to the mapping
' page, and BtnOK turns the grid into an ERPPropertiesList and serializes it. The Excel instance,
' the open workbook and the ComponentData stay in fields while the form is open and are released
' when it closes.
Imports System.Globalization
Imports HyDrawDataManger
Imports VestLocalization
Imports System.IO

Public Class ERPInterfaceManager

    ''' <summary>
    ''' Supplies localized strings for captions and messages; the toggle button's state is found by
    ''' comparing its text with this manager's "SelectAll" string.
    ''' </summary>
    Private resManager As ResManager
    ''' <summary>
    ''' Cell texts of the first non-empty row of the used range, one per column, offered as the
    ''' column names in the checklist.
    ''' </summary>
    Private strArrayColumnHeaders() As String
    ''' <summary>
    ''' Built by BtnOK_Click from the mapping grid and serialized to the configuration file.
    ''' </summary>
    Private oPropertiesList As ERPPropertiesList
    ''' <summary>
    ''' Holds the non-empty rows of the selected sheet, with columns named after spreadsheet
    ''' letters; Button1_Click will not continue when it has no rows.
    ''' </summary>
    Dim oExcelTable As DataTable
    ''' <summary>
    ''' Created on first use by GetComponentData and disposed when the form closes.
    ''' </summary>
    Dim oComponentData As ComponentData
    ''' <summary>
    ''' Late-bound Excel application and workbook, kept open between sheet changes so
    ''' ReadDataFromExcelFile can read any sheet without reopening the file.
    ''' </summary>
    Private oXLSApplication As Object
    ''' <summary>
    ''' Zero-based offset of the used range's first column from column A; it is 0 when the data
    ''' starts in column A.
    ''' </summary>
    Private UsedRangeColStartIndex As Integer = 0
    Private oXLSWorkBook As Object


    ''' <summary>
    ''' Stores the chosen path in the user settings so the form reopens it on the next load, then
    ''' opens the workbook.
    ''' </summary>
    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        FileDialog.Filter = "Excel File (*.xls;*.xlsx)|*.xls;*.xlsx"
        FileDialog.Title = resManager.GetString("SelectExcelFile")
        FileDialog.FileName = String.Empty
        If FileDialog.ShowDialog() = DialogResult.OK Then
            If FileDialog.FileName <> String.Empty Then
                TxtExcelPath.Text = FileDialog.FileName
                My.Settings.ExcelPath = FileDialog.FileName
                My.Settings.Save()
                PopulateSheetsList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lazily creates one ComponentData, which Button1_Click and GetProperty share; FormClosed
    ''' disposes it.
    ''' </summary>
    Private Function GetComponentData() As HyDrawDataManger.ComponentData
        If oComponentData Is Nothing Then
            oComponentData = New HyDrawDataManger.ComponentData("", Nothing, 0)
        End If
        Return oComponentData
    End Function

    ''' <summary>
    ''' Reads the sheet named in the combo box from the open workbook, so PopulateSheetsList must
    ''' have set oXLSWorkBook first. The table and headers are reset before the read, so a failed
    ''' read leaves them empty rather than holding the previous sheet's data.
    ''' </summary>
    Private Sub ReadDataFromExcelFile()
        oExcelTable = New DataTable()
        strArrayColumnHeaders = Nothing
        Dim oSheet As Object = Nothing
        Try

            Dim vCount As Integer
            Dim lRowIndex As Integer
            Dim lColIndex As Integer

            oSheet = oXLSWorkBook.Worksheets.Item(CmbExcelSheet.Text)
            Dim lRows As Integer = oSheet.UsedRange.Rows.Count
            Dim lCols As Integer = oSheet.UsedRange.Columns.Count
            Dim oXLSCurrRange As Object = oSheet.UsedRange

            'If the useed range doesn't start with first cell..
            'then the column in the first row may be different from the actual column number
            UsedRangeColStartIndex = oXLSCurrRange.Column - 1

            'get column header names
            ChkListBoxSelectColumn.Items.Clear()
            vCount = oXLSCurrRange.Columns.Count
            ReDim strArrayColumnHeaders(vCount - 1)
            For lColIndex = 1 To vCount Step 1

                ' Names each column by its real spreadsheet letter. When the used range starts in
                ' column C, UsedRangeColStartIndex is 2 and the first column becomes "Column C".
                Dim columName As String = "Column " & ColumnNameFromIndex(lColIndex + UsedRangeColStartIndex)
                oExcelTable.Columns.Add(columName)
            Next

            ' Resetting the toggle button to SelectAll here makes
            ' CmbExcelSheet_SelectedIndexChanged add the new headers unchecked.
            BtnSelection.Text = resManager.GetString("SelectAll")
            BtnSelection.Tag = 1
            BtnSelection.Enabled = True

            ' The Value of a multi-cell range is a two-dimensional array with 1-based indexes,
            ' which is why the loops below start at 1.
            Dim oExcelVals(,) As Object = oXLSCurrRange.Value
            Dim blnFirstCell As Boolean = False
            If oExcelVals IsNot Nothing Then
                For lRowIndex = 1 To lRows Step 1
                    Dim SymbolData(lCols - 1) As String
                    For lColIndex = 1 To lCols Step 1
                        SymbolData(lColIndex - 1) = oExcelVals(lRowIndex, lColIndex)
                    Next
                    If Not IsEmptyRow(SymbolData) Then
                        Dim Row As DataRow = oExcelTable.Rows.Add()
                        'If it reads and adds blank values at the end of the DT..
                        'we are setting the row count to matching DT rowcount
                        lRows = oExcelTable.Rows.Count
                        For i = 0 To SymbolData.Length - 1 Step 1
                            Row(i) = SymbolData(i)
                            ' Only the first row that passes IsEmptyRow fills the header array;
                            ' blank rows above it are skipped. That header row is also added to
                            ' the table like any other row.
                            If blnFirstCell = False Then
                                strArrayColumnHeaders(i) = SymbolData(i)
                            End If
                        Next
                        blnFirstCell = True
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            If oSheet IsNot Nothing Then
                oSheet = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In Visual Basic, a cell read as Nothing compares equal to String.Empty, so blank cells count
    ''' as empty; a row with text in any one cell is kept.
    ''' </summary>
    Private Function IsEmptyRow(ByRef symbolData() As String) As Boolean
        Dim i As Integer
        For i = 0 To symbolData.Length - 1 Step 1
            If symbolData(i) <> String.Empty Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        resManager = New ResManager
        ' Applies localized text to the designer controls before Load runs.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    ''' <summary>
    ''' Closes any workbook and Excel instance opened earlier, starts a new instance, opens the path
    ''' in the text box and fills the sheet combo box. Each failure shows a message and returns,
    ''' leaving the combo box as it was.
    ''' </summary>
    Private Sub PopulateSheetsList()


        Dim oCultusUS As CultureInfo = New CultureInfo("en-US")
        Dim ex As Exception
        Try

            ' Starts a hidden Excel instance through late binding. The instance is kept in a field
            ' and quit when the form closes, or when another file is opened: the one before is
            ' closed and its instance quit first.
            If oXLSWorkBook IsNot Nothing Then oXLSWorkBook.Close() : oXLSWorkBook = Nothing
            If oXLSApplication IsNot Nothing Then oXLSApplication.Quit()
            oXLSApplication = CreateObject("Excel.Application")
            oXLSApplication.Visible = False

        Catch ex
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileOpeningExcel") & Environment.NewLine &
                   ex.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try
        Try
            oXLSWorkBook = oXLSApplication.Workbooks.Open(TxtExcelPath.Text.Trim())
        Catch ex
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileOpeningTheFile") & Environment.NewLine &
                   ex.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try
        My.Settings.Password = oXLSWorkBook.Password
        CmbExcelSheet.Items.Clear()
        ' Excel's Worksheets collection is 1-based, hence Item(i + 1) for combo index i.
        For i As Integer = 0 To oXLSWorkBook.Worksheets.Count - 1
            CmbExcelSheet.Items.Add(oXLSWorkBook.Worksheets.Item(i + 1).name)
        Next
        ' Selecting the first sheet raises SelectedIndexChanged, which reads that sheet at once.
        CmbExcelSheet.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Opens the property picker and writes its choice into the current grid row: the display name
    ''' goes into the cell's Value and the internal name into its Tag, the two values BtnOK_Click
    ''' later saves. Cancelling, or a Nothing selection, leaves the row unchanged.
    ''' </summary>
    Private Sub BtnMapProperty_Click(sender As Object, e As EventArgs) Handles BtnMapProperty.Click
        FProperties.SetResourceManager(resManager)
        Dim strSelectedProperty As String
        Dim strSelectedDispName As String
        Dim oFProperties As New FProperties()
        If oFProperties.ShowDialog() = DialogResult.OK Then
            strSelectedProperty = oFProperties.selectedProperty()
            strSelectedDispName = oFProperties.SelectedDisplayName()
            If strSelectedProperty IsNot Nothing Then
                If DataGridViewMapProp.CurrentRow IsNot Nothing Then
                    DataGridViewMapProp.Rows(DataGridViewMapProp.CurrentRow.Index).Cells(1).Value = strSelectedDispName
                    DataGridViewMapProp.Rows(DataGridViewMapProp.CurrentRow.Index).Cells(1).Tag = strSelectedProperty
                End If
            End If

        End If
        oFProperties = Nothing
    End Sub

    Private Sub DataGridViewMapProp_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMapProp.CellClick
        ' The map button stays disabled from Load until a grid cell is clicked, so the picker
        ' always has a current row to write into.
        BtnMapProperty.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the first page (file and columns) at a DPI-scaled size that cannot be changed, because
    ''' the minimum and maximum sizes are set to the same value. If a path is remembered in the
    ''' settings, the workbook is opened straight away.
    ''' </summary>
    Private Sub ERPInterfaceManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Height = ChangeDimValueAccordingToDPI(410, Me)
        Me.Width = ChangeDimValueAccordingToDPI(485, Me)
        SplitContainerUp.Panel2Collapsed = True
        SplitContainerUp.Panel1Collapsed = False
        Dim size As New System.Drawing.Size()
        size.Height = ChangeDimValueAccordingToDPI(410, Me)
        size.Width = ChangeDimValueAccordingToDPI(485, Me)
        Me.MinimumSize = size
        Me.MaximumSize = size
        BtnMapProperty.Enabled = False
        TxtExcelPath.Text = My.Settings.ExcelPath
        If TxtExcelPath.Text <> "" Then
            PopulateSheetsList()
        End If
        Label1.Text = resManager.GetString("ExcelDataFile")
        Me.Text = resManager.GetString("HydrawUpdateFromExcelInterfaceManager")

    End Sub

    ''' <summary>
    ''' Refills the column checklist from the headers of the newly selected sheet. Blank headers are
    ''' skipped; a header containing a space stops the fill with a message, leaving only the headers
    ''' added before it.
    ''' </summary>
    Private Sub CmbExcelSheet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbExcelSheet.SelectedIndexChanged
        ReadDataFromExcelFile()
        Try
            If strArrayColumnHeaders IsNot Nothing AndAlso strArrayColumnHeaders.Length > 0 Then
                ChkListBoxSelectColumn.Items.Clear()
                Dim isChecked As Boolean = True
                ' ReadDataFromExcelFile has just set the button to SelectAll, so in that case the
                ' new items start unchecked, matching a button that offers to check them all.
                If BtnSelection.Text = resManager.GetString("SelectAll") Then
                    isChecked = False

                End If
                For Each header As String In strArrayColumnHeaders
                    If header IsNot Nothing AndAlso header.Trim() <> "" Then
                        If header.Contains(" ") Then
                            MsgBox(resManager.GetString("ColumnNamesInErpExcelFileShouldNotContainAnySpace"), MsgBoxStyle.OkOnly, Me.Text)
                            Exit Sub
                        Else
                            ChkListBoxSelectColumn.Items.Add(header, isChecked:=isChecked)
                        End If
                    End If

                Next
            End If

            If ChkListBoxSelectColumn.Items.Count > 0 Then
                BtnSelection.Enabled = True
                BtnSelection.Text = resManager.GetString("SelectAll")
                BtnSelection.Tag = 1
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet letters and returns "" for numbers below 1.
    ''' For 27, DivRem gives 1 remainder 1, so the result is "AA". For 52 it gives 2 remainder 0, so
    ''' the letter of block 1, "A", plus "Z" gives "AZ". For 26 it gives 1 remainder 0, so the
    ''' result is "Z".
    ''' </summary>
    Public Function ColumnNameFromIndex(ByVal vNumber As Object) As String

        If vNumber < 1 Then ColumnNameFromIndex = "" : Exit Function ' Sanity check

        Dim lRemainder As Integer
        Dim lBlocks As Integer
        Dim strTemp As String

        strTemp = ""
        ' Get the number of times 26 divides into the column index.
        ' The remainder is the number of the character.
        lBlocks = Math.DivRem(CInt(vNumber), 26, lRemainder)

        If lBlocks > 0 Then
            ' A zero remainder means the last letter is Z, which belongs to the previous block,
            ' hence lBlocks - 1.
            If lRemainder = 0 Then
                If lBlocks > 1 Then
                    strTemp = Chr(64 + (lBlocks - 1)) & "Z"
                Else
                    strTemp = "Z"
                End If
            Else
                strTemp = Chr(64 + lBlocks) & Chr(64 + lRemainder)
            End If
        Else
            ' Chr(64 + n) maps 1 to "A" and 26 to "Z".
            strTemp = Chr(64 + vNumber)
        End If

        ColumnNameFromIndex = strTemp


    End Function


    ''' <summary>
    ''' Checks, in this order, the file, the sheet, the checked columns and the read rows; each
    ''' failure shows a message and stays on the first page. It then switches to the mapping page
    ''' and builds one grid row per checked column.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TxtExcelPath.Text.Trim() = "" Then
            MsgBox(resManager.GetString("SelectTheExcelFileToImportModelData"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        If CmbExcelSheet.Text = "" Then
            MsgBox(resManager.GetString("SelectTheSheetYouWantToImport"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        If ChkListBoxSelectColumn.CheckedIndices.Count = 0 Then
            MsgBox(resManager.GetString("NoColumnIsSelected"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        If oExcelTable.Rows.Count = 0 Then
            MsgBox(resManager.GetString("ThereIsNoModelInTheSelectedSheet"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

        SplitContainerUp.Panel2Collapsed = False
        SplitContainerUp.Panel1Collapsed = True
        DataGridViewMapProp.Rows.Clear()
        ' Each row starts with the header as its column name and as its internal name (the cell
        ' Tag), plus the display name ComponentData gives for that header; the row Tag keeps the
        ' header's index in the checklist.
        For i = 0 To ChkListBoxSelectColumn.CheckedIndices.Count - 1
            DataGridViewMapProp.Rows.Add()
            DataGridViewMapProp.Rows(i).Cells(0).Value = ChkListBoxSelectColumn.CheckedItems(i).ToString().Trim()
            DataGridViewMapProp.Rows(i).Cells(1).Value = GetComponentData().GetPropertyDisplayname(ChkListBoxSelectColumn.CheckedItems(i).ToString().Trim())
            DataGridViewMapProp.Rows(i).Cells(1).Tag = ChkListBoxSelectColumn.CheckedItems(i).ToString().Trim()
            DataGridViewMapProp.Rows(i).Tag = ChkListBoxSelectColumn.CheckedIndices(i)
        Next
        ' CheckedIndices was checked to be non-empty above, so row 0 exists; clearing its
        ' selection leaves no row preselected.
        DataGridViewMapProp.Rows(0).Selected = False

    End Sub

    ''' <summary>
    ''' Looks the name up as given; if the display name comes back blank, it retries with spaces
    ''' removed, so "Part No" is retried as "PartNo".
    ''' </summary>
    Private Function GetProperty(ByVal StrPropertyName As String) As String
        Dim StrReturnPropertyName As String
        StrReturnPropertyName = GetComponentData().GetPropertyDisplayname(StrPropertyName.Trim())
        If StrReturnPropertyName.Trim() = "" Then
            StrPropertyName = StrPropertyName.Trim().Replace(" ", "")
            StrReturnPropertyName = GetComponentData().GetPropertyDisplayname(StrPropertyName.Trim())
            Return StrReturnPropertyName
        End If
        Return StrReturnPropertyName
    End Function

    ''' <summary>
    ''' Writes the list as XML beside the workbook and returns the path through oXMLFilepath. On any
    ''' failure it shows the message and sets the path to String.Empty, which BtnOK_Click treats as
    ''' the sign that saving failed.
    ''' </summary>
    Private Sub SaveConfigFile(ByVal PropList As ERPPropertiesList, ByRef oXMLFilepath As String, oResmanager As ResManager)
        Try
            oXMLFilepath = GetXMLPath(TxtExcelPath.Text)
            Dim XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(ERPPropertiesList))
            Dim objStreamWriter As New StreamWriter(oXMLFilepath)
            XmlSerializer.Serialize(objStreamWriter, PropList)
            objStreamWriter.Close()
            XmlSerializer = Nothing
            objStreamWriter = Nothing
        Catch ex As Exception
            MsgBox(oResmanager.GetString("ErrorMsg") & "! " & ex.Message)
            oXMLFilepath = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between checking and unchecking all columns. The button text and Tag show the next
    ''' action: 1 offers select all, 0 offers none.
    ''' </summary>
    Private Sub BtnSelection_Click(sender As Object, e As EventArgs) Handles BtnSelection.Click

        If BtnSelection.Text.Trim() = resManager.GetString("SelectAll") Then
            For i = 0 To ChkListBoxSelectColumn.Items.Count() - 1
                ChkListBoxSelectColumn.SetItemChecked(i, True)
            Next
            BtnSelection.Text = resManager.GetString("None")
            BtnSelection.Tag = 0
        Else
            For i = 0 To ChkListBoxSelectColumn.Items.Count() - 1
                ChkListBoxSelectColumn.SetItemChecked(i, False)
            Next
            BtnSelection.Text = resManager.GetString("SelectAll")
            BtnSelection.Tag = 1
        End If


    End Sub


    ''' <summary>
    ''' Reads back the configuration file that SaveConfigFile writes for the current workbook path;
    ''' any failure, including a missing file, returns Nothing.
    ''' </summary>
    Private Function ReadProperties() As ERPPropertiesList

        Try
            Dim XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(ERPPropertiesList))
            Dim strXmlFilename As String = GetXMLPath(TxtExcelPath.Text)
            Using objStreamReader As New StreamReader(strXmlFilename, System.Text.Encoding.UTF8)
                Dim oERPPropertiesList As ERPPropertiesList = XmlSerializer.Deserialize(objStreamReader)
                objStreamReader.Close()
                XmlSerializer = Nothing
                Return oERPPropertiesList
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Puts the fixed configuration file name in the spreadsheet's folder. For example,
    ''' D:\Lists\parts.xlsx becomes D:\Lists\UpdateFromExcelConfiguration.xml. A backslash or a
    ''' slash is a separator.
    ''' </summary>
    Private Function GetXMLPath(ByVal ExcelPath As String) As String
        Dim strExcel() As String = ExcelPath.Split("\"c, "/"c)
        Dim strExcelName As String = strExcel(strExcel.Length - 1)
        Return ExcelPath.Replace(strExcelName, "UpdateFromExcelConfiguration.xml")
    End Function
    ''' <summary>
    ''' Change dimentional value according to DPI
    ''' </summary>
    ''' <param name="Value">dimentional value</param>
    ''' <param name="oControl">Control instance</param>
    ''' <returns>double</returns>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, oControl As Control) As Double
        ' Scales a value designed at 96 DPI by the control's horizontal DPI. At 144 DPI, 485
        ' becomes 485 × 1.5 = 727.5, which becomes 728 when assigned to an integer size. A Nothing
        ' control returns the value unchanged.
        Try
            If oControl IsNot Nothing Then
                ' CreateGraphics needs the control's handle; the Graphics is disposed as soon as
                ' the DPI has been read.
                Dim g As System.Drawing.Graphics = oControl.CreateGraphics
                Dim dpiX As Double = g.DpiX / 96
                Dim dNewDim As Double = Value * dpiX
                g.Dispose()
                Return dNewDim
            Else
                Return Value
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns to the first page by collapsing the mapping panel and showing the file and column
    ''' panel.
    ''' </summary>
    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
        Me.Height = ChangeDimValueAccordingToDPI(363, Me)
        Me.Width = ChangeDimValueAccordingToDPI(475, Me)
        SplitContainerUp.Panel2Collapsed = True
        SplitContainerUp.Panel1Collapsed = False
        Dim size As New System.Drawing.Size()
        size.Height = ChangeDimValueAccordingToDPI(363, Me)
        size.Width = ChangeDimValueAccordingToDPI(475, Me)
    End Sub

    ''' <summary>
    ''' Both cancel buttons close the form without saving; FormClosed then releases Excel.
    ''' </summary>
    Private Sub BtnCancel1_Click(sender As Object, e As EventArgs) Handles BtnCancel1.Click
        Me.Close()
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the property list from the grid, one ERPProperty per row. At the first row without a
    ''' mapped display name it shows a message and stops, saving nothing. After a successful save it
    ''' reports the path and closes the form.
    ''' </summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Dim resMngr As New ResManager
        If DataGridViewMapProp.Rows.Count > 0 Then
            oPropertiesList = New ERPPropertiesList()
            Dim erpProperty As ERPProperty
            Dim ERPProperties(DataGridViewMapProp.Rows.Count) As ERPProperty
            For index = 0 To DataGridViewMapProp.Rows.Count - 1
                If DataGridViewMapProp.Rows(index).Cells(1).Value IsNot Nothing And DataGridViewMapProp.Rows(index).Cells(1).Value.ToString() <> String.Empty Then
                    erpProperty = New ERPProperty()
                    erpProperty.ColumnName = DataGridViewMapProp.Rows(index).Cells(0).Value
                    erpProperty.DisplayName = DataGridViewMapProp.Rows(index).Cells(1).Value
                    ' The Tag set by Button1_Click or BtnMapProperty_Click carries the internal
                    ' name behind the displayed name.
                    erpProperty.InternalName = DataGridViewMapProp.Rows(index).Cells(1).Tag
                    ERPProperties(index) = erpProperty
                    ' The sheet name is stored as an attribute, so the saved mapping records which
                    ' sheet it applies to.
                    oPropertiesList.DataSheetName = CmbExcelSheet.Text
                Else
                    MsgBox(resMngr.GetString("AllPropertiesShouldBeMappedWithAnEquivalentHydrawProperty"), MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If


            Next
            oPropertiesList.ERPProperties = ERPProperties
        End If

        Dim oXMLFilepath As String = String.Empty
        SaveConfigFile(oPropertiesList, oXMLFilepath, resMngr)
        ' An empty path means SaveConfigFile failed and has already shown the error, so the form
        ' stays open.
        If oXMLFilepath = String.Empty Then Exit Sub
        MsgBox(resMngr.GetString("XmlSuccessfullySavedIn") & " " & oXMLFilepath, MsgBoxStyle.OkOnly, Me.Text)
        resMngr = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Root of the XML configuration file: the column mappings are written as child elements and
    ''' the other properties as attributes of the root element.
    ''' </summary>
    Public Class ERPPropertiesList
        Private PropertiesField() As ERPProperty

        ''' <summary>
        ''' Each array entry is serialized as an ERPProperty element with no namespace.
        ''' </summary>
        <Xml.Serialization.XmlArrayItem("ERPProperty", GetType(ERPProperty), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property ERPProperties() As ERPProperty()
            Get
                Return PropertiesField
            End Get
            Set(ByVal value As ERPProperty())
                PropertiesField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttribute()>
        Public Property DataSheetName() As String
            Get
                Return dataSheetNAmeField
            End Get
            Set(ByVal value As String)
                dataSheetNAmeField = value
            End Set
        End Property
        Private dataSheetNAmeField As String

        <Xml.Serialization.XmlAttribute()>
        Public Property ModelCodeOrPartNoColumn() As String
            Get
                Return modelCodeColumnField
            End Get
            Set(ByVal value As String)
                modelCodeColumnField = value
            End Set
        End Property
        Private modelCodeColumnField As String = String.Empty

        <Xml.Serialization.XmlAttribute()>
        Public Property Password() As String
            Get
                Return PasswordField
            End Get
            Set(ByVal value As String)
                PasswordField = value
            End Set
        End Property
        Private PasswordField As String = String.Empty

        <Xml.Serialization.XmlAttribute()>
        Public Property SearchUsingPartnumber() As String
            Get
                Return SerachUsingPartNumberField
            End Get
            Set(ByVal value As String)
                SerachUsingPartNumberField = value
            End Set
        End Property
        Private SerachUsingPartNumberField As Boolean = False


        ''' <summary>
        ''' Grows the array by one: ReDim Preserve with the old length as the new upper bound keeps
        ''' the old items, so 3 items become indexes 0 to 3 and the new item goes to index 3.
        ''' PropertiesField must already be set before this is called.
        ''' </summary>
        Public Sub AddColumn(ByVal oCol As ERPProperty)
            Dim iCount As Integer = PropertiesField.Length
            ReDim Preserve PropertiesField(PropertiesField.Length)
            PropertiesField(iCount) = oCol
        End Sub
    End Class

    ''' <summary>
    ''' One column mapping, stored as three XML attributes: the spreadsheet header, the displayed
    ''' property name and the internal property name.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class ERPProperty

        <Xml.Serialization.XmlAttribute()>
        Public Property DisplayName() As String
            Get
                Return displayNameField
            End Get
            Set(ByVal value As String)
                displayNameField = value
            End Set
        End Property
        Private displayNameField As String

        <Xml.Serialization.XmlAttribute()>
        Public Property InternalName() As String
            Get
                Return internalNameField
            End Get
            Set(ByVal value As String)
                internalNameField = value
            End Set
        End Property
        Private internalNameField As String

        <Xml.Serialization.XmlAttribute()>
        Public Property ColumnName() As String
            Get
                Return ColumnNameField
            End Get
            Set(ByVal value As String)
                ColumnNameField = value
            End Set
        End Property
        Private ColumnNameField As String

    End Class

    ''' <summary>
    ''' Disposes ComponentData, then closes the workbook and quits the hidden Excel instance; errors
    ''' raised by Excel during that step are ignored.
    ''' </summary>
    Private Sub ERPInterfaceManager_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If oComponentData IsNot Nothing Then
            oComponentData.Dispose()
            oComponentData = Nothing
        End If
        Try
            If oXLSWorkBook IsNot Nothing Then
                oXLSWorkBook.Close()
                oXLSWorkBook = Nothing
            End If

            If oXLSApplication IsNot Nothing Then
                oXLSApplication.Quit()
                oXLSApplication = Nothing
            End If
        Catch ex As Exception
        End Try
        resManager = Nothing
    End Sub
End Class
