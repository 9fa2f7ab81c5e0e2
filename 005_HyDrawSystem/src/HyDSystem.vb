' Holds the collections that make up one drawn system (components, ports, connections, envelopes,
' miscellaneous components and accessories) and gives callers one place to look up, remove and
' select items by their name ID. The ID methods search the collections in a fixed order:
' components, ports, connections, envelopes, then miscellaneous components. They act on the first
' match, so an ID held by two collections resolves to the earlier one. WithEvents handlers catch
' each collection's property-change events and re-raise them as system-level events, so a listener
' subscribes once here instead of on every collection. The parameterless constructor creates the
' collections, and every construction path runs it first.
Imports System.Drawing
Imports System.Security
Imports System.Windows.Forms
Imports VestLocalization


''' <summary>
''' Each instance owns its six collections for its whole life. The read-only properties hand out
''' those same collection objects, so changes made through them change this system.
''' </summary>
Public Class HyDSystem

#Region "Declarations"

    ''' <summary>
    ''' These are the re-raised forms of the collection events. For the object-level events, the
    ''' sender and arguments are the ones received from the collection, passed through unchanged.
    ''' </summary>
    Event ObjectFerruleIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectAssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectBalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectSymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectPhysicalConnectionChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectDesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Event ObjectDisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Event ObjectAccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Event ObjectAccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    ''' <summary>
    ''' Unlike the object-level events, these two report this HyDSystem as the sender, not the
    ''' Accessories collection that raised them.
    ''' </summary>
    Event SystemAccesryItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Event SystemAccesryModelDataChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)

 
    ''' <summary>
    ''' Declared WithEvents so that assigning a collection in the constructor attaches the Handles
    ''' clauses below. Assigning another instance to one of these fields would move its handlers to
    ''' the new object.
    ''' </summary>
    Private WithEvents hydMiscComps As MiscComponents
    Private WithEvents hydEnvelopes As Envelopes
    Private WithEvents hydComps As Components
    Private WithEvents hydPorts As Ports
    Private WithEvents hydConnections As Connections
    ''' <summary>
    ''' Accessories are not searched by the ID methods or cleared by ClearSelection; only their two
    ''' events are forwarded.
    ''' </summary>
    Private WithEvents Accesres As Accessories


#End Region

#Region "Construction"

    ''' <summary>
    ''' Creates every collection before anything else can run, so the lookup methods and the event
    ''' forwarding can rely on fields that are not Nothing.
    ''' </summary>
    Public Sub New()
        hydComps = New Components
        hydPorts = New Ports
        hydConnections = New Connections
        Accesres = New Accessories
        hydEnvelopes = New Envelopes
        hydMiscComps = New MiscComponents
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first so the collections exist, then stores the host
    ''' application object in PublicModule.oApp. That field is reached through the type name, so it
    ''' is not tied to this instance.
    ''' </summary>
    Sub New(ByVal Application As Object)
        Me.New()
        PublicModule.oApp = Application
       
    End Sub

#End Region

