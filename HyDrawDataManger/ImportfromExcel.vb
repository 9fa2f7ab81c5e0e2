''' <summary>
''' Creates models of a component type from a sheet of an Excel workbook: its first row names
''' the columns (ModelCode, Description, Manufacturer and the internal names of the properties),
''' each further row with a model code not yet in the database gives one model.
''' </summary>
Public Class ImportfromExcel

    ''' <summary>
    ''' Must be set with SetResourceManager before construction, since New, the browse dialog and
    ''' the messages all use it.
    ''' </summary>
    Private Shared oResManager As VestLocalization.ResManager
    Private mvarComponentTypeID As Integer
    Private oXLSWorkBook As Object
    ''' <summary>
    ''' Filled by ButtonOK_Click and read through NewModelCodeIDArray after the dialog closes.
    ''' </summary>
    Private mvarNewModelCodeIDs As New List(Of Integer)

    ''' <remarks>The two flags are taken as the caller passes them (True, True); neither changes the import.</remarks>
    Public Sub New(ByVal ApplicationID As Integer, ByVal ComponentType As String, ByVal Flag1 As Boolean, ByVal Flag2 As Boolean)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Dim oCompData As New ComponentData("", Nothing, 0)
        ' Resolved once from the type name and application; every model the import creates gets
        ' this type.
        mvarComponentTypeID = oCompData.GetCompTypeIDFromCompType(ComponentType, ApplicationID)
        oCompData.Dispose()
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    ''' <summary>The IDs of the models created; Nothing when none was.</summary>
    Public Function NewModelCodeIDArray() As Integer()
        ' Nothing rather than an empty array, so callers must test for Nothing before using the
        ' result.
        If mvarNewModelCodeIDs.Count = 0 Then Return Nothing
        Return mvarNewModelCodeIDs.ToArray
    End Function

    Private Sub ButtonBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonBrowse.Click
        Dim FileDialog As New OpenFileDialog
        FileDialog.Filter = "Excel File (*.xls;*.xlsx)|*.xls;*.xlsx"
        FileDialog.Title = oResManager.GetString("SelectExcelFile")
        If FileDialog.ShowDialog(Me) = DialogResult.OK Then TextBoxExcelPath.Text = FileDialog.FileName
    End Sub

    ''' <summary>Opens the workbook named in the box and lists its sheets.</summary>
    Private Sub TextBoxExcelPath_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxExcelPath.TextChanged
        ComboSheet.Items.Clear()
        ' Cleared first, so a path edited to a file that does not exist leaves OK refusing to
        ' import.
        oXLSWorkBook = Nothing
        If Not File.Exists(TextBoxExcelPath.Text.Trim) Then Exit Sub
        Try
            Dim oXLSApplication As Object = CreateObject("Excel.Application")
            oXLSWorkBook = oXLSApplication.Workbooks.Open(TextBoxExcelPath.Text.Trim)
        Catch ex As Exception
            MsgBox(oResManager.GetString("FollowingErrorOccurredWhileOpeningTheFile") & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try
        ' Excel's Worksheets collection is 1-based, hence the loop from 1 to Count.
        For i As Integer = 1 To oXLSWorkBook.Worksheets.Count
            ComboSheet.Items.Add(oXLSWorkBook.Worksheets.Item(i).Name)
        Next
        If ComboSheet.Items.Count > 0 Then ComboSheet.SelectedIndex = 0
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If oXLSWorkBook Is Nothing Or ComboSheet.Text = "" Then
            MsgBox(oResManager.GetString("SelectTheExcelFileToImportModelData"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        ' The used range comes back as a 2-D array indexed (row, column) from 1, which the loops
        ' below follow; row 1 holds the headers.
        Dim oValues(,) As Object = oXLSWorkBook.Worksheets.Item(ComboSheet.Text).UsedRange.Value
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim oColumns As New Dictionary(Of Integer, String)
        ' Maps column number to header and skips blank headers: with A "ModelCode", B blank and C
        ' "Pressure", this gives {1: ModelCode, 3: Pressure}.
        For c As Integer = 1 To oValues.GetLength(1)
            Dim sHeader As String = ("" & oValues(1, c)).Trim
            If sHeader <> String.Empty Then oColumns(c) = sHeader
        Next
        For r As Integer = 2 To oValues.GetLength(0)
            ' Case-insensitive, so a header "modelcode" fills ModelCode; the three seeded keys
            ' make a sheet without, say, a Manufacturer column still give "".
            Dim oModel As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"ModelCode", ""}, {"Description", ""}, {"Manufacturer", ""}}
            For Each oColumn As KeyValuePair(Of Integer, String) In oColumns
                ' Prefixing "" turns an empty cell (Nothing) into "" before Trim.
                oModel(oColumn.Value) = ("" & oValues(r, oColumn.Key)).Trim
            Next
            Dim sModelCode As String = oModel("ModelCode")
            ' Rows with an empty model code, or one already in the database, are skipped without a
            ' message.
            If sModelCode <> String.Empty AndAlso oCompData.getModelCodeIDbyModelCode(sModelCode) = 0 Then
                Dim sDescription As String = oModel("Description")
                Dim sManufacturer As String = oModel("Manufacturer")
                ' Leaves only property values keyed by internal name, the same shape
                ' EditModelProperties passes to AddNewModel.
                oModel.Remove("ModelCode") : oModel.Remove("Description") : oModel.Remove("Manufacturer")
                Dim ModelCodeID As Integer = oCompData.AddNewModel(mvarComponentTypeID, sModelCode, sDescription, sManufacturer, oModel)
                ' An add that returns 0 is dropped without notice.
                If ModelCodeID > 0 Then mvarNewModelCodeIDs.Add(ModelCodeID)
            End If
        Next
        oCompData.Dispose()
        ' OK is returned even when no model was created; NewModelCodeIDArray then returns Nothing.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
