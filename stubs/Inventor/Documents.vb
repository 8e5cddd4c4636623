' CAD host stand-in (namespace Inventor): documents. A document is read from a stand-in document
' file (see DocumentState.vb); the same path opened twice in one server or application gives the
' same open document. Application documents (Document, AssemblyDocument, PartDocument,
' DrawingDocument, PresentationDocument) and Apprentice documents (ApprenticeServerDocument,
' ApprenticeServerDrawingDocument) share the Document base.
' The Application and the ApprenticeServerComponent share the DocumentServer base (their open documents).
Namespace Inventor

    ''' <summary>
    ''' Documents are opened through a DocumentSession keyed by normalised full path. The first open
    ''' reads a DocState, makes the document with the server's create function and attaches the
    ''' state. A later open of the same path returns the same object, rereading the file only when
    ''' its write time or length changed and nothing is dirty. Edits set ReferencesDirty or
    ''' PropertiesDirty: Save writes at the host's version, ApprenticeSave writes at the saved
    ''' version and may rename the document in the session, and FlushProperties rewrites only the
    ''' property sets over what is on disk. Referenced documents are found recursively through the
    ''' same session, each path once.
    ''' </summary>
    Public Enum DocumentTypeEnum
        kUnknownDocumentObject = 12289
        kPartDocumentObject = 12290
        kAssemblyDocumentObject = 12291
        kDrawingDocumentObject = 12292
        kPresentationDocumentObject = 12293
    End Enum

    Friend Module HostVersion
        Friend Const Major As Integer = 28
        Friend Const Minor As Integer = 0
        Friend Const Build As Integer = 153
    End Module

    Public Class SoftwareVersion

        Private ReadOnly _major As Integer
        Private ReadOnly _minor As Integer

        Friend Sub New(major As Integer, minor As Integer)
            _major = major
            _minor = minor
        End Sub

        Public ReadOnly Property Major As Integer
            Get
                Return _major
            End Get
        End Property

        Public ReadOnly Property Minor As Integer
            Get
                Return _minor
            End Get
        End Property

        Public ReadOnly Property ServicePack As String
            Get
                ' Always "0" in this stub, whereas Inventor reports the service pack that is
                ' installed.
                Return "0"
            End Get
        End Property

        ''' <summary>The release year, e.g. "2024" for major 28, with ".minor" when the minor is not 0.</summary>
        Public ReadOnly Property DisplayVersion As String
            Get
                Dim year As String = (1996 + _major).ToString()
                If _minor <> 0 Then Return year & "." & _minor
                Return year
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return "Inventor " & DisplayVersion
            End Get
        End Property

        Public ReadOnly Property BuildIdentifier As Integer
            Get
                ' A fixed build number here, whereas Inventor gives the build of the running
                ' installation.
                Return HostVersion.Build
            End Get
        End Property

    End Class

    ''' <summary>The open documents of one server or application, keyed by normalised full path.</summary>
    Friend Class DocumentSession

        Friend ReadOnly OpenDocs As New Dictionary(Of String, Document)(StringComparer.Ordinal)
        ''' <summary>Folders of the documents opened so far, first seen first: where references are looked for when not found.</summary>
        Friend ReadOnly KnownFolders As New List(Of String)
        Private ReadOnly _create As Func(Of DocumentTypeEnum, Document)

        Friend Sub New(create As Func(Of DocumentTypeEnum, Document))
            _create = create
        End Sub

        Friend Function OpenDocument(path As String) As Document
            If String.IsNullOrEmpty(path) Then Throw New ArgumentException("No file name given.")
            Dim full As String = Normalise(path)
            Dim doc As Document = Nothing
            If OpenDocs.TryGetValue(full, doc) Then
                doc.RefreshIfChanged()
                Return doc
            End If
            Dim st As DocState = DocState.Read(full, Nothing, KnownFolders)
            doc = _create(st.Kind)
            doc.Attach(Me, full, st)
            OpenDocs(full) = doc
            If Not KnownFolders.Contains(FolderOf(full)) Then KnownFolders.Add(FolderOf(full))
            Return doc
        End Function

        ''' <summary>The document at path, or Nothing when it is missing or unreadable.</summary>
        Friend Function TryGet(path As String) As Document
            Try
                If Not System.IO.File.Exists(path) Then Return Nothing
                Return OpenDocument(path)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Sub Forget(doc As Document)
            Dim known As Document = Nothing
            If OpenDocs.TryGetValue(doc.FullFileName, known) AndAlso known Is doc Then OpenDocs.Remove(doc.FullFileName)
        End Sub

        Friend Sub Rename(doc As Document, newPath As String)
            Forget(doc)
            OpenDocs(newPath) = doc
        End Sub

    End Class

    ''' <summary>What the application and the Apprentice server share: their open documents (made by create), software version, file manager and design projects.</summary>
    Public MustInherit Class DocumentServer

        Friend ReadOnly Session As DocumentSession
        Private ReadOnly _fileManager As New FileManager()
        Private ReadOnly _projects As New DesignProjectManager()

        Friend Sub New(create As Func(Of DocumentTypeEnum, Document))
            Session = New DocumentSession(create)
        End Sub

        Public ReadOnly Property SoftwareVersion As SoftwareVersion
            Get
                Return New SoftwareVersion(HostVersion.Major, HostVersion.Minor)
            End Get
        End Property

        Public ReadOnly Property FileManager As FileManager
            Get
                Return _fileManager
            End Get
        End Property

        Public ReadOnly Property DesignProjectManager As DesignProjectManager
            Get
                Return _projects
            End Get
        End Property

    End Class

    Public Class DocumentSubType

        Private ReadOnly _id As String

        Friend Sub New(id As String)
            _id = id
        End Sub

        Public ReadOnly Property DocumentSubTypeID As String
            Get
                Return _id
            End Get
        End Property

    End Class

    Public Class Document

        Friend Session As DocumentSession
        Friend State As DocState
        Friend ReferencesDirty As Boolean
        Friend PropertiesDirty As Boolean
        Private _path As String
        Private _definition As Object

        Friend Sub Attach(session As DocumentSession, fullPath As String, st As DocState)
            Me.Session = session
            _path = fullPath
            State = st
            State.Adopt(Me)
            _definition = Nothing
        End Sub

        Friend Sub RefreshIfChanged()
            If ReferencesDirty OrElse PropertiesDirty Then Return
            Dim info As New System.IO.FileInfo(_path)
            If Not info.Exists Then Return
            If info.LastWriteTimeUtc <> State.Stamp OrElse info.Length <> State.Length Then
                Attach(Session, _path, DocState.Read(_path, Nothing, Session.KnownFolders))
            End If
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property FullDocumentName As String
            Get
                ' Always the same as FullFileName in this stub; in Inventor the full document name
                ' can also carry a level-of-detail or model-state name in angle brackets after the
                ' path.
                Return _path
            End Get
        End Property

        Public ReadOnly Property DocumentType As DocumentTypeEnum
            Get
                Return State.Kind
            End Get
        End Property

        Public ReadOnly Property DocumentSubType As DocumentSubType
            Get
                Return New DocumentSubType(State.SubType)
            End Get
        End Property

        Public ReadOnly Property PropertySets As PropertySets
            Get
                Return State.Sets
            End Get
        End Property

        Public ReadOnly Property FilePropertySets As PropertySets
            Get
                Return State.Sets
            End Get
        End Property

        Public ReadOnly Property NeedsMigrating As Boolean
            Get
                Return State.Major < HostVersion.Major OrElse (State.Major = HostVersion.Major AndAlso State.Minor < HostVersion.Minor)
            End Get
        End Property

        Public ReadOnly Property SoftwareVersionSaved As SoftwareVersion
            Get
                Return New SoftwareVersion(State.Major, State.Minor)
            End Get
        End Property

        Public ReadOnly Property Thumbnail As IPictureDisp
            Get
                If State.Thumbnail Is Nothing Then Return Nothing
                Return New ThumbnailPicture(State.Thumbnail)
            End Get
        End Property

        Public ReadOnly Property File As DocumentFile
            Get
                Return New DocumentFile(Me)
            End Get
        End Property

        Public ReadOnly Property ReferencedDocumentDescriptors As DocumentDescriptors
            Get
                Return New DocumentDescriptors(State.Refs)
            End Get
        End Property

        Public ReadOnly Property ReferencedOLEFileDescriptors As ReferencedOLEFileDescriptors
            Get
                Return New ReferencedOLEFileDescriptors(State.Oles)
            End Get
        End Property

        ''' <summary>PartComponentDefinition or AssemblyComponentDefinition; Nothing for drawings and presentations.</summary>
        Public ReadOnly Property ComponentDefinition As Object
            Get
                If _definition Is Nothing Then
                    Select Case State.Kind
                        Case DocumentTypeEnum.kPartDocumentObject
                            _definition = New PartComponentDefinition(Me)
                        Case DocumentTypeEnum.kAssemblyDocumentObject
                            _definition = New AssemblyComponentDefinition(Me)
                    End Select
                End If
                Return _definition
            End Get
        End Property

        ''' <summary>Every document this one references, at every depth, each once (missing files left out).</summary>
        Public ReadOnly Property AllReferencedDocuments As DocumentsEnumerator
            Get
                Return New DocumentsEnumerator(CollectReferenced())
            End Get
        End Property

        Friend Function CollectReferenced() As List(Of Document)
            Dim result As New List(Of Document)
            Dim seen As New HashSet(Of String)(StringComparer.Ordinal) From {_path}
            Collect(Me, result, seen)
            Return result
        End Function

        Private Shared Sub Collect(doc As Document, result As List(Of Document), seen As HashSet(Of String))
            For Each fd As FileDescriptor In New List(Of FileDescriptor)(doc.State.Refs)
                If seen.Contains(fd.Path) Then Continue For
                seen.Add(fd.Path)
                Dim child As Document = doc.Session.TryGet(fd.Path)
                If child Is Nothing Then Continue For
                result.Add(child)
                Collect(child, result, seen)
            Next
        End Sub

        ''' <summary>Saves the document to its file; a document from an older release is stored at the host's version.</summary>
        Public Sub Save()
            State.Write(_path, HostVersion.Major, HostVersion.Minor, Nothing)
            State.Major = HostVersion.Major
            State.Minor = HostVersion.Minor
            ReferencesDirty = False
            PropertiesDirty = False
        End Sub

        ''' <summary>Closes the document; unsaved changes are saved unless SkipSave is True.</summary>
        Public Sub Close(Optional SkipSave As Boolean = False)
            If Not SkipSave AndAlso (ReferencesDirty OrElse PropertiesDirty) Then Save()
            Forget()
        End Sub

        Friend Sub Forget()
            ReferencesDirty = False
            PropertiesDirty = False
            Session.Forget(Me)
        End Sub

        ''' <summary>Writes the property sets into the file on disk, leaving the rest of the file as it is there.</summary>
        Friend Sub FlushProperties()
            Dim disk As DocState = DocState.Read(_path, Nothing, Session.KnownFolders)
            disk.Sets = State.Sets
            disk.Write(_path, disk.Major, disk.Minor, Nothing)
            If Not ReferencesDirty Then
                State.Stamp = disk.Stamp
                State.Length = disk.Length
            End If
            PropertiesDirty = False
        End Sub

        ''' <summary>Saves as the Apprentice server does: same version; a document that needs migrating is refused.</summary>
        Friend Sub ApprenticeSave(target As String, remap As Dictionary(Of String, String), keepOpenUnderNewName As Boolean)
            If NeedsMigrating Then Throw New InvalidOperationException("The document needs migrating and cannot be saved: " & _path)
            State.Write(target, State.Major, State.Minor, remap)
            If target = _path Then
                ReferencesDirty = False
                PropertiesDirty = False
            ElseIf keepOpenUnderNewName Then
                Session.Rename(Me, target)
                _path = target
                ReferencesDirty = False
                PropertiesDirty = False
            End If
        End Sub

    End Class

    Public Class AssemblyDocument
        Inherits Document

        Public Shadows ReadOnly Property ComponentDefinition As AssemblyComponentDefinition
            Get
                Return CType(MyBase.ComponentDefinition, AssemblyComponentDefinition)
            End Get
        End Property

    End Class

    Public Class PartDocument
        Inherits Document

        Public Shadows ReadOnly Property ComponentDefinition As PartComponentDefinition
            Get
                Return CType(MyBase.ComponentDefinition, PartComponentDefinition)
            End Get
        End Property

    End Class

    Public Class DrawingDocument
        Inherits Document
    End Class

    Public Class PresentationDocument
        Inherits Document
    End Class

    Public Class ApprenticeServerDocument
        Inherits Document

        Public Shadows ReadOnly Property AllReferencedDocuments As ApprenticeServerDocuments
            Get
                Return New ApprenticeServerDocuments(CollectReferenced())
            End Get
        End Property

        ''' <summary>Releases the document (unsaved changes are dropped, as the Apprentice server does).</summary>
        Public Shadows Sub Close()
            Forget()
        End Sub

    End Class

    Public Class ApprenticeServerDrawingDocument
        Inherits ApprenticeServerDocument
    End Class

    Public Class DocumentsEnumerator
        Inherits IndexedCollection(Of Document)

        Friend Sub New(list As List(Of Document))
            MyBase.New(list)
        End Sub

    End Class

    Public Class ApprenticeServerDocuments
        Inherits DocumentsEnumerator

        Friend Sub New(list As List(Of Document))
            MyBase.New(list)
        End Sub

        Default Public Shadows ReadOnly Property Item(Index As Integer) As ApprenticeServerDocument
            Get
                Return CType(List(Index - 1), ApprenticeServerDocument)
            End Get
        End Property

    End Class

End Namespace
