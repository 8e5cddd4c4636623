' Host example: plays the CAD host's part for the two add-ins (003 InventorTorbeNo.dll, 004 InventorTorbeNoCore.dll)
' on the host stand-in (stubs/Inventor) and nothing more. It opens a copy of the sample design (stubs/sample) with
' its project, loads each add-in from build/Addins, calls Activate, clicks the Copy Design and About buttons
' (ButtonDefinition.Execute), resets the ribbon and calls Deactivate, telling what happened at each step.
' Run: MONO_IOMAP=all xvfb-run -a mono 003_InventorTorbeNoInventorTorbeNo/example/bin/AddInHost.exe
Module Program

    Function Main() As Integer
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(root, "build", "Addins"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim addinFolder As String = Path.Combine(root, "build", "Addins")

        ' The add-ins save the design (history set), so the host works on a copy of the sample.
        Dim design As String = Path.Combine(Path.GetTempPath(), "AddInHost-" & Guid.NewGuid().ToString("N"))
        My.Computer.FileSystem.CopyDirectory(Path.Combine(root, "stubs", "sample"), design)

        Dim app As New Inventor.Application()
        app.DesignProjectManager.DesignProjects.AddExisting(Path.Combine(design, "Sample.ipj")).Activate()
        app.Documents.Open(Path.Combine(design, "Frame.iam"), True)
        Console.WriteLine("Host: opened " & app.ActiveDocument.FullFileName & " in project " & app.DesignProjectManager.ActiveDesignProject.FullFileName)

        For Each dll In {"InventorTorbeNo.dll", "InventorTorbeNoCore.dll"}
            RunAddIn(app, Path.Combine(addinFolder, dll))
        Next
        Return 0
    End Function

    Private Sub RunAddIn(app As Inventor.Application, dll As String)
        Console.WriteLine()
        Console.WriteLine("Host: loading " & dll)
        Dim serverType As Type = Reflection.Assembly.LoadFrom(dll).GetTypes().First(Function(t) GetType(Inventor.ApplicationAddInServer).IsAssignableFrom(t))
        Dim server As Inventor.ApplicationAddInServer = Activator.CreateInstance(serverType)

        Try
            server.Activate(New Inventor.ApplicationAddInSite(app), True)
        Catch ex As Exception
            ' A host leaves an add-in whose Activate failed unloaded: no buttons to click, no Deactivate.
            Console.WriteLine("Host: Activate of " & serverType.FullName & " stopped: " & ex.GetType().FullName & ": " & ex.Message)
            For Each frame In ex.StackTrace.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Console.WriteLine("  " & frame.Trim())
            Next
            Console.WriteLine("Host: button definitions after the failed Activate: " & app.CommandManager.ControlDefinitions.Count & "; the add-in stays unloaded.")
            Return
        End Try

        ShowRibbon(app)
        For Each name In {"TorbeNoTool", "TorbeNoAbout"}
            Console.WriteLine("Host: clicking " & name)
            Try
                app.CommandManager.ControlDefinitions.Item(name).Execute()
            Catch ex As Exception
                Console.WriteLine("Host: the button's handler threw " & ex.GetType().FullName & ": " & ex.Message)
            End Try
        Next
        Console.WriteLine("Host: resetting the ribbon")
        app.UserInterfaceManager.ResetRibbon()
        ShowRibbon(app)
        server.Deactivate()
        Console.WriteLine("Host: Deactivate done")
        ShowRibbon(app)
    End Sub

    Private Sub ShowRibbon(app As Inventor.Application)
        For Each tabName In {"id_TabAssemble", "id_TabWeld"}
            For Each panel As Inventor.RibbonPanel In app.UserInterfaceManager.Ribbons.Item("Assembly").RibbonTabs.Item(tabName).RibbonPanels
                Dim names As New List(Of String)
                For Each control As Inventor.CommandControl In panel.CommandControls
                    names.Add(control.InternalName)
                Next
                For Each control As Inventor.CommandControl In panel.SlideoutControls
                    names.Add(control.InternalName & " (slide-out)")
                Next
                Console.WriteLine("Host: " & tabName & " panel " & panel.InternalName & ": " & String.Join(", ", names))
            Next
        Next
        Console.WriteLine("Host: button definitions: " & app.CommandManager.ControlDefinitions.Count)
    End Sub

End Module
