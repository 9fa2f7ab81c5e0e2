' The forms share CUtility's settings and WinForms' one UI thread: no test runs beside another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The dialogs of HyDrawDataManger, driven as their callers do (shown, controls set, OK
''' clicked), on a base library "Base" and its child "Mine" built from the shipped schemas.
''' </summary>
Public Class FormsTest
    Implements IDisposable

    Private ReadOnly DataPath As String = Path.Combine(Path.GetTempPath(), "HyDrawForms" & Guid.NewGuid.ToString("N"))
    Private ReadOnly BaseFile As String = Path.Combine(DataPath, "Base", "MenuData", "Base.mdb")
    Private ReadOnly MineFile As String = Path.Combine(DataPath, "Mine", "MenuData", "Mine.mdb")
    ''' <summary>Component types: Valve and Pump of application 1, Motor of application 2.</summary>
    Private Valve, Pump, Motor As Integer

    Public Sub New()
        HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = DataPath
        HyDrawLibraryManager_Utility.My.MySettings.Default.SymbolLibraryPath = DataPath
        For Each LibraryFile As String In {BaseFile, MineFile}
            Directory.CreateDirectory(Path.GetDirectoryName(LibraryFile))
            HyDrawDataMangerTest.CreateDatabase("SymbolLibraryTemplate.sql", LibraryFile)
        Next
        HyDrawDataMangerTest.CreateDatabase("HyDrawGenData.sql", Path.Combine(DataPath, "HyDrawGenData.mdb"))
        HyDrawDataMangerTest.CreateDatabase("ComponentData.sql", Path.Combine(DataPath, "ComponentData.mdb"))
        Using oGen As New HyDrawGenData("", Nothing, 0)
            oGen.AddLibrary("Base", "Base.mdb", "Base", 0, 0, 0)
            oGen.AddLibrary("Mine", "Mine.mdb", "Base", 1, 0, 1)
        End Using
        Using oComp As New ComponentData("", Nothing, 0)
            Execute(oComp.oConn, "Insert Into ComponentTypes (ComponentType,ApplicationID) Values('Valve',1),('Pump',1),('Motor',2)")
            Valve = oComp.GetCompTypeIDFromCompType("Valve", 1)
            Pump = oComp.GetCompTypeIDFromCompType("Pump", 1)
            Motor = oComp.GetCompTypeIDFromCompType("Motor", 2)
            Execute(oComp.oConn, "Insert Into Properties (InternalName,DisplayName,SortOrder,ComponentTypeID) Values('Weight','Weight',2,?),('Flow','Rated flow',3,?)", Valve, Valve)
        End Using
        Dim oResManager As New VestLocalization.ResManager
        FNewUserMenuItem.SetResourceManager(oResManager)
        FEditUserMenuItem.SetResourceManager(oResManager)
        SelectComponentType.SetResourceManager(oResManager)
        EditSymbolProperties.SetResourceManager(oResManager)
        EditComponentType.SetResourceManager(oResManager)
        ImportSymbol.SetResourceManager(oResManager)
        AddSymbolDataLink.SetResourceManager(oResManager)
        fAddNewModelProperties.SetResourceManager(oResManager)
        ImportfromExcel.SetResourceManager(oResManager)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            oForm.Dispose()
        Next
        Directory.Delete(DataPath, True)
    End Sub

    Private Shared Sub Execute(ByVal oConn As OleDbConnection, ByVal Sql As String, ByVal ParamArray Values() As Object)
        Dim oCmd As New OleDbCommand(Sql, oConn)
        For Each Value As Object In Values
            oCmd.Parameters.Add(New OleDbParameter("?", Value))
        Next
        oCmd.ExecuteNonQuery()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal oForm As Control, ByVal Name As String) As T
        Return CType(oForm.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Shows the form as its caller would (its Load runs) without blocking.</summary>
    Private Shared Function Shown(Of T As Form)(ByVal oForm As T) As T
        oForm.Show()
        Application.DoEvents()
        Return oForm
    End Function

    Private Shared Function ClickOK(ByVal oForm As Form) As DialogResult
        Find(Of Button)(oForm, "ButtonOK").PerformClick()
        Return oForm.DialogResult
    End Function

    <Fact>
    Public Sub NewFoldersGoUnderTheirParentAndAreRenamed()
        Dim oNew As FNewUserMenuItem = Shown(New FNewUserMenuItem With {.LibraryName = "Mine"})
        oNew.TextBoxNodeName.Text = " Valves "
        Assert.Equal(DialogResult.OK, ClickOK(oNew))
        Dim oChild As FNewUserMenuItem = Shown(New FNewUserMenuItem With {.ParentNodeID = oNew.NodeID, .LibraryName = "Mine"})
        oChild.TextBoxNodeName.Text = "Check"
        Assert.Equal(DialogResult.OK, ClickOK(oChild))
        Dim oEdit As FEditUserMenuItem = Shown(New FEditUserMenuItem("Check") With {.NodeID = oChild.NodeID, .ParentNodeID = oNew.NodeID, .LibraryName = "Mine"})
        Assert.Equal("Check", oEdit.TextBoxName.Text)
        oEdit.TextBoxName.Text = "Check valves"
        Assert.Equal(DialogResult.OK, ClickOK(oEdit))
        Using oLib As New LibrariesData(MineFile)
            Dim oRows As DataRow() = oLib.GetMenuItems().Select()
            Assert.Equal({"Valves|0", "Check valves|" & oNew.NodeID}, oRows.Select(Function(r) r("MenuName") & "|" & r("ParentMenuID")))
            Assert.Equal(oChild.NodeID, CInt(oRows(1)("MenuID")))
        End Using
    End Sub

    <Fact>
    Public Sub SelectComponentTypeListsTheTypesOfTheApplication()
        Dim oSelect As SelectComponentType = Shown(New SelectComponentType(1, False, False))
        Dim oList As ListBox = Find(Of ListBox)(oSelect, "ListBoxComponentType")
        Assert.Equal({"Pump", "Valve"}, oList.Items.Cast(Of String))
        oList.SelectedItem = "Valve"
        Assert.Equal(DialogResult.OK, ClickOK(oSelect))
        Assert.Equal("Valve", oSelect.SelectedItem)
    End Sub

    <Fact>
    Public Sub TheComponentTypeOfASymbolOrOfAFoldersSymbolsIsSet()
        Using oLib As New LibrariesData(MineFile)
            oLib.AddNewSymbolData("S1", 7, "", 1, Valve, False, Now, Now, 0)
            oLib.AddNewSymbolData("S2", 7, "", 1, Valve, False, Now, Now, 1)
            oLib.AddNewSymbolData("S3", 8, "", 1, Valve, False, Now, Now, 0)
        End Using
        Dim oSymbol As EditSymbolProperties = Shown(New EditSymbolProperties("S1", MineFile, 2, False))
        Dim oCombo As ComboBox = Find(Of ComboBox)(oSymbol, "ComboComponentType")
        Assert.Equal("Valve", oCombo.Text)
        oCombo.SelectedIndex = oCombo.FindStringExact("Pump")
        ClickOK(oSymbol)
        Dim oFolder As EditComponentType = Shown(New EditComponentType(7, MineFile, True))
        Assert.Equal("Edit sub system type", oFolder.Text)
        oCombo = Find(Of ComboBox)(oFolder, "ComboComponentType")
        Assert.Equal("Pump", oCombo.Text)
        oCombo.SelectedIndex = oCombo.FindStringExact("Valve")
        ClickOK(oFolder)
        Using oLib As New LibrariesData(MineFile)
            Dim oTypes = oLib.GetAllSymbols().Select().Select(Function(r) r("DrawingName") & ":" & r("ComponentTypeID"))
            Assert.Equal({"S1:" & Valve, "S2:" & Valve, "S3:" & Valve}, oTypes)
        End Using
    End Sub

    <Fact>
    Public Sub ImportSymbolOffersTheParentsSymbolsNotYetInTheLibrary()
        Using oLib As New LibrariesData(BaseFile)
            For Each DrawingName As String In {"S1", "S2", "S3"}
                oLib.AddNewSymbolData(DrawingName, 1, "", 1, Valve, False, Now, Now, 0)
            Next
        End Using
        Dim oExisting As New Collection From {"s1"}
        Dim oImport As ImportSymbol = Shown(New ImportSymbol("Base", oExisting))
        Dim oList As CheckedListBox = Find(Of CheckedListBox)(oImport, "CheckedListBoxSymbols")
        Assert.Equal({"S2", "S3"}, oList.Items.Cast(Of String))
        oList.SetItemChecked(1, True)
        Assert.Equal(DialogResult.OK, ClickOK(oImport))
        Assert.Equal({"S3"}, oImport.SelectedSymbols.Cast(Of String))
    End Sub

    <Fact>
    Public Sub ExistingModelsOfTheSymbolsTypeAreLinked()
        Dim Linked, Free, Other As Integer
        Using oComp As New ComponentData("", Nothing, 0)
            Linked = oComp.AddNewModel(Valve, "V-1", "Linked valve", "Acme")
            Free = oComp.AddNewModel(Valve, "V-2", "Free valve", "Acme")
            Other = oComp.AddNewModel(Pump, "P-1", "Pump", "")
            oComp.LinkComponentToSymbol("S1", Linked, 1)
        End Using
        Dim oLink As AddSymbolDataLink = Shown(New AddSymbolDataLink("Hydraulic", "Base", "Valve", "C:\Base\Symbols\gif\S1.gif", False))
        Dim oGrid As DataGridView = Find(Of DataGridView)(oLink, "DataGridViewModels")
        Assert.Equal({"V-2"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("ModelCode").Value.ToString))
        oGrid.Rows(0).Selected = True
        Assert.Equal(DialogResult.OK, ClickOK(oLink))
        Using oComp As New ComponentData("", Nothing, 0)
            Assert.Equal({Linked, Free}, oComp.GetModelDataLinkedToSymbol("S1", 1).Select().Select(Function(r) CInt(r("ModelCodeID"))))
        End Using
    End Sub

    <Fact>
    Public Sub ANewModelOfTheComponentTypeIsCreatedWithItsProperties()
        Dim oNew As fAddNewModelProperties = Shown(New fAddNewModelProperties(1, "Valve", False))
        Dim oModel As HyDrawSystem.Properties = Find(Of EditModelProperties)(oNew, "EditModelProperties1").oReturnModelData()
        Assert.Equal({"ModelCode", "Description", "Manufacturer", "ProductionTestTime", "Weight", "Flow"}, Enumerable.Range(0, oModel.PropertyCount).Select(Function(i) oModel(i).InternalName))
        oModel("ModelCode").Value = "V-9"
        oModel("Weight").Value = "2.5"
        Assert.Equal(DialogResult.OK, ClickOK(oNew))
        Using oComp As New ComponentData("", Nothing, 0)
            Assert.Equal(oNew.NewModelID, oComp.getModelCodeIDbyModelCode("V-9"))
            Assert.Equal(oNew.NewModelID, CInt(oComp.GetModelsByComponentType(Valve).Rows(0)("ModelCodeID")))
            Assert.Equal("2.5", oComp.GetModelPropertyValues("V-9").Select("InternalName='Weight'")(0)("PropertyValue"))
        End Using
    End Sub

    <Fact>
    Public Sub EditedModelPropertiesAreSavedOrSavedAsANewModel()
        Dim ModelCodeID As Integer
        Using oComp As New ComponentData("", Nothing, 0)
            ModelCodeID = oComp.AddNewModel(Valve, "V-1", "Valve", "Acme", New Dictionary(Of String, String) From {{"Weight", "1"}})
            oComp.AddNewModel(Valve, "V-2", "Other valve", "")
        End Using
        Dim oHost As Form = Shown(New Form)
        Dim oEdit As New EditModelProperties
        oHost.Controls.Add(oEdit)
        oEdit.ShowModelProperties("V-1")
        Dim oModel As HyDrawSystem.Properties = oEdit.oReturnModelData()
        Assert.Equal({"V-1", "Valve", "Acme", "", "1", ""}, Enumerable.Range(0, oModel.PropertyCount).Select(Function(i) oModel(i).Value))
        Assert.False(oEdit.IsAnyChange)
        oModel("Manufacturer").Value = "Bosch"
        oModel("Flow").Value = "40"
        Assert.True(oEdit.IsAnyChange)
        Assert.True(oEdit.SaveModel(ModelCodeID, False))
        Assert.False(oEdit.IsAnyChange)
        ' An empty code, or one that another model has, is refused.
        For Each ModelCode As String In {"", "V-2"}
            oModel("ModelCode").Value = ModelCode
            Assert.False(oEdit.SaveModel(ModelCodeID, False))
        Next
        oModel("ModelCode").Value = "V-3"
        Dim NewModelID As Integer
        Assert.True(oEdit.SaveAsNewModel(NewModelID))
        Using oComp As New ComponentData("", Nothing, 0)
            Dim oModels As DataTable = oComp.GetModelsByComponentType(Valve)
            Assert.Equal({"V-1|Bosch", "V-2|", "V-3|Bosch"}, oModels.Select().Select(Function(r) r("ModelCode") & "|" & r("Manufacturer")))
            Assert.Equal(NewModelID, oComp.getModelCodeIDbyModelCode("V-3"))
            Assert.Equal("40", oComp.GetModelPropertyValues(NewModelID).Select("InternalName='Flow'")(0)("PropertyValue"))
            Assert.Equal("40", oComp.GetModelPropertyValues(ModelCodeID).Select("InternalName='Flow'")(0)("PropertyValue"))
        End Using
        oEdit.Clear()
        Assert.Null(oEdit.oReturnModelData())
    End Sub

    <Fact>
    Public Sub ModelsAreCreatedFromTheRowsOfAnExcelSheetWithNewCodes()
        Using oComp As New ComponentData("", Nothing, 0)
            oComp.AddNewModel(Valve, "V-100", "Old", "")
        End Using
        Dim oImport As ImportfromExcel = Shown(New ImportfromExcel(1, "Valve", True, True))
        Find(Of TextBox)(oImport, "TextBoxExcelPath").Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stubs", "Models.xlsx")
        Assert.Equal(2, Find(Of ComboBox)(oImport, "ComboSheet").Items.Count)
        Assert.Equal(DialogResult.OK, ClickOK(oImport))
        Using oComp As New ComponentData("", Nothing, 0)
            Assert.Equal({oComp.getModelCodeIDbyModelCode("V-200")}, oImport.NewModelCodeIDArray())
            Assert.Equal({"V-100|Old", "V-200|"}, oComp.GetModelsByComponentType(Valve).Select().Select(Function(r) r("ModelCode") & "|" & r("Description")))
            Assert.Equal("2", oComp.GetModelPropertyValues("V-200").Select("InternalName='Weight'")(0)("PropertyValue"))
        End Using
    End Sub

End Class
