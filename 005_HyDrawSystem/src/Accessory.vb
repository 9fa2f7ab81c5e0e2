' Wraps a hydraulic accessory (or spare) so a property grid can edit it through
' ICustomTypeDescriptor, holding an item ID and a quantity as PropertySpec objects plus model data
' and linked data. GetProperties builds the grid's row set by hand: the ShowItemID flag picks
' either the item ID row or the quantity row, a model data row always follows, and a linked data
' row is added only when linked documents or geometries exist. Changes inside the model data and
' the item ID spec arrive through WithEvents handlers and are raised again with the accessory as
' sender, so listeners never need to subscribe to the inner objects.
Imports VestLocalization

''' <summary>
''' Represents a Accessory
''' </summary>
Public Class Accessory
    Implements System.ComponentModel.ICustomTypeDescriptor
    ''' <summary>
    ''' Raised from the model data's PropertyValueChanged handler below, passing the original event
    ''' arguments through unchanged.
    ''' </summary>
    Public Event MdoelDataValueChanged(ByVal Sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event MdoelDataEditValueInvoked(ByVal Sender As Object, ByVal e As PropertyValueChangedEventArgs)
    ''' <summary>
    ''' Item ID changed Event
    ''' </summary>
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    ''' <summary>
    ''' WithEvents binds the Handles clauses at the end of the class, and assigning a new object
    ''' through the ModelData or ItemID property moves those handlers to it. PropLinkedData is a
    ''' plain field, so no events flow from linked data.
    ''' </summary>
    Private WithEvents PropColModelData As ModelData
    Private WithEvents PropItemID As PropertySpec
    Private PropLinkedData As LinkedData
    Private strNameID As String = String.Empty
    Private CompType As String = String.Empty
    Private CompCode As String = String.Empty
    ''' <summary>
    ''' Defaults to "Hydraulic"; the Application setter refuses empty input, so this value survives
    ''' until a non-empty one is assigned.
    ''' </summary>
    Private strApplication As String = "Hydraulic"
    Private propQty As PropertySpec
    Private bolShowItemID As Boolean = True
    ''' <summary>
    ''' Supplies the localized display names for the constructor's specs and for the model data row
    ''' built in every GetProperties call.
    ''' </summary>
    Dim oResManager As New ResManager
    Public Sub New()
        PropItemID = New PropertySpec("ItemID", oResManager.GetString("ItemID"))
        ' Quantity starts as the string "1" and is then typed as a number so the grid treats it
        ' numerically.
        propQty = New PropertySpec("Quantity", oResManager.GetString("Quantity"), False, CStr(1))
        propQty.Datatype = PropertySpec.EnumDataType.kNumber
        PropColModelData = New ModelData
        PropLinkedData = New LinkedData
    End Sub
    Public Property LinkedData() As LinkedData
        Get
            Return PropLinkedData
        End Get
        Set(ByVal Value As LinkedData)
            PropLinkedData = Value
        End Set
    End Property
    Public Property ModelData() As ModelData
        Get
            Return PropColModelData
        End Get
        Set(ByVal Value As ModelData)
            PropColModelData = Value
        End Set
    End Property
    Public Property NameID() As String
        Get
            Return strNameID
        End Get
        Set(ByVal Value As String)
            strNameID = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of Accessories to be packed
    ''' </summary>
    Public Property Quantity() As PropertySpec
        Get
            Return propQty
        End Get
        Set(ByVal Value As PropertySpec)
            propQty = Value
        End Set
    End Property

    ''' <summary>
    ''' Weather to show the ItemID proeprty in grid. True for Accessory and False for Spare.
    ''' </summary>
    Public Property ShowItemID() As Boolean
        Get
            Return bolShowItemID
        End Get
        Set(ByVal Value As Boolean)
            bolShowItemID = Value
        End Set
    End Property
    Public Property ComponentType() As String
        Get
            Return CompType
        End Get
        Set(ByVal Value As String)
            CompType = Value
        End Set
    End Property
    Public Property Application() As String
        Get
            Return strApplication
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic, Nothing compares equal to String.Empty, so both "" and Nothing are
            ' ignored here and the previous application name is kept.
            If Not Value = String.Empty Then
                strApplication = Value
            End If
        End Set
    End Property
    Public Property ItemID() As PropertySpec
        Get
            Return PropItemID
        End Get
        Set(ByVal Value As PropertySpec)
            PropItemID = Value
        End Set
    End Property
    Public Property ComponentCode() As String
        Get
            Return CompCode
        End Get
        Set(ByVal Value As String)
            CompCode = Value
        End Set
    End Property

#Region "ICustomTypeDescriptor Implementation"

    ''' <summary>
    ''' These delegating members pass True for noCustomTypeDesc, so TypeDescriptor returns plain
    ''' reflection results instead of calling back into this implementation and recursing.
    ''' </summary>
    Private Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Private Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Private Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Private Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Private Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Private Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Private Overloads Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Overloads Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' Every descriptor in the collection reports this accessory as its owner.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' The attributes filter argument is not used; the same rows come back whatever filter is
    ''' passed.
    ''' </summary>
    Private Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pdc As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        Dim oAtrrI(0) As System.Attribute
        Dim oPrpDestItemDesc As PropertySpecDescriptor
        ' Exactly one of item ID or quantity is shown, never both: with ShowItemID True the grid
        ' gets ItemID with PropertySpecConverter, otherwise it gets Quantity with
        ' AccessoryQtyPropertySpecConverter.
        If bolShowItemID Then
            oAtrrI(0) = New System.ComponentModel.TypeConverterAttribute(GetType(PropertySpecConverter))
            oPrpDestItemDesc = New PropertySpecDescriptor(PropItemID, oAtrrI)
        Else
            oAtrrI(0) = New System.ComponentModel.TypeConverterAttribute(GetType(AccessoryQtyPropertySpecConverter))
            oPrpDestItemDesc = New PropertySpecDescriptor(propQty, oAtrrI)
        End If
        ' Adding this row first makes it the first entry in the collection, ahead of model data
        ' and linked data.
        pdc.Add(oPrpDestItemDesc)

        ' The model data row is added on every call, with the BlockEditorButtons editor for the
        ' button-style editing and ModelAndDesignDataConverter for display, under a localized
        ' caption.
        Dim oAttrMdlData(1) As System.Attribute
        oAttrMdlData(0) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        oAttrMdlData(1) = New System.ComponentModel.TypeConverterAttribute(GetType(ModelAndDesignDataConverter))
        Dim oPrpMdlDataDesc As New ModelDataDescriptor(Me.ModelData, oResManager.GetString("ModelData"), oAttrMdlData)
        pdc.Add(oPrpMdlDataDesc)

        Dim oAttr(1) As System.Attribute
        oAttr(0) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        oAttr(1) = New System.ComponentModel.TypeConverterAttribute(GetType(LinkedDataConverter))
        ' Either collection being non-Nothing is enough to show the row; a collection that is
        ' present but empty still produces the row, while both being Nothing hides it.
        If Not PropLinkedData.LinkedDocuments Is Nothing Or Not PropLinkedData.LinkedGeometries Is Nothing Then
            Dim oPrpLinkDataDesc As New LinkedDataDescriptor(Me.PropLinkedData, oAttr)
            pdc.Add(oPrpLinkDataDesc)
        End If
        Return pdc
    End Function

    ''' <summary>
    ''' Forwards to the filtered overload through the interface cast, passing a one-element
    ''' attribute array whose only element is Nothing; because the filter is ignored, the result is
    ''' identical.
    ''' </summary>
    Private Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return CType(Me, System.ComponentModel.ICustomTypeDescriptor).GetProperties(New System.Attribute(0) {})
    End Function

    ''' <summary>
    ''' Relays the model data's master-list edit request with this accessory as sender.
    ''' </summary>
    Private Sub PropColModelData_PropertyEditValueFromMasterListInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropColModelData.PropertyEditValueFromMasterListInvoked
        RaiseEvent MdoelDataEditValueInvoked(Me, e)
    End Sub
    ''' <summary>
    ''' Relays model data value changes so listeners can tell which accessory changed.
    ''' </summary>
    Private Sub PropColModelData_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropColModelData.PropertyValueChanged
        RaiseEvent MdoelDataValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Fires ItemIDChanged whenever the current ItemID spec reports a new value.
    ''' </summary>
    Private Sub PropItemID_ValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropItemID.ValueChanged
        RaiseEvent ItemIDChanged(Me, e)
    End Sub
#End Region


End Class
