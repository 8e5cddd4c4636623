' Sets up the copy-design window from its launch arguments and saved settings. The constructor
' needs exactly 13 command-line arguments, stores them in shared state, reads the library and
' workgroup list files and restores saved options. The Shown handler then opens the assembly
' through Apprentice Server, fills the grid, deals with drawings that are not migrated, and
' enables controls according to the migration code and the license flag. Load restores the window
' position and closes the form if the constructor found the assembly missing, and FormClosed saves
' the grid sorting and may send the new assembly path to Inventor.
Imports System.IO
Imports WaitWnd

Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Gives the software version used to build oInvVersion and opens the assembly document in the
    ''' Shown handler.
    ''' </summary>
    Private apprenticeServer As New Inventor.ApprenticeServerComponent
    Private strAppName As String = My.Resources.strAppName
    Private AllPartsList As New ArrayList
    Private AllAssyList As New ArrayList
    Private AllLibraryList As New ArrayList
    Private AllCopiedList As New ArrayList
    Private AllipnList As New ArrayList
    Private CheckUsedRefs As New ArrayList
    Private CheckMultiUsedRefs As New ArrayList
    Private iAssemblyList As New ArrayList
    Private NotMigratedDrawingList As New ArrayList
    ''' <summary>
    ''' Filled in the constructor from the library list file, one (first, second) pair per line.
    ''' </summary>
    Private libraryList As New List(Of (String, String))
    ''' <summary>
    ''' Filled from the workgroup file in the same way as libraryList, with the two fields named.
    ''' </summary>
    Private workgroupList As New List(Of (wgName As String, wgPath As String))
    Private oContenCenterLibs As New ArrayList
    ''' <summary>
    ''' A 2 by 2 array, since VB bounds are inclusive (indices 0 and 1 in each dimension).
    ''' </summary>
    Private arrSchemes(1, 1) As String
    Private bUpdateNewDesign As Boolean = True
    Private TotalCopiedFiles As Integer = 0
    Private FindDrawingList As New ArrayList
    Private FindDrawingListCompare As New ArrayList
    ''' <summary>
    ''' Placed over the header of grid column 0 in the Shown handler and wired to
    ''' headerCheckBox_Click there.
    ''' </summary>
    Private checkboxheader As New CheckBox
    Private backSlash As Char = "\"c

#End Region ' Declarations

#Region "Initialisation"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim Args = My.Application.CommandLineArgs
        ' Any other argument count ends the process with exit code 1 before the form is shown. The
        ' GetArg calls below still fall back to an empty string for a missing index.
        If Args.Count <> 13 Then
            System.Environment.Exit(1)
        End If

        ' Major and minor are joined as text, not added, so Major 27 and Minor 1 give "271".
        oInvVersion = apprenticeServer.SoftwareVersion.Major & apprenticeServer.SoftwareVersion.Minor

        oAssyFile = GetArg(Args, 0)                 ' Full path to the file
        sMigration = GetArg(Args, 1)                ' Migration check
        CDTlic = ParseBoolean(GetArg(Args, 2))      ' CDTlic (Boolean): license check
        ProjectFile = GetArg(Args, 3)               ' IPJproject: ProjectFile
        FolderPathCC = GetArg(Args, 4)              ' ContentCenter folder
        FolderCClibrary = GetArg(Args, 5)           ' ContentCenterLibrary folder
        ignoreList = GetArg(Args, 6)                ' Ignorelist
        WorkSpacePath = GetArg(Args, 7)           ' WorkSpacePath
        DesignDataPath = GetArg(Args, 8)              ' DesignDataPath
        LibraryPath = GetArg(Args, 9)           ' LibraryList.lst full path
        ProjectName = GetArg(Args, 10)                ' ProjectName
        WorkgroupPath = GetArg(Args, 11)                ' WorkgroupPath
        ' TryParse sets VaultType to 0 when the text is not an integer, so bad input is treated as
        ' a plain project.
        Int32.TryParse(GetArg(Args, 12), VaultType)     ' VaultType (Integer)

        If Not File.Exists(oAssyFile) Then
            MessageBox.Show(Path.GetFileName(oAssyFile) & " is not saved!" & vbCrLf & "Please save design and retry.", strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The constructor still runs to the end. The flag makes the Load handler close the
            ' form before anything else is done with the missing file.
            _nietStarten = True
        End If

        Icon = My.Resources.LogoCDT
        Dim oVersion As String = Nothing
        Try
            oVersion = My.Application.Info.Version.ToString
            oVersion = oVersion.Substring(0, oVersion.Length - 2)
        Catch ex As Exception

        End Try

        Text = strAppName & " " & oVersion & "    " & Path.GetFileName(oAssyFile)

        ' When this DLL is found next to the program, btnBrowse uses dialoog instead of the
        ' standard folder dialog.
        If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "EldevoDialogs.dll")) Then oDialogExist = True

        ' Keeps the label 57 pixels above the bottom edge of the form, whatever size the form was
        ' created at.
        lblProgressExport.Location = New Point(450, Size.Height - 57)
        lblProgressExport.Text = "Loading..."

        btnBrowse.Image = My.Resources.SearchFolder16.ToBitmap
        btnClearPath.Image = My.Resources.CopyToSource.ToBitmap
        btnHelp.Image = My.Resources.HelpSmallImage.ToBitmap
        btnHistory.Image = My.Resources.History.ToBitmap
        btnPart.Image = My.Resources.InventorPart16.ToBitmap
        btnAssembly.Tag = My.Settings.AssemblyTag
        btnUndo.Image = My.Resources.Undo.ToBitmap
        btnUndoFolder.Image = My.Resources.Undo.ToBitmap
        btnSettings.Image = My.Resources.Settings16.ToBitmap
        btnToggle.Image = My.Resources.Toggle.ToBitmap

        ' The stored tag "0" picks the enabled assembly icon. Any other value picks the normal
        ' icon.
        If My.Settings.AssemblyTag = "0" Then
            btnAssembly.Image = My.Resources.InventorAssemblyEnabled16.ToBitmap
        Else
            btnAssembly.Image = My.Resources.InventorAssembly16.ToBitmap
        End If

        txtNewName.Text = Path.GetFileNameWithoutExtension(oAssyFile)

        txtDirectoryPath.Text = My.Settings.NewDesignDir
        ' An empty stored folder shows the grey placeholder "Source Path". Later code tests for
        ' that exact text to mean "copy next to the source assembly".
        If My.Settings.NewDesignDir = "" Then
            txtDirectoryPath.Text = "Source Path"
            txtDirectoryPath.ForeColor = Color.Gray
            btnClearPath.Enabled = False
        End If

        If File.Exists(LibraryPath) Then
            ' Each line must split into exactly two fields on ";". A line such as "Std;C:\Lib" is
            ' added, while a line with no ";" or with three fields is skipped without any message.
            For Each [lib] As String In File.ReadAllLines(LibraryPath)
                Dim parts() As String = [lib].Split(";"c)
                If parts.Length = 2 Then
                    libraryList.Add((parts(0), parts(1)))
                End If
            Next
        End If
        If File.Exists(WorkgroupPath) Then
            For Each wrk As String In File.ReadAllLines(WorkgroupPath)
                Dim parts() As String = wrk.Split(";"c)
                If parts.Length = 2 Then
                    workgroupList.Add((parts(0), parts(1)))
                End If
            Next
        End If

        MakeCClibraryList()

        ' Addition binds tighter than "&", so three library entries give "Copy Libraries (4)".
        chkLibraryFiles.Text = "Copy Libraries (" & libraryList.Count + 1 & ")"
        grpDesignFile.Text = "Project: " & ProjectName

        ' VaultType 0 is a plain project and any value above 0 is a vault project. Above 1, rbnVaultNumbers
        ' is shown, and at exactly 4 it is shown but disabled.
        If VaultType > 0 Then
            grpDesignFile.Text = "Vault Project: " & ProjectName
            IsVaultProject = True
        End If
        If VaultType > 1 Then
            rbnVaultNumbers.Visible = True
        End If
        If VaultType = 4 Then
            rbnVaultNumbers.Enabled = False
        End If

        ' An empty workspace argument falls back to the folder that holds the assembly.
        If WorkSpacePath = "" Then
            WorkSpacePath = Path.GetDirectoryName(oAssyFile)
        End If

        chkKeepFolders.Checked = My.Settings.KeepFolders
        chkUpdatePartNumber.Checked = My.Settings.UpdatePartNumber
        chkResetRevision.Checked = My.Settings.ResetRevision
        chkCopyDrawings.Checked = My.Settings.CopyDrawings
        ' In this single-line If, the two Clear statements after the colons belong to the Else
        ' branch. The folder find/replace texts are emptied only when Keep Folders is off.
        If chkKeepFolders.Checked Then grpRenamingFolder.Enabled = True Else grpRenamingFolder.Enabled = False : txtFindTextFolder.Text = "" : txtReplaceTextFolder.Text = ""

        ' At this point the text may still be the "Source Path" placeholder set above.
        CopyLocationCheck(txtDirectoryPath.Text)

        rbnPrefixSuffix.Checked = My.Settings.FileNamePrefix
        rbnFindReplace.Checked = My.Settings.FileNameReplace
        rbnNumberingScheme.Checked = My.Settings.FileNameScheme

        ' Calls the file-naming handler directly with Nothing arguments so the buttons match the
        ' radio states just restored.
        SetButtonsFileNaming(Nothing, Nothing)

        If My.Settings.FindAD Then btnFindDrawings.Visible = True

        SetHandlers()
    End Sub

#End Region ' Initialisation

#Region "Form Events"

    Private Sub frmCopyDesign_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' If the document cannot be opened, the version and build are shown with the error and
            ' the handler stops. The grid stays empty and the wait window is never created.
            oADoc = apprenticeServer.Open(oAssyFile)
        Catch ex As Exception
            MessageBox.Show("Installed Apprentice Server version: " & apprenticeServer.SoftwareVersion.DisplayVersion & vbCrLf &
                            "Build: " & apprenticeServer.SoftwareVersion.BuildIdentifier & vbCrLf & vbCrLf &
                            ex.ToString, strAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim f As New WaitWndFun
        f.Show()

        NotMigratedDrawingList.Clear()

        ' The Tag holds the main drawing path found for the assembly. Comparing it with Nothing in
        ' VB also treats an empty string as "no drawing".
        txtNewName.Tag = FindDrawingFile(oAssyFile, Nothing, False)

        If Not (txtNewName.Tag = Nothing) Then
            If chkCopyDrawings.Checked Then btnMainDrawing.Enabled = True
            btnMainDrawing.Tag = "1"
            If Path.GetExtension(txtNewName.Tag) = ".dwg" Then
                btnMainDrawing.Image = My.Resources.InventorDwg.ToBitmap
            Else : btnMainDrawing.Image = My.Resources.InventorIDW.ToBitmap
            End If
        End If

        picDesignIcon.Image = My.Resources.InventorAssembly16.ToBitmap

        ' The grid is filled first, because the duplicate check and the drawing count work on the
        ' documents FillList has collected.
        FillList(oADoc)
        FindDoubleDocs()
        CountDrawings()

        'create checkbox header on grid
        Dim rect As Rectangle = DataGridView1.GetCellDisplayRectangle(0, -1, True)
        Dim p As Point = rect.Location
        Dim w As Integer = DataGridView1.Columns(0).Width
        ' Centres the 16-pixel checkbox in column 0. For a width of 60 the offset is (60 - 16) / 2
        ' = 22. For a width of 61 the value 22.5 is rounded to the even number 22 when it is
        ' stored in the Integer.
        Dim checkboxoffset As Integer = (w - 16) / 2
        checkboxheader.Location = New Point(p.X + checkboxoffset, p.Y + 2)
        checkboxheader.Size = New Size(16, 16)
        checkboxheader.BackColor = Color.White
        DataGridView1.Controls.Add(checkboxheader)

        AddHandler checkboxheader.Click, AddressOf headerCheckBox_Click

        If ipjProblem Then grpDesignFile.Text = grpDesignFile.Text & " [ipj-file contains errors!!!]"
        ' NotMigratedDrawingList was cleared above and then filled by the listing calls, so this
        ' count covers only the current assembly.
        If NotMigratedDrawingList.Count > 0 Then
            GenerateNMDlist()
            Dim oReply As DialogResult = MessageBox.Show(NotMigratedDrawingList.Count & " drawing files are not migrated to the current release." & vbCrLf &
                                                         "   Press YES to close the tool and restart it to migrate." & vbCrLf &
                                                         "   Press NO to continue", "Migrating Drawing Files",
                                                         MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' Choosing Yes closes the wait window and the form and skips all later setup. Closing
            ' the form also runs FormClosed.
            If oReply = DialogResult.Yes Then
                f.Close()
                Close()
                Exit Sub
            ElseIf oReply = DialogResult.No Then
                ' Any NotMigratedDrawings.txt in the assembly's folder is removed. A failed delete
                ' is ignored and does not stop the setup.
                Dim oNotMigratedDrawingsFile As String = Path.Combine(Path.GetDirectoryName(oADoc.FullFileName), "NotMigratedDrawings.txt")
                If File.Exists(oNotMigratedDrawingsFile) Then
                    Try : File.Delete(oNotMigratedDrawingsFile) : Catch ex As Exception : End Try
                End If
                ' Only migration code "0" needs the warning here, because the Select below already
                ' sets it for code "1". Making column 3 editable lets names be changed per row.
                If sMigration = "0" Then
                    picWarning.Image = My.Resources.WarningOrange24.ToBitmap
                    picWarning.Tag = "1"
                    ttMessage2 = "Not all drawing files are migrated to the current release of Inventor." & vbCrLf &
                        "Renaming of files is not allowed if drawings export is enabled."
                    bDrawingCopy = True
                    DataGridView1.Columns(3).ReadOnly = False
                End If
            End If
        End If

        ' The placeholder is still showing: migration code "2" sends the copy to C:\Temp, and
        ' other codes call RenameCPY instead.
        If txtDirectoryPath.Text = "Source Path" Then
            If sMigration = "2" Then
                txtDirectoryPath.Text = "C:\Temp"
                txtDirectoryPath.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            Else
                RenameCPY()
            End If
        End If

        TargetFiles()

        ' Migration codes: "0" enables Copy, "1" shows the drawing warning without enabling Copy
        ' here, and "2" locks all renaming and enables Copy only when bSourcePath is False.
        Select Case sMigration

            Case "0"
                btnCopy.Enabled = True
            Case "1"
                picWarning.Image = My.Resources.WarningOrange24.ToBitmap
                picWarning.Tag = "1"
                ttMessage2 = "Not all drawing files are migrated to the current release of Inventor." & vbCrLf &
                        "Renaming of files is not allowed if drawings export is enabled."
                bDrawingCopy = True
                DataGridView1.Columns(3).ReadOnly = False
            Case "2"
                picWarning.Image = My.Resources.Warning24.ToBitmap
                picWarning.Tag = "1"
                ttMessage2 = "Not all files are migrated to the current release of Inventor." & vbCrLf &
                        "Renaming of files is not allowed."
                chkUpdatePartNumber.Checked = False
                chkUpdatePartNumber.Enabled = False
                chkResetRevision.Checked = False
                chkResetRevision.Enabled = False
                grpRenamingFiles.Enabled = False
                grpRenamingFolder.Enabled = False
                DataGridView1.Columns(3).ReadOnly = True
                If bSourcePath = False Then
                    btnCopy.Enabled = True
                End If
        End Select

        ' A False license flag gives the Lite mode. It forces prefix/suffix naming, disables the
        ' other options, and saves four settings as False so they stay off in later runs.
        If CDTlic = True Then
            Text = Text & "    [Full Version]"
            Dim ULicense As New EldevoUtilities.CLientLicense
            ULicense.App = "Copy Design Tool"
            lblDaysRemaining.Text = ULicense.RemainingDays()
        Else
            rbnPrefixSuffix.Checked = True
            rbnFindReplace.Enabled = False
            rbnNumberingScheme.Enabled = False
            rbnVaultNumbers.Enabled = False
            chkUpdatePartNumber.Enabled = False
            chkUpdatePartNumber.Checked = False
            chkResetRevision.Enabled = False
            chkResetRevision.Checked = False
            DataGridView1.Columns(3).ReadOnly = True
            btnHistory.Enabled = False
            My.Settings.NewCreationDate = False
            My.Settings.StoreOldFileName = False
            My.Settings.RenameBrowserNodes = False
            My.Settings.SearchWSP = False
            My.Settings.Save()
            Text = Text & "    [Lite Version]"
        End If
        ' The numbering schemes file is expected under DesignDataPath in an Eldevo subfolder.
        fileNameSchemes = Path.Combine(DesignDataPath, "Eldevo\NumberingSchemes.csv")
        ShowThumbnail(oAssyFile)

        ' The toggle button is shown only when a main drawing was found, and it carries that
        ' drawing's path.
        If Not (txtNewName.Tag = Nothing) Then btnToggle.Visible = True : btnToggle.Tag = txtNewName.Tag

        'sorting
        ' Set the sort order from settings
        Dim oSortOrder As SortOrder = CType([Enum].Parse(GetType(SortOrder), My.Settings.SortingDirection), SortOrder)

        ' Find the column to sort by using the name stored in settings
        Dim columnToSort As DataGridViewColumn = DataGridView1.Columns(My.Settings.SortingColumn)

        ' If a column was found, sort the DataGridView by that column
        If columnToSort IsNot Nothing AndAlso columnToSort.SortMode <> DataGridViewColumnSortMode.NotSortable AndAlso oSortOrder <> SortOrder.None Then
            ' Restores the sort order saved by FormClosed. A missing or unsortable column, or
            ' SortOrder.None, leaves the grid in FillList order.
            DataGridView1.Sort(columnToSort, If(oSortOrder = SortOrder.Ascending, System.ComponentModel.ListSortDirection.Ascending, System.ComponentModel.ListSortDirection.Descending))
        End If

        lblProgressExport.Text = "Ready"
        f.Close()
    End Sub

    Private Sub frmCopyDesign_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the saved position. If the whole window does not fit on one screen, the form is
        ' centred instead.
        Location = New Point(My.Settings.FormPositionMain.X, My.Settings.FormPositionMain.Y)
        If Not IsOnScreen(Me) Then CenterToScreen()

        ' Closes right after loading when the constructor found that the assembly file does not
        ' exist.
        If _nietStarten Then Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the whole form rectangle lies inside the working area of a single
    ''' screen. A form that spans two monitors counts as off-screen.
    ''' </summary>
    Public Function IsOnScreen(ByVal form As Form) As Boolean
        Dim screens() As Screen = Screen.AllScreens
        For Each oScreen As Screen In screens
            Dim formRectangle As New Rectangle(form.Left, form.Top, form.Width, form.Height)
            If oScreen.WorkingArea.Contains(formRectangle) Then Return True
        Next
        Return False
    End Function

    Private Sub frmCopyDesign_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The sort is saved only when a column is actually sorted, so the previous saved sort is
        ' kept otherwise.
        Dim oSortedColumn As DataGridViewColumn = DataGridView1.SortedColumn
        If oSortedColumn IsNot Nothing Then
            My.Settings.SortingColumn = oSortedColumn.Name
            My.Settings.SortingDirection = DataGridView1.SortOrder.ToString()
            My.Settings.Save()
        End If

        ' This runs only when OpenCopy is set and the project-file checkbox is disabled. With
        ' folder "D:\New" and name "Frame" the message is "EXITD:\New\Frame.iam", and with the
        ' placeholder the path is built in the source assembly's folder.
        If My.Settings.OpenCopy And Not chkCopyProjectFile.Enabled Then
            Dim sPath As String
            If txtDirectoryPath.Text = "Source Path" Then
                sPath = Path.Combine(Path.GetDirectoryName(oAssyFile), txtNewName.Text & ".iam")
            Else
                sPath = txtDirectoryPath.Text & "\" & txtNewName.Text & ".iam"
            End If
            InventorPipe("EXIT" & sPath)
        End If
    End Sub

    Function GetArg(args As IList(Of String), index As Integer, Optional defaultValue As String = "") As String
        ' Returns the default for a null list or an index outside 0 to Count - 1, so a missing
        ' argument never throws.
        If args Is Nothing OrElse index < 0 OrElse index >= args.Count Then Return defaultValue
        Return args(index)
    End Function

    Function ParseBoolean(value As String, Optional defaultValue As Boolean = False) As Boolean
        Dim result As Boolean
        ' Accepts "True" or "false" in any letter case. Text such as "1" or "yes" returns the
        ' default, which is False.
        If Boolean.TryParse(value, result) Then Return result Else Return defaultValue
    End Function

#End Region ' Form Events

#Region "Progressbar"

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        ' When the helper DLL is present, the Ookii dialog in dialoog is used and this dialog is
        ' skipped.
        If oDialogExist Then dialoog() : Exit Sub

        dlgFolderBrowser.Description = "Select or create folder for new project"
        dlgFolderBrowser.SelectedPath = My.Settings.NewDesignDir
        ' SelectedPath is read whatever button closed the dialog. After a cancel it still holds
        ' the preset stored folder, which is then applied again; only an empty path leaves the
        ' form unchanged.
        dlgFolderBrowser.ShowDialog()
        Dim oDirectoryPath As String = dlgFolderBrowser.SelectedPath
        If oDirectoryPath <> "" Then
            txtDirectoryPath.Text = oDirectoryPath
            btnClearPath.Enabled = True
            My.Settings.NewDesignDir = txtDirectoryPath.Text
            ' Saves the folder and re-runs the copy location check for it, the same steps dialoog
            ' takes.
            CopyLocationCheck(txtDirectoryPath.Text)
            My.Settings.Save()
        End If
    End Sub

    Sub dialoog()
        Dim FolderBrowser As New Ookii.Dialogs.VistaFolderBrowserDialog
        With FolderBrowser
            .Description = "Select or create folder for new project"
            .ShowNewFolderButton = True
            .SelectedPath = My.Settings.NewDesignDir
            .UseDescriptionForTitle = True
        End With
        ' Only OK applies the chosen folder. Comparing a string with Nothing also rejects an empty
        ' path.
        If FolderBrowser.ShowDialog() = DialogResult.OK Then
            Dim oDirectoryPath As String = FolderBrowser.SelectedPath
            If oDirectoryPath <> Nothing Then
                txtDirectoryPath.Text = oDirectoryPath
                btnClearPath.Enabled = True
                My.Settings.NewDesignDir = txtDirectoryPath.Text
                CopyLocationCheck(txtDirectoryPath.Text)
                My.Settings.Save()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing the form runs FormClosed, which saves the sorting and may signal Inventor.
        Close()
    End Sub

#End Region ' Progress Bar

End Class
