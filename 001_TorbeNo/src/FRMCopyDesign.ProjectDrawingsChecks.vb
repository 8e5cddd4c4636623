' Copies a design's drawings, builds its new project file and checks the copy settings in
' DataGridView1, where column 0 is the copy tick, column 2 the source file name, column 3 the new
' name and column 6 the target folder. CopyAccompDrawings takes the pairs in oDrawingListCompare,
' copies each drawing into its target folder, points its references at the renamed files from the
' grid and saves it through the Apprentice server. CopyProjectFile creates the .ipj and then
' passes it to ProjectLibraries, which writes the entries in oContenCenterLibs, so
' MakeCClibraryList has to fill that list from the source ProjectFile first for any library to
' appear. FindDrawingFile finds a design's drawing and collects drawings that need migrating into
' NotMigratedDrawingList, which GenerateNMDlist writes to disk. The other checks colour or disable
' form controls and report problems before a copy.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each column i of oDrawingListCompare, row 0 holds the source drawing path and row 1 the
    ''' new base name, and findTarget gives the folder the copy goes to. An exception while handling
    ''' one drawing skips that drawing and moves on to the next. The returned list therefore holds
    ''' only drawings that were copied, repointed and saved. A drawing that needs migrating is
    ''' copied but is neither saved nor returned.
    ''' </summary>
    Public Function CopyAccompDrawings() As List(Of String)

        Dim DrawingsFound As New List(Of String)
        Dim DrgPathName As String = Nothing
        Dim oDrgDoc As Inventor.ApprenticeServerDrawingDocument = Nothing
        Dim oDrgRefDoc As Inventor.DocumentDescriptor = Nothing

        For i = 0 To oDrawingListCompare.GetLength(1) - 1
            Try
                DrgPathName = findTarget(oDrawingListCompare(0, i)) 'newpath of original oDrawing
                ' Adding a backslash before the split leaves an empty last part, which the loop
                ' below skips. For "D:\New\Drg" the parts are "D:", "New", "Drg" and "", and the
                ' loop creates "D:\New" and then "D:\New\Drg".
                Dim pathParts() = (DrgPathName & "\").Split("\")
                If pathParts.Length > 1 Then
                    Dim strNewPath As String = pathParts(0)
                    For j = 1 To pathParts.Length - 2 'last slash doesn't hv to be created -> "-2"
                        strNewPath = strNewPath & "\" & pathParts(j)
                        If Directory.Exists(strNewPath) = False Then
                            Try
                                ' A failed folder creation is ignored here; the copy below then
                                ' throws, and the outer handler skips this drawing.
                                Directory.CreateDirectory(strNewPath)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If
                'construct original drawing path\name
                DrgPathName = DrgPathName & "\" & oDrawingListCompare(1, i) & Path.GetExtension(oDrawingListCompare(0, i))
                'copy original drawing
                If File.Exists(DrgPathName) Then
                    ' An existing target is overwritten. If that fails, for example because the
                    ' file is locked, the old file stays and is still opened and repointed below.
                    Try
                        File.Copy(oDrawingListCompare(0, i), DrgPathName, True)
                    Catch ex As Exception
                    End Try
                Else
                    ' Overwrite is off on this branch, so a file that appears after the existence
                    ' check makes the copy throw, and the drawing is skipped.
                    File.Copy(oDrawingListCompare(0, i), DrgPathName, False)
                End If
                ' The copy keeps the source's read-only attribute, so it is cleared to let the
                ' save below write to the file.
                If IsFileReadOnly(DrgPathName) Then
                    SetFileReadAccess(DrgPathName, False)
                End If
                oDrgDoc = CType(apprenticeServer.Open(DrgPathName), Inventor.ApprenticeServerDrawingDocument)
                'loop through all external references and give new path
                Dim NewDrgRefpathName As String = Nothing
                ' Each reference is matched by file name against column 2 of every grid row,
                ' ticked or not. The first matching row gives the new location, and a reference
                ' with no matching row keeps its old path. Example: "C:\Old\Bracket.ipt", with a
                ' row holding "Bracket.ipt", folder "D:\New" and new name "Bracket_B", becomes
                ' "D:\New\Bracket_B.ipt" and keeps the original extension.
                For Each oDrgRefDoc In oDrgDoc.ReferencedDocumentDescriptors
                    For j = 0 To DataGridView1.RowCount - 1
                        If System.IO.Path.GetFileName(oDrgRefDoc.ReferencedFileDescriptor.FullFileName) = DataGridView1.Rows(j).Cells(2).Value Then
                            NewDrgRefpathName = DataGridView1.Rows(j).Cells(6).Value & "\" & DataGridView1.Rows(j).Cells(3).Value & Path.GetExtension(oDrgRefDoc.ReferencedFileDescriptor.FullFileName)
                            oDrgRefDoc.ReferencedFileDescriptor.ReplaceReference(NewDrgRefpathName)
                            Exit For
                        End If
                    Next
                Next
                If oDrgDoc.NeedsMigrating = False Then
                    ' Saving to the drawing's own path writes the replaced references into the
                    ' copied file.
                    apprenticeServer.FileSaveAs.AddFileToSave(oDrgDoc, oDrgDoc.FullFileName)
                    apprenticeServer.FileSaveAs.ExecuteSave()
                    DrawingsFound.Add(DrgPathName)
                End If
                oDrgDoc.Close()
            Catch ex As Exception
            End Try
        Next

        Return DrawingsFound
    End Function


    Public Function FindDrawingInWSP() As String   'find drawingfilename in workspacepath 

        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the first referenced document with the extension ".iam" and builds the presentation's
    ''' new path from that assembly's row among the ticked grid rows. For "Frame.iam" with folder
    ''' "D:\New" and new name "Frame_B" the result is "D:\New\Frame_B.ipn". If no ticked row
    ''' matches, it returns the bare assembly file name, and with no assembly reference it returns
    ''' Nothing.
    ''' </summary>
    Function FindAssyInPresentation(oPresentationFile As String)

        Dim oDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(oPresentationFile)
        Dim assyName As String = Nothing

        Dim oRefDocs As Inventor.DocumentDescriptors
        oRefDocs = oDoc.ReferencedDocumentDescriptors
        For Each dociRef As Inventor.DocumentDescriptor In oRefDocs
            If Path.GetExtension(dociRef.FullDocumentName) = ".iam" Then
                assyName = Path.GetFileName(dociRef.FullDocumentName)
                Exit For
            End If
        Next
        oDoc.Close()

        'search corresponding iam in DatagridView1
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value = True Then
                If assyName = DataGridView1.Rows(i).Cells(2).Value Then

                    assyName = DataGridView1.Rows(i).Cells(6).Value & "\" & DataGridView1.Rows(i).Cells(3).Value & ".ipn"
                    Exit For
                End If
            End If
        Next

        Return assyName
    End Function

    ''' <summary>
    ''' Creates every folder of a relative path except its last part beneath txtDirectoryPath.Text
    ''' and returns the full path. For "Libraries\Std\Bolt.ipt" it creates
    ''' "&lt;target&gt;\Libraries" and "&lt;target&gt;\Libraries\Std" and returns
    ''' "&lt;target&gt;\Libraries\Std\Bolt.ipt". Input with no backslash creates nothing and comes
    ''' back unchanged, without the target prefix.
    ''' </summary>
    Function createFolders(strLibFolders As String)

        'create subfolder underneath selected dvlpmt folder path
        Dim LibFolders() = strLibFolders.Split("\")
        If LibFolders.Length > 1 Then
            Dim strNewPath As String = txtDirectoryPath.Text

            For j = 0 To LibFolders.Length - 2 'last slash doesn't hv to be created -> "-2"
                strNewPath = strNewPath & "\" & LibFolders(j)
                If Directory.Exists(strNewPath) = False Then
                    Try
                        Directory.CreateDirectory(strNewPath)
                    Catch ex As Exception
                    End Try
                End If
            Next
            strLibFolders = txtDirectoryPath.Text & "\" & strLibFolders
        End If
        Return strLibFolders
    End Function

    Function IsFileReadOnly(ByVal FileName As String) As Boolean
        Dim fInfo As New System.IO.FileInfo(FileName)
        Return fInfo.IsReadOnly
    End Function

    Sub SetFileReadAccess(ByVal FileName As String, ByVal SetReadOnly As Boolean)
        Dim fInfo As New System.IO.FileInfo(FileName)
        fInfo.IsReadOnly = SetReadOnly
    End Sub

    ''' <summary>
    ''' Builds "&lt;txtDirectoryPath&gt;\&lt;txtNewName&gt;.ipj" as a single-user project.
    ''' Workgroups and libraries come from the "Workgroups" and "Libraries" folders under the
    ''' target, or, when ChangeFolders is False, from libraryList and FolderPathCC.
    ''' strNewProjectFile is set before the old file is deleted, so it holds the path even when the
    ''' delete fails and the method logs and returns early.
    ''' </summary>
    Public Sub CopyProjectFile(ChangeFolders As Boolean, ChangeWorkgroups As Boolean)
        Const IPJ_EXTENSION = ".ipj"

        Dim FilePath As String = Path.Combine(txtDirectoryPath.Text, txtNewName.Text & IPJ_EXTENSION)
        strNewProjectFile = FilePath
        If File.Exists(FilePath) Then
            Try
                File.Delete(FilePath)
            Catch ex As Exception
                CreateLogFile("Create Project file failed!", LogFile)
                Exit Sub
            End Try
        End If
        ' Trimming trailing backSlash characters first lets "D:\Data\CC Files\" still give its
        ' last folder name, "CC Files". That name decides below which library folder becomes the
        ' Content Center path.
        Dim ContentCenterFolder As String = Path.GetFileName(FolderPathCC.TrimEnd(backSlash))

        Dim oProject As Inventor.DesignProject = apprenticeServer.DesignProjectManager.DesignProjects.Add(Inventor.MultiUserModeEnum.kSingleUserMode, txtNewName.Text, txtDirectoryPath.Text & "\")

        Dim NewWorkspacePath = txtDirectoryPath.Text
        ' Comparing a String with Nothing through <> treats Nothing as an empty string, so an
        ' unset or empty SubFolder both leave the workspace at the target folder itself.
        If SubFolder <> Nothing Then NewWorkspacePath = System.IO.Path.Combine(txtDirectoryPath.Text, SubFolder)

        Dim WorkgroupPath As String = txtDirectoryPath.Text & "\Workgroups"
        Dim LibraryPath As String = txtDirectoryPath.Text & "\Libraries"
        Dim NewFolderPathCC As String = txtDirectoryPath.Text & "\Libraries\" & ContentCenterFolder

        'Change the project's path location
        If Directory.Exists(NewWorkspacePath) = True Then
            ' The workspace is set only when that folder exists; otherwise the project keeps the
            ' workspace it got from DesignProjects.Add.
            oProject.WorkspacePath = NewWorkspacePath
        End If

        If ChangeWorkgroups = True Then
            If Directory.Exists(WorkgroupPath) = True Then
                Dim foundWGPath2() As String = Directory.GetDirectories(WorkgroupPath)
                For Each folderPath2 As String In foundWGPath2
                    Dim SubFolderPath As New DirectoryInfo(folderPath2)
                    ' Each subfolder of "Workgroups" becomes a workgroup named after the folder,
                    ' except a folder whose path ends in "OldVersions", such as
                    ' "Workgroups\OldVersions".
                    If Not (SubFolderPath.FullName.EndsWith("OldVersions") = True) Then
                        oProject.WorkgroupPaths.Add(SubFolderPath.Name, SubFolderPath.FullName)
                    End If
                Next
            End If
        End If

        If ChangeFolders = True Then
            If Directory.Exists(LibraryPath) = True Then
                Dim foundLIBPath() As String = Directory.GetDirectories(LibraryPath)
                For Each folderPath As String In foundLIBPath
                    Dim LibSubFolderPath As New DirectoryInfo(folderPath)

                    ' A library subfolder with the same name as the source Content Center folder
                    ' becomes the Content Center path instead of a library. NewFolderPathCC names
                    ' that same folder, for example "<target>\Libraries\CC Files".
                    If LibSubFolderPath.Name = ContentCenterFolder Then
                        oProject.ContentCenterPath = NewFolderPathCC
                    Else
                        oProject.LibraryPaths.Add(LibSubFolderPath.Name, LibSubFolderPath.FullName)
                    End If
                Next
            End If
        Else
            ' Each library failure is logged and the loop goes on, so one bad entry does not stop
            ' the others or the Content Center step.
            For i = 0 To libraryList.Count - 1
                Try
                    oProject.LibraryPaths.Add(libraryList(i).Item1, libraryList(i).Item2)
                Catch ex As Exception
                    CreateLogFile(" ipj-file; add library failed:  " & libraryList(i).Item1, LogFile)
                End Try
            Next

            Try
                oProject.ContentCenterPath = FolderPathCC
            Catch ex As Exception
                CreateLogFile(" ipj-file; add Content Center path failed:  " & FolderPathCC, LogFile)
            End Try
        End If

        oProject.OldVersionsToKeep = 0

        ' iAssembliesResolveRefs and ProjectLibraries both receive the project file's path.
        ' ProjectLibraries reloads the file from disk with XDocument, runs last, and its list
        ' replaces the Library entries in the file.
        If iAssemblyList.Count > 0 Then
            'Update the project file with iAssemblies (iam, ipt).
            iAssembliesResolveRefs(FilePath)
        End If

        ProjectLibraries(FilePath)
    End Sub

    ''' <summary>
    ''' Removes the first IncludedProject element, then replaces all Library children of the first
    ''' ConfiguredLibraries element with one Library per oContenCenterLibs entry. CopyProjectFile
    ''' does not catch the exception raised when ConfiguredLibraries is missing, so it reaches
    ''' CopyProjectFile's caller and this method leaves the file unsaved.
    ''' </summary>
    Sub ProjectLibraries(oFile As String)

        Dim doc As XDocument = XDocument.Load(oFile)

        ' Verwijder de IncludedProject node
        doc.Descendants("IncludedProject").FirstOrDefault()?.Remove()

        Dim oConfiguredLibraries = doc.Descendants("ConfiguredLibraries").FirstOrDefault()

        If oConfiguredLibraries Is Nothing Then
            Throw New Exception("ConfiguredLibraries niet gevonden")
        End If

        ' Elements removes only the direct Library children, so afterwards the list holds exactly
        ' the entries added below.
        oConfiguredLibraries.Elements("Library").Remove()

        For Each [lib] In oContenCenterLibs
            Dim parts = [lib].Split(";"c)

            ' The double negative keeps only entries that split into exactly five fields, such as
            ' "Steel;Id1;True;Steel;DesktopContent" as built by MakeCClibraryList. An entry with
            ' any other count is skipped silently.
            If Not parts.Length <> 5 Then
                oConfiguredLibraries.Add(
            New XElement("Library",
                New XAttribute("DisplayName", parts(0)),
                New XAttribute("InternalName", parts(1)),
                New XAttribute("IsReadOnly", parts(2)),
                New XAttribute("LibraryAttachName", parts(3)),
                New XAttribute("ServerName", parts(4))
            )
        )
            End If

        Next

        doc.Save(oFile)
    End Sub

    ''' <summary>
    ''' Rebuilds oContenCenterLibs from the Library entries under ConfiguredLibraries in the source
    ''' ProjectFile. It keeps only entries whose LibraryAttachName matches the base name of an .idcl
    ''' file in FolderCClibrary. If that folder does not exist, nothing runs and the list keeps its
    ''' earlier contents.
    ''' </summary>
    Public Sub MakeCClibraryList()
        If System.IO.Directory.Exists(FolderCClibrary) Then
            ' The set holds .idcl base names and compares them ignoring case, so "steel" in the
            ' project matches "Steel.idcl".
            Dim ContentsCCFolder = System.IO.Directory.EnumerateFiles(FolderCClibrary, "*.idcl").Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToHashSet(StringComparer.OrdinalIgnoreCase)

            Dim doc = XDocument.Load(ProjectFile)
            oContenCenterLibs.Clear()

            Dim configuredLibraries = doc.Descendants("ConfiguredLibraries").Descendants("Library")

            For Each library As XElement In configuredLibraries
                Dim displayName = library.Attribute("DisplayName")?.Value
                Dim internalName = library.Attribute("InternalName")?.Value
                Dim isReadOnly = library.Attribute("IsReadOnly")?.Value
                Dim libraryAttachName = library.Attribute("LibraryAttachName")?.Value

                If Not String.IsNullOrEmpty(libraryAttachName) Then
                    If ContentsCCFolder.Contains(libraryAttachName) Then
                        ' Matching above used the full name. Here everything up to and including
                        ' the first underscore is dropped, so "CC_Steel" is stored as "Steel". A
                        ' missing DisplayName, InternalName or IsReadOnly attribute gives Nothing
                        ' and formats as an empty field, which keeps the five-field shape that
                        ' ProjectLibraries requires.
                        If libraryAttachName.Contains("_") Then
                            libraryAttachName = libraryAttachName.Substring(libraryAttachName.IndexOf("_"c) + 1)
                        End If
                        oContenCenterLibs.Add(String.Format("{0};{1};{2};{3};DesktopContent", displayName, internalName, isReadOnly, libraryAttachName))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the path starts with FolderPathCC or contains any libraryList path
    ''' anywhere in it. A relative path ".\Libraries\Std" loses its leading dot and becomes
    ''' "\Libraries\Std", so "D:\Proj\Libraries\Std\Bolt.ipt" counts as a library file. The function
    ''' has no declared type and returns a Boolean value.
    ''' </summary>
    Function isLibraryFile(strBestandsnaam As String)
        isLibraryFile = False

        If strBestandsnaam.StartsWith(FolderPathCC) Then
            Return True
        End If

        Dim strLibrarypath As String = Nothing
        If libraryList.Count > 0 Then
            For i = 0 To libraryList.Count - 1
                If libraryList(i).Item2.StartsWith(".\") Then
                    strLibrarypath = libraryList(i).Item2
                    strLibrarypath = strLibrarypath.Remove(0, 1)
                Else
                    strLibrarypath = libraryList(i).Item2
                End If
                If strBestandsnaam.Contains(strLibrarypath) Then
                    isLibraryFile = True
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' With bDeepSearch the drawing is looked up by name in FindDrawingList, and iPart or iAssembly
    ''' members first get their drawing's name from FindiPartDrawingFile or FindiAssyDrawingFile.
    ''' Without it, only the design's own folder is checked for a drawing with the same name, first
    ''' .idw and then .dwg. A found drawing that needs migrating is added once to
    ''' NotMigratedDrawingList, and the path or Nothing is returned.
    ''' </summary>
    Private Function FindDrawingFile(ByVal fullFilename As String, ByVal oFileType As String, ByVal bDeepSearch As Boolean) As String
        Dim DrgPathName As String = Nothing
        Dim tName As String = Nothing
        ' oFileType is compared exactly with "part1" and "assembly1"; any other value uses the
        ' design's own base name.
        If bDeepSearch = True Then 'when designfile is inserted as iProperty file
            If oFileType = "part1" Then
                Dim oPDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(fullFilename)
                Dim PDoc As Inventor.PartComponentDefinition = oPDoc.ComponentDefinition
                If PDoc.IsiPartMember = True Then
                    tName = FindiPartDrawingFile(fullFilename)
                Else
                    tName = Path.GetFileNameWithoutExtension(fullFilename)
                End If
                oPDoc.Close()
            ElseIf oFileType = "assembly1" Then
                Dim oADoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(fullFilename)
                Dim aDoc As Inventor.AssemblyComponentDefinition = oADoc.ComponentDefinition
                If aDoc.IsiAssemblyMember = True Then
                    tName = FindiAssyDrawingFile(fullFilename)
                Else
                    tName = Path.GetFileNameWithoutExtension(fullFilename)
                End If
                oADoc.Close()
            Else
                tName = Path.GetFileNameWithoutExtension(fullFilename)
            End If

            ' An iPart or iAssembly member whose drawing was not found has no name to look for.
            If tName Is Nothing Then Return Nothing
            For Each foundDrgFile As String In FindDrawingList
                ' The file name must match, so "Part1" does not find "Part10.idw"; the first
                ' entry in list order wins, and per entry .idw is tried before .dwg.
                If Path.GetFileName(foundDrgFile) = tName & ".idw" Then
                    DrgPathName = foundDrgFile
                    Exit For
                ElseIf Path.GetFileName(foundDrgFile) = tName & ".dwg" Then
                    DrgPathName = foundDrgFile
                    Exit For
                End If
            Next
        Else
            ' Example: "D:\Src\Plate.ipt" tries "D:\Src\Plate.idw" and then "D:\Src\Plate.dwg".
            DrgPathName = Path.GetDirectoryName(fullFilename) & "\" & Path.GetFileNameWithoutExtension(fullFilename) & ".idw"
            If File.Exists(DrgPathName) = False Then
                DrgPathName = Path.GetDirectoryName(fullFilename) & "\" & Path.GetFileNameWithoutExtension(fullFilename) & ".dwg"
                If File.Exists(DrgPathName) = False Then DrgPathName = Nothing
            End If
        End If

        If DrgPathName = txtNewName.Tag Then Return Nothing 'make sure the drawing file is not the same as the design file
        If DrgPathName IsNot Nothing Then
            ' A .dwg is accepted only when the FileManager reports it as an Inventor DWG. Any
            ' other DWG returns Nothing and is never opened.
            If Path.GetExtension(DrgPathName) = ".dwg" Then
                If Not apprenticeServer.FileManager.IsInventorDWG(DrgPathName) Then Return Nothing
            End If

            Dim oDrgDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(DrgPathName)
            ' The drawing is opened only to read NeedsMigrating. The Contains check lists a
            ' drawing found for several designs only once.
            If oDrgDoc.NeedsMigrating Then
                If Not NotMigratedDrawingList.Contains(DrgPathName) Then
                    NotMigratedDrawingList.Add(DrgPathName)
                End If
            End If
            oDrgDoc.Close()
        End If

        Return DrgPathName
    End Function

    ''' <summary>
    ''' Writes NotMigratedDrawingList to NotMigratedDrawings.txt beside oADoc's file, one path per
    ''' line with no line break after the last. An old file is deleted first, and if that fails
    ''' nothing is written. An empty list still produces an empty file.
    ''' </summary>
    Sub GenerateNMDlist()
        Dim stNMD As StreamWriter
        Dim strLogfilePath = Path.GetDirectoryName(oADoc.FullFileName) & "\NotMigratedDrawings.txt"
        If File.Exists(strLogfilePath) Then
            Try
                File.Delete(strLogfilePath)
            Catch ex As Exception
                Exit Sub
            End Try
        End If
        stNMD = New StreamWriter(strLogfilePath, False)
        For i = 0 To NotMigratedDrawingList.Count - 1
            If i = 0 Then
                stNMD.Write(NotMigratedDrawingList.Item(i))
            Else
                stNMD.Write(vbCrLf & NotMigratedDrawingList.Item(i))
            End If
        Next
        stNMD.Close()
    End Sub

    ''' <summary>
    ''' Returns the base name, without folder or extension, of the first FindDrawingList entry whose
    ''' base name starts with the member's base name, or Nothing. Member "Bolt_M8" finds
    ''' "D:\Drg\Bolt_M8.idw" and returns "Bolt_M8". FindDrawingFile then looks for that name with
    ''' .idw or .dwg in the same list.
    ''' </summary>
    Function FindiPartDrawingFile(oFileName As String) As String
        Dim DrgPathName As String = Nothing
        Dim ThisName As String = Path.GetFileNameWithoutExtension(oFileName)

        'wordt bsnm zoals ThisName = "iPartNummer_T17" en gevonden Drawingfile = "iPartNummer.idw"
        'oplossing - neem in Drawingfile alleen begin van ThisName
        For Each foundDrgFile As String In FindDrawingList
            If Path.GetFileNameWithoutExtension(foundDrgFile).StartsWith(ThisName) Then
                DrgPathName = Path.GetFileNameWithoutExtension(foundDrgFile)
                Return DrgPathName
            End If
        Next
        Return DrgPathName
    End Function
    ''' <summary>
    ''' Runs the same prefix search as FindiPartDrawingFile, here for iAssembly members.
    ''' </summary>
    Function FindiAssyDrawingFile(oFileName As String) As String
        Dim DrgPathName As String = Nothing
        Dim ThisName As String = Path.GetFileNameWithoutExtension(oFileName)

        'wordt bsnm zoals ThisName = "iAssyNummer_T17" en gevonden Drawingfile = "iAssyNummer.idw"
        'oplossing - neem in Drawingfile alleen begin van ThisName
        For Each foundDrgFile As String In FindDrawingList
            If Path.GetFileNameWithoutExtension(foundDrgFile).StartsWith(ThisName) Then
                DrgPathName = Path.GetFileNameWithoutExtension(foundDrgFile)
                Return DrgPathName
            End If
        Next
        Return DrgPathName
    End Function

    ''' <summary>
    ''' A target inside WorkSpacePath, or the text "Source Path", turns off and locks the library,
    ''' project file, linked file and keep-folder options and sets bSourcePath. Any other target
    ''' re-enables these options with their saved My.Settings values. With WorkSpacePath "D:\Work",
    ''' the target "D:\Work\NewDesign" takes the first branch.
    ''' </summary>
    Sub CopyLocationCheck(DirectoryPath As String)
        If DirectoryPath <> "Source Path" Then txtDirectoryPath.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        If DirectoryPath.StartsWith(WorkSpacePath) = True Or DirectoryPath = "Source Path" Then
            ' The copy button is disabled on this branch only when sMigration is "2".
            If sMigration = "2" Then btnCopy.Enabled = False

            ' A picWarning.Tag of "1" leaves the warning image untouched in both branches.
            If picWarning.Tag <> "1" Then picWarning.Image = My.Resources.WarningWhite24.ToBitmap
            ttMessage1 = "Target of new design is in same workspace as old design." & vbCrLf & "Copy libraries, project file and linked files is not allowed."
            bSourcePath = True

            chkLibraryFiles.Checked = False
            chkLibraryFiles.Enabled = False
            ' Keep-folders is forced on when IsVaultProject is set and off otherwise, and it is
            ' locked either way.
            If IsVaultProject Then
                chkKeepFolders.Checked = True 'in Vault project modus keep folder structure is mandatory
                chkKeepFolders.Enabled = False
            Else
                chkKeepFolders.Checked = False
                chkKeepFolders.Enabled = False
            End If
            chkCopyProjectFile.Checked = False
            chkCopyProjectFile.Enabled = False
            chkCopyLinkedFiles.Checked = False
            chkCopyLinkedFiles.Enabled = False

        Else
            If picWarning.Tag <> "1" Then picWarning.Image = Nothing
            ttMessage1 = Nothing
            bSourcePath = False

            chkLibraryFiles.Enabled = True
            chkLibraryFiles.Checked = My.Settings.CopyLibraryFiles
            chkKeepFolders.Enabled = True
            chkKeepFolders.Checked = My.Settings.KeepFolders
            chkCopyProjectFile.Enabled = True
            chkCopyProjectFile.Checked = My.Settings.CopyProjectFile
            chkCopyLinkedFiles.Enabled = True
            chkCopyLinkedFiles.Checked = My.Settings.CopyLinkedFiles
        End If
    End Sub
    ''' <summary>
    ''' Among ticked rows, a new name (column 3) seen before turns every row with that name red,
    ''' ticked or not, and makes the result True. Example: ticked rows 1 and 4, both named "Plate",
    ''' are caught at row 4 and both turn red. ArrayList.Contains compares with Equals, so names
    ''' that differ only in case are not duplicates.
    ''' </summary>
    Function DoubleFileNameCheck() 'double name check only done on files to be copied ( = user has clicked on copy mark)
        Dim arrHasDoubleName As New ArrayList
        Dim HasDoubleFileName As Boolean
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value = True Then
                If Not arrHasDoubleName.Contains(DataGridView1.Rows(i).Cells(3).Value) Then
                    arrHasDoubleName.Add(DataGridView1.Rows(i).Cells(3).Value)
                Else
                    HasDoubleFileName = True
                    DataGridView1.Rows(i).Cells(3).Style.ForeColor = Color.Red
                    For j = 0 To DataGridView1.RowCount - 1
                        If DataGridView1.Rows(j).Cells(3).Value = DataGridView1.Rows(i).Cells(3).Value Then
                            DataGridView1.Rows(j).Cells(3).Style.ForeColor = Color.Red
                        End If
                    Next
                End If
            End If
        Next
        Return HasDoubleFileName
    End Function

    ''' <summary>
    ''' Returns True at the first ticked row where the folder (column 6), a backslash and the new
    ''' name (column 3) together are longer than MAX_PATH. The measured length does not include an
    ''' extension.
    ''' </summary>
    Function PathTooLongCheck()
        Dim PathTooLong As Boolean = False
        For r = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(r).Cells(0).Value = True Then
                If CStr(DataGridView1.Rows(r).Cells(6).Value & "\" & DataGridView1.Rows(r).Cells(3).Value).Length > MAX_PATH Then
                    PathTooLong = True
                    Return PathTooLong
                End If
            End If
        Next
        Return PathTooLong
    End Function

    ''' <summary>
    ''' Scans the text for the nine characters that cannot appear in a file name. The first one
    ''' found turns the text red, disables the copy button, shows the message, ends the scan and
    ''' makes the result True.
    ''' </summary>
    Function CheckChars(txtControl As Control)
        Dim value As String = txtControl.Text
        Dim CheckCharsError As Boolean
        For i As Integer = 0 To value.Length - 1
            Select Case value(i)
                Case """"c, "\"c, "/"c, ":"c, "*"c, "?"c, "<"c, ">"c, "|"c
                    txtControl.ForeColor = Color.Red
                    btnCopy.Enabled = False
                    MessageBox.Show("These characters are not allowed: " & vbCrLf & "\ / : * ? " & """ < > |", My.Resources.strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    CheckCharsError = True
                    Exit For
            End Select
        Next
        ' A Boolean compared with Nothing is compared with False, so the colour is reset only when
        ' no bad character was found.
        If CheckCharsError = Nothing Then
            txtControl.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        End If
        Return CheckCharsError
    End Function

    ''' <summary>
    ''' Returns False for Nothing or for a name that contains any character from
    ''' Path.GetInvalidPathChars. InStr counts from one and returns 0 when the character is absent.
    ''' </summary>
    Function IsValidFileNameOrPath(ByVal name As String) As Boolean
        ' Determines if the name is Nothing.
        If name Is Nothing Then
            Return False
        End If

        ' Determines if there are bad characters in the name.
        For Each badChar As Char In System.IO.Path.GetInvalidPathChars
            If InStr(name, badChar) > 0 Then
                Return False
            End If
        Next

        ' The name passes basic validation.
        Return True
    End Function

End Class
