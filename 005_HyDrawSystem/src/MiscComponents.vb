' Keeps an ordered list of MiscComponent items, passes each item's change events on as events of
' the collection, and describes the items to a property grid. Add and the indexer setter attach
' nine private handlers to an item, and RemoveItembyNameID and the setter take them off again
' through RemoveItemHandlers. Each handler copies the item's event data into a new argument
' object, puts the item in ObjectChanged, and raises the matching collection event with the
' collection as sender. The ICustomTypeDescriptor members hand most queries to TypeDescriptor, but
' GetProperties turns each list entry into its own ConnectionDescriptor.
Imports System.ComponentModel
Imports System.Collections
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports VestLocalization


Public Class MiscComponents
    Inherits System.Collections.CollectionBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Listeners to these nine events receive the collection as sender and find the item that
    ''' changed in ObjectChanged, so one subscription here covers every item added through Add or
    ''' the indexer.
    ''' </summary>
    Public Event FerruleIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Public Event AccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event AccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    ''' <summary>
    ''' The handlers are attached before the item enters the list and stay attached until
    ''' RemoveItembyNameID or the indexer setter removes them. Adding the same instance twice
    ''' attaches every handler twice, so each of its changes then raises the collection event twice.
    ''' </summary>
    Public Sub Add(ByVal Item As MiscComponent)

        AddHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        AddHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        AddHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        AddHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        AddHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        AddHandler Item.FerruleIDChanged, AddressOf HandleFerruleIDChanged
        AddHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        AddHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        AddHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
        MyBase.List.Add(Item)

    End Sub


    Default Public Property Item(ByVal index As Integer) As MiscComponent
        Get
            ' CType throws InvalidCastException if the entry is not a MiscComponent, and an index
            ' outside 0 to Count - 1 throws before the cast.
            Return (CType(MyBase.List(index), MiscComponent))
        End Get
        Set(ByVal Value As MiscComponent)

            ' A value put in through the indexer gets the same nine subscriptions as one put
            ' in through Add; the item it replaces loses them.
            RemoveItemHandlers(MyBase.List(index))
            AddHandler Value.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
            AddHandler Value.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
            AddHandler Value.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
            AddHandler Value.DisplayStateChanged, AddressOf HandleDisplayStateChanged
            AddHandler Value.ItemIDChanged, AddressOf HandleItemIDChanged
            AddHandler Value.FerruleIDChanged, AddressOf HandleFerruleIDChanged
            AddHandler Value.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
            AddHandler Value.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
            AddHandler Value.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged

            ' The list slot is replaced only after both handler steps have run, so an out-of-range
            ' index fails at the RemoveItemHandlers call with no handlers attached to Value.
            MyBase.List(index) = Value

        End Set
    End Property


    ''' <summary>
    ''' Scans in list order and returns the first item whose Symbol.ShapeID equals the argument, or
    ''' Nothing when none does. The entries are read late-bound as Object, so an entry without a
    ''' Symbol fails at run time rather than at compile time.
    ''' </summary>
    Public ReadOnly Property ItembyNameID(ByVal SymbolNameID As String) As MiscComponent
        Get

            For Each Item As Object In MyBase.List

                If Item.Symbol.ShapeID = SymbolNameID Then
                    Return Item
                End If

            Next

            Return Nothing

        End Get
    End Property


    ''' <summary>
    ''' Only the first match is removed. Exit Sub is required because removing from MyBase.List
    ''' changes the list under the running For Each, and the enumerator would throw
    ''' InvalidOperationException on its next step.
    ''' </summary>
    Public Sub RemoveItembyNameID(ByVal SymbolNameID As String)

        For Each Item As Object In MyBase.List

            If Item.Symbol.ShapeID = SymbolNameID Then
                ' The handlers come off first so the removed item can no longer raise events
                ' through this collection.
                RemoveItemHandlers(Item)
                MyBase.List.Remove(Item)
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' Takes this collection's nine handlers off an item that leaves it.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As MiscComponent)
        ' RemoveHandler does nothing for a delegate that was never attached, so this is harmless
        ' for an item that never received the handlers.
        RemoveHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        RemoveHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        RemoveHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        RemoveHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        RemoveHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        RemoveHandler Item.FerruleIDChanged, AddressOf HandleFerruleIDChanged
        RemoveHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        RemoveHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        RemoveHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
    End Sub
    ''' <summary>
    ''' Every Handle method follows this pattern: sender is the item that raised the event, and it
    ''' becomes ObjectChanged. The property name and old value are copied, and the event is raised
    ''' again with Me as sender.
    ''' </summary>
    Private Sub HandleBalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent BalloonTypeChanged(Me, newargs)
    End Sub

    Private Sub HandleSymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent SymbolTypeChanged(Me, newargs)
    End Sub

    Private Sub HandleItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent ItemIDChanged(Me, newargs)
    End Sub

    Private Sub HandleFerruleIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent FerruleIDChanged(Me, newargs)
    End Sub

    Private Sub HandleDesignDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent DesignDataValeChanged(Me, newargs)
    End Sub

    ''' <summary>
    ''' Display-state changes use their own argument types but copy the same three fields.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
        Dim newargs As New ObjectDiaplayStateChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent DisplayStateChanged(Me, newargs)
    End Sub

    Private Sub HandleModelDataValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim newargs As New ObjectPropertyChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.OldValue = e.OldValue
        RaiseEvent ModelDataValeChanged(Me, newargs)
    End Sub

    ''' <summary>
    ''' Accessory events also copy AccessryChanged, so listeners can tell which accessory of the
    ''' item changed.
    ''' </summary>
    Private Sub HandleAccessoriesItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim newargs As New ObjectAccesryChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.AccessryChanged = e.AccessryChanged
        newargs.OldValue = e.OldValue
        RaiseEvent AccesryItemIDChanged(Me, newargs)
    End Sub

    ''' <summary>
    ''' Identical to the ItemID accessory handler except for the event it raises, which lets
    ''' listeners tell model-data changes apart from ID changes.
    ''' </summary>
    Private Sub HandleAccessoriesMdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim newargs As New ObjectAccesryChangedEventArgs()
        newargs.ObjectChanged = sender
        newargs.PropertyChanged = e.PropertyChanged
        newargs.AccessryChanged = e.AccessryChanged
        newargs.OldValue = e.OldValue
        RaiseEvent AccesryModelDataChanged(Me, newargs)
    End Sub

#Region "ICustomTypeDescriptor impl"
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        ' Passing True as noCustomTypeDesc makes TypeDescriptor read the class's static metadata
        ' and not call back into this descriptor, which would otherwise recurse without end. The
        ' other pass-through members below do the same.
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

    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        ' The collection itself is reported as owner for every descriptor that GetProperties
        ' produces, whatever pd is.
        Return Me
    End Function

    ''' <summary>
    ''' The attributes filter is ignored. One descriptor is built per list entry and given the entry
    ''' and its index, so a list of three items gives three grid rows, for indexes 0, 1 and 2. An
    ''' empty list gives an empty collection.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties

        ' Create a new collection object PropertyDescriptorCollection
        Dim pds As PropertyDescriptorCollection = New PropertyDescriptorCollection((Nothing))
        ' A fresh ResManager is created on each call, so the description text is read from
        ' resources whenever the grid asks for properties.
        Dim resManager As New ResManager
        Dim i As Int32

        For i = 0 To List.Count - 1
            'Create a property descriptor for the property object and add
            'the property descriptor to the PropertyDescriptorCollection instance.
            Dim searchAttributes(2) As Attribute
            ' Every entry gets the same localized description, looked up under this resource key.
            searchAttributes(0) = New DescriptionAttribute(resManager.GetString("EditMiscComponentProperties"))
            ' The editor is given by assembly-qualified type name and is resolved when the grid
            ' needs it, as a UITypeEditor for the row.
            searchAttributes(1) = New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            ' MiscComponentConverter controls how each entry's value is shown and expanded in the
            ' grid.
            searchAttributes(2) = New TypeConverterAttribute(GetType(MiscComponentConverter))
            Dim descriptor As ConnectionDescriptor
            descriptor = New ConnectionDescriptor(List.Item(i), i, searchAttributes)

            pds.Add(descriptor)
        Next

        ' return the PropertyDescriptorCollection
        Return pds
    End Function

    Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties

        ' New Attribute(0) {} creates a one-element array holding Nothing. The overload it calls
        ' ignores the filter, so both overloads return the same descriptors.
        Return GetProperties(New Attribute(0) {})
    End Function
#End Region
End Class
