' Turns model, design and linked-document objects into the read-only caption text a property grid
' shows beside them. Every converter here refuses conversion from any source type, so a caption
' can never be typed back into an object. The two built on the expandable converter still let
' their objects open into child properties, while the linked-document converter stays a single
' line showing only its file name.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms

Class ModelAndDesignDataConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    ''' <summary>
    ''' Returns an empty string for every value and destination type, so the expandable node shows
    ''' no caption of its own, only its children.
    ''' </summary>
    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
    ByVal value As Object, ByVal destType As Type) As Object

        Return String.Empty
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        Return False
    End Function
End Class

Class ModelConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
    ByVal value As Object, ByVal destType As Type) As Object
        Dim strReturnValue As String
        ' Visual Basic evaluates both tests here, but the cast below only runs when value is a
        ' ModelData and the target is String; for example, a ModelCode of A12 yields the caption {
        ' A12 }.
        If destType Is GetType(String) And TypeOf (value) Is ModelData Then
            Dim model As ModelData = DirectCast(value, ModelData)
            Try
                If model("ModelCode").Value <> String.Empty Then
                    strReturnValue = "{ " + model("ModelCode").Value + " }"
                Else
                    strReturnValue = String.Empty
                End If
            Catch ex As Exception
                strReturnValue = String.Empty
            End Try


        Else
            strReturnValue = String.Empty
        End If
        Return strReturnValue

    End Function

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        Return False
    End Function


End Class


Class LinkedDocumentConverter
    Inherits System.ComponentModel.TypeConverter

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
    ByVal value As Object, ByVal destType As Type) As Object


        ' As a plain TypeConverter this offers no expansion, so a linked document shows as one
        ' line holding its FileName, and any other value shows as blank.
        If destType Is GetType(String) And TypeOf (value) Is LinkedDocument Then
            ConvertTo = DirectCast(value, LinkedDocument).FileName
        Else
            ConvertTo = String.Empty
        End If

    End Function


    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        Return False
    End Function


End Class
