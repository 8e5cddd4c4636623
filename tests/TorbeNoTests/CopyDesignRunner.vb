' Starts the real build/Addins/CopyDesign.exe under Mono on an X display, as the add-in starts it
' (13 quoted positional arguments, empty ones as <EMPTY>), and watches it from outside with xdotool
' and import. Reused by every CopyDesign.exe test.

' The tests share one display and find windows by name, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module CopyDesignRunner

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Public Const PrefixX As Integer = 362, PrefixY As Integer = 184, SuffixY As Integer = 212
    Public Const UndoX As Integer = 483, UndoY As Integer = 221, NewNameX As Integer = 460

    Private _display As String
    Private _xvfb As Process
    Private _keeper As IntPtr
    Private ReadOnly _output As New Runtime.CompilerServices.ConditionalWeakTable(Of Process, Text.StringBuilder)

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
    ''' then reads "" and Enum.Parse throws. A filled user.config keeps its values. A "Name=Value" override
    ''' replaces the default of that setting.
    ''' </summary>
    Public Sub SeedUserSettings(home As String, ParamArray changes() As String)
        Dim changed As Dictionary(Of String, String) = changes.Select(Function(o) o.Split(New Char() {"="c}, 2)).ToDictionary(Function(o) o(0), Function(o) o(1))
        Dim settingsType As Type = Reflection.Assembly.LoadFrom(ExePath()).GetType("TorbeNo.My.MySettings")
        Dim values As New Text.StringBuilder
        For Each p As Reflection.PropertyInfo In settingsType.GetProperties()
            Dim d = CType(Attribute.GetCustomAttribute(p, GetType(Configuration.DefaultSettingValueAttribute)), Configuration.DefaultSettingValueAttribute)
            If d IsNot Nothing Then values.AppendFormat("<setting name=""{0}"" serializeAs=""String""><value>{1}</value></setting>", p.Name, Security.SecurityElement.Escape(If(changed.ContainsKey(p.Name), changed(p.Name), d.Value)))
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

    Public Function UserConfig(home As String) As String
        Return Directory.GetFiles(home, "user.config", SearchOption.AllDirectories)(0)
    End Function

    ''' <summary>The value of a user setting as the program saved it in home.</summary>
    Public Function Setting(home As String, name As String) As String
        Return Text.RegularExpressions.Regex.Match(File.ReadAllText(UserConfig(home)), "<setting name=""" & name & """ serializeAs=""String"">\s*<value>([^<]*)</value>").Groups(1).Value
    End Function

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
            Dim until As Date = Date.Now.AddSeconds(10)
            Do Until File.Exists("/tmp/.X11-unix/X" & n) OrElse Date.Now > until
                Threading.Thread.Sleep(100)
            Loop
        End If
        ' Xvfb started without -noreset (as xvfb-run starts it) resets when its last client leaves, and
        ' a program that connects meanwhile gets "Could not open display" and ends with exit code 1.
        ' Between one program and the next, the short xdotool calls are the only clients: this
        ' connection, open as long as the test process, keeps the server from resetting.
        _keeper = XOpenDisplay(_display)
        Return _display
    End Function

    Private Declare Ansi Function XOpenDisplay Lib "libX11.so.6" (name As String) As IntPtr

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
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True,
            .WorkingDirectory = Path.GetDirectoryName(ExePath())}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("DISPLAY") = Display()
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("TMPDIR") = home
        psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Dim p As Process = Process.Start(psi)
        Dim output As New Text.StringBuilder
        _output.Add(p, output)
        Dim keep As DataReceivedEventHandler = Sub(sender, e)
                                                   If e.Data Is Nothing Then Return
                                                   SyncLock output
                                                       output.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        AddHandler p.OutputDataReceived, keep
        AddHandler p.ErrorDataReceived, keep
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Return p
    End Function

    ''' <summary>What a program started by StartCopyDesign printed so far (stdout and stderr), for assertion messages.</summary>
    Public Function ProgramOutput(p As Process) As String
        Dim output As Text.StringBuilder = Nothing
        If p Is Nothing OrElse Not _output.TryGetValue(p, output) Then Return ""
        SyncLock output
            Return output.ToString()
        End SyncLock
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

    ''' <summary>Waits until no visible window's name matches the regular expression; False if one is still there.</summary>
    Public Function WaitGone(name As String, Optional timeoutSeconds As Integer = 20) As Boolean
        Dim until As Date = Date.Now.AddSeconds(timeoutSeconds)
        Do While Xdo("search --onlyvisible --name """ & name & """") <> ""
            If Date.Now > until Then Return False
            Threading.Thread.Sleep(250)
        Loop
        Return True
    End Function

    ''' <summary>Runs ImageMagick's import on one window, with options, into target (a file or format:file).</summary>
    Public Sub Capture(window As String, options As String, target As String)
        Dim psi As New ProcessStartInfo("import", "-window " & window & " " & options & " """ & target & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("DISPLAY") = Display()
        Process.Start(psi).WaitForExit()
    End Sub

    ''' <summary>Clicks at x, y in the window's own coordinates.</summary>
    Public Sub Click(window As String, x As Integer, y As Integer)
        Xdo("mousemove --window " & window & " " & x & " " & y & " click 1")
    End Sub

    ''' <summary>Clicks at x, y in the window and gives the program time to answer.</summary>
    Public Sub ClickAt(window As String, x As Integer, y As Integer)
        Click(window, x, y)
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Clicks the control whose window is named name (its text), once it is there.</summary>
    Public Sub ClickNamed(name As String)
        Dim control As String = WaitForWindow("^" & Text.RegularExpressions.Regex.Escape(name) & "$", 60)
        Assert.True(control IsNot Nothing, "no window named " & name)
        ClickAt(control, 8, 8)
    End Sub

    ''' <summary>Replaces the text of the box at x, y with value.</summary>
    Public Sub TypeAt(window As String, x As Integer, y As Integer, value As String)
        ClickAt(window, x, y)
        Xdo("key ctrl+a")
        Xdo("type -- """ & value & """")
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Types the prefix and the suffix (or find text) of the rename panel, those not Nothing, and clicks Rename.</summary>
    Public Sub RenameWith(window As String, prefix As String, Optional suffix As String = Nothing)
        If prefix IsNot Nothing Then TypeAt(window, PrefixX, PrefixY, prefix)
        If suffix IsNot Nothing Then TypeAt(window, PrefixX, SuffixY, suffix)
        ClickNamed("Rename")
    End Sub

    ''' <summary>Copy, then No on the finish message ("View log file?"); the Cancel button reads Done afterwards.</summary>
    Public Sub CopyAndFinish()
        ClickNamed("Copy")
        Assert.True(WaitForWindow("^View log file\?$|^No$", 120) IsNot Nothing, "no finish message")
        ClickNamed("No")
        Assert.True(WaitForWindow("^Done$", 20) IsNot Nothing, "Cancel did not turn into Done")
    End Sub

    ''' <summary>Asserts that each named file is in folder.</summary>
    Public Sub AssertCopied(folder As String, ParamArray names() As String)
        For Each name As String In names
            Assert.True(File.Exists(Path.Combine(folder, name)), name & " not copied")
        Next
    End Sub

    ''' <summary>Full paths a stand-in document refers to in its lines starting with key ("...|full path" as the server saves them).</summary>
    Public Function Refs(file As String, Optional key As String = "Reference=") As String()
        Return IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith(key)).Select(Function(l) l.Split("|"c).Last()).ToArray()
    End Function

    ''' <summary>Waits until the preview's temp file in home holds the thumbnail stored in the stand-in document file.</summary>
    Public Function PreviewShows(home As String, file As String) As Boolean
        Dim expected As Byte() = Convert.FromBase64String(IO.File.ReadAllLines(file).First(Function(l) l.StartsWith("Thumbnail=")).Substring(10))
        Dim preview As String = Path.Combine(home, "PartThumbnail.wmf")
        Dim until As Date = Date.Now.AddSeconds(20)
        Do Until Date.Now > until
            Try
                If IO.File.ReadAllBytes(preview).SequenceEqual(expected) Then Return True
            Catch ex As IOException
            End Try
            Threading.Thread.Sleep(250)
        Loop
        Return False
    End Function

    ''' <summary>Closes the main window with its Cancel button (bottom right, above the status bar).</summary>
    Public Sub Close(window As String)
        Dim geometry As String() = Xdo("getwindowgeometry --shell " & window).Split(ControlChars.Lf)
        Dim w As Integer = CInt(geometry.First(Function(l) l.StartsWith("WIDTH=")).Substring(6))
        Dim h As Integer = CInt(geometry.First(Function(l) l.StartsWith("HEIGHT=")).Substring(7))
        Click(window, w - 50, h - 36)
    End Sub

