Namespace Inventor
    Public Class ApprenticeServerComponent
    End Class
End Namespace
