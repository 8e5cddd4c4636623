' Builds and drives a copy grid for an Inventor design, using Apprentice to read the main
' assembly's referenced files. FillList adds one grid row per referenced non-library file. Each
' row keeps an icon, a type code, the size, the source path, the drawing path and the occurrence
' count in cell tags. FindDoubleDocs and TargetFiles then fill in unique new names and target
' folders (column 6), which findTarget works out. CopyFiles reads those columns to copy the main
' assembly and every checked row, then repoints the copied assembly's references to the copies and
' to the library files, and saves it. Each step relies on the columns filled by the one before.
Option Explicit On

Imports System.IO
Imports Inventor
Imports System.Runtime.InteropServices.Marshal

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears both lists and walks every document the given assembly references. Library files only
    ''' go into AllLibraryList. Every other file that exists and opens gets classified and added as
    ''' a grid row. Afterwards, rows named in the ignore list are unchecked.
    ''' </summary>
    Public Sub FillList(oADoc As ApprenticeServerDocument)
        AllPartsList.Clear()
        AllLibraryList.Clear()
        ' These variables are declared outside the loop, so an icon or type code stays set from an
        ' earlier file unless this file's branch assigns it again.
        Dim sPartPic As Image = Nothing    'image for Part or Sheet Metal
        Dim sDrawingPic As Image = Nothing    'image for Drawing
        Dim sDocumentType As String = Nothing
        Dim sDrawingFile As String = Nothing
        For Each oDoc As ApprenticeServerDocument In oADoc.AllReferencedDocuments()
            Dim oFileName As String = oDoc.FullFileName
            ' Library files get no grid row. CopyFiles later uses AllLibraryList to relink
            ' references back to them by file name.
            If isLibraryFile(oFileName) Then
                If Not AllLibraryList.Contains(oFileName) Then AllLibraryList.Add(oFileName)
            Else
                ' Names starting with "**" still get a row below if such a file exists, but they
                ' are kept out of AllPartsList.
                If Not AllPartsList.Contains(oFileName) And Not oFileName.StartsWith("**") Then AllPartsList.Add(oFileName)
                If System.IO.File.Exists(oFileName) Then
                    Dim oAsmDoc As ApprenticeServerDocument
                    Try
                        ' The file is opened a second time on its own, so its component definition
                        ' and properties can be read apart from the assembly's copy.
                        oAsmDoc = apprenticeServer.Open(oFileName)
                    Catch ex As Exception
                        Continue For ' ignore this file if it does not open
                    End Try
                    ' The document sub-type from the design tracking property set is used below to
                    ' tell sheet metal from plain parts, and weldments from plain assemblies.
                    Dim oProp As Inventor.Property = oAsmDoc.PropertySets("Design Tracking Properties").ItemByPropId(Inventor.PropertiesForDesignTrackingPropertiesEnum.kDocumentSubTypeDesignTrackingProperties)
                    ' Defaults to 1 when the main assembly cannot count the occurrences, for
                    ' example when the file is not placed directly as a component.
                    Dim lOccurrences As Integer = 1
                    Try
                        ' Get the number of occurrences of the file from the main assembly.
                        lOccurrences = oADoc.ComponentDefinition.Occurrences.AllReferencedOccurrences(oAsmDoc).Count
                    Catch ex As Exception
                        'ignore if missing
                    End Try
                    Select Case System.IO.Path.GetExtension(oFileName)
                        Case ".ipt"
                            Dim oPartCompDef As PartComponentDefinition
                            oPartCompDef = oAsmDoc.ComponentDefinition
                            ' When the sub-type equals this fixed identifier, the part gets the
                            ' sheet-metal icon. A trailing "1" in a type code marks an iPart or
                            ' iAssembly member, and TargetFiles checks for that suffix.
                            If oProp.Value = "{9C464203-9BAE-11D3-8BAD-0060B0CE6BB4}" Then
                                sPartPic = My.Resources.InventorSheetMetal16.ToBitmap()
                                If oPartCompDef.IsiPartMember Then
                                    sDocumentType = "sheetmetal1"
                                Else
                                    sDocumentType = "sheetmetal"
                                End If
                            Else
                                If oPartCompDef.IsiPartMember Then
                                    sPartPic = My.Resources.InventorPart16.ToBitmap()
                                    sDocumentType = "part1"
                                Else
                                    'assume iPart factory
                                    If oPartCompDef.IsiPartFactory Then
                                        sPartPic = My.Resources.iPartFactory.ToBitmap()
                                        sDocumentType = "ipart"
                                    Else
                                        'check for Content Center
                                        If isCustomPart(oAsmDoc) Then
                                            sPartPic = My.Resources.ContentCenter16.ToBitmap()
                                            sDocumentType = "ccpart"
                                        Else
                                            sPartPic = My.Resources.InventorPart16.ToBitmap()
                                            sDocumentType = "part"
                                        End If
                                    End If
                                End If
                            End If
                        ' Set a reference to the assembly component definition.
                        Case ".iam"
                            Dim oAsmCompDef As AssemblyComponentDefinition
                            oAsmCompDef = oAsmDoc.ComponentDefinition
                            ' Assemblies whose sub-type matches this identifier are treated as
                            ' weldments. The same trailing "1" convention marks iAssembly members.
                            If oProp.Value = "{28EC8354-9024-440F-A8A2-0E0E55D635B0}" Then
                                sPartPic = My.Resources.InventorWeldment16.ToBitmap()
                                If oAsmCompDef.IsiAssemblyMember Then
                                    sDocumentType = "weldment1"
                                Else
                                    sDocumentType = "weldment"
                                End If
                            Else
                                If oAsmCompDef.IsiAssemblyMember Then
                                    sPartPic = My.Resources.InventorAssembly16.ToBitmap()
                                    sDocumentType = "assembly1"
                                Else
                                    If oAsmCompDef.IsiAssemblyFactory Then
                                        sPartPic = My.Resources.iAssyFactory.ToBitmap()
                                        ' CopyFiles looks for the "iassembly" code to collect
                                        ' copied iAssembly factories into iAssemblyList.
                                        sDocumentType = "iassembly"
                                    Else
                                        sPartPic = My.Resources.InventorAssembly16.ToBitmap()
                                        sDocumentType = "assembly"
                                    End If
                                End If
                            End If
                    End Select
                    ' The drawing's extension only picks the icon. Any result other than .idw or
                    ' .dwg, including no drawing, shows the empty placeholder image.
                    sDrawingFile = FindDrawingFile(oFileName, sDocumentType, False)
                    If (Path.GetExtension(sDrawingFile) = ".idw") Then
                        sDrawingPic = My.Resources.InventorIDW.ToBitmap()
                    ElseIf (Path.GetExtension(sDrawingFile) = ".dwg") Then
                        sDrawingPic = My.Resources.InventorDwg.ToBitmap()
                    Else
                        sDrawingPic = My.Resources._Nothing.ToBitmap()
                    End If
                    ' The opened document is closed before its row is added, so only plain values
                    ' and paths are kept in the grid.
                    oAsmDoc.Close()
                    Dim ofileinfo As System.IO.FileInfo = New System.IO.FileInfo(oFileName)
                    oFileName = Path.GetFileName(oFileName)
                    ' Columns are, in order: the copy checkbox, the type icon, the original file
                    ' name, the editable new name (first set to the name without extension), the
                    ' drawing icon and the occurrence count.
                    DataGridView1.Rows.Add(True, sPartPic, oFileName, Path.GetFileNameWithoutExtension(oFileName), sDrawingPic, lOccurrences)
                    ' The size is kept in megabytes as a Double, e.g. 3,145,728 bytes / 1,048,576
                    ' = 3.0.
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Tag = ofileinfo.Length / (1024 * 1024)
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Tag = sDocumentType
                    ' The full source path goes in the name cell's tag. TargetFiles, CopyFiles and
                    ' the ignore-list match all read it from here.
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Tag = oDoc.FullFileName
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Tag = sDrawingFile
                    ' The current occurrence count is saved in the tag, so the first value stays
                    ' available even if the cell is edited later.
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Tag = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value

                    ' make custom content center parts not renamable
                    If sDocumentType = "ccpart" And My.Settings.CustomCCparts Then
                        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).ReadOnly = True
                        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Style.ForeColor = Color.Gray
                    End If
                End If
            End If
        Next

        ' Stays True only if no ignore-list line matches a row. It then sets the header checkbox.
        Dim bAllChecked As Boolean = True
        If DataGridView1.RowCount > 0 Then
            If File.Exists(ignoreList) Then
                Dim objReader As New System.IO.StreamReader(ignoreList)
                ' Each line of the ignore list is compared, as a whole, with the full source path
                ' in each row's tag. Only the first matching row is unchecked and restyled through
                ' ChangeRowState.
                Do While objReader.Peek() <> -1
                    Dim po As String = objReader.ReadLine()
                    For i = 0 To DataGridView1.RowCount - 1
                        If DataGridView1.Rows(i).Cells(2).Tag = po Then
                            ChangeRowState(i, True)
                            DataGridView1.Rows(i).Cells(0).Value = False
                            bAllChecked = False
                            Exit For
                        End If
                    Next
                Loop
                objReader.Close()
            End If

            checkboxheader.Checked = bAllChecked
            TSProgressBar1.Minimum = 0
            TSProgressBar1.Step = 1
            DataGridView1.RowsDefaultCellStyle.BackColor = Nothing
            DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
        End If

        ' Both numbers are the row count, so right after loading it reads e.g. "12/12 Files".
        TSFileStatusExport.Text = DataGridView1.RowCount & "/" & DataGridView1.RowCount & " Files"


    End Sub

    ''' <summary>
    ''' For each checked row, later rows whose new name plus original extension equals this row's
    ''' original file name get numbered suffixes. Example: row 0 is "bolt.ipt", and rows 2 and 5
    ''' have new name "bolt" and a .ipt source, so they become "bolt-1" and "bolt-2". The later rows
    ''' are renamed whether or not they are checked.
    ''' </summary>
    Public Sub FindDoubleDocs()
        Dim i As Integer
        Dim j As Integer
        Dim docName As String
        Dim docNameExt As String
        Dim iCounter As Integer
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value <> False Then
                docNameExt = DataGridView1.Rows(i).Cells(2).Value 'whole file name with extension
                j = i + 1
                iCounter = 1
                While j <= DataGridView1.RowCount - 1
                    docName = DataGridView1.Rows(j).Cells(3).Value 'original file name no extension
                    ' The extension comes from the later row's original name, so "bolt.ipt" and
                    ' "bolt.iam" never count as duplicates.
                    If docName & System.IO.Path.GetExtension(DataGridView1.Rows(j).Cells(2).Value) = docNameExt Then 'if file name and extension match
                        DataGridView1.Rows(j).Cells(3).Value = docName & "-" & iCounter.ToString
                        iCounter += 1
                    End If
                    j += 1
                End While
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills column 6 of each checked row with the target folder from findTarget. Rows whose type
    ''' code ends in "1" (iPart or iAssembly members) go through iPartFolderNames instead, but only
    ''' while the undo button is enabled.
    ''' </summary>
    Public Sub TargetFiles() 'determines the target paths from the source names
        Dim sOld As String = Nothing
        Dim sNew As String = Nothing
        ' The text fields are only passed on as the find and replace values when one of the two
        ' radio buttons is checked. Otherwise both stay Nothing and the mode stays 3.
        Dim iFindReplaceType As Integer = 3 'if radio button find and replace is selected (1 = Find and Replace All) (2 = Find and Replace Word) (3 = any other case show only subfolder)
        If rbnPrefixSuffix.Checked Then
            sOld = txtFindText.Text
            sNew = txtReplaceText.Text
            iFindReplaceType = 1
        End If
        If rbnFindReplace.Checked Then
            sOld = txtFindText.Text
            sNew = txtReplaceText.Text
            iFindReplaceType = 2
        End If
        Dim sFile As String = System.IO.Path.Combine(txtDirectoryPath.Text, txtNewName.Text & ".iam")

        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value <> False Then
                Try
                    ' The source path comes from the name cell's tag set in FillList. Any
                    ' exception leaves this row's column 6 as it was.
                    sFile = findTarget(DataGridView1.Rows(i).Cells(2).Tag)
                    If DataGridView1.Rows(i).Cells(1).Tag.ToString.EndsWith("1") And btnUndo.Enabled Then
                        DataGridView1.Rows(i).Cells(6).Value = iPartFolderNames(sFile, sOld, sNew, iFindReplaceType) 'file path
                    Else
                        DataGridView1.Rows(i).Cells(6).Value = sFile 'file path
                    End If
                Catch ex As Exception
                    ' do nothing i just added so it don't crash
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the target folder for one source file. With KeepFolders off, it is the chosen
    ''' directory. With KeepFolders on, it rebuilds the source's folder below the chosen directory:
    ''' relative to the matching workgroup, or else to the workspace. The "Source Path" placeholder
    ''' becomes the main assembly's folder, or a subfolder named after the new name.
    ''' </summary>
    Public Function findTarget(oSource As String) As String
        Dim targetFile As String = txtDirectoryPath.Text & "\" & txtNewName.Text & ".iam"
        ' One is added to also cut the separator after the workspace. "D:\WS" is 5 characters, so
        ' the cut is 6 and "D:\WS\Sub\a.ipt" becomes "Sub\a.ipt". It is cut only from sources inside
        ' the workspace.
        Dim workspaceLength As Integer = WorkSpacePath.Length
        If Not WorkSpacePath.EndsWith("\") Then
            workspaceLength = workspaceLength + 1
        End If

        'Shared folder only configured for source path currently
        Dim sharedFolderLength As Integer
        ' sharedFolderLength is how many more backslash-separated segments the target directory
        ' has than the workspace. Example: "D:\WS" has 2 and "D:\WS\A\B" has 4, which gives 2.
        ' That many leading folders are stripped from the relative path further down.
        If bSourcePath Then
            Try
                Dim sharedArray() As String = WorkSpacePath.Split("\")
                sharedFolderLength = txtDirectoryPath.Text.Split("\").Length - sharedArray.Length
            Catch ex As Exception

            End Try
        End If

        Dim sTargetSub As String = Nothing
        Dim sWorkgroupName As String = Nothing

        If My.Settings.KeepFolders Then
            ' With the placeholder, each file keeps its own source folder.
            If txtDirectoryPath.Text = "Source Path" Then
                targetFile = System.IO.Path.GetDirectoryName(oSource)
            Else
                Dim sourceFound As Boolean = False
                If workgroupList.Count > 0 Then
                    Dim sWorkgroupPath As String = Nothing
                    For ig = 0 To workgroupList.Count - 1
                        Dim localPath As Boolean = False '.\ logical
                        sWorkgroupName = Nothing
                        ' For a relative entry like ".\Lib" with project file "C:\Proj\p.ipj", the
                        ' path becomes "C:\Proj\Lib" and the name becomes "Lib". A source
                        ' "C:\Proj\Lib\x\a.ipt" then maps to "Workgroups\Lib\x\a.ipt". An entry
                        ' already under ".\Workgroups\" keeps its own "Workgroups\..." name, so
                        ' the prefix is not added twice.
                        If workgroupList(ig).wgPath.StartsWith(".\") Then
                            sWorkgroupPath = workgroupList(ig).wgPath
                            sWorkgroupPath = (sWorkgroupPath).Remove(0, 1) '-> \Sub\Projects
                            If sWorkgroupPath.StartsWith("\Workgroups\") Then
                                localPath = True
                                sWorkgroupName = sWorkgroupPath.Remove(0, 1) '->Workgroups\Sub\Projects
                            Else
                                localPath = False
                                sWorkgroupName = sWorkgroupPath.Remove(0, 1) '->Sub\Projects
                            End If
                            sWorkgroupPath = System.IO.Path.GetDirectoryName(ProjectFile) & sWorkgroupPath '-> Parent\Sub\Projects
                        Else
                            ' Absolute workgroup entries use their configured name and always get
                            ' the "Workgroups\" prefix below.
                            sWorkgroupPath = workgroupList(ig).wgPath
                            sWorkgroupName = workgroupList(ig).wgName
                        End If

                        ' The first workgroup whose path starts the source wins, so the order of
                        ' workgroupList decides overlapping entries.
                        If oSource.StartsWith(sWorkgroupPath) Then
                            If sWorkgroupPath.EndsWith("\") Then
                                sTargetSub = oSource.Remove(0, sWorkgroupPath.Length)
                            Else
                                ' Removing one extra character also drops the separator between
                                ' the workgroup path and the rest.
                                sTargetSub = oSource.Remove(0, sWorkgroupPath.Length + 1)
                            End If
                            If localPath Then
                                sTargetSub = sWorkgroupName & "\" & sTargetSub
                            Else
                                sTargetSub = "Workgroups\" & sWorkgroupName & "\" & sTargetSub
                            End If
                            sourceFound = True
                            Exit For
                        End If
                    Next
                    ' Sources in no workgroup fall back to the workspace-relative path, or to the
                    ' bare file name when no workspace is set or the source lies outside it. They
                    ' go under SubFolder if one is set.
                    If Not sourceFound Then
                        If WorkSpacePath = "" OrElse Not oSource.StartsWith(WorkSpacePath) Then
                            sTargetSub = System.IO.Path.GetFileName(oSource)
                        Else
                            sTargetSub = oSource.Remove(0, workspaceLength)
                        End If
                        If Not SubFolder = vbNullString Then
                            sTargetSub = System.IO.Path.Combine(SubFolder, sTargetSub)
                        End If
                    End If
                Else
                    If WorkSpacePath = "" OrElse Not oSource.StartsWith(WorkSpacePath) Then
                        sTargetSub = System.IO.Path.GetFileName(oSource)
                    Else
                        sTargetSub = oSource.Remove(0, workspaceLength)
                    End If
                    If Not SubFolder = vbNullString Then
                        sTargetSub = System.IO.Path.Combine(SubFolder, sTargetSub)
                    End If
                End If

                ' Only paths that still hold a folder part are rebuilt under the target directory.
                ' A bare file name puts the file straight in the target directory.
                If sTargetSub.Split("\").Length > 1 Then
                    If bSourcePath Then
                        ' Each pass drops the first folder of the relative path. When no backslash
                        ' is left, IndexOf gives -1 and Remove(0, 0) leaves the string as it is.
                        For i = 1 To sharedFolderLength
                            Dim index As Integer = sTargetSub.IndexOf("\")
                            sTargetSub = (sTargetSub).Remove(0, index + 1)
                        Next
                    End If
                    targetFile = txtDirectoryPath.Text & "\" & sTargetSub
                    ' Combining the directory with the relative file path and then taking its
                    ' directory leaves just the folder, e.g. "D:\Out\Sub\a.ipt" becomes
                    ' "D:\Out\Sub".
                    targetFile = System.IO.Path.GetDirectoryName(targetFile)
                Else
                    targetFile = txtDirectoryPath.Text
                End If
            End If

        Else
            targetFile = txtDirectoryPath.Text
        End If

        ' Only reachable through the KeepFolders-off branch, because the KeepFolders branch
        ' replaces the placeholder with the source folder.
        If targetFile = "Source Path" Then
            If My.Settings.SubfolderSource Then
                targetFile = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text)
            Else
                targetFile = Path.GetDirectoryName(oAssyFile)
            End If
        End If

        Return targetFile

    End Function

    ''' <summary>
    ''' Reads the "IsCustomPart" value from the sixth property set, but only if that set's display
    ''' name is "ContentCenter". Any other name, any value other than "1", or any exception gives
    ''' False, because the function's default result is False.
    ''' </summary>
    Public Function isCustomPart(oApprenticeServerDoc As ApprenticeServerDocument) As Boolean
        Dim oProperty As Inventor.Property
        Dim oPropertySet As Inventor.PropertySet = Nothing

        Try
            oPropertySet = oApprenticeServerDoc.PropertySets.Item(6)
            If oPropertySet.DisplayName = "ContentCenter" Then
                oProperty = oPropertySet.Item("IsCustomPart")
                If oProperty.Value = "1" Then
                    isCustomPart = True
                Else
                    isCustomPart = False
                End If
            End If
        Catch ex As Exception
            isCustomPart = False
        End Try

        Return isCustomPart
    End Function

    ''' <summary>
    ''' Queues the main assembly and every checked row's matching referenced document in one
    ''' Apprentice FileSaveAs batch, then runs ExecuteSaveCopyAs. Message boxes show each target on
    ''' the way.
    ''' </summary>
    Public Function CopyFilesTest(ByVal oADoc As ApprenticeServerDocument)
        Dim FileSaveAs As Inventor.FileSaveAs
        FileSaveAs = apprenticeServer.FileSaveAs
        Dim rSource As String
        Dim rTarget As String = txtDirectoryPath.Text & "\" & txtNewName.Text & ".iam"

        If My.Settings.KeepFolders Then
            rSource = txtDirectoryPath.Text
            If Not SubFolder = vbNullString Then
                rSource = Path.Combine(txtDirectoryPath.Text, SubFolder)
            End If
            If Not System.IO.Directory.Exists(rSource) Then System.IO.Directory.CreateDirectory(rSource)
            ' rSource is already a rooted path, so Path.Combine drops the first argument. The
            ' assembly then goes into "TEST PROJECT" under rSource.
            rTarget = Path.Combine(txtDirectoryPath.Text, rSource, "TEST PROJECT\" & txtNewName.Text & ".iam")
        End If

        MsgBox(oADoc.FullFileName & vbNewLine & rTarget)
        FileSaveAs.AddFileToSave(oADoc, rTarget)

        Dim sTarget As String 'target file
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value <> False Then
                sTarget = Nothing
                For Each oDoc As ApprenticeServerDocument In oADoc.AllReferencedDocuments
                    ' Rows are matched to referenced documents by bare file name only. A row's
                    ' target is its column 6 folder plus its new name and the source extension.
                    If Path.GetFileName(oDoc.FullFileName) = DataGridView1.Rows(i).Cells(2).Value Then
                        sTarget = Path.Combine(DataGridView1.Rows(i).Cells(6).Value, DataGridView1.Rows(i).Cells(3).Value & System.IO.Path.GetExtension(DataGridView1.Rows(i).Cells(2).Tag)) 'file path + file name with extension
                        DataGridView1.Rows(i).Cells(3).Tag = sTarget 'save copied file path + new name with extension to newname cell(3) as tag

                        MsgBox(sTarget)
                        FileSaveAs.AddFileToSave(oDoc, sTarget)
                    End If
                Next

            End If
        Next

        MsgBox("ok1")

        FileSaveAs.ExecuteSaveCopyAs()

        MsgBox("ok2")


    End Function

    ''' <summary>
    ''' Copies the main assembly to its new name and copies every checked row to its column 6 folder
    ''' under its new name. It then relinks the copied assembly's references to those copies and to
    ''' the library files, and saves it. Returns how many file copies succeeded, main assembly
    ''' included. TotalCopiedFiles and AllCopiedList also grow with each copy.
    ''' </summary>
    Public Function CopyFiles(ByVal oADoc As ApprenticeServerDocument, ByVal bChangeLibraries As Boolean) As Integer 'the main copy function
        Dim sCopied As Integer = 0 'files successfully copied

        AllAssyList.Clear()
        iAssemblyList.Clear()
        Dim sTargetFolder As String = Nothing  'target folder
        Dim rTarget As String = txtDirectoryPath.Text & "\" & txtNewName.Text & ".iam" 'target iam file (default)
        ' With KeepFolders, the assembly goes into the directory or its SubFolder, which is
        ' created first. rSource is rooted, so Path.Combine keeps only rSource and the new name.
        If My.Settings.KeepFolders Then
            Dim rSource As String = txtDirectoryPath.Text
            If Not SubFolder = vbNullString Then
                rSource = Path.Combine(txtDirectoryPath.Text, SubFolder)
            End If
            If Not System.IO.Directory.Exists(rSource) Then System.IO.Directory.CreateDirectory(rSource)
            rTarget = Path.Combine(txtDirectoryPath.Text, rSource, txtNewName.Text)
            rTarget = rTarget & ".iam"
        End If

        ' An existing target is overwritten. Otherwise the copy is made without overwrite.
        ' Failures are only logged, and the steps below still run on rTarget.
        If System.IO.File.Exists(rTarget) Then
            Try
                System.IO.File.Copy(oADoc.FullFileName, rTarget, True)
                TotalCopiedFiles += 1
                sCopied += 1 'FILE COPIED - main assembly
            Catch ex As Exception
                CreateLogFile("    92-copy main assembly failed:  " & oADoc.FullFileName, LogFile)
            End Try
        Else
            Try
                System.IO.File.Copy(oADoc.FullFileName, rTarget, False)
                TotalCopiedFiles += 1
                sCopied += 1 'FILE COPIED - main assembly
            Catch ex As Exception
                CreateLogFile("    93-copy main assembly failed:  " & oADoc.FullFileName, LogFile)
            End Try
        End If

        If (IsFileReadOnly(rTarget) = True) Then
            Try
                SetFileReadAccess(rTarget, False)
            Catch ex As Exception
                CreateLogFile("    95-set read access main assembly failed:  " & oADoc.FullFileName, LogFile)
            End Try
        End If

        ' Each entry is stored as "copied full path;original file name".
        AllCopiedList.Add(rTarget & ";" & System.IO.Path.GetFileName(oADoc.FullFileName)) ' add copied full file path name & original file name to array

        Try
            ' The source assembly is closed before its copy is opened, so relinking and saving act
            ' only on the copy.
            oADoc.Close()
            oADoc = Nothing
        Catch ex As Exception
            CreateLogFile("    97-close main assembly failed:  " & oADoc.FullFileName, LogFile)
        End Try

        Dim asyDoc As ApprenticeServerDocument = Nothing

        Try
            ' If the copy cannot be opened, asyDoc stays Nothing. Files are still copied, but no
            ' relinking or saving happens.
            asyDoc = apprenticeServer.Open(rTarget)
            Dim oAsmCompDef As AssemblyComponentDefinition
            oAsmCompDef = asyDoc.ComponentDefinition
            If oAsmCompDef.IsiAssemblyFactory Then iAssemblyList.Add(rTarget)
        Catch ex As Exception
            CreateLogFile("    100-open new copied main assembly failed:  " & rTarget, LogFile)
        End Try

        rTarget = Nothing
        Dim sSource As String = Nothing 'source file
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value <> False Then
                sSource = DataGridView1.Rows(i).Cells(2).Tag    'original full path and file name with extension
                Try
                    ' Column 6 comes from TargetFiles. The trailing backslash makes the last split
                    ' element empty. "D:\Out\Sub\" splits into "D:", "Out", "Sub" and "", so the
                    ' loop creates "D:\Out" and then "D:\Out\Sub".
                    sTargetFolder = DataGridView1.Rows(i).Cells(6).Value & "\"  'source target subfolder location   

                    Dim pathParts() As String = sTargetFolder.Split("\")
                    If pathParts.Length > 1 Then
                        Dim sPathIteration As String = pathParts(0)
                        For j = 1 To pathParts.Length - 2
                            sPathIteration = sPathIteration & "\" & pathParts(j)
                            If Not System.IO.Directory.Exists(sPathIteration) Then
                                Try
                                    System.IO.Directory.CreateDirectory(sPathIteration)  'create subfolder where component will be copied to
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    End If

                    ' The new file name comes from column 3 with the source extension. The full
                    ' copy path is kept in that cell's tag for later steps.
                    rTarget = sTargetFolder & DataGridView1.Rows(i).Cells(3).Value & System.IO.Path.GetExtension(sSource) 'target full path and file name with extension
                    DataGridView1.Rows(i).Cells(3).Tag = rTarget 'save copied file path + new name with extension to newname cell(3) as tag
                    If System.IO.File.Exists(rTarget) Then
                        Try
                            System.IO.File.Copy(sSource, rTarget, True)
                            TotalCopiedFiles += 1
                            sCopied += 1 'FILE COPIED 
                        Catch ex As Exception
                            CreateLogFile("    101-copy failed:  " & rTarget, LogFile)
                        End Try
                    Else
                        Try
                            System.IO.File.Copy(sSource, rTarget, False)
                            TotalCopiedFiles += 1
                            sCopied += 1 'FILE COPIED
                        Catch ex As Exception
                            CreateLogFile("    102-copy failed:  " & rTarget, LogFile)
                        End Try
                    End If

                    Try
                        If (IsFileReadOnly(rTarget) = True) Then
                            SetFileReadAccess(rTarget, False)
                        End If
                    Catch ex As Exception
                        CreateLogFile("    105-set read access failed:  " & rTarget, LogFile)
                    End Try

                    AllCopiedList.Add(rTarget & ";" & System.IO.Path.GetFileName(sSource)) 'add copied full file path name & original file name to array

                    TSProgressBar1.PerformStep()
                Catch ex As Exception
                    CreateLogFile("    103-copy failed:  " & rTarget, LogFile)
                    Continue For 'should let us skip this file
                    'if file not copied then forget about and continue without changes
                End Try
                ' Copied assemblies are kept in AllAssyList, and copied iAssembly factories in
                ' iAssemblyList, without duplicates.
                If Path.GetExtension(sSource) = ".iam" Then
                    If Not AllAssyList.Contains(rTarget) Then AllAssyList.Add(rTarget)
                End If
                If DataGridView1.Rows(i).Cells(1).Tag = "iassembly" Then
                    If Not iAssemblyList.Contains(rTarget) Then iAssemblyList.Add(rTarget)
                End If


                ' Matches the exact source path and stops at the first hit. Without the copied
                ' main assembly there is nothing to relink.
                If asyDoc Is Nothing Then Continue For
                ' Looks through the copied main assembly's referenced descriptors for the exact
                ' original source path and repoints it to this row's copy.
                For Each doc As DocumentDescriptor In asyDoc.ReferencedDocumentDescriptors
                    Try
                        If doc.ReferencedFileDescriptor.FullFileName = sSource Then
                            doc.ReferencedFileDescriptor.ReplaceReference(rTarget)
                            Exit For
                        End If
                    Catch ex As Exception
                        CreateLogFile("    110-reference failure:  " & rTarget, LogFile)
                    End Try
                Next
            End If
        Next


        If asyDoc Is Nothing Then Return sCopied

        ' Every descriptor whose file name matches a library file is pointed back to the full
        ' library path, matching by name only. Then the assembly is saved in place, so both relink
        ' passes are written to disk.
        For Each doc As DocumentDescriptor In asyDoc.ReferencedDocumentDescriptors
            For Each str As String In AllLibraryList
                Try
                    If Path.GetFileName(doc.ReferencedFileDescriptor.FullFileName) = Path.GetFileName(str) Then
                        doc.ReferencedFileDescriptor.ReplaceReference(str)
                        Exit For
                    End If
                Catch ex As Exception
                    CreateLogFile("    111-reference failure:  " & str, LogFile)
                End Try
            Next
        Next

        Try
            ' The copied assembly is queued under its own path, so ExecuteSave writes the changed
            ' references into it rather than making a new copy.
            apprenticeServer.FileSaveAs.AddFileToSave(asyDoc, asyDoc.FullFileName)
            apprenticeServer.FileSaveAs.ExecuteSave()
        Catch ex As Exception
            CreateLogFile("    115-save references failed", LogFile)
        End Try

        asyDoc.Close()
        asyDoc = Nothing

        Return sCopied

    End Function

End Class
