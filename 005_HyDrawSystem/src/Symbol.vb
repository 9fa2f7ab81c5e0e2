' Symbol holds the editable attributes of one drawn symbol and presents them to a property grid
' through a hand-built descriptor set rather than through its own public properties. Each
' attribute lives in a PropertySpec field declared WithEvents, and a value change on any of them
' is relayed as a Symbol-level event with the Symbol as sender, so listeners subscribe once to the
' Symbol rather than to each spec. GetProperties decides which entries appear: specs left as
' Nothing are hidden, display properties are always listed, and orifices appear only when there is
' at least one. The trailing SymbolConverter gives objects it converts a blank caption.
Imports VestLocalization

Public Class Symbol
    Implements System.ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' Backs ShapeID as a plain string with no validation and no change event, unlike the
    ''' PropertySpec-backed attributes.
    ''' </summary>
    Private strShapeNameUID As String
    Private strSymbolName As String
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event PropertyDisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)

    Public Event FerruleIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event AssemblyIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event PhysicalConnectionChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new PropertySpec through the matching
    ''' property detaches the handler from the old instance and attaches it to the new one, so
    ''' relayed events follow whichever spec is current.
    ''' </summary>
    Private WithEvents PropItemID As PropertySpec
    Private WithEvents PropAssyID As PropertySpec
    ''' <summary>
    ''' Only PropItemID and PropConnection are created in the constructor; this field and the
    ''' assembly, symbol type and ferrule specs stay Nothing until assigned, and GetProperties
    ''' leaves them out until then.
    ''' </summary>
    Private WithEvents PropBalloonType As PropertySpec
    Private WithEvents PropSymbolType As PropertySpec = Nothing
    ''' <summary>
    ''' Not declared WithEvents, so changes inside the orifice collection raise no Symbol event.
    ''' </summary>
    Private propOrifices As Orifices
    Private WithEvents DisplProps As DisplayProperties
    Private WithEvents PropFerruleID As PropertySpec
    Private WithEvents PropConnection As PropertySpec
    ''' <summary>
    ''' A plain string kept separately from PropConnection; nothing in this class keeps the two in
    ''' step.
    ''' </summary>
    Private strConnectionNet As String

    ''' <summary>
    ''' ItemIdDisplayName becomes the second PropertySpec constructor argument, while the first
    ''' argument is fixed as ItemID for every symbol.
    ''' </summary>
    Sub New(ByVal ItemIdDisplayName As String)
        PropItemID = New PropertySpec("ItemID", ItemIdDisplayName)
        propOrifices = New Orifices
        DisplProps = New DisplayProperties
        PropConnection = New PropertySpec("Connection", "Connection")
        PropConnection.ShowList = True
    End Sub

    ''' <summary>
    ''' When the grid reads this object through TypeDescriptor, the ICustomTypeDescriptor members
    ''' below supply the listing, so the entry the grid shows comes from the descriptor built in
    ''' GetProperties rather than from these attributes.
    ''' </summary>
    <System.ComponentModel.Category("Symbol"), System.ComponentModel.DisplayName("Display Properties")> _
    Public Property DisplayProperties() As DisplayProperties
        Get
            Return DisplProps
        End Get
        Set(ByVal value As DisplayProperties)
            ' Replacing the object moves the PropertyDisplayStateChanged handler to the new
            ' instance, because the field is WithEvents.
            DisplProps = value
        End Set
    End Property
    Public Property PhysicalConnection() As PropertySpec
        Get
            Return PropConnection
        End Get
        Set(ByVal value As PropertySpec)
            PropConnection = value
        End Set
    End Property

    Public Property Orifices() As Orifices
        Get
            Return propOrifices
        End Get
        Set(ByVal value As Orifices)
            ' Swapping the collection can change whether an orifice row is listed, since
            ' GetProperties checks the count again on each call.
            propOrifices = value
        End Set
    End Property
    Public Property BalloonType() As PropertySpec
        Get
            Return PropBalloonType
        End Get
        Set(ByVal value As PropertySpec)
            PropBalloonType = value
        End Set
    End Property
    Public Property SymbolType() As PropertySpec
        Get
            Return PropSymbolType
        End Get
        Set(ByVal value As PropertySpec)
            PropSymbolType = value
        End Set
    End Property
    Public Property AssemblyID() As PropertySpec
        Get
            Return PropAssyID
        End Get
        Set(ByVal value As PropertySpec)
            PropAssyID = value
        End Set
    End Property

    Public Property ItemID() As PropertySpec
        Get
            Return PropItemID
        End Get
        Set(ByVal value As PropertySpec)
            PropItemID = value
        End Set
    End Property


    Public Property FerruleID() As PropertySpec
        Get
            Return PropFerruleID
        End Get
        Set(ByVal value As PropertySpec)
            PropFerruleID = value
        End Set
    End Property

    Public Property ShapeID() As String
        Get
            Return strShapeNameUID
        End Get
        Set(ByVal value As String)
            strShapeNameUID = value
        End Set
    End Property

    Public Property SymbolName() As String
        Get
            Return strSymbolName
        End Get
        Set(ByVal value As String)
            strSymbolName = value
        End Set
    End Property

    Public Property ConnectionNet() As String
        Get
            Return strConnectionNet
        End Get
        Set(ByVal value As String)
            strConnectionNet = value
        End Set
    End Property

    ''' <summary>
    ''' The standard members pass noCustomTypeDesc as True so that TypeDescriptor reflects on the
    ''' type instead of calling back into this ICustomTypeDescriptor, which would otherwise recurse
    ''' without end.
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
    ''' Every descriptor gets the Symbol itself as its component, whatever PropertySpec or
    ''' collection it wraps.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Builds a fresh collection on every call, so a spec being assigned or the orifice count
    ''' changing shows up the next time the grid asks. The attributes filter is never read, and each
    ''' caller gets the same entries, added in the order written below.
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pdc As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        ' Used only to look up the balloon description text by resource key, once per call.
        Dim rm As New VestLocalization.ResManager

        ' Each spec entry pairs the spec with a TypeConverterAttribute; the item, assembly and
        ' ferrule IDs share PropertySpecConverter, while symbol type, balloon and connection each
        ' get a converter of their own.
        If Not PropItemID Is Nothing Then
            Dim attrs(0) As System.Attribute
            attrs(0) = New System.ComponentModel.TypeConverterAttribute(GetType(PropertySpecConverter))
            Dim oItemIDdesc As New PropertySpecDescriptor(PropItemID, attrs)
            pdc.Add(oItemIDdesc)
        End If

        If Not PropAssyID Is Nothing Then
            Dim attrs(0) As System.Attribute
            attrs(0) = New System.ComponentModel.TypeConverterAttribute(GetType(PropertySpecConverter))
            Dim oAssyIDdesc As New PropertySpecDescriptor(PropAssyID, attrs)
            pdc.Add(oAssyIDdesc)
        End If

        If Not PropFerruleID Is Nothing Then
            Dim attrs(0) As System.Attribute
            attrs(0) = New System.ComponentModel.TypeConverterAttribute(GetType(PropertySpecConverter))
            Dim oFerruleIDdesc As New PropertySpecDescriptor(PropFerruleID, attrs)
            pdc.Add(oFerruleIDdesc)
        End If

        If Not PropSymbolType Is Nothing Then
            Dim attrs(0) As System.Attribute
            attrs(0) = New System.ComponentModel.TypeConverterAttribute(GetType(SymbolTypeConverter))
            Dim oSymbolTypeDesc As New PropertySpecDescriptor(PropSymbolType, attrs)
            pdc.Add(oSymbolTypeDesc)
        End If

        If Not PropBalloonType Is Nothing Then
            ' Balloon is the one spec entry with two attributes, a localized description for the
            ' grid's help area plus its converter, so this array has length two.
            Dim attrs(1) As System.Attribute
            attrs(0) = New System.ComponentModel.DescriptionAttribute(rm.GetString("IndicateTheSymbolShouldHaveABalloon"))
            attrs(1) = New System.ComponentModel.TypeConverterAttribute(GetType(BalloonTypeConverter))
            Dim oBatypedesc As New PropertySpecDescriptor(PropBalloonType, attrs)
            pdc.Add(oBatypedesc)
        End If

        If Not PropConnection Is Nothing Then
            Dim attrs(0) As System.Attribute
            attrs(0) = New System.ComponentModel.TypeConverterAttribute(GetType(PhysicalConnectionConverter))
            Dim ConnectionDesc As New PropertySpecDescriptor(PropConnection, attrs)
            pdc.Add(ConnectionDesc)
        End If

        'Description of DisplayProperties
        Dim attrsDisPrCol(1) As System.Attribute
        ' Added with no Nothing check, unlike the specs. The editor is named by an
        ' assembly-qualified string with UITypeEditor as its base type, which EditorAttribute
        ' resolves when the grid asks for an editor.
        attrsDisPrCol(0) = New System.ComponentModel.TypeConverterAttribute(GetType(DisplayPropertiesColConverter))
        attrsDisPrCol(1) = New System.ComponentModel.EditorAttribute(GetType(BlockEditorButtons).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
        Dim oDisplPregdesc As New DisplayPropertiesColDescriptor(DisplProps, attrsDisPrCol)
        pdc.Add(oDisplPregdesc)

        If Not propOrifices Is Nothing Then
            ' An empty collection is hidden: a symbol with zero orifices shows no orifice row,
            ' while one with two orifices shows the collection entry with OrificeEditor attached.
            If propOrifices.Count > 0 Then
                Dim attrsOrificeCol(1) As System.Attribute
                attrsOrificeCol(0) = New System.ComponentModel.EditorAttribute(GetType(OrificeEditor).AssemblyQualifiedName, GetType(System.Drawing.Design.UITypeEditor))
                attrsOrificeCol(1) = New System.ComponentModel.TypeConverterAttribute(GetType(OrificesColConverter))
                Dim oOrifpregdesc As New OrificesColDescriptor(propOrifices, attrsOrificeCol)
                pdc.Add(oOrifpregdesc)
            End If
        End If

        Return pdc

    End Function

    Private Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' In Visual Basic, New Attribute(0) {} is a one-element array holding Nothing; the
        ' overload above never reads it.
        Return Me.GetProperties(New System.Attribute(0) {})
    End Function
    ''' <summary>
    ''' This handler and the ones below re-raise with Me as sender and pass the original event args
    ''' through, dropping the PropertySpec that fired.
    ''' </summary>
    Private Sub PropItemID_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropItemID.ValueChanged
        RaiseEvent ItemIDChanged(Me, e)
    End Sub
    Private Sub PropassyID_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropAssyID.ValueChanged
        RaiseEvent AssemblyIDChanged(Me, e)
    End Sub

    Private Sub PropBalloonType_ValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropBalloonType.ValueChanged
        RaiseEvent BalloonTypeChanged(Me, e)
    End Sub

    Private Sub PropSymbolType_ValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropSymbolType.ValueChanged
        RaiseEvent SymbolTypeChanged(Me, e)
    End Sub

    Private Sub DisplProps_PropertyDisplayStateChanged(ByVal Sender As Object, ByVal e As DiaplayStateChangedEventArgs) Handles DisplProps.PropertyDisplayStateChanged
        ' raise event to redraw symbol
        RaiseEvent PropertyDisplayStateChanged(Me, e)
    End Sub

    Private Sub PropFerruleID_ValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropFerruleID.ValueChanged
        RaiseEvent FerruleIDChanged(Me, e)
    End Sub

    Private Sub PropConnection_ValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropConnection.ValueChanged
        RaiseEvent PhysicalConnectionChanged(Me, e)
    End Sub
End Class

Class SymbolConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    ''' <summary>
    ''' Returns an empty string for any value and destination type, so an expandable node using this
    ''' converter shows no caption text, only its children.
    ''' </summary>
    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
    ByVal value As Object, ByVal destType As Type) As Object

        Return String.Empty
    End Function

    ''' <summary>
    ''' Returning False for every source type keeps a caption from being typed back into an object.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        Return False
    End Function

End Class
