' Decides whether the assembly being edited in Inventor, or its drawings, still need migrating to
' the current release, and counts its suppressed leaf occurrences. CheckMigration gathers the
' edited document and the referenced documents that need migrating, skipping files under library
' paths (via isLibraryFile) and content parts, then asks the user and opens frmMigration. Only
' when no model file needs migrating does it look for a NotMigratedDrawings.txt beside the
' assembly to offer drawing migration. IV must be set before any call, and it returns 2 when the
' user declines, 3 on cancel, otherwise 0 or the form's status.
Imports Inventor

Public Class MigrationManager


    Private oDoc As Document
    ''' <summary>
    ''' Full file names to migrate; cleared at the start of each CheckMigration so results never
    ''' carry over between calls, and each name is kept once.
    ''' </summary>
    Private MigrateList As New ArrayList
    ''' <summary>
    ''' Stays Nothing until a model migration form closes with OK; drawing migration never sets it.
    ''' </summary>
    Private _ignoreList As String = Nothing
    Private oADoc As AssemblyDocument
    Private _IV As Inventor.Application
    Private _CommonFilesPath As String
    ReadOnly Property ignoreList As String
        Get
            Return _ignoreList
        End Get
    End Property


    Public Property IV() As Inventor.Application
        Get
            IV = _IV
        End Get
        Set(ByVal Value As Inventor.Application)
            _IV = Value
        End Set
    End Property

    Public Property CommonFilesPath As String
        Get
            Return _CommonFilesPath
        End Get
        Set(ByVal Value As String)
            _CommonFilesPath = Value
        End Set
    End Property

    Public Function CheckMigration() As Integer 'Het controleren op in IV te Migreren Bestanden
        oADoc = IV.ActiveEditDocument
        Dim oRefDocs As DocumentsEnumerator
        oRefDocs = oADoc.AllReferencedDocuments
        '************************************* »vers 72
        MigrateList.Clear()
        ' The edited document is checked on its own and added without the library or content test.
        If oADoc.NeedsMigrating Then
            MigrateList.Add(oADoc.FullFileName)
        End If
        '*************************************"
        For Each oRefDoc As Document In oRefDocs
            If Not isLibraryFile(oRefDoc.FullFileName) Then
                'Add the referenced document to the build list
                If oRefDoc.DocumentType <> DocumentTypeEnum.kPartDocumentObject OrElse Not oRefDoc.ComponentDefinition.isContentMember Then
                    If oRefDoc.NeedsMigrating Then
                        If MigrateList.Contains(oRefDoc.FullFileName) = False Then
                            MigrateList.Add(oRefDoc.FullFileName)
                        End If
                    End If
                End If
            End If
        Next

        ' Every path inside this block returns, so the drawing check below runs only when the list
        ' is empty.
        If MigrateList.Count > 0 Then ' «««««««««««««««««««««««««««««««««   « vers_72
            Dim intMigrationanswer As Windows.Forms.DialogResult
            intMigrationanswer = MessageBox.Show(MigrateList.Count & " files are not migrated to the current release." & vbCrLf &
                "   Press YES to migrate" & vbCrLf &
                "   Press NO to continue", "Migrating Files", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Select Case intMigrationanswer
                Case Windows.Forms.DialogResult.Yes
                    Dim frm As New frmMigration() With {
                        .IV = IV,
                        .oDrawingMig = False,
                        .CommonFilesPath = CommonFilesPath
                    }
                    frm.StartMigrationForm()
                    Select Case frm.ShowDialog()
                        Case Windows.Forms.DialogResult.OK
                            _ignoreList = frm.ignoreList
                            Return frm.migrateStatus
                        Case Windows.Forms.DialogResult.Cancel
                            Return 3
                    End Select

                Case Windows.Forms.DialogResult.No
                    Return 2
            End Select
            ' Reached when the dialog result is neither OK nor Cancel.
            Return 0
        End If
        ' ««««««««««««««««««««««««««« Drawing Migration ««««««««««««««««««««««««««««««   « vers_72
        Dim txtFileDTNM As String = Nothing
        Try
            ' If these path calls throw, for instance when FullFileName is empty, the exception is
            ' swallowed and the name stays Nothing, which leads to a return of 0.
            txtFileDTNM = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(oADoc.FullFileName), "NotMigratedDrawings.txt")
        Catch ex As Exception
        End Try

        If txtFileDTNM = Nothing Then
            Return 0
        ElseIf System.IO.File.Exists(txtFileDTNM) Then
            Dim intMigrationanswer As Windows.Forms.DialogResult
            ' The count shown is the number of lines in the text file, blank ones included; three
            ' lines give "3 drawing files".
            intMigrationanswer = MessageBox.Show(System.IO.File.ReadAllLines(txtFileDTNM).Length & " drawing files are not migrated to the current release." & vbCrLf &
                "   Press YES to migrate" & vbCrLf &
                "   Press NO to continue", "Migrating Drawing Files", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Select Case intMigrationanswer
                Case Windows.Forms.DialogResult.Yes
                    Dim frm As New frmMigration() With {
                        .IV = IV,
                        .oDrawingMig = True,
                        .CommonFilesPath = CommonFilesPath
                    }
                    frm.StartMigrationForm()
                    Select Case frm.ShowDialog()
                        Case Windows.Forms.DialogResult.OK
                            ' A finished drawing migration returns 0 rather than the form's
                            ' status.
                            Return 0
                        Case Windows.Forms.DialogResult.Cancel
                            Return 3
                    End Select
                Case Windows.Forms.DialogResult.No
                    Return 2
            End Select
        End If
        Return 0
    End Function

    Public Function CheckSuppressing() As Integer
        oADoc = IV.ActiveEditDocument
        Dim oAllLeafOccurrences As Inventor.ComponentOccurrencesEnumerator
        ' AllLeafOccurrences walks every level, so suppressed parts inside subassemblies are
        ' counted too; the edited document must be an assembly.
        oAllLeafOccurrences = oADoc.ComponentDefinition.Occurrences.AllLeafOccurrences
        Dim intSupressNum As Integer
        For Each oLeafOccurrence As ComponentOccurrence In oAllLeafOccurrences
            If oLeafOccurrence.Suppressed = True Then intSupressNum += 1
        Next
        Return intSupressNum
    End Function

    ''' <summary>
    ''' Returns True when any library path occurs anywhere in the name as a case-sensitive
    ''' substring; a library "C:\Lib" matches "C:\Lib\a.ipt" but also "C:\Library\b.ipt".
    ''' </summary>
    Public Function isLibraryFile(ByVal strBestandsnaam As String)
        Dim Titles(0) As String
        Dim FullPath(0) As String

        Dim numLRWSPaths As Long
        Dim blnIsLibraryFile As Boolean

        'All Workspacepaths

        IV.FileLocations.Libraries(numLRWSPaths, Titles, FullPath)

        blnIsLibraryFile = False

        ' With no library paths the loop is skipped and the file is treated as not a library file.
        If numLRWSPaths > 0 Then
            ' The loop does not stop at the first match; one match is enough to give True.
            For lRWSCounter As Long = 0 To numLRWSPaths - 1
                If strBestandsnaam.Contains(FullPath(lRWSCounter)) Then 'Is this file a part under Workspacepath we migrate it not!!
                    blnIsLibraryFile = True
                End If
            Next
        End If

        Return blnIsLibraryFile

    End Function

End Class
