' Keeps a SortKey-ordered list of PropertySpec entries and presents them to a property grid,
' together with descriptor classes that each show one object as a single grid row. Properties
' attaches its handlers to each entry's ValueChanged and EditValueFromMasterListInvoked events
' when the entry is stored through AddProperty or an Item setter, and detaches them on replacement
' or removal. It raises both events again with itself as sender. Its GetProperties builds a new
' PropertySpecDescriptor for every entry on every call. Each descriptor class keeps a reference to
' its object and returns that reference from GetValue, and its SetValue and ResetValue bodies are
' empty.
Option Strict Off
Option Explicit On

Imports System.Drawing.Design
Imports System.Reflection
Imports VestLocalization
Imports System.ComponentModel

''' <summary>
''' The entries live in CollectionBase's List, whose Item returns Object. Because Option Strict is
''' Off, calls such as List.Item(i).InternalName and SortKey are late bound and are resolved only at
''' run time.
''' </summary>
Public Class Properties
    Inherits CollectionBase
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Raised only for entries stored through AddProperty or an Item setter, since those are the
    ''' only paths that attach HandleValueChanged. The event args come from the entry unchanged.
    ''' </summary>
    Public Event PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event PropertyEditValueFromMasterListInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)

    Public ReadOnly Property PropertyCount() As Integer
        Get
            Return List.Count
        End Get
    End Property


    ''' <summary>
    ''' The getter returns Nothing for any index at or above Count, so an empty list or index 3 in a
    ''' three-entry list gives Nothing. A negative index passes the check and makes List.Item throw.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As PropertySpec
        Get
            'sanity check
            If (List.Count > 0) And (index < List.Count) Then
                Item = CType(List.Item(index), PropertySpec)
            Else
                Item = Nothing
            End If
        End Get
        Set(ByVal Value As PropertySpec)
            ' Value must not be Nothing, because its events are wired before it is stored. The
            ' entry it replaces is unwired first.
            RemoveHandler CType(List.Item(index), PropertySpec).ValueChanged, AddressOf HandleValueChanged
            RemoveHandler CType(List.Item(index), PropertySpec).EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked
            ' The setter has no range check, so the index must already be valid, because the old
            ' entry is read first to detach its handlers.
            AddHandler Value.ValueChanged, AddressOf HandleValueChanged
            AddHandler Value.EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked
            List.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Lookup by InternalName ignores case, so "width" finds an entry named "WIDTH", and the first
    ''' match in list order wins. No match gives Nothing, and a Nothing argument throws at
    ''' ToUpperInvariant.
    ''' </summary>
    Default Public Property Item(ByVal InternalName As String) As PropertySpec
        Get

            ' The argument is upper-cased once before the loop, so each pass upper-cases only the
            ' stored name.
            InternalName = InternalName.ToUpperInvariant()

            For i As Integer = 0 To List.Count - 1
                If List.Item(i).InternalName.ToUpperInvariant() = InternalName Then
                    Return (CType(List.Item(i), PropertySpec))
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As PropertySpec)
            ' Every matching entry is replaced, not just the first.
            For i As Integer = 0 To List.Count - 1
                ' When nothing matches, the loop stores nothing and never attaches Value's
                ' handlers. When several entries share the name, each one is replaced by the same
                ' Value object, and that object's events get one handler pair per match.
                If List.Item(i).InternalName.ToUpperInvariant() = InternalName.ToUpperInvariant() Then
                    RemoveHandler CType(List.Item(i), PropertySpec).ValueChanged, AddressOf HandleValueChanged
                    RemoveHandler CType(List.Item(i), PropertySpec).EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked
                    AddHandler Value.ValueChanged, AddressOf HandleValueChanged
                    AddHandler Value.EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked
                    List.Item(i) = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Checks InternalName first and then the display Name, both without regard to case. So this
    ''' can return True for a string that Item(String) would not find, because Item(String) compares
    ''' only InternalName.
    ''' </summary>
    Public ReadOnly Property PropertyExists(ByVal InternalName As String) As Boolean

        Get
            InternalName = InternalName.ToUpperInvariant()

            'see if first the internal name is there
            For i As Integer = 0 To List.Count - 1
                If List.Item(i).InternalName.ToUpperInvariant() = InternalName Then
                    Return (True)
                End If
            Next

            'see if the property name is there instead...
            For i As Integer = 0 To List.Count - 1
                If List.Item(i).Name.ToUpperInvariant() = InternalName Then
                    Return (True)
                End If
            Next

            Return (False)
        End Get
    End Property

    ''' <summary>
    ''' Matches Name exactly, case included. An entry named "Width" makes PropertyExists("width")
    ''' True, but GetPropertyByName("width") still returns Nothing.
    ''' </summary>
    Public Function GetPropertyByName(ByVal Name As String) As PropertySpec
        Dim curProp As PropertySpec
        For i As Integer = 0 To List.Count - 1
            curProp = CType(List.Item(i), PropertySpec)
            If curProp.Name = Name Then
                Return (curProp)
            End If
        Next
        Return (Nothing)
    End Function

    ''' <summary>
    ''' Also case-sensitive, unlike the Item(String) lookup on the same field, so the two can
    ''' disagree on mixed-case input.
    ''' </summary>
    Public Function GetPropertyByInternalName(ByVal InternalName As String) As PropertySpec
        Dim curProp As PropertySpec
        For i As Integer = 0 To List.Count - 1
            curProp = CType(List.Item(i), PropertySpec)
            If curProp.InternalName = InternalName Then
                Return (curProp)
            End If
        Next
        Return (Nothing)
    End Function

    ''' <summary>
    ''' Case-sensitive match on InternalName. Only the first match is removed, after its handlers
    ''' are detached. No match leaves the list untouched.
    ''' </summary>
    Public Sub RemoveProperty(ByVal InternalName As String)

        For i As Integer = 0 To List.Count - 1
            If List.Item(i).InternalName = InternalName Then
                RemoveHandler CType(List.Item(i), PropertySpec).ValueChanged, AddressOf HandleValueChanged
                RemoveHandler CType(List.Item(i), PropertySpec).EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked
                List.Remove(List.Item(i))
                ' The For bound was fixed before the removal shortened the list, so continuing the
                ' loop could index past the new end.
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Nothing checks for duplicates, so the same InternalName can be added twice. The new entry is
    ''' placed before the first entry whose SortKey is strictly greater, so equal keys stay in
    ''' insertion order. Example: keys 1,3,3,5 plus a new 3 gives index 3, after both 3s and before
    ''' 5.
    ''' </summary>
    Public Sub AddProperty(ByVal CProperty As PropertySpec)

        AddHandler CProperty.ValueChanged, AddressOf HandleValueChanged
        AddHandler CProperty.EditValueFromMasterListInvoked, AddressOf HandleValueEditorInvoked

        'keep list sorted 
        If List.Count > 0 Then
            ' If no stored key is greater, this default makes Insert append the entry at the end.
            Dim propInsIndex As Integer = List.Count

            For i As Integer = 0 To List.Count - 1
                If List.Item(i).SortKey > CProperty.SortKey Then
                    propInsIndex = i
                    Exit For
                End If
            Next

            List.Insert(propInsIndex, CProperty)
        Else
            List.Add(CProperty)
        End If
    End Sub

    ''' <summary>
    ''' Entries are kept, and only each entry's Value is set to an empty string, so Count stays the
    ''' same.
    ''' </summary>
    Public Sub RemoveAllPropertyValue()
        For i As Integer = 0 To List.Count - 1
            List(i).Value = ""
        Next
    End Sub

    ''' <summary>
    ''' Passing True to TypeDescriptor skips this custom descriptor, so these delegating members do
    ''' not call back into themselves.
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
    ''' Returning the collection itself makes the grid pass this collection as the component to
    ''' every row descriptor.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' The attributes filter argument is ignored. The rows follow list order, which AddProperty
    ''' keeps sorted by SortKey.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim oDescpColl As PropertyDescriptorCollection
        Dim oDescp As PropertyDescriptor
        Dim attrs() As Attribute


        oDescpColl = New PropertyDescriptorCollection(Nothing)

        For index As Integer = 0 To List.Count - 1
            ' Each entry gets a new two-slot array. When VALUE is Nothing, both slots stay Nothing
            ' and no description or converter is set.
            ReDim attrs(1)
            If List(index).VALUE Is Nothing = False Then
                ' VB names ignore case, so VALUE and vALUE are the same late-bound member. The
                ' entry's current value text becomes the row's description.
                attrs(0) = New System.ComponentModel.DescriptionAttribute(List(index).vALUE)
                attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(PropertySpecConverter))
            End If

            If List(index).ValueFromMasterList = True Then
                ' ReDim Preserve grows the array to three slots and keeps slots 0 and 1, so the
                ' master-list editor is added next to the description and converter.
                ReDim Preserve attrs(2)
                attrs(2) = New EditorAttribute(GetType(PropSpecEdiValueFromMasterLstEditor).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
            End If

            oDescp = New PropertySpecDescriptor(List.Item(index), attrs)
            oDescpColl.Add(oDescp)
        Next

        Return (oDescpColl)
    End Function
    ''' <summary>
    ''' Passes a one-element array whose only slot is Nothing, which GetProperties ignores anyway.
    ''' </summary>
    Private Function GetProperties1() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim attrs() As Attribute
        ReDim attrs(0)
        Return GetProperties(attrs)
    End Function

    ''' <summary>
    ''' Only the event args are passed on. The entry that raised the event is replaced by this
    ''' collection as sender.
    ''' </summary>
    Private Sub HandleValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub

    Private Sub HandleValueEditorInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        RaiseEvent PropertyEditValueFromMasterListInvoked(Me, e)
    End Sub


End Class

''' <summary>
''' Shows one Symbol as a single editable row whose label is the localized "Symbol" string. The
''' Symbol is stored by reference in a field, so GetValue returns that same object.
''' </summary>
Friend Class SymbolDescriptor
    Inherits PropertyDescriptor
    Private propSymbol As Symbol = Nothing
    Private oResManager As ResManager

    Sub New(ByRef PropSymb As Symbol, ByVal attrs() As Attribute)
        ' The base name is fixed from ToString at construction. The Name override calls ToString
        ' on every read, so the two can differ if the symbol's text changes later.
        MyBase.New(PropSymb.ToString, attrs)
        propSymbol = PropSymb
        oResManager = New ResManager
    End Sub

    Sub New(ByRef PropSymb As Symbol)
        MyBase.New(PropSymb.ToString, Nothing)
        propSymbol = PropSymb
        oResManager = New ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property
    ''' <summary>
    ''' Reporting True lets the grid offer a reset, but ResetValue has an empty body, so a reset
    ''' leaves the symbol as it was.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return propSymbol.GetType
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oResManager.GetString("Symbol")
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim strDescription As New System.Text.StringBuilder
            strDescription.Append(oResManager.GetString("EditSymbolProperties"))
            Return strDescription.ToString
        End Get
    End Property
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return propSymbol
    End Function
    ''' <summary>
    ''' The row is editable, but SetValue discards the value it is given. Only changes made on the
    ''' object that GetValue returns reach the symbol.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return propSymbol.ToString
        End Get
    End Property
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return propSymbol.GetType
        End Get
    End Property
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    ''' <summary>
    ''' Returning False means the grid never treats this row as changed from a default.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub
End Class

''' <summary>
''' Read-only row whose label is supplied by the caller. The description is the localized "Edit"
''' string, a space, then that label. If "Edit" resolves to E and the label is L, the description is
''' "E L".
''' </summary>
Friend Class ModelDataDescriptor
    Inherits PropertyDescriptor
    Private varModelData As ModelData = Nothing
    Private strDiaplayName As String = String.Empty
    Private oResManager As ResManager

    Sub New(ByRef PropModelData As ModelData, ByVal DisplayName As String, ByVal attrs() As Attribute)
        MyBase.New(PropModelData.ToString, attrs)
        varModelData = PropModelData
        strDiaplayName = DisplayName
        oResManager = New ResManager
    End Sub

    ''' <summary>
    ''' The same row without attributes.
    ''' </summary>
    Sub New(ByRef PropModelData As ModelData, ByVal DisplayName As String)
        MyBase.New(PropModelData.ToString, Nothing)
        varModelData = PropModelData
        strDiaplayName = DisplayName
        oResManager = New ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return varModelData.GetType
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return strDiaplayName
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim strDescription As New System.Text.StringBuilder
            strDescription.Append(oResManager.GetString("Edit") & " ")
            strDescription.Append(strDiaplayName)
            Return strDescription.ToString
        End Get
    End Property
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varModelData
    End Function
    ''' <summary>
    ''' Unlike the symbol row, this row is read-only, so the grid does not allow direct value entry
    ''' here.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return varModelData.ToString
        End Get
    End Property
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varModelData.GetType
        End Get
    End Property
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub
End Class

''' <summary>
''' Read-only row. The DisplayName is the localized "DesignData" string with one extra trailing
''' space appended.
''' </summary>
Friend Class DesignDataDescriptor
    Inherits PropertyDescriptor
    Private varDesignData As DesignData = Nothing
    Private oResManager As ResManager

    Sub New(ByRef PropDesignData As DesignData, ByVal attrs() As Attribute)
        MyBase.New(PropDesignData.ToString, attrs)
        varDesignData = PropDesignData
        oResManager = New ResManager
    End Sub

    Sub New(ByRef PropDesignData As DesignData)
        MyBase.New(PropDesignData.ToString, Nothing)
        varDesignData = PropDesignData
        oResManager = New ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return varDesignData.GetType
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oResManager.GetString("DesignData") & " "
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim strDescription As New System.Text.StringBuilder
            strDescription.Append(oResManager.GetString("EditDesignData"))
            Return strDescription.ToString
        End Get
    End Property
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varDesignData
    End Function
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return varDesignData.ToString
        End Get
    End Property
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varDesignData.GetType
        End Get
    End Property
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub
End Class

''' <summary>
''' The name is "#" plus the zero-based index, while the label counts from one. With Index 0 and an
''' empty ItemID value, the name is "#0" and the label is the localized "Component" string followed
''' by " [1]".
''' </summary>
Friend Class ComponentDescriptor
    Inherits PropertyDescriptor

    Private varComponent As Component = Nothing
    Private compIndex As Integer = 0
    Private oResManager As ResManager

    Sub New(ByRef PropComp As Component, ByVal Index As Integer, ByVal attrs() As Attribute)
        MyBase.New("#" & Index, attrs)
        varComponent = PropComp
        compIndex = Index
        oResManager = New ResManager
    End Sub

    Sub New(ByRef PropComp As Component, ByVal Index As Integer)
        MyBase.New("#" & Index, Nothing)
        varComponent = PropComp
        compIndex = Index
        oResManager = New ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return varComponent.GetType
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            ' A non-empty ItemID value is used as the label directly. This reads Symbol.ItemID on
            ' every call, so both must be non-null when the grid asks for the label.
            If (varComponent.Symbol.ItemID.Value <> String.Empty) Then
                Return varComponent.Symbol.ItemID.Value
            Else
                Return oResManager.GetString("Component") & " [" & (compIndex + 1).ToString & "]"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim strDescription As New System.Text.StringBuilder
            strDescription.Append(oResManager.GetString("EditComponentProperties"))
            Return strDescription.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varComponent
    End Function
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" & compIndex
        End Get
    End Property
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varComponent.GetType
        End Get
    End Property
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    ''' <summary>
    ''' GetValue returns varComponent itself, so objValue is always the same reference as
    ''' varComponent. The result is False when both are Nothing, and otherwise it depends on whether
    ''' the component's Equals treats an object as equal to itself.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        'checks to see if the value returned by objects
        'GetValue method is the same as the components
        'default value. If they are the same, then the
        'property doesn't need to be persisted. Otherwise
        'it is different from the default and should be saved.
        Dim objValue As Object = GetValue(component)

        ' Both operands of And are evaluated. Since they refer to the same object, either both are
        ' Nothing or neither is.
        If ((varComponent Is Nothing) And (objValue Is Nothing)) Then
            Return False
        Else
            Return Not objValue.Equals(varComponent)
        End If
    End Function
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub

End Class

''' <summary>
''' Same pattern as ComponentDescriptor, except that the base name and Name come from the port's
''' ToString rather than "#" plus the index.
''' </summary>
Friend Class PortDescriptor
    Inherits PropertyDescriptor

    Private varPort As Port = Nothing
    Private portIndex As Integer = 0
    Private oResManager As ResManager

    Sub New(ByRef PropComp As Port, ByVal Index As Integer, ByVal attrs() As Attribute)
        MyBase.New(PropComp.ToString, attrs)
        varPort = PropComp
        portIndex = Index
        oResManager = New ResManager
    End Sub

    Sub New(ByRef PropComp As Port, ByVal Index As Integer)
        MyBase.New(PropComp.ToString, Nothing)
        varPort = PropComp
        portIndex = Index
        oResManager = New ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return varPort.GetType
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If (varPort.Symbol.ItemID.Value <> String.Empty) Then
                Return varPort.Symbol.ItemID.Value
            Else
                ' With an empty ItemID value the label uses a one-based number, so portIndex 2
                ' gives the localized "Port" string followed by " [3]".
                Return oResManager.GetString("Port") & " [" & (portIndex + 1).ToString & "]"
            End If

        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim strDescription As New System.Text.StringBuilder
            strDescription.Append(oResManager.GetString("EditPortProperties"))
            Return strDescription.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varPort
    End Function
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return varPort.ToString
        End Get
    End Property
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varPort.GetType
        End Get
    End Property
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        'checks to see if the value returned by objects
        'GetValue method is the same as the components
        'default value. If they are the same, then the
        'property doesn't need to be persisted. Otherwise
        'it is different from the default and should be saved.
        Dim objValue As Object = GetValue(component)

        If ((varPort Is Nothing) And (objValue Is Nothing)) Then
            Return False
        Else
            ' objValue and varPort are the same reference, so the result depends only on how the
            ' port's Equals compares an object with itself.
            Return Not objValue.Equals(varPort)
        End If
    End Function
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub

End Class
