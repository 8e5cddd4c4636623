' Holds shared state for an Inventor add-in: the application object, which stays Nothing until
' assigned, and one client ID in bare and braced forms. It also wraps a raw window handle for
' WinForms owner parameters and converts images to Inventor's IPictureDisp through a private
' AxHost subclass.
Imports Inventor
Imports System.Drawing

Public Module Globals

    ' Global variables
    Public g_inventorApplication As Inventor.Application
    Public Const g_simpleAddInClientID As String = "b46b8f81-e1e2-468d-aedc-05454f1eb6eb"
    Public Const g_addInClientID As String = "{b46b8f81-e1e2-468d-aedc-05454f1eb6eb}"

    ''' <summary>
    ''' Lets a raw window handle be passed wherever WinForms expects an IWin32Window owner, such as
    ''' a dialog's ShowDialog call.
    ''' </summary>
    Public Class WindowWrapper
        Implements System.Windows.Forms.IWin32Window
        Private _hwnd As IntPtr

        Public Sub New(ByVal handle As IntPtr)
            _hwnd = handle
        End Sub

        Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return _hwnd
            End Get
        End Property
    End Class

    Public NotInheritable Class PictureDispConverter

        ''' <summary>
        ''' The private constructor and NotInheritable leave only the shared conversion method
        ''' usable.
        ''' </summary>
        Private Sub New()
        End Sub

        ' /// Converts Image to IPictureDisp.
        ' ///
        ' /// The image to convert.
        ' /// The converted Image.
        Public Shared Function ToIPictureDisp(ByVal image As Image) As Inventor.IPictureDisp
            ' CType must find Inventor's IPictureDisp on the returned COM object, or the cast
            ' throws.
            Return CType(AxHostWrapper.GetIPictureDispFromPicture(image), Inventor.IPictureDisp)
        End Function

        ' /// Wraps Windows.AxHost to access the GetIPictureDispFromPicture method.
        Private Class AxHostWrapper
            Inherits System.Windows.Forms.AxHost
            ''' <summary>
            ''' This constructor is private and never called here; the class exists only to reach
            ''' AxHost's protected shared method.
            ''' </summary>
            Private Sub New()
                MyBase.New("")
            End Sub


            Public Shared Function GetIPictureDispFromPicture(ByVal image As Image) As Object
                ' GetIPictureDispFromPicture is Protected in AxHost, so only a subclass can call
                ' it; this public shared method exposes it to the enclosing converter.
                Return System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image)
            End Function
        End Class
    End Class

End Module
