' Reads and writes images through GDI+, using compression and color-depth settings from a
' TifEncoderOptions instance. The constructor binds the options page to that instance and the
' EncoderOptionsPage getter binds it again, so the settings chosen on the page are the ones Encode
' reads. Decoding and encoding both swallow exceptions and return Nothing or False.
Imports System.Drawing.Imaging

Namespace Formats
  Public Class Tif
    Implements IFormat, IEncoder, IDecoder

    Private mTifEncoderOptions As New Codecs.TifEncoderOptions
    Private mTifEncoderOptionsPage As New TifEncoderOptionsPage()

    Public Sub New()
      mTifEncoderOptionsPage.Prepare(mTifEncoderOptions)
    End Sub

    Public Function Decode(ByVal FileName As String) As Image Implements IDecoder.Decode
      Try
        ' Any exception while loading, such as a missing file or unsupported data, yields Nothing.
        Return New Bitmap(FileName)
      Catch
        Return Nothing
      End Try
    End Function

    Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Description() As String Implements IFormat.Description
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Name() As String Implements IFormat.Name
      Get
        Return ""
      End Get
    End Property

    Public Function Encode(ByVal FileName As String, ByVal Image As Image) As Boolean Implements IEncoder.Encode
      Try
        ' Both settings are passed as Long because EncoderParameter takes numeric values. The
        ' encoder receives the enum values themselves.
        Dim ep As New EncoderParameters(2)
        ep.Param(0) = New EncoderParameter(Encoder.Compression, CLng(mTifEncoderOptions.Compression))
        ep.Param(1) = New EncoderParameter(Encoder.ColorDepth, CLng(mTifEncoderOptions.BitDepth))

        Dim codec As ImageCodecInfo = Codecs.ImageHelpers.FindEncoder("")
        ' Any exception from Save, including a rejected parameter value, is caught below and
        ' becomes False.
        Image.Save(FileName, codec, ep)

        Return True
      Catch
        Return False
      End Try
    End Function

    Public ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
      Get
        Return mTifEncoderOptions
      End Get
    End Property

    Public ReadOnly Property EncoderOptionsPage() As UserControl Implements IEncoder.EncoderOptionsPage
      Get
        ' Prepare runs on every request, so the page reflects the shared options object before it
        ' is shown.
        mTifEncoderOptionsPage.Prepare(mTifEncoderOptions)
        Return mTifEncoderOptionsPage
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
