' Reads and writes GIF files for the format, encoder and decoder interfaces. Decode loads a file
' through an in-memory copy and returns Nothing when GDI+ rejects the data. Encode reduces the
' image according to the options' quantization level. If transparency is on, it rewrites the
' palette so entries matching the transparent colour get alpha 0, then saves as GIF. The same
' options object goes to the options page on construction and each time the page is requested, so
' edits made in the page reach the next Encode.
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
        _OptionsPage.Prepare(_Options)
    End Sub

    Public Function Decode(ByVal Filename As String) As System.Drawing.Image Implements IDecoder.Decode
        Dim Nbm As Bitmap
        Dim fs As FileStream
        Try
            ' FileShare.Read lets other readers open the file while it is held here.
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
    Public Function Encode(ByVal FileName As String, ByVal Image As System.Drawing.Image) As Boolean Implements IEncoder.Encode
        Try
            ' Encode
            Dim idxMax As Integer
            Dim outputImage As Image
            Select Case _Options.Quantization
                Case QualityLevel.High
                    outputImage = Image
                    ' Saved as is; a 256-entry palette gives top index 255, while an image without
                    ' a palette gives -1, which the transparency check below skips.
                    idxMax = Image.Palette.Entries.Length - 1
                Case QualityLevel.Medium
                    Dim ditherer As New Quantizers.DitheringQuantizer()
                    outputImage = ditherer.Quantize(Image)
                    idxMax = 255
                Case QualityLevel.Low
                    Dim quantizer As New Quantizers.ColorQuantizer(_Options.ColorCount - 1, 8)
                    outputImage = quantizer.Quantize(Image)
                    ' Top index follows the colour count, so the default 256 gives 255.
                    idxMax = _Options.ColorCount - 1
            End Select
            ' Set the options; a picture saved as it is may have no palette (32-bit) to set them on
            If _Options.UseTransparency AndAlso idxMax >= 0 Then
                ' The palette is taken, edited and assigned back, since GDI+ applies palette
                ' changes only when the palette is set on the image again.
                outputImage.Palette = _GetStandardPaletteForAlpha(outputImage.Palette, idxMax, _Options.TransparentColor)
            End If
            ' Save
            outputImage.Save(FileName, ImageFormat.Gif)
            Return True
        Catch
            ' Any failure, from quantizing to saving, is reported as False rather than thrown.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Compares only red, green and blue, so the alpha of TransparentColor is ignored; entries 0
    ''' through MaxIdx become fully transparent on a match and fully opaque otherwise, and entries
    ''' past MaxIdx stay unchanged.
    ''' </summary>
    Private Function _GetStandardPaletteForAlpha(ByRef Palette As ColorPalette, ByVal MaxIdx As Integer, ByVal TransparentColor As Color) As ColorPalette
        Dim CurColor As Color

        For i As Integer = 0 To MaxIdx
            CurColor = Palette.Entries(i)
            If CurColor.R = TransparentColor.R And CurColor.G = TransparentColor.G And CurColor.B = TransparentColor.B Then
                Palette.Entries(i) = Color.FromArgb(0, CurColor.R, CurColor.G, CurColor.B)
            Else
                Palette.Entries(i) = Color.FromArgb(255, CurColor.R, CurColor.G, CurColor.B)
            End If
        Next
        Return Palette
    End Function

    ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            Return _Options
        End Get
    End Property

    ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            ' Re-prepared on each access so the page shows the current option values.
            _OptionsPage.Prepare(_Options)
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
