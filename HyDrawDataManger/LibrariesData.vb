''' <summary>
''' One symbol library file (SymbolLibraryPath\lib\MenuData\lib.mdb, made from
''' Templates\SymbolLibraryTemplate.mdb): its folders (menu items) and its symbols.
''' </summary>
Public Class LibrariesData
    Inherits CDataManger

    Private Const SymbolSelect As String = "Select DrawingName,MenuID,Path,ApplicationID,ComponentTypeID,IsStackable,DateCreated,DateModified,DisplayOrder,DateUpdated,ModifiedBy From Symbols"

    ''' <param name="DatabasePath">Full path of the library file</param>
    ''' <param name="SQLDatabaseName">The library's database in SQL-library mode; empty for the one named as the library file</param>
    Public Sub New(Optional ByVal DatabasePath As String = "", Optional ByVal SQLDatabaseName As String = "", Optional ByVal HydrawUtility As Object = Nothing, Optional ByVal showMsg As Short = 0)
        If SQLDatabaseName = String.Empty Then SQLDatabaseName = Path.GetFileNameWithoutExtension(DatabasePath.Replace("\"c, Path.DirectorySeparatorChar))
        OpenConnection(DatabasePath, SQLDatabaseName, HydrawUtility)
    End Sub

    ''' <summary>
    ''' The file of a symbol: SymbolsFolder\Path\&lt;gif|dwg|vss&gt;\DrawingName.&lt;ext&gt;, where
    ''' SymbolsFolder is the library's Symbols folder and Path the symbol's Path column.
    ''' </summary>
    Public Shared Function SymbolFilePath(ByVal SymbolsFolder As String, ByVal SymbolPath As String, ByVal DrawingName As String, ByVal Extension As String) As String
        If SymbolPath <> String.Empty Then SymbolsFolder &= "\" & SymbolPath
        Return SymbolsFolder & "\" & Extension & "\" & DrawingName & "." & Extension
    End Function

#Region " Folders "
    ''' <summary>The folders (MenuID, MenuName, ParentMenuID, SortOrder), by parent and order.</summary>
    Public Function GetMenuItems() As DataTable
        Return FillDataTable("Select MenuID,MenuName,ParentMenuID,SortOrder From MenuItems Order By ParentMenuID,SortOrder,MenuID", "MenuItems")
    End Function

    ''' <summary>Adds a folder after its siblings (ParentID 0 = at the root). Returns its ID.</summary>
    Public Function AddMenuItem(ByVal MenuName As String, ByVal ParentID As Integer) As Integer
        Dim SortOrder As Integer = CInt(GetScalar("Select Max(SortOrder) From MenuItems Where ParentMenuID=?", ParentID)) + 1
        If Not TransactedCommandExicuteNonQuery("Insert Into MenuItems (MenuName,ParentMenuID,SortOrder) Values(?,?,?)", MenuName, ParentID, SortOrder) Then Return 0
        Return CInt(GetScalar("Select Max(MenuID) From MenuItems"))
    End Function

    Public Function RenameMenuItem(ByVal FolderID As Integer, ByVal MenuName As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Update MenuItems Set MenuName=? Where MenuID=?", MenuName, FolderID)
    End Function

    Public Function GetMenuSortOrder(ByVal FolderID As Integer) As Integer
        Return CInt(GetScalar("Select SortOrder From MenuItems Where MenuID=?", FolderID))
    End Function

    Public Function UpdateMenuSortOrder(ByVal FolderID As Integer, ByVal SortOrder As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update MenuItems Set SortOrder=? Where MenuID=?", SortOrder, FolderID)
    End Function

    ''' <summary>Puts a folder under another one (0 = at the root).</summary>
    Public Function ChangeParentFolder(ByVal ParentID As Integer, ByVal FolderID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update MenuItems Set ParentMenuID=? Where MenuID=?", ParentID, FolderID)
    End Function

    ''' <summary>Swaps the sort order of two sibling folders.</summary>
    Public Function ChangeNodeOrder(ByVal FolderID As Integer, ByVal OtherFolderID As Integer) As Boolean
        Dim SortOrder As Integer = GetMenuSortOrder(FolderID)
        Return UpdateMenuSortOrder(FolderID, GetMenuSortOrder(OtherFolderID)) And UpdateMenuSortOrder(OtherFolderID, SortOrder)
    End Function

    ''' <summary>
    ''' Deletes a folder and its symbols (not its subfolders), with the symbols' model links in
    ''' the library LibraryName. Their files under LibraryPath (the library's Symbols folder) go
    ''' too, unless the library has a parent library, whose files it shares.
    ''' </summary>
    Public Function DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal LibraryPath As String, ByVal LibraryName As String) As Boolean
        Dim oLibraries As New CLibraryList
        Dim LibraryID As Integer = oLibraries.GetLibraryIDByName(LibraryName)
        Dim bOwnsFiles As Boolean = oLibraries.BasLibraryIDByInternalName(LibraryName) = 0
        Dim oComponentData As New ComponentData
        For Each oRow As DataRow In GetSymbolListForNodeID(FolderID).Rows
            oComponentData.DeleteModelCodeSymbolLink(oRow("DrawingName").ToString, LibraryID)
            If bOwnsFiles Then
                For Each Extension As String In {"gif", "dwg", "vss"}
                    Dim FileName As String = SymbolFilePath(LibraryPath, oRow("Path").ToString, oRow("DrawingName").ToString, Extension)
                    If File.Exists(FileName) Then File.Delete(FileName)
                Next
            End If
        Next
        oComponentData.Dispose()
        Return TransactedCommandExicuteNonQuery("Delete From Symbols Where MenuID=?", FolderID) And
               TransactedCommandExicuteNonQuery("Delete From MenuItems Where MenuID=?", FolderID)
    End Function

    ''' <summary>Deletes the folders that hold no symbols and no folders, until none is left.</summary>
    Public Sub DeleteUnusedMenuItem()
        Do While CInt(GetScalar("Select Count(*) From MenuItems Where MenuID Not In (Select MenuID From Symbols) And MenuID Not In (Select ParentMenuID From MenuItems)")) > 0
            TransactedCommandExicuteNonQuery("Delete From MenuItems Where MenuID Not In (Select MenuID From Symbols) And MenuID Not In (Select ParentMenuID From MenuItems)")
        Loop
    End Sub

    ''' <summary>Sets the component type of all the symbols of a folder.</summary>
    Public Function UpdateFolderComponentType(ByVal FolderID As Integer, ByVal ComponentTypeID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Symbols Set ComponentTypeID=? Where MenuID=?", ComponentTypeID, FolderID)
    End Function
#End Region

#Region " Symbols "
    ''' <summary>All the symbols of the library, by folder and display order.</summary>
    Public Function GetAllSymbols() As DataTable
        Return FillDataTable(SymbolSelect & " Order By MenuID,DisplayOrder,DrawingName", "Symbols")
    End Function

    ''' <summary>The symbols of a folder, by display order.</summary>
    Public Function GetSymbolListForNodeID(ByVal FolderID As Integer) As DataTable
        Return FillDataTable(SymbolSelect & " Where MenuID=? Order By DisplayOrder,DrawingName", "Symbols", FolderID)
    End Function

    ''' <summary>A symbol's row, given by drawing name or by the path of one of its files.</summary>
    Public Function GetSymbolDetailsByDrawingName(ByVal DrawingName As String) As DataTable
        Return FillDataTable(SymbolSelect & " Where DrawingName=?", "Symbols", GetDrawingName(DrawingName))
    End Function

    Public Function GetCountByDrawingName(ByVal DrawingName As String) As Integer
        Return CInt(GetScalar("Select Count(*) From Symbols Where DrawingName=?", DrawingName))
    End Function

    ''' <summary>The rows of the symbols named in a collection of drawing names.</summary>
    Public Function FetchDataTablebyDrawingNames(ByVal DrawingNames As Collection) As DataTable
        Dim oTable As DataTable = FillDataTable(SymbolSelect & " Where 1=0", "Symbols")
        For Each DrawingName As String In DrawingNames
            oTable.Merge(GetSymbolDetailsByDrawingName(DrawingName))
        Next
        Return oTable
    End Function

    Public Function AddNewSymbolData(ByVal DrawingName As String, ByVal FolderID As Integer, ByVal SymbolPath As String, ByVal ApplicationID As Integer, ByVal ComponentTypeID As Integer, ByVal IsStackable As Boolean,
                                     ByVal DateCreated As Date, ByVal DateModified As Date, ByVal DisplayOrder As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Insert Into Symbols (DrawingName,MenuID,Path,ApplicationID,ComponentTypeID,IsStackable,DateCreated,DateModified,DisplayOrder) Values(?,?,?,?,?,?,?,?,?)",
                                                DrawingName, FolderID, SymbolPath, ApplicationID, ComponentTypeID, IsStackable, DateCreated, DateModified, DisplayOrder)
    End Function

    ''' <summary>As AddNewSymbolData, with the date of the update and who made it.</summary>
    Public Function AddNewSymbolDataNew(ByVal DrawingName As String, ByVal FolderID As Integer, ByVal SymbolPath As String, ByVal ApplicationID As Integer, ByVal ComponentTypeID As Integer, ByVal IsStackable As Boolean,
                                        ByVal DateCreated As Date, ByVal DateModified As Date, ByVal DisplayOrder As Integer, ByVal DateUpdated As Date, ByVal ModifiedBy As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Insert Into Symbols (DrawingName,MenuID,Path,ApplicationID,ComponentTypeID,IsStackable,DateCreated,DateModified,DisplayOrder,DateUpdated,ModifiedBy) Values(?,?,?,?,?,?,?,?,?,?,?)",
                                                DrawingName, FolderID, SymbolPath, ApplicationID, ComponentTypeID, IsStackable, DateCreated, DateModified, DisplayOrder, DateUpdated, ModifiedBy)
    End Function

    ''' <summary>Adds the columns that libraries made before them lack (DateUpdated, ModifiedBy).</summary>
    Public Sub CheckMissingColumnAndInsertNew()
        Dim oColumns As DataColumnCollection = FillDataTable("Select * From Symbols Where 1=0", "Symbols").Columns
        If Not oColumns.Contains("DateUpdated") Then TransactedCommandExicuteNonQuery("Alter Table Symbols Add Column DateUpdated DateTime")
        If Not oColumns.Contains("ModifiedBy") Then TransactedCommandExicuteNonQuery("Alter Table Symbols Add Column ModifiedBy Text")
    End Sub

    Public Function DeleteSymbolDrawingName(ByVal DrawingName As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From Symbols Where DrawingName=?", DrawingName)
    End Function

    ''' <summary>Deletes the symbols not named in the DrawingName column of KeepSymbols.</summary>
    Public Sub DeleteSymbolNamesExcept(ByVal KeepSymbols As DataTable)
        For Each oRow As DataRow In GetAllSymbols().Rows
            If Not IsListed(KeepSymbols, oRow("DrawingName").ToString) Then DeleteSymbolDrawingName(oRow("DrawingName"))
        Next
    End Sub

    ''' <summary>True when a row of the table has this DrawingName.</summary>
    Private Shared Function IsListed(ByVal oTable As DataTable, ByVal DrawingName As String) As Boolean
        Return oTable.Select("DrawingName='" & DrawingName.Replace("'", "''") & "'").Length > 0
    End Function

    Public Function UpdateSymbolFolder(ByVal DrawingName As String, ByVal FolderID As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Symbols Set MenuID=? Where DrawingName=?", CInt(FolderID), DrawingName)
    End Function

    Public Function UpdateDisplayOrder(ByVal DisplayOrder As Integer, ByVal DrawingName As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Symbols Set DisplayOrder=? Where DrawingName=?", DisplayOrder, DrawingName)
    End Function

    Public Function UpdateSymbolComponentType(ByVal DrawingName As String, ByVal ComponentTypeID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Symbols Set ComponentTypeID=? Where DrawingName=?", ComponentTypeID, GetDrawingName(DrawingName))
    End Function

    ''' <summary>The component types the symbols use (ComponentTypeID).</summary>
    Public Function GetComponentTypeIDsUsed() As DataTable
        Return FillDataTable("Select Distinct ComponentTypeID From Symbols", "ComponentTypes")
    End Function

    ''' <summary>
    ''' The symbols modified from the start day to the end of the end day (no date filter when
    ''' the start is Date.MinValue), of a component type (-1 = any), among the DrawingName rows
    ''' of Models (Nothing = any symbol).
    ''' </summary>
    Public Function SearchForSymbols(ByVal StartDate As Date, ByVal EndDate As Date, ByVal ComponentTypeID As Integer, ByVal Models As DataTable) As DataTable
        Dim oTable As DataTable
        If StartDate = Date.MinValue Then
            oTable = FillDataTable(SymbolSelect & " Where (?=-1 Or ComponentTypeID=?) Order By DrawingName", "Symbols", ComponentTypeID, ComponentTypeID)
        Else
            oTable = FillDataTable(SymbolSelect & " Where (?=-1 Or ComponentTypeID=?) And DateModified>=? And DateModified<? Order By DrawingName", "Symbols",
                                   ComponentTypeID, ComponentTypeID, StartDate.Date, EndDate.Date.AddDays(1))
        End If
        If oTable IsNot Nothing AndAlso Models IsNot Nothing Then
            For Each oRow As DataRow In oTable.Select()
                If Not IsListed(Models, oRow("DrawingName").ToString) Then oTable.Rows.Remove(oRow)
            Next
        End If
        Return oTable
    End Function
#End Region

End Class
