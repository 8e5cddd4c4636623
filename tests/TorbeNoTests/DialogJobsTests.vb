' The dialogs and side jobs of CopyDesign.exe (scope jobs 10, 11, 12, 15, 16 and 17), run through the
' real exe on a copy of the sample design in the refused (Lite) state, and checked from outside: window
' names (Mono names each control's X window after its text), the user.config, files written and the pipe.
Public Class DialogJobsTests
    Implements IDisposable

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Private Const SuffixX As Integer = 360, SuffixY As Integer = 212
    Private Const FileNameX As Integer = 150, HeaderY As Integer = 308, FirstRowY As Integer = 330, CoverRowY As Integer = 396
    ' Points in the dialogs (their own coordinates).
    Private Const DrawingsCancelX As Integer = 500, DrawingsCancelY As Integer = 372
    Private Const GeneralTabX As Integer = 55, MiscTabX As Integer = 160, TabY As Integer = 40
    Private Const SchemeDeleteX As Integer = 45, SchemeNewX As Integer = 97, SchemeCancelX As Integer = 820, SchemeButtonsY As Integer = 287
    Private Const SchemeNameX As Integer = 150, SchemeProjectX As Integer = 291, SchemeRow1Y As Integer = 82, SchemeRow2Y As Integer = 104

    Private _program As Process
    Private _window As String
    Private _home As String
    Private _design As String

    ''' <summary>Starts the program on a copy of the sample with the default user settings changed by "Name=Value" items; waits for "Ready".</summary>
    Private Sub Start(ParamArray settings() As String)
        _design = CopySample()
        _home = NewTempDir()
        SeedUserSettings(_home)
        Dim content As String = File.ReadAllText(UserConfig())
        For Each setting As String In settings
            Dim nameValue() As String = setting.Split(New Char() {"="c}, 2)
            content = Text.RegularExpressions.Regex.Replace(content, "(<setting name=""" & nameValue(0) & """ serializeAs=""String""><value>)[^<]*(</value>)",
                                                           "${1}" & Security.SecurityElement.Escape(nameValue(1)) & "${2}")
        Next
        File.WriteAllText(UserConfig(), content)
        Restart()
    End Sub

    ''' <summary>Starts the program again on the same design and user settings.</summary>
    Private Sub Restart()
        If _program IsNot Nothing Then _program.Dispose()
        _program = StartCopyDesign(SampleArgs(_design), _home)
        _window = WaitForWindow("Frame\.iam.*\[Lite Version\]")
        Assert.True(_window IsNot Nothing AndAlso WaitForWindow("^Ready$") IsNot Nothing, "the program did not get ready")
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

    Private Sub ClickAt(window As String, x As Integer, y As Integer)
        Click(window, x, y)
        Threading.Thread.Sleep(700)
    End Sub

    Private Function Visible(name As String) As Boolean
        Return Xdo("search --onlyvisible --name """ & name & """") <> ""
    End Function

    ''' <summary>Waits until the preview's temp file holds the thumbnail stored in the stand-in document file.</summary>
    Private Function PreviewShows(file As String) As Boolean
        Dim expected As Byte() = Convert.FromBase64String(System.IO.File.ReadAllLines(file).First(Function(l) l.StartsWith("Thumbnail=")).Substring(10))
        Dim preview As String = Path.Combine(_home, "PartThumbnail.wmf")
        Dim until As Date = Date.Now.AddSeconds(20)
        Do Until Date.Now > until
            Try
                If System.IO.File.ReadAllBytes(preview).SequenceEqual(expected) Then Return True
            Catch ex As IOException
            End Try
            Threading.Thread.Sleep(250)
        Loop
        Return False
    End Function

    ''' <summary>The darkest pixel of a window (0 black, 1 white): a button's text is black when enabled, grey when not.</summary>
    Private Function Darkest(window As String) As Double
        Dim png As String = Path.Combine(_home, "window.png")
        Dim psi As New ProcessStartInfo("import", "-window " & window & " """ & png & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("DISPLAY") = Display()
        Process.Start(psi).WaitForExit()
        psi = New ProcessStartInfo("convert", """" & png & """ -colorspace gray -format %[fx:minima] info:") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim value As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Double.Parse(value.Trim(), Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    Private Function WindowGeometry() As Dictionary(Of String, Integer)
        Return Xdo("getwindowgeometry --shell " & _window).Split(ControlChars.Lf).Select(Function(l) l.Split("="c)).ToDictionary(Function(kv) kv(0), Function(kv) CInt(kv(1)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _program IsNot Nothing Then
            If Not _program.HasExited Then _program.Kill()
            _program.Dispose()
        End If
    End Sub

    ' Job 10: with FindAD the deep search is offered; it lists the workspace drawings that reference
    ' checked files (Drawings/Bracket-Detail.idw references Sub/Bracket.iam) and, in Lite, can only be
    ' cancelled, so the count shown stays 0.
    <Fact>
    Public Sub DeepDrawingSearchListsReferencingDrawingsAndEndsLocked()
        Start("FindAD=True")
        ClickNamed("Deep Drawing Search")
        Assert.True(WaitForWindow("^Copy Design Tool$", 30) IsNot Nothing, "no question before the search")
        Xdo("key Return")
        Dim dialog As String = WaitForWindow("\[Drawings\]$", 60)
        Assert.True(dialog IsNot Nothing, "no drawings dialog")
        ' Under Mono Parts/Plate.idw is listed as well: the drawing found beside Plate.ipt is kept as
        ' "...Parts\Plate.idw" while the workspace scan gives ".../Parts/Plate.idw" (see the README).
        Assert.True(WaitForWindow("^Drawings found: 2$", 10) IsNot Nothing, "the drawings found are not counted")
        Assert.False(Visible("^OK$"), "OK is shown without a licence")
        ClickAt(dialog, DrawingsCancelX, DrawingsCancelY)
        Assert.True(WaitForWindow("^Deep Drawing Search \(0\)$", 20) IsNot Nothing, "the button text does not show the count")
        Assert.True(Visible("^Copy Drawings \(2\)$"))
    End Sub

    ' Cancel on the question skips the search: the dialog opens with nothing found.
    <Fact>
    Public Sub DeepDrawingSearchCancelledAtTheQuestionFindsNothing()
        Start("FindAD=True")
        ClickNamed("Deep Drawing Search")
        Assert.True(WaitForWindow("^Copy Design Tool$", 30) IsNot Nothing, "no question before the search")
        Xdo("key Escape")
        Assert.True(WaitForWindow("\[Drawings\]$", 60) IsNot Nothing, "no drawings dialog")
        Assert.True(WaitForWindow("^Drawings found: 0$", 10) IsNot Nothing, "drawings were searched after Cancel")
    End Sub

    ' Job 11: the schemes editor writes the example scheme when there is no file, and New, an edited
    ' cell and Delete are written by Update; after the dialog the main window loads the schemes again,
    ' selects the saved scheme and so enables Rename.
    <Fact>
    Public Sub SchemesEditorWritesTheSchemeFileAndTheMainWindowReloadsIt()
        Start("SelectedScheme=Copy of Example")
        Dim rename As String = WaitForWindow("^Rename$")
        Assert.True(Darkest(rename) > 0.3, "Rename is enabled before any scheme is loaded")
        ' In Lite the prefix/suffix panel lies over the scheme panel: the Edit button is reached by keyboard.
        ClickAt(_window, SuffixX, SuffixY)
        Xdo("key --delay 300 Tab Tab space")
        Dim dialog As String = WaitForWindow("\[Schemes\]$", 30)
        Assert.True(dialog IsNot Nothing, "no schemes dialog")
        Dim schemes As String = Path.Combine(_design, "Design Data", "Eldevo", "NumberingSchemes.csv")
        Assert.Equal({"Example;2017;-;P;0;A;0;####;True"}, File.ReadAllLines(schemes))
        ClickAt(dialog, SchemeNewX, SchemeButtonsY)
        ClickNamed("Update")
        Assert.Equal({"Example;2017;-;P;0;A;0;####;True", "Copy of Example;2017;-;P;0;A;0;####;True"}, File.ReadAllLines(schemes))
        ' Mono's grid never raises CurrentCellDirtyStateChanged, so the edit alone leaves Update
        ' disabled; Delete enables it, and Update writes the whole grid with the edit.
        ClickAt(dialog, SchemeProjectX, SchemeRow2Y)
        Xdo("type 2030")
        Xdo("key Return")
        ClickAt(dialog, SchemeNameX, SchemeRow1Y)
        ClickAt(dialog, SchemeDeleteX, SchemeButtonsY)
        ClickNamed("Update")
        Assert.Equal({"Copy of Example;2030;-;P;0;A;0;####;True"}, File.ReadAllLines(schemes))
        ClickAt(dialog, SchemeCancelX, SchemeButtonsY)
        Assert.False(Visible("\[Schemes\]$"))
        Assert.True(Darkest(rename) < 0.2, "the main window did not load the schemes again")
    End Sub

    ' Job 12: the options are stored on OK, those locked without a licence stay off, and FindAD shows
    ' the deep search button; with "open copy" on and nothing listening on the pipe the program still closes.
    <Fact>
    Public Sub SettingsAreStoredOnOkAndFindADShowsTheDeepSearch()
        Start()
        Assert.False(Visible("^Deep Drawing Search$"))
        Dim size As Dictionary(Of String, Integer) = WindowGeometry()
        ClickAt(_window, size("WIDTH") - 270, size("HEIGHT") - 39)
        Dim dialog As String = WaitForWindow("\[Settings\]$", 30)
        Assert.True(dialog IsNot Nothing, "no settings dialog")
        ClickNamed("Find Accompanying Drawings")
        ClickAt(dialog, MiscTabX, TabY)
        ClickNamed("Never Rename Custom Content Center Parts")
        ClickNamed("Store Source File Name in New File")
        ClickNamed("Rename Browser Nodes (Part Number)")
        ClickNamed("Open New Assembly  after Closing Form")
        ClickAt(dialog, GeneralTabX, TabY)
        ClickNamed("OK")
        Assert.True(WaitForWindow("^Deep Drawing Search$", 20) IsNot Nothing, "FindAD does not show the deep search")
        Assert.Equal("True", Setting("FindAD"))
        Assert.Equal("True", Setting("CustomCCparts"))
        Assert.Equal("True", Setting("OpenCopy"))
        Assert.Equal("False", Setting("StoreOldFileName"))
        Assert.Equal("False", Setting("RenameBrowserNodes"))
        Close(_window)
        Assert.True(_program.WaitForExit(30000), "the program did not close with nothing listening on the pipe")
    End Sub

    ' Job 15: the About link shows the about box, which asks the licence stand-in and is refused.
    ' (The Help button ends the program under Mono: see the README.)
    <Fact>
    Public Sub AboutLinkShowsTheRefusedLicence()
        Start()
        ClickNamed("About")
        Dim about As String = WaitForWindow("^About Copy Design Tool$", 30)
        Assert.True(about IsNot Nothing, "no about box")
        Assert.True(Visible("Licence: Not licensed"), "the about box does not show the refused licence")
        Xdo("key Return")
        Threading.Thread.Sleep(1000)
        Assert.False(Visible("^About Copy Design Tool$"))
        Assert.False(_program.HasExited)
    End Sub

    ' Job 16: closing saves the sort and the position, the next start uses them, and with "open copy"
    ' the program sends EXIT and the new assembly's path to the add-in's pipe.
    <Fact>
    Public Sub ClosingKeepsSortAndPositionAndSendsExitOverThePipe()
        Start("OpenCopy=True")
        ClickAt(_window, FileNameX, HeaderY)
        ClickAt(_window, FileNameX, HeaderY)
        ' The window (1272 wide with its frame) must fit the 1280 wide screen, or the next start centres it.
        Xdo("windowmove " & _window & " 6 60")
        Threading.Thread.Sleep(700)
        ' Mono keeps a pipe named N as the socket $TMPDIR/CoreFxPipe_N; the program's TMPDIR is its home.
        Dim listener = Threading.Tasks.Task.Run(Function()
                                                    Using server As New IO.Pipes.NamedPipeServerStream(Path.Combine(_home, "CoreFxPipe_EldeVoCopyPipe"))
                                                        server.WaitForConnection()
                                                        Dim message As String = New StreamReader(server).ReadLine()
                                                        Dim writer As New StreamWriter(server) With {.AutoFlush = True}
                                                        writer.WriteLine("OK")
                                                        Return message
                                                    End Using
                                                End Function)
        Threading.Thread.Sleep(500)
        Close(_window)
        Assert.True(listener.Wait(30000), "nothing was sent over the pipe")
        Assert.Equal("EXIT" & Path.Combine(_design, "Frame_CPY.iam"), listener.Result)
        Assert.True(_program.WaitForExit(30000), "the program did not close")
        Assert.Equal("Filename", Setting("SortingColumn"))
        Assert.Equal("Descending", Setting("SortingDirection"))
        Assert.Equal("6, 60", Setting("FormPositionMain"))

        Restart()
        Dim position As Dictionary(Of String, Integer) = WindowGeometry()
        Assert.Equal(6, position("X"))
        Assert.Equal(60, position("Y"))
        ' Sorted by file name, descending, the first row is PlateDerived.ipt.
        ClickAt(_window, FileNameX, FirstRowY)
        Assert.True(PreviewShows(Path.Combine(_design, "Parts", "PlateDerived.ipt")), "the saved sort was not used")
    End Sub

    ' A saved position where the window would not fit on the screen is not used: the window is centred.
    <Fact>
    Public Sub ASavedPositionOffTheScreenIsCentred()
        Start("FormPositionMain=900, 50")
        Dim position As Dictionary(Of String, Integer) = WindowGeometry()
        ' Centred on the 1280x1024 screen: about (4, 170) for the 1272x684 window with its frame.
        Assert.InRange(position("X"), 0, 10)
        Assert.InRange(position("Y"), 150, 190)
    End Sub

    ' Job 17: selecting a row shows its thumbnail (written through OleSavePictureFile) in the preview.
    ' (The toggle to the drawing's thumbnail needs a GDI metafile handle: see the README.)
    <Fact>
    Public Sub SelectingARowShowsItsThumbnail()
        Start()
        Assert.True(PreviewShows(Path.Combine(_design, "Frame.iam")), "the start does not show the top assembly")
        ClickAt(_window, FileNameX, CoverRowY)
        Assert.True(PreviewShows(Path.Combine(_design, "Parts", "Cover.ipt")), "the selected row's thumbnail is not shown")
    End Sub

End Class
