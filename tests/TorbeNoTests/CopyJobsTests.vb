' The copy jobs of CopyDesign.exe (scope jobs 2, 3, 7, 8 and 9), run through the real exe on a copy of
' the sample design in the refused (Lite) state, and checked by reading the written stand-in documents.
Public Class CopyJobsTests
    Inherits ProgramTest

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Private Const MainDrawingX As Integer = 543, MainDrawingY As Integer = 41
    Private Const PlateRowY As Integer = 374, FileNameX As Integer = 209

    Private Shared Function Prop(file As String, name As String) As String
        Return System.IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith("Property=") AndAlso l.Split("|"c)(1) = name).Select(Function(l) l.Split(New Char() {"|"c}, 3)(2)).FirstOrDefault()
    End Function

    ' Job 2: copy to another existing folder with a prefix and suffix rename.
    <Fact>
    Public Sub CopyToAnotherFolderRenamesAndRelinksTheCopies()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out)
        RenameWith(Window, "P-", "-S")
        CopyAndFinish()

        AssertCopied(out, "P-Frame-S.iam", "P-Bracket-S.iam", "P-Arm-S.ipt", "P-Plate-S.ipt", "P-Cover-S.ipt", "P-PlateDerived-S.ipt")
        Assert.Equal({Path.Combine(out, "P-Bracket-S.iam"), Path.Combine(out, "P-Plate-S.ipt"), Path.Combine(out, "P-Cover-S.ipt"),
                      Path.Combine(out, "P-PlateDerived-S.ipt"), Path.Combine(design, "Library", "Bolt.ipt"), Path.Combine(design, "Content Center Files", "Nut M8.ipt")},
                     Refs(Path.Combine(out, "P-Frame-S.iam")))
        Assert.Equal({Path.Combine(out, "P-Arm-S.ipt")}, Refs(Path.Combine(out, "P-Bracket-S.iam")))
        Assert.Equal({Path.Combine(out, "P-Plate-S.ipt")}, Refs(Path.Combine(out, "P-PlateDerived-S.ipt")))
        Assert.False(File.Exists(Path.Combine(out, "Bolt.ipt")))
        Dim log As String = File.ReadAllText(Path.Combine(out, "P-Frame-S-Logfile.txt"))
        For Each line As String In {"----START LOGFILE COPY DESIGN TOOL-----", "NEW DESIGN:  P-Frame-S", ">>>> SETTINGS <<<<", "Copied model files:  6 of 6",
                                    "Resolved references:  1 of 1", "Resolved derived parts:  1", "END OF LOG FILE"}
            Assert.Contains(line, log)
        Next
    End Sub

    ' Job 3: "Source Path" gives _CPY names; the assembly beside the source, the rest in the subfolder (SubfolderSource).
    <Fact>
    Public Sub CopyIntoTheSourceFolderAddsCpyNamesAndTheSubfolder()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        CopyAndFinish()

        Dim subfolder As String = Path.Combine(design, "Frame_CPY")
        Assert.Equal({Path.Combine(subfolder, "Bracket_CPY.iam"), Path.Combine(subfolder, "Plate_CPY.ipt"), Path.Combine(subfolder, "Cover_CPY.ipt"),
                      Path.Combine(subfolder, "PlateDerived_CPY.ipt"), Path.Combine(design, "Library", "Bolt.ipt"), Path.Combine(design, "Content Center Files", "Nut M8.ipt")},
                     Refs(Path.Combine(design, "Frame_CPY.iam")))
        Assert.Equal({Path.Combine(subfolder, "Arm_CPY.ipt")}, Refs(Path.Combine(subfolder, "Bracket_CPY.iam")))
        Assert.Equal({Path.Combine(design, "Sub", "Bracket.iam")}, Refs(Path.Combine(design, "Frame.iam")).Take(1).ToArray())
        Assert.Contains("   Copy to source path", File.ReadAllText(Path.Combine(design, "Frame_CPY-Logfile.txt")))
    End Sub

    ' Job 3 with SubfolderSource off: every copy beside the source assembly.
    <Fact>
    Public Sub SourcePathWithoutSubfolderCopiesBesideTheSource()
        Dim design As String = CopySample()
        Start(SampleArgs(design), "SubfolderSource=False")
        CopyAndFinish()

        Assert.False(Directory.Exists(Path.Combine(design, "Frame_CPY")))
        Assert.Equal({Path.Combine(design, "Arm_CPY.ipt")}, Refs(Path.Combine(design, "Bracket_CPY.iam")))
        Assert.Equal(Path.Combine(design, "Plate_CPY.ipt"), Refs(Path.Combine(design, "PlateDerived_CPY.ipt")).Single())
    End Sub

    ' Job 3: two rows with one new name are marked red and the copy is refused.
    <Fact>
    Public Sub DuplicateNewNameInTheSourceFolderIsRefused()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ClickAt(Window, UndoX, UndoY)
        ' Two cells of the Plate row selected: the rename then applies to that row only.
        Click(Window, FileNameX, PlateRowY)
        Xdo("keydown shift mousemove --window " & Window & " " & NewNameX & " " & PlateRowY & " click 1 keyup shift")
        RenameWith(Window, Nothing, "Derived")
        ClickNamed("Copy")
        Assert.True(WaitForWindow("^OK$", 30) IsNot Nothing, "no duplicate-name message")
        ' The new-name cells of the grid's rows hold red text.
        Dim pixels As String = Path.Combine(NewTempDir(), "grid.txt")
        Capture(Window, "-crop 250x110+340+320 -depth 8", "txt:" & pixels)
        Assert.Contains("#FF0000", File.ReadAllText(pixels))
        ClickNamed("OK")

        Assert.Empty(Directory.GetFiles(design, "FrameDerived*"))
        Assert.False(Directory.Exists(Path.Combine(design, "FrameDerived")))
    End Sub

    ' Job 7: the main drawing, its presentation and the part drawing copied and relinked to the copies.
    <Fact>
    Public Sub DrawingsAndPresentationAreCopiedAndRelinked()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out, "CopyDrawings=True")
        RenameWith(Window, "N-")
        CopyAndFinish()

        Assert.Equal({Path.Combine(out, "N-Frame.iam"), Path.Combine(out, "N-Frame.ipn")}, Refs(Path.Combine(out, "N-Frame.idw")))
        Assert.Equal({Path.Combine(out, "N-Frame.iam")}, Refs(Path.Combine(out, "N-Frame.ipn")))
        Assert.Equal({Path.Combine(out, "N-Plate.ipt")}, Refs(Path.Combine(out, "N-Plate.idw")))
        Dim log As String = File.ReadAllText(Path.Combine(out, "N-Frame-Logfile.txt"))
        Assert.Contains("Copied drawings:  2", log)
        Assert.Contains("Copied presentation files:  1", log)
    End Sub

    ' Job 7: the main drawing button leaves the main drawing out and lowers the count.
    <Fact>
    Public Sub MainDrawingToggleLeavesTheMainDrawingOut()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out, "CopyDrawings=True")
        Assert.NotNull(WaitForWindow("^Copy Drawings \(2\)$", 10))
        Click(Window, MainDrawingX, MainDrawingY)
        Assert.NotNull(WaitForWindow("^Copy Drawings \(1\)$", 10))
        CopyAndFinish()

        Assert.False(File.Exists(Path.Combine(out, "Frame.idw")))
        Assert.False(File.Exists(Path.Combine(out, "Frame.ipn")))
        Assert.Equal({Path.Combine(out, "Plate.ipt")}, Refs(Path.Combine(out, "Plate.idw")))
        Assert.Contains("Copied drawings:  1", File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt")))
    End Sub

    ' Job 8: linked file, libraries and a new project file (workgroups need Keep folders).
    <Fact>
    Public Sub LinkedFilesLibrariesAndProjectFileAreCopied()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Dim args As String() = SampleArgs(design)
        ' The Parts folder as workgroup "Common"; of the configured libraries, one without a .idcl file is
        ' dropped and "AB_Steel" is written without the text before its underscore.
        args(11) = Path.Combine(NewTempDir(), "Workgroups.lst")
        File.WriteAllText(args(11), "Common;" & Path.Combine(design, "Parts") & vbCrLf)
        Dim ipj As String = Path.Combine(design, "Sample.ipj")
        File.WriteAllText(ipj, File.ReadAllText(ipj).Replace("</ConfiguredLibraries>", "<Library DisplayName=""Gone"" InternalName=""{1}"" IsReadOnly=""True"" LibraryAttachName=""Gone"" ServerName=""DesktopContent"" />" &
            "<Library DisplayName=""Steel"" InternalName=""{2}"" IsReadOnly=""True"" LibraryAttachName=""AB_Steel"" ServerName=""DesktopContent"" /></ConfiguredLibraries>"))
        File.WriteAllText(Path.Combine(design, "Content Center Libraries", "AB_Steel.idcl"), "")
        ' Mono only: CopyFiles creates a row's target folder level by level on "\", but Path.GetDirectoryName
        ' gives it back with "/", so the workgroup folder must exist already (see README).
        Directory.CreateDirectory(Path.Combine(out, "Workgroups", "Common"))
        Start(args, "NewDesignDir=" & out, "KeepFolders=True", "CopyLibraryFiles=True", "CopyLinkedFiles=True", "CopyProjectFile=True")
        CopyAndFinish()

        Dim plate As String = Path.Combine(out, "Workgroups", "Common", "Plate.ipt")
        Assert.Equal({Path.Combine(out, "referenced OLE files", "Plate-Notes.txt")}, Refs(plate, "OLE="))
        Assert.True(File.Exists(Path.Combine(out, "referenced OLE files", "Plate-Notes.txt")))
        Assert.True(File.Exists(Path.Combine(out, "Libraries", "Library", "Bolt.ipt")))
        Assert.True(File.Exists(Path.Combine(out, "Libraries", "Content Center Files", "Nut M8.ipt")))
        Assert.Contains(plate, Refs(Path.Combine(out, "Frame.iam")))
        Dim project As Xml.Linq.XElement = Xml.Linq.XDocument.Load(Path.Combine(out, "Frame.ipj")).Root
        Assert.Equal(".\", project.Element("Workspace").Value)
        Assert.Equal("Common=.\Workgroups\Common", String.Join(",", project.Element("WorkgroupPaths").Elements("Path").Select(Function(p) p.Attribute("Name").Value & "=" & p.Value)))
        Assert.Equal("Library=.\Libraries\Library", String.Join(",", project.Element("LibraryPaths").Elements("Path").Select(Function(p) p.Attribute("Name").Value & "=" & p.Value)))
        Assert.Equal(".\Libraries\Content Center Files", project.Element("ContentCenterPath").Value)
        Assert.Equal("Standard,Steel", String.Join(",", project.Element("ConfiguredLibraries").Elements("Library").Select(Function(l) l.Attribute("LibraryAttachName").Value)))
        Dim log As String = File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt"))
        Assert.Contains("Copied library files:  2 of 2", log)
        Assert.Contains("Copied linked files:  1", log)
        Assert.Contains("Project file is copied", log)
    End Sub

    ' Job 9: a copy adds DesignCount and Design-N to the source's "CDT History" set.
    <Fact>
    Public Sub CopyAddsTheDesignToTheSourceHistory()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out)
        CopyAndFinish()

        Dim source As String = Path.Combine(design, "Frame.iam")
        Assert.Equal("2", Prop(source, "DesignCount"))
        Assert.StartsWith("2;Frame;", Prop(source, "Design-2"))
        Assert.EndsWith(";" & out, Prop(source, "Design-2"))
        Assert.StartsWith("1;Frame-Old;", Prop(source, "Design-1"))
        Assert.Contains("Copied Design Nr.:  #2", File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt")))
    End Sub

    ' A top assembly copy that fails (a folder of its name in the target) is logged, and the other
    ' copies are made and finished.
    <Fact>
    Public Sub FailedCopyOfTheTopAssemblyIsLoggedAndTheRestCopied()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Directory.CreateDirectory(Path.Combine(out, "Frame.iam"))
        Start(SampleArgs(design), "NewDesignDir=" & out)
        CopyAndFinish()

        AssertCopied(out, "Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt")
        Dim log As String = File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt"))
        Assert.Contains("100-open new copied main assembly failed:  " & out, log)
    End Sub

    ' Keep folders with files outside the workspace (here deeper than every file): they go to the
    ' target folder itself.
    <Fact>
    Public Sub KeepFoldersPutsFilesOutsideTheWorkspaceInTheTarget()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Dim args As String() = SampleArgs(design)
        args(7) = Path.Combine(design, "Parts", "Workspace of another design")
        Start(args, "NewDesignDir=" & out, "KeepFolders=True")
        CopyAndFinish()

        AssertCopied(out, "Frame.iam", "Bracket.iam", "Arm.ipt", "Plate.ipt", "Cover.ipt", "PlateDerived.ipt")
        Assert.Contains(Path.Combine(out, "Plate.ipt"), Refs(Path.Combine(out, "Frame.iam")))
    End Sub

    ' A target folder that does not exist is refused before anything is written.
    <Fact>
    Public Sub MissingTargetFolderIsRefused()
        Dim design As String = CopySample()
        Dim out As String = Path.Combine(NewTempDir(), "missing")
        Start(SampleArgs(design), "NewDesignDir=" & out)
        ClickNamed("Copy")
        ClickNamed("OK")

        Assert.False(Directory.Exists(out))
        Assert.Equal("1", Prop(Path.Combine(design, "Frame.iam"), "DesignCount"))
        Assert.NotNull(WaitForWindow("^Cancel$", 5))
    End Sub

    ' A target path longer than the program's limit (252) is refused.
    <Fact>
    Public Sub TooLongTargetPathIsRefused()
        Dim design As String = CopySample()
        Dim out As String = Path.Combine(NewTempDir(), New String("x"c, 240))
        Directory.CreateDirectory(out)
        Start(SampleArgs(design), "NewDesignDir=" & out)
        ClickNamed("Copy")
        ClickNamed("OK")

        Assert.Empty(Directory.GetFileSystemEntries(out))
    End Sub

    ' A target inside the source workspace turns copying libraries, linked files and the project file off.
    <Fact>
    Public Sub TargetInsideTheWorkspaceCopiesNoLibrariesLinkedOrProjectFiles()
        Dim design As String = CopySample()
        Dim out As String = Path.Combine(design, "Copy")
        Directory.CreateDirectory(out)
        Start(SampleArgs(design), "NewDesignDir=" & out, "CopyLibraryFiles=True", "CopyLinkedFiles=True", "CopyProjectFile=True")
        CopyAndFinish()

        Assert.True(File.Exists(Path.Combine(out, "Frame.iam")))
        Assert.False(Directory.Exists(Path.Combine(out, "Libraries")))
        Assert.False(Directory.Exists(Path.Combine(out, "referenced OLE files")))
        Assert.False(File.Exists(Path.Combine(out, "Frame.ipj")))
        Assert.Contains("***WARNING 1: Target of new design is in same workspace", File.ReadAllText(Path.Combine(out, "Frame-Logfile.txt")))
    End Sub

    ' With logging off no log file is written and the finish message only has OK.
    <Fact>
    Public Sub WithoutLogTheFinishMessageOnlyHasOk()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out, "CreateLog=False")
        ClickNamed("Copy")
        ClickNamed("OK")
        Assert.NotNull(WaitForWindow("^Done$", 20))

        Assert.True(File.Exists(Path.Combine(out, "Frame.iam")))
        Assert.Empty(Directory.GetFiles(out, "*Logfile.txt"))
    End Sub

    ' With the copy history off the source's "CDT History" set is left as it was.
    <Fact>
    Public Sub WithoutCopyHistoryTheSourceHistoryIsUntouched()
        Dim design As String = CopySample()
        Dim out As String = NewTempDir()
        Start(SampleArgs(design), "NewDesignDir=" & out, "CopyHistory=False")
        CopyAndFinish()

        Assert.Equal("1", Prop(Path.Combine(design, "Frame.iam"), "DesignCount"))
        Assert.Null(Prop(Path.Combine(design, "Frame.iam"), "Design-2"))
        Assert.Contains(Path.Combine(out, "Bracket.iam"), Refs(Path.Combine(out, "Frame.iam")))
    End Sub

End Class
