' Keeps an ordered list of Connection objects and gathers their change notifications in one place.
' Add and the indexer subscribe this collection to nine events on each connection. Each handler
' wraps the connection's event data in an Object-style argument that records which connection
' changed, then raises the matching collection event with the collection as sender.
' RemoveItembyNameID and the indexer unsubscribe a connection as it leaves, using the same handler
' set. The ICustomTypeDescriptor part exposes every connection as its own property, keyed by
' position, so a property grid can list and edit them with a shared editor and converter.
Imports System.ComponentModel
Imports System.Math
Imports System.Drawing
Public Class Connections
    Inherits CollectionBase
    Implements ICustomTypeDescriptor
    ''' <summary>
    ''' Read only in GetProperties, where it supplies the description text shown for every
    ''' connection entry.
    ''' </summary>
    Dim oResManager As New VestLocalization.ResManager
#Region "Add or remove Connections"

    ''' <summary>
    ''' Subscribes before adding, so the connection forwards changes from the moment it is in the
    ''' list. A Nothing item fails at the first AddHandler and leaves the list unchanged. Adding the
    ''' same connection twice subscribes it twice, so each of its changes is raised twice, and one
    ''' later removal takes off only one set.
    ''' </summary>
    Public Sub Add(ByVal Item As Connection)
        AddHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        AddHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        AddHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        AddHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        AddHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        AddHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        AddHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        AddHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
        AddHandler Item.PhysicalConnectionChanged, AddressOf HandlePhysicalConnectionChanged

        List.Add(Item)
    End Sub
    Default Public Property Item(ByVal index As Integer) As Connection
        Get
            ' The index must be within 0 to Count - 1, and the cast assumes the stored element is
            ' a Connection.
            Return CType(List(index), Connection)
        End Get
        Set(ByVal value As Connection)
            ' The incoming connection gets the same subscriptions as in Add, so a replaced slot
            ' keeps passing on its changes; the connection it replaces no longer does.
            RemoveItemHandlers(List(index))
            AddHandler value.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
            AddHandler value.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
            AddHandler value.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
            AddHandler value.DisplayStateChanged, AddressOf HandleDisplayStateChanged
            AddHandler value.ItemIDChanged, AddressOf HandleItemIDChanged
            AddHandler value.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
            AddHandler value.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
            AddHandler value.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
            AddHandler value.PhysicalConnectionChanged, AddressOf HandlePhysicalConnectionChanged
            ' The slot is assigned only after the old handlers are removed and the new ones added.
            ' An out-of-range index already throws at List(index) inside the RemoveItemHandlers
            ' call, so nothing is subscribed in that case.
            List(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Each event below repeats a connection event under the same name, with the collection as
    ''' sender and the changed connection in ObjectChanged, so a listener needs only one
    ''' subscription for the whole list.
    ''' </summary>
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event PhysicalConnectionChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event AccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event AccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)

    Public ReadOnly Property ItembyNameID(ByVal SymbolNameID As String) As Connection
        Get
            ' Linear scan that compares Symbol.ShapeID late bound, since oItem is typed Object.
            ' The first match is returned, and an empty list or no match gives Nothing. For
            ' example, if two connections share a shape ID, the one earlier in list order wins.
            For Each oItem As Object In List
                If oItem.Symbol.ShapeID = SymbolNameID Then
                    Return CType(oItem, Connection)
                End If
            Next
            Return Nothing
        End Get

    End Property
    Public Sub RemoveItembyNameID(ByVal SymbolNameID As String)
        For Each oItem As Object In List
            ' Uses the same first-match rule as ItembyNameID, and the handlers come off before the
            ' element leaves the list.
            If oItem.Symbol.ShapeID = SymbolNameID Then
                RemoveItemHandlers(oItem)
                List.Remove(oItem)
                ' Leaving at once is required: continuing the For Each after changing the list
                ' would make the enumerator throw. Only the first match is removed, and an ID with
                ' no match does nothing.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes this collection's handlers off a connection that leaves it.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As Connection)
        ' Each RemoveHandler must name the same event and handler as Add. Otherwise that
        ' subscription stays, and the departed connection keeps raising collection events.
        RemoveHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        RemoveHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        RemoveHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        RemoveHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        RemoveHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        RemoveHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        RemoveHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        RemoveHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
        RemoveHandler Item.PhysicalConnectionChanged, AddressOf HandlePhysicalConnectionChanged
    End Sub

    ''' <summary>
    ''' All six property handlers follow this shape. The original sender, which is the connection,
    ''' goes into ObjectChanged; the changed property name and the old value are copied; and Me
    ''' becomes the new sender.
    ''' </summary>
    Private Sub HandleBalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent BalloonTypeChanged(Me, evt)
    End Sub

    Private Sub HandlePhysicalConnectionChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent PhysicalConnectionChanged(Me, evt)
    End Sub
    Private Sub HandleSymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent SymbolTypeChanged(Me, evt)
    End Sub
    Private Sub HandleItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue
        RaiseEvent ItemIDChanged(Me, evt)

    End Sub

    Private Sub HandleDesignDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent DesignDataValeChanged(Me, evt)

    End Sub

    ''' <summary>
    ''' Uses the display-state argument types but copies the same three fields as the property
    ''' handlers.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, ByVal e As HyDrawSystem.DiaplayStateChangedEventArgs)
        Dim evt As New ObjectDiaplayStateChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent DisplayStateChanged(Me, evt)

    End Sub
    Private Sub HandleModelDataValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim evt As New ObjectPropertyChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.OldValue = e.OldValue

        RaiseEvent ModelDataValeChanged(Me, evt)

    End Sub
    ''' <summary>
    ''' The accessory handlers also copy AccessryChanged, so listeners learn which accessory changed
    ''' as well as which connection holds it.
    ''' </summary>
    Private Sub HandleAccessoriesItemIDChanged(ByVal sender As Object, ByVal e As HyDrawSystem.AccesryPropertyChangedEventArgs)
        Dim evt As New ObjectAccesryChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.AccessryChanged = e.AccessryChanged
        evt.OldValue = e.OldValue
        RaiseEvent AccesryItemIDChanged(Me, evt)

    End Sub
    Private Sub HandleAccessoriesMdoelDataValueChanged(ByVal sender As Object, ByVal e As HyDrawSystem.AccesryPropertyChangedEventArgs)
        Dim evt As New ObjectAccesryChangedEventArgs
        evt.ObjectChanged = sender
        evt.PropertyChanged = e.PropertyChanged
        evt.AccessryChanged = e.AccessryChanged
        evt.OldValue = e.OldValue

        RaiseEvent AccesryModelDataChanged(Me, evt)

    End Sub
#End Region

#Region "Implementation of ICustomTypeDescriptor"
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        ' Passing True makes TypeDescriptor skip this type's own descriptor and use default
        ' reflection; without it, these calls would loop back into this implementation. The other
        ' delegating members below rely on the same flag.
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

    Private Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function


    Private Function GetEvents(ByVal attributes() As System.Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Function GetEvents1() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        ' The collection itself owns every connection descriptor, so the grid hands the collection
        ' to each descriptor when it reads or writes a value.
        Return Me
    End Function

    Private Function GetProperties(ByVal attributes() As System.Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' Create a collection object to hold property descriptors
        Dim pds As New PropertyDescriptorCollection(Nothing)
        ' Iterate the list of connections
        Dim i As Integer
        ' Builds one descriptor per element, in list order: three connections yield descriptors
        ' for indices 0, 1 and 2. An empty list gives an empty collection.
        For i = 0 To List.Count - 1

            ' Create an array of Attributes that will describe the property.
            Dim attributes2(2) As Attribute
            ' Dim attributes2(2) gives three slots, numbered 0 to 2. The description is fetched
            ' again on each pass, and every entry gets the same editor and converter.
            attributes2(0) = New DescriptionAttribute(oResManager.GetString("EditConnectionProperties"))
            attributes2(1) = New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            attributes2(2) = New TypeConverterAttribute(GetType(HyDrawSystem.ConnectionConverter))

            ' Create a new ConnectionDescriptor object and add it to the 
            ' PropertyDescriptorCollection
            Dim cd As New ConnectionDescriptor(List.Item(i), i, attributes2)
            ' The set is built fresh on every call and reflects the list at that moment, and the
            ' attributes argument plays no part in what is returned.
            pds.Add(cd)
        Next i

        Return pds
    End Function

    Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' Call the overload that returns the customized collection
        ' with a one-element attribute array.
        Return GetProperties(New Attribute(0) {})
    End Function

#End Region


End Class
