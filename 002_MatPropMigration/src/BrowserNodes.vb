''' <summary>
''' Renames the browser nodes (occurrences) of the active assembly after the files they reference:
''' the file name without extension plus ":n", numbered per file in browser order as the host does.
''' Nothing is saved; the add-in (003) creates this class and calls RenameBrowserNodes(app).
''' </summary>
Public Class BrowserNodes

    Public Sub RenameBrowserNodes(ByVal IV As Inventor.Application)
        Dim oADoc As Inventor.AssemblyDocument = IV.ActiveEditDocument
        Dim NodeCount As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For Each oOcc As Inventor.ComponentOccurrence In oADoc.ComponentDefinition.Occurrences
            Dim strNodeName As String = System.IO.Path.GetFileNameWithoutExtension(oOcc.ReferencedFileDescriptor.FullFileName)
            If NodeCount.ContainsKey(strNodeName) Then
                NodeCount(strNodeName) += 1
            Else
                NodeCount(strNodeName) = 1
            End If
            ' The host refuses a name that another occurrence already has; that node keeps its name.
            Try
                oOcc.Name = strNodeName & ":" & NodeCount(strNodeName)
            Catch ex As Exception
            End Try
        Next
    End Sub

End Class
