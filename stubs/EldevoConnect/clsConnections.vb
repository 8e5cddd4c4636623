' Stand-in for the licence activation of EldevoConnect.dll (EldevoConnect.clsConnections), which the
' add-ins' About button loads by reflection. Activation is refused: StartActivation only says the
' tool is not activated.
Public Class clsConnections

    Public Property Version As String
    Public Property App As String
    Public Property Assypath As String
    Public Property CommonAppPath As String

    Public Sub StartActivation()
        Dim product As String = If(String.IsNullOrEmpty(App), "This tool", App)
        MessageBox.Show(product & " is not activated." & vbCrLf &
                        If(String.IsNullOrEmpty(Version), "", Version & vbCrLf) &
                        "No licence is available; the Lite version stays in use.",
                        "Licence activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
