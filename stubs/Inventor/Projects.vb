' CAD host stand-in (namespace Inventor): design projects (.ipj). A project file is XML:
'   <InventorProject>
'     <ProjectType>SingleUser|Vault</ProjectType>
'     <Workspace>.\</Workspace>  <DesignDataPath>.\Design Data</DesignDataPath>
'     <WorkgroupPaths><Path Name="...">...</Path></WorkgroupPaths>
'     <LibraryPaths><Path Name="...">...</Path></LibraryPaths>
'     <ContentCenterPath>...</ContentCenterPath>  <OldVersionsToKeep>1</OldVersionsToKeep>
'     <ConfiguredLibraries><Library DisplayName InternalName IsReadOnly LibraryAttachName ServerName/></ConfiguredLibraries>
'   </InventorProject>
' Paths inside the project's folder are written ".\relative"; they are handed back as full paths.
' Every change made through the API is written to the file at once; other elements are kept.
Namespace Inventor

    Public Enum MultiUserModeEnum
        kSingleUserMode = 1
        kVaultMode = 4
    End Enum

    Public Enum DesignProjectTypeEnum
        kSingleUserMode = 1
        kVaultMode = 4
    End Enum

    Public Class DesignProjectManager

        Friend Active As DesignProject
        Private ReadOnly _projects As DesignProjects

        Friend Sub New()
            _projects = New DesignProjects(Me)
            Active = New DesignProject(Me, Nothing)
        End Sub

        Public ReadOnly Property DesignProjects As DesignProjects
            Get
                Return _projects
            End Get
        End Property

        Public ReadOnly Property ActiveDesignProject As DesignProject
            Get
                Return Active
            End Get
        End Property

    End Class

    Public Class DesignProjects

        Private ReadOnly _manager As DesignProjectManager
        Private ReadOnly _list As New List(Of DesignProject)

        Friend Sub New(manager As DesignProjectManager)
            _manager = manager
        End Sub

        ''' <summary>
        ''' Counts only the projects that this collection created or that were given to it through
        ''' AddExisting or ItemByName, and the default project is not among them, whereas in
        ''' Inventor DesignProjects lists every project the host knows.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        ''' <summary>Creates Location\Name.ipj (workspace: Location) and returns the new project.</summary>
        Public Function Add(ProjectType As MultiUserModeEnum, Name As String, Location As String) As DesignProject
            Dim file As String = Normalise(Location & "/" & Name & ".ipj")
            If System.IO.File.Exists(file) Then Throw New System.IO.IOException("The project file exists: " & file)
            If Not System.IO.Directory.Exists(FolderOf(file)) Then System.IO.Directory.CreateDirectory(FolderOf(file))
            Dim doc As New XDocument(New XElement("InventorProject",
                New XElement("ProjectType", If(ProjectType = MultiUserModeEnum.kVaultMode, "Vault", "SingleUser")),
                New XElement("Workspace", ".\"),
                New XElement("WorkgroupPaths"),
                New XElement("LibraryPaths"),
                New XElement("ContentCenterPath", ""),
                New XElement("OldVersionsToKeep", "1"),
                New XElement("ConfiguredLibraries")))
            doc.Save(file)
            Dim project As New DesignProject(_manager, file)
            _list.Add(project)
            Return project
        End Function

        ''' <summary>Makes an existing project file known (the already known one when listed).</summary>
        Public Function AddExisting(FullFileName As String) As DesignProject
            Dim file As String = Normalise(FullFileName)
            For Each p As DesignProject In _list
                If p.FullFileName = file Then Return p
            Next
            If Not System.IO.File.Exists(file) Then Throw New System.IO.FileNotFoundException("No project file: " & file, file)
            Dim project As New DesignProject(_manager, file)
            _list.Add(project)
            Return project
        End Function

        ''' <summary>The project with this name or full file name (an existing .ipj not yet known is added).</summary>
        Public Function ItemByName(Name As String) As DesignProject
            For Each p As DesignProject In _list
                If p.Name = Name OrElse p.FullFileName = Normalise(Name) Then Return p
            Next
            If Name.EndsWith(".ipj", StringComparison.OrdinalIgnoreCase) AndAlso System.IO.File.Exists(Normalise(Name)) Then Return AddExisting(Name)
            Throw New ArgumentException("No project named " & Name)
        End Function

    End Class

    Public Class DesignProject

        Private ReadOnly _manager As DesignProjectManager
        Private ReadOnly _file As String

        Friend Sub New(manager As DesignProjectManager, file As String)
            _manager = manager
            _file = file
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return If(_file, "")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If _file Is Nothing Then Return "Default"
                Return System.IO.Path.GetFileNameWithoutExtension(_file)
            End Get
        End Property

        ''' <summary>
        ''' Takes no SetAsDefault argument here, unlike Inventor's Activate, which has an optional
        ''' one; the stub only checks that the project file still exists and then makes this project
        ''' the active one.
        ''' </summary>
        Public Sub Activate()
            If _file IsNot Nothing AndAlso Not System.IO.File.Exists(_file) Then Throw New System.IO.FileNotFoundException("No project file: " & _file, _file)
            _manager.Active = Me
        End Sub

        Public ReadOnly Property ProjectType As MultiUserModeEnum
            Get
                If String.Equals(Text("ProjectType"), "Vault", StringComparison.OrdinalIgnoreCase) Then Return MultiUserModeEnum.kVaultMode
                Return MultiUserModeEnum.kSingleUserMode
            End Get
        End Property

        Public Property WorkspacePath As String
            Get
                Return PathOf(Text("Workspace"))
            End Get
            Set(value As String)
                SetText("Workspace", Written(value))
            End Set
        End Property

        Public ReadOnly Property DesignDataPath As String
            Get
                Return PathOf(Text("DesignDataPath"))
            End Get
        End Property

        Public Property ContentCenterPath As String
            Get
                Return PathOf(Text("ContentCenterPath"))
            End Get
            Set(value As String)
                SetText("ContentCenterPath", Written(value))
            End Set
        End Property

        Public Property OldVersionsToKeep As Integer
            Get
                Dim n As Integer
                Integer.TryParse(Text("OldVersionsToKeep"), n)
                Return n
            End Get
            Set(value As Integer)
                SetText("OldVersionsToKeep", value.ToString())
            End Set
        End Property

        Public ReadOnly Property LibraryPaths As ProjectPaths
            Get
                Return New ProjectPaths(Me, "LibraryPaths")
            End Get
        End Property

        Public ReadOnly Property WorkgroupPaths As ProjectPaths
            Get
                Return New ProjectPaths(Me, "WorkgroupPaths")
            End Get
        End Property

        Friend Function Load() As XDocument
            If _file Is Nothing OrElse Not System.IO.File.Exists(_file) Then Return New XDocument(New XElement("InventorProject"))
            Return XDocument.Load(_file)
        End Function

        Friend Sub Store(doc As XDocument)
            If _file Is Nothing Then Throw New InvalidOperationException("The default project has no file.")
            doc.Save(_file)
        End Sub

        Private Function Text(element As String) As String
            Dim e As XElement = Load().Root.Element(element)
            If e Is Nothing Then Return ""
            Return e.Value.Trim()
        End Function

        Private Sub SetText(element As String, value As String)
            Dim doc As XDocument = Load()
            Dim e As XElement = doc.Root.Element(element)
            If e Is Nothing Then
                e = New XElement(element)
                doc.Root.Add(e)
            End If
            e.Value = value
            Store(doc)
        End Sub

        ''' <summary>Full path of a path written in the file (".\" and relative ones from the project's folder).</summary>
        Friend Function PathOf(written As String) As String
            If String.IsNullOrEmpty(written) Then Return ""
            If _file Is Nothing Then Return Normalise(written)
            Return Resolve(FolderOf(_file), written)
        End Function

        ''' <summary>The form written to the file: ".\relative" inside the project's folder, else the full path.</summary>
        Friend Function Written(path As String) As String
            If String.IsNullOrEmpty(path) Then Return ""
            Dim full As String = Normalise(path)
            If _file Is Nothing Then Return full
            Dim folder As String = FolderOf(_file)
            If full = folder Then Return ".\"
            If full.StartsWith(folder & "/") Then Return ".\" & full.Substring(folder.Length + 1).Replace("/"c, "\"c)
            Return full
        End Function

    End Class

    Public Class ProjectPath

        Private ReadOnly _parent As DesignProject
        Private ReadOnly _name As String
        Private ReadOnly _path As String

        Friend Sub New(parent As DesignProject, name As String, path As String)
            _parent = parent
            _name = name
            _path = path
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property Parent As DesignProject
            Get
                Return _parent
            End Get
        End Property

    End Class

    Public Class ProjectPaths
        Inherits IndexedCollection(Of ProjectPath)

        Private ReadOnly _project As DesignProject
        Private ReadOnly _element As String

        Friend Sub New(project As DesignProject, element As String)
            _project = project
            _element = element
            Dim e As XElement = project.Load().Root.Element(element)
            If e IsNot Nothing Then
                For Each p As XElement In e.Elements("Path")
                    List.Add(New ProjectPath(project, If(p.Attribute("Name")?.Value, ""), project.PathOf(p.Value.Trim())))
                Next
            End If
        End Sub

        ''' <summary>Adds a named path and writes it to the project file; a name in use is refused.</summary>
        Public Function Add(Name As String, Path As String) As ProjectPath
            If List.Exists(Function(p) p.Name = Name) Then Throw New ArgumentException("The name " & Name & " is in use.")
            Dim doc As XDocument = _project.Load()
            Dim e As XElement = doc.Root.Element(_element)
            If e Is Nothing Then
                e = New XElement(_element)
                doc.Root.Add(e)
            End If
            e.Add(New XElement("Path", New XAttribute("Name", Name), _project.Written(Path)))
            _project.Store(doc)
            Dim added As New ProjectPath(_project, Name, _project.PathOf(_project.Written(Path)))
            List.Add(added)
            Return added
        End Function

    End Class

End Namespace
