<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchemes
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
        Me.dvgSchemes = New System.Windows.Forms.DataGridView()
        Me.C1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.C9 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.grpSchemes = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreateSchemes = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.txtExamplePart = New System.Windows.Forms.TextBox()
        Me.txtExampleAssy = New System.Windows.Forms.TextBox()
        Me.grpExample = New System.Windows.Forms.GroupBox()
        Me.PicExampleAssy = New System.Windows.Forms.PictureBox()
        Me.PicExamplePart = New System.Windows.Forms.PictureBox()
        CType(Me.dvgSchemes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSchemes.SuspendLayout()
        Me.grpExample.SuspendLayout()
        CType(Me.PicExampleAssy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicExamplePart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dvgSchemes
        '
        Me.dvgSchemes.AllowUserToResizeRows = False
        Me.dvgSchemes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dvgSchemes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgSchemes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.C1, Me.C2, Me.C3, Me.C4, Me.C5, Me.C6, Me.C7, Me.C8, Me.C9})
        Me.dvgSchemes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dvgSchemes.Location = New System.Drawing.Point(3, 16)
        Me.dvgSchemes.MultiSelect = False
        Me.dvgSchemes.Name = "dvgSchemes"
        Me.dvgSchemes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dvgSchemes.Size = New System.Drawing.Size(713, 192)
        Me.dvgSchemes.TabIndex = 0
        '
        'C1
        '
        Me.C1.HeaderText = "Name"
        Me.C1.Name = "C1"
        '
        'C2
        '
        Me.C2.HeaderText = "Project nr"
        Me.C2.Name = "C2"
        Me.C2.ToolTipText = "Test"
        '
        'C3
        '
        Me.C3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.C3.HeaderText = "-"
        Me.C3.MaxInputLength = 1
        Me.C3.MinimumWidth = 22
        Me.C3.Name = "C3"
        Me.C3.Width = 22
        '
        'C4
        '
        Me.C4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.C4.HeaderText = "Part"
        Me.C4.MinimumWidth = 50
        Me.C4.Name = "C4"
        Me.C4.Width = 50
        '
        'C5
        '
        Me.C5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.C5.HeaderText = "Start with nr."
        Me.C5.Name = "C5"
        Me.C5.Width = 91
        '
        'C6
        '
        Me.C6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.C6.HeaderText = "Assembly"
        Me.C6.MinimumWidth = 50
        Me.C6.Name = "C6"
        Me.C6.Width = 76
        '
        'C7
        '
        Me.C7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.C7.HeaderText = "Start with nr."
        Me.C7.Name = "C7"
        Me.C7.Width = 91
        '
        'C8
        '
        Me.C8.HeaderText = "Digits"
        Me.C8.MaxInputLength = 6
        Me.C8.Name = "C8"
        '
        'C9
        '
        Me.C9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.C9.HeaderText = "Active"
        Me.C9.MinimumWidth = 22
        Me.C9.Name = "C9"
        Me.C9.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.C9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.C9.Width = 62
        '
        'grpSchemes
        '
        Me.grpSchemes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSchemes.Controls.Add(Me.dvgSchemes)
        Me.grpSchemes.Location = New System.Drawing.Point(12, 12)
        Me.grpSchemes.Name = "grpSchemes"
        Me.grpSchemes.Size = New System.Drawing.Size(719, 211)
        Me.grpSchemes.TabIndex = 1
        Me.grpSchemes.TabStop = False
        Me.grpSchemes.Text = "x"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Location = New System.Drawing.Point(638, 229)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 40)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCreateSchemes
        '
        Me.btnCreateSchemes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateSchemes.Enabled = False
        Me.btnCreateSchemes.Location = New System.Drawing.Point(542, 229)
        Me.btnCreateSchemes.Name = "btnCreateSchemes"
        Me.btnCreateSchemes.Size = New System.Drawing.Size(90, 40)
        Me.btnCreateSchemes.TabIndex = 10
        Me.btnCreateSchemes.Text = "Update"
        Me.btnCreateSchemes.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(15, 229)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(40, 40)
        Me.btnDelete.TabIndex = 11
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Enabled = False
        Me.btnNew.Location = New System.Drawing.Point(61, 229)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(40, 40)
        Me.btnNew.TabIndex = 12
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'txtExamplePart
        '
        Me.txtExamplePart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtExamplePart.Location = New System.Drawing.Point(39, 17)
        Me.txtExamplePart.Name = "txtExamplePart"
        Me.txtExamplePart.ReadOnly = True
        Me.txtExamplePart.Size = New System.Drawing.Size(135, 20)
        Me.txtExamplePart.TabIndex = 13
        '
        'txtExampleAssy
        '
        Me.txtExampleAssy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtExampleAssy.Location = New System.Drawing.Point(222, 17)
        Me.txtExampleAssy.Name = "txtExampleAssy"
        Me.txtExampleAssy.ReadOnly = True
        Me.txtExampleAssy.Size = New System.Drawing.Size(135, 20)
        Me.txtExampleAssy.TabIndex = 14
        '
        'grpExample
        '
        Me.grpExample.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpExample.Controls.Add(Me.PicExampleAssy)
        Me.grpExample.Controls.Add(Me.PicExamplePart)
        Me.grpExample.Controls.Add(Me.txtExampleAssy)
        Me.grpExample.Controls.Add(Me.txtExamplePart)
        Me.grpExample.Location = New System.Drawing.Point(139, 226)
        Me.grpExample.Name = "grpExample"
        Me.grpExample.Size = New System.Drawing.Size(363, 43)
        Me.grpExample.TabIndex = 15
        Me.grpExample.TabStop = False
        Me.grpExample.Text = "Example"
        '
        'PicExampleAssy
        '
        Me.PicExampleAssy.Location = New System.Drawing.Point(194, 18)
        Me.PicExampleAssy.Name = "PicExampleAssy"
        Me.PicExampleAssy.Size = New System.Drawing.Size(24, 23)
        Me.PicExampleAssy.TabIndex = 15
        Me.PicExampleAssy.TabStop = False
        '
        'PicExamplePart
        '
        Me.PicExamplePart.Location = New System.Drawing.Point(11, 18)
        Me.PicExamplePart.Name = "PicExamplePart"
        Me.PicExamplePart.Size = New System.Drawing.Size(24, 23)
        Me.PicExamplePart.TabIndex = 1
        Me.PicExamplePart.TabStop = False
        '
        'frmSchemes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 281)
        Me.Controls.Add(Me.grpExample)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCreateSchemes)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpSchemes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(764, 500)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(764, 320)
        Me.Name = "frmSchemes"
        Me.ShowInTaskbar = False
        Me.Text = "frmSchemes"
        Me.TopMost = True
        CType(Me.dvgSchemes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSchemes.ResumeLayout(False)
        Me.grpExample.ResumeLayout(False)
        Me.grpExample.PerformLayout()
        CType(Me.PicExampleAssy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicExamplePart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dvgSchemes As DataGridView
    Friend WithEvents grpSchemes As GroupBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnCreateSchemes As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnNew As Button
    Friend WithEvents txtExamplePart As TextBox
    Friend WithEvents txtExampleAssy As TextBox
    Friend WithEvents C1 As DataGridViewTextBoxColumn
    Friend WithEvents C2 As DataGridViewTextBoxColumn
    Friend WithEvents C3 As DataGridViewTextBoxColumn
    Friend WithEvents C4 As DataGridViewTextBoxColumn
    Friend WithEvents C5 As DataGridViewTextBoxColumn
    Friend WithEvents C6 As DataGridViewTextBoxColumn
    Friend WithEvents C7 As DataGridViewTextBoxColumn
    Friend WithEvents C8 As DataGridViewTextBoxColumn
    Friend WithEvents C9 As DataGridViewCheckBoxColumn
    Friend WithEvents grpExample As GroupBox
    Friend WithEvents PicExampleAssy As PictureBox
    Friend WithEvents PicExamplePart As PictureBox
End Class