#Region "Accessories"

   

    ''' <summary>
    ''' Represents a collections of System Accessories
    ''' </summary>
    ''' <returns>Accessories</returns>
    Public ReadOnly Property Accessories() As Accessories
        Get
            Return Accesres
        End Get
    End Property
    ''' <summary>
    ''' Represents a collections of System Envelops
    ''' </summary>
    ''' <returns>Envelops</returns>
    Public ReadOnly Property Envelopes() As Envelopes
        Get
            Return hydEnvelopes
        End Get
    End Property
    ''' <summary>
    ''' Returns collection of selected components 
    ''' </summary>
    ''' <returns>Components</returns>
    Public ReadOnly Property SelectedComponents() As Components
        Get
            ' A fresh collection is built on each read. It reflects the selection at that moment,
            ' and adding to or removing from it does not change the system's own Components
            ' collection.
            Dim aComponents As New Components
            Try
               
                ' An exception while walking the components is swallowed, and whatever was
                ' gathered before it is returned.
                For Each Item As Component In hydComps
                    If Item.IsSelected Then
                        aComponents.Add(Item)
                    End If
                Next
               
            Catch ex As Exception

            End Try
            Return aComponents
        End Get
    End Property
    ''' <summary>
    ''' Returns collection of selected Ports 
    ''' </summary>
    ''' <returns>Ports</returns>
    Public ReadOnly Property SelectedPorts() As Ports
        Get
            ' Same pattern as SelectedComponents: a new Ports collection is filled with the ports
            ' whose IsSelected is True, and any exception is swallowed.
            Dim aPorts As New Ports
            Try
               
                For Each Item As Port In hydPorts
                    If Item.IsSelected Then
                        aPorts.Add(Item)
                    End If
                Next

            Catch ex As Exception

            End Try
            Return aPorts
        End Get
    End Property
    ''' <summary>
    ''' Returns collection of selected connections 
    ''' </summary>
    ''' <returns>Connections</returns>
    Public ReadOnly Property SelectedConnections() As Connections
        Get
            Dim aConnections As New Connections
            Try
               
                For Each Item As Connection In hydConnections
                    If Item.IsSelected Then
                        aConnections.Add(Item)
                    End If
                Next

            Catch ex As Exception

            End Try
            Return aConnections
        End Get
    End Property
    ''' <summary>
    ''' Returns collection of selected Envelopes
    ''' </summary>
    ''' <returns>Envelopes</returns>
    Public ReadOnly Property SelectedEnvelopes() As Envelopes
        Get
            ' Same pattern for envelopes. There is no matching property for miscellaneous
            ' components; their selection can only be read through MiscComponents.
            Dim aEnvelops As New Envelopes
            Try

                For Each Item As Envelope In hydEnvelopes
                    If Item.IsSelected Then
                        aEnvelops.Add(Item)
                    End If
                Next

            Catch ex As Exception

            End Try
            Return aEnvelops
        End Get
    End Property
    ''' <summary>
    ''' Represents a collections of System Components
    ''' </summary>
    ''' <returns>Components</returns>
    Public ReadOnly Property Components() As Components
        Get
            Return hydComps
        End Get
    End Property

    ''' <summary>
    ''' Represents a collections of System Ports
    ''' </summary>
    ''' <returns>Ports</returns>
    Public ReadOnly Property Ports() As Ports
        Get
            Return hydPorts
        End Get
    End Property

    ''' <summary>
    ''' Represents a collections of System Connections
    ''' </summary>
    ''' <returns>Connections</returns>
    Public ReadOnly Property Connections() As Connections
        Get
            Return hydConnections
        End Get
    End Property
  

 
 
#End Region

