' CAD host stand-in (namespace Inventor): the references of a stand-in document (file descriptors,
' document descriptors, linked OLE files). ReplaceReference changes the reference in memory; saving
' the document writes it to disk.
Namespace Inventor

    Public Enum ReferenceStatusEnum
        kUpToDateReference = 58369
        kMissingReference = 58373
    End Enum

    Public Enum OLEDocumentTypeEnum
        kOLEDocumentEmbeddingObject = 47617
        kOLEDocumentLinkObject = 47618
    End Enum

    Public Class FileDescriptor

        Friend Owner As Document
        Friend Path As String

        Friend Sub New(owner As Document, fullPath As String)
            Me.Owner = owner
            Path = fullPath
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return Path
            End Get
        End Property

        ''' <summary>Points this reference (and the occurrences using it) at another existing file.</summary>
        Public Sub ReplaceReference(FullFileName As String)
            ' This stub checks only that the new file exists, unlike Inventor, which also requires
            ' the new file to share the lineage of the file it replaces and fails otherwise.
            Dim target As String = Normalise(FullFileName)
            If String.IsNullOrEmpty(target) OrElse Not System.IO.File.Exists(target) Then Throw New System.IO.FileNotFoundException("The new file does not exist: " & FullFileName, FullFileName)
            If target = Path Then Return
            Path = target
            If Owner IsNot Nothing Then Owner.ReferencesDirty = True
        End Sub

    End Class

    Public Class FileDescriptorsEnumerator
        Inherits IndexedCollection(Of FileDescriptor)

        Friend Sub New(list As List(Of FileDescriptor))
            MyBase.New(list)
        End Sub

    End Class

    ''' <summary>The file of a document (the host's File object; named so that it does not hide System.IO.File in callers).</summary>
    Public Class DocumentFile

        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return _doc.FullFileName
            End Get
        End Property

        Public ReadOnly Property ReferencedFileDescriptors As FileDescriptorsEnumerator
            Get
                Return New FileDescriptorsEnumerator(_doc.State.Refs)
            End Get
        End Property

    End Class

    Public Class DocumentDescriptor

        Private ReadOnly _fd As FileDescriptor

        Friend Sub New(fd As FileDescriptor)
            _fd = fd
        End Sub

        Public ReadOnly Property ReferencedFileDescriptor As FileDescriptor
            Get
                Return _fd
            End Get
        End Property

        Public ReadOnly Property FullDocumentName As String
            Get
                Return _fd.Path
            End Get
        End Property

        Public ReadOnly Property ReferenceMissing As Boolean
            Get
                Return Not System.IO.File.Exists(_fd.Path)
            End Get
        End Property

    End Class

    Public Class DocumentDescriptors
        Inherits IndexedCollection(Of DocumentDescriptor)

        Friend Sub New(refs As List(Of FileDescriptor))
            For Each fd As FileDescriptor In refs
                List.Add(New DocumentDescriptor(fd))
            Next
        End Sub

    End Class

    Public Class ReferencedOLEFileDescriptor

        Private ReadOnly _ole As OleData

        Friend Sub New(ole As OleData)
            _ole = ole
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return _ole.Descriptor.Path
            End Get
        End Property

        Public ReadOnly Property FileDescriptor As FileDescriptor
            Get
                Return _ole.Descriptor
            End Get
        End Property

        Public ReadOnly Property OLEDocumentType As OLEDocumentTypeEnum
            Get
                Return If(_ole.Linked, OLEDocumentTypeEnum.kOLEDocumentLinkObject, OLEDocumentTypeEnum.kOLEDocumentEmbeddingObject)
            End Get
        End Property

        Public ReadOnly Property ReferenceStatus As ReferenceStatusEnum
            Get
                Return If(System.IO.File.Exists(_ole.Descriptor.Path), ReferenceStatusEnum.kUpToDateReference, ReferenceStatusEnum.kMissingReference)
            End Get
        End Property

    End Class

    Public Class ReferencedOLEFileDescriptors
        Inherits HostCollection(Of ReferencedOLEFileDescriptor)

        Friend Sub New(oles As List(Of OleData))
            For Each o As OleData In oles
                List.Add(New ReferencedOLEFileDescriptor(o))
            Next
        End Sub

    End Class

End Namespace
