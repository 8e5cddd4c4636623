' Lists the files of the active assembly that were saved in an older release and migrates each one
' by opening it invisibly and saving it. StartMigrationForm needs IV and CommonFilesPath set
' first; it fills the list view through LoadDesignFiles, then adds drawings through FindDrawings
' when oDrawingMig is set. Drawings and presentations are found either from a
' NotMigratedDrawings.txt list beside the assembly or by looking beside each model.
' MigrateListDrawings is shared by the loaders to keep each path to one row. btnMigrate_Click then
' saves each row, writes ignored rows to a temp file and reports failures through migrateStatus.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Windows.Forms
Imports Inventor
Public Class frmMigration
    ''' <summary>
    ''' Top assembly taken from the active edit document in StartMigrationForm; btnMigrate_Click
    ''' never closes this document and FindDrawings locates the not-migrated list beside it.
    ''' </summary>
    Private oADoc As AssemblyDocument = Nothing
    Dim strAppName As String = My.Resources.strAppName
    ''' <summary>
    ''' Full paths of files listed by the loaders, used to skip duplicates, give the status count
    ''' and set the migration progress maximum; rows read from the not-migrated list are not added
    ''' here.
    ''' </summary>
    Dim MigrateListDrawings As New ArrayList
    ''' <summary>
    ''' Set only by the no-argument branch of FindDrawings; while it is still Nothing, File.Exists
    ''' returns False and btnMigrate_Click deletes nothing.
    ''' </summary>
    Dim oNotMigratedList As String = Nothing
    ''' <summary>
    ''' Set when a listed model or drawing row is coloured red as read-only; either flag makes
    ''' StartMigrationForm show the warning picture.
    ''' </summary>
    Dim bReadOnlyDocs As Boolean
    Dim bReadOnlyDrawings As Boolean
    ''' <summary>
    ''' Holds the application's SilentOperation value so each long operation can restore it after
    ''' forcing it on.
    ''' </summary>
    Dim bSilentOperation As Boolean
    ''' <summary>
    ''' Receives the temp file path of rows skipped during migration; btnMigrate_Click writes it
    ''' through the backing field because a local variable there has the same name.
    ''' </summary>
    Public Property ignoreList As String
    Friend Property CommonFilesPath As String
    Friend Property IV As Inventor.Application
    Friend Property oDrawingMig As Boolean
    ''' <summary>
    ''' 0 when no counted failure happened, 1 when only drawing-type files failed, 2 when an
    ''' assembly or sketched part failed.
    ''' </summary>
    Friend Property migrateStatus As Integer

#Region " Methods "
    ''' <summary>
    ''' Order matters: design files are listed first, so the drawing search that follows can skip
    ''' paths already in MigrateListDrawings. With oDrawingMig, FindDrawings reads the list file,
    ''' and a missing file raises an exception from the StreamReader that is not caught here.
    ''' </summary>
    Public Overloads Sub StartMigrationForm()
        lblProgressExport.Text = "Loading..."
        oADoc = IV.ActiveEditDocument
        Me.Text = strAppName & " [" & System.IO.Path.GetFileName(oADoc.FullFileName) & "]"
        LoadDesignFiles(oADoc)
        If oDrawingMig Then
            btnFindDrawings.Enabled = False
            FindDrawings()
        End If
        ' The warning picture appears only if some row was marked read-only; the icon is read
        ' through LoadBitmapNoLock so the file stays unlocked.
        If bReadOnlyDocs Or bReadOnlyDrawings Then picWarning.Image = LoadBitmapNoLock(IO.Path.Combine(CommonFilesPath, "Warning24.ico"))
        lblProgressExport.Text = "Ready!"
        ' GetIconAsIcon gives Nothing when the icon file is absent, leaving the form with no
        ' custom icon.
        Me.Icon = GetIconAsIcon(IO.Path.Combine(CommonFilesPath, "LogoTORTEZA.ico"))
    End Sub
    ''' <summary>
    ''' Searches beside the top assembly and then beside every non-library referenced document; a
    ''' failure for one document is swallowed so the search moves on. The button is disabled
    ''' afterwards, so the search runs once per form.
    ''' </summary>
    Private Sub btnFindDrawings_Click(sender As Object, e As EventArgs) Handles btnFindDrawings.Click
        lblProgressExport.Refresh()
        TSProgressBar1.Minimum = 0
        TSProgressBar1.Step = 1
        lblProgressExport.Text = "Wait..."

        ' Silent mode keeps Inventor dialogs from interrupting while drawings are opened one after
        ' another.
        bSilentOperation = IV.SilentOperation
        IV.SilentOperation = True

        Try
            Call FindDrawings(oADoc)
        Catch ex As Exception
        End Try
        Dim oDocs As DocumentsEnumerator = oADoc.AllReferencedDocuments
        ' The maximum counts library documents as well, and the bar steps for them too, so it
        ' still reaches its end.
        TSProgressBar1.Maximum = oDocs.Count
        For Each oDoc As Document In oDocs
            TSProgressBar1.PerformStep()
            If Not isLibraryFile(oDoc.FullFileName) Then
                Try
                    Call FindDrawings(oDoc)
                Catch ex As Exception
                End Try
            End If
        Next
        TSFileStatusExport.Text = MigrateListDrawings.Count & " Files"
        lblProgressExport.Text = "Ready!"

        IV.SilentOperation = bSilentOperation
        btnFindDrawings.Enabled = False

        TSProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Looks for a drawing with the model's base name in the model's folder, .idw first. For
    ''' C:\p\a.ipt it tries C:\p\a.idw, then C:\p\a.dwg; a .dwg that Inventor does not recognise
    ''' triggers a message, and Nothing is returned.
    ''' </summary>
    Private Function FindDrawingFile(ByVal fullFilename As String)
        Dim strDrawingName As String = Nothing
        strDrawingName = System.IO.Path.GetDirectoryName(fullFilename) & "\" & System.IO.Path.GetFileNameWithoutExtension(fullFilename) & ".idw"
        If Not System.IO.File.Exists(strDrawingName) Then
            strDrawingName = System.IO.Path.GetDirectoryName(fullFilename) & "\" & System.IO.Path.GetFileNameWithoutExtension(fullFilename) & ".dwg"
            If System.IO.File.Exists(strDrawingName) Then
                If Not IV.FileManager.IsInventorDWG(strDrawingName) Then
                    MessageBox.Show(System.IO.Path.GetFileName(strDrawingName) & " is not an Inventor DWG!" & vbCrLf & _
                                    "press OK to continue.", strDrawingName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    strDrawingName = Nothing
                End If
            Else
                strDrawingName = Nothing
            End If
        End If
        FindDrawingFile = strDrawingName
    End Function
    'Find the Drawing file not yet migrated(assumption is that the drawing and the Model are in the same folder)
    Public Sub FindDrawings(Optional ByVal oDoc As Document = Nothing)
        Dim strDrawName As String = Nothing
        Dim oDrawingDocument As DrawingDocument = Nothing
        Dim strVersion As String = Nothing
        ' Only the first four characters of the running version are compared; both prefixes go
        ' through CInt, and a prefix that is not numeric makes CInt throw, which the inner Try
        ' swallows, so that drawing is not listed.
        Dim strActiveVersion = IV.SoftwareVersion.DisplayVersion.Substring(0, 4)

        ' Without a document, every path in the list file is listed if it opens, with no version
        ' test and no duplicate check, and the method returns early.
        If oDoc Is Nothing Then
            ' Counts every line read, including drawings that failed to open, so the status count
            ' can exceed the rows added.
            Dim i As Integer = Nothing
            oNotMigratedList = System.IO.Path.GetDirectoryName(oADoc.FullFileName) & "\NotMigratedDrawings.txt"
            Dim file As System.IO.StreamReader = New System.IO.StreamReader(oNotMigratedList)
            bSilentOperation = IV.SilentOperation
            IV.SilentOperation = True
            While file.Peek <> -1
                i += 1
                strDrawName = file.ReadLine
                Try
                    ' Each drawing is opened invisibly only to read its saved version, then closed
                    ' without saving. A drawing that does not open is left out of the list.
                    oDrawingDocument = IV.Documents.Open(strDrawName, False)
                    Dim item As ListViewItem = lvwFiles.Items.Add(oDrawingDocument.FullFileName)
                    If System.IO.Path.GetExtension(oDrawingDocument.FullFileName) = ".idw" Then
                        item.ImageIndex = 5
                    Else
                        item.ImageIndex = 4
                    End If
                    item.SubItems.Add(oDrawingDocument.SoftwareVersionSaved.DisplayVersion)
                    If IsFileReadOnly(oDrawingDocument.FullFileName) Then
                        item.ForeColor = System.Drawing.Color.Red
                        item.SubItems(1).ForeColor = System.Drawing.Color.Red
                        bReadOnlyDrawings = True
                    End If
                    oDrawingDocument.Close(False)
                Catch ex As Exception
                End Try
            End While
            file.Close()
            TSFileStatusExport.Text = i & " Files"
            IV.SilentOperation = bSilentOperation
            Exit Sub
        End If
        'Checking Drawing file exists
        strDrawName = FindDrawingFile(oDoc.FullFileName)
        ' In VB, comparing a string to Nothing treats Nothing as an empty string, so both a
        ' Nothing and an empty result skip the search.
        If strDrawName <> Nothing Then
            ' Opened outside the Try, so an open failure bypasses the Finally and goes straight to
            ' the caller.
            oDrawingDocument = IV.Documents.Open(strDrawName, False)
            Try
                ' An exception here is not caught locally; the Finally closes the drawing and it
                ' reaches the caller's Try, which then moves on to the next model.
                strVersion = oDrawingDocument.SoftwareVersionSaved.DisplayVersion.Substring(0, 4)
                Try
                    If CInt(strVersion) < CInt(strActiveVersion) Then
                        ' A drawing shared by several models is reached once per model; this check
                        ' keeps it to one row.
                        If Not MigrateListDrawings.Contains((oDrawingDocument.FullFileName)) Then
                            Dim item As ListViewItem = lvwFiles.Items.Add(oDrawingDocument.FullFileName)
                            If System.IO.Path.GetExtension(oDrawingDocument.FullFileName) = ".idw" Then
                                item.ImageIndex = 5
                            Else
                                item.ImageIndex = 4
                            End If
                            item.SubItems.Add(oDrawingDocument.SoftwareVersionSaved.DisplayVersion)
                            MigrateListDrawings.Add(oDrawingDocument.FullFileName)
                            If IsFileReadOnly(oDrawingDocument.FullFileName) Then
                                item.ForeColor = System.Drawing.Color.Red
                                item.SubItems(1).ForeColor = System.Drawing.Color.Red
                                bReadOnlyDrawings = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try

                'Checking presentation files
                FindPresentationFile(oDrawingDocument)

            Finally
                ' Closing without saving leaves the drawing unchanged; migration happens only in
                ' btnMigrate_Click.
                oDrawingDocument.Close(False)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Walks the drawing's referenced file descriptors and opens each with an .ipn extension
    ''' invisibly, listing it only when Inventor reports it needs migrating. The extension test is
    ''' case-sensitive, and every opened presentation is closed unsaved.
    ''' </summary>
    Public Sub FindPresentationFile(ByVal oDrawdoc As DrawingDocument)
        Dim oPartPresentationDocument As PresentationDocument = Nothing
        'Checking presentation files
        For Each refDocDesc As Inventor.FileDescriptor In oDrawdoc.File.ReferencedFileDescriptors
            If System.IO.Path.GetExtension(refDocDesc.FullFileName) = ".ipn" Then
                oPartPresentationDocument = IV.Documents.Open(refDocDesc.FullFileName, False)
                If oPartPresentationDocument.NeedsMigrating Then
                    If Not MigrateListDrawings.Contains((oPartPresentationDocument.FullFileName)) Then
                        Dim item As ListViewItem = lvwFiles.Items.Add(oPartPresentationDocument.FullFileName)
                        item.ImageIndex = 6
                        item.SubItems.Add(oPartPresentationDocument.SoftwareVersionSaved.DisplayVersion)
                        MigrateListDrawings.Add(oPartPresentationDocument.FullFileName)
                        If IsFileReadOnly(oPartPresentationDocument.FullFileName) Then
                            item.ForeColor = System.Drawing.Color.Red
                            item.SubItems(1).ForeColor = System.Drawing.Color.Red
                            bReadOnlyDrawings = True
                        End If
                    End If
                End If
                oPartPresentationDocument.Close(False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when the path contains any library folder reported by the project's file
    ''' locations. The test is a plain substring match, so a path holding that text anywhere counts;
    ''' with no library folders the result is False.
    ''' </summary>
    Public Function isLibraryFile(ByVal strBestandsnaam As String)
        'access the library file path and see if the idw is inside the library folder
        Dim lngLocCount As Long
        Dim strBaseDirs(0) As String
        Dim strLibDirs(0) As String
        Dim inFileLoc As Boolean = False
        ' The call fills the count and both arrays; the one-element arrays are only placeholders
        ' for it.
        IV.FileLocations.Libraries(lngLocCount, strBaseDirs, strLibDirs)
        If lngLocCount > 0 Then
            For l As Long = 0 To lngLocCount - 1
                If strBestandsnaam.Contains(strLibDirs(l)) Then
                    inFileLoc = True
                End If
            Next l
        End If
        'Check if the file is in the libraries folder
        Return inFileLoc
    End Function
    Public Function IsFileReadOnly(ByVal FileName As String) As Boolean
        Return New System.IO.FileInfo(FileName).IsReadOnly
    End Function
    ''' <summary>
    ''' Clears the duplicate tracker but not the list view, so a second call would add rows beside
    ''' the old ones. The top assembly row gets no image index and no read-only check, unlike
    ''' referenced documents.
    ''' </summary>
    Public Sub LoadDesignFiles(ByVal oADoc As AssemblyDocument)
        MigrateListDrawings.Clear()

        'Attach the ASSEMBLY file name
        If oADoc.NeedsMigrating Then
            Dim item As ListViewItem = lvwFiles.Items.Add(oADoc.FullFileName)
            If oADoc.DocumentSubType.DocumentSubTypeID = "{28EC8354-9024-440F-A8A2-0E0E55D635B0}" Then
            Else
            End If
            item.SubItems.Add(oADoc.SoftwareVersionSaved.DisplayVersion)
            MigrateListDrawings.Add(oADoc.FullFileName)
        End If
        Dim oDocs As DocumentsEnumerator = oADoc.AllReferencedDocuments
        For Each oDoc As Document In oDocs
            'skip the migration of the standard parts
            If isLibraryFile(oDoc.FullFileName) Then
                Continue For
            End If
            ' A part whose component definition reports isContentMember is skipped, like library
            ' files.
            If oDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject AndAlso oDoc.ComponentDefinition.isContentMember Then
                Continue For
            End If
            If oDoc.NeedsMigrating Then
                If Not MigrateListDrawings.Contains((oDoc.FullFileName)) Then
                    Dim item As ListViewItem = lvwFiles.Items.Add(oDoc.FullFileName)
                    ' The image index comes from the document type and subtype: two for parts, two
                    ' for other documents.
                    If oDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                        If oDoc.DocumentSubType.DocumentSubTypeID = "{9C464203-9BAE-11D3-8BAD-0060B0CE6BB4}" Then
                            item.ImageIndex = 2
                        Else
                            item.ImageIndex = 1
                        End If
                    Else
                        If oDoc.DocumentSubType.DocumentSubTypeID = "{28EC8354-9024-440F-A8A2-0E0E55D635B0}" Then
                            item.ImageIndex = 3
                        Else
                            item.ImageIndex = 0
                        End If
                    End If
                    item.SubItems.Add(oDoc.SoftwareVersionSaved.DisplayVersion)
                    MigrateListDrawings.Add(oDoc.FullFileName)
                    If IsFileReadOnly(oDoc.FullFileName) Then
                        item.ForeColor = System.Drawing.Color.Red
                        item.SubItems(1).ForeColor = System.Drawing.Color.Red
                        bReadOnlyDocs = True
                    End If
                End If
            End If
        Next

        ' Sizes the version column to its header text after all rows are in.
        lvwFiles.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.HeaderSize)
        TSFileStatusExport.Text = MigrateListDrawings.Count & " Files"
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each unskipped row is opened invisibly and saved, which stores it in the running release. A
    ''' failure leaves the row red and is counted by kind for migrateStatus; a saved row turns gray
    ''' and shows the new version name.
    ''' </summary>
    Private Sub btnMigrate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMigrate.Click
        migrateStatus = 0
        Dim ignoreList As New List(Of String)
        ' DisplayName, not DisplayVersion, is what saved rows show in the version column.
        Dim strVersion As String = IV.SoftwareVersion.DisplayName
        lblProgressExport.Refresh()
        TSProgressBar1.Minimum = 0
        TSProgressBar1.Step = 1
        TSProgressBar1.Maximum = MigrateListDrawings.Count
        lblProgressExport.Text = "Migrating..."
        Dim iCount_2D As Integer = Nothing
        Dim iCount_3D As Integer = Nothing
        bSilentOperation = IV.SilentOperation
        Dim oTempDoc As Document = Nothing
        IV.SilentOperation = True
        For Each item As ListViewItem In lvwFiles.Items()
            TSProgressBar1.PerformStep()
            ' Checked rows are skipped only while chkIgnore is ticked; otherwise checked rows are
            ' saved like the rest.
            If item.Checked And chkIgnore.Checked Then
                ignoreList.Add(item.Text)
                Continue For
            End If
            Try
                ' Reset each pass so the Catch classifies only a document opened in this
                ' iteration; if Open itself fails the failure is not counted.
                oTempDoc = Nothing
                oTempDoc = IV.Documents.Open(item.Text, False)
                oTempDoc.Save()
                If item.Text <> oADoc.FullFileName Then
                    oTempDoc.Close(False)
                End If
            Catch ex As Exception
                ' Assemblies count as 3D, parts count as 3D only if they have sketches, parts
                ' without sketches are not counted, and any other type counts as 2D.
                If oTempDoc IsNot Nothing Then
                    If oTempDoc.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                        iCount_3D += 1
                    Else
                        If oTempDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                            If CType(oTempDoc, PartDocument).ComponentDefinition.Sketches.Count > 0 Then
                                iCount_3D += 1
                            End If
                        Else
                            iCount_2D += 1
                        End If
                    End If
                    ' The top assembly stays open here too, as on success.
                    If item.Text <> oADoc.FullFileName Then
                        oTempDoc.Close(False)
                    End If
                End If
                ' The row stays red with its old version; only saved rows turn gray below.
                item.ForeColor = System.Drawing.Color.Red
                item.SubItems(1).ForeColor = System.Drawing.Color.Red
                Continue For
            End Try
            item.ForeColor = System.Drawing.Color.Gray
            item.SubItems(1).Text = strVersion
            item.SubItems(1).ForeColor = System.Drawing.Color.Gray
        Next
        If ignoreList.Count > 0 Then
            ' Set only when something was skipped; otherwise the property keeps whatever value it
            ' had before.
            _ignoreList = WriteToTempFile(ignoreList)
        End If
        ' A 3D failure outranks 2D ones: one failed assembly gives 2 even if drawings also failed.
        If iCount_3D > 0 Then
            migrateStatus = 2
        Else
            If iCount_2D > 0 Then
                migrateStatus = 1
            End If
        End If

        'delete the file (if it exists)
        If System.IO.File.Exists(oNotMigratedList) Then
            Try
                System.IO.File.Delete(oNotMigratedList)
            Catch ex As Exception
            End Try
        End If

        lblProgressExport.Text = "Ready!"
        IV.SilentOperation = bSilentOperation
        TSProgressBar1.Value = 0
    End Sub
    ''' <summary>
    ''' GetTempFileName creates an empty file, which is opened for appending; each entry is written
    ''' as its own line and the path is returned for the caller to read.
    ''' </summary>
    Function WriteToTempFile(ByVal Data As List(Of String)) As String

        Dim tempPath As String = System.IO.Path.GetTempFileName()
        Dim fileStream As New System.IO.FileStream(tempPath, System.IO.FileMode.Append, System.IO.FileAccess.Write)
        Dim file As System.IO.StreamWriter = New System.IO.StreamWriter(fileStream)
        file.BaseStream.Seek(0, System.IO.SeekOrigin.End)
        For Each line As String In Data
            file.WriteLine(line)
        Next

        file.Flush()
        file.Close()
        Return tempPath
    End Function
    ''' <summary>
    ''' The tooltip text is attached on hover, so it appears from the first hover onward.
    ''' </summary>
    Private Sub picWarning_MouseHover(sender As Object, e As EventArgs) Handles picWarning.MouseHover
        tt1.ToolTipTitle = "Warning:"
        tt1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
        ' tool tip will be "shown" for the associated control
        Dim txt As String = "Some files are read-only and cannot be migrated to the current release of Inventor." & _
               vbCrLf & "Please disable read-only and retry."
        tt1.SetToolTip(picWarning, txt)
    End Sub
    ''' <summary>
    ''' Reading the bytes into memory leaves the file unlocked; the Bitmap copy is returned because
    ''' an image from FromStream depends on its stream, which is disposed here.
    ''' </summary>
    Public Function LoadBitmapNoLock(fullPath As String) As System.Drawing.Bitmap
        Dim byteBuffer() As Byte
        byteBuffer = IO.File.ReadAllBytes(fullPath)
        Using img As System.Drawing.Image = System.Drawing.Image.FromStream(New IO.MemoryStream(byteBuffer))
            Return New System.Drawing.Bitmap(img)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when the file does not exist instead of raising an exception.
    ''' </summary>
    Public Function GetIconAsIcon(ByVal pathIco As String) As System.Drawing.Icon
        If IO.File.Exists(pathIco) Then
            Using fs = New IO.FileStream(pathIco, IO.FileMode.Open, IO.FileAccess.Read)
                Return New System.Drawing.Icon(fs)
            End Using
        Else
            Return Nothing
        End If
    End Function


#End Region

End Class
