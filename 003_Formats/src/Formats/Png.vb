' Reads and writes PNG images through GDI+. Encode converts the source to the pixel layout chosen
' in the shared EncoderOptionsHost, and that Format also becomes the ColorDepth encoder parameter.
' The result is saved through the PNG codec found by ImageHelpers.FindEncoder. The options page is
' bound to the same host in the constructor and again whenever the page is requested.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Formats
  Public Class Png
    Implements IFormat, IEncoder, IDecoder

    Public Function Decode(ByVal FileName As String) As Image Implements IDecoder.Decode
      Try
        ' Any load failure, such as a missing or unreadable file, returns Nothing instead of
        ' throwing.
        Return New Bitmap(FileName)
      Catch
        Return Nothing
      End Try
    End Function

    Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
      Get
        Return "png"
      End Get
    End Property

    Public ReadOnly Property Description() As String Implements IFormat.Description
      Get
        Return "Portable Network Graphic"
      End Get
    End Property

    Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
      Get
        Return "*.png"
      End Get
    End Property

    Public ReadOnly Property Name() As String Implements IFormat.Name
      Get
        Return "PNG"
      End Get
    End Property

    Public Function Encode(ByVal FileName As String, ByVal Image As Image) As Boolean Implements IEncoder.Encode
      Try
        Dim mImage As Image

        Dim ep As New EncoderParameters(1)
        ' A Format that matches none of the cases leaves mImage as Nothing, so the Save call
        ' throws and the Catch returns False.
        Select Case mPngEncoderOptions.Format
          Case Codecs.BitDepth.Bits8
            ' 8-bit output goes through ColorQuantizer, and its result is saved instead of the
            ' source.
            Dim quantizer As New Quantizers.ColorQuantizer(255, 8)
            mImage = quantizer.Quantize(Image)
          Case Codecs.BitDepth.Bits24
            mImage = New Bitmap(Image.Width, Image.Height, PixelFormat.Format24bppRgb)
            If Image.HorizontalResolution > 0 AndAlso Image.VerticalResolution > 0 Then CType(mImage, Bitmap).SetResolution(Image.HorizontalResolution, Image.VerticalResolution)
            Dim g As Graphics = Graphics.FromImage(mImage)
            ' SourceCopy writes source pixels over the new 24-bit surface instead of blending
            ' them. The target format has no alpha channel, so transparency is dropped.
            g.CompositingMode = CompositingMode.SourceCopy
            g.DrawImage(Image, New Rectangle(0, 0, Image.Width, Image.Height))
            g.Flush()
            g.Dispose()
          Case Codecs.BitDepth.Bits32
            ' 32-bit output saves the caller's image unchanged.
            mImage = Image
        End Select
        ep.Param(0) = New EncoderParameter(Encoder.ColorDepth, CLng(mPngEncoderOptions.Format))

        Dim codec As ImageCodecInfo = Codecs.ImageHelpers.FindEncoder("image/png")
        mImage.Save(FileName, codec, ep)
        ' Only images created here are disposed. In the 32-bit case mImage is the caller's image
        ' and must stay alive.
        If mImage IsNot Image Then mImage.Dispose()

        Return True
      Catch
        Return False
      End Try
    End Function

    Public ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
      Get
        Return mPngEncoderOptions
      End Get
    End Property

    Private mPngEncoderOptions As New Codecs.EncoderOptionsHost
    Private mPngEncoderOptionsPage As New PngEncoderOptionsPage()

    Public Sub New()
      mPngEncoderOptionsPage.Prepare(mPngEncoderOptions)
    End Sub

    Public ReadOnly Property EncoderOptionsPage() As UserControl Implements IEncoder.EncoderOptionsPage
      Get
        ' Binding again on every request keeps the page pointed at the current options object.
        mPngEncoderOptionsPage.Prepare(mPngEncoderOptions)
        Return mPngEncoderOptionsPage
      End Get
    End Property

    Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
      Get
        Return True
      End Get
    End Property

    Public ReadOnly Property SupportsAlphaTransparency() As Boolean Implements IFormat.SupportsAlphaTransparency
      Get
        Return True
      End Get
    End Property

    Public ReadOnly Property SupportsIndexTransparency() As Boolean Implements IFormat.SupportsIndexTransparency
      Get
        Return True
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
