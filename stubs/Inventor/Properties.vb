' CAD host stand-in (namespace Inventor): property sets of a stand-in document (iProperties).
' Sets are found by name, display name, "{GUID}" internal name, GUID without braces or 1-based
' index; properties by name, index or prop id. Changes stay in memory until the document is saved
' or the sets are flushed (PropertySets.FlushToFile, which writes only the property sets to disk).
Namespace Inventor

    Friend Enum PropertyKind
        Stored
        Thumbnail
        SubType
    End Enum

    Public Enum PropertiesForDesignTrackingPropertiesEnum
        kCreationDateDesignTrackingProperties = 4
        kPartNumberDesignTrackingProperties = 5
        kDescriptionDesignTrackingProperties = 29
        kDocumentSubTypeDesignTrackingProperties = 31
    End Enum

    Public Class PropertySets
        Inherits HostCollection(Of PropertySet)

        Friend Owner As Document

        Friend Sub New(owner As Document)
            Me.Owner = owner
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As PropertySet
            Get
                If TypeOf Index Is String Then
                    Dim found As PropertySet = Find(CStr(Index))
                    If found Is Nothing Then Throw New ArgumentException("No property set named " & CStr(Index))
                    Return found
                End If
                Return At(CInt(Index), "property set")
            End Get
        End Property

        Friend Function Find(key As String) As PropertySet
            Dim bare As String = key.Trim().Trim("{"c, "}"c)
            For Each ps As PropertySet In List
                If ps.Name = key OrElse ps.DisplayName = key OrElse String.Equals(ps.InternalName.Trim("{"c, "}"c), bare, StringComparison.OrdinalIgnoreCase) Then Return ps
            Next
            Return Nothing
        End Function

        Friend Function AddSet(name As String, internalName As String) As PropertySet
            Dim ps As New PropertySet(Me, name, internalName)
            List.Add(ps)
            Return ps
        End Function

        ''' <summary>Adds a new, empty property set; an existing name or internal name is refused.</summary>
        Public Function Add(Name As String, Optional InternalName As Object = Nothing) As PropertySet
            Dim internal As String = If(TypeOf InternalName Is String AndAlso CStr(InternalName) <> "", CStr(InternalName), "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}")
            If Find(Name) IsNot Nothing OrElse Find(internal) IsNot Nothing Then Throw New ArgumentException("The property set already exists: " & Name)
            Dim ps As PropertySet = AddSet(Name, internal)
            Changed()
            Return ps
        End Function

        ''' <summary>Writes the property sets (only them) into the document's file.</summary>
        Public Sub FlushToFile()
            If Owner Is Nothing Then Throw New InvalidOperationException("The property sets have no document.")
            Owner.FlushProperties()
        End Sub

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.PropertiesDirty = True
        End Sub

    End Class

    Public Class PropertySet
        Inherits HostCollection(Of [Property])

        Friend ReadOnly Parent As PropertySets
        Private ReadOnly _name As String
        Private ReadOnly _internalName As String

        Friend Sub New(parent As PropertySets, name As String, internalName As String)
            Me.Parent = parent
            _name = name
            _internalName = internalName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property InternalName As String
            Get
                Return _internalName
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                If TypeOf Index Is String Then Return Named(List, CStr(Index), Function(p) p.Name, "property named")
                Return At(CInt(Index), "property")
            End Get
        End Property

        Public Function ItemByPropId(PropId As Integer) As [Property]
            Dim p As [Property] = FindById(PropId)
            If p Is Nothing Then Throw New ArgumentException("No property with id " & PropId & " in " & _name)
            Return p
        End Function

        Friend Function FindById(id As Integer) As [Property]
            For Each p As [Property] In List
                If p.PropId = id Then Return p
            Next
            Return Nothing
        End Function

        Friend Function AddProperty(id As Integer, name As String, value As Object, kind As PropertyKind) As [Property]
            Dim p As New [Property](Me, id, name, value, kind)
            List.Add(p)
            Return p
        End Function

        ''' <summary>Adds a property; PropId missing gives the next free id (from 2, as custom properties get).</summary>
        Public Function Add(PropValue As Object, Optional Name As Object = Nothing, Optional PropId As Object = Nothing) As [Property]
            Dim n As String = If(TypeOf Name Is String, CStr(Name), "")
            Dim id As Integer
            If PropId Is Nothing OrElse TypeOf PropId Is System.Reflection.Missing Then
                id = 2
                For Each p As [Property] In List
                    If p.PropId >= id Then id = p.PropId + 1
                Next
            Else
                id = CInt(PropId)
                If FindById(id) IsNot Nothing Then Throw New ArgumentException("A property with id " & id & " exists.")
            End If
            If n <> "" AndAlso List.Exists(Function(p) p.Name = n) Then Throw New ArgumentException("A property named " & n & " exists.")
            Dim added As [Property] = AddProperty(id, n, PropValue, PropertyKind.Stored)
            Parent.Changed()
            Return added
        End Function

    End Class

    Public Class [Property]

        Friend ReadOnly Parent As PropertySet
        Friend ReadOnly Kind As PropertyKind
        Private ReadOnly _id As Integer
        Private ReadOnly _name As String
        Private _value As Object

        Friend Sub New(parent As PropertySet, id As Integer, name As String, value As Object, kind As PropertyKind)
            Me.Parent = parent
            _id = id
            _name = name
            _value = value
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property PropId As Integer
            Get
                Return _id
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim doc As Document = Parent.Parent.Owner
                Select Case Kind
                    Case PropertyKind.Thumbnail
                        If doc Is Nothing Then Return Nothing
                        Return doc.Thumbnail
                    Case PropertyKind.SubType
                        If doc Is Nothing Then Return Nothing
                        Return doc.State.SubType
                End Select
                Return _value
            End Get
            Set(value As Object)
                If Kind <> PropertyKind.Stored Then Throw New InvalidOperationException("The property " & _name & " is read-only.")
                _value = value
                Parent.Parent.Changed()
            End Set
        End Property

        Public Sub Delete()
            Parent.List.Remove(Me)
            Parent.Parent.Changed()
        End Sub

        Friend Function StoredText() As String
            If _value Is Nothing Then Return ""
            If TypeOf _value Is Date Then Return CDate(_value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            Return Convert.ToString(_value, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
