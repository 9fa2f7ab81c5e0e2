Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Editor of a symbol's Orifices row: a dialog with a grid of the orifice sizes.
''' </summary>
Public Class OrificeEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Modal makes the grid show a button on the row that calls EditValue.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Using oForm As New Form, oGrid As New PropertyGrid
            oForm.Text = New VestLocalization.ResManager().GetString("SetTheOrificesSize")
            oGrid.Dock = DockStyle.Fill
            oGrid.ToolbarVisible = False
            ' The grid edits the Orifices instance in place, so changes hold whether or not the
            ' user confirms the dialog.
            oGrid.SelectedObject = value
            oForm.Controls.Add(oGrid)
            oForm.ShowDialog()
        End Using
        ' The same instance is returned, so the row keeps its object.
        Return value
    End Function
End Class
