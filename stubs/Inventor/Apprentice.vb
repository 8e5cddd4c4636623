' CAD host stand-in (namespace Inventor): the Apprentice server, which opens, reads, relinks and saves
' stand-in documents without the host's user interface.
Namespace Inventor

    Public Class ApprenticeServerComponent
        Inherits DocumentServer

        Private ReadOnly _fileSaveAs As New FileSaveAs()

        Public Sub New()
            MyBase.New(
                Function(kind As DocumentTypeEnum) As Document
                    If kind = DocumentTypeEnum.kDrawingDocumentObject Then Return New ApprenticeServerDrawingDocument()
                    Return New ApprenticeServerDocument()
                End Function)
        End Sub

        ''' <summary>Opens a stand-in document (the already open one when the path is open).</summary>
        Public Function Open(FullDocumentName As String) As ApprenticeServerDocument
            Return CType(Session.OpenDocument(FullDocumentName), ApprenticeServerDocument)
        End Function

        Public ReadOnly Property FileSaveAs As FileSaveAs
            Get
                Return _fileSaveAs
            End Get
        End Property

    End Class

    ''' <summary>A batch of documents to save: ExecuteSave saves each to the given path, ExecuteSaveCopyAs writes copies.</summary>
    Public Class FileSaveAs

        Private ReadOnly _batch As New List(Of KeyValuePair(Of Document, String))

        Public Sub AddFileToSave(Document As Object, FullFileName As String)
            Dim doc As Document = TryCast(Document, Document)
            If doc Is Nothing Then Throw New ArgumentException("Not a document.")
            _batch.Add(New KeyValuePair(Of Document, String)(doc, Normalise(FullFileName)))
        End Sub

        ''' <summary>Saves every added document; one added with another path is saved as that file and keeps it.</summary>
        Public Sub ExecuteSave()
            Run(False)
        End Sub

        ''' <summary>Writes a copy of every added document; references among the batch point at the copies. The open documents are unchanged.</summary>
        Public Sub ExecuteSaveCopyAs()
            Run(True)
        End Sub

        Private Sub Run(copies As Boolean)
            Dim batch As New List(Of KeyValuePair(Of Document, String))(_batch)
            _batch.Clear()
            Dim remap As Dictionary(Of String, String) = Nothing
            If copies Then
                remap = New Dictionary(Of String, String)(StringComparer.Ordinal)
                For Each entry As KeyValuePair(Of Document, String) In batch
                    remap(entry.Key.FullFileName) = entry.Value
                Next
            End If
            Dim firstError As Exception = Nothing
            For Each entry As KeyValuePair(Of Document, String) In batch
                Try
                    Dim folder As String = FolderOf(entry.Value)
                    If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
                    entry.Key.ApprenticeSave(entry.Value, remap, Not copies)
                Catch ex As Exception
                    If firstError Is Nothing Then firstError = ex
                End Try
            Next
            If firstError IsNot Nothing Then Throw firstError
        End Sub

    End Class

    Public Class FileManager

        ''' <summary>True for a drawing of this host saved as .dwg (a stand-in drawing document).</summary>
        Public Function IsInventorDWG(FullFileName As String) As Boolean
            Dim full As String = Normalise(FullFileName)
            If Not System.IO.File.Exists(full) OrElse Not DocState.IsStandInFile(full) Then Return False
            Try
                Return DocState.Read(full, Nothing).Kind = DocumentTypeEnum.kDrawingDocumentObject
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
