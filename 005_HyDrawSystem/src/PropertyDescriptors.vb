' Presents drawing-model objects as rows of a Windows Forms PropertyGrid by giving each kind of
' object its own PropertyDescriptor. Each descriptor captures one object in its constructor and
' answers GetValue from that captured object whatever component the grid passes.
' AccessoriesColDescriptor is the exception: it reads the value from the component. Collection
' descriptors hand back a whole collection, which the grid can show as a nested row. The
' DisplayPropertySpec, Orifice and PropertySpec descriptors read and write a single value on their
' object. Labels and help texts are looked up by key in a ResManager that each descriptor creates
' for itself, and three UITypeEditor classes set the edit button the grid draws.
Option Explicit On 
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports VestLocalization.ResManager

''' <summary>
''' One grid row for a single Connection; the label falls back to a numbered localized caption when
''' the connection's symbol has no item ID.
''' </summary>
Friend Class ConnectionDescriptor
    Inherits PropertyDescriptor

    ''' <summary>
    ''' The connection this row stands for. ComponentType, PropertyType and DisplayName all
    ''' dereference it, so it must not be Nothing when the grid queries the row.
    ''' </summary>
    Private varCont As Connection = Nothing
    Private index As Integer = 0
    ''' <summary>
    ''' Source of the localized caption and help text; each descriptor instance creates its own.
    ''' </summary>
    Private oResManager As VestLocalization.ResManager

    ''' <summary>
    ''' The row is named by its place, unique among its siblings. GetValue ignores the component
    ''' and returns this connection, so each descriptor serves exactly one connection.
    ''' </summary>
    Public Sub New(ByRef PropCont As Connection, ByVal Index As Integer, ByVal attrs() As System.Attribute)
        MyBase.New("#" & Index, attrs)
        varCont = PropCont
        Me.index = Index
        oResManager = New VestLocalization.ResManager
    End Sub

    ''' <summary>
    ''' Same as the overload above, but the row carries no attributes of its own.
    ''' </summary>
    Public Sub New(ByRef PropCont As Connection, ByVal Index As Integer)

        MyBase.New("#" & Index, Nothing)
        varCont = PropCont
        Me.index = Index
        oResManager = New VestLocalization.ResManager
    End Sub

    ''' <summary>
    ''' Builds the collection from the attributes given to the constructor, so category, editor or
    ''' converter hints must be supplied there.
    ''' </summary>
    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Component and property type are both the connection's runtime type, so a subclass of
    ''' Connection is reported as that subclass.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return varCont.GetType()
        End Get
    End Property

    ''' <summary>
    ''' VB treats a Nothing string as equal to String.Empty, so an unset ID also takes the fallback.
    ''' The fallback counts from one: index 2 shows as the "Connection" text followed by " [3]".
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If varCont.Symbol.ItemID.Value <> String.Empty Then
                Return varCont.Symbol.ItemID.Value
            Else
                Return oResManager.GetString("Connection") & " [" & (index + 1).ToString & "]"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("EditConnectionProperties"))
            Return builder.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varCont
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same "#" plus index text that the constructor passed to the base, so Name and the base name
    ''' agree.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" & index
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varCont.GetType()
        End Get
    End Property

    ''' <summary>
    ''' CanResetValue reports True, but resetting makes no change to the connection.
    ''' </summary>
    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' GetValue returns varCont itself, so this compares the held connection with itself. A missing
    ''' connection yields False instead of failing on Equals.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Dim Val As Object = GetValue(component)
        If varCont Is Nothing And Val Is Nothing Then
            Return False
        End If

        Return Not Val.Equals(varCont)
    End Function

    ''' <summary>
    ''' Assigning through this row leaves the held connection unchanged; only the connection's own
    ''' members can change it.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub
End Class


