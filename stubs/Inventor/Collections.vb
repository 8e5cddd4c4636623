' CAD host stand-in (namespace Inventor): what the stand-in's collections share. A collection keeps
' its items in a list, counts them and goes through them with For Each over a copy taken when the
' loop starts (so an item may be deleted inside the loop); one indexed by number also has Item from
' 1 to Count. The public collection classes inherit these; items are found by name with Named.
Namespace Inventor

    ''' <summary>The items of a collection: Count and For Each.</summary>
    Public MustInherit Class HostCollection(Of T)
        Implements IEnumerable

        Friend ReadOnly List As New List(Of T)

        Friend Sub New()
        End Sub

        Friend Sub New(items As IEnumerable(Of T))
            List.AddRange(items)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of T)(List).GetEnumerator()
        End Function

        ''' <summary>The item at a 1-based index; an index outside 1 to Count is refused ("No what at index i").</summary>
        Friend Function At(index As Integer, what As String) As T
            If index < 1 OrElse index > List.Count Then Throw New ArgumentException("No " & what & " at index " & index)
            Return List(index - 1)
        End Function

        ''' <summary>Inserts item after the last item whose key is target (before it when before is True); at the end when there is none.</summary>
        Friend Sub Insert(item As T, key As Func(Of T, String), target As String, before As Boolean)
            Dim at As Integer = List.Count
            For i As Integer = 0 To List.Count - 1
                If key(List(i)) = target Then at = If(before, i, i + 1)
            Next
            List.Insert(at, item)
        End Sub

    End Class

    ''' <summary>A collection indexed by number: Item(1) to Item(Count).</summary>
    Public MustInherit Class IndexedCollection(Of T)
        Inherits HostCollection(Of T)

        Friend Sub New()
        End Sub

        Friend Sub New(items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return List(Index - 1)
            End Get
        End Property

    End Class

    Friend Module Lookup

        ''' <summary>The first item whose key is name; none is refused ("No what name").</summary>
        Friend Function Named(Of T)(items As List(Of T), name As String, key As Func(Of T, String), what As String) As T
            For Each item As T In items
                If key(item) = name Then Return item
            Next
            Throw New ArgumentException("No " & what & " " & name)
        End Function

    End Module

End Namespace
