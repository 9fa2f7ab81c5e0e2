<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ERPInterfaceManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ERPInterfaceManager))
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SplitContainerUp = New System.Windows.Forms.SplitContainer()
        Me.BtnSelection = New System.Windows.Forms.Button()
        Me.BtnCancel1 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ChkListBoxSelectColumn = New System.Windows.Forms.CheckedListBox()
        Me.CmbExcelSheet = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnBrowse = New System.Windows.Forms.Button()
        Me.TxtExcelPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.DataGridViewMapProp = New System.Windows.Forms.DataGridView()
        Me.ExcelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HyDrawColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnMapProperty = New System.Windows.Forms.Button()
        Me.LblMapProps = New System.Windows.Forms.Label()
        Me.LblSlctCol = New System.Windows.Forms.Label()
        CType(Me.SplitContainerUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerUp.Panel1.SuspendLayout()
        Me.SplitContainerUp.Panel2.SuspendLayout()
        Me.SplitContainerUp.SuspendLayout()
        CType(Me.DataGridViewMapProp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.FileName = "OpenFileDialog1"
        '
        'SplitContainerUp
        '
        Me.SplitContainerUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerUp.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerUp.Name = "SplitContainerUp"
        '
        'SplitContainerUp.Panel1
        '
        Me.SplitContainerUp.Panel1.Controls.Add(Me.LblSlctCol)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.BtnSelection)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.BtnCancel1)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.ChkListBoxSelectColumn)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.CmbExcelSheet)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.BtnBrowse)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.TxtExcelPath)
        Me.SplitContainerUp.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainerUp.Panel2
        '
        Me.SplitContainerUp.Panel2.Controls.Add(Me.LblMapProps)
        Me.SplitContainerUp.Panel2.Controls.Add(Me.BtnBack)
        Me.SplitContainerUp.Panel2.Controls.Add(Me.BtnCancel)
        Me.SplitContainerUp.Panel2.Controls.Add(Me.BtnOK)
        Me.SplitContainerUp.Panel2.Controls.Add(Me.DataGridViewMapProp)
        Me.SplitContainerUp.Panel2.Controls.Add(Me.BtnMapProperty)
        Me.SplitContainerUp.Size = New System.Drawing.Size(954, 335)
        Me.SplitContainerUp.SplitterDistance = 471
        Me.SplitContainerUp.TabIndex = 0
        '
        'BtnSelection
        '
        Me.BtnSelection.Enabled = False
        Me.BtnSelection.Location = New System.Drawing.Point(9, 300)
        Me.BtnSelection.Name = "BtnSelection"
        Me.BtnSelection.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelection.TabIndex = 35
        Me.BtnSelection.Text = "None"
        Me.BtnSelection.UseVisualStyleBackColor = True
        '
        'BtnCancel1
        '
        Me.BtnCancel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel1.Location = New System.Drawing.Point(385, 301)
        Me.BtnCancel1.Name = "BtnCancel1"
        Me.BtnCancel1.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel1.TabIndex = 34
        Me.BtnCancel1.Text = "Cancel"
        Me.BtnCancel1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(305, 301)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 33
        Me.Button1.Text = "Next"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ChkListBoxSelectColumn
        '
        Me.ChkListBoxSelectColumn.CheckOnClick = True
        Me.ChkListBoxSelectColumn.ColumnWidth = 150
        Me.ChkListBoxSelectColumn.FormattingEnabled = True
        Me.ChkListBoxSelectColumn.Location = New System.Drawing.Point(10, 110)
        Me.ChkListBoxSelectColumn.MultiColumn = True
        Me.ChkListBoxSelectColumn.Name = "ChkListBoxSelectColumn"
        Me.ChkListBoxSelectColumn.Size = New System.Drawing.Size(449, 184)
        Me.ChkListBoxSelectColumn.TabIndex = 31
        '
        'CmbExcelSheet
        '
        Me.CmbExcelSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbExcelSheet.FormattingEnabled = True
        Me.CmbExcelSheet.Location = New System.Drawing.Point(10, 65)
        Me.CmbExcelSheet.Name = "CmbExcelSheet"
        Me.CmbExcelSheet.Size = New System.Drawing.Size(169, 21)
        Me.CmbExcelSheet.TabIndex = 27
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Select Sheet"
        '
        'BtnBrowse
        '
        Me.BtnBrowse.Location = New System.Drawing.Point(385, 20)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(75, 25)
        Me.BtnBrowse.TabIndex = 24
        Me.BtnBrowse.Text = "Browse..."
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'TxtExcelPath
        '
        Me.TxtExcelPath.Location = New System.Drawing.Point(10, 24)
        Me.TxtExcelPath.Name = "TxtExcelPath"
        Me.TxtExcelPath.Size = New System.Drawing.Size(369, 20)
        Me.TxtExcelPath.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Excel Data file"
        '
        'BtnBack
        '
        Me.BtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBack.Location = New System.Drawing.Point(235, 301)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(75, 25)
        Me.BtnBack.TabIndex = 33
        Me.BtnBack.Text = "Back"
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.Location = New System.Drawing.Point(395, 301)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel.TabIndex = 32
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(315, 301)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.TabIndex = 31
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'DataGridViewMapProp
        '
        Me.DataGridViewMapProp.AllowUserToAddRows = False
        Me.DataGridViewMapProp.AllowUserToDeleteRows = False
        Me.DataGridViewMapProp.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataGridViewMapProp.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewMapProp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewMapProp.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridViewMapProp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewMapProp.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewMapProp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewMapProp.ColumnHeadersHeight = 25
        Me.DataGridViewMapProp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridViewMapProp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ExcelColumn, Me.HyDrawColumn})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewMapProp.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewMapProp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewMapProp.Location = New System.Drawing.Point(10, 26)
        Me.DataGridViewMapProp.Name = "DataGridViewMapProp"
        Me.DataGridViewMapProp.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewMapProp.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewMapProp.RowHeadersVisible = False
        Me.DataGridViewMapProp.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridViewMapProp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewMapProp.ShowCellErrors = False
        Me.DataGridViewMapProp.ShowEditingIcon = False
        Me.DataGridViewMapProp.ShowRowErrors = False
        Me.DataGridViewMapProp.Size = New System.Drawing.Size(459, 268)
        Me.DataGridViewMapProp.TabIndex = 25
        '
        'ExcelColumn
        '
        Me.ExcelColumn.HeaderText = "Column Name"
        Me.ExcelColumn.Name = "ExcelColumn"
        Me.ExcelColumn.ReadOnly = True
        Me.ExcelColumn.Width = 180
        '
        'HyDrawColumn
        '
        Me.HyDrawColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.HyDrawColumn.HeaderText = "Equivalent HyDraw Property"
        Me.HyDrawColumn.Name = "HyDrawColumn"
        Me.HyDrawColumn.ReadOnly = True
        '
        'BtnMapProperty
        '
        Me.BtnMapProperty.Location = New System.Drawing.Point(9, 300)
        Me.BtnMapProperty.Name = "BtnMapProperty"
        Me.BtnMapProperty.Size = New System.Drawing.Size(100, 25)
        Me.BtnMapProperty.TabIndex = 28
        Me.BtnMapProperty.Text = "Map Property"
        Me.BtnMapProperty.UseVisualStyleBackColor = True
        '
        'LblMapProps
        '
        Me.LblMapProps.AutoSize = True
        Me.LblMapProps.Location = New System.Drawing.Point(7, 9)
        Me.LblMapProps.Name = "LblMapProps"
        Me.LblMapProps.Size = New System.Drawing.Size(77, 13)
        Me.LblMapProps.TabIndex = 34
        Me.LblMapProps.Text = "Map properties"
        '
        'LblSlctCol
        '
        Me.LblSlctCol.AutoSize = True
        Me.LblSlctCol.Location = New System.Drawing.Point(9, 93)
        Me.LblSlctCol.Name = "LblSlctCol"
        Me.LblSlctCol.Size = New System.Drawing.Size(79, 13)
        Me.LblSlctCol.TabIndex = 36
        Me.LblSlctCol.Text = "Select columns"
        '
        'ERPInterfaceManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(954, 335)
        Me.Controls.Add(Me.SplitContainerUp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ERPInterfaceManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HyDraw Update From Excel Interface Manager"
        Me.SplitContainerUp.Panel1.ResumeLayout(False)
        Me.SplitContainerUp.Panel1.PerformLayout()
        Me.SplitContainerUp.Panel2.ResumeLayout(False)
        Me.SplitContainerUp.Panel2.PerformLayout()
        CType(Me.SplitContainerUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUp.ResumeLayout(False)
        CType(Me.DataGridViewMapProp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SplitContainerUp As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnCancel1 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ChkListBoxSelectColumn As System.Windows.Forms.CheckedListBox
    Friend WithEvents CmbExcelSheet As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents TxtExcelPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents DataGridViewMapProp As System.Windows.Forms.DataGridView
    Friend WithEvents BtnMapProperty As System.Windows.Forms.Button
    Friend WithEvents BtnSelection As System.Windows.Forms.Button
    Friend WithEvents ExcelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HyDrawColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents LblMapProps As Label
    Friend WithEvents LblSlctCol As Label
End Class
