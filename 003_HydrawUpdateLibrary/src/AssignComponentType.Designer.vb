<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssignComponentType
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.dgvComponentTypes = New System.Windows.Forms.DataGridView
        Me.compType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EquCompType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BtnAssignCompType = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        CType(Me.dgvComponentTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvComponentTypes
        '
        Me.dgvComponentTypes.AllowUserToAddRows = False
        Me.dgvComponentTypes.AllowUserToDeleteRows = False
        Me.dgvComponentTypes.AllowUserToOrderColumns = True
        Me.dgvComponentTypes.AllowUserToResizeRows = False
        DataGridViewCellStyle35.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dgvComponentTypes.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle35
        Me.dgvComponentTypes.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvComponentTypes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle36.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle36.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle36.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvComponentTypes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle36
        Me.dgvComponentTypes.ColumnHeadersHeight = 25
        Me.dgvComponentTypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvComponentTypes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.compType, Me.EquCompType})
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvComponentTypes.DefaultCellStyle = DataGridViewCellStyle37
        Me.dgvComponentTypes.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvComponentTypes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvComponentTypes.Location = New System.Drawing.Point(8, 14)
        Me.dgvComponentTypes.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.dgvComponentTypes.Name = "dgvComponentTypes"
        Me.dgvComponentTypes.ReadOnly = True
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvComponentTypes.RowHeadersDefaultCellStyle = DataGridViewCellStyle38
        Me.dgvComponentTypes.RowHeadersVisible = False
        Me.dgvComponentTypes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvComponentTypes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvComponentTypes.ShowCellErrors = False
        Me.dgvComponentTypes.ShowCellToolTips = False
        Me.dgvComponentTypes.ShowEditingIcon = False
        Me.dgvComponentTypes.Size = New System.Drawing.Size(433, 205)
        Me.dgvComponentTypes.TabIndex = 12
        '
        'compType
        '
        Me.compType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.compType.HeaderText = "Missing Component Type"
        Me.compType.Name = "compType"
        Me.compType.ReadOnly = True
        '
        'EquCompType
        '
        Me.EquCompType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.EquCompType.HeaderText = "Equivalent Component Type"
        Me.EquCompType.Name = "EquCompType"
        Me.EquCompType.ReadOnly = True
        '
        'BtnAssignCompType
        '
        Me.BtnAssignCompType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAssignCompType.Location = New System.Drawing.Point(303, 225)
        Me.BtnAssignCompType.Name = "BtnAssignCompType"
        Me.BtnAssignCompType.Size = New System.Drawing.Size(139, 25)
        Me.BtnAssignCompType.TabIndex = 14
        Me.BtnAssignCompType.Text = "Assign Component Type"
        Me.BtnAssignCompType.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(385, 274)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 25)
        Me.butCancel.TabIndex = 14
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Enabled = False
        Me.butOK.Location = New System.Drawing.Point(305, 274)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 25)
        Me.butOK.TabIndex = 14
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvComponentTypes)
        Me.GroupBox1.Controls.Add(Me.BtnAssignCompType)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(8, 1, 8, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(449, 258)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'AssignComponentType
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(469, 308)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AssignComponentType"
        Me.Padding = New System.Windows.Forms.Padding(8, 5, 10, 5)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Assign Component Type"
        CType(Me.dgvComponentTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvComponentTypes As System.Windows.Forms.DataGridView
    Friend WithEvents compType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EquCompType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnAssignCompType As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
