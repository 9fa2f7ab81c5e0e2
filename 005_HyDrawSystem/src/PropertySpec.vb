' Describes one editable named property: an internal key, a display name, a string value with a
' remembered initial value, and flags and an optional choice list that govern how it is shown and
' edited. Each constructor fills the subset it takes and copies any given value into both the
' current and the initial value, so ResetValue later returns to it. Setting Value trims the text
' and raises ValueChanged with the previous value, while constructors and ResetValue write the
' field directly and raise nothing. Choosing the boolean data type replaces the choice list with
' localized Yes/No entries, which ValueToBoolean then reads back.
Option Explicit On

Public Class PropertySpec

    Private strDisplayName As String = String.Empty
    Private strInternalName As String = String.Empty
    ''' <summary>
    ''' Current value; the Value setter stores it trimmed, while constructors and ResetValue store
    ''' it exactly as given.
    ''' </summary>
    Private strvalue As String = String.Empty
    Private bolDisplayable As Boolean = False
    Private bolVisible As Boolean = False
    Private intSortKey As Integer = 0
    Private isShowList As Boolean = False
    Private isListExclusive As Boolean = False
    Private isValueFromMasterList As Boolean = False
    Private bolDesignData As Boolean = False
    ''' <summary>
    ''' Target of ResetValue; it is filled from a constructor's Value and changed afterwards only
    ''' through InitalValue, never by the Value setter.
    ''' </summary>
    Private strInitalValue As String = String.Empty
    Private strPrimaryUnit As String = String.Empty
    Private strHelp As String = String.Empty
    ''' <summary>
    ''' Choice entries; they stay Nothing unless a list constructor, the SelectionList setter or
    ''' choosing kBoolean fills them.
    ''' </summary>
    Private ArrSelectionList() As String
    Private bolReadonly As Boolean = False
    ''' <summary>
    ''' Defaults to text; ShowList, Datatype and ValueToBoolean all branch on whether this is
    ''' kBoolean.
    ''' </summary>
    Private intDataType As EnumDataType = EnumDataType.kText
    Public Enum EnumDataType As Integer
        kText = 1
        kNumber = 2
        kCurrency = 3
        kBoolean = 4
    End Enum

    Private mvrUnitCategory As Integer = 0

    ''' <summary> Occurs when property value has changed. </summary>
    Public Event ValueChanged(sender As Object, e As PropertyValueChangedEventArgs)
    ''' <summary>
    ''' Raised only by InvokeEditValueFromMasterListEvent.
    ''' </summary>
    Public Event EditValueFromMasterListInvoked(sender As Object, e As PropertyValueChangedEventArgs)

    ''' <summary>
    ''' Gives placeholder names; the value and initial value stay empty strings.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' setup the default values
        strInternalName = "NewProperty"
        strDisplayName = "New Property"
    End Sub

    Public Sub New(InternalName As String, Name As String)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
    End Sub

    Public Sub New(InternalName As String, Name As String, IsDesignProperty As Boolean)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        bolDesignData = IsDesignProperty
    End Sub

    ''' <summary>
    ''' Value goes to both the current and the initial value so that ResetValue restores it; no
    ''' ValueChanged is raised during construction.
    ''' </summary>
    Public Sub New(InternalName As String, Name As String, Value As String)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        strvalue = Value
        strInitalValue = Value
    End Sub

    Public Sub New(InternalName As String, Name As String, IsDesignProperty As Boolean, Value As String)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        bolDesignData = IsDesignProperty
        strvalue = Value
        strInitalValue = Value
    End Sub

    Public Sub New(InternalName As String, Name As String, IsDesignProperty As Boolean, Value As String, Displayable As Boolean, Visible As Boolean)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        bolDesignData = IsDesignProperty
        strvalue = Value
        strInitalValue = Value
        bolDisplayable = Displayable
        bolVisible = Visible
    End Sub

    ''' <summary>
    ''' The array is stored by reference, not copied, so later changes to the caller's elements show
    ''' up in this spec's list.
    ''' </summary>
    Public Sub New(InternalName As String, Name As String, IsDesignProperty As Boolean, Value As String, ShowList As Boolean, SelectionList() As String)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        bolDesignData = IsDesignProperty
        strvalue = Value
        strInitalValue = Value
        isShowList = ShowList
        ArrSelectionList = SelectionList
    End Sub

    Public Sub New(InternalName As String, Name As String, Value As String, ShowList As Boolean, SelectionList() As String)
        MyBase.New()
        ' setup the default values
        strInternalName = InternalName
        strDisplayName = Name
        strvalue = Value
        strInitalValue = Value
        isShowList = ShowList
        ArrSelectionList = SelectionList
    End Sub

    ''' <summary>
    ''' Writes the field directly, so no ValueChanged event fires and no trimming happens.
    ''' </summary>
    Public Sub ResetValue()
        strvalue = strInitalValue
    End Sub

    ' Setter Getter Properties
    Public Property SelectionList() As String()
        Get
            ' Returns the stored array itself, so editing its elements changes this spec's list.
            Return ArrSelectionList
        End Get
        Set(value As String())
            ArrSelectionList = value
        End Set
    End Property

    Public Property InitalValue() As String
        Get
            Return strInitalValue
        End Get
        Set(value As String)
            strInitalValue = value
        End Set
    End Property

    Public Property Datatype() As EnumDataType
        Get
            Return intDataType
        End Get
        Set(value As EnumDataType)
            intDataType = value
            ' For kBoolean, any existing list is replaced by two localized entries, Yes at index 0
            ' and No at index 1, because ReDim gives an upper bound of 1. ShowList is cleared and
            ' the list becomes exclusive. Switching to another type later leaves this list in
            ' place.
            If value = EnumDataType.kBoolean Then
                Dim oResMngr As VestLocalization.ResManager
                oResMngr = New VestLocalization.ResManager
                ReDim ArrSelectionList(1)
                ArrSelectionList(0) = oResMngr.GetString("Yes")
                ArrSelectionList(1) = oResMngr.GetString("No")
                oResMngr = Nothing
                isShowList = False
                isListExclusive = True
            End If
        End Set
    End Property

    Public Property PrimaryUnit() As String
        Get
            Return strPrimaryUnit
        End Get
        Set(value As String)
            strPrimaryUnit = value
        End Set
    End Property

    Public Property DesignProperty() As Boolean
        Get
            Return bolDesignData
        End Get
        Set(value As Boolean)
            bolDesignData = value
        End Set
    End Property

    Public Property ShowList() As Boolean
        Get
            Return isShowList
        End Get
        Set(value As Boolean)
            ' While the type is kBoolean, this stores True whatever is assigned, so ShowList =
            ' False on a boolean spec still reads back True. The Datatype setter itself writes
            ' False to the field directly.
            If intDataType = EnumDataType.kBoolean Then
                isShowList = True
                Exit Property
            End If
            isShowList = value
        End Set
    End Property

    Public Property ExclusiveList() As Boolean
        Get
            Return isListExclusive
        End Get
        Set(value As Boolean)
            isListExclusive = value
        End Set
    End Property

    Public Property ValueFromMasterList() As Boolean
        Get
            Return isValueFromMasterList
        End Get
        Set(value As Boolean)
            isValueFromMasterList = value
        End Set
    End Property

    Public Property InternalName() As String
        Get
            Return strInternalName
        End Get
        Set(value As String)
            strInternalName = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return strDisplayName
        End Get
        Set(value As String)
            strDisplayName = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return strvalue
        End Get
        Set(value As String)
            ' A Nothing assignment is ignored entirely: the value stays as it was and no event
            ' fires. Any other text is stored trimmed, and the event is raised even when the new
            ' text equals the old one.
            If Not value Is Nothing Then
                Dim oArgs As New PropertyValueChangedEventArgs
                'set the event args
                oArgs.OldValue = strvalue
                oArgs.PropertyChanged = Me
                'set the value property
                strvalue = value.Trim
                'fire the changed event
                RaiseEvent ValueChanged(Me, oArgs)
            End If
        End Set
    End Property

    Public Property Displayable() As Boolean
        Get
            Return bolDisplayable
        End Get
        Set(value As Boolean)
            bolDisplayable = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return bolVisible
        End Get
        Set(value As Boolean)
            bolVisible = value
        End Set
    End Property

    Public Property IsReadonly() As Boolean
        Get
            Return bolReadonly
        End Get
        Set(value As Boolean)
            bolReadonly = value
        End Set
    End Property

    Public Property SortKey() As Integer
        Get
            Return intSortKey
        End Get
        Set(value As Integer)
            intSortKey = value
        End Set
    End Property

    Public Property UnitCategory() As Integer
        Get
            Return mvrUnitCategory
        End Get
        Set(value As Integer)
            mvrUnitCategory = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the display name, so anything that formats this object as text shows Name rather
    ''' than the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strDisplayName
    End Function

    Public Function ValueToBoolean() As Boolean
        ' For kBoolean, only a value that matches the localized No, ignoring case, gives False;
        ' Yes, an empty value or any other text gives True. For other types, any non-empty value
        ' gives True, so "0" returns True.
        If Me.Datatype = EnumDataType.kBoolean Then
            Dim oResMgr As New VestLocalization.ResManager
            If Me.Value.ToUpperInvariant = oResMgr.GetString("No").ToUpperInvariant Then
                Return False
            Else
                Return True
            End If
        Else
            If Me.Value <> String.Empty Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Handlers receive the current value as OldValue and Me as the changed property. The value is
    ''' left unchanged here, so any update has to go through the Value setter to raise ValueChanged.
    ''' </summary>
    Public Sub InvokeEditValueFromMasterListEvent()
        Dim oArgs As New PropertyValueChangedEventArgs
        'set the event args
        oArgs.OldValue = strvalue
        oArgs.PropertyChanged = Me
        'fire the event
        RaiseEvent EditValueFromMasterListInvoked(Me, oArgs)
    End Sub

End Class