''' <summary>
''' Follows the same pattern as ConnectionDescriptor for one Envelope, with its own caption and help
''' keys.
''' </summary>
Friend Class EnvelopeDescriptor
    Inherits PropertyDescriptor

    Private varEnvelp As Envelope = Nothing
    Private index As Integer = 0
    Private oResManager As VestLocalization.ResManager

    ''' <summary>
    ''' The row is named by its place, unique among its siblings. GetValue returns this envelope
    ''' whatever component is passed.
    ''' </summary>
    Public Sub New(ByRef PropEnv As Envelope, ByVal Index As Integer, ByVal attrs() As System.Attribute)
        MyBase.New("#" & Index, attrs)
        varEnvelp = PropEnv
        Me.index = Index
        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef PropEnv As Envelope, ByVal Index As Integer)

        MyBase.New("#" & Index, Nothing)
        varEnvelp = PropEnv
        Me.index = Index
        oResManager = New VestLocalization.ResManager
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
            Return varEnvelp.GetType()
        End Get
    End Property

    ''' <summary>
    ''' An envelope whose symbol ID is empty or Nothing shows the "Envelope" text plus its one-based
    ''' place; index 0 gives " [1]".
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If varEnvelp.Symbol.ItemID.Value <> String.Empty Then
                Return varEnvelp.Symbol.ItemID.Value
            Else
                Return oResManager.GetString("Envelope") & " [" & (index + 1).ToString & "]"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("EditEnvelopeProperties"))
            Return builder.ToString

        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varEnvelp
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" & index
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varEnvelp.GetType()
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' Compares the envelope with itself, since GetValue returns the same field; it returns False
    ''' when no envelope is held.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Dim Val As Object = GetValue(component)
        If varEnvelp Is Nothing And Val Is Nothing Then
            Return False
        End If

        Return Not Val.Equals(varEnvelp)
    End Function

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub
End Class


