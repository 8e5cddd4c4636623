' Stand-in for the vault numbering-scheme server (EldevoVault.VaultManager.Helpers), which the
' add-ins ask for scheme names and new numbers. Schemes and their counters live in a local text
' file: %LocalAppData%\EldevoVault\schemes.txt, or the file named by the environment variable
' ELDEVOVAULT_FILE. One scheme a line: name<TAB>pattern<TAB>last number handed out; lines starting
' with ' are comments. In a pattern the first run of # is the number, zero-padded to the run's
' length, and * is replaced by the scheme argument. A missing file is created with one scheme,
' "Default" (######).
Namespace VaultManager

    Public NotInheritable Class Helpers

        Public Const FileVariable As String = "ELDEVOVAULT_FILE"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True: the numbering server speaks the newer (2024 and later) API. Throws when the
        ''' scheme store cannot be reached.
        ''' </summary>
        Public Shared Function VaultVersion() As Boolean
            UseStore(Function(lines) False)
            Return True
        End Function

        ''' <summary>
        ''' The scheme names, in file order, separated by ";".
        ''' </summary>
        Public Shared Function NumberingSchemes() As String
            Dim names As New List(Of String)
            UseStore(Function(lines)
                         For Each line In lines
                             Dim fields = SplitScheme(line)
                             If fields IsNot Nothing Then names.Add(fields(0))
                         Next
                         Return False
                     End Function)
            Return String.Join(";", names)
        End Function

        ''' <summary>
        ''' Hands out the next Count numbers of the scheme, separated by ";", and keeps the last
        ''' one in the file. Example: pattern "PRT-*-####", last 41, Count 2, argument "AA" gives
        ''' "PRT-AA-0042;PRT-AA-0043".
        ''' </summary>
        Public Shared Function NumberGenerator(Scheme As String, Count As Integer, SchemeArg As String) As String
            If Count < 1 Then Throw New ArgumentOutOfRangeException(NameOf(Count), "At least one number must be asked for.")
            Dim numbers As New List(Of String)
            UseStore(Function(lines)
                         For i As Integer = 0 To lines.Count - 1
                             Dim fields = SplitScheme(lines(i))
                             If fields Is Nothing OrElse Not String.Equals(fields(0), Scheme, StringComparison.OrdinalIgnoreCase) Then Continue For
                             Dim pattern As String = fields(1)
                             Dim start As Integer = pattern.IndexOf("#"c)
                             If start < 0 Then Throw New FormatException("Numbering scheme " & fields(0) & " has no number field (#).")
                             Dim width As Integer = 0
                             While start + width < pattern.Length AndAlso pattern(start + width) = "#"c
                                 width += 1
                             End While
                             Dim last As Long
                             If Not Long.TryParse(fields(2), last) Then Throw New FormatException("Numbering scheme " & fields(0) & " has no valid last number: " & fields(2))
                             Dim before As String = pattern.Substring(0, start).Replace("*", SchemeArg)
                             Dim after As String = pattern.Substring(start + width).Replace("*", SchemeArg)
                             For n As Integer = 1 To Count
                                 numbers.Add(before & (last + n).ToString().PadLeft(width, "0"c) & after)
                             Next
                             lines(i) = fields(0) & vbTab & pattern & vbTab & (last + Count).ToString()
                             Return True
                         Next
                         Throw New ArgumentException("Unknown numbering scheme: " & Scheme, NameOf(Scheme))
                     End Function)
            Return String.Join(";", numbers)
        End Function

        ''' <summary>
        ''' Name, pattern and last number of a scheme line; Nothing for comments and blank lines.
        ''' </summary>
        Private Shared Function SplitScheme(line As String) As String()
            If String.IsNullOrWhiteSpace(line) OrElse line.TrimStart().StartsWith("'") Then Return Nothing
            Dim fields = line.Split(ControlChars.Tab)
            If fields.Length < 3 Then Throw New FormatException("Bad numbering scheme line: " & line)
            Return New String() {fields(0).Trim(), fields(1), fields(2).Trim()}
        End Function

        Private Shared Function StorePath() As String
            Dim fromEnvironment As String = Environment.GetEnvironmentVariable(FileVariable)
            If Not String.IsNullOrEmpty(fromEnvironment) Then Return fromEnvironment
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "EldevoVault", "schemes.txt")
        End Function

        ''' <summary>
        ''' Opens and locks the store for this process alone (waiting a little while another
        ''' has it), hands its lines to work and writes them back when work returns True.
        ''' </summary>
        Private Shared Sub UseStore(work As Func(Of List(Of String), Boolean))
            Dim storeFile As String = StorePath()
            Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(storeFile))
            If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            Dim attempt As Integer = 0
            Do
                Dim stream As IO.FileStream = Nothing
                Try
                    stream = New IO.FileStream(storeFile, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    ' The lock also holds between processes where the share mode does not.
                    stream.Lock(0, 1)
                Catch ex As IO.IOException When attempt < 50
                    If stream IsNot Nothing Then stream.Dispose()
                    attempt += 1
                    Threading.Thread.Sleep(100)
                    Continue Do
                End Try
                Using stream
                    Dim lines As New List(Of String)
                    Dim reader As New IO.StreamReader(stream, Text.Encoding.UTF8)
                    Dim line As String = reader.ReadLine()
                    While line IsNot Nothing
                        lines.Add(line)
                        line = reader.ReadLine()
                    End While
                    Dim changed As Boolean = False
                    If stream.Length = 0 Then
                        lines.Add("' Numbering schemes: name<TAB>pattern<TAB>last number handed out. In a pattern the first run of # is the number, * the scheme argument.")
                        lines.Add("Default" & vbTab & "######" & vbTab & "0")
                        changed = True
                    End If
                    If work(lines) Then changed = True
                    If changed Then
                        stream.SetLength(0)
                        Dim writer As New IO.StreamWriter(stream, New Text.UTF8Encoding(False))
                        For Each l In lines
                            writer.WriteLine(l)
                        Next
                        writer.Flush()
                    End If
                End Using
                Exit Do
            Loop
        End Sub

    End Class

End Namespace
