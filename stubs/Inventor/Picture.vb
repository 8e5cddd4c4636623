' Stand-in for the CAD host API's picture types: Inventor.IPictureDisp and the thumbnail picture
' a document hands out. The thumbnail keeps the image bytes (PNG) and writes them through
' IPicture.SaveAsFile, which the oleaut32 stand-in (OleSavePictureFile) calls from native code.
' There is no GDI metafile on this platform, so Handle is 0.
Namespace Inventor

    Public Interface IPictureDisp
        ReadOnly Property Handle As Integer
    End Interface

    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
    Public Class ThumbnailPicture
        Implements IPictureDisp, stdole.IPictureDisp, stdole.IPicture

        Private Const HimetricPerInch As Double = 2540
        Private ReadOnly _bytes As Byte()
        Private _keepOriginalFormat As Boolean

        Public Sub New(imageBytes As Byte())
            If imageBytes Is Nothing Then Throw New System.ArgumentNullException(NameOf(imageBytes))
            _bytes = imageBytes
        End Sub

        ''' <summary>
        ''' Always 0 here, whereas an OLE picture returns its GDI handle (an HBITMAP for a bitmap).
        ''' </summary>
        Public ReadOnly Property Handle As Integer Implements IPictureDisp.Handle, stdole.IPictureDisp.Handle, stdole.IPicture.Handle
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Writes the image bytes to the native IStream given by pointer.
        ''' </summary>
        Public Sub SaveAsFile(pstm As System.IntPtr, fSaveMemCopy As Boolean, ByRef pcbSize As Integer) Implements stdole.IPicture.SaveAsFile
            ' The fSaveMemCopy flag is ignored, and the stored bytes are written as they are,
            ' whereas an OLE bitmap picture writes BMP data.
            If pstm = System.IntPtr.Zero Then Throw New System.ArgumentNullException(NameOf(pstm))
            Dim stream = CType(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(pstm), System.Runtime.InteropServices.ComTypes.IStream)
            Try
                stream.Write(_bytes, _bytes.Length, System.IntPtr.Zero)
            Finally
                System.Runtime.InteropServices.Marshal.ReleaseComObject(stream)
            End Try
            pcbSize = _bytes.Length
        End Sub

        Public ReadOnly Property Type As Short Implements stdole.IPictureDisp.Type, stdole.IPicture.Type
            Get
                Return 1 ' PICTYPE_BITMAP: a raster image
            End Get
        End Property

        Public ReadOnly Property Width As Integer Implements stdole.IPictureDisp.Width, stdole.IPicture.Width
            Get
                Using img = LoadImage()
                    Return CInt(img.Width / img.HorizontalResolution * HimetricPerInch)
                End Using
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements stdole.IPictureDisp.Height, stdole.IPicture.Height
            Get
                Using img = LoadImage()
                    Return CInt(img.Height / img.VerticalResolution * HimetricPerInch)
                End Using
            End Get
        End Property

        Private Function LoadImage() As System.Drawing.Image
            Return System.Drawing.Image.FromStream(New System.IO.MemoryStream(_bytes))
        End Function

        Public Property hPal As Integer Implements stdole.IPictureDisp.hPal, stdole.IPicture.hPal
            Get
                Return 0
            End Get
            Set(value As Integer)
                Throw New System.NotSupportedException("No GDI palette on this platform.")
            End Set
        End Property

        Public ReadOnly Property CurDC As Integer Implements stdole.IPicture.CurDC
            Get
                Return 0
            End Get
        End Property

        Public Property KeepOriginalFormat As Boolean Implements stdole.IPicture.KeepOriginalFormat
            Get
                Return _keepOriginalFormat
            End Get
            Set(value As Boolean)
                _keepOriginalFormat = value
            End Set
        End Property

        Public ReadOnly Property Attributes As Integer Implements stdole.IPicture.Attributes
            Get
                Return 0
            End Get
        End Property

        Public Sub Render(hdc As Integer, x As Integer, y As Integer, cx As Integer, cy As Integer, xSrc As Integer, ySrc As Integer, cxSrc As Integer, cySrc As Integer, prcWBounds As System.IntPtr) Implements stdole.IPictureDisp.Render, stdole.IPicture.Render
            ' Throws here, whereas an OLE picture draws itself onto the given device context.
            Throw New System.NotSupportedException("No GDI device context on this platform.")
        End Sub

        Public Sub SelectPicture(hdcIn As Integer, ByRef phdcOut As Integer, ByRef phbmpOut As Integer) Implements stdole.IPicture.SelectPicture
            Throw New System.NotSupportedException("No GDI device context on this platform.")
        End Sub

        Public Sub SetHdc(hdc As Integer) Implements stdole.IPicture.SetHdc
            Throw New System.NotSupportedException("No GDI device context on this platform.")
        End Sub

        ''' <summary>
        ''' Empty here; on an OLE picture this call notifies its listeners that the picture changed.
        ''' </summary>
        Public Sub PictureChanged() Implements stdole.IPicture.PictureChanged
        End Sub

    End Class

End Namespace