''' <summary>
''' One grid row for an Accessory. Unlike the connection and envelope rows, it reads the item ID
''' from the accessory itself rather than from a Symbol.
''' </summary>
Friend Class AccessoryDescriptor
    Inherits PropertyDescriptor

    Private varAccessory As Accessory = Nothing
    Private index As Integer = 0
    Private oResManager As VestLocalization.ResManager

    ''' <summary>
    ''' The base name is built from the accessory's item ID, so a Nothing accessory fails here at
    ''' construction.
    ''' </summary>
    Public Sub New(ByRef PropAccessory As Accessory, ByVal Index As Integer, ByVal attrs() As System.Attribute)
        MyBase.New("#" + PropAccessory.ItemID.Value, attrs)

        varAccessory = PropAccessory
        Me.index = Index
        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef PropAccessory As Accessory, ByVal Index As Integer)

        MyBase.New("#" + PropAccessory.ItemID.Value, Nothing)
        varAccessory = PropAccessory
        Me.index = Index
        oResManager = New VestLocalization.ResManager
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
            Return varAccessory.GetType()
        End Get
    End Property

    ''' <summary>
    ''' A non-empty ID is shown as is; otherwise index 4 shows as the "Accessory" text followed by "
    ''' [5]".
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If varAccessory.ItemID.Value <> String.Empty Then
                Return varAccessory.ItemID.Value
            Else
                Return oResManager.GetString("Accessory") + " [" + (index + 1).ToString + "]"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("EditAccessory"))
            Return builder.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varAccessory
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns "#" plus the index, which differs from the ID-based name handed to the base
    ''' constructor. Lookups by Name therefore see "#0", "#1" and so on.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" + index.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varAccessory.GetType()
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' The held accessory is compared with itself, because GetValue returns that same field.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Dim Val As Object = GetValue(component)
        If varAccessory Is Nothing And Val Is Nothing Then
            Return False
        End If

        Return Not Val.Equals(varAccessory)
    End Function

    ''' <summary>
    ''' Nothing returns early, and any other value also returns without a change, so the held
    ''' accessory is never replaced.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        If (value Is Nothing) Then Return

    End Sub
End Class


''' <summary>
''' Parent row for the accessories collection, labelled with the localized "Accessories" caption.
''' </summary>
Friend Class AccessoriesColDescriptor
    Inherits PropertyDescriptor
    Private propAccessories As Accessories = Nothing
    Private oResManager As VestLocalization.ResManager

    ''' <summary>
    ''' The collection's ToString becomes the base name and Name, so it needs a non-Nothing
    ''' collection.
    ''' </summary>
    Public Sub New(ByRef propAccessoryCol As Accessories, ByVal attrs() As System.Attribute)
        MyBase.New(propAccessoryCol.ToString, attrs)
        propAccessories = propAccessoryCol
        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef propAccessoryCol As Accessories)

        MyBase.New(propAccessoryCol.ToString, Nothing)
        propAccessories = propAccessoryCol
        oResManager = New VestLocalization.ResManager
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
            Return propAccessories.GetType()
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oResManager.GetString("Accessories")
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("EditAccessories"))

            Return builder.ToString

        End Get
    End Property

    ''' <summary>
    ''' Reads the value late bound from the component's accessories member rather than from the
    ''' stored field. A component without such a member raises MissingMemberException at run time.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return component.accessories
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return propAccessories.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports String as the type when no collection is held, instead of dereferencing Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            If Not propAccessories Is Nothing Then
                Return propAccessories.GetType()
            Else
                Return GetType(String)
            End If
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' Never asks the grid to persist or bold this row.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

End Class


''' <summary>
''' Read-only row for the linked data of the model, labelled with the localized "LinkedData"
''' caption.
''' </summary>
Friend Class LinkedDataDescriptor
    Inherits PropertyDescriptor

    Private varLinkedData As LinkedData = Nothing
    Private oResManager As VestLocalization.ResManager

    Public Sub New(ByRef PropLinkedData As LinkedData, ByVal attrs() As System.Attribute)
        MyBase.New(PropLinkedData.ToString, attrs)
        varLinkedData = PropLinkedData
        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef PropLinkedData As LinkedData)

        MyBase.New(PropLinkedData.ToString, Nothing)
        varLinkedData = PropLinkedData
        oResManager = New VestLocalization.ResManager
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
            Return varLinkedData.GetType()
        End Get
    End Property

    ''' <summary>
    ''' The caption is returned with one space added after it.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oResManager.GetString("LinkedData") + " "
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("TheDocumentsAndCadModelsLinkedToTheModel"))

            Return builder.ToString

        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return varLinkedData
    End Function

    ''' <summary>
    ''' Read-only, so the grid does not offer to replace the linked data object. Its own members may
    ''' still be shown if the type provides them.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return varLinkedData.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return varLinkedData.GetType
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
''' Row for one collection of linked documents; the caller-given DocsType string serves as both its
''' name and its label.
''' </summary>
Friend Class LinkedDocsColDescriptor
    Inherits PropertyDescriptor

    Private LinkedDocsCol As LinkedDocuments = Nothing
    Private strDocsType As String
    Private oresManager As VestLocalization.ResManager
    ''' <summary>
    ''' Both overloads pass DocsType to the base as the name, so two rows built with the same
    ''' DocsType share a name.
    ''' </summary>
    Public Sub New(ByRef LinkedDocs As LinkedDocuments, ByVal DocsType As String, ByVal attrs() As System.Attribute)
        MyBase.New(DocsType, attrs)
        LinkedDocsCol = LinkedDocs
        strDocsType = DocsType
        oresManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef LinkedDocs As LinkedDocuments, ByVal DocsType As String)
        MyBase.New(DocsType, Nothing)
        LinkedDocsCol = LinkedDocs
        strDocsType = DocsType
        oresManager = New VestLocalization.ResManager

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
            Return LinkedDocsCol.GetType
        End Get
    End Property

    ''' <summary>
    ''' Shown verbatim and not localized here, so the caller decides the wording.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return strDocsType
        End Get
    End Property

    ''' <summary>
    ''' Uses the shared "HelpContents" text, the same one LinkedDocumentDescriptor shows.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oresManager.GetString("HelpContents"))
            Return builder.ToString

        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return LinkedDocsCol

    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return strDocsType
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            ' Falls back to String when the collection is Nothing.
            If Not LinkedDocsCol Is Nothing Then
                Return LinkedDocsCol.GetType()
            Else
                Return GetType(String)
            End If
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
''' Exposes one LinkedDocument as a read-only row labelled with its own Description, and named by
''' its place in the list, unique among its siblings.
''' </summary>
Friend Class LinkedDocumentDescriptor
    Inherits PropertyDescriptor
    ''' <summary>
    ''' The document this row shows; GetValue, DisplayName and both type properties read it.
    ''' </summary>
    Private LinkedDoc As LinkedDocument = Nothing
    Private oResManager As VestLocalization.ResManager
    Public Sub New(ByRef LinkedDoc As LinkedDocument, ByVal Index As Integer, ByVal attrs() As System.Attribute)
        MyBase.New("#" & Index, attrs)
        Me.LinkedDoc = LinkedDoc
        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef LinkedDoc As LinkedDocument, ByVal Index As Integer)
        MyBase.New("#" & Index, Nothing)
        Me.LinkedDoc = LinkedDoc
        oResManager = New VestLocalization.ResManager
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
            Return LinkedDoc.GetType
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return LinkedDoc.Description
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("HelpContents"))
            Return builder.ToString

        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return LinkedDoc
    End Function

    ''' <summary>
    ''' The grid shows the document but offers no way to replace it.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Defers to the base name, which holds the "#" and index text set in the constructor.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyBase.Name
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return LinkedDoc.GetType()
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
''' Row that lets the user choose how one display property appears in the drawing. Its value is the
''' spec's Visible state, not the spec object.
''' </summary>
Friend Class DisplyPropertySpecDescriptor
    Inherits PropertyDescriptor

    Private PropDisplyPropertySpec As DisplayPropertySpec = Nothing
    Private oresmanager As VestLocalization.ResManager
    Public Sub New(ByVal DPropSpec As DisplayPropertySpec, ByVal attrs() As System.Attribute)
        MyBase.New(DPropSpec.ToString, attrs)
        Me.PropDisplyPropertySpec = DPropSpec
        oresmanager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByVal DPropSpec As DisplayPropertySpec)
        MyBase.New(DPropSpec.ToString, Nothing)
        Me.PropDisplyPropertySpec = DPropSpec
        oresmanager = New VestLocalization.ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return CreateAttributeCollection()
        End Get
    End Property

    ''' <summary>
    ''' Reset is not offered for this row; a change is undone only by choosing the value again.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return PropDisplyPropertySpec.GetType
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return PropDisplyPropertySpec.DispalyName
        End Get
    End Property

    ''' <summary>
    ''' The text is joined as "SetTheDisplayOf" text, space, the property's display name, space,
    ''' "InTheDrawing" text. For a name "Pressure" it reads "&lt;SetTheDisplayOf text&gt; Pressure
    ''' &lt;InTheDrawing text&gt;".
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oresmanager.GetString("SetTheDisplayOf") & " ")
            builder.Append(PropDisplyPropertySpec.DispalyName)
            builder.Append(" " & oresmanager.GetString("InTheDrawing"))
            Return builder.ToString

        End Get
    End Property

    ''' <summary>
    ''' The grid edits the Visible value directly, so what it shows and writes is the state, not the
    ''' spec object.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return PropDisplyPropertySpec.Visible
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return PropDisplyPropertySpec.ToString
        End Get
    End Property

    ''' <summary>
    ''' Taken from the runtime type of Visible, so the grid picks the editor and converter
    ''' registered for that type.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return PropDisplyPropertySpec.Visible.GetType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' True only when Visible differs from InitalValue, which is what makes the grid show a changed
    ''' display setting in bold.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        If PropDisplyPropertySpec Is Nothing Then Return False

        Return (Not (PropDisplyPropertySpec.Visible.Equals(PropDisplyPropertySpec.InitalValue)))
    End Function

    ''' <summary>
    ''' Converts the chosen value to DisplayState and stores it on the spec; a value that cannot
    ''' convert raises InvalidCastException.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        PropDisplyPropertySpec.Visible = CType(value, DisplayState)
    End Sub

