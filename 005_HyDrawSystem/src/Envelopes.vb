' Keeps Envelope objects in a list, placing each new one by comparing its symbol's item ID with
' those already stored, and relays every envelope's change events as events of the collection. Add
' picks a position with GetIndex and subscribes nine handlers; the indexer setter and
' RemoveItembyNameID take them off envelopes that leave through RemoveItemHandlers. Each Handle
' method copies the envelope's event data into a new args object, with the envelope as
' ObjectChanged, and raises the matching event with the collection as sender. The
' ICustomTypeDescriptor part shows each element to a property grid as its own property, with an
' editor button and a converter.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class Envelopes
    Inherits CollectionBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Listeners get the collection as sender; the envelope that changed is in e.ObjectChanged.
    ''' </summary>
    Public Event AssemblyIDChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event ItemIDChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event BalloonTypeChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event SymbolTypeChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event DesignDataValeChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataValeChanged(sender As Object, e As ObjectPropertyChangedEventArgs)
    Public Event DisplayStateChanged(sender As Object, e As ObjectDiaplayStateChangedEventArgs)
    Public Event AccesryItemIDChanged(sender As Object, e As ObjectAccesryChangedEventArgs)
    Public Event AccesryModelDataChanged(sender As Object, e As ObjectAccesryChangedEventArgs)

    ''' <summary>
    ''' Handlers are attached before the insert, so the envelope relays its events as soon as it is
    ''' in the list. Nothing checks for duplicates: adding the same envelope twice stores it twice
    ''' and subscribes each handler twice, so each of its changes is raised twice.
    ''' </summary>
    Sub Add(ByVal Item As HyDrawSystem.Envelope)

        AddHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        AddHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        AddHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        AddHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        AddHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        AddHandler Item.AssemblyIDChanged, AddressOf HandleAssemblyIDChanged
        AddHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        AddHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        AddHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
        ' Item.Symbol and its ItemID must be set, because the position comes from ItemID.Value.
        List.Insert(GetIndex(Item.Symbol.ItemID.Value), Item)
    End Sub

    ''' <summary>
    ''' Scans from the front and returns the first index i for which IsGreaterInPosition(new ID, ID
    ''' at i) is False, so the new envelope goes just before that element. If the calls return True,
    ''' True, False for the first three elements, the result is 2.
    ''' </summary>
    Private Function GetIndex(ItemID As String) As Integer
        Dim ItemCount = Count()
        ' An empty list gives position 0.
        If ItemCount = 0 Then Return ItemCount
        For i = 0 To ItemCount - 1
            Dim CompareID As String = List(i).Symbol.ItemID.Value
            If Not IsGreaterInPosition(ItemID, CompareID) Then
                Return i
            End If
        Next
        ' The new ID passed every comparison, so the envelope is appended at the end.
        Return ItemCount
    End Function
    ''' <summary>
    ''' The setter places value at the given index as is. It does not re-sort. The envelope it
    ''' replaces no longer passes on its changes.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Envelope
        Get
            Return List.Item(index)
        End Get
        Set(ByVal value As Envelope)

            ' Handlers come off the old envelope first. An index out of range throws here, before
            ' anything is attached to value. Assigning the envelope already at that index leaves
            ' it with exactly one set of handlers, since removal comes before the new AddHandler
            ' calls.
            RemoveItemHandlers(List.Item(index))
            AddHandler value.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
            AddHandler value.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
            AddHandler value.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
            AddHandler value.DisplayStateChanged, AddressOf HandleDisplayStateChanged
            AddHandler value.ItemIDChanged, AddressOf HandleItemIDChanged
            AddHandler value.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
            AddHandler value.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
            AddHandler value.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
            AddHandler value.AssemblyIDChanged, AddressOf HandleAssemblyIDChanged
            List.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search on Symbol.ShapeID that returns the first match, or Nothing when no element
    ''' matches. Members are reached late-bound through Object.
    ''' </summary>
    Public ReadOnly Property ItembyNameID(ByVal SymbolNameID As String) As Envelope
        Get
            For Each item As Object In List
                If item.Symbol.ShapeID = SymbolNameID Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Removes only the first envelope whose ShapeID matches. Without a match it does nothing.
    ''' </summary>
    Public Sub RemoveItembyNameID(ByVal SymbolNameID As String)
        For Each item As Object In List
            If item.Symbol.ShapeID = SymbolNameID Then
                RemoveItemHandlers(item)
                List.Remove(item)
                ' Leaving right after the removal is required. Changing List while its For Each
                ' enumerator is still in use makes the next step of the loop throw.
                Exit Sub
            End If
        Next
    End Sub


    ''' <summary>
    ''' Takes this collection's handlers off an envelope that leaves it.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As HyDrawSystem.Envelope)
        RemoveHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        RemoveHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        RemoveHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        RemoveHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        RemoveHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        RemoveHandler Item.AssemblyIDChanged, AddressOf HandleAssemblyIDChanged
        RemoveHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        RemoveHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        RemoveHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
    End Sub

    ''' <summary>
    ''' Each relay handler follows the same pattern: a new args object is built so that listeners
    ''' see which envelope changed (sender), which property changed and its old value.
    ''' </summary>
    Private Sub HandleBalloonTypeChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent BalloonTypeChanged(Me, evnt)
    End Sub
    Private Sub HandleSymbolTypeChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent SymbolTypeChanged(Me, evnt)
    End Sub
    Private Sub HandleAssemblyIDChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent AssemblyIDChanged(Me, evnt)
    End Sub
    Private Sub HandleItemIDChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent ItemIDChanged(Me, evnt)
    End Sub
    Private Sub HandleDesignDataValeChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent DesignDataValeChanged(Me, evnt)
    End Sub
    ''' <summary>
    ''' Display-state changes arrive in their own args type and go out as
    ''' ObjectDiaplayStateChangedEventArgs, with the same three fields copied.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, e As DiaplayStateChangedEventArgs)
        Dim evnt As New ObjectDiaplayStateChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent DisplayStateChanged(Me, evnt)
    End Sub
    Private Sub HandleModelDataValueChanged(ByVal sender As Object, e As PropertyValueChangedEventArgs)
        Dim evnt As New ObjectPropertyChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.OldValue = e.OldValue
        RaiseEvent ModelDataValeChanged(Me, evnt)
    End Sub

    ''' <summary>
    ''' Accessory events also carry AccessryChanged, which is copied along with the property name
    ''' and old value.
    ''' </summary>
    Private Sub HandleAccessoriesItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim evnt As New ObjectAccesryChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.AccessryChanged = e.AccessryChanged
        evnt.OldValue = e.OldValue
        RaiseEvent AccesryItemIDChanged(Me, evnt)
    End Sub

    Private Sub HandleAccessoriesMdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim evnt As New ObjectAccesryChangedEventArgs
        evnt.ObjectChanged = sender
        evnt.PropertyChanged = e.PropertyChanged
        evnt.AccessryChanged = e.AccessryChanged
        evnt.OldValue = e.OldValue
        RaiseEvent AccesryModelDataChanged(Me, evnt)
    End Sub

