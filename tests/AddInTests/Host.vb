' Helpers of the add-in tests: a copy of the sample design (stubs/sample) opened in the CAD host stand-in,
' each add-in loaded from build/Addins by reflection as the host loads it (beside its migration DLL and
' EldevoConnect.dll).
Module Host

    Public ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(folder.FullName, "CopyDesign.slnx"))
            folder = folder.Parent
        Loop
        Return folder.FullName
    End Function

    ''' <summary>The host stand-in with a fresh copy of the sample open (Frame.iam, Sample.ipj active); edit changes the copy first.</summary>
    Function OpenSample(Optional edit As Action(Of String) = Nothing) As Inventor.Application
        Dim folder As String = Path.Combine(Path.GetTempPath(), "addintest-" & Guid.NewGuid().ToString("N"))
        Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Path.Combine(Root, "stubs", "sample"), folder)
        If edit IsNot Nothing Then edit(folder)
        Dim app As New Inventor.Application()
        app.DesignProjectManager.DesignProjects.AddExisting(Path.Combine(folder, "Sample.ipj")).Activate()
        app.Documents.Open(Path.Combine(folder, "Frame.iam"))
        Return app
    End Function

    Sub Edit(file As String, find As String, replacement As String)
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace(find, replacement))
    End Sub

    ''' <summary>The add-in's StandardAddInServer, with g_inventorApplication set as its Activate sets it first.</summary>
    Function NewAddIn(dll As String, Optional app As Inventor.Application = Nothing) As Object
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(Root, "build", "Addins", dll))
        asm.GetTypes().First(Function(t) t.Name = "Globals").GetField("g_inventorApplication").SetValue(Nothing, app)
        Return Activator.CreateInstance(asm.GetTypes().First(Function(t) t.Name = "StandardAddInServer"))
    End Function

    ''' <summary>Sets a non-public field.</summary>
    Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    ''' <summary>Reads a non-public field.</summary>
    Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(target)
    End Function

End Module
