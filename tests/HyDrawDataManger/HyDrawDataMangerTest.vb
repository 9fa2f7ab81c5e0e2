''' <summary>
''' The rules of the data library, on databases built from the shipped schemas in a temporary
''' folder that CUtility's DataPath and SymbolLibraryPath point at.
''' </summary>
Public Class HyDrawDataMangerTest
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own folder
    ''' under the temp path, with freshly created databases, and Dispose removes that folder
    ''' afterwards.
    ''' </summary>
    Private ReadOnly DataPath As String = Path.Combine(Path.GetTempPath(), "HyDrawData" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The symbol library made from the template schema; the folder and symbol tests open it
    ''' directly with LibrariesData.
    ''' </summary>
    Private ReadOnly LibraryFile As String = Path.Combine(DataPath, "Lib.mdb")

    ''' <summary>Makes a database from a schema of the HyDrawDataManger folder with the sqlite3 CLI.</summary>
    Public Shared Sub CreateDatabase(ByVal Schema As String, ByVal DatabaseFile As String)
        ' Climbs from the test binaries' folder through its parents until one holds
        ' HyDrawDataManger/<Schema>.
        Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(Folder, "HyDrawDataManger", Schema))
            ' The trailing '/' is trimmed because GetDirectoryName of a path ending in a separator
            ' returns that same folder, so the loop would never climb.
            Folder = Path.GetDirectoryName(Folder.TrimEnd("/"c))
        Loop
        ' sqlite3 gets the database file and a ".read" dot-command as separate quoted arguments,
        ' so it runs the schema script against that file. UseShellExecute False starts the
        ' executable directly.
        Dim oInfo As New ProcessStartInfo("sqlite3", """" & DatabaseFile & """ "".read '" & Path.Combine(Folder, "HyDrawDataManger", Schema) & "'""") With {.UseShellExecute = False}
        ' Waiting for exit makes sure each database file exists before the next step or a test
        ' opens it.
        Process.Start(oInfo).WaitForExit()
    End Sub

    Public Sub New()
        Directory.CreateDirectory(DataPath)
        ' These settings are set before any data class is built, because the tests create
        ' HyDrawGenData and ComponentData with no file path and expect them to find the databases
        ' in this folder.
        HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = DataPath
        HyDrawLibraryManager_Utility.My.MySettings.Default.SymbolLibraryPath = DataPath
        CreateDatabase("HyDrawGenData.sql", Path.Combine(DataPath, "HyDrawGenData.mdb"))
        CreateDatabase("ComponentData.sql", Path.Combine(DataPath, "ComponentData.mdb"))
        CreateDatabase("SymbolLibraryTemplate.sql", LibraryFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(DataPath, True)
    End Sub

    <Fact>
    Public Sub TheCatalogueKeepsOneDefaultLibraryAndUniqueNames()
        Using oGen As New HyDrawGenData("", Nothing, 0)
            ' "Mine" names "Base" as its base library, which CLibraryList resolves back to a name
            ' below.
            Assert.True(oGen.AddLibrary("Base", "Base.mdb", "Base", 0, 0, 0))
            Assert.True(oGen.AddLibrary("Mine", "Mine.mdb", "Base", 1, 0, 1))
            ' The name check ignores case, so "MINE" finds "Mine".
            Assert.True(oGen.isLibraryExist("MINE"))
            ' Since the name check ignores case, "mine" counts as a duplicate of "Mine" and is
            ' refused.
            Assert.False(oGen.AddLibrary("mine", "mine.mdb", "mine", 1, 0, 0))
            ' Neither AddLibrary call made a default, so the getter returns an empty string.
            Assert.Equal("", oGen.GetDefaultLibrary())
            ' The switch as the library combo makes it: the old default off, the new one on.
            For Each LibraryName As String In {"Base", "Mine"}
                ' On the first pass this clears the default of an empty name, because there is
                ' none yet. On the second pass it clears "Base" before "Mine" is set, so only one
                ' library is ever the default.
                oGen.SetDefaultLibrary(oGen.GetDefaultLibrary(), 0)
                oGen.SetDefaultLibrary(LibraryName, 1)
                Assert.Equal(LibraryName, oGen.GetDefaultLibrary())
            Next
            ' Application ID 1 survives the round trip through its name.
            Assert.Equal(1, oGen.GetApplicationID(oGen.GetApplicationName(1)))
        End Using
        ' The list is read from the catalogue after oGen is disposed, and it sees both libraries
        ' added above.
        Dim oList As New CLibraryList
        Assert.Equal(2, oList.GetCount)
        Assert.True(oList.IsUserDataByInternalName("Mine"))
        Assert.Equal("Base", oList.GetNameByLibraryID(oList.BasLibraryIDByInternalName("Mine")))
        ' An unknown name gives 0, not an error.
        Assert.Equal(0, oList.GetLibraryIDByName("None"))
        Assert.Equal(DataPath & "\Mine\MenuData\Mine.mdb", oList.GetDatatPathByLibraryID(oList.GetLibraryIDByName("Mine")))
    End Sub

    <Fact>
    Public Sub FoldersSwapOrderMoveAndGoWithTheirSymbolsAndFiles()
        Using oLib As New LibrariesData(LibraryFile, String.Empty, Nothing, 0)
            ' All three folders are created at the top level (parent 0), and each call returns the
            ' new folder's ID.
            Dim A As Integer = oLib.AddMenuItem("A", 0), B As Integer = oLib.AddMenuItem("B", 0), C As Integer = oLib.AddMenuItem("C", 0)
            Assert.True(oLib.ChangeNodeOrder(C, B))
            ' After the reorder and the move, the listing reads C, B, A, and A (row 2) now has C
            ' as its parent.
            Assert.True(oLib.ChangeParentFolder(C, A))
            Dim oRows As DataRowCollection = oLib.GetMenuItems().Rows
            Assert.Equal({"C", "B", "A"}, oRows.Cast(Of DataRow).Select(Function(r) r("MenuName").ToString))
            Assert.Equal(C, CInt(oRows(2)("ParentMenuID")))
            ' A symbol of B with its files in the library's Symbols folder.
            Dim SymbolsFolder As String = Path.Combine(DataPath, "Symbols")
            ' S1 goes into folder B and S2 into folder C. The symbol type "Hyd" also names a
            ' subfolder in SymbolFilePath.
            oLib.AddNewSymbolData("S1", B, "Hyd", 1, 0, False, Now, Now, 0)
            oLib.AddNewSymbolData("S2", C, "Hyd", 1, 0, False, Now, Now, 0)
            Dim Gif As String = LibrariesData.SymbolFilePath(SymbolsFolder, "Hyd", "S1", "gif")
            ' Backslashes in the built path are turned into slashes so GetDirectoryName can split
            ' it where '/' is the separator.
            Directory.CreateDirectory(Path.GetDirectoryName(Gif.Replace("\"c, "/"c)))
            File.WriteAllText(Gif, "")
            Dim oGen As New HyDrawGenData
            ' The library "Lib" is registered in the catalogue and S1 is linked to a model, so the
            ' delete has a catalogue entry and a model link to clear.
            oGen.AddLibrary("Lib", "Lib.mdb", "Lib", 1, 0, 0)
            Dim oComp As New ComponentData
            oComp.LinkComponentToSymbol("S1", oComp.AddNewModel(0, "P-10", "", ""), 1)
            ' Deleting folder B removes its symbol S1 together with S1's .gif file and S1's model
            ' links, while S2 in folder C stays.
            Assert.True(oLib.DeleteFolderAndSymbol(B, SymbolsFolder, "Lib"))
            Assert.False(File.Exists(Gif))
            Assert.Equal(0, oComp.GetModelDataLinkedToSymbol("S1", 1).Rows.Count)
            oComp.Dispose() : oGen.Dispose()
            Assert.Equal(0, oLib.GetCountByDrawingName("S1"))
            Assert.Equal(1, oLib.GetCountByDrawingName("S2"))
            ' A (empty, in C) is unused; C is once its symbol S2 goes.
            oLib.DeleteUnusedMenuItem()
            Assert.Equal("C", oLib.GetMenuItems().Rows.Cast(Of DataRow).Single()("MenuName"))
            Dim oKeep As New DataTable
            oKeep.Columns.Add("DrawingName")
            ' A keep-table with a DrawingName column but no rows deletes every symbol name. That
            ' leaves C empty, so the next cleanup removes it.
            oLib.DeleteSymbolNamesExcept(oKeep)
            oLib.DeleteUnusedMenuItem()
            Assert.Equal(0, oLib.GetMenuItems().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ModelsLinkToSymbolsByDrawingNameAndUnlink()
        Using oComp As New ComponentData("", Nothing, 0)
            ' AddNewModel returns the new model's ID. The dictionary keys are property internal
            ' names.
            Dim Pump As Integer = oComp.AddNewModel(0, "P-10", "Gear pump", "Acme", New Dictionary(Of String, String) From {{"ProductionTestTime", "90"}})
            Dim Valve As Integer = oComp.AddNewModel(0, "V-20", "Valve", "Other")
            Assert.Equal(Pump, oComp.getModelCodeIDbyModelCode("P-10"))
            ' Each model property comes back as a row carrying its InternalName and PropertyValue.
            Assert.Equal("90", oComp.GetModelPropertyValues("P-10").Select("InternalName='ProductionTestTime'")(0)("PropertyValue"))
            ' An unknown property gives an empty display name rather than an error.
            Assert.Equal("", oComp.GetPropertyDisplayname("NoSuchProperty"))
            ' A symbol is named by its .gif path in the linked-model grid, by its bare name elsewhere.
            Assert.True(oComp.LinkComponentToSymbol("C:\Lib\Symbols\gif\S1.gif", Pump, 1))
            ' Linking the bare name after the .gif path still returns True but adds no second row:
            ' S1 ends up with just the two models Pump and Valve.
            Assert.True(oComp.LinkComponentToSymbol("S1", Pump, 1))
            oComp.LinkComponentToSymbol("S1", Valve, 1)
            ' Links are kept per application, so the S2 link in application 2 is not touched by
            ' the S1 unlinks below.
            oComp.LinkComponentToSymbol("S2", Pump, 2)
            Dim oLinked As DataTable = oComp.GetModelDataLinkedToSymbol("S1", 1)
            ' Column 0 of the linked-model table is the model ID, in the order the models were
            ' linked.
            Assert.Equal({Pump, Valve}, oLinked.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
            Assert.Equal("Acme", oLinked.Rows(0)("Manufacturer"))
            Assert.Equal("S1", oComp.GetSymbolsLinkedToManufacturer("Acme", 1).Rows(0)("DrawingName"))
            Assert.True(oComp.DeleteModelCodeSymbolLink(Pump, "S1", 1))
            Assert.Equal(1, oComp.GetModelDataLinkedToSymbol("S1", 1).Rows.Count)
            ' This overload has no model argument and removes every remaining link of S1 in
            ' application 1.
            Assert.True(oComp.DeleteModelCodeSymbolLink("S1", 1))
            Assert.Equal(0, oComp.GetModelDataLinkedToSymbol("S1", 1).Rows.Count)
            Assert.Equal(1, oComp.GetModelDataLinkedToSymbol("S2", 2).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SearchCountsTheWholeEndDayAndFiltersByTypeAndModels()
        Dim Day As New Date(2024, 3, 10)
        Using oLib As New LibrariesData(LibraryFile, String.Empty, Nothing, 0), oComp As New ComponentData("", Nothing, 0)
            ' With Day at midnight, the last dates are 01:00, 23:30 and 00:01 of the next day, and
            ' the component types are 0, 5 and 5.
            oLib.AddNewSymbolData("Early", 1, "", 1, 0, False, Day, Day.AddHours(1), 0)
            oLib.AddNewSymbolData("Late", 1, "", 1, 5, False, Day, Day.AddHours(23.5), 1)
            oLib.AddNewSymbolData("Next", 1, "", 1, 5, False, Day, Day.AddDays(1).AddMinutes(1), 2)
            ' A search from Day to Day covers the whole end day up to midnight, so Early and Late
            ' match but Next does not.
            Assert.Equal(2, oLib.SearchForSymbols(Day, Day, -1, Nothing).Rows.Count)
            ' Date.MinValue for both bounds turns the date filter off, so all three symbols are
            ' found.
            Assert.Equal(3, oLib.SearchForSymbols(Date.MinValue, Date.MinValue, -1, Nothing).Rows.Count)
            ' Type 5 within Day leaves only Late.
            Assert.Equal(1, oLib.SearchForSymbols(Day, Day, 5, Nothing).Rows.Count)
            ' Models: only the symbols linked to a model matching the code or description.
            Dim Pump As Integer = oComp.AddNewModel(5, "P-10", "Gear pump", "")
            oComp.LinkComponentToSymbol("Next", Pump, 1)
            ' "gear" matches the description "Gear pump" as a part of the text and regardless of
            ' case.
            Dim oModels As DataTable = oComp.GetSymbolsLinkedToModelCode("", "gear", -1, 1)
            Assert.Equal({"Next"}, oLib.SearchForSymbols(Date.MinValue, Date.MinValue, -1, oModels).Rows.Cast(Of DataRow).Select(Function(r) r("DrawingName").ToString))
            ' Asking for type 4 finds nothing, because P-10 was added with type 5.
            Assert.Equal(0, oComp.GetSymbolsLinkedToModelCode("P-10", "", 4, 1).Rows.Count)
            ' A model table with no rows yields no symbols, not all of them.
            Assert.Equal(0, oLib.SearchForSymbols(Date.MinValue, Date.MinValue, -1, oComp.GetSymbolsLinkedToModelCode("X", "", -1, 1)).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ComponentTypeNamesAreThoseTheSymbolsUse()
        Using oLib As New LibrariesData(LibraryFile, String.Empty, Nothing, 0), oComp As New ComponentData("", Nothing, 0)
            For Each TypeName As String In {"Pump", "Valve", "Motor"}
                ' The types are inserted through the component database's open OLE DB connection
                ' with a positional "?" parameter, and all of them get application 1.
                Dim oCmd As New OleDbCommand("Insert Into ComponentTypes (ComponentType,ApplicationID) Values(?,1)", oComp.oConn)
                oCmd.Parameters.Add(New OleDbParameter("?", TypeName))
                oCmd.ExecuteNonQuery()
            Next
            Dim Valve As Integer = oComp.GetCompTypeIDFromCompType("Valve", 1)
            Assert.Equal("Valve", oComp.GetCompTypeFromCompTypeID(Valve))
            oLib.AddNewSymbolData("S1", 1, "", 1, Valve, False, Now, Now, 0)
            oLib.AddNewSymbolData("S2", 1, "", 1, 0, False, Now, Now, 1)
            ' S2 starts with type 0 and is then given the ID of Pump.
            Assert.True(oLib.UpdateSymbolComponentType("S2", oComp.GetCompTypeIDFromCompType("Pump", 1)))
            ' Only the type IDs the symbols use are named: Motor, which no symbol uses, is left
            ' out.
            Dim oNames As DataTable = oComp.GetComponentTypeNames(oLib.GetComponentTypeIDsUsed())
            Assert.Equal({"Pump", "Valve"}, oNames.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
        End Using
    End Sub

End Class
