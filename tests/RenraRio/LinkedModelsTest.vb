''' <summary>
''' The models linked to the symbols, from the library manager's start: the models DV-1 (Acme)
''' and DV-2 (Bosch) are linked to V1, DV-3 to none; every symbol is a Directional valve.
''' </summary>
Public Class LinkedModelsTest
    Inherits RenraRioFixture

    ''' <summary>
    ''' Autonumbered keys on fresh tables give Acme ID 1 and Bosch ID 2. So DV-1 and DV-3 show Acme,
    ''' DV-2 shows Bosch, and only DV-1 and DV-2 get link rows for V1.
    ''' </summary>
    Public Sub New()
        RunSql(DataPath & "/ComponentData.mdb", "Insert Into Manufacturers (Manufacturer) Values ('Acme'),('Bosch');" &
               "Insert Into Models (ModelCode,Description,ManufacturerID,ComponentTypeID) Values ('DV-1','Valve 4/3',1,1),('DV-2','Valve 4/2',2,1),('DV-3','Valve 3/2',1,1);" &
               "Insert Into ModelSymbolLinks Values (1,'V1',1),(2,'V1',1)")
        ' Type ID 1 is Directional valve, the first type the fixture inserts, so every Standard
        ' symbol matches the models' type.
        RunSql(DataPath & "/Standard/MenuData/Standard.mdb", "Update Symbols Set ComponentTypeID=1")
        Open(False, "", False)
        ' The folder must be shown before SelectSymbols can find V1 to V3 in the list.
        ClickFolder("Valves")
    End Sub

    ''' <summary>
    ''' The grid is looked up on every call, so it follows the current UI after Open replaces the
    ''' window.
    ''' </summary>
    Private Function Grid() As DataGridView
        Return Item(UI, "dgvLinkedModels")
    End Function

    ''' <summary>The linked models shown, each as its cells joined by |.</summary>
    Private Function Models() As String
        ' Rows are separated by spaces and cells by "|". An empty or Nothing cell adds nothing, so
        ' a model with only a code reads "DV-9||".
        Return String.Join(" ", Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))))
    End Function

    ''' <summary>The codes of the models linked to the symbol in the database.</summary>
    Private Function LinkedInFile(ByVal Symbol As String) As String
        Using oComp As New ComponentData
            ' The codes are sorted, so order in the database does not matter; V1 starts as "DV-1
            ' DV-2".
            Return String.Join(" ", oComp.GetModelDataLinkedToSymbol(Symbol, 1).Rows.Cast(Of DataRow).Select(Function(r) r("ModelCode")).OrderBy(Function(s) s))
        End Using
    End Function

    Private Function Model() As HyDrawSystem.Properties
        ' Tests read and set model fields by name through this property set, as the editor's
        ' inputs would.
        Return CType(Item(UI, "EditModelProperties1"), EditModelProperties).oReturnModelData()
    End Function

    Private Sub SelectModel(ByVal Row As Integer)
        Grid.CurrentCell = Grid.Rows(Row).Cells(0)
        ' DoEvents lets the grid's selection handlers fill the editor before the test reads it.
        Application.DoEvents()
    End Sub

    Private Sub Click(ByVal Name As String)
        Dim oItem As ToolStripItem = Item(UI, Name)
        ' A split button's main part is clicked with PerformButtonClick; other items use
        ' PerformClick. DoEvents then lets queued work and dialog timers run.
        If TypeOf oItem Is ToolStripSplitButton Then CType(oItem, ToolStripSplitButton).PerformButtonClick() Else oItem.PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ASymbolShowsItsLinkedModelsAndTheSelectedModelsProperties()
        Assert.True(CType(Item(UI, "SplitContainerLinkedModels"), SplitContainer).Width > 300)
        SelectSymbols("V1")
        ' Models appear in link order, with manufacturer names in place of their IDs.
        Assert.Equal("DV-1|Valve 4/3|Acme DV-2|Valve 4/2|Bosch", Models)
        ' The first row is selected on showing, so its properties fill the editor.
        Assert.Equal("DV-1", Model()("ModelCode").Value)
        SelectModel(1)
        Assert.Equal("Bosch", Model()("Manufacturer").Value)
        Assert.False(CType(Item(UI, "lblResultStatus"), Label).Visible)
        SelectSymbols("V2")
        Assert.Equal("", Models)
        ' The status label shows only when the symbol has no linked models.
        Assert.True(CType(Item(UI, "lblResultStatus"), Label).Visible)
        Assert.Empty(Unanswered)
    End Sub

    <Fact>
    Public Sub AnExistingModelIsLinked()
        SelectSymbols("V2")
        ' The action is registered before the click because the dialog is modal. Its timer runs
        ' inside the dialog's message loop.
        OnDialog(Sub(f)
                     Dim oModels As DataGridView = Item(f, "DataGridViewModels")
                     ' DV-3 is the only model not yet linked to anything.
                     oModels.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("ModelCode").Value = "DV-3").Selected = True
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        Click("tsbLinkModel")
        Assert.Equal("DV-3|Valve 3/2|Acme", Models)
        Assert.Equal("DV-3", LinkedInFile("V2"))
    End Sub

    <Fact>
    Public Sub ANewModelIsCreatedAndLinked()
        SelectSymbols("V2")
        OnDialog(Sub(f)
                     ' Only the code is set, so the new row has empty description and manufacturer
                     ' cells.
                     CType(Item(f, "EditModelProperties1"), EditModelProperties).oReturnModelData()("ModelCode").Value = "DV-9"
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        Click("tsbCreateNewModelAndLink")
        Assert.Equal("DV-9||", Models)
        Assert.Equal("DV-9", LinkedInFile("V2"))
    End Sub

    <Fact>
    Public Sub ModelsImportedFromExcelAreLinked()
        SelectSymbols("V2")
        OnDialog(Sub(f)
                     CType(Item(f, "TextBoxExcelPath"), TextBox).Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stubs", "Models.xlsx")
                     CType(Item(f, "ButtonOK"), Button).PerformClick()
                 End Sub)
        Click("ImportModelDataLinkToolStripMenuItem1")
        Assert.Equal("V-100|Ball valve| V-200||", Models)
        Assert.Equal("V-100 V-200", LinkedInFile("V2"))
    End Sub

    <Fact>
    Public Sub TheSelectedLinkIsDeletedAfterAsking()
        SelectSymbols("V1")
        SelectModel(1)
        ' Cancel must keep both links. The OK answer queued next lets the second delete remove
        ' only the selected DV-2.
        Answer(DialogResult.Cancel)
        Click("tsbDeleteLink")
        Assert.Equal("DV-1 DV-2", LinkedInFile("V1"))
        Answer(DialogResult.OK)
        Click("tsbDeleteLink")
        Assert.Equal("DV-1|Valve 4/3|Acme", Models)
        Assert.Equal("DV-1", LinkedInFile("V1"))
    End Sub

    <Fact>
    Public Sub EditedModelPropertiesAreSavedOrSavedAsANewLinkedModel()
        SelectSymbols("V1")
        SelectModel(1)
        Model()("Description").Value = "Valve 4/2 open"
        Click("tbsSaveData")
        Assert.Equal("DV-1|Valve 4/3|Acme DV-2|Valve 4/2 open|Bosch", Models)
        ' The expected row carries DV-1's description and maker. So after the save, the editor
        ' holds the first row's model, and the new code makes a copy of it.
        Model()("ModelCode").Value = "DV-1B"
        Click("tbsSaveAsNewModel")
        Assert.Equal("DV-1 DV-1B DV-2", LinkedInFile("V1"))
        Assert.Contains("DV-1B|Valve 4/3|Acme", Models)
    End Sub

    <Theory>
    <InlineData("Standard")>
    <InlineData("Mine")>
    Public Sub AllLinksOfASymbolAreCopiedAndPastedOntoAnother(ByVal Library As String)
        If Library = "Mine" Then
            ' With one folder, AddLibrary adds no symbols, so V1 and V3 are inserted directly into
            ' Mine's folder 1.
            RunSql(AddLibrary(Library, False, 1, {"Valves"}), "Insert Into Symbols (DrawingName,MenuID,DisplayOrder) Values ('V1',1,1),('V3',1,2)")
            Open(False, Library, False)
            ClickFolder("Valves")
        End If
        Dim oMenu As ContextMenuStrip = Item(UI, "ContextMenuLinkedModels")
        For Each sSymbol As String In {"V1", "V3"}
            SelectSymbols(sSymbol)
            ' A right mouse-up on the grid opens its context menu, which sets which items are
            ' available.
            Raise(Grid, "MouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Dim oItem As ToolStripItem = Item(UI, If(sSymbol = "V1", "tsmCopyAllLink", "tsmPaste"))
            Assert.True(oItem.Available And oItem.Enabled)
            oItem.PerformClick()
            ' The menu is closed so the next pass opens it afresh for the other symbol.
            oMenu.Close()
        Next
        Assert.Equal("DV-1 DV-2", LinkedInFile("V3"))
        ' The last symbol shown is V3, which now lists V1's models.
        Assert.Equal("DV-1|Valve 4/3|Acme DV-2|Valve 4/2|Bosch", Models)
    End Sub

    <Fact>
    Public Sub UnsavedModelChangesAreOfferedForSavingOnClosing()
        SelectSymbols("V1")
        ' With an empty code, the Yes answer to the save prompt still leaves the window open.
        Model()("ModelCode").Value = ""
        Answer(DialogResult.Yes)
        oManager.Close()
        Assert.True(oManager.Visible)
        Model()("ModelCode").Value = "DV-1X"
        Answer(DialogResult.Yes)
        oManager.Close()
        Assert.True(oManager.IsDisposed)
        ' Clearing the field stops the fixture's Dispose from closing the disposed manager again.
        oManager = Nothing
        ' Saving with the new code replaced DV-1 in V1's links.
        Assert.Equal("DV-1X DV-2", LinkedInFile("V1"))
        Assert.Empty(Unanswered)
    End Sub

End Class
