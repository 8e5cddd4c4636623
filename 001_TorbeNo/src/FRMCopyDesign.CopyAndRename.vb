' Copies a CAD design to a new location under new names, and prepares those new names in the file
' grid beforehand. The rename handlers write proposed names into column 3 of DataGridView1 and
' highlight changed cells in yellow. Each rename first saves the current design name in
' picDesignIcon.Tag so Undo can restore it. The copy handler validates the target, writes a
' settings header to LogFile, then runs a fixed chain of steps: libraries, model files, reference
' resolution, derived parts, drawings, presentations, linked files, iProperties and project file.
' Finally it deletes "OldVersions" folders and reports the count.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole copy as one sequence on the UI thread, showing each step in
    ''' lblProgressExport. The order matters: references, derived parts and presentations are
    ''' resolved only after the model files exist, and iProperties are updated only after drawings
    ''' are copied, because CreateProps receives the list of accompanying drawings.
    ''' </summary>
    Private Sub btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy.Click

        Dim bCopyToSourceFolder As Boolean
        Dim bCopyLibraries As Boolean
        Dim bKeepFolders As Boolean

        Timer1.Stop()

        TotalCopiedFiles = 0
        ' The literal text "Source Path" selects copying beside the source design, with the log
        ' placed next to oADoc. Only the duplicate-name check applies there. The existence, length
        ' and character checks below apply only to an explicit folder.
        If txtDirectoryPath.Text = "Source Path" Then
            LogFile = Path.GetDirectoryName(oADoc.FullFileName) & "\" & txtNewName.Text & "-Logfile.txt"
            bCopyToSourceFolder = True

            If DoubleFileNameCheck() Then

                btnCopy.Enabled = False
                MessageBox.Show("Problems found with duplicated file names!" & vbNewLine &
                     "Check the file names in red.", Me.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Else

            ' The warning has only an OK button, so a missing folder always ends the click here.
            If Directory.Exists(txtDirectoryPath.Text) = False Then

                If MessageBox.Show("Directory of new design does not exist!" & vbNewLine &
                     "Select an existing folder or create a new folder.", Me.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Warning) = DialogResult.OK Then
                    Exit Sub
                End If
            End If
            LogFile = txtDirectoryPath.Text & "\" & txtNewName.Text & "-Logfile.txt"

            If PathTooLongCheck() Then
                MessageBox.Show("Path of the files is too long!" & vbNewLine &
                     "Decrease the path length of the new design.", Me.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                txtDirectoryPath.ForeColor = Color.Red
                Exit Sub
            End If

            If IsValidFileNameOrPath(txtDirectoryPath.Text) = False Then
                MessageBox.Show("Path of new design is not valid!" & vbNewLine &
                     "Path contains characters that are not allowed by the file system.", Me.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                txtDirectoryPath.ForeColor = Color.Red
                Exit Sub
            End If
        End If

        ' Removes a log left by an earlier run with the same name. If the delete fails, the error
        ' is ignored and the run continues.
        If System.IO.File.Exists(LogFile) = True Then
            Try
                System.IO.File.Delete(LogFile)
            Catch ex As Exception

            End Try
        End If

        CreateLogFile("----START LOGFILE COPY DESIGN TOOL-----" & vbNewLine &
           "CDT VERSION: " & " " & My.Application.Info.Version.ToString & vbNewLine &
           "INVENTOR VERSION: " & " " & apprenticeServer.SoftwareVersion.DisplayVersion & vbNewLine &
           "PROJECT FILE: " & " " & ProjectName & ".ipj" & vbNewLine &
           "NEW DESIGN: " & " " & txtNewName.Text & vbNewLine &
           "SOURCE DESIGN: " & " " & Path.GetFileName(oADoc.FullFileName) & vbNewLine &
           "DATE: " & " " & Now & vbNewLine &
           "-------------------------------------------------", Me.LogFile)

        ' For strings, "<> Nothing" in Visual Basic compares against the empty string, so both
        ' Nothing and "" skip the warning line.
        If ttMessage1 <> Nothing Then
            CreateLogFile("   ***WARNING 1: " & ttMessage1, Me.LogFile)
        End If

        If ttMessage2 <> Nothing Then
            CreateLogFile("   ***WARNING 2: " & ttMessage2, Me.LogFile)
        End If

        If ipjProblem = True Then
            CreateLogFile("   !!! WARNING: reference problems found in project file", Me.LogFile)
        End If

        CreateLogFile(" ", Me.LogFile)
        CreateLogFile(">>>> SETTINGS <<<<", Me.LogFile)

        ' This section records checkbox states and My.Settings values. The copy steps further down
        ' are switched by My.Settings values such as CopyLibraryFiles and CopyDrawings, not by the
        ' checkboxes directly.
        If bCopyToSourceFolder = True Then
            CreateLogFile("   Copy to source path", Me.LogFile)
        End If

        If chkLibraryFiles.Checked = True Then
            CreateLogFile("   Copy libraries", Me.LogFile)
        End If

        If chkCopyDrawings.Checked = True Then
            CreateLogFile("   Copy drawings", Me.LogFile)
        End If

        If chkCopyLinkedFiles.Checked = True Then
            CreateLogFile("   Copy linked files", Me.LogFile)
        End If

        If chkCopyProjectFile.Checked = True Then
            CreateLogFile("   Copy project file", Me.LogFile)
        End If

        If chkKeepFolders.Checked = True Then
            CreateLogFile("   Keep folder hierarchy", Me.LogFile)
        End If

        If My.Settings.SearchWSP Then
            CreateLogFile("      Search in workgoups", Me.LogFile)
        End If

        If chkResetRevision.Checked = True Then
            CreateLogFile("   Reset revision number", Me.LogFile)
        End If

        If My.Settings.NewRevision <> Nothing Then
            CreateLogFile("      Revision: [" & My.Settings.NewRevision & "]", Me.LogFile)
        End If

        If My.Settings.NewRevisionStatus <> Nothing Then
            CreateLogFile("      Status: [" & My.Settings.NewRevisionStatus & "]", Me.LogFile)
        End If

        If chkResetRevision.Checked = True Then
            CreateLogFile("      Design Status: [" & My.Settings.NewRevisionDesignState & "]", Me.LogFile)
        End If

        If chkUpdatePartNumber.Checked = True Then
            CreateLogFile("   Update part number: [" & My.Settings.UseFileNames & "]", Me.LogFile)
        End If

        If My.Settings.CustomCCparts Then
            CreateLogFile("   Never update CC parts", Me.LogFile)
        End If

        If My.Settings.StoreOldFileName Then
            CreateLogFile("   Store old file name", Me.LogFile)
        End If

        If My.Settings.RenameBrowserNodes Then
            CreateLogFile("   Rename browser nodes", Me.LogFile)
        End If


        CreateLogFile(" ", Me.LogFile)

        lblProgressExport.Refresh()
        lblProgressExport.Text = "Wait..."
        Me.TSProgressBar1.Maximum = CountCheckBoxes(False)
        Me.btnCopy.Enabled = (False)
        Me.btnCopy.Tag = ("exit")

        Dim intProgress As Integer = 0

        ' AllipnList is read after the copy steps to resolve presentations, so clearing it here
        ' keeps names from an earlier click out of this run.
        AllCopiedList.Clear()
        AllipnList.Clear()


        ' Libraries are copied first. bCopyLibraries then tells CopyFiles and CopyProjectFile that
        ' the library copy took place.
        If My.Settings.CopyLibraryFiles Then
            lblProgressExport.Refresh()
            lblProgressExport.Text = "Copying library files..."
            Dim CopiedLibraryP As Integer = CopyLibraries()
            CreateLogFile("Copied library files: " & " " & CopiedLibraryP & " of " & AllLibraryList.Count, Me.LogFile)
            bCopyLibraries = True
        End If

        If My.Settings.KeepFolders Then
            bKeepFolders = True
        End If

        lblProgressExport.Refresh()
        lblProgressExport.Text = "Copying model files..."

        CreateMainProps(oADoc)

        btnHistory.Enabled = False

        Dim copyprogress As Integer = 0

        ' In source-folder mode CopySourceFiles is used and the library flag is not passed on.
        If bCopyToSourceFolder = True Then
            copyprogress = CopySourceFiles(oADoc, False)

        Else
            copyprogress = CopyFiles(oADoc, bCopyLibraries)

        End If
        CreateLogFile("Copied model files: " & " " & copyprogress & " of " & (AllPartsList.Count + 1), Me.LogFile)

        lblProgressExport.Refresh()
        lblProgressExport.Text = "Resolving document references..."

        ' The return values of these resolvers are logged as counts. The first is shown against
        ' AllAssyList.Count.
        Dim iCopiedSub As Integer = ResolveSubRefs()
        CreateLogFile("Resolved references: " & " " & iCopiedSub & " of " & AllAssyList.Count, Me.LogFile)

        lblProgressExport.Refresh()
        lblProgressExport.Text = "Resolving derived part references..."

        Dim iCopiedDerived As Integer = ResolveDerivedPart()
        CreateLogFile("Resolved derived parts: " & " " & iCopiedDerived, Me.LogFile)


        Dim oListDrawingAccomp As List(Of String) = Nothing


        If My.Settings.CopyDrawings Then
            intProgress = 0
            lblProgressExport.Refresh()
            lblProgressExport.Text = "Copying drawings..."
            intProgress = CopyDrawings(bCopyToSourceFolder)

            ' Accompanying drawings are copied only when oDrawingListCompare exists and its second
            ' dimension is non-empty. Otherwise oListDrawingAccomp stays Nothing, and that Nothing
            ' is what CreateProps receives.
            If oDrawingListCompare IsNot Nothing Then
                If oDrawingListCompare.GetLength(1) > 0 Then
                    oListDrawingAccomp = CopyAccompDrawings()

                    intProgress += oListDrawingAccomp.Count
                End If
            End If

            CreateLogFile("Copied drawings: " & " " & intProgress, Me.LogFile)
            TotalCopiedFiles += intProgress
        End If

        ' Presentations are resolved one file at a time. The logged count is the list size, not
        ' the number of successful resolves.
        If AllipnList.Count > 0 Then


            lblProgressExport.Refresh()
            lblProgressExport.Text = "Resolving presentation files..."
            For Each fileName As String In AllipnList
                ResolvePresentations(fileName)

            Next
            CreateLogFile("Copied presentation files: " & " " & AllipnList.Count, Me.LogFile)

        End If


        If My.Settings.CopyLinkedFiles Then
            intProgress = 0
            lblProgressExport.Refresh()
            lblProgressExport.Text = "Copying linked files..."
            intProgress = CopyOLEfiles(0)
            CreateLogFile("Copied linked files: " & " " & intProgress, Me.LogFile)
        End If

        intProgress = 0
        lblProgressExport.Refresh()
        lblProgressExport.Text = "Update iProperties..."
        ' Runs after every copy step, so the iProperties are written into the copied documents,
        ' including any accompanying drawings.
        intProgress = CreateProps(oListDrawingAccomp)
        CreateLogFile("Updated Documents (iProperties | " & oInvVersion & "): " & " " & intProgress, Me.LogFile)


        If My.Settings.CopyProjectFile = True Then
            lblProgressExport.Refresh()
            lblProgressExport.Text = "Create project file..."
            CopyProjectFile(bCopyLibraries, bKeepFolders)
            CreateLogFile("Project file is copied", Me.LogFile)
        End If


        'Remove history folder
        Dim sDir As String = txtDirectoryPath.Text

        ' In source-folder mode the copied design sits in a subfolder named after the new design,
        ' beside oAssyFile. That subfolder is the one scanned here.
        If bCopyToSourceFolder = True Then
            sDir = IO.Path.Combine(IO.Path.GetDirectoryName(oAssyFile), txtNewName.Text)
        End If

        If Directory.Exists(sDir) = True Then
            ' Every directory named "OldVersions" at any depth under the target is deleted with
            ' its contents. A folder that cannot be deleted is skipped silently.
            For Each foundFile As String In My.Computer.FileSystem.GetDirectories _
                      (sDir, FileIO.SearchOption.SearchAllSubDirectories, "OldVersions")
                Try
                    Directory.Delete(foundFile, True)
                Catch ex As Exception

                End Try
            Next
        End If

        ' Clears the yellow rename highlights now that the names have been used.
        For i As Integer = 0 To Me.DataGridView1.RowCount - 1
            Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.White
        Next

        lblProgressExport.Refresh()
        lblProgressExport.Text = "Finished!"

        CreateLogFile("-------------------------------------------------" & vbNewLine &
           "END OF LOG FILE", Me.LogFile)

        'Log file
        Dim blSuccess As Boolean = File.Exists(LogFile)

        Dim logMessage As String
        logMessage = "Finished!" & vbNewLine &
                     TotalCopiedFiles & " file(s) successful copied"

        Dim buttons As MessageBoxButtons

        ' The Yes/No choice to open the log is offered only when the log file exists.
        If blSuccess Then
            logMessage = logMessage & vbNewLine & "View log file?"
            buttons = MessageBoxButtons.YesNo
        Else
            buttons = MessageBoxButtons.OK
        End If


        ' Nothing converts to DialogResult.None, so with the completion dialog switched off the
        ' comparison below is false and the log is not opened.
        Dim openLogResult As DialogResult = Nothing
        If My.Settings.CompletionDialog = True Then
            openLogResult = MessageBox.Show(logMessage, Me.strAppName, buttons, MessageBoxIcon.Information)
        End If

        If openLogResult = DialogResult.Yes Then
            Process.Start(LogFile)
        End If

        Me.TSProgressBar1.Value = 0
        Me.btnCancel.Text = "Done"

    End Sub

    ''' <summary>
    ''' Applies the chosen rename mode to the design name and to the grid. The design name changes
    ''' only while bUpdateNewDesign is True, and its previous value is kept in picDesignIcon.Tag for
    ''' Undo. Grid rows change only when column 0 is checked. A row whose column 1 Tag is "ccpart"
    ''' is also left alone when CustomCCparts is set.
    ''' </summary>
    Private Sub btnRename_Click(sender As System.Object, e As System.EventArgs) Handles btnRename.Click
        TargetFiles()
        Dim orignalString As String = Nothing
        Dim oldString As String = Nothing
        Dim newString As String = Nothing
        Dim finalString As String = Nothing

        btnRename.Enabled = False
        btnUndo.Enabled = True


        ' When bDrawingCopy is True, drawing copy is switched off in both the checkbox and the
        ' saved settings before renaming.
        If bDrawingCopy = True Then

            chkCopyDrawings.Checked = False
            chkCopyDrawings.Enabled = False
            My.Settings.CopyDrawings = False
            My.Settings.Save()
        End If


        ' In prefix/suffix mode the find text is the prefix and the replace text the suffix. For
        ' example, "A-" and "-B" turn "Bracket" into "A-Bracket-B".
        If rbnPrefixSuffix.Checked = True Then
            oldString = txtFindText.Text
            newString = txtReplaceText.Text

            If bUpdateNewDesign = True Then

                ' The old design name is kept in picDesignIcon.Tag so Undo can restore it.
                Me.picDesignIcon.Tag = (txtNewName.Text)
                txtNewName.Text = oldString & txtNewName.Text & newString
            End If
        End If

        If rbnFindReplace.Checked = True Then
            oldString = txtFindText.Text
            newString = txtReplaceText.Text

            If bUpdateNewDesign = True Then

                Me.picDesignIcon.Tag = (txtNewName.Text)
                ' An empty find text finds nothing (String.Replace would throw).
                If oldString <> "" Then txtNewName.Text = txtNewName.Text.Replace(oldString, newString)
            End If
        End If

        Dim assyNumber As Integer
        Dim partNumber As Integer
        Dim totalLength As Integer

        ' The zero padding width is the length of txtScheme4. For example, with a length of 4 and
        ' a last part number of 41, the next part is 42, padded with "00" to give prefix & "0042".
        ' A number already longer than the width gets no padding.
        If rbnNumberingScheme.Checked = True Then

            totalLength = txtScheme4.Text.Length
            If txtScheme5.Text <> Nothing Then partNumber = CInt(Me.txtScheme5.Text)
            If txtScheme5a.Text <> Nothing Then assyNumber = CInt(Me.txtScheme5a.Text)

            newString = Me.txtScheme1.Text & txtScheme2.Text & Me.txtScheme3.Text
            finalString = Me.txtScheme1a.Text & txtScheme2a.Text & Me.txtScheme3a.Text

            ' Outside assembly mode (btnAssembly.Tag not "1"), parts and the design share the
            ' prefix built from the first three scheme boxes.
            If Me.btnAssembly.Tag <> "1" Then
                finalString = newString
            End If

            If bUpdateNewDesign = True Then

                Me.picDesignIcon.Tag = (txtNewName.Text)

                Dim addString As String = Nothing

                ' The design itself takes the next assembly number in assembly mode, and otherwise
                ' the next part number. This advances the counter before any rows are numbered.
                If Me.btnAssembly.Tag = "1" Then
                    assyNumber = assyNumber + 1
                    For i As Integer = 1 To totalLength - assyNumber.ToString.Length
                        addString = addString & "0"
                    Next
                    txtNewName.Text = finalString & addString & assyNumber
                Else
                    partNumber = partNumber + 1
                    For i As Integer = 1 To totalLength - partNumber.ToString.Length
                        addString = addString & "0"
                    Next
                    txtNewName.Text = finalString & addString & partNumber
                End If
            End If
        End If

        Dim vaultNumbers() As String = Nothing
        Dim vaultNumbersCounter As Integer = 0
        If rbnVaultNumbers.Checked = True Then
            Dim strSelectedSchemeName As String = "AA"

            Dim checkedRowCount As Integer = DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso r.Cells(0).Value IsNot Nothing AndAlso Convert.ToBoolean(r.Cells(0).Value)).Count()
            ' Asks InventorPipe for one number per checked row plus one for the design, sent as a
            ' ";"-separated command. The reply is split on ";" into vaultNumbers.
            vaultNumbers = InventorPipe("GET_NUMBERS" & ";" & cboSchemes.SelectedItem & ";" & (checkedRowCount + 1) & ";" & strSelectedSchemeName).Split(";"c)

            If bUpdateNewDesign = True Then

                Me.picDesignIcon.Tag = (txtNewName.Text)
                txtNewName.Text = vaultNumbers(0)
                ' Index 0 went to the design, so rows start at index 1. When the design is not
                ' updated, the counter stays 0 and rows start at the first number.
                vaultNumbersCounter = 1
            End If

        End If

        Dim selectedRows As New List(Of Integer)()

        ' With more than one cell selected, only rows holding a selected cell are renamed. With
        ' zero or one cell selected, every eligible row is.
        If Me.DataGridView1.SelectedCells.Count > 1 Then
            For i As Integer = 0 To DataGridView1.SelectedCells.Count - 1
                selectedRows.Add(Me.DataGridView1.SelectedCells(i).RowIndex)
            Next
        End If

        For i As Integer = 0 To Me.DataGridView1.RowCount - 1

            'Rename selected rows
            If Not Me.DataGridView1.Rows(i).Cells(0).Value = False AndAlso Not (
                Me.DataGridView1.Rows(i).Cells(1).Tag = "ccpart" And My.Settings.CustomCCparts) Then

                If selectedRows.Count <= 0 OrElse selectedRows.Contains(i) Then

                    Me.DataGridView1.Rows(i).Cells(3).Style.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                    orignalString = Me.DataGridView1.Rows(i).Cells(3).Value
                    ' An exception in any mode for this row is swallowed. The highlight comparison
                    ' after the Try still runs on whatever value the cell holds.
                    Try

                        If rbnPrefixSuffix.Checked = True Then

                            ' Rows whose column 1 Tag ends in "1" also have their folder path in
                            ' column 6 renamed the same way, through iPartFolderNames.
                            Me.DataGridView1.Rows(i).Cells(3).Value = oldString & DataGridView1.Rows(i).Cells(3).Value & newString

                            'Update folder names
                            If Me.DataGridView1.Rows(i).Cells(1).Tag.ToString.EndsWith("1") Then
                                Me.DataGridView1.Rows(i).Cells(6).Value = iPartFolderNames(Me.DataGridView1.Rows(i).Cells(6).Value, oldString, newString, 1)
                            End If

                        End If

                        If Me.rbnFindReplace.Checked = True Then
                            Me.DataGridView1.Rows(i).Cells(3).Value = orignalString.Replace(oldString, newString)

                            'Update folder names
                            If Me.DataGridView1.Rows(i).Cells(1).Tag.ToString.EndsWith("1") Then
                                Me.DataGridView1.Rows(i).Cells(6).Value = iPartFolderNames(Me.DataGridView1.Rows(i).Cells(6).Value, oldString, newString, 2)
                            End If
                        End If

                        If Me.rbnNumberingScheme.Checked = True Then
                            Dim addString As String = Nothing


                            Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.Yellow
                            ' In assembly mode, .ipt rows take the next part number with the part
                            ' prefix. Every other row takes the next assembly number with the
                            ' assembly prefix. The counters keep rising across rows in grid order.
                            If Me.btnAssembly.Tag = "1" Then
                                If Path.GetExtension(CStr(Me.DataGridView1.Rows(i).Cells(2).Value)) = ".ipt" Then
                                    partNumber = partNumber + 1
                                    For ii As Integer = 1 To totalLength - partNumber.ToString.Length
                                        addString = addString & "0"
                                    Next
                                    Me.DataGridView1.Rows(i).Cells(3).Value = newString & addString & partNumber
                                Else
                                    assyNumber = assyNumber + 1
                                    For ii As Integer = 1 To totalLength - assyNumber.ToString.Length
                                        addString = addString & "0"
                                    Next
                                    Me.DataGridView1.Rows(i).Cells(3).Value = finalString & addString & assyNumber
                                End If
                            Else
                                partNumber = partNumber + 1
                                For ii As Integer = 1 To totalLength - partNumber.ToString.Length
                                    addString = addString & "0"
                                Next
                                Me.DataGridView1.Rows(i).Cells(3).Value = newString & addString & partNumber
                            End If


                        End If

                        ' Each renamed row consumes the next number in vaultNumbers, in grid
                        ' order.
                        If rbnVaultNumbers.Checked = True AndAlso vaultNumbersCounter <= vaultNumbers.Count Then
                            Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.Yellow
                            Me.DataGridView1.Rows(i).Cells(3).Value = vaultNumbers(vaultNumbersCounter)
                            vaultNumbersCounter = vaultNumbersCounter + 1
                        End If


                    Catch ex As Exception

                    End Try

                    ' Yellow marks any row whose name now differs from its value before this
                    ' click.
                    If orignalString <> DataGridView1.Rows(i).Cells(3).Value Then
                        Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.Yellow
                    End If
                End If
            End If

        Next

        ' After the loop, partNumber and assyNumber hold the last numbers handed out. The dialog
        ' shows the range from the starting boxes up to those numbers. Only a Yes answer records
        ' them through readFile and then writeFile on fileNameSchemes.
        If rbnNumberingScheme.Checked = True Then

            Dim msgReserveNumbers As Integer
            Dim msgchoice As String = "Reserve the numbers for:" & vbNewLine & vbNewLine &
                                        "Parts: " & " " & "[" &
                                        txtScheme5.Text & " to " & partNumber & "]" & vbNewLine &
                                        "Assemblies: " & " " & "[" &
                                        txtScheme5a.Text & " to " & assyNumber & "]"

            msgReserveNumbers = MessageBox.Show(msgchoice, "Reserve Numbers", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If msgReserveNumbers = vbYes Then


                readFile(fileNameSchemes, partNumber, assyNumber)
                writeFile(fileNameSchemes)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Undo does not step back one rename. It resets every checked row to its source file name
    ''' without extension, so all renames since the last reset are discarded together.
    ''' </summary>
    Private Sub btnUndo_Click(sender As System.Object, e As System.EventArgs) Handles btnUndo.Click

        btnUndo.Enabled = False

        For i As Integer = 0 To Me.DataGridView1.RowCount - 1
            If Me.DataGridView1.Rows(i).Cells(0).Value = True Then

                ' Column 2 holds the source file name, and its back colour is copied over to drop
                ' the highlight.
                Me.DataGridView1.Rows(i).Cells(3).Value = IO.Path.GetFileNameWithoutExtension(CStr(Me.DataGridView1.Rows(i).Cells(2).Value))
                Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Me.DataGridView1.Rows(i).Cells(2).Style.BackColor
            End If

        Next

        ' Restores the design name saved by the last rename. Setting bUpdateNewDesign lets the
        ' next rename change the design name again.
        txtNewName.Text = Me.picDesignIcon.Tag

        bUpdateNewDesign = True
        btnRename.Enabled = True
        ' Re-runs the duplicate and target checks, because the names have changed back.
        FindDoubleDocs()
        TargetFiles()


    End Sub

    ''' <summary>
    ''' Appends "_CPY" to the design name and to every checked row. It leaves the buttons and the
    ''' selected mode in the same state a suffix rename would, so Undo works as it does after a
    ''' manual rename.
    ''' </summary>
    Public Sub RenameCPY()

        txtReplaceText.Text = "_CPY"
        Me.picDesignIcon.Tag = (txtNewName.Text)
        txtNewName.Text = (txtNewName.Text & txtReplaceText.Text)

        For i As Integer = 0 To Me.DataGridView1.RowCount - 1
            If Me.DataGridView1.Rows(i).Cells(0).Value = True Then
                Me.DataGridView1.Rows(i).Cells(3).Value = (Me.DataGridView1.Rows(i).Cells(3).Value & txtReplaceText.Text)
                Me.DataGridView1.Rows(i).Cells(3).Style.BackColor = Color.Yellow
            End If

        Next

        btnRename.Enabled = False
        btnUndo.Enabled = True
        ' Selecting rbnPrefixSuffix makes the state match a suffix rename with "_CPY" as the replace text.
        rbnPrefixSuffix.Checked = True

    End Sub

    ''' <summary>
    ''' Renames only the last path segment of sTarget and keeps the folder part. oWelke picks the
    ''' mode: 1 adds sOldString before and sNewString after, 2 replaces sOldString with sNewString,
    ''' and 3 returns sTarget untouched. Any other value rebuilds the path unchanged. For example,
    ''' "C:\A\Part1" with mode 1, "X_" and "_Y" gives "C:\A\X_Part1_Y".
    ''' </summary>
    Function iPartFolderNames(ByVal sTarget As String, ByVal sOldString As String, ByVal sNewString As String, ByVal oWelke As Integer) As String


        Dim sCodeNummer As String = Path.GetFileName(sTarget)

        Dim iFind As Integer

        Select Case oWelke

            Case 1
                sCodeNummer = sOldString & sCodeNummer & sNewString

            Case 2
                sCodeNummer = sCodeNummer.Replace(sOldString, sNewString)

            Case 3

                Return sTarget
        End Select

        ' Removes part of sTarget after the last occurance of "\"
        iFind = sTarget.LastIndexOf("\"c)
        ' With no "\" present, iFind is -1 and Remove(0) empties the string, so the result is the
        ' renamed segment alone.
        sTarget = sTarget.Remove((iFind + 1))

        ' Add the new filename to create the full path.
        sTarget = sTarget & sCodeNummer

        'Return the new full path.
        Return sTarget

    End Function


End Class
