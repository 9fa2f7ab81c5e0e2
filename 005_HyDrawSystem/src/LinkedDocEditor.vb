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
        OpenFile(CType(value, LinkedDocument).FullFileName)
        Return value
    End Function

    ''' <summary>
    ''' Opens a file with its associated program. Mono runs a data file itself rather than its
    ''' program: there the file goes to xdg-open.
    ''' </summary>
    Public Shared Sub OpenFile(ByVal FileName As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & FileName.Replace("\", "/") & """") Else Process.Start(FileName)
    End Sub
End Class
