' Example of part 005 (EldeVoMigrationCore.dll): the steps add-in 004's Copy Design button takes with
' the migration library, in the CAD host stand-in, printing what each returns.
' Usage: MigrationExample.exe <design.iam> <project.ipj> <common-files folder>
Module Program

    Sub Main(args As String())
        If args.Length < 3 Then
            Console.WriteLine("Usage: MigrationExample.exe <design.iam> <project.ipj> <common-files folder>")
            Return
        End If
        Dim app As New Inventor.Application()
        app.DesignProjectManager.DesignProjects.AddExisting(args(1)).Activate()
        app.Documents.Open(args(0))

        Dim migration As New MatPropMigration.MigrationManager()
        migration.IV = app
        migration.CommonFilesPath = args(2)
        Console.WriteLine("CheckMigration: " & migration.CheckMigration())
        Console.WriteLine("ignoreList: " & migration.ignoreList)
        Console.WriteLine("CheckSuppressing: " & migration.CheckSuppressing())

        Dim nodes As New MatPropMigration.BrowserNodes()
        nodes.IV = app
        nodes.RenameBrowserNodes()
        Console.WriteLine("RenameBrowserNodes:")
        For Each occ As Inventor.ComponentOccurrence In CType(app.ActiveEditDocument, Inventor.AssemblyDocument).ComponentDefinition.Occurrences
            Console.WriteLine("  " & occ.Name)
        Next
    End Sub

End Module
