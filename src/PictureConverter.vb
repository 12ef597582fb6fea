Imports System.Drawing

''' <summary>
''' Hands an image to Office as a stdole.IPictureDisp. AxHost.GetIPictureDispFromPicture needs COM,
''' which Mono lacks, so the picture is this class itself, over the image.
''' </summary>
Friend NotInheritable Class PictureConverter
    Implements stdole.IPictureDisp

    Private Const PICTYPE_BITMAP As Short = 1
    Private ReadOnly image As Image

    Private Sub New(ByVal image As Image)
        Me.image = image
    End Sub

    Public Shared Function ImageToPictureDisp(ByVal image As Image) As stdole.IPictureDisp
        Return New PictureConverter(image)
    End Function

    ''' <summary>In HIMETRIC, hundredths of a millimetre, at 96 pixels to the inch.</summary>
    Public ReadOnly Property Width As Integer Implements stdole.IPictureDisp.Width
        Get
            Return image.Width * 2540 \ 96
        End Get
    End Property

    Public ReadOnly Property Height As Integer Implements stdole.IPictureDisp.Height
        Get
            Return image.Height * 2540 \ 96
        End Get
    End Property

    Public ReadOnly Property Type As Short Implements stdole.IPictureDisp.Type
        Get
            Return PICTYPE_BITMAP
        End Get
    End Property

    Public Property hPal As Integer Implements stdole.IPictureDisp.hPal

    ''' <summary>There are no GDI handles or device contexts here.</summary>
    Public ReadOnly Property Handle As Integer Implements stdole.IPictureDisp.Handle
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Public Sub Render(ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal cxSrc As Integer, ByVal cySrc As Integer, ByVal prcWBounds As IntPtr) Implements stdole.IPictureDisp.Render
        Throw New NotSupportedException()
    End Sub

End Class
