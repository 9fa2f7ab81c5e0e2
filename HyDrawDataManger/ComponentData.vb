''' <summary>
''' The component database (ComponentData.mdb in CUtility.DataPath): component types, models and
''' their property values, manufacturers, and the links between models and library symbols.
''' </summary>
Public Class ComponentData
    Inherits CDataManger

    Private Const DataBaseName As String = "ComponentData"
    ''' <summary>The columns of a model as listed: ID, code, description, manufacturer.</summary>
    Private Const ModelColumns As String = "Models.ModelCodeID,ModelCode,Description,Manufacturer"
    Private Const ModelsFrom As String = " From Models Left Join Manufacturers On Models.ManufacturerID=Manufacturers.ManufacturerID"
    Private Const ModelSelect As String = "Select " & ModelColumns & ModelsFrom

    ''' <param name="DataFolder">Folder of ComponentData.mdb; empty for CUtility.DataPath</param>
    Public Sub New(Optional ByVal DataFolder As String = "", Optional ByVal HydrawUtility As Object = Nothing, Optional ByVal showMsg As Short = 0)
        If DataFolder.Trim = String.Empty Then DataFolder = New HyDrawLibraryManager_Utility.CUtility().DataPath
        OpenConnection(DataFolder & "\" & DataBaseName & ".mdb", DataBaseName, HydrawUtility)
    End Sub

#Region " Component types "
    Public Function GetCompTypeFromCompTypeID(ByVal ComponentTypeID As Integer) As String
        Return "" & GetScalar("Select ComponentType From ComponentTypes Where ComponentTypeID=?", ComponentTypeID)
    End Function

    ''' <summary>The ID of a component type of an application; 0 when unknown.</summary>
    Public Function GetCompTypeIDFromCompType(ByVal ComponentType As String, ByVal ApplicationID As Integer) As Integer
        Return CInt(GetScalar("Select ComponentTypeID From ComponentTypes Where ComponentType=? And ApplicationID=?", ComponentType, ApplicationID))
    End Function

    ''' <summary>The component types of an application: column 0 the name, column 1 the ID.</summary>
    Public Function GetComponentTypes(ByVal ApplicationID As Integer) As DataTable
        Return FillDataTable("Select ComponentType,ComponentTypeID From ComponentTypes Where ApplicationID=? Order By ComponentType", "ComponentTypes", ApplicationID)
    End Function

    ''' <summary>
    ''' The component types whose IDs are in the ComponentTypeID column of UsedIDs: column 0 the
    ''' name, column 1 the ID. Never Nothing.
    ''' </summary>
    Public Function GetComponentTypeNames(ByVal UsedIDs As DataTable) As DataTable
        Dim oTable As DataTable = FillDataTable("Select ComponentType,ComponentTypeID From ComponentTypes Order By ComponentType", "ComponentTypes")
        If oTable Is Nothing Then Return New DataTable("ComponentTypes")
        For Each oRow As DataRow In oTable.Select()
            If UsedIDs.Select("ComponentTypeID=" & CInt(oRow(1))).Length = 0 Then oTable.Rows.Remove(oRow)
        Next
        Return oTable
    End Function
#End Region

#Region " Properties "
    ''' <summary>The display name of a property; empty when the property is unknown.</summary>
    Public Function GetPropertyDisplayname(ByVal InternalName As String) As String
        Return "" & GetScalar("Select DisplayName From Properties Where InternalName=?", InternalName)
    End Function

    ''' <summary>
    ''' The property definitions (InternalName, DisplayName, DataType, SortOrder) of a component
    ''' type, with those of every type; of all types when ComponentTypeID is -1.
    ''' </summary>
    Public Function GetProperties(Optional ByVal ComponentTypeID As Integer = -1) As DataTable
        Return FillDataTable("Select InternalName,DisplayName,DataType,SortOrder From Properties Where ?=-1 Or ComponentTypeID=0 Or ComponentTypeID=? Order By SortOrder,DisplayName",
                             "Properties", ComponentTypeID, ComponentTypeID)
    End Function

    ''' <summary>
    ''' The properties of a model's component type with the model's values (InternalName,
    ''' DisplayName, DataType, PropertyValue; no value is empty).
    ''' </summary>
    Public Function GetModelPropertyValues(ByVal ModelCodeID As Integer) As DataTable
        Return FillDataTable("Select InternalName,DisplayName,DataType,IIf(PropertyValue Is Null,'',PropertyValue) As PropertyValue From (Properties Left Join (Select PropertyID,PropertyValue From PropertyValues Where ModelCodeID=?) As V On Properties.PropertyID=V.PropertyID)" &
                             " Where ComponentTypeID=0 Or ComponentTypeID=(Select ComponentTypeID From Models Where ModelCodeID=?) Order By SortOrder,DisplayName",
                             "PropertyValues", ModelCodeID, ModelCodeID)
    End Function

    Public Function GetModelPropertyValues(ByVal ModelCode As String) As DataTable
        Return GetModelPropertyValues(getModelCodeIDbyModelCode(ModelCode))
    End Function

    ''' <summary>Sets the value of a model's property, adding it if the model has none yet.</summary>
    Public Function UpdatePropertyValue(ByVal InternalName As String, ByVal ModelCodeID As Integer, ByVal PropertyValue As String) As Boolean
        Dim PropertyID As Integer = CInt(GetScalar("Select PropertyID From Properties Where InternalName=?", InternalName))
        If PropertyID = 0 Then Return False
        If CInt(GetScalar("Select Count(*) From PropertyValues Where ModelCodeID=? And PropertyID=?", ModelCodeID, PropertyID)) = 0 Then
            Return TransactedCommandExicuteNonQuery("Insert Into PropertyValues (PropertyValue,ModelCodeID,PropertyID) Values(?,?,?)", PropertyValue, ModelCodeID, PropertyID)
        End If
        Return TransactedCommandExicuteNonQuery("Update PropertyValues Set PropertyValue=? Where ModelCodeID=? And PropertyID=?", PropertyValue, ModelCodeID, PropertyID)
    End Function
