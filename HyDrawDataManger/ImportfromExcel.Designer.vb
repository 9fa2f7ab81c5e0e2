<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportfromExcel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.ExcelDataFile = New System.Windows.Forms.Label
        Me.TextBoxExcelPath = New System.Windows.Forms.TextBox
        Me.ButtonBrowse = New System.Windows.Forms.Button
        Me.LabelSheet = New System.Windows.Forms.Label
        Me.ComboSheet = New System.Windows.Forms.ComboBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ExcelDataFile
        '
        Me.ExcelDataFile.AutoSize = True
        Me.ExcelDataFile.Location = New System.Drawing.Point(12, 12)
        Me.ExcelDataFile.Name = "ExcelDataFile"
        Me.ExcelDataFile.Text = "Excel data file"
        '
        'TextBoxExcelPath
        '
        Me.TextBoxExcelPath.Location = New System.Drawing.Point(12, 32)
        Me.TextBoxExcelPath.Name = "TextBoxExcelPath"
        Me.TextBoxExcelPath.Size = New System.Drawing.Size(260, 20)
        Me.TextBoxExcelPath.TabIndex = 0
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Location = New System.Drawing.Point(278, 30)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(30, 23)
        Me.ButtonBrowse.TabIndex = 1
        Me.ButtonBrowse.Text = "..."
        '
        'LabelSheet
        '
        Me.LabelSheet.AutoSize = True
        Me.LabelSheet.Location = New System.Drawing.Point(12, 60)
        Me.LabelSheet.Name = "LabelSheet"
        Me.LabelSheet.Text = "Sheet"
        '
        'ComboSheet
        '
        Me.ComboSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSheet.FormattingEnabled = True
        Me.ComboSheet.Location = New System.Drawing.Point(12, 80)
        Me.ComboSheet.Name = "ComboSheet"
        Me.ComboSheet.Size = New System.Drawing.Size(296, 21)
        Me.ComboSheet.TabIndex = 0
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(152, 116)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Location = New System.Drawing.Point(233, 116)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "Cancel"
        '
        'ImportfromExcel
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(320, 151)
        Me.Controls.Add(Me.ExcelDataFile)
        Me.Controls.Add(Me.TextBoxExcelPath)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.LabelSheet)
        Me.Controls.Add(Me.ComboSheet)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportfromExcel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ImportModelDataFromExcel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExcelDataFile As System.Windows.Forms.Label
    Friend WithEvents TextBoxExcelPath As System.Windows.Forms.TextBox
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents LabelSheet As System.Windows.Forms.Label
    Friend WithEvents ComboSheet As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
