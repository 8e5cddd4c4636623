' Decides whether the active Inventor assembly and the files it references need migrating to the
' current release, asks the user, and opens the migration form, returning an integer status to the
' caller. CheckMigration first collects referenced files that need migrating, leaving out library
' files and content center parts. Only when none are found does it look for a
' NotMigratedDrawings.txt list beside the assembly and offer drawing migration. IV must be set
' before any method runs. isLibraryFile reads the project library paths, and CheckSuppressing
' counts suppressed leaf components.
Option Explicit On
Imports Inventor
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security

Public Class MigrationManager
    Dim oDoc As Document
    Public ReadOnly Property ignoreList As String
        Get
            Return _ignoreList
        End Get
    End Property
    Private MigrateList As New ArrayList
    ''' <summary>
    ''' Set only when the file migration form closes with OK, so after a No, a Cancel or a drawing
    ''' run it keeps its earlier value, which starts as Nothing.
    ''' </summary>
    Private _ignoreList As String = Nothing
    Dim oADoc As AssemblyDocument
    Private _IV As Inventor.Application
    Public Property IV() As Inventor.Application
        Get
            Return _IV
        End Get
        Set(value As Inventor.Application)
            _IV = value
        End Set
    End Property
    Dim _CommonFilesPath As String
    Public Property CommonFilesPath() As String
        Get
            Return _CommonFilesPath
        End Get
        Set(value As String)
            _CommonFilesPath = value
        End Set
    End Property

    Function CheckMigration() As Integer
        ' Assigning to an AssemblyDocument field requires the active edit document to be an
        ' assembly.
        oADoc = IV.ActiveEditDocument
        Dim oDocRef As DocumentsEnumerator
        oDocRef = oADoc.AllReferencedDocuments
        ' Clearing first stops files from earlier calls being counted again.
        MigrateList.Clear()
        If oADoc.NeedsMigrating Then
            MigrateList.Add(oADoc.FullFileName)
        End If

        For Each oDoc As Document In oDocRef
            If isLibraryFile(oDoc.FullFileName) Then
                Continue For
            End If
            ' AndAlso makes sure isContentMember is read only for part documents; content center
            ' parts are never offered for migration.
            If (oDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject) AndAlso (oDoc.ComponentDefinition.isContentMember) Then
                ' skip this doc
                Continue For
            ElseIf oDoc.NeedsMigrating Then
                ' Prevents duplicates, such as a file that was already added or is referenced more
                ' than once.
                If Not MigrateList.Contains(oDoc.FullFileName) Then
                    MigrateList.Add(oDoc.FullFileName)
                End If
            End If

        Next

        ' When any files need migrating, this block always returns, so the drawing check is
        ' skipped for this call.
        If MigrateList.Count > 0 Then
            Dim MessageBoxChoice As DialogResult
            MessageBoxChoice = MessageBox.Show(MigrateList.Count & " files are not migrated to the current release." & vbCrLf &
                "   Press YES to migrate" & vbCrLf & "   Press NO to continue", "Migrating Files", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Select Case MessageBoxChoice
                Case DialogResult.Yes
                    Dim frmFiles As New frmMigration With {
                        .IV = IV,
                        .oDrawingMig = False,
                        .CommonFilesPath = CommonFilesPath
                    }
                    frmFiles.StartMigrationForm()

                    Dim oFilesResult As DialogResult = frmFiles.ShowDialog()
                    If oFilesResult = DialogResult.OK Then
                        _ignoreList = frmFiles.ignoreList
                        ' The status comes from the form; otherwise 3 means Cancel, 2 means No,
                        ' and 0 is used for other results.
                        Return frmFiles.migrateStatus
                    ElseIf oFilesResult = DialogResult.Cancel Then
                        Return 3
                    End If
                Case DialogResult.No
                    Return 2

            End Select
            Return 0
        End If

        Dim oIDWFilename As String = Nothing
        ' Any exception while building the path leaves the name as Nothing, which returns 0.
        Try
            ' Check for IDW list of files from study
            oIDWFilename = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(oADoc.FullFileName), "NotMigratedDrawings.txt")
        Catch ex As Exception

        End Try
        If oIDWFilename = Nothing Then
            Return 0
        ElseIf System.IO.File.Exists(oIDWFilename) Then
            Dim MessageBoxChoice As DialogResult
            ' The count is the number of lines in the file, so blank lines are counted too.
            MessageBoxChoice = MessageBox.Show(System.IO.File.ReadAllLines(oIDWFilename).Length & " drawing files are not migrated to the current release." & vbCrLf &
                "   Press YES to migrate" & vbCrLf & "   Press NO to continue", "Migrating Drawing Files", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Select Case MessageBoxChoice
                Case DialogResult.Yes
                    Dim frmDrawing As New frmMigration With {
                        .IV = IV,
                        .oDrawingMig = True,
                        .CommonFilesPath = CommonFilesPath
                    }
                    frmDrawing.StartMigrationForm()

                    Dim oDrawingResult As DialogResult = frmDrawing.ShowDialog()
                    If oDrawingResult = DialogResult.OK Then
                        ' Drawing migration returns 0 rather than the form's status and leaves
                        ' ignoreList unchanged.
                        Return 0
                    ElseIf oDrawingResult = DialogResult.Cancel Then
                        Return 3
                    End If
                Case DialogResult.No
                    Return 2

            End Select
        End If
        Return 0
    End Function
    Function CheckSuppressing() As Integer
        oADoc = IV.ActiveEditDocument
        ' Only leaf occurrences are enumerated, so the result is 0 when none of them are
        ' suppressed.
        Dim LeafOccurrences As ComponentOccurrencesEnumerator = oADoc.ComponentDefinition.Occurrences.AllLeafOccurrences
        Dim NumofSuppss As Integer
        For Each SingleOcc As ComponentOccurrence In LeafOccurrences
            If SingleOcc.Suppressed Then
                NumofSuppss += 1
            End If
        Next

        Return NumofSuppss
    End Function
    ''' <summary>
    ''' The function has no declared return type, so it returns a Boolean boxed as Object. A file
    ''' counts as library when any library path occurs anywhere in its full name, and every path is
    ''' checked even after a match.
    ''' </summary>
    Function isLibraryFile(ByVal strBestandsnaam As String)
        Dim sLibs() As String = New String(0) {}
        Dim lnumLibs As Long
        Dim sNames() As String = New String(0) {}
        ' Libraries fills the count, names and paths by reference, and runs again for every file
        ' that is checked.
        Call IV.FileLocations.Libraries(lnumLibs, sNames, sLibs)
        isLibraryFile = False
        If lnumLibs > 0 Then
            For lng As Long = 0 To lnumLibs - 1
                If strBestandsnaam.Contains(sLibs(lng)) Then
                    isLibraryFile = True
                End If
            Next
        End If
    End Function
End Class
