Imports Codecs
Imports System.IO
Imports Quantizers
Imports System.Drawing.Imaging
Namespace Formats
Public Class Gif
    Implements IEncoder
    Implements IDecoder
    Implements IFormat
    Private _Options As New EncoderOptionsData()
    Private _OptionsPage As New GifEncoderOptionsPage()
    Public Sub New()
        Dim encoderOptions As IEncoderOptions = _Options
        _OptionsPage.Prepare(encoderOptions)
        _Options = DirectCast(encoderOptions, EncoderOptionsData)
    End Sub

    Public Function Decode(ByVal Filename As String) As System.Drawing.Image Implements IDecoder.Decode
        Dim Nbm As Bitmap
        Dim fs As FileStream
        Try
            fs = New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The bitmap reads its stream for as long as it lives, so it gets a copy in memory.
            Dim ms As New MemoryStream()
            fs.CopyTo(ms)
            ms.Position = 0
            Nbm = New Bitmap(ms)
            fs.Close()
            fs.Dispose()
            Return Nbm
        Catch ex As ArgumentException
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
            If Nbm IsNot Nothing Then
                Nbm.Dispose()
            End If
        End Try
        Return Nothing
    End Function

    ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
        Get
            Return ".gif"
        End Get
    End Property

    ReadOnly Property Description() As String Implements IFormat.Description
        Get
            Return "GIF File Format"
        End Get
    End Property

    ReadOnly Property Extensions() As String Implements IFormat.Extensions
        Get
            Return "*.gif"
        End Get
    End Property

    ReadOnly Property Name() As String Implements IFormat.Name
        Get
            Return "GIF"
        End Get
    End Property
    Public Function Encode(ByVal FileName As String, ByVal Nbm As System.Drawing.Image) As Boolean Implements IEncoder.Encode
        Try
            ' Encode
            Dim idxMax As Integer
            Dim segImage As Image
            Select Case _Options.Quantization
                Case QualityLevel.High
                    segImage = Nbm
                    idxMax = Nbm.Palette.Entries.Length - 1
                Case QualityLevel.Medium
                    Dim dt As New Quantizers.DitheringQuantizer()
                    segImage = dt.Quantize(Nbm)
                    idxMax = 255
                Case QualityLevel.Low
                    Dim th As New Quantizers.ColorQuantizer(_Options.ColorCount - 1, 8)
                    segImage = th.Quantize(Nbm)
                    idxMax = _Options.ColorCount - 1
            End Select
            ' Set the options; a picture saved as it is may have no palette (32-bit) to set them on
            If _Options.UseTransparency AndAlso idxMax >= 0 Then
                segImage.Palette = _GetStandardPaletteForAlpha(segImage.Palette, idxMax, _Options.TransparentColor)
            End If
            ' Save
            segImage.Save(FileName, ImageFormat.Gif)
            Return True
        Catch
            Return False
        End Try
    End Function
    Private Function _GetStandardPaletteForAlpha(ByRef Nbm As ColorPalette, ByVal MaxIdx As Integer, ByVal TransparentColor As Color) As ColorPalette
        Dim CurColor As Color

        For i As Integer = 0 To MaxIdx
            CurColor = Nbm.Entries(i)
            If CurColor.R = TransparentColor.R And CurColor.G = TransparentColor.G And CurColor.B = TransparentColor.B Then
                Nbm.Entries(i) = Color.FromArgb(0, CurColor.R, CurColor.G, CurColor.B)
            Else
                Nbm.Entries(i) = Color.FromArgb(255, CurColor.R, CurColor.G, CurColor.B)
            End If
        Next
        Return Nbm
    End Function

    ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            Return _Options
        End Get
    End Property

    ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            Dim encoderOptions As IEncoderOptions = _Options
            _OptionsPage.Prepare(encoderOptions)
            _Options = DirectCast(encoderOptions, EncoderOptionsData)
            Return _OptionsPage
        End Get
    End Property

    ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsAlphaTransparency() As Boolean Implements IEncoder.SupportsAlphaTransparency
        Get
            Return False
        End Get
    End Property

    ReadOnly Property SupportsIndexTransparency() As Boolean Implements IEncoder.SupportsIndexTransparency
        Get
            Return True
        End Get
    End Property


    ReadOnly Property IsLayered() As Boolean Implements IFormat.IsLayered
        Get
            Return False
        End Get
    End Property

    ReadOnly Property IsVector() As Boolean Implements IFormat.IsVector
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
