' Writes iProperties into copied files through Apprentice, points derived-part and linked OLE
' references at the copies, and tracks which drawings belong to the copied files. The DataGridView
' holds the shared state: column 0 is the copy checkbox, column 2 holds the original file name as
' its value and its path in the Tag, column 3 holds the copy's path in its Tag, and column 4 holds
' the found drawing's icon and path. FindAccompDrawings depends on FillDrawingList having filled
' FindDrawingList and on CountDrawings having recorded row drawings in FindDrawingListCompare.
' readFile loads scheme numbering into arrSchemes, and writeFile writes it back.
Option Strict Off
Option Explicit On

Imports Inventor
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets one property in the named property set and returns the last property it touched. It
    ''' returns Nothing for an iPropID that no case handles. The IDs 997–999 are not property IDs
    ''' here. Each one selects a group of named custom properties instead. Each group is updated if
    ''' present, and created by Add when the Item lookup throws.
    ''' </summary>
    Function FlushToDocument(ByVal oPropertiesDoc As Inventor.ApprenticeServerDocument, ByVal strPropSet As String, ByVal iPropID As Integer, ByVal oValue As String) As Inventor.Property

        Dim oProperty As Inventor.Property
        Dim oCustPropSet As Inventor.PropertySet
        ' code to make compatible with Inventor Version 2019
        If oInvVersion > 261 Then
            oCustPropSet = CObj(oPropertiesDoc).FilePropertySets.Item(strPropSet)
        Else
            oCustPropSet = oPropertiesDoc.PropertySets.Item(strPropSet)
        End If
        oProperty = Nothing

        Select Case iPropID
            Case Inventor.PropertiesForDesignTrackingPropertiesEnum.kCreationDateDesignTrackingProperties
                oProperty = oCustPropSet.ItemByPropId(iPropID)
                ' The "d" format is the short date of the current culture, so the stored text
                ' depends on the machine's regional settings.
                oProperty.Value = Date.Now.ToString("d")

            Case Inventor.PropertiesForDesignTrackingPropertiesEnum.kPartNumberDesignTrackingProperties
                oProperty = oCustPropSet.ItemByPropId(iPropID)
                ' The part number either takes the document's own file name, so a copy saved as
                ' "X-100.ipt" gets "X-100", or runs the old part number through the same renaming
                ' rule as the file names.
                If My.Settings.UseFileNames Then
                    oProperty.Value = Path.GetFileNameWithoutExtension(oPropertiesDoc.FullFileName)
                Else
                    oProperty.Value = NewFileName(CType(oProperty.Value, String))
                End If

            Case 9
                oProperty = oCustPropSet.ItemByPropId(iPropID)
                oProperty.Value = oValue

            Case 17
                oProperty = oCustPropSet.ItemByPropId(iPropID)
                oProperty.Value = oValue

            Case 40
                oProperty = oCustPropSet.ItemByPropId(iPropID)
                ' CType throws on text that is not a whole number, and then no property is
                ' returned.
                oProperty.Value = CType(oValue, Integer)

            Case 997
                Try
                    oProperty = oCustPropSet.Item("RenameBrowserNodes")
                    oProperty.Value = "True"
                Catch ex As Exception
                    oProperty = oCustPropSet.Add("True", "RenameBrowserNodes", Type.Missing)
                End Try

            Case 998
                ' Only the text before the first ';' is used as the design number. For example,
                ' "3;abc" sets DesignCount to "3" and stores the full "3;abc" under "Design-3".
                ' Without any ';' the whole value is used for both.
                Dim oTempValue As String = oValue.Split(CChar(";"))(0)

                Try
                    oProperty = oCustPropSet.Item("DesignCount") 'after the end of a Design a reference of the changed part will be saved 
                    oProperty.Value = oTempValue
                Catch ex As Exception
                    oProperty = oCustPropSet.Add(oTempValue, "DesignCount", Type.Missing)
                End Try
                Try
                    oProperty = oCustPropSet.Item("Design-" & oTempValue) 'after the end of a Design a reference of the changed part will be saved 
                    oProperty.Value = oValue
                Catch ex As Exception
                    oProperty = oCustPropSet.Add(oValue, "Design-" & oTempValue, Type.Missing)
                End Try
            ' oValue is a full path. "C:\A\b.ipt" stores "b.ipt" as the copied file and "C:\A" as
            ' its folder, stamped with today's short date.
            Case 999
                Try
                    oProperty = oCustPropSet.Item("Copied file")
                    oProperty.Value = Path.GetFileName(oValue)
                Catch ex As Exception
                    oProperty = oCustPropSet.Add(Path.GetFileName(oValue), "Copied file", Type.Missing)
                End Try
                Try
                    oProperty = oCustPropSet.Item("Copied from")
                    oProperty.Value = Path.GetDirectoryName(oValue)
                Catch ex As Exception
                    oProperty = oCustPropSet.Add(Path.GetDirectoryName(oValue), "Copied from", Type.Missing)
                End Try
                Try
                    oProperty = oCustPropSet.Item("Copied on")
                    oProperty.Value = Date.Now.ToString("d")
                Catch ex As Exception
                    oProperty = oCustPropSet.Add(Date.Now.ToString("d"), "Copied on", Type.Missing)
                End Try
        End Select

        FlushToDocument = oProperty

    End Function

    ''' <summary>
    ''' Applies the renaming rule chosen by the radio buttons. In prefix/suffix mode the two text
    ''' boxes wrap the name, so "1001" with "A-" and "-X" becomes "A-1001-X". In find/replace mode
    ''' every occurrence of the find text is replaced, and an empty find text makes String.Replace
    ''' throw. With neither option chosen, the name is returned unchanged.
    ''' </summary>
    Function NewFileName(ByVal oPartNrOld As String) As String

        Dim strSchemePrefix As String = Nothing
        Dim strSchemeSuffix As String = Nothing
        Dim oName As String

        If rbnPrefixSuffix.Checked = True Then
            oName = Me.txtFindText.Text & oPartNrOld & Me.txtReplaceText.Text
        ElseIf rbnFindReplace.Checked = True Then
            strSchemePrefix = Me.txtFindText.Text
            strSchemeSuffix = Me.txtReplaceText.Text
            oName = oPartNrOld.Replace(strSchemePrefix, strSchemeSuffix)
        Else
            oName = oPartNrOld
        End If

        NewFileName = oName

    End Function

    ''' <summary>
    ''' For each checked part row, opens the copy and redirects each referenced document whose file
    ''' name matches a grid row's original name to that row's copy. It returns the number of
    ''' redirected references.
    ''' </summary>
    Function ResolveDerivedPart() As Integer

        Dim oCount As Integer = 0
        Dim oPartDoc As Inventor.ApprenticeServerDocument
        Dim oDocDesriptor As Inventor.DocumentDescriptor

        For i = 0 To Me.DataGridView1.RowCount - 1

            If Me.DataGridView1.Rows(i).Cells(0).Value = True Then

                ' The extension check is case sensitive, so a row named ".IPT" is skipped.
                If Path.GetExtension(Me.DataGridView1.Rows(i).Cells(2).Value) = ".ipt" Then
                    oPartDoc = apprenticeServer.Open(Me.DataGridView1.Rows(i).Cells(3).Tag)
                    Dim oCountBefore As Integer = oCount

                    For Each oDocDesriptor In oPartDoc.ReferencedDocumentDescriptors

                        For j = 0 To Me.DataGridView1.RowCount - 1
                            Try
                                ' Only file names are compared, not folders, so the first grid row
                                ' with the same name wins even if it lives in another directory. A
                                ' row whose copy path is missing only raises an error, which the
                                ' empty Catch ignores.
                                If Path.GetFileName(oDocDesriptor.ReferencedFileDescriptor.FullFileName) = Me.DataGridView1.Rows(j).Cells(2).Value Then 'compare the filenames
                                    oDocDesriptor.ReferencedFileDescriptor.ReplaceReference(Me.DataGridView1.Rows(j).Cells(3).Tag) 'if it is equal the part path will be replace by the copied part
                                    oCount += 1
                                    Exit For
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    Next
                    Try
                        ' Saving over its own path writes the new references into the copy itself.
                        apprenticeServer.FileSaveAs.AddFileToSave(oPartDoc, oPartDoc.FullFileName) 'save the document 
                        apprenticeServer.FileSaveAs.ExecuteSave()
                    Catch ex As Exception
                        ' A part that is not saved keeps its old references, so they are not counted.
                        oCount = oCountBefore
                    End Try
                    oPartDoc.Close()
                End If
            End If
        Next
        ResolveDerivedPart = oCount 'return the counter to know the total number of changed parts
    End Function

    ''' <summary>
    ''' Copies every linked OLE file that is not missing from each copied document into the target
    ''' folder, then points the link at the copy. It returns oCount plus one for each such link
    ''' handled.
    ''' </summary>
    Function CopyOLEfiles(ByVal oCount As Integer) As Integer
        Dim TargetFolder As String = Me.txtDirectoryPath.Text

        If SubFolder <> Nothing Then

            TargetFolder = Path.Combine(Me.txtDirectoryPath.Text, SubFolder)

        End If

        ' The folder path is built with a trailing backslash, so file names are appended by plain
        ' concatenation.
        TargetFolder = TargetFolder + "\referenced OLE files\"

        For Each row As String In AllCopiedList ' go through all copied files ("copy;original name")
            Dim oPartDoc As Inventor.ApprenticeServerDocument
            Dim OleHoldingPath As String

            Try
                ' Each AllCopiedList entry is "copy;original". Only the copy is opened, and a copy
                ' that fails to open is skipped.
                oPartDoc = apprenticeServer.Open(row.Split(";"c)(0))
            Catch ex As Exception
                Continue For
            End Try

            For Each oFile As ReferencedOLEFileDescriptor In oPartDoc.ReferencedOLEFileDescriptors

                If oFile.ReferenceStatus <> ReferenceStatusEnum.kMissingReference Then

                    OleHoldingPath = TargetFolder

                    ' FLEX OLE link
                    If oFile.OLEDocumentType = OLEDocumentTypeEnum.kOLEDocumentLinkObject Then

                        Select Case Path.GetExtension(oFile.FullFileName)
                            ' Links with these extensions are placed in the folder that findTarget
                            ' returns instead of the shared OLE folder.
                            Case ".fins", ".fsat", ".ftes", ".fwiz", ".fmsh", ".fres"
                                OleHoldingPath = findTarget(oFile.FullFileName) & "\"
                        End Select

                        If Directory.Exists(OleHoldingPath) = False Then  'if Directory does not existed Create them
                            Directory.CreateDirectory(OleHoldingPath)
                        End If
                        ' When a file of that name already exists, the copy is called with
                        ' overwrite off, so the existing file stays and the failed copy is logged.
                        If File.Exists(OleHoldingPath & Path.GetFileName(oFile.FullFileName)) = True Then 'if the file exist 

                            Try
                                File.Copy(oFile.FullFileName, OleHoldingPath & Path.GetFileName(oFile.FullFileName), False)
                            Catch ex As Exception
                                CreateLogFile("      - Copy existing OLE-file:  " & OleHoldingPath & Path.GetFileName(oFile.FullFileName), LogFile)
                            End Try
                        Else

                            Try
                                File.Copy(oFile.FullFileName, OleHoldingPath & Path.GetFileName(oFile.FullFileName), True)
                            Catch ex As Exception
                                CreateLogFile("      - Copy not-existing OLE-file:  " & oFile.FullFileName, LogFile)
                            End Try
                        End If

                        Try
                            ' A copied file that is read-only is made writable. A failure here is
                            ' logged and does not stop the reference change.
                            If IsFileReadOnly(OleHoldingPath & Path.GetFileName(oFile.FullFileName)) = True Then
                                ' if copied file is locked by someone else 
                                SetFileReadAccess(OleHoldingPath & Path.GetFileName(oFile.FullFileName), False) 'make it writeable 
                            End If
                        Catch ex As Exception
                            CreateLogFile("      - Set read access:  " & oFile.FullFileName, LogFile)
                        End Try

                        ' Both counters rise for every link reached here, whether or not the copy
                        ' above succeeded.
                        TotalCopiedFiles += 1
                        oCount += 1
                        Try 'change the reference 
                            oFile.FileDescriptor.ReplaceReference(OleHoldingPath & Path.GetFileName(oFile.FullFileName))
                            ' The document is saved once per replaced link, so a document with
                            ' three links is saved three times.
                            apprenticeServer.FileSaveAs.AddFileToSave(oPartDoc, oPartDoc.FullFileName)
                            apprenticeServer.FileSaveAs.ExecuteSave()
                        Catch ex As Exception
                            CreateLogFile("      - Set reference:  " & OleHoldingPath & Path.GetFileName(oFile.FullFileName), LogFile)
                        End Try

                    End If

                End If

            Next
            oPartDoc.Close()

        Next

        CopyOLEfiles = oCount

    End Function

    ''' <summary>
    ''' Loads the ';'-separated scheme file into arrSchemes and writes the part and assembly numbers
    ''' into the row of the selected scheme. The first line fixes the column count, so any later
    ''' line with fewer fields throws. At least seven columns are needed for the writes to indexes 4
    ''' and 6.
    ''' </summary>
    Private Sub readFile(ByVal varFileName As String, iPart As Integer, iAssy As Integer)

        Dim objReader As New IO.StreamReader(varFileName)
        Dim arrRow As String()
        Dim arrLines As String() = objReader.ReadToEnd.Split(Environment.NewLine)
        Dim intRows As Long = arrLines.GetUpperBound(0)
        arrRow = arrLines(0).Split(CChar(";"))
        Dim intColumns As Long = arrRow.GetUpperBound(0)
        ReDim arrSchemes(intRows, intColumns)
        Dim i, ii As Integer
        ' Only elements 0 to intRows - 1 are read, so the last piece of the split never reaches
        ' arrSchemes; writeFile uses the same bound.
        For i = 0 To intRows - 1
            arrRow = arrLines(i).Split(CChar(";"))
            For ii = 0 To intColumns
                arrSchemes(i, ii) = arrRow(ii)
            Next
        Next
        objReader.Close()

        'find Scheme in file and change part and assemply no.
        For i = 0 To intRows - 1
            'remove trimchar for non default utf-8
            If i > 0 Then
                ' Before comparing, every row after the first loses its first character. The
                ' change is kept in arrSchemes, so writeFile saves it too.
                arrSchemes(i, 0) = arrSchemes(i, 0).Remove(0, 1)
            End If
            ' Only the first row whose name equals the selected scheme is updated. Without a
            ' match, arrSchemes keeps the file's values.
            If arrSchemes(i, 0) = cboSchemes.SelectedItem Then
                arrSchemes(i, 4) = CType(iPart, String)
                arrSchemes(i, 6) = CType(iAssy, String)
                Exit For
            End If
        Next
    End Sub

    Private Sub writeFile(ByVal varFileName As String)
        ' Append is False, so the whole scheme file is rewritten from arrSchemes.
        Dim objWriter As New IO.StreamWriter(varFileName, False)
        Dim strLine As String()
        Dim intRows As Long = arrSchemes.GetUpperBound(0)
        Dim intColumns As Long = arrSchemes.GetUpperBound(1)
        ReDim strLine(intRows)
        Dim i, ii As Integer
        ' Each row is joined with ';' and the trailing separator is removed, giving the layout
        ' readFile expects.
        For i = 0 To intRows - 1
            Dim oLine As String = Nothing
            For ii = 0 To intColumns
                oLine = oLine + arrSchemes(i, ii) + ";"
            Next
            oLine = oLine.Remove(oLine.Length - 1)
            ' Leading whitespace is trimmed so the row name compares correctly on the next
            ' readFile.
            oLine = oLine.TrimStart()
            objWriter.WriteLine(oLine)
        Next
        objWriter.Close()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' Opens the help page with the shell's default handler for the address.
        System.Diagnostics.Process.Start("https://www.cadtools.example")
    End Sub

    Private Sub btnEditSchemes_Click(sender As Object, e As EventArgs) Handles btnEditSchemes.Click
        Dim Dialog As DialogResult

        Dim frmEdit As frmSchemes

        frmEdit = New frmSchemes
        ' The editor receives the scheme file path through its Tag. The combo box is reloaded only
        ' when the editor closes with OK.
        frmEdit.Tag = fileNameSchemes
        Dialog = frmEdit.ShowDialog()
        If Dialog = Windows.Forms.DialogResult.OK Then
            loadSchemes(fileNameSchemes)
        End If
    End Sub

    ''' <summary>
    ''' Writes to the log only when the CreateLog setting is on. Each entry after the first is
    ''' written with a newline in front of it, so the file never ends with a line break.
    ''' </summary>
    Sub CreateLogFile(ByVal strLogText As String, ByVal strLogFile As String)

        Dim FILE_NAME As String
        Dim objWriter As StreamWriter

        If My.Settings.CreateLog = True Then

            FILE_NAME = strLogFile

            If File.Exists(FILE_NAME) = True Then

                objWriter = New StreamWriter(FILE_NAME, True)
                objWriter.Write(ControlChars.NewLine & strLogText)
                objWriter.Close()
            Else

                objWriter = New StreamWriter(FILE_NAME, False)
                objWriter.Write(strLogText)
                objWriter.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recursively collects Inventor drawings under WSpath into FindDrawingList, skipping any path
    ''' that contains "OldVersions". DWG files are kept only when Apprentice recognises them as
    ''' Inventor DWGs, while every IDW is kept. The list is appended to and never cleared here.
    ''' </summary>
    Sub FillDrawingList(ByVal WSpath As String)

        Dim oDirInfo As New DirectoryInfo(WSpath)
        Dim oFIlesDwg As FileInfo() = oDirInfo.GetFiles("*.dwg", SearchOption.AllDirectories)

        Dim oDWG As String

        For i = 0 To oFIlesDwg.Length - 1

            oDWG = oFIlesDwg(i).FullName

            If Not oDWG.Contains("OldVersions") Then
                If apprenticeServer.FileManager.IsInventorDWG(oDWG) Then
                    FindDrawingList.Add(oDWG)
                End If
            End If
        Next
        Dim oFilesIdw As FileInfo() = oDirInfo.GetFiles("*.idw", SearchOption.AllDirectories)


        Dim oIDW As String
        For i = 0 To oFilesIdw.Length - 1
            oIDW = oFilesIdw(i).FullName
            If Not oIDW.Contains("OldVersions") Then FindDrawingList.Add(oIDW)
        Next


    End Sub

    ''' <summary>
    ''' Clears each row's drawing cell, then fills it with the drawing that FindDrawingFile returns
    ''' for the row. The cell Tag keeps that path for CountDrawings and the toggle button, and the
    ''' icon shows whether it is an IDW, a DWG or neither.
    ''' </summary>
    Sub FindDeepDrawings()

        Dim ofile As String = Nothing
        Dim oFindFile As String = Nothing
        Dim oImg As Image = Nothing

        For i = 0 To DataGridView1.RowCount - 1
            DataGridView1.Rows(i).Cells(4).Value = My.Resources._Nothing.ToBitmap
            DataGridView1.Rows(i).Cells(4).Tag = Nothing

            ofile = DataGridView1.Rows(i).Cells(2).Tag
            oFindFile = FindDrawingFile(ofile, DataGridView1.Rows(i).Cells(1).Tag, True)

            If Path.GetExtension(oFindFile) = ".idw" Then
                oImg = My.Resources.InventorIDW.ToBitmap
            ElseIf Path.GetExtension(oFindFile) = ".dwg" Then
                oImg = My.Resources.InventorDwg.ToBitmap
            Else
                oImg = My.Resources._Nothing.ToBitmap
            End If
            DataGridView1.Rows(i).Cells(4).Value = oImg
            DataGridView1.Rows(i).Cells(4).Tag = oFindFile

        Next

    End Sub

    ''' <summary>
    ''' Counts drawings that belong to checked rows, plus the main drawing, and shows the total on
    ''' the checkbox label. Every row that has a drawing, checked or not, adds that drawing to
    ''' FindDrawingListCompare, which is never cleared here, so repeated calls add the same paths
    ''' again.
    ''' </summary>
    Function CountDrawings() As Integer

        ' Count Drawings .dwg or .idw 
        TotalD = 0
        For i = 0 To DataGridView1.RowCount - 1

            If DataGridView1.Rows(i).Cells(4).Tag IsNot Nothing Then
                If DataGridView1.Rows(i).Cells(0).Value = True Then TotalD += 1
                FindDrawingListCompare.Add(DataGridView1.Rows(i).Cells(4).Tag)
            End If
        Next


        ' Count the main Drawing
        If Not txtNewName.Tag = Nothing And btnMainDrawing.Tag = "1" Then TotalD += 1

        ' Label for Checkbox
        chkCopyDrawings.Text = "Copy Drawings (" & TotalD & ")"
        CountDrawings = TotalD
    End Function

    ''' <summary>
    ''' Returns the drawings from FindDrawingList that are not already tied to a grid row but
    ''' reference a checked file. It compares full paths exactly. Each drawing that is opened and
    ''' needs migrating is recorded once in NotMigratedDrawingList, whether or not it matched.
    ''' </summary>
    Public Function FindAccompDrawings() As ArrayList
        ' Find accompany Drawing Files

        Dim CheckReferencedFileList As New ArrayList
        Dim AccompDrawingFiles As New ArrayList
        Dim oDoc As Inventor.ApprenticeServerDrawingDocument
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value = True Then CheckReferencedFileList.Add(DataGridView1.Rows(i).Cells(2).Tag)
        Next

        oDoc = Nothing

        For Each lines As String In FindDrawingList

            If FindDrawingListCompare.Contains(lines) Then Continue For

            ' Non-Inventor DWGs are skipped before opening, because Apprentice is only asked to
            ' open Inventor drawings.
            If Path.GetExtension(lines) = ".dwg" AndAlso apprenticeServer.FileManager.IsInventorDWG(lines) = False Then Continue For

            oDoc = apprenticeServer.Open(lines)

            For Each oDocDes As Inventor.DocumentDescriptor In oDoc.ReferencedDocumentDescriptors

                If CheckReferencedFileList.Contains(oDocDes.ReferencedFileDescriptor.FullFileName) Then

                    AccompDrawingFiles.Add(lines)

                    Exit For
                End If
            Next
            If oDoc.NeedsMigrating = True AndAlso NotMigratedDrawingList.Contains(lines) = False Then NotMigratedDrawingList.Add(lines)
            oDoc.Close()

        Next
        Return AccompDrawingFiles
    End Function

    ''' <summary>
    ''' Shows the stored thumbnail and description of the file in the preview area. The picture goes
    ''' through a fixed temporary WMF file and is loaded from an in-memory copy of its bytes, so the
    ''' temporary file is not held open and the next call can overwrite it.
    ''' </summary>
    Public Sub ShowThumbnail(ByVal fullFilename As String)
        Dim oPartDoc As Inventor.ApprenticeServerDocument
        Dim oPicDisp As Inventor.IPictureDisp
        Dim oPropPartNr As Inventor.PropertySet
        Dim oDescription As String
        Dim FileName As String

        oPartDoc = apprenticeServer.Open(fullFilename) ' path

        oPicDisp = oPartDoc.PropertySets("{F29F85E0-4FF9-1068-AB91-08002B27B3D9}").ItemByPropId(17).Value ' if an thumbnail is saved the value of it will be saved with Apprentice
        FileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\PartThumbnail.wmf"
        OleSavePictureFile(oPicDisp, FileName)
        picPreview.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(FileName)), True)

        oPropPartNr = oPartDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}")

        oDescription = oPropPartNr.ItemByPropId(Inventor.PropertiesForDesignTrackingPropertiesEnum.kDescriptionDesignTrackingProperties).Value

        ' With Option Strict Off, an empty description also equals Nothing, so it gets the
        ' placeholder too.
        If oDescription = Nothing Then
            lblDescription.Text = "<Description>"
        Else
            lblDescription.Text = oDescription
        End If

    End Sub

    ''' <summary>
    ''' Switches assembly numbering on or off. The state is kept as "0" or "1" in the button Tag and
    ''' in My.Settings.AssemblyTag, and nothing happens while no scheme is selected.
    ''' </summary>
    Private Sub btnAssembly_Click(sender As Object, e As EventArgs) Handles btnAssembly.Click

        If Me.cboSchemes.SelectedItem = Nothing Then Exit Sub

        If Me.btnAssembly.Tag = "0" Then
            btnAssembly.Image = My.Resources.InventorAssembly16.ToBitmap
            btnAssembly.Tag = "1"
            My.Settings.AssemblyTag = "1"

            SetSchemeTextboxes()
        Else
            btnAssembly.Image = My.Resources.InventorAssemblyEnabled16.ToBitmap
            ' Turning the option off clears the assembly scheme fields and resets the counter
            ' field to "0".
            txtScheme1a.Text = ""
            txtScheme2a.Text = ""
            txtScheme3a.Text = ""
            txtScheme4a.Text = ""
            txtScheme5a.Text = "0"
            btnAssembly.Tag = "0"
            My.Settings.AssemblyTag = "0"

        End If

    End Sub

    ''' <summary>
    ''' A multi-cell selection only shows its size on the Rename button. A single cell loads that
    ''' row's preview and shows the drawing toggle when the row has a drawing. Errors are swallowed,
    ''' so an empty grid or a missing thumbnail leaves the preview as it was.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged

        If DataGridView1.SelectedCells.Count > 1 Then

            btnRename.Text = "Rename (" & DataGridView1.SelectedCells.Count & ")"
        Else
            btnRename.Text = "Rename"

            Try
                ShowThumbnail(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Tag)
                If DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Tag = Nothing Then
                    btnToggle.Visible = False
                    btnToggle.Tag = Nothing
                Else
                    btnToggle.Visible = True
                    btnToggle.Tag = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Tag
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Commits the edit as soon as a cell becomes dirty, so a checkbox click takes effect at once
    ''' and CountDrawings sees the new value.
    ''' </summary>
    Public Sub dataGridView1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        Dim checkHeader As Boolean = True

        Dim i As Integer = Me.DataGridView1.CurrentRow.Index


        If Me.DataGridView1.IsCurrentCellDirty Then

            Select Case Me.DataGridView1.CurrentCell.ColumnIndex
                ' The header checkbox ends up ticked only if every row's checkbox, including the
                ' edited one, shows as checked.
                Case 0
                    ChangeRowState(i, False)

                    For Each row As DataGridViewRow In Me.DataGridView1.Rows

                        If Not Convert.ToBoolean(row.Cells(0).EditedFormattedValue) Then
                            checkHeader = False
                            Exit For
                        End If
                    Next

                Case 3
                    ' Yellow marks a name the user typed by hand. The header box keeps its state.
                    Me.DataGridView1.CurrentCell.Style.BackColor = Color.Yellow
                    checkHeader = checkboxheader.Checked

            End Select
            ' This runs after the Select Case, so the yellow marking and the row-state change are
            ' applied before the commit.
            Me.DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)

            CountDrawings()
            checkboxheader.Checked = checkHeader
        End If

    End Sub


End Class
