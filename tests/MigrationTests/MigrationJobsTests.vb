' One test a job of the migration library (jobs 18-21 of shared/scope.md), for both versions, through
' MigrationManager and BrowserNodes as add-ins 003 (EldeVoMigration.dll) and 004
' (EldeVoMigrationCore.dll) call them. The dialogs are driven with xdotool (run under xvfb-run).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MigrationJobsTests

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub CheckMigrationMigratesOldFilesAndWritesTheIgnoreList(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Parts/Cover.ipt=27.0", "Library/Bolt.ipt=27.0", "Content Center Files/Nut M8.ipt=27.0")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        ' Yes; tick the first row (Arm.ipt) and "Ignore selected items"; Migrate.
        Dim clicks As Task = ClickLater("Yes", "Copy Design Migration Tool.*@24,41", "Ignore selected items@5,8", "Migrate")
        Assert.Equal(0, CInt(manager.CheckMigration()))
        clicks.Wait()
        ' The question counted the two old model files, not the library and content-centre parts.
        Assert.Equal(2, CType(Member(manager, "MigrateList"), ArrayList).Count)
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
    Public Sub SearchButtonAddsOldDrawingsAndPresentations(dll As String)
        Dim folder As String = NewDesign("Sub/Arm.ipt=27.0", "Frame.idw=27.0", "Frame.ipn=27.0", "Parts/Plate.idw=27.0", "Drawings/Bracket-Detail.idw=27.0")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        Dim clicks As Task = ClickLater("Yes", "Search for idw, dwg and ipn", "Migrate")
        Assert.Equal(0, CInt(manager.CheckMigration()))
        clicks.Wait()
        For Each f As String In {"Sub/Arm.ipt", "Frame.idw", "Frame.ipn", "Parts/Plate.idw"}
            Assert.Equal("28.0", SavedVersion(Path.Combine(folder, f)))
        Next
        ' Only a drawing beside its model, with the model's name, is found.
        Assert.Equal("27.0", SavedVersion(Path.Combine(folder, "Drawings/Bracket-Detail.idw")))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub CheckSuppressingCountsSuppressedLeafOccurrences(dll As String)
        Dim folder As String = NewDesign()
        ' The sample suppresses Arm:2 inside Bracket.iam; Cover:1 is suppressed at the top.
        Edit(Path.Combine(folder, "Frame.iam"), "Cover:1|Parts/Cover.ipt|False", "Cover:1|Parts/Cover.ipt|True")
        Dim manager As Object = NewManager(dll, OpenHost(folder))
        Assert.Equal(2, CInt(manager.CheckSuppressing()))
    End Sub

    <Theory>
    <InlineData("EldeVoMigration.dll")>
    <InlineData("EldeVoMigrationCore.dll")>
    Public Sub RenameBrowserNodesNamesOccurrencesAfterTheirFiles(dll As String)
        Dim folder As String = NewDesign()
        Dim top As String = Path.Combine(folder, "Frame.iam")
        Edit(top, "Plate:1|", "OldPlate:1|")
        Edit(top, "Plate:2|", "OldPlate:7|")
        Edit(top, "Cover:1|", "Lid:1|")
        Dim before() As Byte = File.ReadAllBytes(top)
        Dim app As Inventor.Application = OpenHost(folder)
        Dim nodes As Object = Create(dll, "BrowserNodes")
        If dll = "EldeVoMigration.dll" Then
            nodes.RenameBrowserNodes(app)
        Else
            nodes.IV = app
            nodes.RenameBrowserNodes()
        End If
        Dim occurrences = CType(app.ActiveEditDocument, Inventor.AssemblyDocument).ComponentDefinition.Occurrences
        Assert.Equal({"Bracket:1", "Plate:1", "Plate:2", "Cover:1", "PlateDerived:1", "Bolt:1", "Bolt:2", "Nut M8:1"},
                     occurrences.Cast(Of Inventor.ComponentOccurrence).Select(Function(o) o.Name))
        Assert.Equal(before, File.ReadAllBytes(top))
    End Sub

End Class
