' Keeps a list of Component objects ordered by each symbol's ItemID and relays their change
' events. Add finds the insertion point with GetIndex. Both Add and the Item setter hook ten
' events of the component to private handlers, which wrap the arguments and re-raise them with the
' collection as sender and the component in ObjectChanged. RemoveItemHandlers unhooks those
' handlers when a component leaves through the setter or RemoveItembyNameID, and lookup and
' removal by name match Symbol.ShapeID. The ICustomTypeDescriptor members let a property grid show
' the collection as one property per component, each with a custom editor and converter.
Imports System.ComponentModel

Public Class Components
    Inherits System.Collections.CollectionBase
    Implements ICustomTypeDescriptor
    ''' <summary>
    ''' Supplies the localized description text given to each per-component property built in
    ''' GetProperties.
    ''' </summary>
    Private oResManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Each event below is raised only by the matching Handle method, with the collection as
    ''' sender, so a listener subscribes once here instead of on every component.
    ''' </summary>
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event AssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataEditValeInvoked(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Public Event AccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event AccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    ''' <summary>
    ''' The same ten subscriptions appear in the Item setter and are undone one for one in
    ''' RemoveItemHandlers; an event hooked here must be added to all three places, or a replaced or
    ''' removed component keeps raising events through this collection.
    ''' </summary>
    Public Sub Add(ByVal Item As Component)
        AddHandler Item.BalloonTypeChanged, AddressOf Me.HandleBalloonTypeChanged
        AddHandler Item.SymbolTypeChanged, AddressOf Me.HandleSymbolTypeChanged
        AddHandler Item.DesignDataValeChanged, AddressOf Me.HandleDesignDataValeChanged
        AddHandler Item.DisplayStateChanged, AddressOf Me.HandleDisplayStateChanged
        AddHandler Item.ItemIDChanged, AddressOf Me.HandleItemIDChanged
        AddHandler Item.AssemblyIDChanged, AddressOf Me.HandleAssemblyIDChanged
        AddHandler Item.ModelDataValeChanged, AddressOf Me.HandleModelDataValueChanged
        AddHandler Item.ModelDataEditValeInvoked, AddressOf Me.HandleModelDataEditValueInvoked
        AddHandler Item.AccesryModelDataChanged, AddressOf Me.HandleAccessoriesMdoelDataValueChanged
        AddHandler Item.AccesryItemIDChanged, AddressOf Me.HandleAccessoriesItemIDChanged

        ' The position depends only on Symbol.ItemID.Value at insertion time; a later ItemID
        ' change is relayed through ItemIDChanged but does not move the component.
        Dim ItemID As String = Item.Symbol.ItemID.Value
        List.Insert(GetIndex(ItemID), Item)
    End Sub


    ''' <summary>
    ''' Returns the index of the first existing component for which
    ''' IsGreaterInPosition_Component(ItemID, its ID) is False, so the new component goes in front
    ''' of it. If the test is True for every entry, the result is Count and the component is
    ''' appended. Example: with three entries where the test gives True, True, False, the result is
    ''' 2.
    ''' </summary>
    Private Function GetIndex(ByVal ItemID As String) As Integer
        Dim i As Integer
        Dim dwCount As Integer
        dwCount = Count
        ' An empty list gives 0, the only valid insertion index.
        If dwCount = 0 Then
            GetIndex = dwCount
            Exit Function
        End If
        For i = 0 To dwCount - 1
            Dim CompareID As String = List.Item(i).Symbol.ItemID.Value
            If Not IsGreaterInPosition_Component(ItemID, CompareID) Then
                GetIndex = i
                Exit Function
            End If
        Next i
        GetIndex = dwCount
    End Function

    Default Public Property Item(ByVal index As Integer) As Component
        Get
            Item = CType(List(index), Component)
        End Get
        Set(ByVal Value As Component)
            ' The old component is unhooked first so it stops relaying events once replaced; an
            ' index outside the list throws here, before any handler is attached to Value.
            RemoveItemHandlers(CType(List(index), Component))
            AddHandler Value.BalloonTypeChanged, AddressOf Me.HandleBalloonTypeChanged
            AddHandler Value.SymbolTypeChanged, AddressOf Me.HandleSymbolTypeChanged
            AddHandler Value.DesignDataValeChanged, AddressOf Me.HandleDesignDataValeChanged
            AddHandler Value.DisplayStateChanged, AddressOf Me.HandleDisplayStateChanged
            AddHandler Value.ItemIDChanged, AddressOf Me.HandleItemIDChanged
            AddHandler Value.AssemblyIDChanged, AddressOf Me.HandleAssemblyIDChanged
            AddHandler Value.ModelDataValeChanged, AddressOf Me.HandleModelDataValueChanged
            AddHandler Value.ModelDataEditValeInvoked, AddressOf Me.HandleModelDataEditValueInvoked
            AddHandler Value.AccesryModelDataChanged, AddressOf Me.HandleAccessoriesMdoelDataValueChanged
            AddHandler Value.AccesryItemIDChanged, AddressOf Me.HandleAccessoriesItemIDChanged

            List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans in list order and returns the first component whose Symbol.ShapeID equals the given
    ''' string, or Nothing when none matches; members are resolved by late binding through Object.
    ''' </summary>
    Public ReadOnly Property ItembyNameID(ByVal SymbolNameID As String) As Component
        Get
            Dim vntObject As Object
            For Each vntObject In List
                If vntObject.Symbol.ShapeID = SymbolNameID Then
                    ItembyNameID = vntObject
                    Exit Property
                End If
            Next
            ItembyNameID = Nothing
        End Get
    End Property

    ''' <summary>
    ''' Removes only the first match; when nothing matches, the list is left unchanged.
    ''' </summary>
    Public Sub RemoveItembyNameID(ByVal SymbolNameID As String)
        Dim vntObject As Object
        For Each vntObject In List
            If vntObject.Symbol.ShapeID = SymbolNameID Then
                RemoveItemHandlers(vntObject)
                ' Leaving right after Remove matters: the change invalidates the list's
                ' enumerator, and continuing the For Each would throw.
                List.Remove(vntObject)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes this collection's handlers off a component that leaves it, so its changes are no
    ''' longer passed on.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As Component)
        ' RemoveHandler needs the same event and handler pairs used when subscribing; a mismatched
        ' pair is ignored without error, which leaves the component hooked.
        RemoveHandler Item.BalloonTypeChanged, AddressOf Me.HandleBalloonTypeChanged
        RemoveHandler Item.SymbolTypeChanged, AddressOf Me.HandleSymbolTypeChanged
        RemoveHandler Item.DesignDataValeChanged, AddressOf Me.HandleDesignDataValeChanged
        RemoveHandler Item.DisplayStateChanged, AddressOf Me.HandleDisplayStateChanged
        RemoveHandler Item.ItemIDChanged, AddressOf Me.HandleItemIDChanged
        RemoveHandler Item.AssemblyIDChanged, AddressOf Me.HandleAssemblyIDChanged
        RemoveHandler Item.ModelDataValeChanged, AddressOf Me.HandleModelDataValueChanged
        RemoveHandler Item.ModelDataEditValeInvoked, AddressOf Me.HandleModelDataEditValueInvoked
        RemoveHandler Item.AccesryModelDataChanged, AddressOf Me.HandleAccessoriesMdoelDataValueChanged
        RemoveHandler Item.AccesryItemIDChanged, AddressOf Me.HandleAccessoriesItemIDChanged
    End Sub

    ''' <summary>
    ''' Each handler copies the sender into ObjectChanged, along with the property name and old
    ''' value from the component's arguments, then re-raises with Me as sender, so a listener on the
    ''' collection can tell which component changed.
    ''' </summary>
    Private Sub HandleBalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent BalloonTypeChanged(Me, ea)
    End Sub

    Private Sub HandleSymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent SymbolTypeChanged(Me, ea)
    End Sub

    Private Sub HandleAssemblyIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent AssemblyIDChanged(Me, ea)
    End Sub

    Private Sub HandleItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent ItemIDChanged(Me, ea)
    End Sub

    Private Sub HandleDesignDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent DesignDataValeChanged(Me, ea)
    End Sub

    ''' <summary>
    ''' Display state changes use their own argument types but are copied the same way.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
        Dim ea As New ObjectDiaplayStateChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent DisplayStateChanged(Me, ea)
    End Sub

    Private Sub HandleModelDataValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent ModelDataValeChanged(Me, ea)
    End Sub

    Private Sub HandleModelDataEditValueInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent ModelDataEditValeInvoked(Me, ea)
    End Sub

    ''' <summary>
    ''' Accessory events also carry AccessryChanged, copied so listeners can tell which accessory of
    ''' the component changed.
    ''' </summary>
    Private Sub HandleAccessoriesItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim ea As New ObjectAccesryChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.AccessryChanged = e.AccessryChanged
        ea.OldValue = e.OldValue
        RaiseEvent AccesryItemIDChanged(Me, ea)
    End Sub

    Private Sub HandleAccessoriesMdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        Dim ea As New ObjectAccesryChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.AccessryChanged = e.AccessryChanged
        ea.OldValue = e.OldValue
        RaiseEvent AccesryModelDataChanged(Me, ea)
    End Sub
    ''' <summary>
    ''' Passing True as noCustomTypeDesc makes TypeDescriptor ignore this class's own
    ''' ICustomTypeDescriptor, so these pass-through members give default reflection results without
    ''' calling back into themselves.
    ''' </summary>
    Private Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetAttributes() As AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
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
    Private Function GetEvents(ByVal attributes() As Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    Private Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' Returning the collection means the descriptors built in GetProperties are evaluated against
    ''' it rather than against a single component.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' Ignores the attributes filter and yields one descriptor per component, in list order, built
    ''' from the component and its index i.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pds As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
        Dim attrs As Attribute()
        For i As Integer = 0 To List.Count - 1
            ' ReDim gives each descriptor a fresh three-element array, so descriptors never share
            ' or overwrite one another's attributes.
            ReDim attrs(2)
            attrs(0) = New System.ComponentModel.DescriptionAttribute(oResManager.GetString("EditComponentProperties"))
            ' The editor is named by its assembly-qualified type string with UITypeEditor as the
            ' base, which is how a property grid finds the editor to open for each entry.
            attrs(1) = New EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            attrs(2) = New TypeConverterAttribute(GetType(ComponentConverter))
            Dim pd As ComponentDescriptor = New ComponentDescriptor(List.Item(i), i, attrs)
            pds.Add(pd)
        Next i
        Return pds
    End Function
    Private Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' The cast is needed because the implementing methods are Private and reachable only
        ' through the interface; the one-element array passed in has no effect, since the overload
        ' ignores it.
        Return CType(Me, ICustomTypeDescriptor).GetProperties(New Attribute(0) {})
    End Function
End Class