#End Region

#Region " Models and manufacturers "
    ''' <summary>The ID of a model; 0 when the code is unknown.</summary>
    Public Function getModelCodeIDbyModelCode(ByVal ModelCode As String) As Integer
        Return CInt(GetScalar("Select ModelCodeID From Models Where ModelCode=?", ModelCode))
    End Function

    ''' <summary>The models of a component type (ModelCodeID, ModelCode, Description, Manufacturer).</summary>
    Public Function GetModelsByComponentType(ByVal ComponentTypeID As Integer) As DataTable
        Return FillDataTable(ModelSelect & " Where ComponentTypeID=? Order By ModelCode", "Models", ComponentTypeID)
    End Function

    ''' <summary>
    ''' Adds a model (its manufacturer too if new) with its property values, keyed by internal
    ''' name. Returns the new model's ID, or 0 when it could not be added.
    ''' </summary>
    Public Function AddNewModel(ByVal ComponentTypeID As Integer, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String, Optional ByVal PropertyValues As Dictionary(Of String, String) = Nothing) As Integer
        If Not TransactedCommandExicuteNonQuery("Insert Into Models (ModelCode,Description,ManufacturerID,ComponentTypeID) Values(?,?,?,?)", ModelCode, Description, GetManufacturerID(Manufacturer), ComponentTypeID) Then Return 0
        Dim ModelCodeID As Integer = CInt(GetScalar("Select Max(ModelCodeID) From Models"))
        If PropertyValues IsNot Nothing Then
            For Each oValue As KeyValuePair(Of String, String) In PropertyValues
                UpdatePropertyValue(oValue.Key, ModelCodeID, oValue.Value)
            Next
        End If
        Return ModelCodeID
    End Function

    ''' <summary>The model of a code with its component type (ModelCodeID, ModelCode, Description, Manufacturer, ComponentTypeID); no row when unknown.</summary>
    Public Function GetModel(ByVal ModelCode As String) As DataTable
        Return FillDataTable("Select " & ModelColumns & ",ComponentTypeID" & ModelsFrom & " Where ModelCode=?", "Models", ModelCode)
    End Function

    ''' <summary>Sets a model's code, description and manufacturer (added when new); False when there is no such model.</summary>
    Public Function UpdateModel(ByVal ModelCodeID As Integer, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String) As Boolean
        If CInt(GetScalar("Select Count(*) From Models Where ModelCodeID=?", ModelCodeID)) = 0 Then Return False
        Return TransactedCommandExicuteNonQuery("Update Models Set ModelCode=?,Description=?,ManufacturerID=? Where ModelCodeID=?", ModelCode, Description, GetManufacturerID(Manufacturer), ModelCodeID)
    End Function

    ''' <summary>The ID of a manufacturer, added when new; 0 for none.</summary>
    Private Function GetManufacturerID(ByVal Manufacturer As String) As Integer
        If Manufacturer.Trim = String.Empty Then Return 0
        If CInt(GetScalar("Select Count(*) From Manufacturers Where Manufacturer=?", Manufacturer)) = 0 Then
            TransactedCommandExicuteNonQuery("Insert Into Manufacturers (Manufacturer) Values(?)", Manufacturer)
        End If
        Return CInt(GetScalar("Select ManufacturerID From Manufacturers Where Manufacturer=?", Manufacturer))
    End Function

    ''' <summary>The manufacturers that have models: column 0 the ID, column 1 the name.</summary>
    Public Function GetManufacturersWithComponentData() As DataTable
        Return FillDataTable("Select ManufacturerID,Manufacturer From Manufacturers Where ManufacturerID In (Select ManufacturerID From Models) Order By Manufacturer", "Manufacturers")
    End Function
