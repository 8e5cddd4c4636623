Public Module Globals

    ' Global variables
    Public g_inventorApplication As Inventor.Application

    ''' <summary>
    ''' The add-in's client id: the Guid attribute of StandardAddInServer, in braces.
    ''' </summary>
    Public Function AddInClientID() As String
        Dim guidAttribute As System.Runtime.InteropServices.GuidAttribute = GetType(StandardAddInServer).GetCustomAttributes(GetType(System.Runtime.InteropServices.GuidAttribute), False)(0)
        Return "{" & guidAttribute.Value & "}"
    End Function

    Public NotInheritable Class PictureDispConverter

        ''' <summary>
        ''' The class has only shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Converts an icon to the IPictureDisp the button definitions take.
        ''' </summary>
        Public Shared Function ToIPictureDisp(ByVal icon As Icon) As stdole.IPictureDisp
            Return CType(AxHostWrapper.GetIPictureDispFromPicture(icon.ToBitmap()), stdole.IPictureDisp)
        End Function

        ' Wraps Windows.AxHost to access the protected GetIPictureDispFromPicture method.
        Private Class AxHostWrapper
            Inherits System.Windows.Forms.AxHost

            Private Sub New()
                MyBase.New("")
            End Sub

            Public Shared Function GetIPictureDispFromPicture(ByVal image As Image) As Object
                Return System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image)
            End Function
        End Class
    End Class

End Module
