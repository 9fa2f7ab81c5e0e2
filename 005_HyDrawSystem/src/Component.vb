Imports System.ComponentModel

''' <summary>
''' A component of the drawing. Like Port, it shows the property grid only the rows built in
''' GetProperties: symbol, design data, model data, accessories and linked data.
''' </summary>
Public Class Component
    Inherits ComponentBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' The symbol row is labelled with the localized "ItemID" text.
    ''' </summary>
    Public Sub New()
        PropSymbol = New Symbol(New VestLocalization.ResManager().GetString("ItemID"))
    End Sub

    ''' <summary>
    ''' Each of these members hands the request to TypeDescriptor with True, which skips this
    ''' class's own descriptor and so avoids calling back into it endlessly.
    ''' </summary>
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetAttributes() As System.ComponentModel.AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function
    Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function
    Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function
    Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function
    Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function
    Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    Private Function GetEvents1() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' The component itself owns every row, so the grid reads and writes the row values through
    ''' this object.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' The same rows as Port's, with the model data row named "ModelData" as Accessory's is.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' The collection starts empty and gets only the rows added below, so no public property of
        ' the class appears in the grid unless it is added here.
        Dim oDescpColl As New PropertyDescriptorCollection(Nothing)
        ' One editor attribute, given by its assembly-qualified type name, is shared by every row,
        ' so each row's button opens BlockEditorButtons.
        Dim oEditor As New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        oDescpColl.Add(New SymbolDescriptor(PropSymbol, {oEditor, New TypeConverterAttribute(GetType(SymbolConverter))}))
        ' The design data and model data rows share the same editor and converter.
        Dim attrs() As Attribute = {oEditor, New TypeConverterAttribute(GetType(ModelAndDesignDataConverter))}
        oDescpColl.Add(New DesignDataDescriptor(PropDesignData, attrs))
        oDescpColl.Add(New ModelDataDescriptor(PropModelData, New VestLocalization.ResManager().GetString("ModelData"), attrs))
        oDescpColl.Add(New AccessoriesColDescriptor(PropAccessories, {oEditor, New TypeConverterAttribute(GetType(AccessoriesColConverter))}))
        ' Or evaluates both tests, and the linked data row is left out only when both the linked
        ' documents and the linked geometries are Nothing.
        If PropLinkedData.LinkedDocuments IsNot Nothing Or PropLinkedData.LinkedGeometries IsNot Nothing Then
            oDescpColl.Add(New LinkedDataDescriptor(PropLinkedData, {oEditor, New TypeConverterAttribute(GetType(LinkedDataConverter))}))
        End If
        Return oDescpColl
    End Function
    ''' <summary>
    ''' The attributes argument is never read by the other overload, so both overloads give the same
    ''' rows.
    ''' </summary>
    Private Function GetProperties1() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(New Attribute(0) {})
    End Function

End Class
