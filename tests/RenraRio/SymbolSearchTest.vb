''' <summary>
''' The search of the library's symbols, from the manager's start: V1 (modified 1 March 2026
''' 10:00, Directional valve, linked to DV-1 "Valve 4/3"), V2 (2 March 15:30, Directional valve,
''' DV-2 "Valve 4/2"), V3 (3 March, Check valve); C1 and P1 modified today.
''' </summary>
Public Class SymbolSearchTest
    Inherits RenraRioFixture

    ''' <summary>
    ''' Holds the text of the last message box that Search answered. It is reset before each click,
    ''' so a search that shows no box leaves it Nothing and an earlier message cannot reach a later
    ''' assertion.
    ''' </summary>
    Private Message As String = Nothing

    Public Sub New()
        ' Links the first model to V1 and the second to V2, so model code and description searches
        ' can reach only these two symbols.
        RunSql(DataPath & "/ComponentData.mdb", "Insert Into Models (ModelCode,Description,ComponentTypeID) Values ('DV-1','Valve 4/3',1),('DV-2','Valve 4/2',1);" &
               "Insert Into ModelSymbolLinks Values (1,'V1',1),(2,'V2',1)")
        ' Gives V1, V2 and V3 separate modification days and sets V3 apart by type, so date ranges
        ' and the type filter each pick a known subset.
        RunSql(DataPath & "/Standard/MenuData/Standard.mdb", "Update Symbols Set DateModified='2026-03-01 10:00:00',ComponentTypeID=1 Where DrawingName='V1';" &
               "Update Symbols Set DateModified='2026-03-02 15:30:00',ComponentTypeID=1 Where DrawingName='V2';" &
               "Update Symbols Set DateModified='2026-03-03 09:00:00',ComponentTypeID=2 Where DrawingName='V3'")
        ' The search criteria are all set through controls looked up by name after the window is
        ' opened and this button is clicked, so the constructor must run these two steps last.
        Open(False, "", False)
        CType(Item(UI, "ExColButtonDisplayProp"), Button).PerformClick()
    End Sub

    ''' <summary>Sets the criteria (Nothing leaves one as it is), clicks Search and gives the symbols shown; with Answered, the message box it shows is answered and kept in Message.</summary>
    Private Function Search(ByVal FirstDay As Date, ByVal LastDay As Date, Optional ByVal ComponentType As String = Nothing, Optional ByVal ModelCode As String = Nothing, Optional ByVal Description As String = Nothing, Optional ByVal Answered As Boolean = False) As String
        ' Passing Date.MinValue skips the calendar. The date range from an earlier search then
        ' stays in force unless Clear has reset it.
        If FirstDay <> Date.MinValue Then
            Dim oCalendar As MonthCalendar = Item(UI, "MonthCalendar1")
            oCalendar.SetSelectionRange(FirstDay, LastDay)
            ' SetSelectionRange does not raise DateSelected, because that event comes only from a
            ' mouse selection. It is raised by hand so the form's handler takes the new range.
            Raise(oCalendar, "DateSelected", New DateRangeEventArgs(FirstDay, LastDay))
        End If
        Dim oTypes As ComboBox = Item(UI, "cmbComponentType")
        ' FindStringExact returns -1 for a text with no exact item, so passing such a text, ""
        ' included, clears the type selection.
        If ComponentType IsNot Nothing Then oTypes.SelectedIndex = oTypes.FindStringExact(ComponentType)
        If ModelCode IsNot Nothing Then CType(Item(UI, "TxtModelCode"), TextBox).Text = ModelCode
        If Description IsNot Nothing Then CType(Item(UI, "txtModelDescription"), TextBox).Text = Description
        Message = Nothing
        ' The hook has to be in place before the click, because the message box is modal and
        ' PerformClick does not return until the box closes. The box's text is read from its
        ' private msgbox_text field.
        If Answered Then OnDialog(Sub(f)
                                      Message = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f))
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
        CType(Item(UI, "btnSearch"), Button).PerformClick()
        Return Symbols()
    End Function

    Private Sub ClickClear()
        CType(Item(UI, "btnClear"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub SymbolsAreFoundByDateComponentTypeModelCodeAndDescription()
        Assert.Equal("V2", Search(#3/2/2026#, #3/2/2026#))
        ' A one-day range finds only V2; widening it by one day also takes in V1.
        Assert.Equal("V1 V2", Search(#3/1/2026#, #3/2/2026#))
        Assert.Equal("C1 P1", Search(Today, Today, ""))
        ' The range covers all three seeded days, but the Check valve type leaves only V3.
        Assert.Equal("V3", Search(#3/1/2026#, #3/3/2026#, "Check valve"))
        ClickClear()
        ' Clear first drops the date and type criteria. The lower-case "dv-1" still finds V1, so
        ' the model code match ignores case.
        Assert.Equal("V1", Search(Date.MinValue, Nothing, ModelCode:="dv-1"))
        ClickClear()
        ' "4/2" is only part of "Valve 4/2", so the description match is by substring.
        Assert.Equal("V2", Search(Date.MinValue, Nothing, Description:="4/2"))
        ' No Clear comes before this search, so DV-9 is combined with the "4/2" description,
        ' matches nothing and brings up the no-result box.
        Assert.Equal("", Search(Date.MinValue, Nothing, ModelCode:="DV-9", Answered:=True))
        Assert.Contains("no result", Message)
        ClickClear()
        ' After Clear, both text boxes and the result list must be empty; one concatenation checks
        ' all three against "".
        Assert.Equal("", CType(Item(UI, "TxtModelCode"), TextBox).Text & CType(Item(UI, "txtModelDescription"), TextBox).Text & Symbols())
        Assert.False(CType(Item(UI, "btnSearch"), Button).Enabled)
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub MoreThan1000HitsShowTheFirst1000WithANote()
        ' The recursive query inserts X1 to X1000 with component type 2. Together with V3, which
        ' also has type 2, that makes 1000 + 1 = 1001 Check valve hits, which is the count the
        ' note must report.
        RunSql(DataPath & "/Standard/MenuData/Standard.mdb", "With Recursive N(i) As (Select 1 Union All Select i+1 From N Where i<1000) Insert Into Symbols (DrawingName,MenuID,ComponentTypeID,DisplayOrder) Select 'X'||i,2,2,i From N")
        ' The window is reopened and the button clicked again so the new rows are read.
        Open(False, "", False)
        CType(Item(UI, "ExColButtonDisplayProp"), Button).PerformClick()
        Search(Date.MinValue, Nothing, "Check valve", Answered:=True)
        Assert.Equal(1000, List.Items.Count)
        Assert.Contains("1001", Message)
        Assert.Contains("first 1000", Message)
    End Sub

    <Fact>
    Public Sub SearchResultsAreNotDeletedNorTheirFolderRenamed()
        Search(#3/2/2026#, #3/2/2026#)
        SelectSymbols("V2")
        ' Pressing Delete on a search result must neither remove it nor ask anything; menu 1 of
        ' Standard still holds all three symbols.
        Raise(List, "KeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Empty(Unanswered)
        Assert.Equal("V1 V2 V3", SymbolsInFile("Standard", 1))
        ClickClear()
        ' With no folder in view after Clear, Rename folder must not raise any dialog.
        CType(Item(UI, "tsbRenameFolder"), ToolStripButton).PerformClick()
        Assert.Empty(Unanswered)
    End Sub

End Class
