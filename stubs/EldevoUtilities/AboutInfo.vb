' Stand-in for the about box of EldevoUtilities.dll. The caller sets the shared values
' (EldevoUtilities._App, _version, AssemblyFolder, CommonAppPath, EldeVoActivationExist) and calls
' EldevoUtilities.frmAbout(). The licence state shown is asked from the licence library named by
' EldeVoActivationExist in AssemblyFolder, the way the add-ins ask it; that stand-in always refuses.
Public Module AboutInfo

    Public _App As String
    Public _version As String
    Public AssemblyFolder As String
    Public CommonAppPath As String
    Public EldeVoActivationExist As String

    ''' <summary>
    ''' Shows the about box as a modal dialog.
    ''' </summary>
    Public Sub frmAbout()
        Using frm As New AboutBox(_App, _version, LicenceState())
            frm.ShowDialog()
        End Using
    End Sub

    Private Function LicenceState() As String
        Dim dllPath As String = Nothing
        If Not String.IsNullOrEmpty(EldeVoActivationExist) Then
            dllPath = If(String.IsNullOrEmpty(AssemblyFolder), EldeVoActivationExist, IO.Path.Combine(AssemblyFolder, EldeVoActivationExist))
        End If
        If dllPath Is Nothing OrElse Not IO.File.Exists(dllPath) Then Return "Not licensed (licence module not found)"
        Try
            Dim security As Object = Reflection.Assembly.Load(IO.File.ReadAllBytes(dllPath)).CreateInstance("EldevoConnect.SecurityManager")
            Dim t As Type = security.GetType()
            t.GetProperty("App").SetValue(security, _App)
            t.GetProperty("InventorVersion").SetValue(security, _version)
            t.GetProperty("AppPath").SetValue(security, AssemblyFolder)
            t.GetProperty("CommonAppPath").SetValue(security, CommonAppPath)
            If CBool(t.GetMethod("CheckDate").Invoke(security, Nothing)) Then Return "Licensed"
        Catch ex As Exception
            Return "Not licensed (" & ex.Message & ")"
        End Try
        Return "Not licensed"
    End Function

End Module