End Module

''' <summary>
''' A test of CopyDesign.exe: one run of the program at a time on user settings of its own, ended
''' (and waited for, so none of its windows meets the next test) after the test.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected Program As Process
    Protected Window As String
    Protected Home As String

    ''' <summary>Starts the program with the default user settings changed by "Name=Value" items, without waiting.</summary>
    Protected Sub Launch(args As String(), ParamArray settings() As String)
        Home = NewTempDir()
        SeedUserSettings(Home, settings)
        Program = StartCopyDesign(args, Home)
    End Sub

    ''' <summary>Launch, then waits until the main window is ready.</summary>
    Protected Sub Start(args As String(), ParamArray settings() As String)
        Launch(args, settings)
        WaitReady()
    End Sub

    ''' <summary>Starts the program again with args on the same user settings (Home).</summary>
    Protected Sub Restart(args As String())
        If Program IsNot Nothing Then Program.Dispose()
        Program = StartCopyDesign(args, Home)
        WaitReady()
    End Sub

    ''' <summary>Waits for the main window, its "Ready" and the end of the wait window.</summary>
    Protected Sub WaitReady()
        Window = WaitForWindow("Frame\.iam.*\[Lite Version\]")
        Assert.True(Window IsNot Nothing AndAlso WaitForWindow("^Ready$") IsNot Nothing AndAlso WaitGone("^Please wait$"),
                    "the program did not get ready" & If(Program.HasExited, " (exit code " & Program.ExitCode & ")", "") & "; it printed:" & vbLf & ProgramOutput(Program))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing Then
            If Not Program.HasExited Then Program.Kill()
            Program.WaitForExit(15000)
            Program.Dispose()
        End If
    End Sub

End Class
