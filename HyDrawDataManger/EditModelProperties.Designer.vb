<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditModelProperties
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Editproperties1 = New HyDrawSystem.Editproperties
        Me.SuspendLayout()
        '
        'Editproperties1
        '
        Me.Editproperties1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Editproperties1.Location = New System.Drawing.Point(0, 0)
        Me.Editproperties1.Name = "Editproperties1"
        Me.Editproperties1.Size = New System.Drawing.Size(300, 300)
        Me.Editproperties1.TabIndex = 0
        '
        'EditModelProperties
        '
        Me.Controls.Add(Me.Editproperties1)
        Me.Name = "EditModelProperties"
        Me.Size = New System.Drawing.Size(300, 300)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Editproperties1 As HyDrawSystem.Editproperties
End Class