#End Region

#Region " Links between models and symbols "
    ''' <summary>Links a model to a symbol, given by drawing name or by the path of its file.</summary>
    Public Function LinkComponentToSymbol(ByVal Symbol As String, ByVal ModelCodeID As Integer, ByVal LibraryID As Integer) As Boolean
        Dim DrawingName As String = GetDrawingName(Symbol)
        If CInt(GetScalar("Select Count(*) From ModelSymbolLinks Where ModelCodeID=? And DrawingName=? And LibraryID=?", ModelCodeID, DrawingName, LibraryID)) > 0 Then Return True
        Return TransactedCommandExicuteNonQuery("Insert Into ModelSymbolLinks (ModelCodeID,DrawingName,LibraryID) Values(?,?,?)", ModelCodeID, DrawingName, LibraryID)
    End Function

    Public Function DeleteModelCodeSymbolLink(ByVal ModelCodeID As Integer, ByVal DrawingName As String, ByVal LibraryID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From ModelSymbolLinks Where ModelCodeID=? And DrawingName=? And LibraryID=?", ModelCodeID, GetDrawingName(DrawingName), LibraryID)
    End Function

    ''' <summary>Deletes all the model links of a symbol.</summary>
    Public Function DeleteModelCodeSymbolLink(ByVal DrawingName As String, ByVal LibraryID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From ModelSymbolLinks Where DrawingName=? And LibraryID=?", GetDrawingName(DrawingName), LibraryID)
    End Function

    ''' <summary>The models linked to a symbol (ModelCodeID, ModelCode, Description, Manufacturer).</summary>
    Public Function GetModelDataLinkedToSymbol(ByVal DrawingName As String, ByVal LibraryID As Integer) As DataTable
        Return FillDataTable(ModelSelect & " Where Models.ModelCodeID In (Select ModelCodeID From ModelSymbolLinks Where DrawingName=? And LibraryID=?) Order By ModelCode",
                             "LinkedModels", GetDrawingName(DrawingName), LibraryID)
    End Function

    ''' <summary>
    ''' The symbols (DrawingName) of a library linked to models whose code and description contain
    ''' the given texts (an empty text matches all), of a component type (-1 = any).
    ''' </summary>
    Public Function GetSymbolsLinkedToModelCode(ByVal ModelCode As String, ByVal Description As String, ByVal ComponentTypeID As Integer, ByVal LibraryID As Integer) As DataTable
        Return FillDataTable("Select Distinct DrawingName From ModelSymbolLinks,Models Where ModelSymbolLinks.ModelCodeID=Models.ModelCodeID And LibraryID=?" &
                             " And ModelCode Like ? And IIf(Description Is Null,'',Description) Like ? And (?=-1 Or ComponentTypeID=?)",
                             "Symbols", LibraryID, "%" & ModelCode & "%", "%" & Description & "%", ComponentTypeID, ComponentTypeID)
    End Function

    ''' <summary>The symbols (DrawingName) of a library linked to models of a manufacturer.</summary>
    Public Function GetSymbolsLinkedToManufacturer(ByVal Manufacturer As String, ByVal LibraryID As Integer) As DataTable
        Return FillDataTable("Select Distinct DrawingName From ModelSymbolLinks,Models,Manufacturers Where ModelSymbolLinks.ModelCodeID=Models.ModelCodeID" &
                             " And Models.ManufacturerID=Manufacturers.ManufacturerID And Manufacturer=? And LibraryID=?", "Symbols", Manufacturer, LibraryID)
    End Function
#End Region

End Class
