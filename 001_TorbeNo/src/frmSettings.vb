''' <summary>
''' A dialog that shows the saved options in its controls and records a copy of every setting value.
''' While the dialog is open, each edit writes all controls straight back to My.Settings. A license
''' flag and two feature flags decide which options the user can change. When the dialog closes with
''' any result other than OK, the recorded copy is written back, so edits made while it was open do
''' not last.
''' </summary>
Public Class frmSettings
    ' The settings as they were on opening, put back when the dialog closes without OK.
    Private oOldSettings As New Dictionary(Of String, Object)

    Public Sub New(revnr As Boolean, partnr As Boolean, oLic As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Text = My.Resources.strAppName & " [Settings]"

        'no Inventor license
        If oLic = False Then
            ' Without a license the user cannot change these two options, but their stored values
            ' are still shown.
            chkStoreOldFileName.Enabled = False
            chkRBN.Enabled = False
        End If

        If revnr = True Then
            ' The groups are only switched on here and never off, so they keep their designer
            ' state when the flag is False.
            grpRevisionNumber.Enabled = True
        End If

        If partnr = True Then
            grpPartNumber.Enabled = True
        End If

        txtRevision.Text = My.Settings.NewRevision
        txtRevisionStatus.Text = My.Settings.NewRevisionStatus
        ' The stored design state is one-based and the combo index is zero-based: a stored 1
        ' selects the first item (index 0).
        cboDesignState.SelectedIndex = My.Settings.NewRevisionDesignState - 1
        chkCreationDate.Checked = My.Settings.NewCreationDate
        chkRenamingCCC.Checked = My.Settings.CustomCCparts
        chkSearchWSP.Checked = My.Settings.SearchWSP
        chkStoreOldFileName.Checked = My.Settings.StoreOldFileName
        chkCopyHistory.Checked = My.Settings.CopyHistory
        chkFindAD.Checked = My.Settings.FindAD
        chkRBN.Checked = My.Settings.RenameBrowserNodes
        chkOpenCopy.Checked = My.Settings.OpenCopy
        ' Exactly one of the two radio buttons ends up checked, matching the single UseFileNames
        ' flag.
        If My.Settings.UseFileNames Then
            rbnUseFileName.Checked = True
        Else
            rbnUseRenamingOption.Checked = True
        End If

        chkCompletionMessage.Checked = My.Settings.CompletionDialog
        chkLogFile.Checked = My.Settings.CreateLog

        chkSubFolderSource.Checked = My.Settings.SubfolderSource

        For Each oValue As Configuration.SettingsPropertyValue In My.Settings.PropertyValues
            ' Filling the controls above has not written anything to My.Settings yet, so this copy
            ' holds the values as they were stored.
            oOldSettings(oValue.Name) = oValue.PropertyValue
        Next

        ' Handlers are attached last, so the control assignments above do not call SetButtons or
        ' enable OK.
        SetHandlers()

    End Sub

    ''' <summary>
    ''' Every control change goes to SetButtons. The lambdas ignore the sender and the event
    ''' arguments.
    ''' </summary>
    Public Sub SetHandlers()

        AddHandler rbnUseFileName.CheckedChanged, Sub() SetButtons()
        AddHandler rbnUseRenamingOption.CheckedChanged, Sub() SetButtons()
        AddHandler txtRevision.TextChanged, Sub() SetButtons()
        AddHandler txtRevisionStatus.TextChanged, Sub() SetButtons()
        AddHandler cboDesignState.SelectedIndexChanged, Sub() SetButtons()
        AddHandler chkCreationDate.CheckedChanged, Sub() SetButtons()
        AddHandler chkRenamingCCC.CheckedChanged, Sub() SetButtons()
        AddHandler chkSearchWSP.CheckedChanged, Sub() SetButtons()
        AddHandler chkStoreOldFileName.CheckedChanged, Sub() SetButtons()
        AddHandler chkCopyHistory.CheckedChanged, Sub() SetButtons()
        AddHandler chkFindAD.CheckedChanged, Sub() SetButtons()
        AddHandler chkRBN.CheckedChanged, Sub() SetButtons()
        AddHandler chkOpenCopy.CheckedChanged, Sub() SetButtons()
        AddHandler chkCompletionMessage.CheckedChanged, Sub() SetButtons()
        AddHandler chkLogFile.CheckedChanged, Sub() SetButtons()
        AddHandler chkSubFolderSource.CheckedChanged, Sub() SetButtons()


    End Sub

    ''' <summary>
    ''' Copies every control into My.Settings on any change, including options disabled without a
    ''' license, then enables OK. Closing without OK puts the old values back.
    ''' </summary>
    Public Sub SetButtons()
        'call and save settings
        My.Settings.NewRevision = txtRevision.Text
        My.Settings.NewRevisionStatus = txtRevisionStatus.Text
        ' This reverses the constructor's mapping: index 0 is stored as 1, and with nothing
        ' selected (index -1) it stores 0.
        My.Settings.NewRevisionDesignState = cboDesignState.SelectedIndex + 1
        My.Settings.NewCreationDate = chkCreationDate.Checked
        My.Settings.CustomCCparts = chkRenamingCCC.Checked
        My.Settings.SearchWSP = chkSearchWSP.Checked
        My.Settings.StoreOldFileName = chkStoreOldFileName.Checked
        My.Settings.CopyHistory = chkCopyHistory.Checked
        My.Settings.FindAD = chkFindAD.Checked
        My.Settings.RenameBrowserNodes = chkRBN.Checked
        My.Settings.OpenCopy = chkOpenCopy.Checked

        If rbnUseFileName.Checked Then
            My.Settings.UseFileNames = True
        Else
            My.Settings.UseFileNames = False
        End If

        My.Settings.CompletionDialog = chkCompletionMessage.Checked
        My.Settings.CreateLog = chkLogFile.Checked

        My.Settings.SubfolderSource = chkSubFolderSource.Checked

        'enable button
        btnOkSettings.Enabled = True

    End Sub

    Private Sub frmSettings_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' An OK result keeps the values that SetButtons wrote. Cancel, the close box or any other
        ' result goes on to the restore.
        If DialogResult = DialogResult.OK Then Exit Sub
        For Each oName As String In oOldSettings.Keys
            ' Each recorded value is written back by name through the settings indexer, which
            ' undoes every change SetButtons made.
            My.Settings(oName) = oOldSettings(oName)
        Next
    End Sub

    Private Sub btnCancelSettings_Click(sender As Object, e As EventArgs) Handles btnCancelSettings.Click
        Try
            ' Closing raises FormClosed, which restores the recorded settings unless DialogResult
            ' is OK.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "MatPropSettings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
