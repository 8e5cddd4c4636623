' Copies an assembly, the parts selected in the DataGridView, library files and drawings to new
' names, then uses Inventor Apprentice to repoint references so the copies use each other instead
' of the sources. CopySourceFiles fills the shared lists AllCopiedList (entries
' "newPath;oldFileName"), AllAssyList and iAssemblyList, and stores each row's target path in
' column 3's Tag. CopyLibraries adds to AllCopiedList. ResolveSubRefs and ResolvePresentations
' then redirect references by matching file names against AllCopiedList. CopyDrawings reads the
' column 3 Tag paths, so CopySourceFiles must run before it, and it gathers copied presentations
' in AllipnList.
Imports System.IO

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

#Region "Resolve Sub References "

    ''' <summary>
    ''' Opens each assembly that CopySourceFiles put in AllAssyList and lets CopySubRefs redirect
    ''' its references. The result counts assemblies whose save succeeded, not references replaced.
    ''' Only entries already in AllCopiedList can be matched, so all copying should be finished
    ''' before this runs.
    ''' </summary>
    Public Function ResolveSubRefs() As Integer
        Dim TotalReplacements As Integer = 0
        Dim oDoc As Inventor.ApprenticeServerDocument = Nothing

        For Each oSubAssy As String In AllAssyList


            oDoc = apprenticeServer.Open(oSubAssy)
            If CopySubRefs(oDoc) = True Then
                TotalReplacements += 1
            End If

            Try
                ' A failed close is logged and the loop moves on to the next assembly.
                oDoc.Close()
            Catch ex As Exception
                CreateLogFile("    116-close failed: " + oSubAssy, LogFile)
            End Try

        Next

        Return TotalReplacements
    End Function
    ''' <summary>
    ''' Redirects each file reference of the document to a copy with the same original file name,
    ''' then saves the document over itself. Matching uses the file name only, so two sources with
    ''' the same name in different folders both resolve to the first matching AllCopiedList entry.
    ''' Returns True when the save succeeds, even if no reference changed.
    ''' </summary>
    Public Function CopySubRefs(oAsubDoc As Inventor.ApprenticeServerDocument) As Boolean
        Dim bRet As Boolean = False

        For Each oDocDes As Inventor.FileDescriptor In oAsubDoc.File.ReferencedFileDescriptors
            For Each oItem As String In AllCopiedList
                ' Splitting "D:\Out\Frame-02.iam;Frame-01.iam" gives the target path at index 0
                ' and the name to match at index 1.
                Dim iSplit() As String = oItem.Split(";")
                If Path.GetFileName(oDocDes.FullFileName) = iSplit(1) Then
                    Try
                        ' Exit For is reached only when the replacement succeeds. If it throws,
                        ' the loop goes on, so a later entry with the same file name gets a
                        ' chance.
                        oDocDes.ReplaceReference(iSplit(0))
                        Exit For
                    Catch ex As Exception


                    End Try
                End If
            Next
        Next

        Try
            ' Saving over the document's own path writes the new references to the copy on disk. A
            ' failed save leaves bRet False.
            apprenticeServer.FileSaveAs.AddFileToSave(oAsubDoc, oAsubDoc.FullFileName)
            apprenticeServer.FileSaveAs.ExecuteSave()

            bRet = True
        Catch ex As Exception

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Opens a presentation file, points each referenced document whose file name matches an
    ''' AllCopiedList entry to that entry's new path, and saves it over itself. There is no
    ''' exception handling here, so a failed replacement or save passes to the caller.
    ''' </summary>
    Public Sub ResolvePresentations(ByVal oFile As String)
        Dim oPresDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(oFile)
        For Each oDocDes As Inventor.DocumentDescriptor In oPresDoc.ReferencedDocumentDescriptors
            For Each oItem As String In AllCopiedList
                Dim iSplit() As String = oItem.Split(";")
                ' Presentation references are reached through
                ' DocumentDescriptor.ReferencedFileDescriptor. The first entry with a matching
                ' file name wins.
                If Path.GetFileName(oDocDes.ReferencedFileDescriptor.FullFileName) = iSplit(1) Then
                    oDocDes.ReferencedFileDescriptor.ReplaceReference(iSplit(0))
                    Exit For
                End If
            Next
        Next
        With apprenticeServer.FileSaveAs
            .AddFileToSave(oPresDoc, oPresDoc.FullFileName)
            .ExecuteSave()
        End With
        oPresDoc.Close()

    End Sub
#End Region

    ''' <summary>
    ''' Copies the open top assembly to a new name beside oAssyFile and copies each checked grid row
    ''' to its own target. It then redirects the new assembly's direct references to those copies.
    ''' Returns how many File.Copy calls succeeded and raises TotalCopiedFiles by the same amount.
    ''' The passed document is closed here, so callers must not use it afterwards.
    ''' </summary>
    Public Function CopySourceFiles(oADoc As Inventor.ApprenticeServerDocument, bChangeLibraries As Boolean) As Integer
        ' These two lists are rebuilt on each call. AllCopiedList is not cleared here.
        AllAssyList.Clear()
        iAssemblyList.Clear()
        Dim i As Integer = 0
        Dim oNewName As String
        'copy assemblyfile
        Dim oFile As String = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text + ".iam")

        ' An existing target is overwritten, otherwise the file is copied without overwrite. A
        ' failure in either branch is swallowed and leaves i and TotalCopiedFiles unchanged.
        ' Example: oAssyFile "C:\Src\Frame.iam" with new name "Frame2" gives the target
        ' "C:\Src\Frame2.iam".
        If File.Exists(oFile) Then
            Try
                File.Copy(oADoc.FullFileName, oFile, True)
                i = i + 1
                TotalCopiedFiles = TotalCopiedFiles + 1
            Catch ex As Exception
            End Try
        Else
            Try
                File.Copy(oADoc.FullFileName, oFile, False)
                i = i + 1
                TotalCopiedFiles = TotalCopiedFiles + 1
            Catch ex As Exception
            End Try
        End If

        ' File.Copy keeps the source attributes, so a read-only source would give a read-only copy
        ' that the later FileSaveAs could not overwrite.
        If IsFileReadOnly(oFile) Then
            SetFileReadAccess(oFile, False)
        End If

        ' Records the pair newPath;oldFileName so later reference resolution can map the old name
        ' to the copy.
        AllCopiedList.Add(oFile + ";" + Path.GetFileName(oADoc.FullFileName))

        oNewName = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text)

        ' And evaluates both sides. The folder named after the new name is created only when the
        ' SubfolderSource setting is on and the folder does not exist yet.
        If My.Settings.SubfolderSource = True And Directory.Exists(oNewName) = False Then
            Directory.CreateDirectory(oNewName)
        End If

        ' The source document is closed before the copy is opened, so the rest of the method works
        ' only on the new assembly.
        oADoc.Close()

        Dim oAssyDoc As Inventor.ApprenticeServerDocument = apprenticeServer.Open(oFile)
        ' Factory assemblies are recorded in iAssemblyList, starting with the top-level copy.
        If DirectCast(oAssyDoc.ComponentDefinition, Inventor.AssemblyComponentDefinition).IsiAssemblyFactory = True Then
            iAssemblyList.Add(oFile)
        End If


        Dim iFile As String = Nothing
        ' Columns used per row: 0 is the check box, 2's Tag is the source full path, 3 is the new
        ' base name, 6 is the target folder, and 1's Tag is the iassembly marker.
        For r As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(r).Cells(0).Value <> False Then
                iFile = CType(DataGridView1.Rows(r).Cells(2).Tag, String)
                Try
                    'Create the path and filename for the duplicates
                    oFile = Path.Combine(CType(DataGridView1.Rows(r).Cells(6).Value, String), CType(DataGridView1.Rows(r).Cells(3).Value & Path.GetExtension(iFile), String))

                    ' The target path is kept in column 3's Tag, where CopyDrawings later reads it
                    ' to place each part's drawing. Example: folder "D:\Out", name "Frame-02" and
                    ' source "C:\Src\Frame-01.iam" give "D:\Out\Frame-02.iam".
                    DataGridView1.Rows(r).Cells(3).Tag = oFile

                    'Copy the files
                    If File.Exists(oFile) Then
                        Try
                            File.Copy(iFile, oFile, True)
                            i = i + 1
                            TotalCopiedFiles = TotalCopiedFiles + 1
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            File.Copy(iFile, oFile, False)
                            i = i + 1
                            TotalCopiedFiles = TotalCopiedFiles + 1
                        Catch ex As Exception
                        End Try
                    End If

                    If IsFileReadOnly(oFile) Then
                        SetFileReadAccess(oFile, False)
                    End If

                    AllCopiedList.Add(oFile + ";" + Path.GetFileName(iFile))

                    ' The progress bar moves one step for each row that got this far without an
                    ' exception.
                    TSProgressBar1.PerformStep()

                Catch ex As Exception
                    ' Without a target for this row, it keeps referencing its source file.
                    Continue For
                End Try

                'Check if file is an assemblyNameChanged
                If Path.GetExtension(iFile) = ".iam" Then
                    ' Only copied assemblies go into AllAssyList. ResolveSubRefs later opens them
                    ' to fix their own sub-references, which this method leaves alone.
                    If AllAssyList.Contains(oFile) = False Then
                        AllAssyList.Add(oFile)
                    End If

                End If

                If CType(DataGridView1.Rows(r).Cells(1).Tag, String) = "iassembly" Then

                    If iAssemblyList.Contains(oFile) = False Then
                        iAssemblyList.Add(oFile)
                    End If

                End If

                ' References are compared by full path, so only direct references of the new top
                ' assembly that point exactly at this row's source are redirected. The first match
                ' ends the search.
                For Each oDocDesc As Inventor.DocumentDescriptor In oAssyDoc.ReferencedDocumentDescriptors
                    Try
                        If oDocDesc.ReferencedFileDescriptor.FullFileName = iFile Then
                            oDocDesc.ReferencedFileDescriptor.ReplaceReference(oFile)
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        Next

        ' Saving over the copy stores the redirected references. A failure is logged and the copy
        ' keeps pointing at the sources.
        Try
            apprenticeServer.FileSaveAs.AddFileToSave(oAssyDoc, oAssyDoc.FullFileName)
            apprenticeServer.FileSaveAs.ExecuteSave()
        Catch ex As Exception
            CreateLogFile("    115-save references failed", LogFile)
        End Try

        oAssyDoc.Close()

        ' i counts the top assembly plus each row whose copy succeeded.
        Return i

    End Function
    ''' <summary>
    ''' Copies each file in AllLibraryList into a Libraries folder structure and registers the copy
    ''' in AllCopiedList so references to it can be resolved later. Files under FolderPathCC go
    ''' under Libraries\&lt;last folder of FolderPathCC&gt;. Other files are matched against the
    ''' user-added folders in libraryList, and a file under neither is skipped. Returns the number
    ''' of files registered.
    ''' </summary>
    Public Function CopyLibraries() As Integer
        Dim iCopied As Integer = 0
        Dim sShortFileName As String = Nothing
        Dim sNewFileName As String = Nothing
        ' Trimming backSlash first lets GetFileName return the last folder name, e.g. "C:\CC\"
        ' becomes "C:\CC" and gives "CC".
        Dim FolderName As String = Path.GetFileName(FolderPathCC.TrimEnd(backSlash))


        If AllLibraryList.Count > 0 Then
            For Each item As String In AllLibraryList
                If item.StartsWith(FolderPathCC) Then
                    ' With FolderPathCC "C:\CC\" and item "C:\CC\Bolts\M8.ipt", removing the
                    ' prefix leaves "Bolts\M8.ipt", which becomes "Libraries\CC\Bolts\M8.ipt".
                    ' createFolders returns the destination path used for the copy.
                    sShortFileName = item.Remove(0, FolderPathCC.Length)
                    sShortFileName = "Libraries\" + FolderName + "\" + sShortFileName
                    sNewFileName = createFolders(sShortFileName)

                    ' Only the overwrite branch is inside a Try, so an error from the
                    ' non-overwrite copy leaves this method. The counters and the list entry are
                    ' updated even when the guarded overwrite failed and was logged.
                    If File.Exists(sNewFileName) Then
                        Try
                            File.Copy(item, sNewFileName, True)
                        Catch ex As Exception
                            CreateLogFile("Error:  " + sNewFileName, LogFile)
                        End Try
                    Else
                        File.Copy(item, sNewFileName, False)
                    End If

                    If IsFileReadOnly(sNewFileName) Then
                        SetFileReadAccess(sNewFileName, False)
                    End If

                    TotalCopiedFiles += 1
                    AllCopiedList.Add(sNewFileName + ";" + Path.GetFileName(item))
                    iCopied += 1
                Else
                    'copy the libraries added by the user
                    If libraryList.Count > 0 Then
                        Dim folderLibary As String = Nothing

                        ' Item2 is the folder and Item1 the name used under Libraries. The first
                        ' folder that is a prefix of the file wins.
                        For i As Integer = 0 To libraryList.Count - 1
                            folderLibary = libraryList(i).Item2
                            If item.StartsWith(folderLibary) Then

                                ' The extra 1 drops the separator after the folder, so Item2 is
                                ' expected without a trailing one. "C:\Lib" with
                                ' "C:\Lib\Nuts\M8.ipt" gives "Nuts\M8.ipt", which becomes
                                ' "Libraries\<Item1>\Nuts\M8.ipt".
                                sShortFileName = item.Remove(0, folderLibary.Length + 1)
                                sShortFileName = "Libraries\" + libraryList(i).Item1 + "\" + sShortFileName

                                sNewFileName = createFolders(sShortFileName)


                                If File.Exists(sNewFileName) Then
                                    Try
                                        File.Copy(item, sNewFileName, True)
                                    Catch ex As Exception
                                        CreateLogFile("Error:  " + sNewFileName, LogFile)
                                    End Try
                                Else
                                    File.Copy(item, sNewFileName, False)
                                End If

                                If IsFileReadOnly(sNewFileName) Then
                                    SetFileReadAccess(sNewFileName, False)
                                End If

                                TotalCopiedFiles += 1
                                AllCopiedList.Add(sNewFileName + ";" + Path.GetFileName(item))
                                iCopied += 1
                                Exit For
                            End If
                        Next

                    End If

                End If
            Next

        End If

        Return iCopied

    End Function

    ''' <summary>
    ''' Copies the main assembly's drawing and each checked row's drawing to their new names. It
    ''' points their references at the copied models and at copied presentation files. Relies on
    ''' CopySourceFiles having set column 3's Tag for each row. Returns the number of drawings
    ''' counted; copied presentations go to TotalCopiedFiles and AllipnList instead.
    ''' </summary>
    Public Function CopyDrawings(ByVal bCopyToSourceFolder As Boolean) As Integer


        ' Set once a drawing needs migrating. The row section writes its log heading only while
        ' this is still False.
        Dim bNoMigration As Boolean
        Dim iCopiedFiles As Integer = 0
        Dim sDestinationIpn As String = Nothing
        Dim sDestinationIpn1 As String = Nothing
        Dim oIdrawName As String = Nothing
        Dim oIdrawDes As Inventor.DocumentDescriptor
        Dim oIdrawDoc As Inventor.ApprenticeServerDrawingDocument = Nothing

        ' txtNewName.Tag holds the main assembly's source drawing path. The main drawing is
        ' skipped when the Tag is Nothing, when bTotalID is True, or when btnMainDrawing.Tag is
        ' not "1"; the row drawings below are still processed.
        If Not txtNewName.Tag = Nothing Then
            'No processing of configured parts

            If bTotalID = False Then
                If Not btnMainDrawing.Tag <> "1" Then

                    Dim sPath As String = Nothing 'needed for copying to maindrawing
                    ' The main drawing goes to the source assembly's folder or to
                    ' txtDirectoryPath, with SubFolder added when the KeepFolders setting is on.
                    If bCopyToSourceFolder Then
                        sPath = Path.GetDirectoryName(oAssyFile)
                    Else
                        sPath = txtDirectoryPath.Text
                    End If

                    'keep the subfolder structure 
                    If My.Settings.KeepFolders = True Then
                        If SubFolder <> Nothing Then
                            sPath = Path.Combine(sPath, SubFolder)
                        End If
                    End If

                    'Copy new drawing to destination path (not the new folder)
                    sPath = Path.Combine(sPath, txtNewName.Text + Path.GetExtension(CStr(txtNewName.Tag)))
                    ' Example: Tag "C:\Src\Frame.idw", new name "Frame2" and folder "D:\Out" give
                    ' "D:\Out\Frame2.idw". A failed overwrite is swallowed and not counted.
                    If File.Exists(sPath) Then
                        Try
                            File.Copy(CStr(txtNewName.Tag), sPath, True)
                            iCopiedFiles += 1
                        Catch ex As Exception

                        End Try
                    Else
                        File.Copy(CStr(txtNewName.Tag), sPath, False)
                        iCopiedFiles += 1
                    End If

                    If IsFileReadOnly(sPath) Then
                        SetFileReadAccess(sPath, False)
                    End If

                    oIdrawDoc = apprenticeServer.Open(sPath)
                    ' A drawing that needs migrating is only logged and closed, and its references
                    ' stay on the source files.
                    If oIdrawDoc.NeedsMigrating = True Then
                        CreateLogFile("Not migrated drawings:  ", LogFile)
                        bNoMigration = True
                        CreateLogFile("     " + txtNewName.Text + Path.GetExtension(CStr(txtNewName.Tag)), LogFile)
                        oIdrawDoc.Close()
                    Else

                        'replace the iam in the copied drawing
                        For Each oIdrawDes In oIdrawDoc.ReferencedDocumentDescriptors


                            Try
                                ' Each reference is matched by file name against column 2 of the
                                ' checked rows. A match is redirected to the row's new name in the
                                ' drawing's own folder, not in the row's target folder.
                                For r As Integer = 0 To DataGridView1.RowCount - 1
                                    If DataGridView1.Rows(r).Cells(0).Value = True Then
                                        If Path.GetFileName(oIdrawDes.ReferencedFileDescriptor.FullFileName) = DataGridView1.Rows(r).Cells(2).Value Then

                                            Dim Filename1 As String = Path.GetDirectoryName(sPath)
                                            Filename1 = Filename1 + "\" + CStr(DataGridView1.Rows(r).Cells(3).Value) + Path.GetExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName)
                                            CreateLogFile(" ###### NEW PART 1:  " + Filename1, LogFile)
                                            oIdrawDes.ReferencedFileDescriptor.ReplaceReference(Filename1)
                                            Exit For
                                        End If
                                    End If
                                Next
                            Catch ex As Exception

                            End Try

                            Try
                                ' A reference to the assembly named after the source drawing, e.g.
                                ' "Frame.iam" for "Frame.idw", is redirected to "Frame2.iam" in
                                ' the drawing's folder.
                                If Path.GetFileName(oIdrawDes.ReferencedFileDescriptor.FullFileName) = Path.GetFileNameWithoutExtension(CStr(txtNewName.Tag)) + ".iam" Then
                                    Dim sName As String = Path.GetDirectoryName(sPath) + "\" + txtNewName.Text + ".iam"
                                    CreateLogFile(" ###### NEW PART 2:  " + sName, LogFile)
                                    oIdrawDes.ReferencedFileDescriptor.ReplaceReference(sName)
                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        Try
                            ' This first save stores the model redirects before the drawing is
                            ' reopened for the presentation pass.
                            apprenticeServer.FileSaveAs.AddFileToSave(oIdrawDoc, oIdrawDoc.FullFileName)
                            apprenticeServer.FileSaveAs.ExecuteSave()
                        Catch ex As Exception
                            CreateLogFile(" 1 - Error in:  " + oIdrawDoc.FullFileName, LogFile)
                        End Try
                        oIdrawDoc.Close()

                        'change the names of the ipn
                        oIdrawDoc = apprenticeServer.Open(sPath)
                        For Each oIdrawDes In oIdrawDoc.ReferencedDocumentDescriptors
                            Try
                                If Path.GetExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName) = ".ipn" Then
                                    If File.Exists(oIdrawDes.ReferencedFileDescriptor.FullFileName) Then
                                        ' The default destination replaces the last three
                                        ' characters of the drawing path, so "D:\Out\Frame2.idw"
                                        ' becomes "D:\Out\Frame2.ipn". A presentation named like
                                        ' the source drawing is renamed along with it.
                                        sDestinationIpn = sPath.Substring(0, sPath.Length - 3) + "ipn"
                                        If Path.GetFileNameWithoutExtension(CStr(txtNewName.Tag)) <> Path.GetFileNameWithoutExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName) Then
                                            ' A presentation with another name keeps its file name
                                            ' in the drawing's folder. The exception is when
                                            ' FindAssyInPresentation returns a path ending in
                                            ' .ipn; that path is then used as the destination.
                                            If Path.GetExtension(FindAssyInPresentation(oIdrawDes.ReferencedFileDescriptor.FullFileName)) <> ".ipn" Then
                                                sDestinationIpn = Path.GetDirectoryName(sDestinationIpn) + "\" + Path.GetFileName(oIdrawDes.ReferencedFileDescriptor.FullFileName)
                                            Else
                                                sDestinationIpn = CStr(FindAssyInPresentation(oIdrawDes.ReferencedFileDescriptor.FullFileName))
                                            End If
                                        End If
                                        If File.Exists(sDestinationIpn) Then
                                            Try
                                                File.Copy(oIdrawDes.ReferencedFileDescriptor.FullFileName, sDestinationIpn, True)
                                            Catch ex As Exception
                                            End Try
                                        Else
                                            File.Copy(oIdrawDes.ReferencedFileDescriptor.FullFileName, sDestinationIpn, False)
                                        End If

                                        If IsFileReadOnly(sDestinationIpn) Then
                                            SetFileReadAccess(sDestinationIpn, False)
                                        End If

                                        ' Counted even when the overwrite copy failed silently.
                                        TotalCopiedFiles += 1

                                        Try
                                            ' AllipnList holds each destination once, however many
                                            ' drawings refer to it.
                                            oIdrawDes.ReferencedFileDescriptor.ReplaceReference(sDestinationIpn)

                                            If AllipnList.Contains(sDestinationIpn) = False Then
                                                AllipnList.Add(sDestinationIpn)
                                            End If

                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If

                            Catch ex As Exception
                                MessageBox.Show(oIdrawDes.ReferencedFileDescriptor.FullFileName, "fout")
                            End Try
                        Next

                        Try
                            apprenticeServer.FileSaveAs.AddFileToSave(oIdrawDoc, oIdrawDoc.FullFileName)
                            apprenticeServer.FileSaveAs.ExecuteSave()
                        Catch ex As Exception
                            CreateLogFile(" 2 - Error in:  " + oIdrawDoc.FullFileName, LogFile)

                        End Try

                        oIdrawDoc.Close()

                    End If

                End If      'End of processing a normal file

            End If      'No Total Identical

        End If          ''No processing if config parts taken from libraries

        ' Each checked row with a drawing path in column 4's Tag gets its drawing copied next to
        ' the row's copied model, whose path CopySourceFiles stored in column 3's Tag.
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(0).Value <> False Then
                ' A failure anywhere in a row is swallowed and the loop continues with the next
                ' row.
                Try
                    If Not DataGridView1.Rows(i).Cells(4).Tag = Nothing Then
                        oIdrawName = Path.GetDirectoryName(CType(DataGridView1.Rows(i).Cells(3).Tag, String))
                        ' Example: column 3 Tag "D:\Out\Frame-02.iam", name "Frame-02" and drawing
                        ' "C:\Src\Frame-01.idw" give "D:\Out\Frame-02.idw".
                        oIdrawName = oIdrawName + "\" + CStr(DataGridView1.Rows(i).Cells(3).Value) + Path.GetExtension(CType(DataGridView1.Rows(i).Cells(4).Tag, String))

                        If File.Exists(oIdrawName) Then
                            Try
                                File.Copy(CStr(DataGridView1.Rows(i).Cells(4).Tag), oIdrawName, True)
                            Catch ex As Exception
                                CreateLogFile(oIdrawName, LogFile)
                            End Try
                        Else
                            File.Copy(CStr(DataGridView1.Rows(i).Cells(4).Tag), oIdrawName, False)
                        End If

                        If IsFileReadOnly(oIdrawName) Then
                            SetFileReadAccess(oIdrawName, False)
                        End If

                        oIdrawDoc = apprenticeServer.Open(oIdrawName)
                        For Each oIdrawDes In oIdrawDoc.ReferencedDocumentDescriptors
                            Dim oFile As String = Nothing

                            ' Each reference takes one of three cases. The row's own model goes to
                            ' its new name in the drawing's folder. An existing presentation is
                            ' copied beside the drawing with the drawing's base name. Anything
                            ' else is looked up by file name in all rows, checked or not, and sent
                            ' to that row's target folder.
                            If Path.GetFileName(oIdrawDes.ReferencedFileDescriptor.FullFileName) = CStr(DataGridView1.Rows(i).Cells(2).Value) Then
                                oFile = Path.GetDirectoryName(oIdrawName)
                                oFile = oFile + "\" + CStr(DataGridView1.Rows(i).Cells(3).Value) + Path.GetExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName)
                                oIdrawDes.ReferencedFileDescriptor.ReplaceReference(oFile)

                            ElseIf Path.GetExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName) = ".ipn" Then

                                If File.Exists(oIdrawDes.ReferencedFileDescriptor.FullFileName) Then

                                    ' As with the main drawing, the last three characters are
                                    ' replaced, so "D:\Out\Frame-02.idw" becomes
                                    ' "D:\Out\Frame-02.ipn".
                                    sDestinationIpn1 = oIdrawName.Substring(0, oIdrawName.Length - 3) + "ipn"

                                    If File.Exists(sDestinationIpn1) Then
                                        Try
                                            File.Copy(oIdrawDes.ReferencedFileDescriptor.FullFileName, sDestinationIpn1, True)
                                        Catch ex As Exception
                                            CreateLogFile(sDestinationIpn1, LogFile)
                                        End Try
                                    Else
                                        File.Copy(oIdrawDes.ReferencedFileDescriptor.FullFileName, sDestinationIpn1, False)
                                    End If

                                    If IsFileReadOnly(sDestinationIpn1) Then
                                        SetFileReadAccess(sDestinationIpn1, False)
                                    End If

                                    TotalCopiedFiles += 1

                                    oIdrawDes.ReferencedFileDescriptor.ReplaceReference(sDestinationIpn1)

                                    If AllipnList.Contains(sDestinationIpn1) = False Then
                                        AllipnList.Add(sDestinationIpn1)
                                    End If

                                End If

                            Else
                                For r As Integer = 0 To DataGridView1.RowCount - 1
                                    If Path.GetFileName(oIdrawDes.ReferencedFileDescriptor.FullFileName) = DataGridView1.Rows(r).Cells(2).Value Then
                                        oFile = CStr(DataGridView1.Rows(r).Cells(6).Value) + "\" + CStr(DataGridView1.Rows(r).Cells(3).Value) + Path.GetExtension(oIdrawDes.ReferencedFileDescriptor.FullFileName)
                                        oIdrawDes.ReferencedFileDescriptor.ReplaceReference(oFile)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        ' A drawing that needs migrating has its references changed in memory but
                        ' is not saved. It is only listed in the log, under a heading written
                        ' once.
                        If oIdrawDoc.NeedsMigrating = False Then
                            apprenticeServer.FileSaveAs.AddFileToSave(oIdrawDoc, oIdrawDoc.FullFileName)
                            apprenticeServer.FileSaveAs.ExecuteSave()
                        Else
                            If bNoMigration = False Then
                                CreateLogFile("Not migrated drawings:  ", LogFile)
                            End If
                            bNoMigration = True
                            CreateLogFile("     " + Path.GetFileName(oIdrawDoc.FullFileName), LogFile)
                        End If

                        ' Counted whether or not the drawing was saved.
                        iCopiedFiles += 1

                        oIdrawDoc.Close()
                    End If

                Catch ex As Exception

                End Try

            End If
        Next

        ' The total combines the main drawing copy, if one was made, with the row drawings.
        Return iCopiedFiles

    End Function

End Class
