<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDrawings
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
        Me.btnCancelSettings = New System.Windows.Forms.Button()
        Me.grpDrawings = New System.Windows.Forms.GroupBox()
        Me.dvgDrawings = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.btnDrawings = New System.Windows.Forms.Button()
        Me.txtReplaceSuffix = New System.Windows.Forms.TextBox()
        Me.lblReplaceSuffix = New System.Windows.Forms.Label()
        Me.lblFindPrefix = New System.Windows.Forms.Label()
        Me.txtFindPrefix = New System.Windows.Forms.TextBox()
        Me.btnRename = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbnPrefixSuffix = New System.Windows.Forms.RadioButton()
        Me.rbnFindReplace = New System.Windows.Forms.RadioButton()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.grpDrawings.SuspendLayout()
        CType(Me.dvgDrawings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelSettings
        '
        Me.btnCancelSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelSettings.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelSettings.Location = New System.Drawing.Point(382, 309)
        Me.btnCancelSettings.Name = "btnCancelSettings"
        Me.btnCancelSettings.Size = New System.Drawing.Size(90, 40)
        Me.btnCancelSettings.TabIndex = 18
        Me.btnCancelSettings.Text = "Cancel"
        Me.btnCancelSettings.UseVisualStyleBackColor = True
        '
        'grpDrawings
        '
        Me.grpDrawings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDrawings.Controls.Add(Me.dvgDrawings)
        Me.grpDrawings.Location = New System.Drawing.Point(12, 12)
        Me.grpDrawings.Name = "grpDrawings"
        Me.grpDrawings.Size = New System.Drawing.Size(463, 195)
        Me.grpDrawings.TabIndex = 19
        Me.grpDrawings.TabStop = False
        Me.grpDrawings.Text = "GroupBox1"
        '
        'dvgDrawings
        '
        Me.dvgDrawings.AllowUserToAddRows = False
        Me.dvgDrawings.AllowUserToDeleteRows = False
        Me.dvgDrawings.AllowUserToResizeRows = False
        Me.dvgDrawings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgDrawings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.dvgDrawings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dvgDrawings.Location = New System.Drawing.Point(3, 16)
        Me.dvgDrawings.Name = "dvgDrawings"
        Me.dvgDrawings.RowHeadersVisible = False
        Me.dvgDrawings.Size = New System.Drawing.Size(457, 176)
        Me.dvgDrawings.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Column1.HeaderText = "Copy"
        Me.Column1.MinimumWidth = 32
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 56
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Gray
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column2.HeaderText = "Old File Name"
        Me.Column2.MinimumWidth = 120
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 120
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.HeaderText = "New File Name"
        Me.Column3.Name = "Column3"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.picPreview)
        Me.Panel1.Location = New System.Drawing.Point(286, 214)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(187, 90)
        Me.Panel1.TabIndex = 20
        '
        'picPreview
        '
        Me.picPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picPreview.Location = New System.Drawing.Point(0, 0)
        Me.picPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(185, 88)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'btnDrawings
        '
        Me.btnDrawings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDrawings.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDrawings.Enabled = False
        Me.btnDrawings.Location = New System.Drawing.Point(286, 309)
        Me.btnDrawings.Name = "btnDrawings"
        Me.btnDrawings.Size = New System.Drawing.Size(90, 40)
        Me.btnDrawings.TabIndex = 21
        Me.btnDrawings.Text = "OK"
        Me.btnDrawings.UseVisualStyleBackColor = True
        '
        'txtReplaceSuffix
        '
        Me.txtReplaceSuffix.Location = New System.Drawing.Point(136, 73)
        Me.txtReplaceSuffix.Name = "txtReplaceSuffix"
        Me.txtReplaceSuffix.Size = New System.Drawing.Size(100, 20)
        Me.txtReplaceSuffix.TabIndex = 26
        '
        'lblReplaceSuffix
        '
        Me.lblReplaceSuffix.AutoSize = True
        Me.lblReplaceSuffix.Location = New System.Drawing.Point(134, 59)
        Me.lblReplaceSuffix.Name = "lblReplaceSuffix"
        Me.lblReplaceSuffix.Size = New System.Drawing.Size(36, 13)
        Me.lblReplaceSuffix.TabIndex = 27
        Me.lblReplaceSuffix.Text = "Suffix:"
        '
        'lblFindPrefix
        '
        Me.lblFindPrefix.AutoSize = True
        Me.lblFindPrefix.Location = New System.Drawing.Point(134, 14)
        Me.lblFindPrefix.Name = "lblFindPrefix"
        Me.lblFindPrefix.Size = New System.Drawing.Size(36, 13)
        Me.lblFindPrefix.TabIndex = 25
        Me.lblFindPrefix.Text = "Prefix:"
        '
        'txtFindPrefix
        '
        Me.txtFindPrefix.Location = New System.Drawing.Point(136, 30)
        Me.txtFindPrefix.Name = "txtFindPrefix"
        Me.txtFindPrefix.Size = New System.Drawing.Size(100, 20)
        Me.txtFindPrefix.TabIndex = 24
        '
        'btnRename
        '
        Me.btnRename.Enabled = False
        Me.btnRename.Location = New System.Drawing.Point(64, 102)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(74, 24)
        Me.btnRename.TabIndex = 28
        Me.btnRename.Text = "Rename"
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rbnPrefixSuffix)
        Me.GroupBox1.Controls.Add(Me.rbnFindReplace)
        Me.GroupBox1.Controls.Add(Me.btnUndo)
        Me.GroupBox1.Controls.Add(Me.txtFindPrefix)
        Me.GroupBox1.Controls.Add(Me.btnRename)
        Me.GroupBox1.Controls.Add(Me.lblFindPrefix)
        Me.GroupBox1.Controls.Add(Me.txtReplaceSuffix)
        Me.GroupBox1.Controls.Add(Me.lblReplaceSuffix)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 215)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(252, 134)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Renaming Options"
        '
        'rbnPrefixSuffix
        '
        Me.rbnPrefixSuffix.AutoSize = True
        Me.rbnPrefixSuffix.Checked = True
        Me.rbnPrefixSuffix.Location = New System.Drawing.Point(8, 20)
        Me.rbnPrefixSuffix.Name = "rbnPrefixSuffix"
        Me.rbnPrefixSuffix.Size = New System.Drawing.Size(101, 17)
        Me.rbnPrefixSuffix.TabIndex = 37
        Me.rbnPrefixSuffix.TabStop = True
        Me.rbnPrefixSuffix.Text = "Prefix and Suffix"
        Me.rbnPrefixSuffix.UseVisualStyleBackColor = True
        '
        'rbnFindReplace
        '
        Me.rbnFindReplace.AutoSize = True
        Me.rbnFindReplace.Location = New System.Drawing.Point(8, 42)
        Me.rbnFindReplace.Name = "rbnFindReplace"
        Me.rbnFindReplace.Size = New System.Drawing.Size(109, 17)
        Me.rbnFindReplace.TabIndex = 38
        Me.rbnFindReplace.Text = "Find and Replace"
        Me.rbnFindReplace.UseVisualStyleBackColor = True
        '
        'btnUndo
        '
        Me.btnUndo.Enabled = False
        Me.btnUndo.Location = New System.Drawing.Point(34, 102)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(24, 24)
        Me.btnUndo.TabIndex = 36
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'frmDrawings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 361)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnDrawings)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.grpDrawings)
        Me.Controls.Add(Me.btnCancelSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximumSize = New System.Drawing.Size(500, 800)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "frmDrawings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmDrawings"
        Me.grpDrawings.ResumeLayout(False)
        CType(Me.dvgDrawings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancelSettings As Button
    Friend WithEvents grpDrawings As GroupBox
    Friend WithEvents dvgDrawings As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents btnDrawings As Button
    Friend WithEvents txtReplaceSuffix As TextBox
    Friend WithEvents lblReplaceSuffix As Label
    Friend WithEvents lblFindPrefix As Label
    Friend WithEvents txtFindPrefix As TextBox
    Friend WithEvents Column1 As DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents btnRename As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnUndo As Button
    Friend WithEvents rbnPrefixSuffix As RadioButton
    Friend WithEvents rbnFindReplace As RadioButton
End Class
