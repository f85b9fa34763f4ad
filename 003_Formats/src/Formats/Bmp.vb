' Reads and writes BMP images. Decoding is handed to ImageHelpers.LoadImage. Encoding reads the
' bit depth from a BmpEncoderOptions instance, and the constructor passes that same instance to
' the options page, so choices made on the page reach Encode. Any exception during encoding
' becomes a False result.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging


Namespace Formats
  Public Class Bmp
    Implements IFormat, IEncoder, IDecoder

    Public Function Decode(ByVal FileName As String) As Image Implements IDecoder.Decode
      Return Codecs.ImageHelpers.LoadImage(FileName)
    End Function

    Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
      Get
        Return "bmp"
      End Get
    End Property

    Public ReadOnly Property Description() As String Implements IFormat.Description
      Get
        Return "Bitmap image"
      End Get
    End Property

    Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
      Get
        Return "*.bmp;*.dib;*.rle"
      End Get
    End Property

    Public ReadOnly Property Name() As String Implements IFormat.Name
      Get
        Return "BMP"
      End Get
    End Property

    Public Function Encode(ByVal FileName As String, ByVal Image As Image) As Boolean Implements IEncoder.Encode
      Try
        ' For 8-bit output the image is first encoded as GIF in memory, which GDI+ writes with an
        ' 8-bit palette. The reloaded palette bitmap is then saved as BMP, so the file keeps that
        ' indexed form.
        If _EncoderOptions.BitDepth = BmpEncoderOptions.BmpBitDepth.Bits8 Then
          Using ms As New MemoryStream()

            Image.Save(ms, ImageFormat.Gif)
            ' The Bitmap reads from ms, and GDI+ needs that stream to stay open while the bitmap
            ' is in use, so bm is disposed inside the stream's Using block.
            Using bm As New Bitmap(ms)

              bm.Save(FileName, ImageFormat.Bmp)
            End Using
          End Using
        Else
          Image.Save(FileName, ImageFormat.Bmp)
        End If
        Return True
      Catch
        Return False
      End Try
    End Function

    Public ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
      Get
        Return _EncoderOptions
      End Get
    End Property
    Public ReadOnly Property EncoderOptionsPage() As UserControl Implements IEncoder.EncoderOptionsPage
      Get
        Return _EncoderOptionsPage
      End Get
    End Property

    Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
      Get
        Return True
      End Get
    End Property

    Private _EncoderOptions As New BmpEncoderOptions
    Private _EncoderOptionsPage As New BmpEncoderOptionsPage()

    Public Sub New()
      ' Field initializers have already run at this point, so the page is bound to the same
      ' options object that Encode reads.
      _EncoderOptionsPage.Prepare(_EncoderOptions)
    End Sub

    Public ReadOnly Property SupportsAlphaTransparency() As Boolean Implements IFormat.SupportsAlphaTransparency
      Get
        Return False
      End Get
    End Property

    Public ReadOnly Property SupportsIndexTransparency() As Boolean Implements IFormat.SupportsIndexTransparency
      Get
        Return False
      End Get
    End Property

    Public ReadOnly Property IsLayered() As Boolean Implements IFormat.IsLayered
      Get
        Return False
      End Get
    End Property

    Public ReadOnly Property IsVector() As Boolean Implements IFormat.IsVector
      Get
        Return False
      End Get
    End Property

  End Class
End Namespace
