' CAD host stand-in (namespace Inventor): path handling shared by the stand-in classes.
' Every path the stand-in receives is normalised ("\" to "/", full path, no trailing separator) and
' handed back in that form, so the program's string comparisons of paths agree under Mono.
Namespace Inventor

    Friend Module StandInPaths

        Friend Function Normalise(path As String) As String
            If String.IsNullOrEmpty(path) Then Return path
            Dim s As String = path.Replace("\"c, "/"c)
            s = System.IO.Path.GetFullPath(s).Replace("\"c, "/"c)
            While s.Contains("//")
                s = s.Replace("//", "/")
            End While
            If s.Length > 1 AndAlso s.EndsWith("/") AndAlso Not s.EndsWith(":/") Then s = s.TrimEnd("/"c)
            Return s
        End Function

        ''' <summary>Resolves a path written in a stand-in file (relative to baseFolder, or absolute).</summary>
        Friend Function Resolve(baseFolder As String, written As String) As String
            Dim s As String = written.Trim().Replace("\"c, "/"c)
            If s.StartsWith("/") OrElse (s.Length > 1 AndAlso s(1) = ":"c) Then Return Normalise(s)
            Return Normalise(baseFolder & "/" & s)
        End Function

        ''' <summary>Path of target relative to baseFolder with "/" separators; absolute when they share only the root.</summary>
        Friend Function MakeRelative(baseFolder As String, target As String) As String
            Dim b() As String = Normalise(baseFolder).Split("/"c)
            Dim t() As String = Normalise(target).Split("/"c)
            Dim common As Integer = 0
            While common < b.Length AndAlso common < t.Length - 1 AndAlso b(common) = t(common)
                common += 1
            End While
            If common <= 1 Then Return Normalise(target)
            Dim parts As New List(Of String)
            For i As Integer = common To b.Length - 1
                If b(i) <> "" Then parts.Add("..")
            Next
            For i As Integer = common To t.Length - 1
                parts.Add(t(i))
            Next
            Return String.Join("/", parts)
        End Function

        Friend Function FolderOf(fullPath As String) As String
            Dim i As Integer = fullPath.LastIndexOf("/"c)
            If i <= 0 Then Return "/"
            Return fullPath.Substring(0, i)
        End Function

        Friend Function SamePath(a As String, b As String) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return False
            Return String.Equals(Normalise(a), Normalise(b), StringComparison.Ordinal)
        End Function

    End Module

End Namespace
