' The rename, folder, selection, target folder and migration jobs of CopyDesign.exe (scope jobs 4, 5,
' 6, 13 and 14), run through the real exe on a copy of the sample design in the refused (Lite) state,
' and checked from outside: the files a copy writes, window names and the saved user settings.
Public Class RenameJobsTests
    Implements IDisposable

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Private Const NameX As Integer = 348, NameY As Integer = 42, BrowseX As Integer = 475, ClearX As Integer = 510, PathY As Integer = 74
    Private Const PrefixX As Integer = 362, PrefixY As Integer = 184, SuffixY As Integer = 212, UndoX As Integer = 483, UndoY As Integer = 221
    Private Const FoldersTabX As Integer = 81, TabY As Integer = 144
    Private Const CheckX As Integer = 29, NewNameX As Integer = 460, HeaderY As Integer = 307, ArmRowY As Integer = 352

    Private _program As Process
    Private _window As String
    Private _home As String

    ''' <summary>Starts the program with the default user settings changed by "Name=Value" items; waits for "Ready" unless told not to.</summary>
    Private Sub Start(args As String(), Optional ready As Boolean = True, Optional settings As String() = Nothing)
        _home = NewTempDir()
        SeedUserSettings(_home)
        Dim content As String = File.ReadAllText(UserConfig())
        For Each setting As String In If(settings, {})
            Dim nameValue() As String = setting.Split(New Char() {"="c}, 2)
            content = Text.RegularExpressions.Regex.Replace(content, "(<setting name=""" & nameValue(0) & """ serializeAs=""String""><value>)[^<]*(</value>)",
                                                           "${1}" & Security.SecurityElement.Escape(nameValue(1)) & "${2}")
        Next
        File.WriteAllText(UserConfig(), content)
        _program = StartCopyDesign(args, _home)
        If ready Then WaitReady()
    End Sub

    Private Sub WaitReady()
        _window = WaitForWindow("Frame\.iam.*\[Lite Version\]")
        Assert.True(_window IsNot Nothing AndAlso WaitForWindow("^Ready$") IsNot Nothing, "the program did not get ready")
        Threading.Thread.Sleep(1000)
    End Sub

    Private Function UserConfig() As String
        Return Directory.GetFiles(_home, "user.config", SearchOption.AllDirectories)(0)
    End Function

    ''' <summary>The value of a user setting as the program saved it.</summary>
    Private Function Setting(name As String) As String
        Return Text.RegularExpressions.Regex.Match(File.ReadAllText(UserConfig()), "<setting name=""" & name & """ serializeAs=""String"">\s*<value>([^<]*)</value>").Groups(1).Value
    End Function

    Private Sub ClickNamed(name As String)
        Dim control As String = WaitForWindow("^" & Text.RegularExpressions.Regex.Escape(name) & "$", 60)
        Assert.True(control IsNot Nothing, "no window named " & name)
        Click(control, 8, 8)
        Threading.Thread.Sleep(700)
    End Sub

    Private Sub ClickAt(x As Integer, y As Integer)
        Click(_window, x, y)
        Threading.Thread.Sleep(700)
    End Sub

    Private Sub TypeAt(x As Integer, y As Integer, value As String)
        ClickAt(x, y)
        Xdo("key ctrl+a")
        Xdo("type -- """ & value & """")
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Picks a folder in the folder dialog of EldevoDialogs.dll.</summary>
    Private Sub Browse(folder As String)
        ClickAt(BrowseX, PathY)
        Assert.True(WaitForWindow("^Select or create folder for new project$", 20) IsNot Nothing, "no folder dialog")
        Xdo("key ctrl+a")
        Xdo("type -- """ & folder & """")
        Xdo("key Return")
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>Copy, then No on the finish message; the Cancel button reads Done afterwards.</summary>
    Private Sub CopyAndFinish()
        ClickNamed("Copy")
        Assert.True(WaitForWindow("^No$", 120) IsNot Nothing, "no finish message")
        ClickNamed("No")
        Assert.True(WaitForWindow("^Done$", 20) IsNot Nothing, "Cancel did not turn into Done")
    End Sub

    ''' <summary>Full paths a stand-in document refers to ("Reference=...|full path" as the server saves them).</summary>
    Private Shared Function Refs(file As String) As String()
        Return System.IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith("Reference=")).Select(Function(l) l.Split("|"c).Last()).ToArray()
    End Function

    Private Shared Function Found(folder As String, pattern As String) As String()
        Return Directory.GetFiles(folder, pattern, SearchOption.AllDirectories)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _program IsNot Nothing Then
            If Not _program.HasExited Then _program.Kill()
            _program.Dispose()
        End If
    End Sub

    ' Job 4: a prefix/suffix rename, its undo and a second rename; the copy carries only the second.
    <Fact>
    Public Sub PrefixSuffixRenameAndUndo()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(UndoX, UndoY)
        TypeAt(PrefixX, PrefixY, "A-")
        ClickNamed("Rename")
        ClickAt(UndoX, UndoY)
        TypeAt(PrefixX, PrefixY, "C-")
        TypeAt(PrefixX, SuffixY, "-D")
        ClickNamed("Rename")
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "C-Frame-D")
        For Each name As String In {"C-Bracket-D.iam", "C-Arm-D.ipt", "C-Plate-D.ipt", "C-Cover-D.ipt", "C-PlateDerived-D.ipt"}
            Assert.True(File.Exists(Path.Combine(subfolder, name)), name & " not copied")
        Next
        Assert.Equal({Path.Combine(subfolder, "C-Arm-D.ipt")}, Refs(Path.Combine(subfolder, "C-Bracket-D.iam")))
        Assert.Contains(Path.Combine(subfolder, "C-Plate-D.ipt"), Refs(Path.Combine(design, "C-Frame-D.iam")))
        Assert.Empty(Found(design, "*A-*"))
    End Sub

    ' Job 4: the grid menu on a new name resets that one name; the others keep the _CPY rename.
    <Fact>
    Public Sub GridMenuResetsOneName()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(NewNameX, ArmRowY)
        Xdo("mousemove --window " & _window & " " & NewNameX & " " & ArmRowY & " click 3")
        Threading.Thread.Sleep(1000)
        Xdo("mousemove --window " & _window & " " & (NewNameX + 100) & " " & (ArmRowY + 13) & " click 1")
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
        ClickAt(NameX, NameY)
        Xdo("key End")
        Xdo("type -- ""*""")
        Assert.True(WaitForWindow("^Copy Design Tool$", 20) IsNot Nothing, "no message about the character")
        ClickNamed("OK")
        ClickNamed("Copy")
        Threading.Thread.Sleep(3000)

        Assert.Empty(Found(design, "*Logfile.txt"))
        Assert.False(File.Exists(Path.Combine(design, "Frame_CPY.iam")))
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
        ClickAt(UndoX, UndoY)
        TypeAt(PrefixX, PrefixY, "X-")
        TypeAt(PrefixX, SuffixY, "-V")
        ClickNamed("Rename")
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
        ClickAt(UndoX, UndoY)
        ClickAt(NewNameX, ArmRowY)
        Xdo("keydown ctrl")
        ClickAt(NewNameX, ArmRowY + 22)
        Xdo("keyup ctrl")
        TypeAt(PrefixX, PrefixY, "S-")
        TypeAt(PrefixX, SuffixY, "-T")
        ClickNamed("Rename")
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "S-Frame-T")
        For Each name As String In {"S-Arm-T.ipt", "S-Plate-T.ipt", "Bracket.iam", "Cover.ipt", "PlateDerived.ipt"}
            Assert.True(File.Exists(Path.Combine(subfolder, name)), name & " not copied")
        Next
    End Sub

    ' Job 4 in Lite: a name typed into the grid is refused (the new-name column is read-only).
    <Fact>
    Public Sub TypedNameIsLockedInLite()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        Xdo("mousemove --window " & _window & " " & NewNameX & " " & ArmRowY & " click --repeat 2 1")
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
        Start(SampleArgs(design), settings:={"NewDesignDir=" & out})
        ClickNamed("Keep Folders")
        ClickAt(FoldersTabX, TabY)
        TypeAt(PrefixX, PrefixY, "P-")
        TypeAt(PrefixX, SuffixY, "-S")
        ClickNamed("Rename")
        ClickAt(UndoX, UndoY)
        CopyAndFinish()

        Assert.Equal("True", Setting("KeepFolders"))
        Assert.True(File.Exists(Path.Combine(out, "Frame.iam")))
        For Each name As String In {"Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt"}
            Assert.Single(Found(out, name))
        Next
        Assert.Empty(Directory.GetDirectories(out, "P-*", SearchOption.AllDirectories))
        Assert.Contains("   Keep folder hierarchy", File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt")))
    End Sub

    ' Job 5: a folder find/replace without a replace text is refused with a message.
    <Fact>
    Public Sub FolderFindReplaceNeedsAReplaceText()
        Dim design As String = CopySample()
        Start(SampleArgs(design), settings:={"NewDesignDir=" & NewTempDir()})
        ClickNamed("Keep Folders")
        ClickAt(FoldersTabX, TabY)
        ClickNamed("Find/Replace")
        TypeAt(PrefixX, PrefixY, "Sub")
        ClickNamed("Rename")

        Assert.True(WaitForWindow("^CopyDesign$", 20) IsNot Nothing, "no message about the replace text")
    End Sub

    ' Job 6: an ignore-list row from the add-in is unchecked, and so are the files it references.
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
        Assert.Contains(Path.Combine(design, "Sub", "Bracket.iam"), Refs(Path.Combine(design, "Frame_CPY.iam")))
    End Sub

    ' Job 6: the header check clears and restores every row; the disk space label follows; the copy takes only the top assembly.
    <Fact>
    Public Sub HeaderCheckAndDiskSpace()
        Dim design As String = CopySample()
        File.AppendAllText(Path.Combine(design, "Parts", "Plate.ipt"), "Padding=" & New String("x"c, 1572864) & vbLf)
        Start(SampleArgs(design))
        Assert.True(WaitForWindow("^Disk Space Required:  1[.,]5 MB$", 10) IsNot Nothing, "no disk space for the checked rows")
        ClickAt(CheckX, HeaderY)
        Assert.True(WaitForWindow("^Disk Space Required:  0 MB$", 10) IsNot Nothing, "header did not clear the rows")
        ClickAt(CheckX, HeaderY)
        Assert.True(WaitForWindow("^Disk Space Required:  1[.,]5 MB$", 10) IsNot Nothing, "header did not check the rows")
        ClickAt(CheckX, HeaderY)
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
        Start(SampleArgs(design), settings:={"NewDesignDir=" & first})
        ClickAt(ClearX, PathY)
        Browse(second)
        ClickNamed("Keep Folders")
        ClickNamed("Keep Folders")
        CopyAndFinish()

        Assert.Equal(second, Setting("NewDesignDir"))
        Assert.Equal("False", Setting("KeepFolders"))
        For Each name As String In {"Frame_CPY.iam", "Bracket_CPY.iam", "Arm_CPY.ipt", "Plate_CPY.ipt", "Cover_CPY.ipt", "PlateDerived_CPY.ipt"}
            Assert.True(File.Exists(Path.Combine(second, name)), name & " not copied")
        Next
        Assert.Equal({Path.Combine(second, "Arm_CPY.ipt")}, Refs(Path.Combine(second, "Bracket_CPY.iam")))
        Assert.Empty(Directory.GetFileSystemEntries(first))
        Assert.DoesNotContain("Keep folder hierarchy", File.ReadAllText(Path.Combine(second, "Frame_CPY-Logfile.txt")))
    End Sub

    ' Job 14, state "1": a rename turns drawing copying off (and keeps it off in the settings).
    <Fact>
    Public Sub MigrationState1RenameTurnsDrawingCopyOff()
        Dim design As String = CopySample()
        Dim args As String() = SampleArgs(design)
        args(1) = "1"
        Start(args, settings:={"CopyDrawings=True"})
        ClickAt(UndoX, UndoY)
        TypeAt(PrefixX, PrefixY, "N-")
        TypeAt(PrefixX, SuffixY, "-1")
        ClickNamed("Rename")
        CopyAndFinish()

        Assert.Equal("False", Setting("CopyDrawings"))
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
        Assert.Equal("C:\Temp", Setting("NewDesignDir"))
        Browse(out)
        ClickAt(ClearX, PathY)
        CopyAndFinish()

        For Each name As String In {"Frame.iam", "Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt"}
            Assert.True(File.Exists(Path.Combine(out, name)), name & " not copied")
        Next
        Assert.Contains(Path.Combine(out, "Bracket.iam"), Refs(Path.Combine(out, "Frame.iam")))
        Assert.Empty(Found(out, "*_CPY*"))
    End Sub

    ' Job 14: a drawing saved in an older release is listed in NotMigratedDrawings.txt; No continues and removes the list.
    <Fact>
    Public Sub OldDrawingIsListedInNotMigratedDrawings()
        Dim design As String = CopySample()
        Dim drawing As String = Path.Combine(design, "Parts", "Plate.idw")
        File.WriteAllText(drawing, File.ReadAllText(drawing).Replace("SavedVersion=28.0", "SavedVersion=27.0"))
        Start(SampleArgs(design), ready:=False)
        Assert.True(WaitForWindow("^Migrating Drawing Files$") IsNot Nothing, "no question about the drawings")
        Dim list As String = Path.Combine(design, "NotMigratedDrawings.txt")
        Dim lines As String() = File.ReadAllLines(list)
        Assert.Equal(drawing, Path.GetFullPath(lines.Single().Replace("\"c, "/"c)))
        ClickNamed("No")
        WaitReady()

        Assert.False(File.Exists(list))
    End Sub

End Class
