' CAD host stand-in (namespace Inventor): the host application that runs add-ins and the migration
' library. A host example or test creates it with New Inventor.Application(), loads a project with
' DesignProjectManager.DesignProjects.AddExisting(ipjPath).Activate(), opens the design with
' Documents.Open(path), starts an add-in with New ApplicationAddInSite(app) and clicks a button with
' CommandManager.ControlDefinitions.Item("InternalName").Execute().
Namespace Inventor

    Public Enum ContentCenterAccessOptionEnum
        kDesktopContent = 1
        kVaultOrProductstreamContent = 2
    End Enum

    Public Class Application
        Inherits DocumentServer

        Private ReadOnly _documents As Documents
        Private ReadOnly _uiManager As New UserInterfaceManager()
        Private ReadOnly _commandManager As New CommandManager()
        Private ReadOnly _addIns As New ApplicationAddIns()
        Private ReadOnly _fileUIEvents As New FileUIEvents()
        Private ReadOnly _locations As FileLocations
        Private ReadOnly _ccOptions As ContentCenterOptions
        Friend Active As Document

        Public Sub New()
            MyBase.New(
                Function(kind As DocumentTypeEnum) As Document
                    Select Case kind
                        Case DocumentTypeEnum.kAssemblyDocumentObject : Return New AssemblyDocument()
                        Case DocumentTypeEnum.kPartDocumentObject : Return New PartDocument()
                        Case DocumentTypeEnum.kDrawingDocumentObject : Return New DrawingDocument()
                        Case DocumentTypeEnum.kPresentationDocumentObject : Return New PresentationDocument()
                    End Select
                    Return New Document()
                End Function)
            _documents = New Documents(Me)
            _locations = New FileLocations(Me)
            _ccOptions = New ContentCenterOptions(Me)
        End Sub

        Public ReadOnly Property Documents As Documents
            Get
                Return _documents
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Document
            Get
                If Active IsNot Nothing AndAlso Not Session.OpenDocs.ContainsValue(Active) Then Active = Nothing
                Return Active
            End Get
        End Property

        ''' <summary>The document being edited: the active document (no in-place editing in the stand-in).</summary>
        Public ReadOnly Property ActiveEditDocument As Document
            Get
                Return ActiveDocument
            End Get
        End Property

        Public Property SilentOperation As Boolean

        Public ReadOnly Property FileLocations As FileLocations
            Get
                Return _locations
            End Get
        End Property

        Public ReadOnly Property UserInterfaceManager As UserInterfaceManager
            Get
                Return _uiManager
            End Get
        End Property

        Public ReadOnly Property CommandManager As CommandManager
            Get
                Return _commandManager
            End Get
        End Property

        Public ReadOnly Property ApplicationAddIns As ApplicationAddIns
            Get
                Return _addIns
            End Get
        End Property

        Public ReadOnly Property ContentCenterOptions As ContentCenterOptions
            Get
                Return _ccOptions
            End Get
        End Property

        Public ReadOnly Property FileUIEvents As FileUIEvents
            Get
                Return _fileUIEvents
            End Get
        End Property

    End Class

    Public Class Documents
        Implements IEnumerable

        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>Opens a document (the open one when already open); a visible one becomes the active document.</summary>
        Public Function Open(FullDocumentName As String, Optional OpenVisible As Boolean = True) As Document
            Dim doc As Document = _app.Session.OpenDocument(FullDocumentName)
            If OpenVisible Then _app.Active = doc
            Return doc
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _app.Session.OpenDocs.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Document)(_app.Session.OpenDocs.Values).GetEnumerator()
        End Function

    End Class

    Public Class FileLocations

        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>The active project's library paths: their count, names and full paths.</summary>
        Public Sub Libraries(ByRef Count As Long, ByRef Names() As String, ByRef FullPaths() As String)
            Dim paths As ProjectPaths = _app.DesignProjectManager.ActiveDesignProject.LibraryPaths
            Count = paths.Count
            ReDim Names(Math.Max(paths.Count - 1, 0))
            ReDim FullPaths(Math.Max(paths.Count - 1, 0))
            For i As Integer = 1 To paths.Count
                Names(i - 1) = paths.Item(i).Name
                FullPaths(i - 1) = paths.Item(i).Path
            Next
        End Sub

    End Class

    ''' <summary>Content center access: desktop content, in the folder "Content Center Libraries" beside the active project file.</summary>
    Public Class ContentCenterOptions

        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public Sub GetAccessOption(ByRef AccessOption As ContentCenterAccessOptionEnum, ByRef DesktopContentPath As String)
            AccessOption = ContentCenterAccessOptionEnum.kDesktopContent
            Dim project As String = _app.DesignProjectManager.ActiveDesignProject.FullFileName
            If project = "" Then
                DesktopContentPath = ""
            Else
                DesktopContentPath = FolderOf(project) & "/Content Center Libraries"
            End If
        End Sub

    End Class

    Public Class ApplicationAddIn

        Public Property Activated As Boolean

    End Class

    ''' <summary>The add-ins the host knows besides the one it runs: only the vault add-in, activated; ItemById refuses every other id.</summary>
    Public Class ApplicationAddIns

        Private Const VaultAddInId As String = "{48B682BC-42E6-4953-84C5-3D253B52E77B}"
        Private ReadOnly _vault As New ApplicationAddIn With {.Activated = True}

        Public Function ItemById(ClientId As String) As ApplicationAddIn
            If String.Equals(ClientId, VaultAddInId, StringComparison.OrdinalIgnoreCase) Then Return _vault
            Throw New ArgumentException("No add-in with id " & ClientId)
        End Function

    End Class

    ''' <summary>What the host hands an add-in's Activate: the application.</summary>
    Public Class ApplicationAddInSite

        Private ReadOnly _app As Application

        Public Sub New(application As Application)
            _app = application
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

    End Class

    Public Interface ApplicationAddInServer
        Sub Activate(AddInSiteObject As ApplicationAddInSite, FirstTime As Boolean)
        Sub Deactivate()
        Sub ExecuteCommand(CommandID As Integer)
        ReadOnly Property Automation As Object
    End Interface

    ''' <summary>File dialog events of the host (none raised by the stand-in).</summary>
    Public Class FileUIEvents
    End Class

End Namespace
