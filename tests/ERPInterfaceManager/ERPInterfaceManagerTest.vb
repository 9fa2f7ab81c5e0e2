''' <summary>
''' Drives the ERP interface manager as its Sub Main starts it, on workbooks written here.
''' </summary>
Public Class ERPInterfaceManagerTest
    Implements IDisposable

    ''' <summary>
    ''' A new folder per test instance, holding the workbook, the database and the written
    ''' configuration; Dispose deletes it.
    ''' </summary>
    Private ReadOnly sFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "erp" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly sWorkbook As String = Path.Combine(sFolder, "parts.xlsx")
    ''' <summary>
    ''' The configuration is expected beside the workbook, under this fixed name.
    ''' </summary>
    Private ReadOnly sXml As String = Path.Combine(sFolder, "UpdateFromExcelConfiguration.xml")
    ''' <summary>
    ''' Texts of the message boxes closed by oTimer_Tick, in the order they opened.
    ''' </summary>
    Private ReadOnly oMessages As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks only while messages are pumped: inside modal dialogs, message
    ''' boxes, DoEvents or Main's loop. That is how blocking dialogs get answered in these tests.
    ''' </summary>
    Private WithEvents oTimer As New Timer With {.Interval = 50, .Enabled = True}
    ''' <summary>
    ''' One-shot handler for the next modal form that is not a message box; it is cleared before it
    ''' runs.
    ''' </summary>
    Private oOnDialog As Action(Of Form)

    Public Sub New()
        ' The utility settings point at the temp folder, where the component database is made
        ' next.
        HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = sFolder
        HyDrawDataMangerTest.CreateDatabase("ComponentData.sql", Path.Combine(sFolder, "ComponentData.mdb"))
        ' Adds three properties, internal name to display name: PartNo to Part number, Price to
        ' Price, Maker to Manufacturer. WaitForExit makes sure the rows exist before any form
        ' starts.
        Process.Start(New ProcessStartInfo("sqlite3", $"""{sFolder}/ComponentData.mdb"" ""INSERT INTO Properties (InternalName, DisplayName) VALUES ('PartNo', 'Part number'), ('Price', 'Price'), ('Maker', 'Manufacturer')""") With {.UseShellExecute = False}).WaitForExit()
        ' Sheet Parts has headers PartNo, a blank, Price and Unknown; sheet Other has Code, Part
        ' Name (with a space) and Later.
        MakeWorkbook(sWorkbook, "Parts|PartNo,,Price,Unknown;P1,,10,x", "Other|Code,Part Name,Later;C1,N1,L1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first so no tick runs while the folder is deleted.
        oTimer.Dispose()
        Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>Writes a tiny .xlsx: each sheet is "name|a,b;c,d" (rows split by ;, cells by ,).</summary>
    Private Shared Sub MakeWorkbook(sPath As String, ParamArray sSheets() As String)
        Const sMain As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Const sRel As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        ' One sheet element and one relationship per sheet, gathered for workbook.xml and its rels
        ' file.
        Dim sNames As String = "", sRels As String = ""
        ' In Create mode only one entry may be open at a time, and each Write closes its entry
        ' before the next. Disposing the archive finishes the zip.
        Using oZip As New IO.Compression.ZipArchive(File.Create(sPath), IO.Compression.ZipArchiveMode.Create)
            Dim Write = Sub(sEntry As String, sText As String)
                            Using oWriter As New StreamWriter(oZip.CreateEntry(sEntry).Open())
                                oWriter.Write(sText)
                            End Using
                        End Sub
            For i = 1 To sSheets.Length
                ' Name before the bar, rows after it; a sheet text without a bar has no sParts(1)
                ' and throws.
                Dim sParts() As String = sSheets(i - 1).Split("|"c)
                ' Sheet i gets sheetId i and relationship rId{i}, which the rels file points at
                ' worksheets/sheet{i}.xml.
                sNames &= $"<sheet name=""{sParts(0)}"" sheetId=""{i}"" r:id=""rId{i}""/>"
                sRels &= $"<Relationship Id=""rId{i}"" Type=""{sRel}/worksheet"" Target=""worksheets/sheet{i}.xml""/>"
                Dim sRows As String = "", r As Integer = 0
                For Each sRow As String In sParts(1).Split(";"c)
                    r += 1
                    Dim sCells() As String = sRow.Split(","c)
                    sRows &= $"<row r=""{r}"">"
                    For c = 0 To sCells.Length - 1
                        ' Column letter from the index, A for 0, so only A to Z. Empty cells are
                        ' left out: for "PartNo,,Price" row 1 gets A1 PartNo and C1 Price, with no
                        ' B1. Inline strings need no shared string table.
                        If sCells(c) <> "" Then sRows &= $"<c r=""{ChrW(65 + c)}{r}"" t=""inlineStr""><is><t>{sCells(c)}</t></is></c>"
                    Next
                    sRows &= "</row>"
                Next
                Write($"xl/worksheets/sheet{i}.xml", $"<worksheet xmlns=""{sMain}""><sheetData>{sRows}</sheetData></worksheet>")
            Next
            ' The package parts: content types, the root relationship to workbook.xml, the
            ' workbook with its sheet list, and the workbook relationships.
            Write("[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/></Types>")
            Write("_rels/.rels", $"<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""{sRel}/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            Write("xl/workbook.xml", $"<workbook xmlns=""{sMain}"" xmlns:r=""{sRel}""><sheets>{sNames}</sheets></workbook>")
            Write("xl/_rels/workbook.xml.rels", $"<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">{sRels}</Relationships>")
        End Using
    End Sub

    ''' <summary>What Sub Main does, with the last workbook set in the settings, without its message loop.</summary>
    Private Function Start(sLastWorkbook As String) As HyDraw_ERP_Interface_Manager.ERPInterfaceManager
        ' Set before the form is made, so its load reads this workbook; an empty string starts
        ' with none.
        HyDraw_ERP_Interface_Manager.My.MySettings.Default.ExcelPath = sLastWorkbook
        Dim oForm As New HyDraw_ERP_Interface_Manager.ERPInterfaceManager()
        ' Show runs Load, and DoEvents handles what it posted, without the message loop Main would
        ' run.
        oForm.Show()
        Application.DoEvents()
        Return oForm
    End Function

    ''' <summary>Closes each message box that opens, keeping its text, and hands other dialogs to oOnDialog.</summary>
    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick
        ' Copied to a list because closing a form changes OpenForms during the loop.
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Message boxes are recognised by their form type name, and their text is read from a
            ' private field.
            If oForm.GetType().Name = "MessageBoxForm" Then
                oMessages.Add(oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oForm))
                oForm.Close()
            ElseIf oForm.Modal AndAlso oOnDialog IsNot Nothing Then
                Dim oAction = oOnDialog
                oOnDialog = Nothing
                oAction(oForm)
            End If
        Next
    End Sub

    Private Shared Function Items(oList As IList) As String
        ' A list with Parts and Other gives "Parts,Other".
        Return String.Join(",", oList.Cast(Of Object))
    End Function

    <Fact>
    Public Sub StartReopensTheLastWorkbook()
        HyDraw_ERP_Interface_Manager.My.MySettings.Default.ExcelPath = sWorkbook
        Dim sSheets As String = Nothing
        ' Runs beside oTimer_Tick: once Main's form is up, it records the sheet list and the
        ' chosen sheet, then closes the form. That ends Main's message loop, so Main returns.
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm In Application.OpenForms.OfType(Of HyDraw_ERP_Interface_Manager.ERPInterfaceManager).ToList()
                                        sSheets = Items(oForm.CmbExcelSheet.Items) & "|" & oForm.CmbExcelSheet.Text
                                        oForm.Close()
                                    Next
                                End Sub
        HyDraw_ERP_Interface_Manager.MERPInterfaceManager.Main()
        ' Both sheets are listed and the first one is chosen.
        Assert.Equal("Parts,Other|Parts", sSheets)
    End Sub

    <Fact>
    Public Sub BrowseChoosesAWorkbookListsItsSheetsAndKeepsItsPath()
        Dim oForm = Start("")
        ' Started with no workbook, so no sheets are listed.
        Assert.Equal(0, oForm.CmbExcelSheet.Items.Count)
        oOnDialog = Sub(oDialog)
                        ' The file dialog's name box and open button are private fields of
                        ' FileDialog, reached by reflection on the form's own dialog.
                        Dim Field = Function(sName As String) GetType(FileDialog).GetField(sName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oForm.FileDialog)
                        Field("fileNameComboBox").Text = sWorkbook
                        Field("openSaveButton").PerformClick()
                    End Sub
        oForm.BtnBrowse.PerformClick()
        ' The chosen path is shown, kept as the setting for the next start, and its sheets are
        ' listed.
        Assert.Equal(sWorkbook, oForm.TxtExcelPath.Text)
        Assert.Equal(sWorkbook, HyDraw_ERP_Interface_Manager.My.MySettings.Default.ExcelPath)
        Assert.Equal("Parts,Other", Items(oForm.CmbExcelSheet.Items))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub PickingASheetListsItsHeadersToSelectAllOrNone()
        Dim oForm = Start(sWorkbook)
        ' A blank header cell is skipped; the headers after it are still listed.
        Assert.Equal("PartNo,Price,Unknown", Items(oForm.ChkListBoxSelectColumn.Items))
        ' No header is checked at first. BtnSelection checks all three, its text then offers None,
        ' and a second click unchecks them.
        Assert.Equal(0, oForm.ChkListBoxSelectColumn.CheckedItems.Count)
        oForm.BtnSelection.PerformClick()
        Assert.Equal(3, oForm.ChkListBoxSelectColumn.CheckedItems.Count)
        Assert.Equal("None", oForm.BtnSelection.Text)
        oForm.BtnSelection.PerformClick()
        Assert.Equal(0, oForm.ChkListBoxSelectColumn.CheckedItems.Count)
        ' A header with a space stops the listing with a message.
        oForm.CmbExcelSheet.SelectedIndex = 1
        ' Sheet Other: Code is listed, then Part Name stops the listing, so Later is never
        ' reached.
        Assert.Equal("Code", Items(oForm.ChkListBoxSelectColumn.Items))
        Assert.Equal({"Column names in the ERP Excel file should not contain any space."}, oMessages)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub NextMakesOneMappingRowPerChosenColumnAndRefusesMissingChoices()
        Dim oForm = Start("")
        ' Three refusals in order: no workbook, a typed path with no sheet chosen, then a workbook
        ' with no column checked.
        oForm.Button1.PerformClick()
        oForm.TxtExcelPath.Text = sWorkbook
        ' Typing the path does not list sheets, so Next asks for a sheet.
        oForm.Button1.PerformClick()
        oForm.Close()
        oForm = Start(sWorkbook)
        oForm.Button1.PerformClick()
        Assert.Equal({"Select the excel file to import model data", "Select the sheet you want to import", "No column is selected"}, oMessages)
        ' Refused steps stay on the first page, with the mapping panel still collapsed.
        Assert.True(oForm.SplitContainerUp.Panel2Collapsed)
        ' PartNo and Unknown; Unknown is index 2 because the blank header is skipped.
        oForm.ChkListBoxSelectColumn.SetItemChecked(0, True)
        oForm.ChkListBoxSelectColumn.SetItemChecked(2, True)
        oForm.Button1.PerformClick()
        Assert.False(oForm.SplitContainerUp.Panel2Collapsed)
        ' One row per checked column. PartNo gets the display name of its matching property, while
        ' Unknown matches none and gets an empty cell, hence the trailing comma.
        Assert.Equal("PartNo,Part number,Unknown,", String.Join(",", oForm.DataGridViewMapProp.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "," & r.Cells(1).Value)))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub MapAColumnToAnotherPropertyThroughThePickerAndGoBack()
        Dim oForm = Start(sWorkbook)
        ' Only Unknown is checked, so the one mapping row is row 0.
        oForm.ChkListBoxSelectColumn.SetItemChecked(2, True)
        oForm.Button1.PerformClick()
        oForm.DataGridViewMapProp.CurrentCell = oForm.DataGridViewMapProp.Rows(0).Cells(1)
        ' OnCellClick is protected, so it is called by reflection, as a click on the property
        ' cell; that enables BtnMapProperty.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oForm.DataGridViewMapProp, {New DataGridViewCellEventArgs(1, 0)})
        Assert.True(oForm.BtnMapProperty.Enabled)
        oOnDialog = Sub(oDialog)
                        Dim oList = CType(oDialog, HyDraw_ERP_Interface_Manager.FProperties).LstProperties
                        oList.SelectedIndex = oList.FindStringExact("Manufacturer")
                        CType(oDialog, HyDraw_ERP_Interface_Manager.FProperties).butOK.PerformClick()
                    End Sub
        oForm.BtnMapProperty.PerformClick()
        ' The cell shows the display name and keeps the internal name in its Tag.
        Assert.Equal("Manufacturer", oForm.DataGridViewMapProp.Rows(0).Cells(1).Value)
        Assert.Equal("Maker", oForm.DataGridViewMapProp.Rows(0).Cells(1).Tag)
        ' Back returns to the column page.
        oForm.BtnBack.PerformClick()
        Assert.True(oForm.SplitContainerUp.Panel2Collapsed)
        Assert.False(oForm.SplitContainerUp.Panel1Collapsed)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub OKWritesTheConfigurationBesideTheWorkbookAndRefusesUnmappedRows()
        Dim oForm = Start(sWorkbook)
        ' All three headers are checked, and Unknown has no property, so OK refuses and writes
        ' nothing.
        oForm.BtnSelection.PerformClick()
        oForm.Button1.PerformClick()
        oForm.BtnOK.PerformClick()
        Assert.Equal({"All properties should be mapped with an equivalent Hydraw property."}, oMessages)
        Assert.False(File.Exists(sXml))
        oForm.BtnBack.PerformClick()
        ' Unchecking Unknown leaves PartNo and Price, both mapped.
        oForm.ChkListBoxSelectColumn.SetItemChecked(2, False)
        oForm.Button1.PerformClick()
        oForm.BtnOK.PerformClick()
        Assert.Equal("XML successfully saved in " & sXml, oMessages.Last())
        ' A successful save closes the form.
        Assert.True(oForm.IsDisposed)
        Dim oXml = XDocument.Load(sXml).Root
        Assert.Equal("Parts", oXml.Attribute("DataSheetName").Value)
        ' One ERPProperty per mapped column, as column|display name|internal name, in column
        ' order.
        Assert.Equal("PartNo|Part number|PartNo,Price|Price|Price", String.Join(",", oXml.Descendants("ERPProperty").Select(Function(p) p.Attribute("ColumnName").Value & "|" & p.Attribute("DisplayName").Value & "|" & p.Attribute("InternalName").Value)))
    End Sub

    <Fact>
    Public Sub AFailedSaveKeepsTheFormOpenWithoutASuccessMessage()
        ' A folder at the configuration's path makes writing the file fail.
        Directory.CreateDirectory(sXml)
        Dim oForm = Start(sWorkbook)
        oForm.ChkListBoxSelectColumn.SetItemChecked(0, True)
        oForm.Button1.PerformClick()
        oForm.BtnOK.PerformClick()
        Assert.Single(oMessages)
        ' Only the error message; no success message follows.
        Assert.StartsWith("Error! ", oMessages(0))
        Assert.False(oForm.IsDisposed)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub CancelCloses()
        Dim oForm = Start(sWorkbook)
        ' Both cancel buttons close and dispose the form: BtnCancel1 on the column page, and
        ' BtnCancel on the mapping page after Next.
        oForm.BtnCancel1.PerformClick()
        Assert.True(oForm.IsDisposed)
        oForm = Start(sWorkbook)
        oForm.ChkListBoxSelectColumn.SetItemChecked(0, True)
        oForm.Button1.PerformClick()
        oForm.BtnCancel.PerformClick()
        Assert.True(oForm.IsDisposed)
    End Sub

End Class