#Region "Implements ICustomTypeDescriptor"

    ''' <summary>
    ''' Every descriptor call passes True for noCustomTypeDesc. TypeDescriptor then describes the
    ''' type by reflection instead of calling back into this ICustomTypeDescriptor, which would
    ''' recurse.
    ''' </summary>
    Private Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Private Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function
    Private Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Private Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Private Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Private Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Private Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Function GetEvents1() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' Every property descriptor is owned by the collection itself, not by the envelope it stands
    ''' for.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function


    ''' <summary>
    ''' Dim attrs(0) makes a one-element array whose only entry is Nothing. GetProperties never
    ''' reads its attributes argument, so the result is the same as with any filter.
    ''' </summary>
    Private Function GetProperties1() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim attrs(0) As Attribute

        Return Me.GetProperties(attrs)
    End Function

    ''' <summary>
    ''' Builds one property per stored envelope, in list order, so an empty collection gives an
    ''' empty PropertyDescriptorCollection.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pdc As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

        ' A new ResManager is made on every call, and the localized description is looked up again
        ' for each element.
        Dim rm As New VestLocalization.ResManager

        For i As Integer = 0 To Me.List.Count - 1

            ' attrs(2) declares three slots, and a fresh array is made for each element so that no
            ' descriptor shares attribute instances with another.
            Dim attrs(2) As System.Attribute

            attrs(0) = New System.ComponentModel.DescriptionAttribute(rm.GetString("EditEnvelopeProperties"))
            ' The editor is given by assembly-qualified name, with UITypeEditor as its base type.
            ' This is what puts an editor button on each row of the grid.
            attrs(1) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName(), GetType(UITypeEditor))
            attrs(2) = New System.ComponentModel.TypeConverterAttribute(GetType(EnvelopeConverter))


            ' The position i is passed along with the element, so a descriptor matches its
            ' envelope only until the list is reordered or changed.
            pdc.Add(New EnvelopeDescriptor(Me.List(i), i, attrs))


        Next

        Return pdc
    End Function

#End Region


End Class
