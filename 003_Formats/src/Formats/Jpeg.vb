' Provides JPEG as a format: it decodes through the shared image loader and encodes with the GDI+
' JPEG encoder at a quality setting. One JpegEncoderOptions instance serves both Encode and the
' options page, so a quality chosen on the page is the one the next Encode uses. The capability
' properties return fixed values.
Imports System.Drawing.Imaging
Imports Formats
Imports Codecs

Namespace Formats
Public Class Jpeg
    Implements IFormat, IEncoder, IDecoder

    Public Sub New()
        ' Field initializers run before this body, so the page and the options both exist when
        ' they are bound here.
        _EncoderOptionsPage.Prepare(_EncoderOptions)
    End Sub

    Public Function Decode(ByVal Filename As String) As System.Drawing.Image Implements IDecoder.Decode
        Return ImageHelpers.LoadImage(Filename)
    End Function

    Public ReadOnly Property DefaultExtension() As String Implements Formats.Core.IFormat.DefaultExtension
        Get
            Return ".jpg"
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements Formats.Core.IFormat.Description
        Get
            Return "JPEG Encoder/Decoder"
        End Get
    End Property

    Public ReadOnly Property Extensions() As String Implements Formats.Core.IFormat.Extensions
        Get
            Return "*.jpg;*.jpeg;*.jpe"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements Formats.Core.IFormat.Name
        Get
            Return "Jpeg"
        End Get
    End Property

    ''' <summary>
    ''' Quality is read from the shared options at call time and passed as the only encoder
    ''' parameter. Any exception while building the parameters or saving is caught and returned as
    ''' False.
    ''' </summary>
    Public Function Encode(ByVal Filename As String, ByVal Image As System.Drawing.Image) As Boolean Implements Formats.Core.IEncoder.Encode

        Try
            Dim eParams As New EncoderParameters(1)
            eParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, _EncoderOptions.Quality)
            Dim jpegEncoder As ImageCodecInfo = ImageHelpers.FindEncoder("image/jpeg")
            Image.Save(Filename, jpegEncoder, eParams)
            Return True
        Catch
            Return False
        End Try
    End Function
    Dim _EncoderOptions As New JpegEncoderOptions
    Public ReadOnly Property EncoderOptions() As Formats.Core.IEncoderOptions Implements Formats.Core.IEncoder.EncoderOptions
        Get
            Return _EncoderOptions
        End Get
    End Property
    Dim _EncoderOptionsPage As New JpegEncoderOptionsPage()
    Public ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements Formats.Core.IEncoder.EncoderOptionsPage
        Get
            ' Prepare runs again on every access with the current options, then the same page
            ' instance is returned.
            _EncoderOptionsPage.Prepare(_EncoderOptions)
            Return _EncoderOptionsPage
        End Get
    End Property

    ''' <summary>
    ''' True because a quality page exists. The flags that follow report no alpha or index
    ''' transparency and no layer or vector support.
    ''' </summary>
    Public ReadOnly Property HasOptions() As Boolean Implements Formats.Core.IEncoder.HasOptions
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsAlphaTransparency() As Boolean Implements Formats.Core.IEncoder.SupportsAlphaTransparency
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsIndexTransparency() As Boolean Implements Formats.Core.IEncoder.SupportsIndexTransparency
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsLayered() As Boolean Implements Formats.Core.IEncoder.IsLayered
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsVector() As Boolean Implements Formats.Core.IEncoder.IsVector
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
