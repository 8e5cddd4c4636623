' Starts the real build/Addins/CopyDesign.exe under Mono on an X display, as the add-in starts it
' (13 quoted positional arguments, empty ones as <EMPTY>), and watches it from outside with xdotool
' and import. Reused by every CopyDesign.exe test.

' The tests share one display and find windows by name, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module CopyDesignRunner

    Private _display As String
    Private _xvfb As Process

    ''' <summary>The checkout: the first folder above the test assembly that holds CopyDesign.slnx.</summary>
    Public Function RepoRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "CopyDesign.slnx"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    Public Function ExePath() As String
        Return Path.Combine(RepoRoot(), "build", "Addins", "CopyDesign.exe")
    End Function

    Public Function NewTempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "cdt-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Copies stubs/sample into a new temp folder and returns that folder.</summary>
    Public Function CopySample() As String
        Dim source As String = Path.Combine(RepoRoot(), "stubs", "sample")
        Dim target As String = NewTempDir()
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim t As String = Path.Combine(target, f.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(t))
            File.Copy(f, t)
        Next
        Return target
    End Function

    ''' <summary>
    ''' The 13 arguments the add-in sends for the sample design copied to folder: the top assembly,
    ''' migration "0", licence "False" (the licence stand-in refuses), the project file, the project's
    ''' content-centre folder, the content-centre libraries folder, no ignore list, the workspace, the
    ''' design data folder, a library list file ("name;path" lines, as the add-in writes it), the
    ''' project name, no workgroups and vault type "0".
    ''' </summary>
    Public Function SampleArgs(folder As String) As String()
        Dim libraryList As String = Path.Combine(NewTempDir(), "LibraryList.lst")
        File.WriteAllText(libraryList, "Library;" & Path.Combine(folder, "Library") & vbCrLf)
        Return {Path.Combine(folder, "Frame.iam"), "0", "False", Path.Combine(folder, "Sample.ipj"),
                Path.Combine(folder, "Content Center Files"), Path.Combine(folder, "Content Center Libraries"), "",
                folder, Path.Combine(folder, "Design Data"), libraryList, "Sample", "", "0"}
    End Function

    ''' <summary>
    ''' Fills the program's user.config in home with the defaults of its settings. Mono's settings
    ''' provider writes every setting a run did not change as an empty value on My.Settings.Save, and
    ''' reads it back empty: on a new user.config the start's Lite branch saves, the sort direction
    ''' then reads "" and Enum.Parse throws. A filled user.config keeps its values.
    ''' </summary>
    Public Sub SeedUserSettings(home As String)
        Dim settingsType As Type = Reflection.Assembly.LoadFrom(ExePath()).GetType("TorbeNo.My.MySettings")
        Dim values As New Text.StringBuilder
        For Each p As Reflection.PropertyInfo In settingsType.GetProperties()
            Dim d = CType(Attribute.GetCustomAttribute(p, GetType(Configuration.DefaultSettingValueAttribute)), Configuration.DefaultSettingValueAttribute)
            If d IsNot Nothing Then values.AppendFormat("<setting name=""{0}"" serializeAs=""String""><value>{1}</value></setting>", p.Name, Security.SecurityElement.Escape(d.Value))
        Next
        Dim hash As Byte() = Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("file://" & ExePath()))
        Dim dir As String = Path.Combine(home, ".local", "share", "CopyDesign", "CopyDesign.exe_Url_" & BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant())
        Directory.CreateDirectory(dir)
        Dim section As String = "System.Configuration.{0}, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"
        File.WriteAllText(Path.Combine(dir, "user.config"),
            "<?xml version=""1.0"" encoding=""utf-8""?><configuration><configSections>" &
            "<sectionGroup name=""userSettings"" type=""" & String.Format(section, "UserSettingsGroup") & """>" &
            "<section name=""TorbeNo.My.MySettings"" type=""" & String.Format(section, "ClientSettingsSection") & """ requirePermission=""false"" />" &
            "</sectionGroup></configSections><userSettings><TorbeNo.My.MySettings>" & values.ToString() &
            "</TorbeNo.My.MySettings></userSettings></configuration>")
    End Sub

    ''' <summary>
    ''' The X display: DISPLAY from the environment (xvfb-run -a dotnet test), else an Xvfb of its
    ''' own on a free display number, ended after the test process.
    ''' </summary>
    Public Function Display() As String
        If _display IsNot Nothing Then Return _display
        _display = Environment.GetEnvironmentVariable("DISPLAY")
        If String.IsNullOrEmpty(_display) Then
            Dim n As Integer = 90
            Do While File.Exists("/tmp/.X" & n & "-lock")
                n += 1
            Loop
            ' A shell keeps the Xvfb and ends it once the test process is gone.
            Dim script As String = "Xvfb :" & n & " -screen 0 1280x1024x24 -nolisten tcp & x=$!; while kill -0 " &
                Process.GetCurrentProcess().Id & " 2>/dev/null; do sleep 1; done; kill $x"
            _xvfb = Process.Start(New ProcessStartInfo("sh", "-c """ & script & """") With {.UseShellExecute = False})
            _display = ":" & n
            Threading.Thread.Sleep(1500)
        End If
        Return _display
    End Function

    ''' <summary>Quotes one argument as the add-in's MakeArg does.</summary>
    Private Function Quote(value As String) As String
        If String.IsNullOrEmpty(value) Then value = "<EMPTY>"
        If value.EndsWith("\") Then value &= "\"
        Return """" & value & """"
    End Function

    ''' <summary>
    ''' Starts CopyDesign.exe from build/Addins with MONO_IOMAP=all on the display. home (default: a
    ''' new temp folder with seeded settings) is the program's HOME and TMPDIR, so its user settings
    ''' and temp files stay apart from other runs.
    ''' </summary>
    Public Function StartCopyDesign(args As String(), Optional home As String = Nothing) As Process
        If home Is Nothing Then
            home = NewTempDir()
            SeedUserSettings(home)
        End If
        Dim psi As New ProcessStartInfo("mono", Quote(ExePath()) & " " & String.Join(" ", args.Select(AddressOf Quote))) With {
            .UseShellExecute = False,
            .WorkingDirectory = Path.GetDirectoryName(ExePath())}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("DISPLAY") = Display()
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("TMPDIR") = home
        psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Return Process.Start(psi)
    End Function

    ''' <summary>Runs xdotool on the display and returns what it printed.</summary>
    Public Function Xdo(args As String) As String
        Dim psi As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("DISPLAY") = Display()
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Waits for a visible window whose name matches the regular expression; its id, or Nothing.</summary>
    Public Function WaitForWindow(name As String, Optional timeoutSeconds As Integer = 90) As String
        Dim until As Date = Date.Now.AddSeconds(timeoutSeconds)
        Do While Date.Now < until
            Dim found As String = Xdo("search --onlyvisible --name """ & name & """")
            If found <> "" Then Return found.Split(ControlChars.Lf)(0)
            Threading.Thread.Sleep(500)
        Loop
        Return Nothing
    End Function

    Public Function WindowName(window As String) As String
        Return Xdo("getwindowname " & window)
    End Function

    ''' <summary>Saves a screenshot of the whole display as a PNG file.</summary>
    Public Sub Screenshot(file As String)
        Dim psi As New ProcessStartInfo("import", "-window root """ & file & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("DISPLAY") = Display()
        Process.Start(psi).WaitForExit()
    End Sub

    ''' <summary>Clicks at x, y in the window's own coordinates.</summary>
    Public Sub Click(window As String, x As Integer, y As Integer)
        Xdo("mousemove --window " & window & " " & x & " " & y & " click 1")
    End Sub

    ''' <summary>Closes the main window with its Cancel button (bottom right, above the status bar).</summary>
    Public Sub Close(window As String)
        Dim geometry As String() = Xdo("getwindowgeometry --shell " & window).Split(ControlChars.Lf)
        Dim w As Integer = CInt(geometry.First(Function(l) l.StartsWith("WIDTH=")).Substring(6))
        Dim h As Integer = CInt(geometry.First(Function(l) l.StartsWith("HEIGHT=")).Substring(7))
        Click(window, w - 50, h - 36)
    End Sub

End Module