#Region "Methods"
  

    ''' <summary>
    ''' Removes a Item by its ID.If ID Exist in the collections of all types and Item is Meth,It will be removed
    ''' </summary>
    ''' <param name="SymbolNameID">Unique name of the Symbol </param>
    ''' <returns>True if removed ,False if the ID is not in the collection</returns>
    Public Function RemoveItembyID(ByVal SymbolNameID As String) As Boolean
        ' Stops at the first collection that holds the ID, so one call removes at most one item
        ' even if the same ID appears in several collections.
        Try
            If Me.Components.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Components.RemoveItembyNameID(SymbolNameID)
                Return True
            End If
            If Me.Ports.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Ports.RemoveItembyNameID(SymbolNameID)
                Return True
            End If
            If Me.Connections.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Connections.RemoveItembyNameID(SymbolNameID)
                Return True
            End If
            If Me.Envelopes.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Envelopes.RemoveItembyNameID(SymbolNameID)
                Return True
            End If
            If hydMiscComps.ItembyNameID(SymbolNameID) IsNot Nothing Then
                hydMiscComps.RemoveItembyNameID(SymbolNameID)
                Return True
            End If
            ' Reached only when no collection matched. If an exception is thrown inside the Try,
            ' the empty Catch lets execution fall out of the function, which then returns the
            ' Boolean default False.
            Return False
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Searchs for a given Item by ID.Returns the item as a Component,Port,Connection,Envelope if exist in the collection
    ''' </summary>
    ''' <returns>Component,Port,Connection,Envelop Other wise returns null if not exist in any collection</returns>
    Public Function GetItembyID(ByVal SymbolNameID As String) As Object
        ' Each hit calls ItembyNameID twice, once to test and once to return. The result is typed
        ' Object, so callers must cast it to the collection's item type themselves. Example: an ID
        ' held by both a port and an envelope returns the port.
        Try
            If Me.Components.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Return Me.Components.ItembyNameID(SymbolNameID)
            End If
            If Me.Ports.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Return Me.Ports.ItembyNameID(SymbolNameID)
            End If
            If Me.Connections.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Return Me.Connections.ItembyNameID(SymbolNameID)
            End If
            If Me.Envelopes.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Return Me.Envelopes.ItembyNameID(SymbolNameID)
            End If
            If hydMiscComps.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Return hydMiscComps.ItembyNameID(SymbolNameID)
            End If
            Return Nothing
        Catch ex As Exception

        End Try
        ' Reached when an exception is caught, so a failed search and a missing ID both give
        ' Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets the IsSelected property to for a given unique Item ID.
    ''' </summary>
    ''' <param name="SymbolNameID">Unique name of a Symbol</param>
    ''' <returns>True if setting selected Item is succesful,False if no match Item is found</returns>
    Public Function AddToSelection(ByVal SymbolNameID As String) As Boolean
        ' Sets IsSelected only on the first match and leaves items that are already selected as
        ' they are. To select one item alone, call ClearSelection first. As in RemoveItembyID, a
        ' caught exception makes the function return False.
        Try
            If Me.Components.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Components.ItembyNameID(SymbolNameID).IsSelected = True
                Return True
            End If
            If Me.Ports.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Ports.ItembyNameID(SymbolNameID).IsSelected = True
                Return True
            End If
            If Me.Connections.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Connections.ItembyNameID(SymbolNameID).IsSelected = True
                Return True
            End If
            If Me.Envelopes.ItembyNameID(SymbolNameID) IsNot Nothing Then
                Me.Envelopes.ItembyNameID(SymbolNameID).IsSelected = True
                Return True
            End If
            If hydMiscComps.ItembyNameID(SymbolNameID) IsNot Nothing Then
                hydMiscComps.ItembyNameID(SymbolNameID).IsSelected = True
                Return True
            End If
            Return False
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Clears all selected Items
    ''' </summary>
    Public Sub ClearSelection()
        ' Walks the collections one after another inside one Try, so an exception in an earlier
        ' loop leaves the later collections' selection untouched. Unlike the Selected properties,
        ' this also clears miscellaneous components.
        Try
            For Each mItem In Me.Components
                mItem.IsSelected = False
            Next
            For Each mItem In Me.Ports
                mItem.IsSelected = False
            Next
            For Each mItem In Me.Connections
                mItem.IsSelected = False
            Next
            For Each mItem In Me.Envelopes
                mItem.IsSelected = False
            Next
            For Each mItem In Me.hydMiscComps
                mItem.IsSelected = False
            Next
        Catch ex As Exception

        End Try
    End Sub

 
  
   

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Each handler like this one listens to the same event on several collections and re-raises a
    ''' single system event. A subscriber can only tell which item fired it from the sender and
    ''' arguments passed through.
    ''' </summary>
    Private Sub hydComps_CompntAccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs) Handles hydComps.AccesryItemIDChanged, hydConnections.AccesryItemIDChanged, hydEnvelopes.AccesryItemIDChanged, hydPorts.AccesryItemIDChanged, hydMiscComps.AccesryItemIDChanged
        RaiseEvent ObjectAccesryItemIDChanged(sender, e)
    End Sub


    Private Sub hydComps_CompntAccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs) Handles hydComps.AccesryModelDataChanged, hydConnections.AccesryModelDataChanged, hydEnvelopes.AccesryModelDataChanged, hydPorts.AccesryModelDataChanged, hydMiscComps.AccesryModelDataChanged
        RaiseEvent ObjectAccesryModelDataChanged(sender, e)
    End Sub

    ''' <summary>
    ''' AssemblyIDChanged is forwarded from envelopes here and from components in
    ''' hydComps_AssemblyIDChanged. Ports, connections and miscellaneous components have no handler
    ''' for it in this class.
    ''' </summary>
    Private Sub hydEnvelopes_AssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydEnvelopes.AssemblyIDChanged
        RaiseEvent ObjectAssemblyIDChanged(sender, e)
    End Sub

    Private Sub hydComps_CompntBalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.BalloonTypeChanged, hydConnections.BalloonTypeChanged, hydEnvelopes.BalloonTypeChanged, hydPorts.BalloonTypeChanged, hydMiscComps.BalloonTypeChanged
        RaiseEvent ObjectBalloonTypeChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Physical connection changes are forwarded from the Connections collection only.
    ''' </summary>
    Private Sub hydConnections_ConnectionChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydConnections.PhysicalConnectionChanged
        RaiseEvent ObjectPhysicalConnectionChanged(sender, e)
    End Sub

    Private Sub hydComps_CompntDesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.DesignDataValeChanged, hydConnections.DesignDataValeChanged, hydEnvelopes.DesignDataValeChanged, hydPorts.DesignDataValeChanged, hydMiscComps.DesignDataValeChanged
        RaiseEvent ObjectDesignDataValeChanged(sender, e)
    End Sub
    Private Sub hydComps_CompntDisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs) Handles hydComps.DisplayStateChanged, hydConnections.DisplayStateChanged, hydEnvelopes.DisplayStateChanged, hydPorts.DisplayStateChanged, hydMiscComps.DisplayStateChanged
        RaiseEvent ObjectDisplayStateChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Ferrule ID changes are forwarded from miscellaneous components only.
    ''' </summary>
    Private Sub hydMiscComps_FerruleIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydMiscComps.FerruleIDChanged
        RaiseEvent ObjectFerruleIDChanged(sender, e)
    End Sub
    Private Sub hydComps_CompntItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.ItemIDChanged, hydConnections.ItemIDChanged, hydEnvelopes.ItemIDChanged, hydPorts.ItemIDChanged, hydMiscComps.ItemIDChanged
        RaiseEvent ObjectItemIDChanged(sender, e)
    End Sub


    Private Sub hydComps_AssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.AssemblyIDChanged
        RaiseEvent ObjectAssemblyIDChanged(sender, e)
    End Sub
    Private Sub hydComps_CompntModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.ModelDataValeChanged, hydConnections.ModelDataValeChanged, hydEnvelopes.ModelDataValeChanged, hydPorts.ModelDataValeChanged, hydMiscComps.ModelDataValeChanged
        RaiseEvent ObjectModelDataValeChanged(sender, e)
    End Sub
    Private Sub hydComps_SymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles hydComps.SymbolTypeChanged, hydConnections.SymbolTypeChanged, hydEnvelopes.SymbolTypeChanged, hydPorts.SymbolTypeChanged, hydMiscComps.SymbolTypeChanged
        RaiseEvent ObjectSymbolTypeChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Substitutes Me for the sender, so subscribers to SystemAccesryItemIDChanged receive this
    ''' HyDSystem, not the Accessories collection. The event arguments pass through unchanged.
    ''' </summary>
    Private Sub Accesres_ItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs) Handles Accesres.ItemIDChanged
        RaiseEvent SystemAccesryItemIDChanged(Me, e)
    End Sub
    Private Sub Accesres_MdoelDataValueChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs) Handles Accesres.MdoelDataValueChanged
        RaiseEvent SystemAccesryModelDataChanged(Me, e)
    End Sub


    ''' <summary>
    ''' Returns the live miscellaneous-components collection. It is the last collection searched by
    ''' the ID methods and the only one without a Selected property.
    ''' </summary>
    Public ReadOnly Property MiscComponents() As MiscComponents
        Get
            Return hydMiscComps
        End Get

    End Property
#End Region

  
End Class
