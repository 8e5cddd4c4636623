' The start job of CopyDesign.exe (job 1) and its argument check, run as the add-in starts it.
Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartShowsTheSampleDesignInLiteState()
        Dim design As String = CopySample()
        Start(SampleArgs(design))
        ' The preview writes the top assembly's thumbnail to the temp folder.
        Assert.True(PreviewShows(Home, Path.Combine(design, "Frame.iam")), "the start does not show the top assembly's thumbnail")
        Close(Window)
        Assert.True(Program.WaitForExit(30000), "the program did not close")
        Assert.Equal(0, Program.ExitCode)
    End Sub

    ' A design file that is not there: the message, then the program ends without an exception.
    <Fact>
    Public Sub MissingDesignFileShowsTheMessageAndEndsQuietly()
        Dim args As String() = SampleArgs(CopySample())
        args(0) = Path.Combine(Path.GetDirectoryName(args(0)), "Missing.iam")
        Launch(args)
        Assert.True(WaitForWindow("^Copy Design Tool$", 60) IsNot Nothing, "no message about the missing file")
        ClickNamed("OK")
        Assert.True(Program.WaitForExit(30000), "the program did not end")
        Assert.True(Program.ExitCode = 0, "exit code " & Program.ExitCode & "; the program printed:" & vbLf & ProgramOutput(Program))
    End Sub

    <Fact>
    Public Sub WrongArgumentCountEndsWithExitCode1()
        Using p As Process = StartCopyDesign({"a", "b"})
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(1, p.ExitCode)
        End Using
    End Sub

End Class
