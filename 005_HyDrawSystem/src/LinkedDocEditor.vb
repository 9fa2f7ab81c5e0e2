Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Editor of one linked document row: its button opens the document.
''' </summary>
Public Class LinkedDocEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Process.Start(CType(value, LinkedDocument).FullFileName)
        Return value
    End Function
End Class
