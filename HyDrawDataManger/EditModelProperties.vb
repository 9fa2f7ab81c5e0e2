''' <summary>
''' Shows one model of the component database in a property grid for editing: its code,
''' description and manufacturer, then the properties of its component type. SaveModel writes
''' the edits back; SaveAsNewModel adds them as a new model.
''' </summary>
Public Class EditModelProperties

    Private Shared oResManager As New VestLocalization.ResManager
    Private WithEvents mProperties As HyDrawSystem.Properties
    Private mvarComponentTypeID As Integer
    Private mvarIsAnyChange As Boolean = False
    Private mvarAccessoriesGridVisible As Boolean = True
    Private mvarTypeGridVisible As Boolean = True
    ''' <summary>The columns of the Models table shown as the first rows.</summary>
    Private ReadOnly ModelColumns() As String = {"ModelCode", "Description", "Manufacturer"}

    ''' <summary>Kept for the hosts' designers; the component database holds no accessories.</summary>
    Public Property AccessoriesGridVisible() As Boolean
        Get
            Return mvarAccessoriesGridVisible
        End Get
        Set(ByVal value As Boolean)
            mvarAccessoriesGridVisible = value
        End Set
    End Property

    ''' <summary>Kept for the hosts' designers; the component type is not edited here.</summary>
    Public Property TypeGridVisible() As Boolean
        Get
            Return mvarTypeGridVisible
        End Get
        Set(ByVal value As Boolean)
            mvarTypeGridVisible = value
        End Set
    End Property

    ''' <summary>True once a shown value has been edited and not saved.</summary>
    Public ReadOnly Property IsAnyChange() As Boolean
        Get
            Return mvarIsAnyChange
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Editproperties1.Caption = oResManager.GetString("ModelData")
    End Sub

    Public Sub Clear()
        mProperties = Nothing
        Editproperties1.SelectedObject = Nothing
        mvarIsAnyChange = False
    End Sub

    Public Sub ShowModelProperties(ByVal ModelCode As String)
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim oModel As DataTable = oCompData.GetModel(ModelCode)
        If oModel.Rows.Count = 0 Then
            oCompData.Dispose()
            Clear()
            Exit Sub
        End If
        mvarComponentTypeID = CInt(oModel.Rows(0)("ComponentTypeID"))
        ShowProperties(oModel.Rows(0), oCompData.GetModelPropertyValues(CInt(oModel.Rows(0)("ModelCodeID"))))
        oCompData.Dispose()
    End Sub

    ''' <summary>Shows an empty model of a component type, to be saved with SaveAsNewModel.</summary>
    Friend Sub ShowNewModelProperties(ByVal ComponentTypeID As Integer)
        Dim oCompData As New ComponentData("", Nothing, 0)
        mvarComponentTypeID = ComponentTypeID
        ShowProperties(Nothing, oCompData.GetProperties(ComponentTypeID))
        oCompData.Dispose()
    End Sub

    Private Sub ShowProperties(ByVal oModel As DataRow, ByVal oValues As DataTable)
        Dim oProperties As New HyDrawSystem.Properties
        Dim iSort As Integer = 0
        For Each sColumn As String In ModelColumns
            iSort += 1
            oProperties.AddProperty(New HyDrawSystem.PropertySpec(sColumn, oResManager.GetString(sColumn), If(oModel Is Nothing, "", oModel(sColumn).ToString)) With {.SortKey = iSort})
        Next
        For Each oRow As DataRow In oValues.Rows
            iSort += 1
            Dim sValue As String = If(oValues.Columns.Contains("PropertyValue"), oRow("PropertyValue").ToString, "")
            oProperties.AddProperty(New HyDrawSystem.PropertySpec(oRow("InternalName").ToString, oRow("DisplayName").ToString, sValue) With {.SortKey = iSort})
        Next
        mProperties = oProperties
        Editproperties1.SelectedObject = mProperties
        mvarIsAnyChange = False
    End Sub

    Private Sub mProperties_PropertyValueChanged() Handles mProperties.PropertyValueChanged
        mvarIsAnyChange = True
    End Sub

    Public Function oReturnModelData() As HyDrawSystem.Properties
        Return mProperties
    End Function

    ''' <summary>
    ''' Writes the shown values to the model ModelCodeID. Fails, with a message when
    ''' ShowPromptForRequiredData, when the model code is empty or belongs to another model.
    ''' </summary>
    Public Function SaveModel(ByVal ModelCodeID As Integer, ByVal ShowPromptForRequiredData As Boolean) As Boolean
        If mProperties Is Nothing Then Return False
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim bSaved As Boolean = False
        If IsModelCodeValid(oCompData, ModelCodeID, ShowPromptForRequiredData) Then
            bSaved = oCompData.UpdateModel(ModelCodeID, mProperties("ModelCode").Value, mProperties("Description").Value, mProperties("Manufacturer").Value)
            For Each oValue As KeyValuePair(Of String, String) In GetPropertyValues()
                bSaved = bSaved And oCompData.UpdatePropertyValue(oValue.Key, ModelCodeID, oValue.Value)
            Next
        End If
        oCompData.Dispose()
        If bSaved Then mvarIsAnyChange = False
        Return bSaved
    End Function

    ''' <summary>Adds the shown values as a new model of the same component type.</summary>
    Public Function SaveAsNewModel(ByRef NewModelID As Integer) As Boolean
        If mProperties Is Nothing Then Return False
        Dim oCompData As New ComponentData("", Nothing, 0)
        NewModelID = 0
        If IsModelCodeValid(oCompData, 0, True) Then
            NewModelID = oCompData.AddNewModel(mvarComponentTypeID, mProperties("ModelCode").Value, mProperties("Description").Value, mProperties("Manufacturer").Value, GetPropertyValues())
        End If
        oCompData.Dispose()
        If NewModelID > 0 Then mvarIsAnyChange = False
        Return NewModelID > 0
    End Function

    Private Function IsModelCodeValid(ByVal oCompData As ComponentData, ByVal ModelCodeID As Integer, ByVal ShowPrompt As Boolean) As Boolean
        Dim sMessage As String = String.Empty
        Dim sModelCode As String = mProperties("ModelCode").Value
        Dim iOwnerID As Integer = oCompData.getModelCodeIDbyModelCode(sModelCode)
        If sModelCode = String.Empty Then
            sMessage = "EnterTheModelCode"
        ElseIf iOwnerID <> 0 And iOwnerID <> ModelCodeID Then
            sMessage = "ModelCodeAlreadyExistsEnterADifferentCode"
        End If
        If sMessage <> String.Empty And ShowPrompt Then MsgBox(oResManager.GetString(sMessage), MsgBoxStyle.OkOnly)
        Return sMessage = String.Empty
    End Function

    ''' <summary>The values of the component type's properties, by internal name.</summary>
    Private Function GetPropertyValues() As Dictionary(Of String, String)
        Dim oValues As New Dictionary(Of String, String)
        For i As Integer = 0 To mProperties.PropertyCount - 1
            If Array.IndexOf(ModelColumns, mProperties(i).InternalName) < 0 Then oValues.Add(mProperties(i).InternalName, mProperties(i).Value)
        Next
        Return oValues
    End Function

End Class