End Class
''' <summary>
''' Row for the size of one orifice; the grid edits OrificeValue rather than the Orifice object.
''' </summary>
Friend Class OrificeDescriptor
    Inherits PropertyDescriptor

    Private PropOrifice As Orifice = Nothing
    Private oresManager As VestLocalization.ResManager
    Public Sub New(ByVal Orf As Orifice, ByVal attrs() As System.Attribute)
        MyBase.New(Orf.ToString(), attrs)
        PropOrifice = Orf
        oresManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByVal Orf As Orifice)
        MyBase.New(Orf.ToString(), Nothing)
        PropOrifice = Orf
        oresManager = New VestLocalization.ResManager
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
            Return PropOrifice.GetType()
        End Get
    End Property

    ''' <summary>
    ''' Joins the localized "Orifice" text, " : " and the orifice ID; ID "A" shows as "&lt;Orifice
    ''' text&gt; : A".
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oresManager.GetString("Orifice") & " : " & PropOrifice.OrificeID
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oresManager.GetString("SetTheOrificesSize"))
            Return builder.ToString
        End Get
    End Property

    ''' <summary>
    ''' The grid edits OrificeValue directly, and SetValue writes it back.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return PropOrifice.OrificeValue
    End Function


    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return PropOrifice.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            ' The editor is chosen from the runtime type of OrificeValue, which fails if the value
            ' is Nothing.
            Return PropOrifice.OrificeValue.GetType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    ''' <summary>
    ''' Never reports a change to the grid, so an edited size is not shown in bold.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Stores the edited value converted to String on the orifice.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        PropOrifice.OrificeValue = CType(value, String)
    End Sub

