''' <summary>
''' Holds the drawing's ports in the order they are added and forwards each port's change events
''' under its own events.
''' </summary>
Public Class Ports
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Each event re-raises the matching event of a stored port, with this collection as the sender
    ''' and the port in ObjectChanged, so listeners need one subscription for all ports.
    ''' </summary>
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event DisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Public Event AccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event AccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)

    ''' <summary>
    ''' All eight handlers are attached before the port is stored. A port passed twice gets every
    ''' handler twice, so each of its changes is raised twice. A Nothing port fails at the first
    ''' AddHandler, before the list changes.
    ''' </summary>
    Public Sub Add(ByVal Item As Port)
        AddHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        AddHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        AddHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        AddHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        AddHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        AddHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        AddHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        AddHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
        List.Add(Item)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Port
        Get
            ' The index is checked by the underlying list, so a value outside 0 to Count minus one
            ' throws there.
            Return CType(List(index), Port)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first port whose Symbol.ShapeID equals SymbolNameID, or Nothing.
    ''' </summary>
    Public ReadOnly Property ItembyNameID(ByVal SymbolNameID As String) As Port
        Get
            ' The scan runs in insertion order and stops at the first match, so with duplicate
            ' ShapeIDs only the earliest port is found. Every port's Symbol must be set, or
            ' reading ShapeID throws.
            For Each oPort As Port In List
                If oPort.Symbol.ShapeID = SymbolNameID Then Return oPort
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' An unknown SymbolNameID does nothing. With duplicate ShapeIDs, only the first matching port
    ''' is removed per call.
    ''' </summary>
    Public Sub RemoveItembyNameID(ByVal SymbolNameID As String)
        Dim oPort As Port = ItembyNameID(SymbolNameID)
        ' The handlers come off before the port leaves the list, so the removed port no longer
        ' raises events through this collection.
        If oPort IsNot Nothing Then RemoveItemHandlers(oPort) : List.Remove(oPort)
    End Sub

    ''' <summary>
    ''' Takes this collection's handlers off a port that leaves it.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As Port)
        ' Each line must name the same event and handler as its AddHandler in Add, or that
        ' subscription stays attached. A new forwarded event needs a line in both places.
        RemoveHandler Item.BalloonTypeChanged, AddressOf HandleBalloonTypeChanged
        RemoveHandler Item.SymbolTypeChanged, AddressOf HandleSymbolTypeChanged
        RemoveHandler Item.DesignDataValeChanged, AddressOf HandleDesignDataValeChanged
        RemoveHandler Item.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        RemoveHandler Item.ItemIDChanged, AddressOf HandleItemIDChanged
        RemoveHandler Item.ModelDataValeChanged, AddressOf HandleModelDataValueChanged
        RemoveHandler Item.AccesryModelDataChanged, AddressOf HandleAccessoriesMdoelDataValueChanged
        RemoveHandler Item.AccesryItemIDChanged, AddressOf HandleAccessoriesItemIDChanged
    End Sub

    ''' <summary>
    ''' Each of these five handlers shares ObjectArgs, so the forwarded arguments always hold the
    ''' port, the property name and the old value.
    ''' </summary>
    Private Sub HandleBalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent BalloonTypeChanged(Me, ObjectArgs(sender, e))
    End Sub
    Private Sub HandleSymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent SymbolTypeChanged(Me, ObjectArgs(sender, e))
    End Sub
    Private Sub HandleItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent ItemIDChanged(Me, ObjectArgs(sender, e))
    End Sub
    Private Sub HandleDesignDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent DesignDataValeChanged(Me, ObjectArgs(sender, e))
    End Sub
    Private Sub HandleModelDataValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent ModelDataValeChanged(Me, ObjectArgs(sender, e))
    End Sub
    ''' <summary>
    ''' Wraps a port's event: the port goes in ObjectChanged and the collection becomes the sender.
    ''' </summary>
    Private Function ObjectArgs(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) As ObjectPropertyChangedEventArgs
        ' Only ObjectChanged, PropertyChanged and OldValue are filled. Any other field of the new
        ' arguments keeps its default.
        Dim ea As New ObjectPropertyChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        Return ea
    End Function

    ''' <summary>
    ''' Display-state changes use their own argument types, so they are copied here instead of going
    ''' through ObjectArgs.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
        Dim ea As New ObjectDiaplayStateChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.OldValue = e.OldValue
        RaiseEvent DisplayStateChanged(Me, ea)
    End Sub

    Private Sub HandleAccessoriesItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        ' Both accessory events share AccessoryArgs and differ only in which event is raised.
        RaiseEvent AccesryItemIDChanged(Me, AccessoryArgs(sender, e))
    End Sub
    Private Sub HandleAccessoriesMdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
        RaiseEvent AccesryModelDataChanged(Me, AccessoryArgs(sender, e))
    End Sub
    ''' <summary>
    ''' This works like ObjectArgs but also carries AccessryChanged, so listeners learn which
    ''' accessory of the port changed.
    ''' </summary>
    Private Function AccessoryArgs(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs) As ObjectAccesryChangedEventArgs
        Dim ea As New ObjectAccesryChangedEventArgs()
        ea.ObjectChanged = sender
        ea.PropertyChanged = e.PropertyChanged
        ea.AccessryChanged = e.AccessryChanged
        ea.OldValue = e.OldValue
        Return ea
    End Function
End Class
