Imports System.ComponentModel

''' <summary>
''' The orifices of a symbol. Like DisplayProperties, it gives the grid one row per orifice.
''' </summary>
Public Class Orifices
    Inherits System.Collections.CollectionBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Only Orifice items go in through this method, and nothing checks that an OrificeID is not
    ''' already present.
    ''' </summary>
    Public Sub Add(ByVal Item As Orifice)
        List.Add(Item)
    End Sub

    ''' <summary>
    ''' These members pass True to TypeDescriptor, as Component does, so that its lookup skips this
    ''' class's own descriptor and cannot recurse back into it.
    ''' </summary>
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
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
    Private Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' The collection owns every orifice row, so the grid sends reads and writes through it.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' Builds one OrificeDescriptor per orifice, in list order; the attributes filter is never
    ''' applied. An empty collection yields a grid with no rows.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim pdc As New PropertyDescriptorCollection(Nothing)
        For Each oOrifice As Orifice In List
            pdc.Add(New OrificeDescriptor(oOrifice))
        Next
        Return pdc
    End Function
    ''' <summary>
    ''' The parameterless overload passes a one-element array, which the other overload ignores, so
    ''' both overloads give the same rows.
    ''' </summary>
    Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(New Attribute(0) {})
    End Function
End Class
