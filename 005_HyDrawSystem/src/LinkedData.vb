' Presents linked files to TypeDescriptor-based property browsing as a two-level tree. LinkedData
' holds two LinkedDocuments collections and reports each non-null one as a single property with a
' localized label. Each LinkedDocuments collection in turn reports every LinkedDocument it holds
' as its own property, keyed by list position. The attributes attached at each level pair an
' editor with a converter. The converters supply the one-line text shown for a collapsed node and
' let the node expand.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VestLocalization

''' <summary>
''' Only the descriptors built in GetProperties1 define what a browser sees on this object. The two
''' collection properties are not shown through ordinary reflection.
''' </summary>
Public Class LinkedData
    Implements ICustomTypeDescriptor

    Private PropLinkedGeometries As LinkedDocuments
    Private PropLinkedDocs As LinkedDocuments
    ''' <summary>
    ''' Supplies the localized display labels "Documents" and "CadModel" used for the two
    ''' descriptors.
    ''' </summary>
    Private oResManager As New VestLocalization.ResManager
    Public Property LinkedGeometries() As LinkedDocuments
        Get
            Return PropLinkedGeometries
        End Get
        Set(ByVal Value As LinkedDocuments)
            PropLinkedGeometries = Value
        End Set
    End Property

    Public Property LinkedDocuments() As LinkedDocuments
        Get
            Return PropLinkedDocs
        End Get
        Set(ByVal Value As LinkedDocuments)
            PropLinkedDocs = Value
        End Set
    End Property

    ''' <summary>
    ''' Every pass-through member calls TypeDescriptor with noCustomTypeDesc set to True. This
    ''' returns the reflected metadata and does not re-enter this ICustomTypeDescriptor
    ''' implementation, which would recurse.
    ''' </summary>
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Function GetEvents1() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' Returning Me makes this instance the target that descriptors read from and write to.
    ''' </summary>
    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' The attributes filter is ignored, so callers get the same set whatever they pass. A
    ''' collection that is Nothing produces no row: with both set there are two properties, with
    ''' neither set there are none.
    ''' </summary>
    Private Function GetProperties1(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim ppCollection As PropertyDescriptorCollection = _
            New PropertyDescriptorCollection(Nothing)


        ' Both descriptors share this one array, so both rows get the BlockEditorButtons editor
        ' and the LinkedDocumentsColConverter text and expansion.
        Dim attrs(1) As Attribute
        attrs(0) = New EditorAttribute( _
                                          GetType(BlockEditorButtons).AssemblyQualifiedName, _
                                          GetType(UITypeEditor))
        attrs(1) = New TypeConverterAttribute(GetType(LinkedDocumentsColConverter))
        If Not Me.LinkedDocuments Is Nothing Then
            Dim LinkedDocs As New LinkedDocsColDescriptor( _
                                        Me.LinkedDocuments, oResManager.GetString("Documents"), attrs)

            ppCollection.Add(LinkedDocs)
        End If

        If Not Me.LinkedGeometries Is Nothing Then
            Dim LinkedModel As New LinkedDocsColDescriptor( _
                                        Me.LinkedGeometries, oResManager.GetString("CadModel"), attrs)

            ppCollection.Add(LinkedModel)
        End If


        Return ppCollection
    End Function


    ''' <summary>
    ''' New Attribute(0) {} is a one-element array holding Nothing, not an empty array. The overload
    ''' ignores it either way.
    ''' </summary>
    Private Function GetProperties1() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties1(New Attribute(0) {})
    End Function

End Class
''' <summary>
''' Marks a LinkedData value as expandable in a property browser while keeping its collapsed row
''' text blank.
''' </summary>
Friend Class LinkedDataConverter
    Inherits ExpandableObjectConverter
    Private propLinkedData As LinkedData

    ''' <summary>
    ''' Converting a LinkedData to String yields an empty string, so only the expanded child rows
    ''' carry information. Other values and target types fall through to ExpandableObjectConverter.
    ''' </summary>
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is LinkedData Then
            propLinkedData = CType(value, LinkedData)
            Return String.Empty
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Reports that it can convert from the LinkedData type itself. Any other source type is left
    ''' to the base converter's answer.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType.Equals(GetType(LinkedData)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function
