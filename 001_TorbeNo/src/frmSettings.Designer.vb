Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancelSettings = New System.Windows.Forms.Button()
        Me.btnOkSettings = New System.Windows.Forms.Button()
        Me.grpRevisionNumber = New System.Windows.Forms.GroupBox()
        Me.chkCreationDate = New System.Windows.Forms.CheckBox()
        Me.cboDesignState = New System.Windows.Forms.ComboBox()
        Me.txtRevisionStatus = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtRevision = New System.Windows.Forms.TextBox()
        Me.grpPartNumber = New System.Windows.Forms.GroupBox()
        Me.rbnUseRenamingOption = New System.Windows.Forms.RadioButton()
        Me.rbnUseFileName = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkOpenCopy = New System.Windows.Forms.CheckBox()
        Me.chkRBN = New System.Windows.Forms.CheckBox()
        Me.chkCopyHistory = New System.Windows.Forms.CheckBox()
        Me.chkStoreOldFileName = New System.Windows.Forms.CheckBox()
        Me.chkRenamingCCC = New System.Windows.Forms.CheckBox()
        Me.grpDeepDrawingSearch = New System.Windows.Forms.GroupBox()
        Me.chkFindAD = New System.Windows.Forms.CheckBox()
        Me.chkSearchWSP = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkSubFolderSource = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkCompletionMessage = New System.Windows.Forms.CheckBox()
        Me.chkLogFile = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grpRevisionNumber.SuspendLayout()
        Me.grpPartNumber.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpDeepDrawingSearch.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelSettings
        '
        Me.btnCancelSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelSettings.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelSettings.Location = New System.Drawing.Point(201, 410)
        Me.btnCancelSettings.Name = "btnCancelSettings"
        Me.btnCancelSettings.Size = New System.Drawing.Size(80, 30)
        Me.btnCancelSettings.TabIndex = 15
        Me.btnCancelSettings.Text = "Cancel"
        Me.btnCancelSettings.UseVisualStyleBackColor = True
        '
        'btnOkSettings
        '
        Me.btnOkSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOkSettings.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOkSettings.Enabled = False
        Me.btnOkSettings.Location = New System.Drawing.Point(115, 410)
        Me.btnOkSettings.Name = "btnOkSettings"
        Me.btnOkSettings.Size = New System.Drawing.Size(80, 30)
        Me.btnOkSettings.TabIndex = 16
        Me.btnOkSettings.Text = "OK"
        Me.btnOkSettings.UseVisualStyleBackColor = True
        '
        'grpRevisionNumber
        '
        Me.grpRevisionNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRevisionNumber.Controls.Add(Me.chkCreationDate)
        Me.grpRevisionNumber.Controls.Add(Me.cboDesignState)
        Me.grpRevisionNumber.Controls.Add(Me.txtRevisionStatus)
        Me.grpRevisionNumber.Controls.Add(Me.Label3)
        Me.grpRevisionNumber.Controls.Add(Me.Label2)
        Me.grpRevisionNumber.Controls.Add(Me.Label8)
        Me.grpRevisionNumber.Controls.Add(Me.txtRevision)
        Me.grpRevisionNumber.Enabled = False
        Me.grpRevisionNumber.Location = New System.Drawing.Point(10, 79)
        Me.grpRevisionNumber.Name = "grpRevisionNumber"
        Me.grpRevisionNumber.Size = New System.Drawing.Size(256, 115)
        Me.grpRevisionNumber.TabIndex = 17
        Me.grpRevisionNumber.TabStop = False
        Me.grpRevisionNumber.Text = "Reset Revision Number"
        '
        'chkCreationDate
        '
        Me.chkCreationDate.AutoSize = True
        Me.chkCreationDate.Location = New System.Drawing.Point(126, 92)
        Me.chkCreationDate.Name = "chkCreationDate"
        Me.chkCreationDate.Size = New System.Drawing.Size(122, 17)
        Me.chkCreationDate.TabIndex = 21
        Me.chkCreationDate.Text = "Reset Creation Date"
        Me.chkCreationDate.UseVisualStyleBackColor = True
        '
        'cboDesignState
        '
        Me.cboDesignState.AllowDrop = True
        Me.cboDesignState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDesignState.FormattingEnabled = True
        Me.cboDesignState.Items.AddRange(New Object() {"WorkInProgress", "Pending", "Released"})
        Me.cboDesignState.Location = New System.Drawing.Point(126, 61)
        Me.cboDesignState.Name = "cboDesignState"
        Me.cboDesignState.Size = New System.Drawing.Size(109, 21)
        Me.cboDesignState.TabIndex = 126
        '
        'txtRevisionStatus
        '
        Me.txtRevisionStatus.Location = New System.Drawing.Point(126, 40)
        Me.txtRevisionStatus.Name = "txtRevisionStatus"
        Me.txtRevisionStatus.Size = New System.Drawing.Size(109, 20)
        Me.txtRevisionStatus.TabIndex = 28
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "New Design State:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "New Status:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 13)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "New Revision Number:"
        '
        'txtRevision
        '
        Me.txtRevision.Location = New System.Drawing.Point(126, 19)
        Me.txtRevision.Name = "txtRevision"
        Me.txtRevision.Size = New System.Drawing.Size(60, 20)
        Me.txtRevision.TabIndex = 0
        '
        'grpPartNumber
        '
        Me.grpPartNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPartNumber.Controls.Add(Me.rbnUseRenamingOption)
        Me.grpPartNumber.Controls.Add(Me.rbnUseFileName)
        Me.grpPartNumber.Enabled = False
        Me.grpPartNumber.Location = New System.Drawing.Point(10, 201)
        Me.grpPartNumber.Name = "grpPartNumber"
        Me.grpPartNumber.Size = New System.Drawing.Size(256, 62)
        Me.grpPartNumber.TabIndex = 18
        Me.grpPartNumber.TabStop = False
        Me.grpPartNumber.Text = "Update Part Number"
        '
        'rbnUseRenamingOption
        '
        Me.rbnUseRenamingOption.AutoSize = True
        Me.rbnUseRenamingOption.Location = New System.Drawing.Point(15, 38)
        Me.rbnUseRenamingOption.Name = "rbnUseRenamingOption"
        Me.rbnUseRenamingOption.Size = New System.Drawing.Size(227, 17)
        Me.rbnUseRenamingOption.TabIndex = 1
        Me.rbnUseRenamingOption.TabStop = True
        Me.rbnUseRenamingOption.Text = "Rename with Prefix/Suffix or Find/Replace"
        Me.rbnUseRenamingOption.UseVisualStyleBackColor = True
        '
        'rbnUseFileName
        '
        Me.rbnUseFileName.AutoSize = True
        Me.rbnUseFileName.Location = New System.Drawing.Point(15, 17)
        Me.rbnUseFileName.Name = "rbnUseFileName"
        Me.rbnUseFileName.Size = New System.Drawing.Size(59, 17)
        Me.rbnUseFileName.TabIndex = 0
        Me.rbnUseFileName.TabStop = True
        Me.rbnUseFileName.Text = "Default"
        Me.rbnUseFileName.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkOpenCopy)
        Me.GroupBox3.Controls.Add(Me.chkRBN)
        Me.GroupBox3.Controls.Add(Me.chkCopyHistory)
        Me.GroupBox3.Controls.Add(Me.chkStoreOldFileName)
        Me.GroupBox3.Controls.Add(Me.chkRenamingCCC)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(254, 136)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        '
        'chkOpenCopy
        '
        Me.chkOpenCopy.AutoSize = True
        Me.chkOpenCopy.Location = New System.Drawing.Point(15, 110)
        Me.chkOpenCopy.Name = "chkOpenCopy"
        Me.chkOpenCopy.Size = New System.Drawing.Size(214, 17)
        Me.chkOpenCopy.TabIndex = 26
        Me.chkOpenCopy.Text = "Open New Assembly  after Closing Form"
        Me.chkOpenCopy.UseVisualStyleBackColor = True
        '
        'chkRBN
        '
        Me.chkRBN.AutoSize = True
        Me.chkRBN.Location = New System.Drawing.Point(15, 88)
        Me.chkRBN.Name = "chkRBN"
        Me.chkRBN.Size = New System.Drawing.Size(209, 17)
        Me.chkRBN.TabIndex = 25
        Me.chkRBN.Text = "Rename Browser Nodes (Part Number)"
        Me.chkRBN.UseVisualStyleBackColor = True
        '
        'chkCopyHistory
        '
        Me.chkCopyHistory.AutoSize = True
        Me.chkCopyHistory.Location = New System.Drawing.Point(15, 65)
        Me.chkCopyHistory.Name = "chkCopyHistory"
        Me.chkCopyHistory.Size = New System.Drawing.Size(208, 17)
        Me.chkCopyHistory.TabIndex = 24
        Me.chkCopyHistory.Text = "Store Copy History in Source Assembly"
        Me.chkCopyHistory.UseVisualStyleBackColor = True
        '
        'chkStoreOldFileName
        '
        Me.chkStoreOldFileName.AutoSize = True
        Me.chkStoreOldFileName.Location = New System.Drawing.Point(15, 42)
        Me.chkStoreOldFileName.Name = "chkStoreOldFileName"
        Me.chkStoreOldFileName.Size = New System.Drawing.Size(193, 17)
        Me.chkStoreOldFileName.TabIndex = 23
        Me.chkStoreOldFileName.Text = "Store Source File Name in New File"
        Me.chkStoreOldFileName.UseVisualStyleBackColor = True
        '
        'chkRenamingCCC
        '
        Me.chkRenamingCCC.AutoSize = True
        Me.chkRenamingCCC.Location = New System.Drawing.Point(15, 19)
        Me.chkRenamingCCC.Name = "chkRenamingCCC"
        Me.chkRenamingCCC.Size = New System.Drawing.Size(237, 17)
        Me.chkRenamingCCC.TabIndex = 22
        Me.chkRenamingCCC.Text = "Never Rename Custom Content Center Parts"
        Me.chkRenamingCCC.UseVisualStyleBackColor = True
        '
        'grpDeepDrawingSearch
        '
        Me.grpDeepDrawingSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDeepDrawingSearch.Controls.Add(Me.chkFindAD)
        Me.grpDeepDrawingSearch.Controls.Add(Me.chkSearchWSP)
        Me.grpDeepDrawingSearch.Location = New System.Drawing.Point(10, 7)
        Me.grpDeepDrawingSearch.Name = "grpDeepDrawingSearch"
        Me.grpDeepDrawingSearch.Size = New System.Drawing.Size(256, 67)
        Me.grpDeepDrawingSearch.TabIndex = 20
        Me.grpDeepDrawingSearch.TabStop = False
        Me.grpDeepDrawingSearch.Text = "Deep Drawing Search"
        '
        'chkFindAD
        '
        Me.chkFindAD.AutoSize = True
        Me.chkFindAD.Location = New System.Drawing.Point(15, 42)
        Me.chkFindAD.Name = "chkFindAD"
        Me.chkFindAD.Size = New System.Drawing.Size(166, 17)
        Me.chkFindAD.TabIndex = 24
        Me.chkFindAD.Text = "Find Accompanying Drawings"
        Me.chkFindAD.UseVisualStyleBackColor = True
        '
        'chkSearchWSP
        '
        Me.chkSearchWSP.AutoSize = True
        Me.chkSearchWSP.Location = New System.Drawing.Point(15, 19)
        Me.chkSearchWSP.Name = "chkSearchWSP"
        Me.chkSearchWSP.Size = New System.Drawing.Size(132, 17)
        Me.chkSearchWSP.TabIndex = 23
        Me.chkSearchWSP.Text = "Search in Workgroups"
        Me.chkSearchWSP.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(278, 392)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl1.TabIndex = 21
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.grpPartNumber)
        Me.TabPage1.Controls.Add(Me.grpRevisionNumber)
        Me.TabPage1.Controls.Add(Me.grpDeepDrawingSearch)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(270, 363)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkSubFolderSource)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 269)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 56)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Create Sub Folder"
        '
        'chkSubFolderSource
        '
        Me.chkSubFolderSource.AutoSize = True
        Me.chkSubFolderSource.Checked = True
        Me.chkSubFolderSource.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubFolderSource.Location = New System.Drawing.Point(15, 19)
        Me.chkSubFolderSource.Name = "chkSubFolderSource"
        Me.chkSubFolderSource.Size = New System.Drawing.Size(85, 17)
        Me.chkSubFolderSource.TabIndex = 24
        Me.chkSubFolderSource.Text = "Source Path"
        Me.chkSubFolderSource.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Size = New System.Drawing.Size(270, 363)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Miscellaneous"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage3.Size = New System.Drawing.Size(270, 363)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Log"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkCompletionMessage)
        Me.GroupBox2.Controls.Add(Me.chkLogFile)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(257, 81)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        '
        'chkCompletionMessage
        '
        Me.chkCompletionMessage.AutoSize = True
        Me.chkCompletionMessage.Checked = True
        Me.chkCompletionMessage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCompletionMessage.Location = New System.Drawing.Point(15, 42)
        Me.chkCompletionMessage.Name = "chkCompletionMessage"
        Me.chkCompletionMessage.Size = New System.Drawing.Size(154, 17)
        Me.chkCompletionMessage.TabIndex = 25
        Me.chkCompletionMessage.Text = "Show Completion Message"
        Me.chkCompletionMessage.UseVisualStyleBackColor = True
        '
        'chkLogFile
        '
        Me.chkLogFile.AutoSize = True
        Me.chkLogFile.Checked = True
        Me.chkLogFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLogFile.Location = New System.Drawing.Point(15, 19)
        Me.chkLogFile.Name = "chkLogFile"
        Me.chkLogFile.Size = New System.Drawing.Size(94, 17)
        Me.chkLogFile.TabIndex = 24
        Me.chkLogFile.Text = "Create Log-file"
        Me.chkLogFile.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Location = New System.Drawing.Point(6, 12)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(278, 392)
        Me.Panel1.TabIndex = 22
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 452)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancelSettings)
        Me.Controls.Add(Me.btnOkSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowInTaskbar = False
        Me.Text = "Settings"
        Me.grpRevisionNumber.ResumeLayout(False)
        Me.grpRevisionNumber.PerformLayout()
        Me.grpPartNumber.ResumeLayout(False)
        Me.grpPartNumber.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpDeepDrawingSearch.ResumeLayout(False)
        Me.grpDeepDrawingSearch.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancelSettings As System.Windows.Forms.Button
    Friend WithEvents btnOkSettings As System.Windows.Forms.Button
    Friend WithEvents grpRevisionNumber As System.Windows.Forms.GroupBox
    Friend WithEvents grpPartNumber As System.Windows.Forms.GroupBox
    Friend WithEvents rbnUseRenamingOption As System.Windows.Forms.RadioButton
    Friend WithEvents rbnUseFileName As System.Windows.Forms.RadioButton
    Friend WithEvents txtRevision As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtRevisionStatus As System.Windows.Forms.TextBox
    Friend WithEvents cboDesignState As System.Windows.Forms.ComboBox
    Friend WithEvents chkCreationDate As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRenamingCCC As System.Windows.Forms.CheckBox
    Friend WithEvents grpDeepDrawingSearch As System.Windows.Forms.GroupBox
    Friend WithEvents chkSearchWSP As System.Windows.Forms.CheckBox
    Friend WithEvents chkStoreOldFileName As System.Windows.Forms.CheckBox
    Friend WithEvents chkFindAD As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopyHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkRBN As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOpenCopy As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompletionMessage As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogFile As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkSubFolderSource As CheckBox
End Class
