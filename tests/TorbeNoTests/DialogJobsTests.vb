' The dialogs and side jobs of CopyDesign.exe (scope jobs 10, 11, 12, 15, 16 and 17), run through the
' real exe on a copy of the sample design in the refused (Lite) state, and checked from outside: window
' names (Mono names each control's X window after its text), the user.config, files written and the pipe.
Public Class DialogJobsTests
    Inherits ProgramTest

    ' Points in the main window (its own coordinates) of controls that show no text of their own.
    Private Const SuffixX As Integer = 360
    Private Const FileNameX As Integer = 150, HeaderY As Integer = 308, FirstRowY As Integer = 330, CoverRowY As Integer = 396
    ' Points in the dialogs (their own coordinates).
    Private Const DrawingsCancelX As Integer = 500, DrawingsCancelY As Integer = 372, DrawingsReplaceX As Integer = 239, DrawingsReplaceY As Integer = 340
    Private Const GeneralTabX As Integer = 55, MiscTabX As Integer = 160, TabY As Integer = 40
    Private Const SchemeDeleteX As Integer = 45, SchemeNewX As Integer = 97, SchemeCancelX As Integer = 820, SchemeButtonsY As Integer = 287
    Private Const SchemeNameX As Integer = 150, SchemeProjectX As Integer = 291, SchemeRow1Y As Integer = 82, SchemeRow2Y As Integer = 104

    Private _design As String

    ''' <summary>Starts the program on a new copy of the sample (_design) with the default user settings changed by "Name=Value" items.</summary>
    Private Sub StartOnSample(ParamArray settings() As String)
        _design = CopySample()
        Start(SampleArgs(_design), settings)
    End Sub

    Private Function Visible(name As String) As Boolean
        Return Xdo("search --onlyvisible --name """ & name & """") <> ""
    End Function

    ''' <summary>The darkest pixel of a window (0 black, 1 white): a button's text is black when enabled, grey when not.</summary>
    Private Function Darkest(window As String) As Double
        Dim png As String = Path.Combine(Home, "window.png")
        Capture(window, "", png)
        Dim psi As New ProcessStartInfo("convert", """" & png & """ -colorspace gray -format %[fx:minima] info:") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim value As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Double.Parse(value.Trim(), Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    Private Function WindowGeometry() As Dictionary(Of String, Integer)
        Return Xdo("getwindowgeometry --shell " & Window).Split(ControlChars.Lf).Select(Function(l) l.Split("="c)).ToDictionary(Function(kv) kv(0), Function(kv) CInt(kv(1)))
    End Function

    ' Job 10: with FindAD the deep search is offered; it lists the workspace drawings that reference
    ' checked files (Drawings/Bracket-Detail.idw references Sub/Bracket.iam) and, in Lite, can only be
    ' cancelled, so the count shown stays 0.
    <Fact>
    Public Sub DeepDrawingSearchListsReferencingDrawingsAndEndsLocked()
        StartOnSample("FindAD=True")
        ClickNamed("Deep Drawing Search")
        Assert.True(WaitForWindow("^Copy Design Tool$", 30) IsNot Nothing, "no question before the search")
        Xdo("key Return")
        Dim dialog As String = WaitForWindow("\[Drawings\]$", 60)
        Assert.True(dialog IsNot Nothing, "no drawings dialog")
        ' Under Mono Parts/Plate.idw is listed as well: the drawing found beside Plate.ipt is kept as
        ' "...Parts\Plate.idw" while the workspace scan gives ".../Parts/Plate.idw" (see the README).
        Assert.True(WaitForWindow("^Drawings found: 2$", 10) IsNot Nothing, "the drawings found are not counted")
        Assert.False(Visible("^OK$"), "OK is shown without a licence")
        ' A find/replace rename with only a replace text changes nothing.
        ClickNamed("Find and Replace")
        TypeAt(dialog, DrawingsReplaceX, DrawingsReplaceY, "X")
        ClickAt(Xdo("search --onlyvisible --name ""^Rename$""").Split(ControlChars.Lf).Last(), 8, 8)
        Assert.True(Visible("\[Drawings\]$"), "the rename ended the program")
        ClickAt(dialog, DrawingsCancelX, DrawingsCancelY)
        Assert.True(WaitForWindow("^Deep Drawing Search \(0\)$", 20) IsNot Nothing, "the button text does not show the count")
        Assert.True(Visible("^Copy Drawings \(2\)$"))
    End Sub

    ' Cancel on the question skips the search: the dialog opens with nothing found.
    <Fact>
    Public Sub DeepDrawingSearchCancelledAtTheQuestionFindsNothing()
        StartOnSample("FindAD=True")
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
        StartOnSample("SelectedScheme=Copy of Example")
        Dim rename As String = WaitForWindow("^Rename$")
        Assert.True(Darkest(rename) > 0.3, "Rename is enabled before any scheme is loaded")
        ' In Lite the prefix/suffix panel lies over the scheme panel: the Edit button is reached by keyboard.
        ClickAt(Window, SuffixX, SuffixY)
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
        ' Delete on the empty new row, reached by keyboard after a scheme was shown, removes nothing.
        ClickAt(dialog, SchemeNameX, SchemeRow1Y)
        Xdo("key Down")
        ClickAt(dialog, SchemeDeleteX, SchemeButtonsY)
        ClickNamed("Update")
        Assert.Equal({"Copy of Example;2030;-;P;0;A;0;####;True"}, File.ReadAllLines(schemes))
        ClickAt(dialog, SchemeCancelX, SchemeButtonsY)
        Assert.False(Visible("\[Schemes\]$"))
        Assert.True(Darkest(rename) < 0.2, "the main window did not load the schemes again")
    End Sub

    ' Job 12: a change cancelled is not kept; the options are stored on OK, those locked without a
    ' licence stay off, and FindAD shows the deep search button; with "open copy" on and nothing
    ' listening on the pipe the program still closes.
    <Fact>
    Public Sub SettingsAreStoredOnOkAndFindADShowsTheDeepSearch()
        StartOnSample()
        Assert.False(Visible("^Deep Drawing Search$"))
        Dim size As Dictionary(Of String, Integer) = WindowGeometry()
        ClickAt(Window, size("WIDTH") - 270, size("HEIGHT") - 39)
        Assert.True(WaitForWindow("\[Settings\]$", 30) IsNot Nothing, "no settings dialog")
        ClickNamed("Find Accompanying Drawings")
        ClickAt(Xdo("search --onlyvisible --name ""^Cancel$""").Split(ControlChars.Lf).Last(), 8, 8)
        Assert.True(WaitGone("\[Settings\]$"), "Cancel did not close the settings")
        ClickAt(Window, size("WIDTH") - 270, size("HEIGHT") - 39)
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
        Assert.Equal("True", Setting(Home, "FindAD"))
        Assert.Equal("True", Setting(Home, "CustomCCparts"))
        Assert.Equal("True", Setting(Home, "OpenCopy"))
        Assert.Equal("False", Setting(Home, "StoreOldFileName"))
        Assert.Equal("False", Setting(Home, "RenameBrowserNodes"))
        Close(Window)
        Assert.True(Program.WaitForExit(30000), "the program did not close with nothing listening on the pipe")
    End Sub

    ' Job 12: "Create Sub Folder: Source Path" switched off on OK moves the rows' targets beside the
    ' source; the copy completes and relinks there.
    <Fact>
    Public Sub SubfolderSettingTurnedOffCopiesBesideTheSource()
        StartOnSample()
        Dim size As Dictionary(Of String, Integer) = WindowGeometry()
        ClickAt(Window, size("WIDTH") - 270, size("HEIGHT") - 39)
        Assert.True(WaitForWindow("\[Settings\]$", 30) IsNot Nothing, "no settings dialog")
        ' The path box is named "Source Path" too; the check box is the later window.
        ClickAt(Xdo("search --onlyvisible --name ""^Source Path$""").Split(ControlChars.Lf).Last(), 8, 8)
        ClickNamed("OK")
        CopyAndFinish()

        Assert.False(Directory.Exists(Path.Combine(_design, "Frame_CPY")))
        Assert.Equal({Path.Combine(_design, "Arm_CPY.ipt")}, Refs(Path.Combine(_design, "Bracket_CPY.iam")))
        Assert.Equal(Path.Combine(_design, "Plate_CPY.ipt"), Refs(Path.Combine(_design, "PlateDerived_CPY.ipt")).Single())
    End Sub

    ' Job 15: the About link shows the about box, which asks the licence stand-in and is refused.
    ' (The Help button ends the program under Mono: see the README.)
    <Fact>
    Public Sub AboutLinkShowsTheRefusedLicence()
        StartOnSample()
        ClickNamed("About")
        Dim about As String = WaitForWindow("^About Copy Design Tool$", 30)
        Assert.True(about IsNot Nothing, "no about box")
        Assert.True(Visible("Licence: Not licensed"), "the about box does not show the refused licence")
        Xdo("key Return")
        Assert.True(WaitGone("^About Copy Design Tool$", 10), "the about box did not close")
        Assert.False(Program.HasExited)
    End Sub

    ' Job 16: closing saves the sort and the position, the next start uses them, and with "open copy"
    ' the program sends EXIT and the new assembly's path to the add-in's pipe.
    <Fact>
    Public Sub ClosingKeepsSortAndPositionAndSendsExitOverThePipe()
        StartOnSample("OpenCopy=True")
        ClickAt(Window, FileNameX, HeaderY)
        ClickAt(Window, FileNameX, HeaderY)
        ' The window (1272 wide with its frame) must fit the 1280 wide screen, or the next start centres it.
        Xdo("windowmove " & Window & " 6 60")
        Threading.Thread.Sleep(700)
        ' Mono keeps a pipe named N as the socket $TMPDIR/CoreFxPipe_N; the program's TMPDIR is its home.
        Dim socket As String = Path.Combine(Home, "CoreFxPipe_EldeVoCopyPipe")
        Dim listener = Threading.Tasks.Task.Run(Function()
                                                    Using server As New IO.Pipes.NamedPipeServerStream(socket)
                                                        server.WaitForConnection()
                                                        Dim message As String = New StreamReader(server).ReadLine()
                                                        Dim writer As New StreamWriter(server) With {.AutoFlush = True}
                                                        writer.WriteLine("OK")
                                                        Return message
                                                    End Using
                                                End Function)
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until File.Exists(socket) OrElse Date.Now > until
            Threading.Thread.Sleep(100)
        Loop
        Close(Window)
        Assert.True(listener.Wait(30000), "nothing was sent over the pipe")
        Assert.Equal("EXIT" & Path.Combine(_design, "Frame_CPY.iam"), listener.Result)
        Assert.True(Program.WaitForExit(30000), "the program did not close")
        Assert.Equal("Filename", Setting(Home, "SortingColumn"))
        Assert.Equal("Descending", Setting(Home, "SortingDirection"))
        Assert.Equal("6, 60", Setting(Home, "FormPositionMain"))

        Restart(SampleArgs(_design))
        Dim position As Dictionary(Of String, Integer) = WindowGeometry()
        Assert.Equal(6, position("X"))
        Assert.Equal(60, position("Y"))
        ' Sorted by file name, descending, the first row is PlateDerived.ipt.
        ClickAt(Window, FileNameX, FirstRowY)
        Assert.True(PreviewShows(Home, Path.Combine(_design, "Parts", "PlateDerived.ipt")), "the saved sort was not used")
    End Sub

    ' A saved position where the window would not fit on the screen is not used: the window is centred.
    <Fact>
    Public Sub ASavedPositionOffTheScreenIsCentred()
        StartOnSample("FormPositionMain=900, 50")
        Dim position As Dictionary(Of String, Integer) = WindowGeometry()
        ' Centred on the 1280x1024 screen: about (4, 170) for the 1272x684 window with its frame.
        Assert.InRange(position("X"), 0, 10)
        Assert.InRange(position("Y"), 150, 190)
    End Sub

    ' Job 17: selecting a row shows its thumbnail (written through OleSavePictureFile) in the preview.
    ' (The toggle to the drawing's thumbnail needs a GDI metafile handle: see the README.)
    <Fact>
    Public Sub SelectingARowShowsItsThumbnail()
        StartOnSample()
        Assert.True(PreviewShows(Home, Path.Combine(_design, "Frame.iam")), "the start does not show the top assembly")
        ClickAt(Window, FileNameX, CoverRowY)
        Assert.True(PreviewShows(Home, Path.Combine(_design, "Parts", "Cover.ipt")), "the selected row's thumbnail is not shown")
    End Sub

End Class
