' CAD host stand-in (namespace Inventor): the stand-in document file and its in-memory state.
'
' A stand-in document is a UTF-8 text file, one "Key=Value" a line:
'   INVENTOR STAND-IN DOCUMENT 1                       (first line, always)
'   Type=Part | Assembly | Drawing | Presentation
'   SubType={GUID}                                     (document sub type, e.g. sheet metal, weldment)
'   SavedVersion=28.0                                  (host major.minor that saved it; older needs migrating)
'   Flags=iPartFactory,iPartMember,iAssemblyFactory,iAssemblyMember,ContentMember   (those that apply)
'   Sketches=2
'   Reference=Parts/Plate.ipt|/full/Parts/Plate.ipt    (a referenced document: path relative to this file's
'                                                       folder, and optionally the full path it had when saved;
'                                                       when neither exists, the same relative path is looked for
'                                                       from the folders of the documents already open, as the
'                                                       host searches its known locations)
'   Occurrence=Plate:1|Parts/Plate.ipt|False           (name | referenced file as in its Reference line | suppressed)
'   OLE=Link|../Docs/Notes.txt|/full/Docs/Notes.txt    (linked or embedded OLE file: Link or Embed, then as Reference)
'   PropertySet={GUID}|Name                            (followed by its properties)
'   Property=29|Description|Welded frame               (prop id | name | value; "\\", "\n", "\r" escaped)
'   Thumbnail=<base64 PNG>
' The thumbnail (summary set, prop id 17) and the sub type (design tracking set, prop id 31) are
' served as properties but stored only in their own lines.
Namespace Inventor

    Friend Class OccurrenceData
        Friend Name As String
        Friend Descriptor As FileDescriptor
        Friend Suppressed As Boolean
    End Class

    Friend Class OleData
        Friend Linked As Boolean
        Friend Descriptor As FileDescriptor
    End Class

    Friend Class DocState

        Friend Const Header As String = "INVENTOR STAND-IN DOCUMENT 1"
        Friend Const SummaryGuid As String = "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}"
        Friend Const DesignTrackingGuid As String = "{32853F0F-3444-11D1-9E93-0060B03C1CA6}"

        Friend Kind As DocumentTypeEnum = DocumentTypeEnum.kUnknownDocumentObject
        Friend SubType As String = ""
        Friend Major As Integer
        Friend Minor As Integer
        Friend Flags As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Friend Sketches As Integer
        Friend Refs As New List(Of FileDescriptor)
        Friend Occs As New List(Of OccurrenceData)
        Friend Oles As New List(Of OleData)
        Friend Sets As PropertySets
        Friend Thumbnail As Byte()
        Friend Stamp As DateTime
        Friend Length As Long

        Friend Shared Function IsStandInFile(path As String) As Boolean
            Try
                Using r As New System.IO.StreamReader(path, System.Text.Encoding.UTF8)
                    Return r.ReadLine() = Header
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads a stand-in document; owner (may be Nothing) receives the descriptors and property sets.</summary>
        Friend Shared Function Read(fullPath As String, owner As Document, Optional knownFolders As IEnumerable(Of String) = Nothing) As DocState
            If Not System.IO.File.Exists(fullPath) Then Throw New System.IO.FileNotFoundException("File not found: " & fullPath, fullPath)
            Dim lines() As String = System.IO.File.ReadAllLines(fullPath, System.Text.Encoding.UTF8)
            If lines.Length = 0 OrElse lines(0) <> Header Then Throw New System.IO.InvalidDataException("Not a document of this host: " & fullPath)
            Dim folder As String = FolderOf(fullPath)
            Dim st As New DocState
            st.Sets = New PropertySets(owner)
            Dim currentSet As PropertySet = Nothing
            Dim written As New Dictionary(Of String, FileDescriptor)(StringComparer.Ordinal)
            For i As Integer = 1 To lines.Length - 1
                Dim line As String = lines(i)
                Dim eq As Integer = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key As String = line.Substring(0, eq).Trim()
                Dim value As String = line.Substring(eq + 1)
                Select Case key
                    Case "Type"
                        st.Kind = KindFromName(value.Trim())
                    Case "SubType"
                        st.SubType = value.Trim()
                    Case "SavedVersion"
                        Dim v() As String = value.Trim().Split("."c)
                        st.Major = CInt(v(0))
                        If v.Length > 1 Then st.Minor = CInt(v(1))
                    Case "Flags"
                        For Each f As String In value.Split(","c)
                            If f.Trim() <> "" Then st.Flags.Add(f.Trim())
                        Next
                    Case "Sketches"
                        st.Sketches = CInt(value.Trim())
                    Case "Reference"
                        Dim p() As String = value.Split(New Char() {"|"c}, 2)
                        written(p(0)) = st.FindOrAddRef(ResolveWritten(folder, p(0), If(p.Length > 1, p(1), Nothing), knownFolders), owner)
                    Case "Occurrence"
                        Dim p() As String = value.Split("|"c)
                        Dim fd As FileDescriptor = Nothing
                        If Not written.TryGetValue(p(1), fd) Then fd = st.FindOrAddRef(Resolve(folder, p(1)), owner)
                        Dim occ As New OccurrenceData With {
                            .Name = p(0),
                            .Descriptor = fd,
                            .Suppressed = p.Length > 2 AndAlso String.Equals(p(2).Trim(), "True", StringComparison.OrdinalIgnoreCase)}
                        st.Occs.Add(occ)
                    Case "OLE"
                        Dim p() As String = value.Split(New Char() {"|"c}, 3)
                        st.Oles.Add(New OleData With {
                            .Linked = Not String.Equals(p(0).Trim(), "Embed", StringComparison.OrdinalIgnoreCase),
                            .Descriptor = New FileDescriptor(owner, ResolveWritten(folder, p(1), If(p.Length > 2, p(2), Nothing), knownFolders))})
                    Case "PropertySet"
                        Dim p() As String = value.Split(New Char() {"|"c}, 2)
                        currentSet = st.Sets.AddSet(p(1), p(0).Trim())
                    Case "Property"
                        If currentSet IsNot Nothing Then
                            Dim p() As String = value.Split(New Char() {"|"c}, 3)
                            currentSet.AddProperty(CInt(p(0)), p(1), Unescape(If(p.Length > 2, p(2), "")), PropertyKind.Stored)
                        End If
                    Case "Thumbnail"
                        If value.Trim() <> "" Then st.Thumbnail = Convert.FromBase64String(value.Trim())
                End Select
            Next
            ' Served properties: the thumbnail and the document sub type.
            Dim summary As PropertySet = st.Sets.Find(SummaryGuid)
            If summary IsNot Nothing AndAlso summary.FindById(17) Is Nothing Then summary.AddProperty(17, "Thumbnail", Nothing, PropertyKind.Thumbnail)
            Dim tracking As PropertySet = st.Sets.Find(DesignTrackingGuid)
            If tracking IsNot Nothing AndAlso tracking.FindById(31) Is Nothing Then tracking.AddProperty(31, "Document SubType", Nothing, PropertyKind.SubType)
            Dim info As New System.IO.FileInfo(fullPath)
            st.Stamp = info.LastWriteTimeUtc
            st.Length = info.Length
            Return st
        End Function

        ''' <summary>Makes doc the owner of the descriptors and property sets read into this state.</summary>
        Friend Sub Adopt(doc As Document)
            Sets.Owner = doc
            For Each fd As FileDescriptor In Refs
                fd.Owner = doc
            Next
            For Each o As OleData In Oles
                o.Descriptor.Owner = doc
            Next
        End Sub

        ''' <summary>
        ''' The relative path when that file exists, else the full path saved with it when that one
        ''' exists, else the relative path from a known folder where it exists; else (missing) the relative path.
        ''' </summary>
        Private Shared Function ResolveWritten(folder As String, relative As String, saved As String, knownFolders As IEnumerable(Of String)) As String
            Dim r As String = Resolve(folder, relative)
            If System.IO.File.Exists(r) Then Return r
            If Not String.IsNullOrEmpty(saved) AndAlso System.IO.File.Exists(Normalise(saved)) Then Return Normalise(saved)
            If knownFolders IsNot Nothing AndAlso Not relative.Trim().Replace("\"c, "/"c).StartsWith("/") Then
                For Each known As String In knownFolders
                    Dim candidate As String = Resolve(known, relative)
                    If System.IO.File.Exists(candidate) Then Return candidate
                Next
            End If
            Return r
        End Function

        Private Function FindOrAddRef(fullPath As String, owner As Document) As FileDescriptor
            For Each fd As FileDescriptor In Refs
                If fd.Path = fullPath Then Return fd
            Next
            Dim n As New FileDescriptor(owner, fullPath)
            Refs.Add(n)
            Return n
        End Function

        ''' <summary>
        ''' Writes this state to fullPath at the given saved version. References are written relative
        ''' to the file's folder; remap (may be Nothing) replaces referenced paths, as a save-copy-as
        ''' batch does for the files copied with it.
        ''' </summary>
        Friend Sub Write(fullPath As String, major As Integer, minor As Integer, remap As Dictionary(Of String, String))
            Dim info As New System.IO.FileInfo(fullPath)
            If info.Exists AndAlso info.IsReadOnly Then Throw New UnauthorizedAccessException("The file is read-only: " & fullPath)
            Dim folder As String = FolderOf(fullPath)
            Dim sb As New System.Text.StringBuilder
            sb.Append(Header).Append(vbLf)
            sb.Append("Type=").Append(KindName(Kind)).Append(vbLf)
            sb.Append("SubType=").Append(SubType).Append(vbLf)
            sb.Append("SavedVersion=").Append(major).Append(".").Append(minor).Append(vbLf)
            If Flags.Count > 0 Then sb.Append("Flags=").Append(String.Join(",", Flags)).Append(vbLf)
            If Sketches > 0 Then sb.Append("Sketches=").Append(Sketches).Append(vbLf)
            For Each fd As FileDescriptor In Refs
                Dim target As String = Mapped(fd.Path, remap)
                sb.Append("Reference=").Append(MakeRelative(folder, target)).Append("|").Append(target).Append(vbLf)
            Next
            For Each occ As OccurrenceData In Occs
                sb.Append("Occurrence=").Append(occ.Name).Append("|").Append(MakeRelative(folder, Mapped(occ.Descriptor.Path, remap))).Append("|").Append(If(occ.Suppressed, "True", "False")).Append(vbLf)
            Next
            For Each ole As OleData In Oles
                sb.Append("OLE=").Append(If(ole.Linked, "Link", "Embed")).Append("|").Append(MakeRelative(folder, ole.Descriptor.Path)).Append("|").Append(ole.Descriptor.Path).Append(vbLf)
            Next
            For Each ps As PropertySet In Sets.List
                sb.Append("PropertySet=").Append(ps.InternalName).Append("|").Append(ps.Name).Append(vbLf)
                For Each p As [Property] In ps.List
                    If p.Kind = PropertyKind.Stored Then
                        sb.Append("Property=").Append(p.PropId).Append("|").Append(p.Name).Append("|").Append(Escape(p.StoredText())).Append(vbLf)
                    End If
                Next
            Next
            If Thumbnail IsNot Nothing Then sb.Append("Thumbnail=").Append(Convert.ToBase64String(Thumbnail)).Append(vbLf)
            System.IO.File.WriteAllText(fullPath, sb.ToString(), New System.Text.UTF8Encoding(False))
            info.Refresh()
            Stamp = info.LastWriteTimeUtc
            Length = info.Length
        End Sub

        Private Shared Function Mapped(path As String, remap As Dictionary(Of String, String)) As String
            If remap IsNot Nothing AndAlso remap.ContainsKey(path) Then Return remap(path)
            Return path
        End Function

        Friend Shared Function KindFromName(name As String) As DocumentTypeEnum
            Select Case name.ToLowerInvariant()
                Case "part" : Return DocumentTypeEnum.kPartDocumentObject
                Case "assembly" : Return DocumentTypeEnum.kAssemblyDocumentObject
                Case "drawing" : Return DocumentTypeEnum.kDrawingDocumentObject
                Case "presentation" : Return DocumentTypeEnum.kPresentationDocumentObject
            End Select
            Return DocumentTypeEnum.kUnknownDocumentObject
        End Function

        Friend Shared Function KindName(kind As DocumentTypeEnum) As String
            Select Case kind
                Case DocumentTypeEnum.kPartDocumentObject : Return "Part"
                Case DocumentTypeEnum.kAssemblyDocumentObject : Return "Assembly"
                Case DocumentTypeEnum.kDrawingDocumentObject : Return "Drawing"
                Case DocumentTypeEnum.kPresentationDocumentObject : Return "Presentation"
            End Select
            Return "Unknown"
        End Function

        Private Shared Function Escape(s As String) As String
            Return s.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Private Shared Function Unescape(s As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    Select Case s(i + 1)
                        Case "n"c : sb.Append(vbLf)
                        Case "r"c : sb.Append(vbCr)
                        Case Else : sb.Append(s(i + 1))
                    End Select
                    i += 2
                Else
                    sb.Append(s(i))
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

    End Class

End Namespace
