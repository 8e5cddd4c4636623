' One test a job of the migration library (jobs 18 and 19 of shared/scope.md), for both versions, through
' MigrationManager as add-ins 003 (EldeVoMigration.dll) and 004 (EldeVoMigrationCore.dll) call it. The
' dialogs are driven with xdotool (run under xvfb-run). Jobs 20 and 21 (CheckSuppressing, BrowserNodes)
' are tested through the add-ins themselves (AddInTests).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs once per DLL through InlineData, and the assembly attribute above runs the tests
''' one at a time, so ClickLater's search by window name meets only the current test's dialogs.
''' </summary>
Public Class MigrationJobsTests

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub CheckMigrationMigratesOldFilesAndWritesTheIgnoreList(dll As String)
        ' The library and content-centre parts are also made old (27.0), so leaving them out shows
        ' they are excluded by kind, not because they are already current.
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Parts/Cover.ipt=27.0", "Library/Bolt.ipt=27.0", "Content Center Files/Nut M8.ipt=27.0")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        ' Yes; tick the first row (Arm.ipt) and "Ignore selected items"; Migrate.
        Dim clicks As Task = ClickLater("Yes", "Copy Design Migration Tool.*@24,41", "Ignore selected items@5,8", "Migrate")
        ' ClickLater is started before CheckMigration, which blocks in its dialogs until the
        ' clicks answer them; clicks.Wait afterwards rethrows, wrapped, the TimeoutException of a
        ' window that never came.
        Assert.Equal(0, CInt(manager.CheckMigration()))
        clicks.Wait()
        ' The question counted the two old model files, not the library and content-centre parts.
        Assert.Equal(2, CType(Member(manager, "MigrateList"), ArrayList).Count)
        ' Arm.ipt was ticked and ignored, so it keeps 27.0 and is the only line of the ignore
        ' list, while Cover.ipt is saved as 28.0.
        Assert.Equal({Path.Combine(folder, "Sub/Arm.ipt")}, File.ReadAllLines(CStr(manager.ignoreList)))
        Assert.Equal("27.0", SavedVersion(Path.Combine(folder, "Sub/Arm.ipt")))
        Assert.Equal("28.0", SavedVersion(Path.Combine(folder, "Parts/Cover.ipt")))
        Assert.Equal("27.0", SavedVersion(Path.Combine(folder, "Library/Bolt.ipt")))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub CheckMigrationGivesTwoOnNoAndThreeOnCancel(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        Dim clicks As Task = ClickLater("No")
        ' One manager serves both calls; after "No" and after "Yes" then Cancel in the form,
        ' Arm.ipt keeps 27.0 on both return codes.
        Assert.Equal(2, CInt(manager.CheckMigration()))
        clicks.Wait()
        clicks = ClickLater("Yes", "Cancel")
        Assert.Equal(3, CInt(manager.CheckMigration()))
        clicks.Wait()
        Assert.Equal("27.0", SavedVersion(Path.Combine(folder, "Sub/Arm.ipt")))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub CheckMigrationMigratesTheNotMigratedDrawingsList(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=28.0", "Frame.idw=27.0")
        Dim list As String = Path.Combine(folder, "NotMigratedDrawings.txt")
        ' Every model is already current (Arm.ipt at 28.0), so only the listed drawing is old, and
        ' the list file is deleted once it has been migrated.
        File.WriteAllText(list, Path.Combine(folder, "Frame.idw") & vbLf)
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        Dim clicks As Task = ClickLater("Yes", "Migrate")
        Assert.Equal(0, CInt(manager.CheckMigration()))
        clicks.Wait()
        Assert.Equal("28.0", SavedVersion(Path.Combine(folder, "Frame.idw")))
        Assert.False(File.Exists(list))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub ADrawingOfTheListThatIsGoneIsLeftOutAndTheRestMigrate(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=28.0", "Frame.idw=27.0")
        ' Gone.idw, listed first, does not exist; Frame.idw after it still migrates, and the
        ' host's SilentOperation is left False afterwards.
        File.WriteAllText(Path.Combine(folder, "NotMigratedDrawings.txt"), Path.Combine(folder, "Gone.idw") & vbLf & Path.Combine(folder, "Frame.idw") & vbLf)
        Dim app As Inventor.Application = OpenHost(folder)
        Dim clicks As Task = ClickLater("Yes", "Migrate")
        Assert.Equal(0, CInt(NewManager(dll, app).CheckMigration()))
        clicks.Wait()
        Assert.Equal("28.0", SavedVersion(Path.Combine(folder, "Frame.idw")))
        Assert.False(app.SilentOperation)
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub SearchButtonAddsOldDrawingsAndPresentations(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Frame.idw=27.0", "Frame.ipn=27.0", "Parts/Plate.idw=27.0", "Drawings/Bracket-Detail.idw=27.0")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        ' The search button is pressed in the form before Migrate, which adds the old drawings and
        ' presentations to the list.
        Dim clicks As Task = ClickLater("Yes", "Search for idw, dwg and ipn", "Migrate")
        Assert.Equal(0, CInt(manager.CheckMigration()))
        clicks.Wait()
        For Each f As String In {"Sub/Arm.ipt", "Frame.idw", "Frame.ipn", "Parts/Plate.idw"}
            Assert.Equal("28.0", SavedVersion(Path.Combine(folder, f)))
        Next
        ' Only a drawing beside its model, with the model's name, is found.
        Assert.Equal("27.0", SavedVersion(Path.Combine(folder, "Drawings/Bracket-Detail.idw")))
    End Sub

End Class