End Class
''' <summary>
''' A plain record of a file name, a free-text description and the folder that holds the file.
''' </summary>
Public Class LinkedDocument

    Private DocFileName, DocDescription, DocPath As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal FileName As String, ByVal Description As String, ByVal FilePath As String)
        DocFileName = FileName
        DocDescription = Description
        DocPath = FilePath
    End Sub
    Public Property FileName() As String
        Get
            Return DocFileName
        End Get
        Set(ByVal Value As String)
            DocFileName = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return DocDescription
        End Get
        Set(ByVal Value As String)
            DocDescription = Value
        End Set
    End Property
    Public Property FolderPath() As String
        Get
            Return DocPath
        End Get
        Set(ByVal Value As String)
            DocPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Joins the folder and file name, adding a backslash only when the folder ends in neither "/"
    ''' nor "\". For example, "C:\Docs" with "a.txt" gives "C:\Docs\a.txt", and "C:\Docs\" gives the
    ''' same result. FolderPath must be set before reading this, because EndsWith is called on it.
    ''' </summary>
    Public ReadOnly Property FullFileName() As String
        Get
            If DocPath.EndsWith("/") = True Then
                Return DocPath + FileName
            ElseIf DocPath.EndsWith("\") = True Then
                Return DocPath + FileName
            Else
                Return DocPath + "\" + FileName
            End If
        End Get

    End Property

End Class

''' <summary>
''' A typed list of LinkedDocument built on CollectionBase. It also describes itself so that each
''' element appears as a separately editable property.
''' </summary>
Public Class LinkedDocuments : Inherits System.Collections.CollectionBase : Implements ICustomTypeDescriptor

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>
    ''' While the list is empty, any index returns Nothing instead of throwing. Once the list has
    ''' items, an index out of range raises the usual list exception. The setter performs no such
    ''' check.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As LinkedDocument
        Get
            If List.Count > 0 Then
                Return CType(List.Item(index), LinkedDocument)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As LinkedDocument)
            List.Item(index) = Value
        End Set
    End Property


    Public Sub Add(ByVal Item As LinkedDocument)
        List.Add(Item)
    End Sub


    ''' <summary>
    ''' An exception raised by the removal is caught and discarded. For example, removing an item
    ''' not in the list leaves the list unchanged and raises nothing to the caller.
    ''' </summary>
    Public Sub RemoveItem(ByVal Item As LinkedDocument)
        Try
            List.Remove(Item)
        Catch eX As Exception

        End Try
    End Sub

    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Private Function GetEvents1() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' One descriptor is produced per element, in list order, and each is given its position. For
    ''' example, three documents yield descriptors with indexes 0, 1 and 2. The attributes filter is
    ''' ignored.
    ''' </summary>
    Private Function GetProperties1(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim ppCollection As _
         PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)

        Dim collIndex As Integer
        For collIndex = 0 To List.Count - 1

            ' A fresh attribute pair is built for every element. Each element row therefore uses
            ' the LinkedDocEditor editor and the LinkedDocumentConverter converter.
            Dim attrs(1) As Attribute
            attrs(0) = New EditorAttribute( _
                                              GetType(LinkedDocEditor).AssemblyQualifiedName, _
                                              GetType(UITypeEditor))
            attrs(1) = New TypeConverterAttribute(GetType(LinkedDocumentConverter))

            Dim ppDescriptor As LinkedDocumentDescriptor = _
                New LinkedDocumentDescriptor(List.Item(collIndex), collIndex, attrs)

            ppCollection.Add(ppDescriptor)
        Next

        Return ppCollection
    End Function

    ''' <summary>
    ''' Passes a one-element array holding Nothing, which the overload ignores.
    ''' </summary>
    Private Function GetProperties1() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties1(New Attribute(0) {})
    End Function

End Class

''' <summary>
''' Gives a LinkedDocuments property its collapsed row text and makes it expandable into
''' per-document rows.
''' </summary>
Friend Class LinkedDocumentsColConverter
    Inherits ExpandableObjectConverter
    Private LinkedDocsCol As LinkedDocuments
    ''' <summary>
    ''' Supplies the localized "None" text used in the ConvertTo output.
    ''' </summary>
    Private oResManager As New VestLocalization.ResManager

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object

        ' A LinkedDocuments converted to String shows its documents' descriptions in braces (empty
        ' when it holds none). Any other value or target goes to ExpandableObjectConverter.
        If destType Is GetType(System.String) And TypeOf value Is LinkedDocuments Then
            LinkedDocsCol = CType(value, LinkedDocuments)
            Dim stMessage As New Text.StringBuilder
            If LinkedDocsCol Is Nothing Then
                stMessage.Append("{" + oResManager.GetString("None") + "}")
            ElseIf LinkedDocsCol.Count > 0 Then

                stMessage.Append("{")
                Dim ic As Integer

                ' Descriptions are joined with commas and no spaces. For example, descriptions
                ' "Plan" and "Section" produce "{Plan,Section}". A document whose Description is
                ' Nothing contributes nothing between its commas.
                For ic = 0 To LinkedDocsCol.Count - 1

                    If ic > 0 Then stMessage.Append(",")
                    stMessage.Append(LinkedDocsCol.Item(ic).Description)
                Next
                stMessage.Append("}")
            End If
            Return stMessage.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Reports that it can convert from the LinkedDocument type. Every other source type is decided
    ''' by ExpandableObjectConverter.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType.Equals(GetType(LinkedDocument)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' A string value is returned unchanged, not parsed back into a collection. Non-string values
    ''' go to the base converter.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf (value) Is String Then
            Dim stItem As String = CType(value, String)
            Try
                Return value
            Catch ex As Exception
                Throw New InvalidCastException(CType(value, String))
            End Try
        Else
            Return MyBase.ConvertFrom(context, culture, value)
        End If
    End Function

End Class
