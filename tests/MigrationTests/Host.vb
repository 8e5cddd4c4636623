' Helpers of the migration tests: a copy of the sample design (stubs/sample) opened in the CAD host
' stand-in, the migration DLL loaded from build/Addins by reflection as the add-ins load it, the
' form's non-public members, and xdotool clicks on the dialogs the library shows.
Module Host

    Public ReadOnly Root As String = FindRoot()
    Private ReadOnly Display As String = StartDisplay()

    ''' <summary>
    ''' An X display of this test process's own (Xvfb), set as DISPLAY before any window is made, so
    ''' that clicks by window name meet only these tests' dialogs, not other test processes' windows.
    ''' The server is stopped by its shell once this process has ended.
    ''' </summary>
    Private Function StartDisplay() As String
        For n As Integer = 70 To 99
            If File.Exists("/tmp/.X" & n & "-lock") Then Continue For
            Process.Start(New ProcessStartInfo("sh", "-c ""Xvfb :" & n & " -screen 0 1280x1024x24 -nolisten tcp & x=$!; while kill -0 $PPID 2>/dev/null; do sleep 1; done; kill $x""") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            For wait As Integer = 1 To 50
                If File.Exists("/tmp/.X11-unix/X" & n) Then
                    Environment.SetEnvironmentVariable("DISPLAY", ":" & n)
                    Return ":" & n
                End If
                Threading.Thread.Sleep(100)
            Next
        Next
        Return Environment.GetEnvironmentVariable("DISPLAY")
    End Function

    Private Function FindRoot() As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(folder.FullName, "CopyDesign.slnx"))
            folder = folder.Parent
        Loop
        Return folder.FullName
    End Function

    ''' <summary>A fresh copy of the sample design; each "relative path=version" pair sets a file's saved version.</summary>
    Function NewDesign(ParamArray savedVersions() As String) As String
        Dim source As String = Path.Combine(Root, "stubs", "sample")
        Dim folder As String = Path.Combine(Path.GetTempPath(), "migtest-" & Guid.NewGuid().ToString("N"))
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(folder, f.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        For Each pair As String In savedVersions
            Dim parts() As String = pair.Split("="c)
            Dim file As String = Path.Combine(folder, parts(0))
            IO.File.WriteAllText(file, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(file), "SavedVersion=.*", "SavedVersion=" & parts(1)))
        Next
        Return folder
    End Function

    Function SavedVersion(file As String) As String
        Return IO.File.ReadAllLines(file).First(Function(l) l.StartsWith("SavedVersion=")).Substring(13)
    End Function

    ''' <summary>The host stand-in with the design's project active and Frame.iam open, as the add-in finds it.</summary>
    Function OpenHost(folder As String) As Inventor.Application
        Dim app As New Inventor.Application()
        app.DesignProjectManager.DesignProjects.AddExisting(Path.Combine(folder, "Sample.ipj")).Activate()
        app.Documents.Open(Path.Combine(folder, "Frame.iam"))
        Return app
    End Function

    ''' <summary>A class of the migration DLL, created the way the add-in creates it.</summary>
    Function Create(dll As String, className As String) As Object
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(Root, "build", "Addins", dll))
        Return asm.CreateInstance("MatPropMigration." & className)
    End Function

    ''' <summary>MigrationManager with IV and CommonFilesPath set, as the add-in sets them.</summary>
    Function NewManager(dll As String, app As Inventor.Application) As Object
        Dim manager As Object = Create(dll, "MigrationManager")
        manager.IV = app
        manager.CommonFilesPath = Path.Combine(Root, "build", "common-files")
        Return manager
    End Function

    ''' <summary>frmMigration with its Friend IV and CommonFilesPath set and StartMigrationForm called, not shown.</summary>
    Function NewForm(dll As String, app As Inventor.Application) As Object
        Dim form As Object = Create(dll, "frmMigration")
        Member(form, "IV", app)
        Member(form, "CommonFilesPath", Path.Combine(Root, "build", "common-files"))
        form.StartMigrationForm()
        Return form
    End Function

    ''' <summary>Reads (or with a value, sets) a non-public property or field.</summary>
    Function Member(target As Object, name As String, Optional value As Object = Nothing) As Object
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim p = target.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then
            If value IsNot Nothing Then p.SetValue(target, value)
            Return p.GetValue(target)
        End If
        Dim f = target.GetType().GetField(name, flags)
        If value IsNot Nothing Then f.SetValue(target, value)
        Return f.GetValue(target)
    End Function

    ''' <summary>Clicks the Migrate button's handler of a form that is not shown.</summary>
    Sub Migrate(form As Object)
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        form.GetType().GetMethod("btnMigrate_Click", flags).Invoke(form, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Clicks, one after another, in windows found by name (a regular expression of the whole name;
    ''' MessageBox buttons and form buttons are windows of their own); "Name@x,y" clicks at x,y inside
    ''' that window. When a window does not come, the open forms are closed so the test ends.
    ''' </summary>
    Function ClickLater(ParamArray steps() As String) As Task
        Return Task.Run(
            Sub()
                For Each [step] As String In steps
                    Dim name As String = [step].Split("@"c)(0)
                    Dim at As String = If([step].Contains("@"), [step].Split("@"c)(1).Replace(",", " "), "10 10")
                    Dim window As String = ""
                    For attempt As Integer = 1 To 60
                        window = Xdotool("search --onlyvisible --name ""^" & name & "$""").Split(ControlChars.Lf)(0)
                        If window <> "" Then Exit For
                        Threading.Thread.Sleep(500)
                    Next
                    If window = "" Then
                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                            f.BeginInvoke(Sub() f.Close())
                        Next
                        Throw New TimeoutException("No window " & name)
                    End If
                    Threading.Thread.Sleep(700)
                    Xdotool("mousemove --window " & window & " " & at & " click 1")
                Next
            End Sub)
    End Function

    Private Function Xdotool(arguments As String) As String
        Dim psi As New ProcessStartInfo("timeout", "10 xdotool " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

End Module
