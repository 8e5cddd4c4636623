<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMigration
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMigration))
    Me.btnFindDrawings = New System.Windows.Forms.Button()
    Me.lvwFiles = New System.Windows.Forms.ListView()
    Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.btnMigrate = New System.Windows.Forms.Button()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.TSFileStatusExport = New System.Windows.Forms.ToolStripStatusLabel()
    Me.TSProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
    Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.lblProgressExport = New System.Windows.Forms.Label()
    Me.picWarning = New System.Windows.Forms.PictureBox()
    Me.tt1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.chkIgnore = New System.Windows.Forms.CheckBox()
    Me.StatusStrip1.SuspendLayout
    CType(Me.picWarning,System.ComponentModel.ISupportInitialize).BeginInit
    Me.SuspendLayout
    '
    'btnFindDrawings
    '
    Me.btnFindDrawings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnFindDrawings.Location = New System.Drawing.Point(327, 292)
    Me.btnFindDrawings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.btnFindDrawings.Name = "btnFindDrawings"
    Me.btnFindDrawings.Size = New System.Drawing.Size(120, 49)
    Me.btnFindDrawings.TabIndex = 0
    Me.btnFindDrawings.Text = "Search for idw, dwg and ipn"
    Me.btnFindDrawings.UseVisualStyleBackColor = true
    '
    'lvwFiles
    '
    Me.lvwFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top OR System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.lvwFiles.CheckBoxes = true
    Me.lvwFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
    Me.lvwFiles.GridLines = true
    Me.lvwFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.lvwFiles.HideSelection = false
    Me.lvwFiles.Location = New System.Drawing.Point(16, 15)
    Me.lvwFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.lvwFiles.MultiSelect = false
    Me.lvwFiles.Name = "lvwFiles"
    Me.lvwFiles.Size = New System.Drawing.Size(681, 267)
    Me.lvwFiles.SmallImageList = Me.ImageList1
    Me.lvwFiles.TabIndex = 2
    Me.lvwFiles.UseCompatibleStateImageBehavior = false
    Me.lvwFiles.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Text = "File Name"
    Me.ColumnHeader1.Width = 450
    '
    'ColumnHeader2
    '
    Me.ColumnHeader2.Text = "Version"
    Me.ColumnHeader2.Width = 100
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"),System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "InventorAssembly16.ico")
    Me.ImageList1.Images.SetKeyName(1, "InventorPart16.ico")
    Me.ImageList1.Images.SetKeyName(2, "InventorSheetMetal16.ico")
    Me.ImageList1.Images.SetKeyName(3, "InventorWeldment16.ico")
    Me.ImageList1.Images.SetKeyName(4, "InventorDwg.ico")
    Me.ImageList1.Images.SetKeyName(5, "InventorIDW.ico")
    Me.ImageList1.Images.SetKeyName(6, "InventorPresentation16.ico")
    '
    'btnMigrate
    '
    Me.btnMigrate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnMigrate.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnMigrate.Location = New System.Drawing.Point(455, 292)
    Me.btnMigrate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.btnMigrate.Name = "btnMigrate"
    Me.btnMigrate.Size = New System.Drawing.Size(120, 49)
    Me.btnMigrate.TabIndex = 3
    Me.btnMigrate.Text = "Migrate"
    Me.btnMigrate.UseVisualStyleBackColor = true
    '
    'StatusStrip1
    '
    Me.StatusStrip1.AutoSize = false
    Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSFileStatusExport, Me.TSProgressBar1, Me.ToolStripStatusLabel1})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 349)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
    Me.StatusStrip1.Size = New System.Drawing.Size(712, 34)
    Me.StatusStrip1.TabIndex = 16
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'TSFileStatusExport
    '
    Me.TSFileStatusExport.AutoSize = false
    Me.TSFileStatusExport.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
    Me.TSFileStatusExport.Name = "TSFileStatusExport"
    Me.TSFileStatusExport.Size = New System.Drawing.Size(80, 28)
    Me.TSFileStatusExport.Text = "Status"
    '
    'TSProgressBar1
    '
    Me.TSProgressBar1.Name = "TSProgressBar1"
    Me.TSProgressBar1.Size = New System.Drawing.Size(267, 26)
    '
    'ToolStripStatusLabel1
    '
    Me.ToolStripStatusLabel1.AutoSize = false
    Me.ToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
    Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
    Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(20, 28)
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(583, 292)
    Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(120, 49)
    Me.btnCancel.TabIndex = 17
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = true
    '
    'lblProgressExport
    '
    Me.lblProgressExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblProgressExport.AutoSize = true
    Me.lblProgressExport.Location = New System.Drawing.Point(412, 363)
    Me.lblProgressExport.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblProgressExport.Name = "lblProgressExport"
    Me.lblProgressExport.Size = New System.Drawing.Size(100, 16)
    Me.lblProgressExport.TabIndex = 78
    Me.lblProgressExport.Text = "ProgressExport"
    '
    'picWarning
    '
    Me.picWarning.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.picWarning.Location = New System.Drawing.Point(276, 297)
    Me.picWarning.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.picWarning.Name = "picWarning"
    Me.picWarning.Size = New System.Drawing.Size(43, 39)
    Me.picWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.picWarning.TabIndex = 79
    Me.picWarning.TabStop = false
    '
    'tt1
    '
    Me.tt1.AutoPopDelay = 500000
    Me.tt1.InitialDelay = 500
    Me.tt1.IsBalloon = true
    Me.tt1.ReshowDelay = 100
    Me.tt1.ShowAlways = true
    '
    'chkIgnore
    '
    Me.chkIgnore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom OR System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.chkIgnore.AutoSize = true
    Me.chkIgnore.Location = New System.Drawing.Point(16, 296)
    Me.chkIgnore.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.chkIgnore.Name = "chkIgnore"
    Me.chkIgnore.Size = New System.Drawing.Size(157, 20)
    Me.chkIgnore.TabIndex = 80
    Me.chkIgnore.Text = "Ignore selected items"
    Me.chkIgnore.UseVisualStyleBackColor = true
    '
    'frmMigration
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(712, 383)
    Me.Controls.Add(Me.chkIgnore)
    Me.Controls.Add(Me.picWarning)
    Me.Controls.Add(Me.lblProgressExport)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.btnMigrate)
    Me.Controls.Add(Me.lvwFiles)
    Me.Controls.Add(Me.btnFindDrawings)
    Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.MaximizeBox = false
    Me.MaximumSize = New System.Drawing.Size(730, 726)
    Me.MinimizeBox = false
    Me.MinimumSize = New System.Drawing.Size(730, 419)
    Me.Name = "frmMigration"
    Me.Text = "Form1"
    Me.TopMost = true
    Me.StatusStrip1.ResumeLayout(false)
    Me.StatusStrip1.PerformLayout
    CType(Me.picWarning,System.ComponentModel.ISupportInitialize).EndInit
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub

    Friend WithEvents btnFindDrawings As Button
    Friend WithEvents lvwFiles As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents btnMigrate As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents TSFileStatusExport As ToolStripStatusLabel
    Friend WithEvents TSProgressBar1 As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblProgressExport As Label

    Friend WithEvents picWarning As PictureBox
    Friend WithEvents tt1 As ToolTip
    Friend WithEvents chkIgnore As CheckBox
End Class
