' The add-ins' jobs that can be reached without Activate (whose icon conversion needs COM, absent under
' Mono): the steps of the Copy Design button and the helpers of the pipe server, through each add-in's
' own public members as the button handler calls them.
Public Class AddInJobsTests

    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub CopyDesignChecksMigrationAndSuppressedFiles(dll As String)
        ' With Sub/Arm.ipt saved in the current release nothing needs migrating (state 0, no question asked).
        ' Suppressed leaf occurrences: Arm:2 in Sub/Bracket.iam and, made so here, Cover:1 at the top.
        Dim addIn As Object = NewAddIn(dll, OpenSample(Sub(folder)
                                                           Edit(Path.Combine(folder, "Sub", "Arm.ipt"), "SavedVersion=27.0", "SavedVersion=28.0")
                                                           Edit(Path.Combine(folder, "Frame.iam"), "Cover:1|Parts/Cover.ipt|False", "Cover:1|Parts/Cover.ipt|True")
                                                       End Sub))
        Assert.Equal(0, addIn.MigratedFiles())
        Assert.Null(Field(addIn, "ignoreList"))
        Assert.Equal(2, addIn.SuppressedFiles())
    End Sub

    ' Through the add-in as the Copy Design button calls it: BrowserNodes of its migration DLL (job 21).
    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub RenameBrowserNodesNamesOccurrencesAfterTheirFiles(dll As String)
        Dim top As String = Nothing, before As Byte() = Nothing
        Dim app As Inventor.Application = OpenSample(Sub(folder)
                                                         top = Path.Combine(folder, "Frame.iam")
                                                         Edit(top, "Plate:1|", "OldPlate:1|")
                                                         Edit(top, "Plate:2|", "OldPlate:7|")
                                                         Edit(top, "Cover:1|", "Lid:1|")
                                                         before = File.ReadAllBytes(top)
                                                     End Sub)
        NewAddIn(dll, app).RenameBrowserNodes()
        Dim names As New List(Of String)
        For Each occurrence As Inventor.ComponentOccurrence In CType(app.ActiveDocument, Inventor.AssemblyDocument).ComponentDefinition.Occurrences
            names.Add(occurrence.Name)
        Next
        Assert.Equal({"Bracket:1", "Plate:1", "Plate:2", "Cover:1", "PlateDerived:1", "Bolt:1", "Bolt:2", "Nut M8:1"}, names)
        ' The names change in the open document only; the file is not saved.
        Assert.Equal(before, File.ReadAllBytes(top))
    End Sub

    ' The Copy Design button on the sample (nothing to migrate, nothing suppressed), iVersion set from the
    ' host as Activate sets it, CopyDesign.exe replaced by a script that writes its arguments: argument 12,
    ' the vault type, is 0 for a plain project and 2 (EldevoVault reachable) for a vault project. The
    ' design already holds the history set (copied before): an unsaved edit is still saved for the copy.
    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub CopyDesignSavesTheDesignAndSendsTheVaultType(dll As String)
        Environment.SetEnvironmentVariable("ELDEVOVAULT_FILE", Path.Combine(Path.GetTempPath(), "addintest-" & Guid.NewGuid().ToString("N"), "schemes.txt"))
        For Each projectType As String In {"SingleUser", "Vault"}
            Dim folder As String = Nothing
            Dim app As Inventor.Application = OpenSample(Sub(f)
                                                             folder = f
                                                             Edit(Path.Combine(f, "Sub", "Arm.ipt"), "SavedVersion=27.0", "SavedVersion=28.0")
                                                             Edit(Path.Combine(f, "Sub", "Bracket.iam"), "Arm:2|Arm.ipt|True", "Arm:2|Arm.ipt|False")
                                                             Edit(Path.Combine(f, "Sample.ipj"), "SingleUser", projectType)
                                                         End Sub)
            Dim addIn As Object = NewAddIn(dll, app)
            app.ActiveDocument.PropertySets.Item("Design Tracking Properties").ItemByPropId(29).Value = "Edited frame"
            Dim recorder As String = Path.Combine(folder, "CopyDesign.sh")
            File.WriteAllText(recorder, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > ""$0.args""" & vbLf)
            Process.Start("chmod", "+x " & recorder).WaitForExit()
            SetField(addIn, "iVersion", app.SoftwareVersion.Major)
            SetField(addIn, "EldeVoDesignCopyPath", recorder)
            addIn.GetType().GetMethod("m_TorbeNoButton_OnExecute", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(addIn, {Nothing})
            Dim until As Date = Date.Now.AddSeconds(20)
            Do Until (File.Exists(recorder & ".args") AndAlso File.ReadAllLines(recorder & ".args").Length = 13) OrElse Date.Now > until
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal(If(projectType = "Vault", "2", "0"), File.ReadAllLines(recorder & ".args")(12))
            Assert.Contains("Property=29|Description|Edited frame", File.ReadAllLines(Path.Combine(folder, "Frame.iam")))
        Next
    End Sub

    ' Deactivate after an Activate that made the buttons but no ribbon panels (not its first load): the
    ' host is released with no error box (run aside, so that a box cannot hold the test).
    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub DeactivateWithoutPanelsReleasesTheHost(dll As String)
        Dim app As New Inventor.Application()
        Dim addIn As Object = NewAddIn(dll, app)
        SetField(addIn, "_m_TorbeNoButton", app.CommandManager.ControlDefinitions.AddButtonDefinition("Copy Design", "TorbeNoTool", Inventor.CommandTypesEnum.kNonShapeEditCmdType))
        SetField(addIn, "_m_EldeVoCDAboutButton", app.CommandManager.ControlDefinitions.AddButtonDefinition("About", "TorbeNoAbout", Inventor.CommandTypesEnum.kNonShapeEditCmdType))
        Assert.True(Task.Run(Sub() addIn.Deactivate()).Wait(10000))
        Assert.Null(addIn.GetType().Assembly.GetTypes().First(Function(t) t.Name = "Globals").GetField("g_inventorApplication").GetValue(Nothing))
    End Sub

    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub ProjectPathsGoToATempListFile(dll As String)
        Dim listFile As String = NewAddIn(dll).WriteToTempFile(New List(Of String) From {"Library;/work/Library", "Shared;/work/Shared"})
        Assert.Equal({"Library;/work/Library", "Shared;/work/Shared"}, File.ReadAllLines(listFile))
    End Sub

    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub LicenceLoadIsRefusedAndLeavesLite(dll As String)
        Dim addIn As Object = NewAddIn(dll)
        addIn.LoadLicense()
        Assert.False(Field(addIn, "CDTlic"))
    End Sub

    <Theory>
    <InlineData("InventorTorbeNo.dll")>
    <InlineData("InventorTorbeNoCore.dll")>
    Sub VaultHelpersHandOutSchemesAndNumbers(dll As String)
        Environment.SetEnvironmentVariable("ELDEVOVAULT_FILE", Path.Combine(Path.GetTempPath(), "addintest-" & Guid.NewGuid().ToString("N"), "schemes.txt"))
        Dim addIn As Object = NewAddIn(dll)
        Assert.Equal(2, addIn.findVaultVersion())
        Assert.Equal("Default", addIn.getNumberingSchemes())
        Assert.Equal("000001;000002", addIn.getNumbers("Default", 2, "x"))
        Assert.Equal("000003", addIn.getNumbers("Default", 1, "x"))
        ' An unknown scheme answers Nothing (an empty line on the pipe).
        Assert.Null(addIn.getNumbers("Unknown", 1, "x"))
    End Sub

End Class
