Option Strict Off
Option Explicit On

Imports VestLocalization
Imports System.ComponentModel

''' <summary>
''' Exposes a port to the property grid through ICustomTypeDescriptor, so the grid shows only
''' the rows built in GetProperties and not the class's own public properties.
''' </summary>
Public Class Port
    Inherits ComponentBase
    Implements ICustomTypeDescriptor

    'Constructor

    Public Sub New()
        ' The resource manager is needed only to look up the localized default symbol name.
        Dim oResManager As New ResManager
        'Build default symbol
        PropSymbol = New Symbol(oResManager.GetString("PortName"))
        oResManager = Nothing
    End Sub

    'ICustomTypeDescriptor implementation

    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        ' Passing True skips custom type descriptors, so these lookups read the plain class
        ' metadata instead of calling back into this implementation.
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetAttributes() As System.ComponentModel.AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function
    Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function
    Private Function GetConverter() As System.ComponentModel.TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function
    Private Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function
    Private Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function
    Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Private Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    Private Function GetEvents1() As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' Every row's descriptor receives this port as its component.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' The attribute filter is ignored. Rows are always built in the order symbol, design data,
    ''' model data, accessories, linked data, and the optional ones are left out when their data
    ''' is Nothing.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim  oDescpColl As PropertyDescriptorCollection
        Dim  oDescp As PropertyDescriptor
        Dim  attrs() As Attribute
        Dim  oResManager As New ResManager


        oDescpColl = New PropertyDescriptorCollection(Nothing)


        'add new symbol property
        ReDim attrs(1)
        'let the control use .net IDE standard collection editor to edit the collection
        attrs(0) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        'let the control use special designtime type converter for Collections
        attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(SymbolConverter))
        ' PropSymbol is set in the constructor, and SymbolDescriptor calls ToString on it, so
        ' it must not be Nothing here.
        oDescp = New SymbolDescriptor(PropSymbol, attrs)
        oDescpColl.Add(oDescp)

        'add designdata property
        ReDim attrs(1)
        'let the control use .net IDE standard collection editor to edit the collection
        attrs(0) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        'let the control use special designtime type converter for Collections
        attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(ModelAndDesignDataConverter))
        If PropDesignData IsNot Nothing Then
            ' The same attribute array is handed on to the model data row below.
            oDescp = New DesignDataDescriptor(PropDesignData, attrs)
            oDescpColl.Add(oDescp)
        End If

        ' Model data is added without a check, and its descriptor calls ToString on it, so
        ' PropModelData must never be Nothing.
        oDescp = New ModelDataDescriptor(PropModelData, oResManager.GetString("PortData"), attrs)
        oDescpColl.Add(oDescp)

        'add accessories property
        If PropAccessories IsNot Nothing Then
            ' ReDim makes a new array, leaving the one given to the earlier rows as it was.
            ReDim attrs(1)
            'let the control use .net IDE standard collection editor to edit the collection
            attrs(0) = New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            'let the control use special designtime type converter for Collections
            attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(AccessoriesColConverter))
            oDescp = New AccessoriesColDescriptor(PropAccessories, attrs)
            oDescpColl.Add(oDescp)
        End If

        'add linked data  property
        If PropLinkedData.LinkedDocuments IsNot Nothing Or PropLinkedData.LinkedGeometries IsNot Nothing Then
            ReDim attrs(1)
            'let the control use .net IDE standard collection editor to edit the collection
            attrs(0) = New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            'let the control use special designtime type converter for Collections
            attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(LinkedDataConverter))
            ' Reached only when the port has linked documents or CAD models; otherwise the grid
            ' shows no linked data row.
            oDescp = New LinkedDataDescriptor(PropLinkedData, attrs)
            oDescpColl.Add(oDescp)
        End If

        Return (oDescpColl)

    End Function
    ''' <summary>
    ''' Gives the same result as the filtered overload, since the filter is ignored there.
    ''' </summary>
    Private Function GetProperties1() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim attrs() As Attribute
        ReDim attrs(0)
        Return GetProperties(attrs)
    End Function

End Class