End Class
''' <summary>
''' Parent row for the collection of display properties, labelled with the localized
''' "DisplaySetting" text.
''' </summary>
Friend Class DisplayPropertiesColDescriptor
    Inherits PropertyDescriptor

    Private DispPropCol As DisplayProperties = Nothing
    Private oResManager As VestLocalization.ResManager

    Public Sub New(ByVal DispPropCol As DisplayProperties, ByVal attrs() As System.Attribute)
        MyBase.New(DispPropCol.ToString(), attrs)

        Me.DispPropCol = DispPropCol
        oResManager = New VestLocalization.ResManager
    End Sub
    Public Sub New(ByVal DispPropCol As DisplayProperties)
        MyBase.New(DispPropCol.ToString(), Nothing)

        Me.DispPropCol = DispPropCol
        oResManager = New VestLocalization.ResManager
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
            Return DispPropCol.GetType
        End Get
    End Property

    ''' <summary>
    ''' A fixed localized caption, whatever the collection holds.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oResManager.GetString("DisplaySetting")
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oResManager.GetString("PropertiesDisplayedInTheDrawng"))
            Return builder.ToString
        End Get
    End Property

    ''' <summary>
    ''' Returns the whole collection so the grid can show it as one expandable row.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return DispPropCol
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return DispPropCol.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return DispPropCol.GetType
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
''' Parent row for the orifices of a symbol. Unlike the other descriptors it has only the
''' constructor that takes attributes.
''' </summary>
Friend Class OrificesColDescriptor
    Inherits PropertyDescriptor

    Private OrificeColl As Orifices = Nothing
    Private oresManager As VestLocalization.ResManager

    ''' <summary>
    ''' The collection's ToString becomes the row's name, so the collection must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal OficeCol As Orifices, ByVal attrs() As System.Attribute)
        MyBase.New(OficeCol.ToString(), attrs)
        OrificeColl = OficeCol
        oresManager = New VestLocalization.ResManager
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
            Return OrificeColl.GetType()
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return oresManager.GetString("Orifices")
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            builder.Append(oresManager.GetString("EditOrificesInTheSymbol"))
            Return builder.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return OrificeColl
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return OrificeColl.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return OrificeColl.GetType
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
''' Row for one generic PropertySpec whose value is edited as a string. Name, label, read-only state
''' and reset all come from the spec.
''' </summary>
Friend Class PropertySpecDescriptor
    Inherits PropertyDescriptor

    Private Prop As PropertySpec = Nothing
    Private oResManager As VestLocalization.ResManager
    ''' <summary>
    ''' The base is given the spec's Name, but the Name property below returns InternalName instead.
    ''' </summary>
    Public Sub New(ByRef Item As PropertySpec, ByVal attrs() As System.Attribute)
        MyBase.New(Item.Name, attrs)

        Me.Prop = Item

        oResManager = New VestLocalization.ResManager
    End Sub

    Public Sub New(ByRef Item As PropertySpec)
        MyBase.New(Item.Name, Nothing)

        Me.Prop = Item

        oResManager = New VestLocalization.ResManager
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return Me.CreateAttributeCollection()
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return Prop.GetType()
        End Get
    End Property

    ''' <summary>
    ''' The spec's Name is shown as the label, while InternalName serves as the lookup key.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return Prop.Name
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim builder As New System.Text.StringBuilder
            ' Built as a leading space, the "Set" text, the spec name, then the
            ' "OfTheSelectedItem" text. For "Width" it reads " <Set text> Width <OfTheSelectedItem
            ' text>".
            builder.Append(" " & oResManager.GetString("Set") & " " & Prop.Name & " " & oResManager.GetString("OfTheSelectedItem"))

            Return builder.ToString
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return Prop.Value
    End Function

    ''' <summary>
    ''' Follows the spec's own IsReadonly flag, so whether the grid allows editing is decided per
    ''' spec.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Prop.IsReadonly
        End Get
    End Property

    ''' <summary>
    ''' InternalName is the key that PropSpecEdiValueFromMasterLstEditor uses to find the spec again
    ''' on the grid's selected object.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return Prop.InternalName
        End Get
    End Property

    ''' <summary>
    ''' Reports the PropertySpec type itself, not the type of its Value.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return Prop.GetType
        End Get
    End Property

    ''' <summary>
    ''' A master-list value is cleared to an empty string; any other value returns to InitalValue.
    ''' </summary>
    Public Overrides Sub ResetValue(ByVal component As Object)
        If Not Prop.ValueFromMasterList Then
            Prop.Value = Prop.InitalValue
        Else
            Prop.Value = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' A Nothing value is treated as unchanged. Otherwise, InitalValue "10" with Value "12" gives
    ''' True and the grid shows the row in bold.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        If Prop.Value Is Nothing Then
            Return False
        End If
        Return (Not (Prop.Value.Equals(Prop.InitalValue)))
    End Function

    ''' <summary>
    ''' Converts the edited value to String with the usual VB rules and stores it on the spec.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        Prop.Value = CType(value, String)
    End Sub
End Class

''' <summary>
''' Editor that makes the grid draw a drop-down arrow. EditValue is not overridden, so the base
''' returns the value unchanged.
''' </summary>
Friend Class BalloonTypeEditor
    Inherits UITypeEditor

    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

End Class

''' <summary>
''' Editor that removes any edit button from the row.
''' </summary>
Friend Class BlockEditorButtons
    Inherits UITypeEditor

    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.None
    End Function
