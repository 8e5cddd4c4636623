' Wires the copy-design form's controls to handlers that keep buttons, labels and panels in step
' with the user's choices and store those choices in My.Settings. It also writes properties into
' the copied Inventor files. SetHandlers has to run before any of the SetButtons methods react to
' edits. Several handlers rerun TargetFiles and CopyLocationCheck, or re-enable btnCopy and
' btnRename. Form-level state such as bSP, sMigration, TotalD, bTotalID and NSitems is shared
' between the handlers. CreateProps opens each copied file through apprenticeServer, sets
' properties with FlushToDocument, flushes them to the file and returns how many flushes
' succeeded.
Imports System.IO
Imports System.Security.Cryptography

Partial Public Class FRMCopyDesign
    Inherits Form

    ''' <summary>
    ''' Set handlers.
    ''' </summary>
    Sub SetHandlers()
        ' SetButtonsOptions only saves the checkbox states to My.Settings, so these option boxes can
        ' share one handler.
        AddHandler txtDirectoryPath.TextChanged, AddressOf SetButtonsDirectory
        ' The parameterless Subs can be attached to EventHandler events through Visual Basic's
        ' relaxed delegate conversion. Only SetButtonsFileNaming takes sender and e, because it
        ' needs sender to ignore the unchecking event.
        AddHandler txtNewName.TextChanged, AddressOf SetButtonsNewName
        AddHandler chkLibraryFiles.CheckedChanged, AddressOf SetButtonsOptions
        AddHandler chkKeepFolders.CheckedChanged, AddressOf SetButtonsKeepFolders
        AddHandler chkUpdatePartNumber.CheckedChanged, AddressOf SetButtonsOptions
        AddHandler chkResetRevision.CheckedChanged, AddressOf SetButtonsOptions
        AddHandler chkCopyDrawings.CheckedChanged, AddressOf SetButtonsOptions
        AddHandler chkCopyProjectFile.CheckedChanged, AddressOf SetButtonsOptions
        AddHandler chkCopyLinkedFiles.CheckedChanged, AddressOf SetButtonsOptions
        ' All four file-naming radio buttons share one handler, and it acts only for the button
        ' that becomes checked.
        AddHandler rbnPrefixSuffix.CheckedChanged, AddressOf SetButtonsFileNaming
        AddHandler rbnFindReplace.CheckedChanged, AddressOf SetButtonsFileNaming
        AddHandler rbnNumberingScheme.CheckedChanged, AddressOf SetButtonsFileNaming
        AddHandler rbnVaultNumbers.CheckedChanged, AddressOf SetButtonsFileNaming
        ' Changing the scheme selection reloads the scheme text boxes from fileNameSchemes and
        ' saves the choice.
        AddHandler cboSchemes.SelectedIndexChanged, AddressOf SetSchemeTextboxes
        AddHandler txtFindText.TextChanged, AddressOf SetButtonsReplaceText
        AddHandler txtReplaceText.TextChanged, AddressOf SetButtonsReplaceText
        ' Folder naming has two radio buttons, and unlike the file-naming handler,
        ' SetButtonsFolderNaming runs for both the check and the uncheck event.
        AddHandler rbnPrefixSuffixFolder.CheckedChanged, AddressOf SetButtonsFolderNaming
        AddHandler rbnFindReplaceFolder.CheckedChanged, AddressOf SetButtonsFolderNaming
        AddHandler txtFindTextFolder.TextChanged, AddressOf SetButtonsReplaceTextFolder
        AddHandler txtReplaceTextFolder.TextChanged, AddressOf SetButtonsReplaceTextFolder
    End Sub

    ''' <summary>
    ''' Set buttons "Directory".
    ''' </summary>
    Sub SetButtonsDirectory()
        ' Assigning the "Source Path" placeholder below raises TextChanged again. Setting bSP
        ' first makes that nested call do nothing; it is cleared again right after.
        If bSP = False Then
            ' An emptied path box normally shows the gray "Source Path" placeholder. In migration
            ' mode "2" the box is refilled from the saved directory instead. That assignment
            ' re-enters this handler through TextChanged, and the nested run takes the non-empty
            ' branch, so TargetFiles runs in both calls.
            If txtDirectoryPath.Text = "" Then
                If sMigration = "2" Then
                    txtDirectoryPath.Text = My.Settings.NewDesignDir
                Else
                    bSP = True
                    txtDirectoryPath.Text = "Source Path"
                    bSP = False
                    btnClearPath.Enabled = False
                    txtDirectoryPath.ForeColor = Color.Gray
                    My.Settings.NewDesignDir = ""
                    ' RenameCPY is skipped whenever btnUndo is enabled.
                    If btnUndo.Enabled = False Then
                        RenameCPY()
                    End If
                    CopyLocationCheck(txtDirectoryPath.Text)
                End If
            Else
                ' The placeholder text is stored as an empty directory, so "Source Path" never
                ' reaches the setting. For example, typing "D:\Work" saves "D:\Work", and the
                ' placeholder saves "".
                txtDirectoryPath.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                If txtDirectoryPath.Text = "Source Path" Then
                    My.Settings.NewDesignDir = ""
                Else
                    My.Settings.NewDesignDir = txtDirectoryPath.Text
                End If
            End If

            ' Failures while rebuilding the target list are absorbed, so the copy button below is
            ' still updated.
            Try
                TargetFiles()
            Catch ex As Exception
            End Try

            ' btnCopy is never re-enabled here while its Tag is "exit"; in that case its current
            ' state is left alone.
            If btnCopy.Tag <> "exit" Then
                btnCopy.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set buttons "New Name".
    ''' </summary>
    Sub SetButtonsNewName()
        ' In migration mode "2", the drawing count follows whether the new name still equals the
        ' main drawing's name held in txtNewName.Tag. bTotalID records that TotalD was already
        ' lowered, so repeated keystrokes change the count only once. For example, with TotalD at
        ' 5, typing a different name shows 4, and restoring the original name shows 5 again.
        If sMigration = "2" Then
            If Path.GetFileNameWithoutExtension(txtNewName.Tag) <> txtNewName.Text Then
                If Not txtNewName.Tag = vbNullString Then
                    If bTotalID = False Then
                        TotalD -= 1
                    End If
                    chkCopyDrawings.Text = "Copy Drawings (" & TotalD & ")"
                    bTotalID = True
                    btnMainDrawing.Enabled = False
                End If
            Else
                If Not txtNewName.Tag = vbNullString Then
                    If bTotalID = True Then
                        TotalD += 1
                    End If
                    chkCopyDrawings.Text = "Copy Drawings (" & TotalD & ")"
                    bTotalID = False
                    btnMainDrawing.Enabled = True
                End If
            End If
        End If

        ' When CheckChars flags the name, copying is disabled. Otherwise btnCopy is re-enabled
        ' unless its Tag is "exit".
        If CheckChars(txtNewName) Then
            btnCopy.Enabled = False
        Else
            If btnCopy.Tag <> "exit" Then
                btnCopy.Enabled = True
            End If
            ' With the placeholder path, CreateProps builds targets from the source folder plus
            ' the new name, so the target list and location check are refreshed on every accepted
            ' name change.
            If txtDirectoryPath.Text = "Source Path" Then
                TargetFiles()
                CopyLocationCheck(txtDirectoryPath.Text)
            End If
        End If
        bUpdateNewDesign = False
    End Sub
    ''' <summary>
    ''' Set buttons options.
    ''' </summary>
    Sub SetButtonsOptions()
        ' Each option writes its state straight into My.Settings. Nothing here calls Save, unlike
        ' SetButtonsKeepFolders.
        My.Settings.CopyLibraryFiles = chkLibraryFiles.Checked
        My.Settings.UpdatePartNumber = chkUpdatePartNumber.Checked
        My.Settings.CopyDrawings = chkCopyDrawings.Checked
        ' btnMainDrawing follows the Copy Drawings box, which overrides whatever SetButtonsNewName
        ' last set.
        If chkCopyDrawings.Checked = True Then
            btnMainDrawing.Enabled = True
        Else
            btnMainDrawing.Enabled = False
        End If
        My.Settings.CopyProjectFile = chkCopyProjectFile.Checked
        My.Settings.CopyLinkedFiles = chkCopyLinkedFiles.Checked
        My.Settings.ResetRevision = chkResetRevision.Checked
    End Sub
    ''' <summary>
    ''' Set buttons "File naming".
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Sub SetButtonsFileNaming(sender As Object, e As EventArgs)
        'Only use the CheckedChanged event when checking a RadioButton, not when unchecking
        '(otherwise it gets called twice, once by the one losing the check and once by the one gaining the check)
        If sender Is Nothing OrElse DirectCast(sender, RadioButton).Checked = True Then
            ' Both panels and btnEditSchemes are first made visible and enabled, and the selected
            ' case then hides or disables what does not apply to it.
            btnEditSchemes.Enabled = True
            pnlScheme.Visible = True
            pnlReplace.Visible = True
            Select Case True
                ' Prefix/suffix and find/replace share pnlReplace and differ only in labels. If
                ' the boxes held text, clearing them raises SetButtonsReplaceText, so btnRename's
                ' final state then comes from CheckChars on the emptied boxes.
                Case rbnPrefixSuffix.Checked
                    btnRename.Enabled = False
                    lblFindPrefix.Text = "Prefix:"
                    lblReplaceSuffix.Text = "Suffix:"
                    txtFindText.Text = ""
                    txtReplaceText.Text = ""
                    pnlReplace.BringToFront()

                Case rbnFindReplace.Checked
                    btnRename.Enabled = False
                    lblFindPrefix.Text = "Find text:"
                    lblReplaceSuffix.Text = "Replace with:"
                    txtFindText.Text = ""
                    txtReplaceText.Text = ""
                    pnlReplace.BringToFront()

                ' Numbering schemes are reread from fileNameSchemes each time this option is
                ' chosen. btnRename is enabled only if loadSchemes left a scheme selected.
                Case rbnNumberingScheme.Checked
                    loadSchemes(fileNameSchemes)
                    If cboSchemes.SelectedItem = Nothing Then
                        btnRename.Enabled = False
                    Else
                        btnRename.Enabled = True
                    End If
                    pnlReplace.SendToBack()
                    pnlReplace.Visible = False

                Case rbnVaultNumbers.Checked
                    ' Vault schemes are fetched once through InventorPipe and cached in NSitems as
                    ' a semicolon-separated list. For example, "A;B" fills the combo with A and B
                    ' and selects A. Setting SelectedIndex raises SetSchemeTextboxes.
                    cboSchemes.Items.Clear()

                    If NSitems = Nothing Then
                        NSitems = InventorPipe("GET_SCHEMES")
                    End If
                    Dim oPart() As String = NSitems.Split(";")
                    cboSchemes.Items.AddRange(oPart)
                    cboSchemes.SelectedIndex = 0

                    If cboSchemes.SelectedItem = Nothing Then
                        btnRename.Enabled = False
                    Else
                        btnRename.Enabled = True
                    End If
                    pnlReplace.SendToBack()
                    pnlReplace.Visible = False
                    btnEditSchemes.Enabled = False
            End Select
            ' When rbnVaultNumbers is checked, all three saved flags are False.
            My.Settings.FileNamePrefix = rbnPrefixSuffix.Checked
            My.Settings.FileNameReplace = rbnFindReplace.Checked
            My.Settings.FileNameScheme = rbnNumberingScheme.Checked
        End If
    End Sub
    ''' <summary>
    ''' Set buttons "Replace text".
    ''' </summary>
    Sub SetButtonsReplaceText()
        ' btnRename ends enabled only when CheckChars flags neither box. The second check can only
        ' disable it, never enable it.
        If CheckChars(txtFindText) Then
            btnRename.Enabled = False
        Else
            btnRename.Enabled = True
        End If
        If CheckChars(txtReplaceText) Then
            btnRename.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Set buttons "Keep Folders".
    ''' </summary>
    Sub SetButtonsKeepFolders()
        ' The wait window stays open while the setting is saved and TargetFiles rebuilds the list.
        ' It closes at the end of the method.
        Dim oWait As New WaitWnd.WaitWndFun
        oWait.Show()

        My.Settings.KeepFolders = chkKeepFolders.Checked
        ' The setting is saved at once, before TargetFiles reads it. Its errors are swallowed, as
        ' in SetButtonsDirectory, so the wait window still closes.
        My.Settings.Save()
        Try
            TargetFiles()
        Catch ex As Exception
        End Try

        ' Folder renaming applies only while folders are kept. Turning it off also clears the
        ' folder texts, which raises SetButtonsReplaceTextFolder.
        If chkKeepFolders.Checked = True Then
            grpRenamingFolder.Enabled = True
        Else
            grpRenamingFolder.Enabled = False
            txtFindTextFolder.Text = ""
            txtReplaceTextFolder.Text = ""
        End If
        oWait.Close()
    End Sub
    ''' <summary>
    ''' Set buttons "Folder prefix/suffix".
    ''' </summary>
    Sub SetButtonsFolderNaming()
        ' Because this handler also runs for the button being unchecked, two separate Ifs set the
        ' labels for whichever button is checked. Clearing the texts re-evaluates btnRenameFolder
        ' through SetButtonsReplaceTextFolder.
        If rbnPrefixSuffixFolder.Checked = True Then
            btnRenameFolder.Enabled = False
            lblFindPrefixFolder.Text = "Prefix:"
            lblReplaceSuffixFolder.Text = "Suffix:"
            txtFindTextFolder.Text = ""
            txtReplaceTextFolder.Text = ""
        End If
        If rbnFindReplaceFolder.Checked = True Then
            btnRenameFolder.Enabled = False
            lblFindPrefixFolder.Text = "Find text:"
            lblReplaceSuffixFolder.Text = "Replace with:"
            txtFindTextFolder.Text = ""
            txtReplaceTextFolder.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Set buttons "Replace text Folder".
    ''' </summary>
    Sub SetButtonsReplaceTextFolder()
        ' This follows the same rule as SetButtonsReplaceText: the folder rename is enabled only
        ' when neither folder box is flagged.
        If CheckChars(txtFindTextFolder) Then
            btnRenameFolder.Enabled = False
        Else
            btnRenameFolder.Enabled = True
        End If
        If CheckChars(txtReplaceTextFolder) Then
            btnRenameFolder.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Set Textboxes based on Scheme selection
    ''' </summary>
    Sub SetSchemeTextboxes()
        ' Each line of fileNameSchemes holds semicolon-separated fields with quotes trimmed, and
        ' field 0 is the scheme name. The first box set takes fields 1, 2, 3, 7 and 4. When
        ' btnAssembly.Tag is "1", the "a" boxes take fields 1, 2, 5, 7 and 6.
        Dim oLines As New List(Of String)(System.IO.File.ReadAllLines(fileNameSchemes))
        For Each oLine As String In oLines
            Dim oSchemes() As String = oLine.Split(";")
            ' Only the first line whose name matches the selection is used. If no line matches,
            ' the boxes keep their previous values.
            If oSchemes(0).Trim(""""c) = cboSchemes.SelectedItem Then
                txtScheme1.Text = oSchemes(1).Trim(""""c)
                txtScheme2.Text = oSchemes(2).Trim(""""c)
                txtScheme3.Text = oSchemes(3).Trim(""""c)
                txtScheme4.Text = oSchemes(7).Trim(""""c)
                txtScheme5.Text = oSchemes(4).Trim(""""c)
                If btnAssembly.Tag = "1" Then
                    txtScheme1a.Text = oSchemes(1).Trim(""""c)
                    txtScheme2a.Text = oSchemes(2).Trim(""""c)
                    txtScheme3a.Text = oSchemes(5).Trim(""""c)
                    txtScheme4a.Text = oSchemes(7).Trim(""""c)
                    txtScheme5a.Text = oSchemes(6).Trim(""""c)
                End If
                Exit For
            End If
        Next

        ' The selection is saved and btnRename enabled even when no line matched.
        My.Settings.SelectedScheme = CType(cboSchemes.SelectedItem, String)
        btnRename.Enabled = True
    End Sub
    ''' <summary>
    ''' Load Schemes.
    ''' </summary>
    ''' <param name="oFileNameSchemes"></param>
    Sub loadSchemes(oFileNameSchemes As String)
        ' The combo is emptied before the file is reread, so a missing file leaves it empty with
        ' nothing selected.
        cboSchemes.Items.Clear()
        Dim oTempSchemes As String = Nothing
        If File.Exists(oFileNameSchemes) Then
            Try
                Dim oLines As New List(Of String)(System.IO.File.ReadAllLines(oFileNameSchemes))
                For Each oLine As String In oLines
                    Dim oSchemes() As String = oLine.Split(";")
                    ' Field 8 is compared with True through Visual Basic's string-to-Boolean
                    ' conversion, so only schemes flagged on are listed. A line with fewer than
                    ' nine fields, or a field that cannot convert, throws. The Catch absorbs that
                    ' exception, and the remaining lines and the selection step are skipped.
                    If oSchemes(8).Trim(""""c) = True Then
                        cboSchemes.Items.Add(oSchemes(0).Trim(""""c))
                    End If
                    ' The saved scheme name is remembered even if that scheme is not flagged on.
                    ' oTempSchemes stays Nothing when no line carries the saved name.
                    If oSchemes(0).Trim(""""c) = My.Settings.SelectedScheme Then
                        oTempSchemes = oSchemes(0).Trim(""""c)
                    End If
                Next
                ' Changing the selection raises SelectedIndexChanged, which runs SetSchemeTextboxes and fills
                ' the scheme boxes.
                cboSchemes.SelectedItem = oTempSchemes
                oLines.Clear()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Analyzing values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <history>
    ''' 2004-08-30 Handle click event.
    ''' 2016-02-24 Handle count for all files.
    '''            Handle selected files in Mb.
    ''' </history>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The status shows checked rows over all rows. Passing True also refreshes lblDiskSpace on
        ' every tick.
        TSFileStatusExport.Text = CountCheckBoxes(True) & "/" & DataGridView1.RowCount & " Files"
    End Sub
    ''' <summary>
    ''' How many checkboxes are checked and lblDiskSpace updating.
    ''' </summary>
    ''' <param name="oSize"></param>
    ''' <returns>Integer.</returns>
    ''' <history>
    ''' 2004-08-30 Handle click event.
    ''' 2016-02-24 Handle count for all files.
    '''            Handle selected files in Mb.
    ''' </history>
    Function CountCheckBoxes(oSize As Boolean) As Integer
        ' Counts rows whose column-0 checkbox value is true. When oSize is set, it adds the size
        ' in that cell's Tag, shown as MB. For example, two checked rows tagged 1.234 and 2.5
        ' return 2 and display "Disk Space Required:  3.73 MB".
        Dim oTotalCheck As Integer = 0
        Dim oFileSize As Double = 0
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value Then
                oTotalCheck += 1
                If oSize Then
                    oFileSize += DataGridView1.Rows(i).Cells(0).Tag
                End If
            End If
        Next
        If oSize Then
            lblDiskSpace.Text = "Disk Space Required:  " & Math.Round(oFileSize, 2) & " MB"
        End If
        CountCheckBoxes = oTotalCheck
    End Function
    ''' <summary>
    ''' Create Properties
    ''' </summary>
    ''' <param name="oAccList"></param>
    ''' <returns>Integer.</returns>
    ''' <history>
    ''' 2023-04-16 Handle copy drawings and remove API.
    ''' </history>
    Function CreateProps(oAccList As List(Of String)) As Integer
        ' Returns the number of files whose properties were flushed. The main assembly and its
        ' drawing come first, then the yellow-marked grid rows with their drawings, then the files
        ' in oAccList.
        Dim oUpdatedFiles As Integer = 0
        Dim oAssy As Inventor.ApprenticeServerDocument = Nothing
        Dim oFileNew As String = Nothing
        Dim oFileNewDrawing As String = Nothing
        ' These are the property-set identifiers passed to FlushToDocument. The numeric ids used
        ' below (9, 17, 40, 997 and 999) choose properties inside these sets.
        Dim oPropsIDSummaryInformation = "F29F85E0-4FF9-1068-AB91-08002B27B3D9"
        Dim oPropsIDDesignTracking = "32853F0F-3444-11D1-9E93-0060B03C1CA6"
        Dim oPropsIDUserDefined = "D5CDD505-2E9C-101B-9397-08002B2CF9AE"
        Dim oSubFile As String = Nothing
        ' The revision values come from settings, so every file reset here gets the same revision
        ' number, status and design state.
        Dim oRevisionNumber As String = My.Settings.NewRevision
        Dim oRevisionStatus As String = My.Settings.NewRevisionStatus
        Dim oRevisionDesignState As Integer = My.Settings.NewRevisionDesignState

        ' The new assembly goes beside the source assembly when the path is the placeholder.
        ' Otherwise it goes in the chosen directory, and inside SubFolder when one is set.
        ' txtNewName.Tag supplies the drawing's extension; for example, new name "Frame2" with Tag
        ' "Frame.idw" gives "Frame2.idw".
        If txtDirectoryPath.Text = "Source Path" Then
            oFileNew = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text & ".iam")
            If txtNewName.Tag <> vbNullString Then
                oFileNewDrawing = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text & Path.GetExtension(txtNewName.Tag))
            End If
        Else
            If My.Settings.KeepFolders = True Then
                oSubFile = SubFolder
            End If

            oFileNew = Path.Combine(txtDirectoryPath.Text, txtNewName.Text & ".iam")
            If SubFolder <> vbNullString Then
                oFileNew = Path.Combine(txtDirectoryPath.Text, oSubFile, txtNewName.Text & ".iam")
            End If
            If txtNewName.Tag <> vbNullString Then
                oFileNewDrawing = Path.Combine(txtDirectoryPath.Text, txtNewName.Text & Path.GetExtension(txtNewName.Tag))
                If SubFolder <> vbNullString Then
                    oFileNewDrawing = Path.Combine(txtDirectoryPath.Text, oSubFile, txtNewName.Text & Path.GetExtension(txtNewName.Tag))
                End If
            End If
        End If

        ' Property updates and the flush are in separate Try blocks. A failed update is logged as
        ' error 0, and the flush is still attempted and logged as error 1 if it fails.
        Try
            oAssy = apprenticeServer.Open(oFileNew)
            If My.Settings.UpdatePartNumber = True Then
                FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties, Nothing)
            End If
            If My.Settings.ResetRevision = True Then
                ' A revision reset writes the revision number to id 9 of the first set, and the
                ' status and design state to ids 17 and 40 of the design-tracking set. The design
                ' state is passed as text.
                FlushToDocument(oAssy, oPropsIDSummaryInformation, 9, oRevisionNumber)
                FlushToDocument(oAssy, oPropsIDDesignTracking, 17, oRevisionStatus)
                FlushToDocument(oAssy, oPropsIDDesignTracking, 40, oRevisionDesignState.ToString)
                If My.Settings.NewCreationDate = True Then
                    FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties, Nothing)
                End If
            End If

            If My.Settings.StoreOldFileName = True Then
                ' User-defined property 999 receives the source assembly path. Property 997 is set
                ' to "True" when browser nodes are to be renamed.
                FlushToDocument(oAssy, oPropsIDUserDefined, 999, oAssyFile)
            End If

            If My.Settings.RenameBrowserNodes = True Then
                FlushToDocument(oAssy, oPropsIDUserDefined, 997, "True")
            End If
        Catch ex As Exception
            CreateLogFile("    -- 0 error:  " & oFileNew, LogFile)
        End Try

        Try
            ' When oInvVersion is above 261, the flush goes through FilePropertySets late-bound
            ' via CObj; lower values use PropertySets. Only a successful flush adds to the count.
            If oInvVersion > 261 Then
                CObj(oAssy).FilePropertySets.FlushToFile()
            Else
                oAssy.PropertySets.FlushToFile()
            End If
            oUpdatedFiles += 1
        Catch ex As Exception
            CreateLogFile("    -- 1 error:  " & oFileNew, LogFile)
        End Try
        ' The null-conditional Close covers a failed Open, and oAssy is reset before it is reused
        ' for the drawing.
        oAssy?.Close()
        oAssy = Nothing

        ' The main drawing receives only the part number and creation date updates. Its revision
        ' fields and user-defined properties are not touched.
        If oFileNewDrawing <> vbNullString Then
            If File.Exists(oFileNewDrawing) Then
                oAssy = apprenticeServer.Open(oFileNewDrawing)
                If My.Settings.UpdatePartNumber = True Then
                    FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties, Nothing)
                End If
                If My.Settings.ResetRevision = True Then
                    If My.Settings.NewCreationDate = True Then
                        FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties, Nothing)
                    End If
                End If
                Try
                    If oInvVersion > 261 Then
                        CObj(oAssy).FilePropertySets.FlushToFile()
                    Else
                        oAssy.PropertySets.FlushToFile()
                    End If
                    oUpdatedFiles += 1
                Catch ex As Exception
                End Try
                oAssy.Close()
                oAssy = Nothing
            End If
        End If

        ' Only rows with a yellow column-3 cell and a checked column-0 box are processed. Column
        ' 3's Tag is the file that gets opened and updated, and column 2's Tag is the value
        ' written to property 999.
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.Yellow Then
                If DataGridView1.Rows(i).Cells(0).Value = False Then
                Else
                    oAssy = apprenticeServer.Open(DataGridView1.Rows(i).Cells(3).Tag)
                    Try
                        If My.Settings.UpdatePartNumber = True Then
                            FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties, Nothing)
                        End If
                        If My.Settings.ResetRevision = True Then
                            FlushToDocument(oAssy, oPropsIDSummaryInformation, 9, oRevisionNumber)
                            FlushToDocument(oAssy, oPropsIDDesignTracking, 17, oRevisionStatus)
                            FlushToDocument(oAssy, oPropsIDDesignTracking, 40, oRevisionDesignState.ToString)
                            If My.Settings.NewCreationDate = True Then
                                FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties, Nothing)
                            End If
                        End If

                        If My.Settings.StoreOldFileName = True Then
                            FlushToDocument(oAssy, oPropsIDUserDefined, 999, DataGridView1.Rows(i).Cells(2).Tag)
                        End If

                        If My.Settings.RenameBrowserNodes = True Then
                            FlushToDocument(oAssy, oPropsIDUserDefined, 997, "True")
                        End If
                    Catch ex As Exception
                        CreateLogFile("    -- 2 error:  " & DataGridView1.Rows(i).Cells(3).Tag, LogFile)
                    End Try
                    Try
                        If oInvVersion > 261 Then
                            CObj(oAssy).FilePropertySets.FlushToFile()
                        Else
                            oAssy.PropertySets.FlushToFile()
                        End If
                        oUpdatedFiles += 1
                    Catch ex As Exception
                        CreateLogFile("    -- 3 error:  " & DataGridView1.Rows(i).Cells(3).Tag, LogFile)
                    End Try
                    oAssy.Close()
                    oAssy = Nothing
                    ' When column 4's Tag is set, the row's drawing is looked up beside the
                    ' column-3 file, under that file's name with the column-4 extension. For
                    ' example, "D:\New\P2.ipt" with "D:\Old\P1.dwg" gives "D:\New\P2.dwg". If it
                    ' fails to open, oAssy stays Nothing and the row ends early.
                    Try
                        If DataGridView1.Rows(i).Cells(4).Tag Is Nothing Then
                        Else
                            oFileNewDrawing = Path.GetFileNameWithoutExtension(DataGridView1.Rows(i).Cells(3).Tag)
                            oFileNewDrawing &= Path.GetExtension(DataGridView1.Rows(i).Cells(4).Tag)
                            oFileNewDrawing = Path.Combine(Path.GetDirectoryName(DataGridView1.Rows(i).Cells(3).Tag), oFileNewDrawing)
                            oAssy = apprenticeServer.Open(oFileNewDrawing)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If oAssy Is Nothing Then
                            Continue For
                        Else
                            If My.Settings.UpdatePartNumber = True Then
                                FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties, Nothing)
                            End If
                            If My.Settings.ResetRevision = True Then
                                If My.Settings.NewCreationDate = True Then
                                    FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties, Nothing)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        CreateLogFile("    -- 4 error:  " & oFileNewDrawing, LogFile)
                    End Try
                    Try
                        If oInvVersion > 261 Then
                            CObj(oAssy).FilePropertySets.FlushToFile()
                        Else
                            oAssy.PropertySets.FlushToFile()
                        End If
                        oUpdatedFiles += 1
                    Catch ex As Exception
                    End Try
                    oAssy.Close()
                    oAssy = Nothing
                    ' The drawing path is cleared together with oAssy, so nothing from this row
                    ' carries over into the next one.
                    oFileNewDrawing = Nothing
                End If
            End If
        Next

        ' A Nothing list returns the count so far. An empty list reaches the same count through
        ' the final Return.
        If oAccList Is Nothing Then
            CreateProps = oUpdatedFiles
            Exit Function
        End If
        ' Each file in oAccList gets the same limited updates as a drawing, part number and
        ' creation date only, and each successful flush raises the count.
        For Each oFileLink As String In oAccList
            oAssy = apprenticeServer.Open(oFileLink)
            Try
                If My.Settings.UpdatePartNumber = True Then
                    FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties, Nothing)
                End If
                If My.Settings.ResetRevision = True Then
                    If My.Settings.NewCreationDate = True Then
                        FlushToDocument(oAssy, oPropsIDDesignTracking, Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties, Nothing)
                    End If
                End If
            Catch ex As Exception
                CreateLogFile("    -- 5 error:  " & oFileLink, LogFile)
            End Try
            Try
                If oInvVersion > 261 Then
                    CObj(oAssy).FilePropertySets.FlushToFile()
                Else
                    oAssy.PropertySets.FlushToFile()
                End If
                oUpdatedFiles += 1
            Catch ex As Exception
            End Try
            oAssy.Close()
            oAssy = Nothing
        Next
        Return oUpdatedFiles
    End Function

End Class
