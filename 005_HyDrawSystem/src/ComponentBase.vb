' Holds one drawing component's parts: a symbol, design data, model data, accessories, internal
' properties and linked data, plus a selection flag. WithEvents handlers catch change events from
' the symbol, design data, model data and accessories objects and re-raise them from this class,
' so listeners subscribe to one object instead of each part. The application, component type and
' library getters first read a named internal property. They and the symbol name fall back to
' fields of the semicolon-separated "Free10" internal property, turning any exception into an
' empty or default result.
Imports System.ComponentModel
Public Class ComponentBase
    ''' <summary>
    ''' Unlike the other parts, this is not created here, so no symbol relay fires until it is
    ''' assigned; because it is WithEvents, assigning it attaches the symbol handlers below to the
    ''' new object.
    ''' </summary>
    Protected WithEvents PropSymbol As Symbol
    Public Event FerruleIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event ItemIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event BalloonTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event SymbolTypeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event IncludePartList(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event AssemblyIDChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event PhysicalConnectionChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Protected WithEvents PropDesignData As DesignData = New DesignData()
    Public Event DesignDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Protected WithEvents PropModelData As ModelData = New ModelData()
    Public Event ModelDataValeChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event ModelDataEditValeInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Event DisplayStateChanged(ByVal sender As Object, ByVal e As DiaplayStateChangedEventArgs)
    Protected WithEvents PropAccessories As Accessories = New Accessories()
    Public Event AccesryItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Public Event AccesryModelDataChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Public Event AccesryModelDataEditValueInvoked(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    ''' <summary>
    ''' Source of the name lookups in the string getters below; it is not WithEvents, so changes to
    ''' it raise nothing from this class.
    ''' </summary>
    Protected PropInternal As InternalProps = New InternalProps()

    Private CompType As String
    Private CompApplicationType As String
    Private CompLibrary As String
    Private bolSelected As Boolean
    Protected WithEvents PropLinkedData As New LinkedData()

    ''' <summary>
    ''' A plain flag with no event, so changing selection notifies no listener.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return bolSelected
        End Get
        Set(value As Boolean)
            bolSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Application, ComponentType, Library and SymbolName read PropInternal on every call, so
    ''' replacing this object changes their results from then on.
    ''' </summary>
    Public Property InternalProperties As InternalProps
        Get
            Return PropInternal
        End Get
        Set(value As InternalProps)
            PropInternal = value
        End Set
    End Property

    Public Property LinkedData As LinkedData
        Get
            Return PropLinkedData
        End Get
        Set(value As LinkedData)
            PropLinkedData = value
        End Set
    End Property
    ''' <summary>
    ''' The attributes group these four parts under "Component" in a property grid; only the
    ''' reference is read-only, so callers receive the live object.
    ''' </summary>
    <Category("Component"),
     DisplayName("Symbol")>
    Public ReadOnly Property Symbol() As Symbol
        Get
            Symbol = PropSymbol
        End Get
    End Property
    <Category("Component"),
     DisplayName("Design Data")>
    Public ReadOnly Property DesignData() As DesignData
        Get
            DesignData = PropDesignData
        End Get
    End Property
    <Category("Component"),
     DisplayName("Model Data")>
    Public ReadOnly Property ModelData() As ModelData
        Get
            ModelData = PropModelData
        End Get
    End Property
    <Category("Component"),
     DisplayName("Accessories")>
    Public ReadOnly Property Accessories() As Accessories
        Get
            Accessories = PropAccessories
        End Get
    End Property
    ''' <summary>
    ''' Field 2 of Free10, so "Hydraulic;Valve;V-01;Std" gives "V-01"; a short value gives empty,
    ''' and a Nothing value throws inside Split, which also gives empty.
    ''' </summary>
    Public ReadOnly Property SymbolName() As String
        Get
            Try
                Return GetValueSemiColnSeprtdString(PropInternal.GetPropertyByName("Free10").Value, 2)
            Catch ex As Exception
                Return String.Empty
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Precedence is a non-blank SymbolType property, then a non-blank field 0 of Free10, then the
    ''' literal "Hydraulic", which any exception also returns.
    ''' </summary>
    Public ReadOnly Property Application() As String
        Get
            Try
                ' Blank means empty after Trim; with SymbolType "  " and Free10 "Pneumatic;Valve"
                ' the result is "Pneumatic".
                If (PropInternal("SymbolType") IsNot Nothing AndAlso PropInternal("SymbolType").Value.ToString().Trim() <> String.Empty) Then
                    Return PropInternal("SymbolType").Value.ToString
                Else
                    Dim Value = GetValueSemiColnSeprtdString(PropInternal.GetPropertyByName("Free10").Value, 0)
                    If Value.Trim() <> String.Empty Then
                        Return Value
                    Else
                        Return "Hydraulic"
                    End If
                End If
            Catch ex As Exception
                Return "Hydraulic"
            End Try
        End Get
    End Property
    Public ReadOnly Property ComponentType() As String
        Get
            Try
                ' Unlike Application, this test does not trim, so a whitespace-only ComponentType
                ' is returned as is; VB string comparison treats Nothing as equal to empty, so a
                ' Nothing value falls through to field 1 of Free10.
                If ((Not PropInternal("ComponentType") Is Nothing) AndAlso PropInternal("ComponentType").Value <> String.Empty) Then
                    Return PropInternal("ComponentType").Value
                End If
                Return GetValueSemiColnSeprtdString(PropInternal.GetPropertyByName("Free10").Value, 1)
            Catch ex As Exception
                Return String.Empty
            End Try

        End Get
    End Property
    Public ReadOnly Property Library() As String
        Get
            Try
                ' Same pattern with LibraryName and field 3; with Free10 "Hydraulic;Valve", which
                ' has only two fields, the result is empty.
                If (Not PropInternal("LibraryName") Is Nothing AndAlso PropInternal("LibraryName").Value <> String.Empty) Then
                    Return PropInternal("LibraryName").Value
                End If
                Return GetValueSemiColnSeprtdString(PropInternal.GetPropertyByName("Free10").Value, 3)
            Catch ex As Exception
                Return String.Empty
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Splits on every semicolon without trimming and returns the zero-based field at Position, or
    ''' empty when there are too few fields. Adjacent semicolons keep empty fields in place, so
    ''' "a;;c" at position 1 gives empty. A Nothing Input throws, and every caller here catches it.
    ''' </summary>
    Private Function GetValueSemiColnSeprtdString(Input As String, Position As Integer) As String
        Dim sArr() = Input.Split(";"c)
        If sArr.Length > Position Then
            Return sArr(Position)
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' The field initializers have already created the design data, model data, accessories,
    ''' internal and linked data, so nothing is added here; the symbol stays Nothing.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Each relay re-raises with Me as sender and passes e unchanged, so listeners learn which
    ''' component changed and must read e for the details.
    ''' </summary>
    Private Sub PropSymbol_AssemblyIDChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.AssemblyIDChanged
        RaiseEvent AssemblyIDChanged(Me, e)
    End Sub

    Private Sub PropSymbol_BalloonTypeChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.BalloonTypeChanged
        RaiseEvent BalloonTypeChanged(Me, e)
    End Sub

    Private Sub PropSymbol_FerruleIDChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.FerruleIDChanged
        RaiseEvent FerruleIDChanged(Me, e)
    End Sub

    Private Sub PropSymbol_ItemIDChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.ItemIDChanged
        RaiseEvent ItemIDChanged(Me, e)
    End Sub

    Private Sub PropDesignData_PropertyValueChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropDesignData.PropertyValueChanged
        RaiseEvent DesignDataValeChanged(Me, e)
    End Sub

    Private Sub PropSymbol_PhysicalConnectionChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.PhysicalConnectionChanged
        RaiseEvent PhysicalConnectionChanged(Me, e)
    End Sub

    Private Sub PropSymbol_PropertyDisplayStateChanged(sender As Object, e As DiaplayStateChangedEventArgs) Handles PropSymbol.PropertyDisplayStateChanged
        RaiseEvent DisplayStateChanged(Me, e)
    End Sub

    ''' <summary>
    ''' A master-list edit request in model data surfaces as ModelDataEditValeInvoked, separately
    ''' from the value-changed relay below.
    ''' </summary>
    Private Sub PropModelData_PropertyEditValueFromMasterListInvoked(sender As Object, e As PropertyValueChangedEventArgs) Handles PropModelData.PropertyEditValueFromMasterListInvoked
        RaiseEvent ModelDataEditValeInvoked(Me, e)
    End Sub

    Private Sub PropModelData_PropertyValueChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropModelData.PropertyValueChanged
        RaiseEvent ModelDataValeChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Accessory relays keep AccesryPropertyChangedEventArgs but rename the events, for example
    ''' MdoelDataValueChanged becomes AccesryModelDataChanged.
    ''' </summary>
    Private Sub PropAccessories_ItemIDChanged(sender As Object, e As AccesryPropertyChangedEventArgs) Handles PropAccessories.ItemIDChanged
        RaiseEvent AccesryItemIDChanged(Me, e)
    End Sub

    Private Sub PropAccessories_MdoelDataEditValueInvoked(sender As Object, e As AccesryPropertyChangedEventArgs) Handles PropAccessories.MdoelDataEditValueInvoked
        RaiseEvent AccesryModelDataEditValueInvoked(Me, e)
    End Sub

    Private Sub PropAccessories_MdoelDataValueChanged(sender As Object, e As AccesryPropertyChangedEventArgs) Handles PropAccessories.MdoelDataValueChanged
        RaiseEvent AccesryModelDataChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Like every relay here, it does no work of its own, so any reaction to a symbol type change
    ''' belongs to subscribers.
    ''' </summary>
    Private Sub PropSymbol_SymbolTypeChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles PropSymbol.SymbolTypeChanged
        RaiseEvent SymbolTypeChanged(Me, e)
    End Sub
End Class
