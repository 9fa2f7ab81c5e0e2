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
        Dim sFile As String = CType(value, LinkedDocument).FullFileName
        ' Mono runs a data file itself rather than its associated program: hand it to xdg-open there.
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & sFile.Replace("\", "/") & """") Else Process.Start(sFile)
        Return value
    End Function
End Class
