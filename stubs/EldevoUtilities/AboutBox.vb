' Stand-in for the about window of EldevoUtilities.dll: product, host version and licence state.
Friend Class AboutBox
    Inherits Form

    Public Sub New(appName As String, hostVersion As String, licence As String)
        Text = "About " & appName
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 140)

        Dim lblInfo As New Label With {
            .Text = appName & vbCrLf & hostVersion & vbCrLf & vbCrLf & "Licence: " & licence,
            .Location = New Point(12, 12),
            .Size = New Size(336, 80)
        }
        Dim btnOK As New Button With {
            .Text = "OK",
            .DialogResult = DialogResult.OK,
            .Location = New Point(273, 104),
            .Size = New Size(75, 25)
        }
        Controls.Add(lblInfo)
        Controls.Add(btnOK)
        AcceptButton = btnOK
        CancelButton = btnOK
    End Sub

End Class
