Imports Inventor
Imports System.Drawing.Icon
Imports stdole
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' Lists the active assembly's files that are saved in an older release, optionally adds their
''' drawings and presentations, then opens and saves every listed file that is not ignored. Results
''' come back through migrateStatus and ignoreList.
''' </summary>
Public Class frmMigration
    Private oADoc As AssemblyDocument = Nothing
    Private strAppName As String = "Copy Design Migration Tool"
    ''' <summary>
    ''' Full paths of the files listed for migration. It is used to skip duplicates and to count
    ''' files. The string match is exact and case-sensitive.
    ''' </summary>
    Private MigrateListDrawings As New ArrayList
    Private oNotMigratedList As String = Nothing
    Private bReadOnlyDocs As Boolean    ' the design file is read only
    Private bReadOnlyDrawings As Boolean  ' the drawing file is read only
    Private bSilentOperation As Boolean 'hold current migration status after migrating
    ''' <summary>
    ''' Set to the path of a temp file that lists the skipped files, one per line. It is only set
    ''' when at least one file was skipped.
    ''' </summary>
    Public Property ignoreList As String
    Friend Property CommonFilesPath As String
    Friend Property IV As Inventor.Application
    Friend Property oDrawingMig As Boolean
    ''' <summary>
    ''' 0 means a normal update, 1 means errors counted as ipj, 2 means errors counted as iam.
    ''' </summary>
    Friend Property migrateStatus As Integer
    Sub New()
        InitializeComponent()  'gegenereerd door Visual Basic 
    End Sub
    ''' <summary>
    ''' IV and CommonFilesPath must be set before this is called. The active edit document must be
    ''' an assembly, or the assignment to oADoc fails.
    ''' </summary>
    Public Sub StartMigrationForm()
        lblProgressExport.Text = "Loading..."
        oADoc = IV.ActiveEditDocument
        Me.Text = strAppName & " [" & Path.GetFileName(oADoc.FullFileName) & "]"
        Call LoadDesignFiles(oADoc)
        ' In drawing-only mode the list comes from NotMigratedDrawings.txt, not from a search.
        If oDrawingMig Then 'when migrating only drawings the button is disabled to avoid user interaction.
            btnFindDrawings.Enabled = False
            Call FindDrawings(Nothing) 'searching for drawings to migrate
        End If

        If bReadOnlyDocs Or bReadOnlyDrawings Then
            picWarning.Image = LoadBitmapNoLock(Path.Combine(CommonFilesPath, "Warning24.ico"))
        End If
        lblProgressExport.Text = "Ready!"
        Me.Icon = GetIconAsIcon(Path.Combine(CommonFilesPath, "LogoCDT.ico"))


    End Sub

    Private Sub btnFindDrawings_Click(sender As Object, e As EventArgs) Handles btnFindDrawings.Click
        lblProgressExport.Refresh()
        TSProgressBar1.Minimum = 0
        TSProgressBar1.Step = 1     ' progress bar increment
        lblProgressExport.Text = "Wait..." ' show some feedback
        ' Opening documents invisibly must not raise dialogs, so the current setting is saved here
        ' and restored at the end.
        bSilentOperation = IV.SilentOperation
        IV.SilentOperation = True

        Try
            ' The top-level assembly is searched first and is not counted on the progress bar.
            ' With 40 referenced documents, the bar fills after 40 steps.
            Call FindDrawings(oADoc)
        Catch ex As Exception

        End Try

        Dim oDocs As DocumentsEnumerator = oADoc.AllReferencedDocuments
        TSProgressBar1.Maximum = oDocs.Count ' Get number of files, to set Progressbar.


        For Each oDoc As Document In oDocs
            TSProgressBar1.PerformStep()

            If Not isLibraryFile(oDoc.FullFileName) Then
                Try
                    Call FindDrawings(oDoc)
                Catch ex As Exception

                End Try
            End If
 

        Next
        TSFileStatusExport.Text = CStr(MigrateListDrawings.Count) & " Files"
        lblProgressExport.Text = "Ready!"
        IV.SilentOperation = bSilentOperation
        ' The search runs only once per form.
        btnFindDrawings.Enabled = False
        TSProgressBar1.Value = 0


    End Sub
    ''' <summary>
    ''' Looks in the model's own folder for a drawing with the same base name. An .idw wins over a
    ''' .dwg. Returns Nothing when neither exists, or when the .dwg is not an Inventor DWG.
    ''' </summary>
    Private Function FindDrawingFile(fullFilename As String)

        Dim strDrawFilename As String = Nothing

        ' look for .idw file
        strDrawFilename = Path.GetDirectoryName(fullFilename) _
            & "\" & Path.GetFileNameWithoutExtension(fullFilename) & ".idw"
        ' file does not exist
        If Not File.Exists(strDrawFilename) Then
            ' look for .dwg file
            strDrawFilename = Path.GetDirectoryName(fullFilename) _
                & "\" & Path.GetFileNameWithoutExtension(fullFilename) & ".dwg"

            If System.IO.File.Exists(strDrawFilename) Then
                If Not IV.FileManager.IsInventorDWG(strDrawFilename) Then
                    MessageBox.Show(Path.GetFileName(strDrawFilename) + " is not an Inventor DWG!" + vbCrLf + "press OK to continue.", strDrawFilename, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    strDrawFilename = Nothing
                End If
            Else
                strDrawFilename = Nothing
            End If
        End If


        Return strDrawFilename

    End Function

    ''' <summary>
    ''' Nothing means: read the drawing paths from NotMigratedDrawings.txt instead of searching.
    ''' Those entries skip the version check and are not added to MigrateListDrawings, but
    ''' btnMigrate still processes them because it walks the list view.
    ''' </summary>
    Public Sub FindDrawings(oDoc As Document)
        Dim strDrawFilename As String = Nothing
        Dim oDrawDoc As DrawingDocument = Nothing

        Dim strDrawVersion As String = Nothing
        Dim strTargetVersion As String = IV.SoftwareVersion.DisplayVersion.Substring(0, 4)

        If oDoc Is Nothing Then
            Dim numFiles As Integer = 0
            oNotMigratedList = Path.GetDirectoryName(oADoc.FullFileName) & "\" & "NotMigratedDrawings.txt"
            Dim reader As New StreamReader(oNotMigratedList)
            bSilentOperation = IV.SilentOperation
            IV.SilentOperation = True

            While reader.Peek <> -1
                numFiles = numFiles + 1
                strDrawFilename = reader.ReadLine
                Try
                    ' A drawing that does not open is left out of the list.
                    oDrawDoc = IV.Documents.Open(strDrawFilename, False)
                    ' add to list of drawings
                    Dim oLVI As ListViewItem = lvwFiles.Items.Add(oDrawDoc.FullFileName)
                    ' The comparison is case-sensitive, so any other extension, including ".IDW",
                    ' gets index 4.
                    If Path.GetExtension(oDrawDoc.FullFileName) = ".idw" Then
                        oLVI.ImageIndex = 5
                    Else
                        oLVI.ImageIndex = 4
                    End If
                    oLVI.SubItems.Add(oDrawDoc.SoftwareVersionSaved.DisplayVersion)

                    If IsFileReadOnly(oDrawDoc.FullFileName) Then
                        oLVI.ForeColor = Color.Red
                        oLVI.SubItems(1).ForeColor = Color.Red
                        bReadOnlyDrawings = True
                    End If
                    ' The file was only read, so it is closed without saving.
                    oDrawDoc.Close(False)
                Catch ex As Exception

                End Try
            End While

            reader.Close()
            TSFileStatusExport.Text = CStr(numFiles) & " Files"
            IV.SilentOperation = bSilentOperation
            Exit Sub
        End If ' oDoc Is NOTHING 


        strDrawFilename = FindDrawingFile(oDoc.FullFileName) ' find associated drawing

        ' With =, a Nothing string compares equal to "", so an empty result also skips this block.
        If Not strDrawFilename = Nothing Then
            oDrawDoc = IV.Documents.Open(strDrawFilename, False)
            Try
                ' This runs outside the inner Try. A failure here goes back to the caller, and the
                ' drawing's presentations are not searched.
                strDrawVersion = oDrawDoc.SoftwareVersionSaved.DisplayVersion.Substring(0, 4)

                Try
                    ' add drawing to the list of referenced files
                    ' to be migrated later
                    If CInt(strDrawVersion) < CInt(strTargetVersion) Then
                        ' A drawing can be reached from several models, and this check keeps it to one
                        ' row.
                        If (MigrateListDrawings.Contains(oDrawDoc.FullFileName)) Then
                            'the file is alredy on the list
                        Else
                            ' add to list of drawings
                            Dim oLVI As ListViewItem = lvwFiles.Items.Add(oDrawDoc.FullFileName)
                            If Path.GetExtension(oDrawDoc.FullFileName) = ".idw" Then
                                oLVI.ImageIndex = 5
                            Else
                                oLVI.ImageIndex = 4
                            End If
                            oLVI.SubItems.Add(oDrawDoc.SoftwareVersionSaved.DisplayVersion)
                            ' add to array of files to be migrated
                            MigrateListDrawings.Add(oDrawDoc.FullFileName)


                            If IsFileReadOnly(oDrawDoc.FullFileName) Then
                                oLVI.ForeColor = Color.Red
                                oLVI.SubItems(1).ForeColor = Color.Red
                                bReadOnlyDrawings = True
                            End If
                        End If ' contains 
                    End If ' older release of inventor
                Catch e As Exception

                End Try
                ' look for IPN file 
                ' will add only IPN files that need to be migrated
                FindPresentationFile(oDrawDoc)

            Finally
                ' The drawing was opened invisibly for reading only, so it is closed without
                ' saving, also when a failure goes back to the caller.
                oDrawDoc.Close(False)
            End Try
        End If  ' - file not FOUND

    End Sub

    ''' <summary>
    ''' Only presentations the drawing references are checked. NeedsMigrating is used here instead
    ''' of the version-number comparison.
    ''' </summary>
    Public Sub FindPresentationFile(oDrawdoc As DrawingDocument)

        Dim oPresentationDoc As PresentationDocument = Nothing
        ' look at *each* referenced IPN file in assembly

        For Each oFileDesc As FileDescriptor In oDrawdoc.File.ReferencedFileDescriptors
            ' Case-sensitive, so ".IPN" references are not checked.
            If Path.GetExtension(oFileDesc.FullFileName) = ".ipn" Then
                oPresentationDoc = IV.Documents.Open(oFileDesc.FullFileName, False)
                ' only add files that need to be migrated
                ' otherwise may try to migrate a file from a newer version of inventor
                If oPresentationDoc.NeedsMigrating Then
                    ' if file is already targeted migrate make sure not to add it again
                    If (MigrateListDrawings.Contains(oPresentationDoc.FullFileName)) Then
                        'the file is alredy listed 
                    Else
                        ' add to list of drawings
                        Dim oLVI As ListViewItem = lvwFiles.Items.Add(oPresentationDoc.FullFileName)
                        oLVI.ImageIndex = 6
                        oLVI.SubItems.Add(oPresentationDoc.SoftwareVersionSaved.DisplayVersion)
                        ' add to array of files to be migrated
                        MigrateListDrawings.Add(oPresentationDoc.FullFileName)

                        If IsFileReadOnly(oPresentationDoc.FullFileName) Then
                            oLVI.ForeColor = Color.Red
                            oLVI.SubItems(1).ForeColor = Color.Red
                            bReadOnlyDrawings = True
                        End If
                    End If
                End If

                oPresentationDoc.Close(False)

            End If

        Next

    End Sub
    ''' <summary>
    ''' The match is a case-sensitive substring test. A library path "C:\Lib" also matches
    ''' "C:\Library\a.ipt".
    ''' </summary>
    Function isLibraryFile(strBestandsnaam As String) ' Function which determines whether a Filename is in the Library Search Path

        Dim oLibPaths(0) As String
        Dim oLibDesc(0) As String
        Dim numLibPaths As Long
        Dim Index As Long
        Dim boolResult As Boolean

        ' The API fills the arrays and the count by reference, so their initial size of one does
        ' not matter.
        Call IV.FileLocations.Libraries(numLibPaths, oLibDesc, oLibPaths) ' get libraries is not devided in Libraries by typ of library
        boolResult = False
        If numLibPaths > 0 Then ' libpath not 0 then check

            For Index = 0 To numLibPaths - 1 Step 1
                If strBestandsnaam.Contains(oLibPaths(Index)) Then
                    ' Item is stored in a library tree 
                    boolResult = True

                End If
            Next Index
        End If
        Return boolResult
    End Function

    Public Function IsFileReadOnly(ByVal FileName As String) As Boolean
        Return New System.IO.FileInfo(FileName).IsReadOnly
    End Function
    
    ''' <summary>
    ''' Clears the list before filling it. The assembly itself comes first, and rows get no icon
    ''' index unless one is set.
    ''' </summary>
    Public Sub LoadDesignFiles(ByVal oADoc As AssemblyDocument)
        MigrateListDrawings.Clear() 'Flush list
        If oADoc.NeedsMigrating Then

            Dim oLVI As ListViewItem = lvwFiles.Items.Add(oADoc.FullFileName)
            If oADoc.DocumentSubType.DocumentSubTypeID = "{28EC8354-9024-440F-A8A2-0E0E55D635B0}" Then ' weldment
            End If

            oLVI.SubItems.Add(oADoc.SoftwareVersionSaved.DisplayVersion)
            MigrateListDrawings.Add(oADoc.FullFileName)
        End If


        Dim oDocs As DocumentsEnumerator = oADoc.AllReferencedDocuments
        For Each oDoc As Document In oDocs

            ' only check files that are NOT in library path
          
            If Not isLibraryFile(oDoc.FullFileName) Then

                ' AndAlso keeps ComponentDefinition from being read on non-part documents. CObj
                ' makes that member late-bound. Content Center members are skipped.
                If Not (oDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject _
                        AndAlso CObj(oDoc).ComponentDefinition.isContentMember) Then
                    


                    If oDoc.NeedsMigrating Then ' only check files that need to be migrated
                        If Not (MigrateListDrawings.Contains(oDoc.FullFileName)) Then
                            Dim oLVI As ListViewItem = lvwFiles.Items.Add(oDoc.FullFileName)

                            If oDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                                If oDoc.DocumentSubType.DocumentSubTypeID = "{9C464203-9BAE-11D3-8BAD-0060B0CE6BB4}" Then
                                    oLVI.ImageIndex = 2

                                Else
                                    oLVI.ImageIndex = 1
                                End If

                            ElseIf oDoc.DocumentSubType.DocumentSubTypeID = "{28EC8354-9024-440F-A8A2-0E0E55D635B0}" Then ' weldment
                                oLVI.ImageIndex = 3
                            Else
                                oLVI.ImageIndex = 0 'assembly icon
                            End If

                            oLVI.SubItems.Add(oDoc.SoftwareVersionSaved.DisplayVersion)

                            ' add to array of files to be migrated
                            MigrateListDrawings.Add(oDoc.FullFileName)

                            If IsFileReadOnly(oDoc.FullFileName) Then
                                oLVI.ForeColor = Color.Red
                                oLVI.SubItems(1).ForeColor = Color.Red
                                bReadOnlyDocs = True
                            End If

                        End If  ' contains
                    End If  ' needs migrating

                End If  ' content center part

            End If ' library fie
        Next

        ' Sizes the version column to fit its header.
        lvwFiles.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.HeaderSize)
        TSFileStatusExport.Text = CStr(MigrateListDrawings.Count) & " Files"
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' The button's DialogResult is OK, so a modally shown form closes after this handler returns.
    ''' </summary>
    Private Sub btnMigrate_Click(sender As Object, e As EventArgs) Handles btnMigrate.Click
        migrateStatus = 0 'default value (Normal update)
        '0 Normal Update
        '1 Update with .ipj errors
        '2 Update with .iam errors
        Dim ignoreList = New List(Of String)
        Dim DocVer As String = IV.SoftwareVersion.DisplayName
        lblProgressExport.Refresh()
        TSProgressBar1.Minimum = 0
        TSProgressBar1.Step = 1     ' progress bar increment
        TSProgressBar1.Maximum = MigrateListDrawings.Count
        lblProgressExport.Text = "Migrating..." ' show some feedback

        bSilentOperation = IV.SilentOperation
        IV.SilentOperation = True
        Dim iamErrorFiles As Integer = 0
        Dim ipjErrorFiles As Integer = 0
        Dim oDoc As Document = Nothing
        For Each oListItem As ListViewItem In Me.lvwFiles.Items
            ' The bar steps for every row, skipped rows included, so it ends at the row count.
            TSProgressBar1.PerformStep()
            ' Checked rows are skipped only while chkIgnore is ticked. Otherwise they are migrated
            ' like the rest.
            If oListItem.Checked And chkIgnore.Checked Then
                ignoreList.Add(oListItem.Text)
            Else
               
                Try
                    ' Reset before Open, so that a failing Open leaves no earlier row's document
                    ' for the Catch to count or close.
                    oDoc = Nothing
                    oDoc = IV.Documents.Open(oListItem.Text, False)
                    oDoc.Save()
                    ' The active assembly stays open, because it is the document the user is
                    ' working in.
                    If Not oListItem.Text = oADoc.FullFileName Then
                        oDoc.Close(False)
                    End If
                    ' Gray, plus the current version name, marks a file as saved in this release.
                    oListItem.ForeColor = Color.Gray
                    oListItem.SubItems(1).Text = DocVer
                    oListItem.SubItems(1).ForeColor = Color.Gray
                Catch ex As Exception
                    ' Failing assemblies, and failing parts that have sketches, count as iam
                    ' errors. Failing parts without sketches count as nothing. All other types
                    ' count as ipj errors. A file that did not open is not counted.
                    If oDoc IsNot Nothing Then
                        If oDoc.DocumentType = Inventor.DocumentTypeEnum.kAssemblyDocumentObject Then
                            'increse 'iamErrorFiles'
                            iamErrorFiles += 1
                        ElseIf oDoc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
                            If CType(oDoc, PartDocument).ComponentDefinition.Sketches.Count > 0 Then
                                ' increse 'iamErrorFiles'
                                iamErrorFiles += 1
                            End If
                        Else
                            'Increse ipjErrorFiles
                            ipjErrorFiles += 1
                        End If

                        ' The active assembly stays open here too, as on success.
                        If Not oListItem.Text = oADoc.FullFileName Then
                            oDoc.Close(False)
                        End If
                    End If
                    oListItem.ForeColor = Color.Red
                    oListItem.SubItems(1).ForeColor = Color.Red


                End Try

        
            End If


        Next

        If ignoreList.Count > 0 Then
            _ignoreList = WriteToTempFile(ignoreList)
        End If


            ' iam errors win. For example, 1 iam error and 3 ipj errors give 2.
            If iamErrorFiles > 0 Then
                'Set migrateStatus to 2 (iam Error)
                migrateStatus = 2
            ElseIf ipjErrorFiles > 0 Then
                'Set migrateStatus to 1 (ipj Error)
                migrateStatus = 1
            End If

        'Delete Temp File
        If File.Exists(oNotMigratedList) Then
            ' oNotMigratedList is only set in drawing-only mode. File.Exists returns False for
            ' Nothing.
            Try
                File.Delete(oNotMigratedList)
            Catch ex As Exception
                ' no need to do anything here
            End Try
        End If

        lblProgressExport.Text = "Ready!"
        IV.SilentOperation = bSilentOperation
        TSProgressBar1.Value = 0

    End Sub
    Function WriteToTempFile(Data As List(Of String)) As String
        ' GetTempFileName creates an empty file, which is then opened for appending.
        Dim filePath = Path.GetTempFileName
        Dim IOStream As New FileStream(filePath, FileMode.Append, FileAccess.Write)
        Dim IOWriter As New StreamWriter(IOStream)

        IOWriter.BaseStream.Seek(0, SeekOrigin.End)
        For Each Line As String In Data
            IOWriter.WriteLine(Line)
        Next
        IOWriter.Flush()
        IOWriter.Close()
        Return filePath
    End Function
    Private Sub picWarning_MouseHover(sender As Object, e As EventArgs) Handles picWarning.MouseHover
        Dim sText As String

        tt1.ToolTipTitle = "Warning:"
        tt1.ToolTipIcon = ToolTipIcon.Warning

        sText = "Some files are read-only and cannot be migrated to the current release of Inventor." & vbCrLf &
        "Please disable read-only and retry."
        tt1.SetToolTip(picWarning, sText)
    End Sub

    Public Function LoadBitmapNoLock(ByVal fullPath As String) As System.Drawing.Bitmap
        ' The bytes are read first so the file is not held open. The Bitmap copy detaches the
        ' image from the stream, which the Using block then disposes.
        Dim rawData = System.IO.File.ReadAllBytes(fullPath)
        Using imageFile As System.Drawing.Image = System.Drawing.Image.FromStream(New MemoryStream(rawData))
            Return New System.Drawing.Bitmap(imageFile)
        End Using
    End Function
    ''' <summary>
    ''' This function return Icon file
    ''' </summary>
    ''' <param name="pathIco"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIconAsIcon(ByVal pathIco As String) As System.Drawing.Icon

        ' Returns Nothing when the file is missing, and the form then keeps its default icon.
        If IO.File.Exists(pathIco) Then
            Using iconFile As New IO.FileStream(pathIco, IO.FileMode.Open, IO.FileAccess.Read)
                Return New Icon(iconFile)
            End Using
        Else
            Return Nothing
        End If

    End Function

End Class
