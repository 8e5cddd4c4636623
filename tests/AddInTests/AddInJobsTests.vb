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
