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

    <Fact>
    Public Sub WrongArgumentCountEndsWithExitCode1()
        Using p As Process = StartCopyDesign({"a", "b"})
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(1, p.ExitCode)
        End Using
    End Sub

End Class
