' The start job of CopyDesign.exe (job 1) and its argument check, run as the add-in starts it.
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheSampleDesignInLiteState()
        Dim design As String = CopySample()
        Dim home As String = NewTempDir()
        SeedUserSettings(home)
        Using p As Process = StartCopyDesign(SampleArgs(design), home)
            Try
                Dim window As String = WaitForWindow("Frame\.iam.*\[Lite Version\]")
                Assert.True(window IsNot Nothing, "no main window in the Lite state")
                ' The preview writes the top assembly's thumbnail to the temp folder.
                Dim thumbnail As String = Path.Combine(home, "PartThumbnail.wmf")
                Dim until As Date = Date.Now.AddSeconds(20)
                Do Until File.Exists(thumbnail) OrElse Date.Now > until
                    Threading.Thread.Sleep(250)
                Loop
                Dim written As String = File.ReadAllLines(Path.Combine(design, "Frame.iam")).First(Function(l) l.StartsWith("Thumbnail=")).Substring(10)
                Assert.Equal(Convert.FromBase64String(written), File.ReadAllBytes(thumbnail))
                Close(window)
                Assert.True(p.WaitForExit(30000), "the program did not close")
                Assert.Equal(0, p.ExitCode)
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WrongArgumentCountEndsWithExitCode1()
        Using p As Process = StartCopyDesign({"a", "b"})
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(1, p.ExitCode)
        End Using
    End Sub

End Class
