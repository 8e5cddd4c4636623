' Stand-in for the wait-window library (WaitWnd.WaitWndFun): a small borderless window with
' "Please wait..." that the program shows while its own thread does long work, then closes.
Public Class WaitWndFun
    Inherits Form

    Private ReadOnly lblMessage As New Label

    Public Sub New()
        Text = "Please wait"
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(220, 60)
        BackColor = SystemColors.Window
        lblMessage.Text = "Please wait..."
        lblMessage.Dock = DockStyle.Fill
        lblMessage.TextAlign = ContentAlignment.MiddleCenter
        lblMessage.BorderStyle = BorderStyle.FixedSingle
        Controls.Add(lblMessage)
    End Sub

    ''' <summary>
    ''' Shows the window and lets it appear and paint at once, since the caller keeps its
    ''' thread busy until Close.
    ''' </summary>
    Public Shadows Sub Show()
        MyBase.Show()
        Application.DoEvents()
        Refresh()
    End Sub

End Class