End Class


''' <summary>
''' Modal editor that hands editing to the spec's master-list event, then reads back whatever value
''' the spec holds afterwards.
''' </summary>
Friend Class PropSpecEdiValueFromMasterLstEditor
    Inherits UITypeEditor
    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

    ''' <summary>
    ''' Returns an empty string, not the incoming value, whenever the service or the spec cannot be
    ''' found.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If (Not context Is Nothing And Not context.Instance Is Nothing And Not provider Is Nothing) Then
            ' The editor service is fetched from the provider, and the rest runs only when one is
            ' available.
            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If Not service Is Nothing Then
                ' Late-bound lookup by the row's Name, which for a PropertySpecDescriptor is the
                ' spec's InternalName. The selected instance must therefore expose an Item member
                ' keyed by that name.
                Dim LocObjSelectedProperty As PropertySpec = context.Instance.Item(context.PropertyDescriptor.Name)
                If Not LocObjSelectedProperty Is Nothing Then
                    ' Whatever handles this call runs before Value is read, so a value set there
                    ' becomes the grid's new value.
                    LocObjSelectedProperty.InvokeEditValueFromMasterListEvent()
                    Return LocObjSelectedProperty.Value ' Set the value of the text editor here! 
                Else
                    Return String.Empty
                End If
            End If
        End If
        Return String.Empty


    End Function

    ''' <summary>
    ''' Modal style makes the grid show an ellipsis button that calls EditValue above.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
End Class
