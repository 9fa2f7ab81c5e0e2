''' <summary>
''' Keeps an ordered list of Accessory objects, passes their change events on and shows each one as
''' a property in a property grid. Add places a new item by ItemID or NameID, walking the list until
''' IsGreaterInPosition no longer ranks the new key higher, so the order holds only while the list
''' is already sorted on that same key; Sort rebuilds the order in place. An accessory that enters
''' through Add (while AddHandles is True) or through an indexer setter gets three handlers that
''' re-raise its events with the collection as sender. RemoveAll, RemoveItem and the indexer setters
''' take those handlers off again. The ICustomTypeDescriptor members expose one AccessoryDescriptor
''' per item, keyed by its position.
''' </summary>
Public Class Accessories
    Inherits System.Collections.CollectionBase
    Implements System.ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' Only Add reads this flag: when it is False, items added there raise nothing through the
    ''' collection, while the indexer setters still subscribe and removals still unsubscribe.
    ''' </summary>
    Public AddHandles As Boolean = True
    ''' <summary>
    ''' The three events carry the collection as sender, and the accessory that fired goes in
    ''' AccessryChanged.
    ''' </summary>
    Public Event MdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Public Event MdoelDataEditValueInvoked(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    ''' <summary>
    ''' Used only to fetch the localized description text shown for each accessory in GetProperties.
    ''' </summary>
    Private oResManager As New VestLocalization.ResManager

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property

    Default Public Property Item(ByVal index As Integer) As Accessory
        Get
            Return CType(List(index), Accessory)
        End Get
        Set(ByVal Value As Accessory)
            ' The outgoing item is unsubscribed first, so it no longer raises events through this
            ' collection once it has been replaced.
            RemoveItemHandlers(List(index))
            AddHandler Value.MdoelDataValueChanged, AddressOf Me.HandleModelDataValueChanged
            AddHandler Value.MdoelDataEditValueInvoked, AddressOf Me.HandleModelDataEditValueInvoked
            AddHandler Value.ItemIDChanged, AddressOf Me.HandleItemIDChanged
            List(index) = Value
        End Set
    End Property

    Default Public Property Item(ByVal NameID As String) As Accessory
        Get
            Return CType(List(IndexOfNameID(NameID)), Accessory)
        End Get
        Set(ByVal Value As Accessory)
            ' IndexOfNameID returns -1 for an unknown name, so List(-1) below throws before any
            ' handler is touched.
            Dim index As Integer = IndexOfNameID(NameID)
            RemoveItemHandlers(List(index))
            AddHandler Value.MdoelDataValueChanged, AddressOf Me.HandleModelDataValueChanged
            AddHandler Value.MdoelDataEditValueInvoked, AddressOf Me.HandleModelDataEditValueInvoked
            AddHandler Value.ItemIDChanged, AddressOf Me.HandleItemIDChanged
            List(index) = Value
        End Set
    End Property

    Public Sub Add(ByVal Item As Accessory, Optional ByVal IsItemIDSort As Boolean = False)
        '要先加入事件才會抓到
        If AddHandles = True Then
            AddHandler Item.MdoelDataValueChanged, AddressOf Me.HandleModelDataValueChanged
            AddHandler Item.MdoelDataEditValueInvoked, AddressOf Me.HandleModelDataEditValueInvoked
            AddHandler Item.ItemIDChanged, AddressOf Me.HandleItemIDChanged
        End If
        Dim ItemIDString As String = Item.ItemID.Value
        Dim NameIDString As String = Item.NameID
        ' ItemID ordering is used only when asked for and the ID is not blank. A blank ItemID with
        ' IsItemIDSort True falls through to the append at the end, because the NameID branch
        ' needs IsItemIDSort False.
        If ItemIDString.Trim <> String.Empty And IsItemIDSort = True Then
            List.Insert(GetIndex(ItemIDString), Item)
        Else
            If NameIDString.Trim <> String.Empty And IsItemIDSort = False Then
                List.Insert(GetIndexByNameID(NameIDString), Item)
            Else
                ' Neither key applies, so the item goes to the end.
                List.Insert(Count, Item)
            End If
        End If
    End Sub

    Private Function GetIndex(ByVal ItemID As String) As Integer
        ' An empty list gives 0. Otherwise the result is the first slot whose ID the new ID does
        ' not test greater than, so on a tie the new item lands before the existing one, and if it
        ' tests greater than every ID it lands at Count.
        Dim SortCount As Integer = Count
        If SortCount = 0 Then
            Return SortCount
        Else
            For index As Integer = 0 To SortCount - 1
                Dim StringTemp As String
                StringTemp = CStr(List.Item(index).ItemID.Value)
                ' For example, if the new ID tests greater than the ID at slot 0 but not the one
                ' at slot 1, the method returns 1 and Add inserts between them.
                If Not IsGreaterInPosition(ItemID, StringTemp) Then
                    Return index
                End If
            Next
            Return SortCount
        End If
    End Function

    ''' <summary>
    ''' Same search as GetIndex but on NameID: the first accessory whose name does not test greater.
    ''' </summary>
    Private Function GetIndexByNameID(ByVal NameID As String) As Integer
        Dim SortCount As Integer = Count
        If SortCount = 0 Then
            Return SortCount
        Else
            For index As Integer = 0 To SortCount - 1
                Dim StringTemp As String
                StringTemp = CStr(List.Item(index).NameID)
                If Not IsGreaterInPosition(NameID, StringTemp) Then
                    Return index
                End If
            Next
            Return SortCount
        End If
    End Function

    ''' <summary>
    ''' The index of the accessory with this name, or -1 (the string indexer then throws).
    ''' </summary>
    Private Function IndexOfNameID(ByVal NameID As String) As Integer
        For index As Integer = 0 To Count - 1
            If List.Item(index).NameID = NameID Then Return index
        Next
        Return -1
    End Function

    Public Sub Sort(Optional ByVal ItemIDSort As Boolean = False)
        If ItemIDSort = True Then
            ' Both sorts swap items in place and create no new list; equal keys can change their
            ' relative order.
            SortItemIDAscending()
        Else
            SortNameIDAscending()
        End If
    End Sub

    Private Sub SortItemIDAscending()
        Dim SortCount As Integer = Count
        ' Each pass i compares the item now at i with every later item and swaps whenever it tests
        ' greater. StringTemp then follows the new occupant, so after the pass slot i holds an
        ' item that no later item tests lower than.
        For i As Integer = 0 To SortCount - 1
            Dim StringTemp As String
            StringTemp = CStr(List.Item(i).ItemID.Value)
            For j As Integer = i + 1 To SortCount - 1
                Dim StringTemp2 As String
                StringTemp2 = CStr(List.Item(j).ItemID.Value)
                If IsGreaterInPosition(StringTemp, StringTemp2) Then
                    Dim AccessoryTemp As Accessory = List.Item(i)
                    List.Item(i) = List.Item(j)
                    List.Item(j) = AccessoryTemp
                    ' Without this update, later comparisons in the pass would use the key of the
                    ' item that was just moved away.
                    StringTemp = StringTemp2
                End If
            Next
        Next
    End Sub

    Private Sub SortNameIDAscending()
        Dim SortCount As Integer = Count
        ' Same exchange pattern as SortItemIDAscending, keyed on NameID.
        For i As Integer = 0 To SortCount - 1
            Dim StringTemp As String
            StringTemp = CStr(List.Item(i).NameID)
            For j As Integer = i + 1 To SortCount - 1
                Dim StringTemp2 As String
                StringTemp2 = CStr(List.Item(j).NameID)
                If IsGreaterInPosition(StringTemp, StringTemp2) Then
                    Dim AccessoryTemp As Accessory = List.Item(i)
                    List.Item(i) = List.Item(j)
                    List.Item(j) = AccessoryTemp
                    StringTemp = StringTemp2
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Takes this collection's handlers off an accessory that leaves it.
    ''' </summary>
    Private Sub RemoveItemHandlers(ByVal Item As Accessory)
        RemoveHandler Item.MdoelDataValueChanged, AddressOf Me.HandleModelDataValueChanged
        RemoveHandler Item.MdoelDataEditValueInvoked, AddressOf Me.HandleModelDataEditValueInvoked
        RemoveHandler Item.ItemIDChanged, AddressOf Me.HandleItemIDChanged
    End Sub

    Public Sub RemoveAll()
        ' Handlers come off before Clear drops the references, so removed accessories stop raising
        ' events here.
        For Each Item As Accessory In List
            RemoveItemHandlers(Item)
        Next
        List.Clear()
    End Sub

    Public Sub RemoveItem(ByVal Item As Accessory)
        Try
            ' CollectionBase's List.Remove throws for an item that is not in the list. The empty
            ' Catch swallows that, along with any failure while renumbering, and steps already
            ' done are not undone.
            List.Remove(Item)
            RemoveItemHandlers(Item)
            UpdateAccessoryIndex(Item)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passing False removes the item and its handlers but leaves the other NameIDs unchanged.
    ''' </summary>
    Public Sub RemoveItem(ByVal Item As Accessory, ByVal UpdateIndex As Boolean)
        Try
            List.Remove(Item)
            RemoveItemHandlers(Item)
            If UpdateIndex = True Then
                UpdateAccessoryIndex(Item)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateAccessoryIndex(ByVal Item As Accessory)
        ' The removed item's name finds where renumbering starts: the first remaining item whose
        ' name the removed name does not test greater than.
        Dim StartIndex As Integer = GetIndexByNameID(Item.NameID)
        For index As Integer = StartIndex To List.Count - 1
            Dim Offset As Integer
            ' Each name from that point on must be "AccessoryID" followed by a number, which drops
            ' by one. If the search lands on AccessoryID3, it becomes AccessoryID2, AccessoryID4
            ' becomes AccessoryID3, and so on. A remainder that is not numeric throws, and
            ' RemoveItem's Catch absorbs it.
            Offset = CStr(List.Item(index).NameID).Replace("AccessoryID", "") - 1
            List.Item(index).NameID = "AccessoryID" & CStr(Offset)
        Next
    End Sub

    ''' <summary>
    ''' Each delegate passes True so TypeDescriptor uses the default reflection and does not call
    ''' back into this custom descriptor, which would recurse.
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

    Private Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Private Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Private Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' Every property in the grid belongs to the collection, because the descriptors read and write
    ''' items through their index.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    Private Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' The attribute filter is ignored, and an empty list yields an empty collection.
        Dim pds As System.ComponentModel.PropertyDescriptorCollection = New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        For i As Integer = 0 To List.Count - 1
            ' A fresh three-element array for each item gives every row the localized description,
            ' the BlockEditorButtons editor and the AccessoryConverter.
            Dim attributess(2) As System.Attribute
            attributess(0) = New System.ComponentModel.DescriptionAttribute(oResManager.GetString("EditAccessory"))
            attributess(1) = New System.ComponentModel.EditorAttribute(GetType(HyDrawSystem.BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            attributess(2) = New System.ComponentModel.TypeConverterAttribute(GetType(HyDrawSystem.AccessoryConverter))

            Dim pd As AccessoryDescriptor
            ' The position i is stored with the item, so rows follow the current list order; after
            ' a sort or removal the grid must ask for properties again.
            pd = New AccessoryDescriptor(List.Item(i), i, attributess)
            pds.Add(pd)
        Next
        Return pds
    End Function

    Private Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' A one-element array holding Nothing is passed; the overload above does not read it.
        Dim attribute(0) As System.Attribute
        Return Me.GetProperties(attribute)
    End Function

    Private Sub HandleModelDataValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        Dim args As New AccesryPropertyChangedEventArgs
        ' The cast throws if anything other than an Accessory raises the item event.
        args.AccessryChanged = CType(sender, Accessory)
        args.PropertyChanged = e.PropertyChanged
        args.OldValue = e.OldValue
        RaiseEvent MdoelDataValueChanged(Me, args)
    End Sub

    Private Sub HandleModelDataEditValueInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        ' Same wrapping as HandleModelDataValueChanged, but for the edit-invoked event.
        Dim args As New AccesryPropertyChangedEventArgs
        args.AccessryChanged = CType(sender, Accessory)
        args.PropertyChanged = e.PropertyChanged
        args.OldValue = e.OldValue
        RaiseEvent MdoelDataEditValueInvoked(Me, args)
    End Sub

    Private Sub HandleItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        ' Same wrapping again, re-raised as the collection's ItemIDChanged.
        Dim args As New AccesryPropertyChangedEventArgs
        args.AccessryChanged = CType(sender, Accessory)
        args.PropertyChanged = e.PropertyChanged
        args.OldValue = e.OldValue
        RaiseEvent ItemIDChanged(Me, args)
    End Sub
End Class
