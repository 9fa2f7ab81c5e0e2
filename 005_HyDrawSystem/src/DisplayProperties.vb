' Keeps an ordered list of named display specs, each holding a show or hide state, and presents
' every spec as its own property to component-model consumers by implementing
' ICustomTypeDescriptor on the collection. Specs are found by internal name through linear scans
' of the list. Specs added through Add or stored through the indexers get their
' DisplayStateChanged routed to HandleDisplayStateChanged, which re-raises it as the collection's
' PropertyDisplayStateChanged, so a listener subscribes once on the collection instead of on each
' spec. A helper turns a DisplayState member's DescriptionAttribute text into a localized string
' by using that text as a resource key.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Collections
Imports VestLocalization



<TypeConverterAttribute(GetType(DisplayPropertiesColConverter))> _
Public Class DisplayProperties
    Inherits System.Collections.CollectionBase
    Implements System.ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' Raised with the collection as sender; the spec whose state changed travels in
    ''' e.PropertyChanged and its previous state in e.OldValue.
    ''' </summary>
    Public Event PropertyDisplayStateChanged(ByVal Sender As Object, ByVal e As DiaplayStateChangedEventArgs)


    ''' <summary>
    ''' Used by GetProperties to fetch the localized description attached to each property
    ''' descriptor.
    ''' </summary>
    Dim oresManager As New VestLocalization.ResManager

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property


    ''' <summary>
    ''' Returns the Visible state of the first spec whose InternalName matches, converted to
    ''' Boolean. An empty list gives False, and so does a non-empty list with no match, because the
    ''' getter then ends without a Return and yields the Boolean default.
    ''' </summary>
    Public ReadOnly Property PropertyVisible(ByVal InternalName As String) As Boolean
        Get
            If (Count > 0) Then
                Dim i As Integer
                For i = 0 To List.Count - 1
                    ' List.Item returns Object, so InternalName and Visible are resolved
                    ' late-bound at run time.
                    If List.Item(i).InternalName = InternalName Then
                        Return List.Item(i).Visible()
                    End If
                Next
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Getter returns the first spec with a matching InternalName, or Nothing when none matches, so
    ''' callers must check for Nothing before use.
    ''' </summary>
    Default Public Property Item(ByVal InternalName As String) As DisplayPropertySpec
        Get
            Dim i As Integer
            For i = 0 To List.Count - 1
                If List.Item(i).InternalName = InternalName Then
                    Return CType(List.Item(i), DisplayPropertySpec)
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As DisplayPropertySpec)
            ' Setter walks the whole list and replaces every spec with that name, moving the
            ' handler from the old spec to the new one; with no match nothing is stored, so this
            ' setter never adds an entry.
            Dim i As Integer
            For i = 0 To List.Count - 1
                If List.Item(i).InternalName = InternalName Then
                    RemoveHandler CType(List.Item(i), DisplayPropertySpec).DisplayStateChanged, AddressOf HandleDisplayStateChanged
                    AddHandler value.DisplayStateChanged, AddressOf HandleDisplayStateChanged
                    List.Item(i) = value

                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Getter returns Nothing only for an empty list; on a non-empty list an index outside 0 to
    ''' Count-1 is passed on to List and throws.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As DisplayPropertySpec
        Get
            If (Count > 0) Then
                Return CType(List.Item(index), DisplayPropertySpec)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As DisplayPropertySpec)
            ' Subscribe before storing so state changes on the new spec reach
            ' PropertyDisplayStateChanged, and no longer those on the spec it replaces.
            RemoveHandler CType(List.Item(index), DisplayPropertySpec).DisplayStateChanged, AddressOf HandleDisplayStateChanged
            AddHandler value.DisplayStateChanged, AddressOf HandleDisplayStateChanged
            List.Item(index) = value
        End Set
    End Property
    ''' <summary>
    ''' The DisplayState argument is handed to the constructor's Boolean Visible parameter through
    ''' an implicit conversion. The handler is attached before the spec is added, so a state change
    ''' right after Add already reaches PropertyDisplayStateChanged.
    ''' </summary>
    Public Overloads Sub Add(ByVal InternalName As String, ByVal DisplayNAme As String, ByVal Visible As DisplayState)
        Dim obj As DisplayPropertySpec
        obj = New DisplayPropertySpec(InternalName, DisplayNAme, Visible)
        AddHandler obj.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        Me.List.Add(obj)
        obj = Nothing
    End Sub
    Public Overloads Sub Add(ByVal DispPropSpec As DisplayPropertySpec)
        AddHandler DispPropSpec.DisplayStateChanged, AddressOf HandleDisplayStateChanged
        Me.List.Add(DispPropSpec)
    End Sub

    ''' <summary>
    ''' These TypeDescriptor calls pass True for noCustomTypeDesc so they read the class's own
    ''' metadata instead of calling back into this ICustomTypeDescriptor implementation, which would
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

    Private Overloads Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Overloads Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' Every descriptor built in GetProperties is owned by the collection itself, so consumers get
    ''' this instance as the component for each spec's descriptor.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' The attributes filter is not applied: one descriptor is built for each spec in list order,
    ''' each carrying a fresh DescriptionAttribute whose text is the localized
    ''' "EditDisplayProperties" resource. For three specs the result holds three descriptors.
    ''' </summary>
    Private Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pdc As New PropertyDescriptorCollection(Nothing)
        Dim i As Integer
        For i = 0 To List.Count - 1
            Dim attr() As System.Attribute
            ReDim attr(0)
            attr(0) = New DescriptionAttribute(oresManager.GetString("EditDisplayProperties"))
            Dim pd As New DisplyPropertySpecDescriptor(CType(List.Item(i), DisplayPropertySpec), attr)
            pdc.Add(pd)
        Next
        Return pdc
    End Function

    ''' <summary>
    ''' Passes a one-element array whose only item is Nothing; since the overload above ignores its
    ''' argument, both overloads return the same set of descriptors.
    ''' </summary>
    Private Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim attr() As System.Attribute
        ReDim attr(0)
        Return GetProperties(attr)
    End Function

    ''' <summary>
    ''' Forwards with Me as sender, so subscribers see the collection rather than the spec; the spec
    ''' stays reachable through e.PropertyChanged.
    ''' </summary>
    Private Sub HandleDisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
        RaiseEvent PropertyDisplayStateChanged(Me, e)
    End Sub
