' CAD host stand-in (namespace Inventor): component definitions of parts and assemblies, and the
' assembly's occurrences. Sub-occurrences come from the referenced assembly document.
Namespace Inventor

    ''' <summary>
    ''' Definitions and occurrences read everything from the owning document's State: its flags give
    ''' the factory, member and content properties, and each call to Occurrences or SubOccurrences
    ''' builds fresh wrappers over the same OccurrenceData. Sub-occurrences come from opening the
    ''' referenced path through the owner's session, so a suppressed occurrence, or a missing,
    ''' unreadable or non-assembly file, yields none. Walk goes depth-first, visiting a parent
    ''' before its children, for the all-depth queries. Renaming an occurrence marks its owning
    ''' document's references dirty.
    ''' </summary>
    Public Class PartComponentDefinition

        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property IsiPartFactory As Boolean
            Get
                Return _doc.State.Flags.Contains("iPartFactory")
            End Get
        End Property

        Public ReadOnly Property IsiPartMember As Boolean
            Get
                Return _doc.State.Flags.Contains("iPartMember")
            End Get
        End Property

        Public ReadOnly Property IsContentMember As Boolean
            Get
                Return _doc.State.Flags.Contains("ContentMember")
            End Get
        End Property

        Public ReadOnly Property Sketches As PlanarSketches
            Get
                Return New PlanarSketches(_doc.State.Sketches)
            End Get
        End Property

    End Class

    Public Class PlanarSketches

        Private ReadOnly _count As Integer

        Friend Sub New(count As Integer)
            _count = count
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _count
            End Get
        End Property

    End Class

    Public Class AssemblyComponentDefinition

        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property IsiAssemblyFactory As Boolean
            Get
                Return _doc.State.Flags.Contains("iAssemblyFactory")
            End Get
        End Property

        Public ReadOnly Property IsiAssemblyMember As Boolean
            Get
                Return _doc.State.Flags.Contains("iAssemblyMember")
            End Get
        End Property

        Public ReadOnly Property Occurrences As ComponentOccurrences
            Get
                Return New ComponentOccurrences(_doc, Nothing)
            End Get
        End Property

    End Class

    Public Class ComponentOccurrence

        Private ReadOnly _data As OccurrenceData
        Private ReadOnly _owner As Document
        Private ReadOnly _parent As ComponentOccurrence

        Friend Sub New(data As OccurrenceData, owner As Document, parent As ComponentOccurrence)
            _data = data
            _owner = owner
            _parent = parent
        End Sub

        ''' <summary>The browser name; a name another occurrence of the same assembly has is refused.</summary>
        Public Property Name As String
            Get
                Return _data.Name
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Throw New ArgumentException("An occurrence needs a name.")
                For Each other As OccurrenceData In _owner.State.Occs
                    If other IsNot _data AndAlso other.Name = value Then Throw New ArgumentException("The name " & value & " is in use.")
                Next
                If _data.Name <> value Then
                    _data.Name = value
                    _owner.ReferencesDirty = True
                End If
            End Set
        End Property

        Public ReadOnly Property Suppressed As Boolean
            Get
                Return _data.Suppressed
            End Get
        End Property

        Public ReadOnly Property ReferencedFileDescriptor As FileDescriptor
            Get
                Return _data.Descriptor
            End Get
        End Property

        ''' <summary>Occurrences inside the referenced assembly (none when suppressed or not an assembly).</summary>
        Public ReadOnly Property SubOccurrences As ComponentOccurrencesEnumerator
            Get
                Dim result As New List(Of ComponentOccurrence)
                If Not _data.Suppressed Then
                    Dim child As Document = _owner.Session.TryGet(_data.Descriptor.Path)
                    If child IsNot Nothing AndAlso child.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                        For Each d As OccurrenceData In child.State.Occs
                            result.Add(New ComponentOccurrence(d, child, Me))
                        Next
                    End If
                End If
                Return New ComponentOccurrencesEnumerator(result)
            End Get
        End Property

        Friend ReadOnly Property FilePath As String
            Get
                Return _data.Descriptor.Path
            End Get
        End Property

    End Class

    Public Class ComponentOccurrencesEnumerator
        Inherits IndexedCollection(Of ComponentOccurrence)

        Friend Sub New(list As List(Of ComponentOccurrence))
            MyBase.New(list)
        End Sub

    End Class

    Public Class ComponentOccurrences
        Inherits IndexedCollection(Of ComponentOccurrence)

        Friend Sub New(doc As Document, parent As ComponentOccurrence)
            For Each d As OccurrenceData In doc.State.Occs
                List.Add(New ComponentOccurrence(d, doc, parent))
            Next
        End Sub

        ''' <summary>Occurrences at every depth that reference the given document (or file name).</summary>
        Public Function AllReferencedOccurrences([Object] As Object) As ComponentOccurrencesEnumerator
            Dim target As String
            If TypeOf [Object] Is Document Then
                target = CType([Object], Document).FullFileName
            Else
                target = Normalise(CStr([Object]))
            End If
            Dim result As New List(Of ComponentOccurrence)
            Walk(List, Sub(o) If o.FilePath = target Then result.Add(o))
            Return New ComponentOccurrencesEnumerator(result)
        End Function

        ''' <summary>Occurrences at every depth that have no sub-occurrences (a suppressed one counts as a leaf).</summary>
        Public ReadOnly Property AllLeafOccurrences As ComponentOccurrencesEnumerator
            Get
                Dim result As New List(Of ComponentOccurrence)
                Walk(List, Sub(o) If o.SubOccurrences.Count = 0 Then result.Add(o))
                Return New ComponentOccurrencesEnumerator(result)
            End Get
        End Property

        Private Shared Sub Walk(list As IEnumerable, visit As Action(Of ComponentOccurrence))
            For Each o As ComponentOccurrence In list
                visit(o)
                Walk(o.SubOccurrences, visit)
            Next
        End Sub

    End Class

End Namespace
