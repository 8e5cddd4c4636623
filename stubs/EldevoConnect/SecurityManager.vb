' Stand-in for the licence server's check (EldevoConnect.SecurityManager), which the add-ins load
' by reflection from EldevoConnect.dll. This build holds no licence: CheckDate always answers
' False, so the tool runs in its Lite state. Nothing here changes that.
Public Class SecurityManager

    Public Property InventorVersion As String
    Public Property App As String
    Public Property AppPath As String
    Public Property CommonAppPath As String

    ''' <summary>
    ''' True only for a valid licence, which never exists here.
    ''' </summary>
    Public Function CheckDate() As Boolean
        Return False
    End Function

End Class
