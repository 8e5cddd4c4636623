' The rename, folder, selection, target folder and migration jobs of CopyDesign.exe (scope jobs 4, 5,
' 6, 13 and 14), run through the real exe on a copy of the sample design in the refused (Lite) state,
' and checked from outside: the files a copy writes, window names and the saved user settings.
Public Class RenameJobsTests
    Inherits ProgramTest

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Private Const NameX As Integer = 348, NameY As Integer = 42, BrowseX As Integer = 475, ClearX As Integer = 510, PathY As Integer = 74
    Private Const FoldersTabX As Integer = 81, TabY As Integer = 144
    Private Const CheckX As Integer = 29, HeaderY As Integer = 307, ArmRowY As Integer = 352

    ''' <summary>Picks a folder in the folder dialog of EldevoDialogs.dll.</summary>
    Private Sub Browse(folder As String)
        ClickAt(Window, BrowseX, PathY)
        Assert.True(WaitForWindow("^Select or create folder for new project$", 20) IsNot Nothing, "no folder dialog")
        Xdo("key ctrl+a")
        Xdo("type -- """ & folder & """")
        Xdo("key Return")
        Assert.True(WaitGone("^Select or create folder for new project$"), "the folder dialog did not close")
    End Sub

    Private Shared Function Found(folder As String, pattern As String) As String()
        Return Directory.GetFiles(folder, pattern, SearchOption.AllDirectories)
    End Function

    ' Job 4: a prefix/suffix rename, its undo and a second rename; the copy carries only the second.
    <Fact>
    Public Sub PrefixSuffixRenameAndUndo()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, UndoX, UndoY)
        RenameWith(Window, "A-")
        ClickAt(Window, UndoX, UndoY)
        RenameWith(Window, "C-", "-D")
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "C-Frame-D")
        AssertCopied(subfolder, "C-Bracket-D.iam", "C-Arm-D.ipt", "C-Plate-D.ipt", "C-Cover-D.ipt", "C-PlateDerived-D.ipt")
        Assert.Equal({Path.Combine(subfolder, "C-Arm-D.ipt")}, Refs(Path.Combine(subfolder, "C-Bracket-D.iam")))
        Assert.Contains(Path.Combine(subfolder, "C-Plate-D.ipt"), Refs(Path.Combine(design, "C-Frame-D.iam")))
        Assert.Empty(Found(design, "*A-*"))
    End Sub

    ' Job 4: the grid menu on a new name resets that one name; the others keep the _CPY rename.
    <Fact>
    Public Sub GridMenuResetsOneName()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, NewNameX, ArmRowY)
        Xdo("mousemove --window " & Window & " " & NewNameX & " " & ArmRowY & " click 3")
        Threading.Thread.Sleep(1000)
        Xdo("mousemove --window " & Window & " " & (NewNameX + 100) & " " & (ArmRowY + 13) & " click 1")
        Threading.Thread.Sleep(700)
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "Frame_CPY")
        Assert.Equal({Path.Combine(subfolder, "Arm.ipt")}, Refs(Path.Combine(subfolder, "Bracket_CPY.iam")))
        Assert.False(File.Exists(Path.Combine(subfolder, "Arm_CPY.ipt")))
        Assert.True(File.Exists(Path.Combine(subfolder, "Plate_CPY.ipt")))
    End Sub

    ' Job 4: a forbidden character in the new name gives the message, and Copy stays disabled.
    <Fact>
    Public Sub ForbiddenCharacterIsRefusedAndCopyDisabled()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, NameX, NameY)
        Xdo("key End")
        Xdo("type -- ""*""")
        Assert.True(WaitForWindow("^Copy Design Tool$", 20) IsNot Nothing, "no message about the character")
        ClickNamed("OK")
        ClickNamed("Copy")
        Threading.Thread.Sleep(3000)

        Assert.Empty(Found(design, "*Logfile.txt"))
        Assert.False(File.Exists(Path.Combine(design, "Frame_CPY.iam")))
    End Sub

    ' Job 4: a forbidden character in the prefix keeps Rename disabled, so the new names do not take it
    ' (a new design name with it would bring the message again).
    <Fact>
    Public Sub ForbiddenCharacterInThePrefixKeepsRenameDisabled()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, UndoX, UndoY)
        TypeAt(Window, PrefixX, PrefixY, "P-*")
        Assert.True(WaitForWindow("^Copy Design Tool$", 20) IsNot Nothing, "no message about the character")
        ClickNamed("OK")
        Assert.True(WaitGone("^Copy Design Tool$"))
        ClickNamed("Rename")
        Assert.Null(WaitForWindow("^Copy Design Tool$", 5))
    End Sub

    ' Job 4 in Lite: find/replace, numbering scheme and vault numbers (a vault project) stay locked, prefix/suffix applies.
    <Fact>
    Public Sub LiteLocksFindReplaceSchemesAndVaultNumbers()
        Dim design As String = CopySample()
        Dim args As String() = SampleArgs(design)
        args(12) = "3"
        Start(args)
        Assert.True(WaitForWindow("^Vault Project: Sample$", 10) IsNot Nothing)
        For Each radio As String In {"Find/Replace", "Numbering scheme", "Vault numbers"}
            ClickNamed(radio)
        Next
        ClickAt(Window, UndoX, UndoY)
        RenameWith(Window, "X-", "-V")
        CopyAndFinish()

        Assert.True(File.Exists(Path.Combine(design, "X-Frame-V.iam")))
        Assert.Single(Found(design, "X-Plate-V.ipt"))
        Assert.Single(Found(design, "X-Arm-V.ipt"))
    End Sub

    ' Job 4: with two new-name cells selected, the rename touches only those rows (and the design name).
    <Fact>
    Public Sub RenameLimitedToSelectedCells()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, UndoX, UndoY)
        ClickAt(Window, NewNameX, ArmRowY)
        Xdo("keydown ctrl")
        ClickAt(Window, NewNameX, ArmRowY + 22)
        Xdo("keyup ctrl")
        RenameWith(Window, "S-", "-T")
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "S-Frame-T")
        AssertCopied(subfolder, "S-Arm-T.ipt", "S-Plate-T.ipt", "Bracket.iam", "Cover.ipt", "PlateDerived.ipt")
    End Sub

    ' Job 4 in Lite: a name typed into the grid is refused (the new-name column is read-only).
    <Fact>
    Public Sub TypedNameIsLockedInLite()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        Xdo("mousemove --window " & Window & " " & NewNameX & " " & ArmRowY & " click --repeat 2 1")
        Threading.Thread.Sleep(700)
        Xdo("type -- ""Typed""")
        Xdo("key Return")
        Threading.Thread.Sleep(700)
        CopyAndFinish()

        Assert.True(File.Exists(Path.Combine(design, "Frame_CPY", "Arm_CPY.ipt")))
        Assert.Empty(Found(design, "*Typed*"))
    End Sub

    ' Job 5: Keep Folders on, a folder prefix/suffix rename and its undo; the copy lands in no renamed folder.
    <Fact>
    Public Sub FolderRenameWithKeepFoldersAndUndo()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out)
        ClickNamed("Keep Folders")
        ClickAt(Window, FoldersTabX, TabY)
        RenameWith(Window, "P-", "-S")
        ClickAt(Window, UndoX, UndoY)
        CopyAndFinish()

        Assert.Equal("True", Setting(Home, "KeepFolders"))
        Assert.True(File.Exists(Path.Combine(out, "Frame.iam")))
        For Each name As String In {"Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt"}
            Assert.Single(Found(out, name))
        Next
        Assert.Empty(Directory.GetDirectories(out, "P-*", SearchOption.AllDirectories))
        Assert.Contains("   Keep folder hierarchy", File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt")))
    End Sub

    ' Job 5: a folder find/replace without a replace text is refused with a message and leaves Undo
    ' off; one without a find text changes nothing. The copy still goes to the target folder.
    <Fact>
    Public Sub FolderFindReplaceNeedsAReplaceText()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out)
        ClickNamed("Keep Folders")
        ClickAt(Window, FoldersTabX, TabY)
        ClickNamed("Find/Replace")
        RenameWith(Window, "Sub")

        Assert.True(WaitForWindow("^CopyDesign$", 20) IsNot Nothing, "no message about the replace text")
        ClickNamed("OK")
        ClickAt(Window, UndoX, UndoY)
        ClickAt(Window, PrefixX, PrefixY)
        Xdo("key ctrl+a BackSpace")
        RenameWith(Window, Nothing, "X")
        CopyAndFinish()
        AssertCopied(out, "Frame.iam", "Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt")
    End Sub

    ' Job 6: an ignore-list row from the add-in is unchecked, and so are the files it references; the
    ' copy keeps referencing the source files of the unchecked rows.
    <Fact>
    Public Sub IgnoredAssemblyUnchecksTheFilesItReferences()
        Dim design As String = CopySample()
        Dim args As String() = SampleArgs(design)
        args(6) = Path.Combine(NewTempDir(), "ignore.txt")
        File.WriteAllText(args(6), Path.Combine(design, "Sub", "Bracket.iam") & vbCrLf)
        Start(args)
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "Frame_CPY")
        Assert.False(File.Exists(Path.Combine(subfolder, "Bracket_CPY.iam")))
        Assert.False(File.Exists(Path.Combine(subfolder, "Arm_CPY.ipt")))
        Assert.True(File.Exists(Path.Combine(subfolder, "Plate_CPY.ipt")))
        Dim top As String() = Refs(Path.Combine(design, "Frame_CPY.iam"))
        Assert.Contains(Path.Combine(design, "Sub", "Bracket.iam"), top)
        Assert.Contains(Path.Combine(subfolder, "Plate_CPY.ipt"), top)
        Assert.Contains("Copied model files:  4 of 6", File.ReadAllText(Path.Combine(design, "Frame_CPY-Logfile.txt")))
    End Sub

    ' Job 6: the header check clears and restores every row; the disk space label follows; the copy takes only the top assembly.
    <Fact>
    Public Sub HeaderCheckAndDiskSpace()
        Dim design As String = CopySample()
        File.AppendAllText(Path.Combine(design, "Parts", "Plate.ipt"), "Padding=" & New String("x"c, 1572864) & vbLf)
        Start(SampleArgs(design))
        Assert.True(WaitForWindow("^Disk Space Required:  1[.,]5 MB$", 10) IsNot Nothing, "no disk space for the checked rows")
        ClickAt(Window, CheckX, HeaderY)
        Assert.True(WaitForWindow("^Disk Space Required:  0 MB$", 10) IsNot Nothing, "header did not clear the rows")
        ClickAt(Window, CheckX, HeaderY)
        Assert.True(WaitForWindow("^Disk Space Required:  1[.,]5 MB$", 10) IsNot Nothing, "header did not check the rows")
        ClickAt(Window, CheckX, HeaderY)
        Assert.True(WaitForWindow("^Disk Space Required:  0 MB$", 10) IsNot Nothing)
        CopyAndFinish()

        Assert.True(File.Exists(Path.Combine(design, "Frame_CPY.iam")))
        Assert.Empty(Found(design, "*_CPY.ip*"))
        Assert.Contains("Copied model files:  1 of 6", File.ReadAllText(Path.Combine(design, "Frame_CPY-Logfile.txt")))
    End Sub

    ' Job 13: clear a saved folder back to "Source Path" (the _CPY names), browse again, Keep Folders on and off; the copy goes to the new folder.
    <Fact>
    Public Sub ClearToSourcePathThenBrowseAgain()
        Dim design As String = CopySample()
        Dim first As String = NewTempDir(), second As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & first)
        ClickAt(Window, ClearX, PathY)
        Browse(second)
        ClickNamed("Keep Folders")
        ClickNamed("Keep Folders")
        CopyAndFinish()

        Assert.Equal(second, Setting(Home, "NewDesignDir"))
        Assert.Equal("False", Setting(Home, "KeepFolders"))
        AssertCopied(second, "Frame_CPY.iam", "Bracket_CPY.iam", "Arm_CPY.ipt", "Plate_CPY.ipt", "Cover_CPY.ipt", "PlateDerived_CPY.ipt")
        Assert.Equal({Path.Combine(second, "Arm_CPY.ipt")}, Refs(Path.Combine(second, "Bracket_CPY.iam")))
        Assert.Empty(Directory.GetFileSystemEntries(first))
        Assert.DoesNotContain("Keep folder hierarchy", File.ReadAllText(Path.Combine(second, "Frame_CPY-Logfile.txt")))
    End Sub

    ' Job 13: Clear after a Browse (Undo enabled by the start's _CPY rename) turns the options that
    ' "Source Path" forbids off again; the copy writes only beside the source.
    <Fact>
    Public Sub ClearAfterBrowseTurnsTheSourcePathOptionsOff()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design))
        Browse(out)
        ClickNamed("Copy Linked Files")
        ClickNamed("Copy Project File")
        ClickAt(Window, ClearX, PathY)
        CopyAndFinish()

        Dim log As String = File.ReadAllText(Path.Combine(design, "Frame_CPY-Logfile.txt"))
        Assert.Contains("   Copy to source path", log)
        Assert.DoesNotContain("   Copy linked files", log)
        Assert.DoesNotContain("   Copy project file", log)
        Assert.Empty(Directory.GetFileSystemEntries(out))
    End Sub

    ' Job 14, state "1": a rename turns drawing copying off (and keeps it off in the settings).
    <Fact>
    Public Sub MigrationState1RenameTurnsDrawingCopyOff()
        Dim design As String = CopySample()
        Dim args As String() = SampleArgs(design)
        args(1) = "1"
        Start(args, "CopyDrawings=True")
        ClickAt(Window, UndoX, UndoY)
        RenameWith(Window, "N-", "-1")
        CopyAndFinish()

        Assert.Equal("False", Setting(Home, "CopyDrawings"))
        Assert.True(File.Exists(Path.Combine(design, "N-Frame-1", "N-Plate-1.ipt")))
        Assert.Equal(3, Found(design, "*.idw").Length)
        Dim log As String = File.ReadAllText(Path.Combine(design, "N-Frame-1-Logfile.txt"))
        Assert.Contains("***WARNING 2: Not all drawing files are migrated", log)
        Assert.DoesNotContain("   Copy drawings", log)
    End Sub

    ' Job 14, state "2": no _CPY rename, C:\Temp proposed and saved, no clearing back to the source; a copy to a chosen folder keeps the source names.
    <Fact>
    Public Sub MigrationState2KeepsTheNames()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Dim args As String() = SampleArgs(design)
        args(1) = "2"
        Start(args)
        Assert.Equal("C:\Temp", Setting(Home, "NewDesignDir"))
        Browse(out)
        ClickAt(Window, ClearX, PathY)
        CopyAndFinish()

        AssertCopied(out, "Frame.iam", "Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt")
        Assert.Contains(Path.Combine(out, "Bracket.iam"), Refs(Path.Combine(out, "Frame.iam")))
        Assert.Empty(Found(out, "*_CPY*"))
    End Sub

    ' Job 14: a drawing saved in an older release is listed in NotMigratedDrawings.txt; No continues
    ' and removes the list, Yes ends the program and keeps it.
    <Theory>
    <InlineData("No")>
    <InlineData("Yes")>
    Public Sub OldDrawingIsListedInNotMigratedDrawings(answer As String)
        Dim design As String = CopySample()
        Dim drawing As String = Path.Combine(design, "Parts", "Plate.idw")
        File.WriteAllText(drawing, File.ReadAllText(drawing).Replace("SavedVersion=28.0", "SavedVersion=27.0"))
        Launch(SampleArgs(design))
        Assert.True(WaitForWindow("^Migrating Drawing Files$") IsNot Nothing, "no question about the drawings; the program printed:" & vbLf & ProgramOutput(Program))
        Dim list As String = Path.Combine(design, "NotMigratedDrawings.txt")
        Dim lines As String() = File.ReadAllLines(list)
        Assert.Equal(drawing, Path.GetFullPath(lines.Single().Replace("\"c, "/"c)))
        ClickNamed(answer)
        If answer = "Yes" Then
            Assert.True(Program.WaitForExit(30000), "the program did not end")
            Assert.True(Program.ExitCode = 0, "exit code " & Program.ExitCode & "; the program printed:" & vbLf & ProgramOutput(Program))
        Else
            WaitReady()
        End If

        Assert.Equal(answer = "Yes", File.Exists(list))
    End Sub

End Class