End Class


''' <summary>
''' Helper to get the localized description of a display state
''' </summary>
Public NotInheritable Class EnumExtensions
    ''' <summary>
    ''' Private so this type, which has only a Shared member, cannot be instantiated.
    ''' </summary>
    Private Sub New()
        ' It does nothing
    End Sub

    ''' <summary>
    ''' Gets the localized description of the enumeration value from its description attribute, if it exists; Nothing otherwise
    ''' </summary>
    Public Shared Function GetDescription(ByVal ovalue As DisplayState) As String
        Dim oResManager As New ResManager
        Dim ooType As Type = ovalue.[GetType]()
        ' Enum.GetName returns Nothing for a value that names no member, and the method then
        ' returns Nothing without touching resources.
        Dim ostrName As String = System.[Enum].GetName(ooType, ovalue)

        If ostrName IsNot Nothing Then
            Dim ofInfo As System.Reflection.FieldInfo = ooType.GetField(ostrName)

            If ofInfo IsNot Nothing Then
                Dim oAttr As DescriptionAttribute = _
                    DirectCast( _
                    System.Attribute.GetCustomAttribute( _
                            ofInfo, _
                            GetType(DescriptionAttribute)), _
                    DescriptionAttribute)

                If oAttr IsNot Nothing Then
                    ' The attribute's Description is used as the resource key, not as the shown
                    ' text, so an attribute whose key has no resource entry yields whatever
                    ' ResManager.GetString gives for a missing key.
                    Return oResManager.GetString(oAttr.Description)
                End If
            End If
        End If

        Return Nothing
    End Function

End Class

Public Class DisplayPropertySpec
    Public Event DisplayStateChanged(ByVal Sender As Object, ByVal e As DiaplayStateChangedEventArgs)

#Region "variable decla"
    Private strInternalName As String
    Private strDisplayName As String
    Private strValue As String
    ''' <summary>
    ''' Current state, changed through the Visible setter; dsInitialValue keeps the constructor's
    ''' state and only changes through InitalValue, never through Visible.
    ''' </summary>
    Private dsVisible As DisplayState
    Private dsInitialValue As DisplayState
    Private dsValue As String

    Private IsDesignProp As Boolean

#End Region

    Public Property IsDesignProperty() As Boolean
        Get
            Return IsDesignProp
        End Get
        Set(value As Boolean)
            IsDesignProp = value
        End Set
    End Property

    ''' <summary>
    ''' Current and initial state start equal: True maps both to Show, False maps both to Hide.
    ''' </summary>
    Sub New(ByVal InternalName As String, ByVal DisplayName As String, ByVal Visible As Boolean)
        strInternalName = InternalName
        strDisplayName = DisplayName
        If Visible = True Then
            dsVisible = DisplayState.Show
            dsInitialValue = DisplayState.Show
        Else
            dsVisible = DisplayState.Hide
            dsInitialValue = DisplayState.Hide
        End If
    End Sub





    Friend Property Value() As String
        Get
            Return strValue
        End Get
        Set(ByVal value As String)
            strValue = value
        End Set
    End Property

    Friend Property InitalValue() As DisplayState
        Get
            Return dsInitialValue
        End Get
        Set(ByVal value As DisplayState)
            dsInitialValue = value
        End Set
    End Property

    Public Property Visible() As DisplayState
        Get
            Return dsVisible
        End Get
        Set(ByVal Value As DisplayState)
            ' The event is raised on every set, even when the new state equals the old one. The
            ' args carry only OldValue, so dsVisible is updated before raising and handlers read
            ' the new state from e.PropertyChanged.Visible.
            Dim e As New DiaplayStateChangedEventArgs()
            e.OldValue = dsVisible
            e.PropertyChanged = Me
            dsVisible = Value
            RaiseEvent DisplayStateChanged(Me, e)
        End Set
    End Property

    Public Property InternalName() As String
        Get
            Return strInternalName
        End Get
        Set(ByVal Value As String)
            ' Renaming changes which name-based lookups in DisplayProperties find this spec.
            strInternalName = Value
        End Set
    End Property

    Public Property DispalyName() As String
        Get
            Return strDisplayName
        End Get
        Set(ByVal Value As String)
            strDisplayName = Value
        End Set
    End Property

    ''' <summary>
    ''' The display name, not InternalName, is what appears wherever the spec is turned into text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strDisplayName
    End Function

End Class
