' Stand-in for the licence-days query of EldevoUtilities.dll (EldevoUtilities.CLientLicense).
' There is no licence in this build, so no days remain.
Public Class CLientLicense

    Public Property App As String

    ''' <summary>
    ''' The text the caller shows in its licence link label.
    ''' </summary>
    Public Function RemainingDays() As String
        Return "Not licensed"
    End Function

End Class
