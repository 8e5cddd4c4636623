Partial Class FRMCopyDesign

    'The layout of the main window: the design and its target folder, the renaming tabs, the copy
    'options, the preview, the file grid and the buttons and status bar below it.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dlgFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tt1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cms1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpDesignFile = New System.Windows.Forms.GroupBox()
        Me.picDesignIcon = New System.Windows.Forms.PictureBox()
        Me.lblNewDesignPath = New System.Windows.Forms.Label()
        Me.txtNewName = New System.Windows.Forms.TextBox()
        Me.btnMainDrawing = New System.Windows.Forms.Button()
        Me.lblDirectoryPath = New System.Windows.Forms.Label()
        Me.txtDirectoryPath = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnClearPath = New System.Windows.Forms.Button()
        Me.picWarning = New System.Windows.Forms.PictureBox()
        Me.lblResetHint = New System.Windows.Forms.Label()
        Me.grpRenaming = New System.Windows.Forms.GroupBox()
        Me.tabRenaming = New System.Windows.Forms.TabControl()
        Me.tabFiles = New System.Windows.Forms.TabPage()
        Me.grpRenamingFiles = New System.Windows.Forms.GroupBox()
        Me.rbnPrefixSuffix = New System.Windows.Forms.RadioButton()
        Me.rbnFindReplace = New System.Windows.Forms.RadioButton()
        Me.rbnNumberingScheme = New System.Windows.Forms.RadioButton()
        Me.rbnVaultNumbers = New System.Windows.Forms.RadioButton()
        Me.pnlReplace = New System.Windows.Forms.Panel()
        Me.lblFindPrefix = New System.Windows.Forms.Label()
        Me.txtFindText = New System.Windows.Forms.TextBox()
        Me.lblReplaceSuffix = New System.Windows.Forms.Label()
        Me.txtReplaceText = New System.Windows.Forms.TextBox()
        Me.pnlScheme = New System.Windows.Forms.Panel()
        Me.lblScheme = New System.Windows.Forms.Label()
        Me.cboSchemes = New System.Windows.Forms.ComboBox()
        Me.btnEditSchemes = New System.Windows.Forms.Button()
        Me.btnPart = New System.Windows.Forms.Button()
        Me.txtScheme1 = New System.Windows.Forms.TextBox()
        Me.txtScheme2 = New System.Windows.Forms.TextBox()
        Me.txtScheme3 = New System.Windows.Forms.TextBox()
        Me.txtScheme4 = New System.Windows.Forms.TextBox()
        Me.txtScheme5 = New System.Windows.Forms.TextBox()
        Me.btnAssembly = New System.Windows.Forms.Button()
        Me.txtScheme1a = New System.Windows.Forms.TextBox()
        Me.txtScheme2a = New System.Windows.Forms.TextBox()
        Me.txtScheme3a = New System.Windows.Forms.TextBox()
        Me.txtScheme4a = New System.Windows.Forms.TextBox()
        Me.txtScheme5a = New System.Windows.Forms.TextBox()
        Me.btnRename = New System.Windows.Forms.Button()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.tabFolders = New System.Windows.Forms.TabPage()
        Me.grpRenamingFolder = New System.Windows.Forms.GroupBox()
        Me.rbnPrefixSuffixFolder = New System.Windows.Forms.RadioButton()
        Me.rbnFindReplaceFolder = New System.Windows.Forms.RadioButton()
        Me.lblFindPrefixFolder = New System.Windows.Forms.Label()
        Me.txtFindTextFolder = New System.Windows.Forms.TextBox()
        Me.lblReplaceSuffixFolder = New System.Windows.Forms.Label()
        Me.txtReplaceTextFolder = New System.Windows.Forms.TextBox()
        Me.btnRenameFolder = New System.Windows.Forms.Button()
        Me.btnUndoFolder = New System.Windows.Forms.Button()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.chkLibraryFiles = New System.Windows.Forms.CheckBox()
        Me.chkCopyDrawings = New System.Windows.Forms.CheckBox()
        Me.chkCopyLinkedFiles = New System.Windows.Forms.CheckBox()
        Me.chkCopyProjectFile = New System.Windows.Forms.CheckBox()
        Me.chkKeepFolders = New System.Windows.Forms.CheckBox()
        Me.chkUpdatePartNumber = New System.Windows.Forms.CheckBox()
        Me.chkResetRevision = New System.Windows.Forms.CheckBox()
        Me.btnFindDrawings = New System.Windows.Forms.Button()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.btnToggle = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.TextBox()
        Me.pnlDatagridview = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column0 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.FIlename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DrawingColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Qty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileLocationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblDiskSpace = New System.Windows.Forms.Label()
        Me.lblDaysRemaining = New System.Windows.Forms.LinkLabel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblProgressExport = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.TSFileStatusExport = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.cms1.SuspendLayout()
        Me.grpDesignFile.SuspendLayout()
        CType(Me.picDesignIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRenaming.SuspendLayout()
        Me.tabRenaming.SuspendLayout()
        Me.tabFiles.SuspendLayout()
        Me.grpRenamingFiles.SuspendLayout()
        Me.pnlReplace.SuspendLayout()
        Me.pnlScheme.SuspendLayout()
        Me.tabFolders.SuspendLayout()
        Me.grpRenamingFolder.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDatagridview.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'cms1
        '
        Me.cms1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSelect})
        Me.cms1.Name = "cms1"
        Me.cms1.Size = New System.Drawing.Size(200, 26)
        '
        'tsmSelect
        '
        Me.tsmSelect.Name = "tsmSelect"
        Me.tsmSelect.Size = New System.Drawing.Size(199, 22)
        Me.tsmSelect.Text = "Reset to original name"
        '
        'grpDesignFile
        '
        Me.grpDesignFile.Controls.Add(Me.picDesignIcon)
        Me.grpDesignFile.Controls.Add(Me.lblNewDesignPath)
        Me.grpDesignFile.Controls.Add(Me.txtNewName)
        Me.grpDesignFile.Controls.Add(Me.btnMainDrawing)
        Me.grpDesignFile.Controls.Add(Me.lblDirectoryPath)
        Me.grpDesignFile.Controls.Add(Me.txtDirectoryPath)
        Me.grpDesignFile.Controls.Add(Me.btnBrowse)
        Me.grpDesignFile.Controls.Add(Me.btnClearPath)
        Me.grpDesignFile.Controls.Add(Me.picWarning)
        Me.grpDesignFile.Controls.Add(Me.lblResetHint)
        Me.grpDesignFile.Location = New System.Drawing.Point(8, 6)
        Me.grpDesignFile.Name = "grpDesignFile"
        Me.grpDesignFile.Size = New System.Drawing.Size(500, 100)
        Me.grpDesignFile.TabIndex = 0
        Me.grpDesignFile.TabStop = False
        Me.grpDesignFile.Text = "Project:"
        '
        'picDesignIcon
        '
        Me.picDesignIcon.Location = New System.Drawing.Point(10, 26)
        Me.picDesignIcon.Name = "picDesignIcon"
        Me.picDesignIcon.Size = New System.Drawing.Size(16, 16)
        Me.picDesignIcon.TabIndex = 0
        Me.picDesignIcon.TabStop = False
        '
        'lblNewDesignPath
        '
        Me.lblNewDesignPath.AutoSize = True
        Me.lblNewDesignPath.Location = New System.Drawing.Point(30, 27)
        Me.lblNewDesignPath.Name = "lblNewDesignPath"
        Me.lblNewDesignPath.Size = New System.Drawing.Size(92, 13)
        Me.lblNewDesignPath.TabIndex = 1
        Me.lblNewDesignPath.Text = "New design name:"
        '
        'txtNewName
        '
        Me.txtNewName.Location = New System.Drawing.Point(140, 23)
        Me.txtNewName.Name = "txtNewName"
        Me.txtNewName.Size = New System.Drawing.Size(300, 20)
        Me.txtNewName.TabIndex = 2
        '
        'btnMainDrawing
        '
        Me.btnMainDrawing.Enabled = False
        Me.btnMainDrawing.Location = New System.Drawing.Point(446, 20)
        Me.btnMainDrawing.Name = "btnMainDrawing"
        Me.btnMainDrawing.Size = New System.Drawing.Size(26, 26)
        Me.btnMainDrawing.TabIndex = 3
        Me.tt1.SetToolTip(Me.btnMainDrawing, "Copy the main drawing")
        Me.btnMainDrawing.UseVisualStyleBackColor = True
        '
        'lblDirectoryPath
        '
        Me.lblDirectoryPath.AutoSize = True
        Me.lblDirectoryPath.Location = New System.Drawing.Point(30, 57)
        Me.lblDirectoryPath.Name = "lblDirectoryPath"
        Me.lblDirectoryPath.Size = New System.Drawing.Size(89, 13)
        Me.lblDirectoryPath.TabIndex = 4
        Me.lblDirectoryPath.Text = "New design path:"
        '
        'txtDirectoryPath
        '
        Me.txtDirectoryPath.Location = New System.Drawing.Point(140, 53)
        Me.txtDirectoryPath.Name = "txtDirectoryPath"
        Me.txtDirectoryPath.Size = New System.Drawing.Size(240, 20)
        Me.txtDirectoryPath.TabIndex = 5
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(386, 50)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(26, 26)
        Me.btnBrowse.TabIndex = 6
        Me.tt1.SetToolTip(Me.btnBrowse, "Browse for the target folder")
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnClearPath
        '
        Me.btnClearPath.Location = New System.Drawing.Point(416, 50)
        Me.btnClearPath.Name = "btnClearPath"
        Me.btnClearPath.Size = New System.Drawing.Size(26, 26)
        Me.btnClearPath.TabIndex = 7
        Me.btnClearPath.UseVisualStyleBackColor = True
        '
        'picWarning
        '
        Me.picWarning.Location = New System.Drawing.Point(446, 51)
        Me.picWarning.Name = "picWarning"
        Me.picWarning.Size = New System.Drawing.Size(24, 24)
        Me.picWarning.TabIndex = 8
        Me.picWarning.TabStop = False
        '
        'lblResetHint
        '
        Me.lblResetHint.AutoSize = True
        Me.lblResetHint.ForeColor = System.Drawing.Color.Gray
        Me.lblResetHint.Location = New System.Drawing.Point(30, 80)
        Me.lblResetHint.Name = "lblResetHint"
        Me.lblResetHint.Size = New System.Drawing.Size(180, 13)
        Me.lblResetHint.TabIndex = 9
        Me.lblResetHint.Text = "Right-click a new name to reset it."
        '
        'grpRenaming
        '
        Me.grpRenaming.Controls.Add(Me.tabRenaming)
        Me.grpRenaming.Location = New System.Drawing.Point(8, 110)
        Me.grpRenaming.Name = "grpRenaming"
        Me.grpRenaming.Size = New System.Drawing.Size(500, 160)
        Me.grpRenaming.TabIndex = 1
        Me.grpRenaming.TabStop = False
        Me.grpRenaming.Text = "Renaming"
        '
        'tabRenaming
        '
        Me.tabRenaming.Controls.Add(Me.tabFiles)
        Me.tabRenaming.Controls.Add(Me.tabFolders)
        Me.tabRenaming.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabRenaming.Location = New System.Drawing.Point(3, 16)
        Me.tabRenaming.Name = "tabRenaming"
        Me.tabRenaming.SelectedIndex = 0
        Me.tabRenaming.Size = New System.Drawing.Size(494, 141)
        Me.tabRenaming.TabIndex = 0
        '
        'tabFiles
        '
        Me.tabFiles.Controls.Add(Me.grpRenamingFiles)
        Me.tabFiles.Location = New System.Drawing.Point(4, 22)
        Me.tabFiles.Name = "tabFiles"
        Me.tabFiles.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFiles.Size = New System.Drawing.Size(486, 115)
        Me.tabFiles.TabIndex = 0
        Me.tabFiles.Text = "Files"
        Me.tabFiles.UseVisualStyleBackColor = True
        '
        'grpRenamingFiles
        '
        Me.grpRenamingFiles.Controls.Add(Me.rbnPrefixSuffix)
        Me.grpRenamingFiles.Controls.Add(Me.rbnFindReplace)
        Me.grpRenamingFiles.Controls.Add(Me.rbnNumberingScheme)
        Me.grpRenamingFiles.Controls.Add(Me.rbnVaultNumbers)
        Me.grpRenamingFiles.Controls.Add(Me.pnlReplace)
        Me.grpRenamingFiles.Controls.Add(Me.pnlScheme)
        Me.grpRenamingFiles.Controls.Add(Me.btnRename)
        Me.grpRenamingFiles.Controls.Add(Me.btnUndo)
        Me.grpRenamingFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpRenamingFiles.Location = New System.Drawing.Point(3, 3)
        Me.grpRenamingFiles.Name = "grpRenamingFiles"
        Me.grpRenamingFiles.Size = New System.Drawing.Size(480, 109)
        Me.grpRenamingFiles.TabIndex = 0
        Me.grpRenamingFiles.TabStop = False
        Me.grpRenamingFiles.Text = "File names"
        '
        'rbnPrefixSuffix
        '
        Me.rbnPrefixSuffix.AutoSize = True
        Me.rbnPrefixSuffix.Checked = True
        Me.rbnPrefixSuffix.Location = New System.Drawing.Point(6, 16)
        Me.rbnPrefixSuffix.Name = "rbnPrefixSuffix"
        Me.rbnPrefixSuffix.Size = New System.Drawing.Size(92, 17)
        Me.rbnPrefixSuffix.TabIndex = 0
        Me.rbnPrefixSuffix.TabStop = True
        Me.rbnPrefixSuffix.Text = "Prefix/Suffix"
        Me.rbnPrefixSuffix.UseVisualStyleBackColor = True
        '
        'rbnFindReplace
        '
        Me.rbnFindReplace.AutoSize = True
        Me.rbnFindReplace.Location = New System.Drawing.Point(6, 38)
        Me.rbnFindReplace.Name = "rbnFindReplace"
        Me.rbnFindReplace.Size = New System.Drawing.Size(92, 17)
        Me.rbnFindReplace.TabIndex = 1
        Me.rbnFindReplace.Text = "Find/Replace"
        Me.rbnFindReplace.UseVisualStyleBackColor = True
        '
        'rbnNumberingScheme
        '
        Me.rbnNumberingScheme.AutoSize = True
        Me.rbnNumberingScheme.Location = New System.Drawing.Point(6, 60)
        Me.rbnNumberingScheme.Name = "rbnNumberingScheme"
        Me.rbnNumberingScheme.Size = New System.Drawing.Size(114, 17)
        Me.rbnNumberingScheme.TabIndex = 2
        Me.rbnNumberingScheme.Text = "Numbering scheme"
        Me.rbnNumberingScheme.UseVisualStyleBackColor = True
        '
        'rbnVaultNumbers
        '
        Me.rbnVaultNumbers.AutoSize = True
        Me.rbnVaultNumbers.Location = New System.Drawing.Point(6, 82)
        Me.rbnVaultNumbers.Name = "rbnVaultNumbers"
        Me.rbnVaultNumbers.Size = New System.Drawing.Size(96, 17)
        Me.rbnVaultNumbers.TabIndex = 3
        Me.rbnVaultNumbers.Text = "Vault numbers"
        Me.rbnVaultNumbers.UseVisualStyleBackColor = True
        Me.rbnVaultNumbers.Visible = False
        '
        'pnlReplace
        '
        Me.pnlReplace.Controls.Add(Me.lblFindPrefix)
        Me.pnlReplace.Controls.Add(Me.txtFindText)
        Me.pnlReplace.Controls.Add(Me.lblReplaceSuffix)
        Me.pnlReplace.Controls.Add(Me.txtReplaceText)
        Me.pnlReplace.Location = New System.Drawing.Point(130, 14)
        Me.pnlReplace.Name = "pnlReplace"
        Me.pnlReplace.Size = New System.Drawing.Size(250, 84)
        Me.pnlReplace.TabIndex = 4
        '
        'lblFindPrefix
        '
        Me.lblFindPrefix.AutoSize = True
        Me.lblFindPrefix.Location = New System.Drawing.Point(0, 6)
        Me.lblFindPrefix.Name = "lblFindPrefix"
        Me.lblFindPrefix.Size = New System.Drawing.Size(36, 13)
        Me.lblFindPrefix.TabIndex = 0
        Me.lblFindPrefix.Text = "Prefix:"
        '
        'txtFindText
        '
        Me.txtFindText.Location = New System.Drawing.Point(90, 2)
        Me.txtFindText.Name = "txtFindText"
        Me.txtFindText.Size = New System.Drawing.Size(150, 20)
        Me.txtFindText.TabIndex = 1
        '
        'lblReplaceSuffix
        '
        Me.lblReplaceSuffix.AutoSize = True
        Me.lblReplaceSuffix.Location = New System.Drawing.Point(0, 32)
        Me.lblReplaceSuffix.Name = "lblReplaceSuffix"
        Me.lblReplaceSuffix.Size = New System.Drawing.Size(36, 13)
        Me.lblReplaceSuffix.TabIndex = 2
        Me.lblReplaceSuffix.Text = "Suffix:"
        '
        'txtReplaceText
        '
        Me.txtReplaceText.Location = New System.Drawing.Point(90, 28)
        Me.txtReplaceText.Name = "txtReplaceText"
        Me.txtReplaceText.Size = New System.Drawing.Size(150, 20)
        Me.txtReplaceText.TabIndex = 3
        '
        'pnlScheme
        '
        Me.pnlScheme.Controls.Add(Me.lblScheme)
        Me.pnlScheme.Controls.Add(Me.cboSchemes)
        Me.pnlScheme.Controls.Add(Me.btnEditSchemes)
        Me.pnlScheme.Controls.Add(Me.btnPart)
        Me.pnlScheme.Controls.Add(Me.txtScheme1)
        Me.pnlScheme.Controls.Add(Me.txtScheme2)
        Me.pnlScheme.Controls.Add(Me.txtScheme3)
        Me.pnlScheme.Controls.Add(Me.txtScheme4)
        Me.pnlScheme.Controls.Add(Me.txtScheme5)
        Me.pnlScheme.Controls.Add(Me.btnAssembly)
        Me.pnlScheme.Controls.Add(Me.txtScheme1a)
        Me.pnlScheme.Controls.Add(Me.txtScheme2a)
        Me.pnlScheme.Controls.Add(Me.txtScheme3a)
        Me.pnlScheme.Controls.Add(Me.txtScheme4a)
        Me.pnlScheme.Controls.Add(Me.txtScheme5a)
        Me.pnlScheme.Location = New System.Drawing.Point(130, 14)
        Me.pnlScheme.Name = "pnlScheme"
        Me.pnlScheme.Size = New System.Drawing.Size(250, 84)
        Me.pnlScheme.TabIndex = 5
        '
        'lblScheme
        '
        Me.lblScheme.AutoSize = True
        Me.lblScheme.Location = New System.Drawing.Point(0, 5)
        Me.lblScheme.Name = "lblScheme"
        Me.lblScheme.Size = New System.Drawing.Size(49, 13)
        Me.lblScheme.TabIndex = 0
        Me.lblScheme.Text = "Scheme:"
        '
        'cboSchemes
        '
        Me.cboSchemes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchemes.Location = New System.Drawing.Point(52, 1)
        Me.cboSchemes.Name = "cboSchemes"
        Me.cboSchemes.Size = New System.Drawing.Size(146, 21)
        Me.cboSchemes.TabIndex = 1
        '
        'btnEditSchemes
        '
        Me.btnEditSchemes.Location = New System.Drawing.Point(202, 0)
        Me.btnEditSchemes.Name = "btnEditSchemes"
        Me.btnEditSchemes.Size = New System.Drawing.Size(46, 23)
        Me.btnEditSchemes.TabIndex = 2
        Me.btnEditSchemes.Text = "Edit"
        Me.tt1.SetToolTip(Me.btnEditSchemes, "Edit numbering schemes")
        Me.btnEditSchemes.UseVisualStyleBackColor = True
        '
        'btnPart
        '
        Me.btnPart.Location = New System.Drawing.Point(0, 28)
        Me.btnPart.Name = "btnPart"
        Me.btnPart.Size = New System.Drawing.Size(24, 24)
        Me.btnPart.TabIndex = 3
        Me.btnPart.UseVisualStyleBackColor = True
        '
        'txtScheme1
        '
        Me.txtScheme1.Location = New System.Drawing.Point(28, 30)
        Me.txtScheme1.Name = "txtScheme1"
        Me.txtScheme1.ReadOnly = True
        Me.txtScheme1.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme1.TabIndex = 4
        '
        'txtScheme2
        '
        Me.txtScheme2.Location = New System.Drawing.Point(72, 30)
        Me.txtScheme2.Name = "txtScheme2"
        Me.txtScheme2.ReadOnly = True
        Me.txtScheme2.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme2.TabIndex = 5
        '
        'txtScheme3
        '
        Me.txtScheme3.Location = New System.Drawing.Point(116, 30)
        Me.txtScheme3.Name = "txtScheme3"
        Me.txtScheme3.ReadOnly = True
        Me.txtScheme3.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme3.TabIndex = 6
        '
        'txtScheme4
        '
        Me.txtScheme4.Location = New System.Drawing.Point(160, 30)
        Me.txtScheme4.Name = "txtScheme4"
        Me.txtScheme4.ReadOnly = True
        Me.txtScheme4.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme4.TabIndex = 7
        '
        'txtScheme5
        '
        Me.txtScheme5.Location = New System.Drawing.Point(204, 30)
        Me.txtScheme5.Name = "txtScheme5"
        Me.txtScheme5.ReadOnly = True
        Me.txtScheme5.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme5.TabIndex = 8
        '
        'btnAssembly
        '
        Me.btnAssembly.Location = New System.Drawing.Point(0, 56)
        Me.btnAssembly.Name = "btnAssembly"
        Me.btnAssembly.Size = New System.Drawing.Size(24, 24)
        Me.btnAssembly.TabIndex = 9
        Me.btnAssembly.UseVisualStyleBackColor = True
        '
        'txtScheme1a
        '
        Me.txtScheme1a.Location = New System.Drawing.Point(28, 58)
        Me.txtScheme1a.Name = "txtScheme1a"
        Me.txtScheme1a.ReadOnly = True
        Me.txtScheme1a.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme1a.TabIndex = 10
        '
        'txtScheme2a
        '
        Me.txtScheme2a.Location = New System.Drawing.Point(72, 58)
        Me.txtScheme2a.Name = "txtScheme2a"
        Me.txtScheme2a.ReadOnly = True
        Me.txtScheme2a.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme2a.TabIndex = 11
        '
        'txtScheme3a
        '
        Me.txtScheme3a.Location = New System.Drawing.Point(116, 58)
        Me.txtScheme3a.Name = "txtScheme3a"
        Me.txtScheme3a.ReadOnly = True
        Me.txtScheme3a.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme3a.TabIndex = 12
        '
        'txtScheme4a
        '
        Me.txtScheme4a.Location = New System.Drawing.Point(160, 58)
        Me.txtScheme4a.Name = "txtScheme4a"
        Me.txtScheme4a.ReadOnly = True
        Me.txtScheme4a.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme4a.TabIndex = 13
        '
        'txtScheme5a
        '
        Me.txtScheme5a.Location = New System.Drawing.Point(204, 58)
        Me.txtScheme5a.Name = "txtScheme5a"
        Me.txtScheme5a.ReadOnly = True
        Me.txtScheme5a.Size = New System.Drawing.Size(40, 20)
        Me.txtScheme5a.TabIndex = 14
        '
        'btnRename
        '
        Me.btnRename.Enabled = False
        Me.btnRename.Location = New System.Drawing.Point(386, 14)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(88, 26)
        Me.btnRename.TabIndex = 6
        Me.btnRename.Text = "Rename"
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'btnUndo
        '
        Me.btnUndo.Enabled = False
        Me.btnUndo.Location = New System.Drawing.Point(386, 46)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(26, 26)
        Me.btnUndo.TabIndex = 7
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'tabFolders
        '
        Me.tabFolders.Controls.Add(Me.grpRenamingFolder)
        Me.tabFolders.Location = New System.Drawing.Point(4, 22)
        Me.tabFolders.Name = "tabFolders"
        Me.tabFolders.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFolders.Size = New System.Drawing.Size(486, 115)
        Me.tabFolders.TabIndex = 1
        Me.tabFolders.Text = "Folders"
        Me.tabFolders.UseVisualStyleBackColor = True
        '
        'grpRenamingFolder
        '
        Me.grpRenamingFolder.Controls.Add(Me.rbnPrefixSuffixFolder)
        Me.grpRenamingFolder.Controls.Add(Me.rbnFindReplaceFolder)
        Me.grpRenamingFolder.Controls.Add(Me.lblFindPrefixFolder)
        Me.grpRenamingFolder.Controls.Add(Me.txtFindTextFolder)
        Me.grpRenamingFolder.Controls.Add(Me.lblReplaceSuffixFolder)
        Me.grpRenamingFolder.Controls.Add(Me.txtReplaceTextFolder)
        Me.grpRenamingFolder.Controls.Add(Me.btnRenameFolder)
        Me.grpRenamingFolder.Controls.Add(Me.btnUndoFolder)
        Me.grpRenamingFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpRenamingFolder.Location = New System.Drawing.Point(3, 3)
        Me.grpRenamingFolder.Name = "grpRenamingFolder"
        Me.grpRenamingFolder.Size = New System.Drawing.Size(480, 109)
        Me.grpRenamingFolder.TabIndex = 0
        Me.grpRenamingFolder.TabStop = False
        Me.grpRenamingFolder.Text = "Folder names (Keep Folders)"
        '
        'rbnPrefixSuffixFolder
        '
        Me.rbnPrefixSuffixFolder.AutoSize = True
        Me.rbnPrefixSuffixFolder.Checked = True
        Me.rbnPrefixSuffixFolder.Location = New System.Drawing.Point(6, 16)
        Me.rbnPrefixSuffixFolder.Name = "rbnPrefixSuffixFolder"
        Me.rbnPrefixSuffixFolder.Size = New System.Drawing.Size(92, 17)
        Me.rbnPrefixSuffixFolder.TabIndex = 0
        Me.rbnPrefixSuffixFolder.TabStop = True
        Me.rbnPrefixSuffixFolder.Text = "Prefix/Suffix"
        Me.rbnPrefixSuffixFolder.UseVisualStyleBackColor = True
        '
        'rbnFindReplaceFolder
        '
        Me.rbnFindReplaceFolder.AutoSize = True
        Me.rbnFindReplaceFolder.Location = New System.Drawing.Point(6, 38)
        Me.rbnFindReplaceFolder.Name = "rbnFindReplaceFolder"
        Me.rbnFindReplaceFolder.Size = New System.Drawing.Size(92, 17)
        Me.rbnFindReplaceFolder.TabIndex = 1
        Me.rbnFindReplaceFolder.Text = "Find/Replace"
        Me.rbnFindReplaceFolder.UseVisualStyleBackColor = True
        '
        'lblFindPrefixFolder
        '
        Me.lblFindPrefixFolder.AutoSize = True
        Me.lblFindPrefixFolder.Location = New System.Drawing.Point(130, 20)
        Me.lblFindPrefixFolder.Name = "lblFindPrefixFolder"
        Me.lblFindPrefixFolder.Size = New System.Drawing.Size(36, 13)
        Me.lblFindPrefixFolder.TabIndex = 2
        Me.lblFindPrefixFolder.Text = "Prefix:"
        '
        'txtFindTextFolder
        '
        Me.txtFindTextFolder.Location = New System.Drawing.Point(220, 16)
        Me.txtFindTextFolder.Name = "txtFindTextFolder"
        Me.txtFindTextFolder.Size = New System.Drawing.Size(150, 20)
        Me.txtFindTextFolder.TabIndex = 3
        '
        'lblReplaceSuffixFolder
        '
        Me.lblReplaceSuffixFolder.AutoSize = True
        Me.lblReplaceSuffixFolder.Location = New System.Drawing.Point(130, 46)
        Me.lblReplaceSuffixFolder.Name = "lblReplaceSuffixFolder"
        Me.lblReplaceSuffixFolder.Size = New System.Drawing.Size(36, 13)
        Me.lblReplaceSuffixFolder.TabIndex = 4
        Me.lblReplaceSuffixFolder.Text = "Suffix:"
        '
        'txtReplaceTextFolder
        '
        Me.txtReplaceTextFolder.Location = New System.Drawing.Point(220, 42)
        Me.txtReplaceTextFolder.Name = "txtReplaceTextFolder"
        Me.txtReplaceTextFolder.Size = New System.Drawing.Size(150, 20)
        Me.txtReplaceTextFolder.TabIndex = 5
        '
        'btnRenameFolder
        '
        Me.btnRenameFolder.Enabled = False
        Me.btnRenameFolder.Location = New System.Drawing.Point(386, 14)
        Me.btnRenameFolder.Name = "btnRenameFolder"
        Me.btnRenameFolder.Size = New System.Drawing.Size(88, 26)
        Me.btnRenameFolder.TabIndex = 6
        Me.btnRenameFolder.Text = "Rename"
        Me.btnRenameFolder.UseVisualStyleBackColor = True
        '
        'btnUndoFolder
        '
        Me.btnUndoFolder.Enabled = False
        Me.btnUndoFolder.Location = New System.Drawing.Point(386, 46)
        Me.btnUndoFolder.Name = "btnUndoFolder"
        Me.btnUndoFolder.Size = New System.Drawing.Size(26, 26)
        Me.btnUndoFolder.TabIndex = 7
        Me.tt1.SetToolTip(Me.btnUndoFolder, "Undo folder renaming")
        Me.btnUndoFolder.UseVisualStyleBackColor = True
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.chkLibraryFiles)
        Me.grpOptions.Controls.Add(Me.chkCopyDrawings)
        Me.grpOptions.Controls.Add(Me.chkCopyLinkedFiles)
        Me.grpOptions.Controls.Add(Me.chkCopyProjectFile)
        Me.grpOptions.Controls.Add(Me.chkKeepFolders)
        Me.grpOptions.Controls.Add(Me.chkUpdatePartNumber)
        Me.grpOptions.Controls.Add(Me.chkResetRevision)
        Me.grpOptions.Controls.Add(Me.btnFindDrawings)
        Me.grpOptions.Location = New System.Drawing.Point(516, 6)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(220, 264)
        Me.grpOptions.TabIndex = 2
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'chkLibraryFiles
        '
        Me.chkLibraryFiles.AutoSize = True
        Me.chkLibraryFiles.Location = New System.Drawing.Point(10, 20)
        Me.chkLibraryFiles.Name = "chkLibraryFiles"
        Me.chkLibraryFiles.Size = New System.Drawing.Size(110, 17)
        Me.chkLibraryFiles.TabIndex = 0
        Me.chkLibraryFiles.Text = "Copy Libraries"
        Me.chkLibraryFiles.UseVisualStyleBackColor = True
        '
        'chkCopyDrawings
        '
        Me.chkCopyDrawings.AutoSize = True
        Me.chkCopyDrawings.Location = New System.Drawing.Point(10, 44)
        Me.chkCopyDrawings.Name = "chkCopyDrawings"
        Me.chkCopyDrawings.Size = New System.Drawing.Size(110, 17)
        Me.chkCopyDrawings.TabIndex = 1
        Me.chkCopyDrawings.Text = "Copy Drawings (0)"
        Me.chkCopyDrawings.UseVisualStyleBackColor = True
        '
        'chkCopyLinkedFiles
        '
        Me.chkCopyLinkedFiles.AutoSize = True
        Me.chkCopyLinkedFiles.Location = New System.Drawing.Point(10, 68)
        Me.chkCopyLinkedFiles.Name = "chkCopyLinkedFiles"
        Me.chkCopyLinkedFiles.Size = New System.Drawing.Size(110, 17)
        Me.chkCopyLinkedFiles.TabIndex = 2
        Me.chkCopyLinkedFiles.Text = "Copy Linked Files"
        Me.chkCopyLinkedFiles.UseVisualStyleBackColor = True
        '
        'chkCopyProjectFile
        '
        Me.chkCopyProjectFile.AutoSize = True
        Me.chkCopyProjectFile.Location = New System.Drawing.Point(10, 92)
        Me.chkCopyProjectFile.Name = "chkCopyProjectFile"
        Me.chkCopyProjectFile.Size = New System.Drawing.Size(110, 17)
        Me.chkCopyProjectFile.TabIndex = 3
        Me.chkCopyProjectFile.Text = "Copy Project File"
        Me.chkCopyProjectFile.UseVisualStyleBackColor = True
        '
        'chkKeepFolders
        '
        Me.chkKeepFolders.AutoSize = True
        Me.chkKeepFolders.Location = New System.Drawing.Point(10, 116)
        Me.chkKeepFolders.Name = "chkKeepFolders"
        Me.chkKeepFolders.Size = New System.Drawing.Size(90, 17)
        Me.chkKeepFolders.TabIndex = 4
        Me.chkKeepFolders.Text = "Keep Folders"
        Me.chkKeepFolders.UseVisualStyleBackColor = True
        '
        'chkUpdatePartNumber
        '
        Me.chkUpdatePartNumber.AutoSize = True
        Me.chkUpdatePartNumber.Location = New System.Drawing.Point(10, 140)
        Me.chkUpdatePartNumber.Name = "chkUpdatePartNumber"
        Me.chkUpdatePartNumber.Size = New System.Drawing.Size(120, 17)
        Me.chkUpdatePartNumber.TabIndex = 5
        Me.chkUpdatePartNumber.Text = "Update Part Number"
        Me.chkUpdatePartNumber.UseVisualStyleBackColor = True
        '
        'chkResetRevision
        '
        Me.chkResetRevision.AutoSize = True
        Me.chkResetRevision.Location = New System.Drawing.Point(10, 164)
        Me.chkResetRevision.Name = "chkResetRevision"
        Me.chkResetRevision.Size = New System.Drawing.Size(100, 17)
        Me.chkResetRevision.TabIndex = 6
        Me.chkResetRevision.Text = "Reset Revision"
        Me.chkResetRevision.UseVisualStyleBackColor = True
        '
        'btnFindDrawings
        '
        Me.btnFindDrawings.Location = New System.Drawing.Point(10, 194)
        Me.btnFindDrawings.Name = "btnFindDrawings"
        Me.btnFindDrawings.Size = New System.Drawing.Size(200, 26)
        Me.btnFindDrawings.TabIndex = 7
        Me.btnFindDrawings.Text = "Deep Drawing Search"
        Me.btnFindDrawings.UseVisualStyleBackColor = True
        Me.btnFindDrawings.Visible = False
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.Controls.Add(Me.btnToggle)
        Me.pnlPreview.Controls.Add(Me.picPreview)
        Me.pnlPreview.Controls.Add(Me.lblDescription)
        Me.pnlPreview.Location = New System.Drawing.Point(744, 10)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(332, 260)
        Me.pnlPreview.TabIndex = 3
        '
        'picPreview
        '
        Me.picPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPreview.BackColor = System.Drawing.Color.White
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Location = New System.Drawing.Point(0, 0)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(332, 230)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'btnToggle
        '
        Me.btnToggle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnToggle.Location = New System.Drawing.Point(302, 4)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(26, 26)
        Me.btnToggle.TabIndex = 1
        Me.tt1.SetToolTip(Me.btnToggle, "Show the drawing")
        Me.btnToggle.UseVisualStyleBackColor = True
        Me.btnToggle.Visible = False
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(0, 236)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.ReadOnly = True
        Me.lblDescription.Size = New System.Drawing.Size(332, 20)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.TabStop = False
        Me.lblDescription.Text = "<Description>"
        '
        'pnlDatagridview
        '
        Me.pnlDatagridview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDatagridview.Controls.Add(Me.DataGridView1)
        Me.pnlDatagridview.Location = New System.Drawing.Point(8, 276)
        Me.pnlDatagridview.Name = "pnlDatagridview"
        Me.pnlDatagridview.Size = New System.Drawing.Size(1068, 280)
        Me.pnlDatagridview.TabIndex = 4
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column0, Me.FIlename, Me.Column2, Me.DrawingColumn, Me.Qty, Me.FileLocationColumn})
        Me.DataGridView1.ContextMenuStrip = Me.cms1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(1068, 280)
        Me.DataGridView1.TabIndex = 0
        '
        'Column3
        '
        Me.Column3.HeaderText = ""
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 40
        '
        'Column0
        '
        Me.Column0.HeaderText = "Type"
        Me.Column0.Name = "Column0"
        Me.Column0.ReadOnly = True
        Me.Column0.Width = 40
        '
        'FIlename
        '
        Me.FIlename.HeaderText = "File Name"
        Me.FIlename.Name = "Filename"
        Me.FIlename.ReadOnly = True
        Me.FIlename.Width = 250
        '
        'Column2
        '
        Me.Column2.HeaderText = "New Name"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 250
        '
        'DrawingColumn
        '
        Me.DrawingColumn.HeaderText = "Drawing"
        Me.DrawingColumn.Name = "DrawingColumn"
        Me.DrawingColumn.ReadOnly = True
        Me.DrawingColumn.Width = 55
        '
        'Qty
        '
        Me.Qty.HeaderText = "Qty"
        Me.Qty.Name = "Qty"
        Me.Qty.ReadOnly = True
        Me.Qty.Width = 40
        '
        'FileLocationColumn
        '
        Me.FileLocationColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FileLocationColumn.HeaderText = "Target Folder"
        Me.FileLocationColumn.Name = "FileLocationColumn"
        Me.FileLocationColumn.ReadOnly = True
        '
        'lblDiskSpace
        '
        Me.lblDiskSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDiskSpace.AutoSize = True
        Me.lblDiskSpace.Location = New System.Drawing.Point(8, 568)
        Me.lblDiskSpace.Name = "lblDiskSpace"
        Me.lblDiskSpace.Size = New System.Drawing.Size(140, 13)
        Me.lblDiskSpace.TabIndex = 5
        Me.lblDiskSpace.Text = "Disk Space Required:  0 MB"
        '
        'lblDaysRemaining
        '
        Me.lblDaysRemaining.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDaysRemaining.AutoSize = True
        Me.lblDaysRemaining.Location = New System.Drawing.Point(260, 568)
        Me.lblDaysRemaining.Name = "lblDaysRemaining"
        Me.lblDaysRemaining.Size = New System.Drawing.Size(35, 13)
        Me.lblDaysRemaining.TabIndex = 6
        Me.lblDaysRemaining.TabStop = True
        Me.lblDaysRemaining.Text = "About"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(780, 562)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(26, 26)
        Me.btnHelp.TabIndex = 7
        Me.tt1.SetToolTip(Me.btnHelp, "Help")
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnHistory
        '
        Me.btnHistory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHistory.Location = New System.Drawing.Point(810, 562)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(26, 26)
        Me.btnHistory.TabIndex = 8
        Me.tt1.SetToolTip(Me.btnHistory, "History")
        Me.btnHistory.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSettings.Location = New System.Drawing.Point(840, 562)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(26, 26)
        Me.btnSettings.TabIndex = 9
        Me.tt1.SetToolTip(Me.btnSettings, "Settings")
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(900, 562)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(85, 26)
        Me.btnCopy.TabIndex = 10
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(991, 562)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 26)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblProgressExport
        '
        Me.lblProgressExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgressExport.AutoSize = True
        Me.lblProgressExport.Location = New System.Drawing.Point(450, 593)
        Me.lblProgressExport.Name = "lblProgressExport"
        Me.lblProgressExport.Size = New System.Drawing.Size(38, 13)
        Me.lblProgressExport.TabIndex = 12
        Me.lblProgressExport.Text = "Ready"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSFileStatusExport, Me.ToolStripStatusLabel1, Me.TSProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 589)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1084, 22)
        Me.StatusStrip1.TabIndex = 13
        '
        'TSFileStatusExport
        '
        Me.TSFileStatusExport.Name = "TSFileStatusExport"
        Me.TSFileStatusExport.Size = New System.Drawing.Size(50, 17)
        Me.TSFileStatusExport.Text = "0/0 Files"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(817, 17)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'TSProgressBar1
        '
        Me.TSProgressBar1.Name = "TSProgressBar1"
        Me.TSProgressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'FRMCopyDesign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1084, 611)
        Me.Controls.Add(Me.lblProgressExport)
        Me.Controls.Add(Me.grpDesignFile)
        Me.Controls.Add(Me.grpRenaming)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.pnlDatagridview)
        Me.Controls.Add(Me.lblDiskSpace)
        Me.Controls.Add(Me.lblDaysRemaining)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnHistory)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MinimumSize = New System.Drawing.Size(900, 500)
        Me.Name = "FRMCopyDesign"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Copy Design Tool"
        Me.cms1.ResumeLayout(False)
        Me.grpDesignFile.ResumeLayout(False)
        Me.grpDesignFile.PerformLayout()
        CType(Me.picDesignIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRenaming.ResumeLayout(False)
        Me.tabRenaming.ResumeLayout(False)
        Me.tabFiles.ResumeLayout(False)
        Me.grpRenamingFiles.ResumeLayout(False)
        Me.grpRenamingFiles.PerformLayout()
        Me.pnlReplace.ResumeLayout(False)
        Me.pnlReplace.PerformLayout()
        Me.pnlScheme.ResumeLayout(False)
        Me.pnlScheme.PerformLayout()
        Me.tabFolders.ResumeLayout(False)
        Me.grpRenamingFolder.ResumeLayout(False)
        Me.grpRenamingFolder.PerformLayout()
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDatagridview.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
