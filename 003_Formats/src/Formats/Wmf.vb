' Describes the Windows Metafile format through IFormat, IEncoder and IDecoder. Decoding loads the
' metafile, copies it into a new Bitmap and disposes the original, so the caller gets a raster
' image that no longer holds the file open. Any failure yields Nothing. Encoding looks up an
' encoder by MIME type through ImageHelpers and turns any exception into False. There is no
' options object or page, and the format is flagged as vector but not layered.
Namespace Formats
Public Class Wmf
    Implements IFormat, IEncoder, IDecoder

    Public Function Decode(ByVal Filename As String) As System.Drawing.Image Implements IDecoder.Decode
        Try
            ' FromFile locks the file until the image is disposed, and the Using block releases
            ' that lock once the Bitmap copy exists. The returned Bitmap belongs to the caller.
            Using metafile As Image = Image.FromFile(Filename)
                Return New Bitmap(metafile)
            End Using
        Catch
            ' Missing, corrupt or unsupported files all end here, so callers must check for
            ' Nothing.
            Return Nothing
        End Try
    End Function

    Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
        Get
            Return "wmf"
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IFormat.Description
        Get
            Return "Windows MetaFile"
        End Get
    End Property

    Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
        Get
            Return "*.wmf"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IFormat.Name
        Get
            Return "WMF"
        End Get
    End Property

    Public Function Encode(ByVal Filename As String, ByVal Image As System.Drawing.Image) As Boolean Implements IEncoder.Encode
        Try
            ' GDI+ has no WMF encoder: FindEncoder returns Nothing, so Save throws and Encode returns False.
            Image.Save(Filename, Codecs.ImageHelpers.FindEncoder("image/x-wmf"), Nothing)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public ReadOnly Property EncoderOptions() As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            ' Nothing matches HasOptions returning False, so callers should test HasOptions first.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsAlphaTransparency() As Boolean Implements IEncoder.SupportsAlphaTransparency
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsIndexTransparency() As Boolean Implements IEncoder.SupportsIndexTransparency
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
            ' True marks the format as vector even though Decode returns a rasterised Bitmap copy.
            Return True
        End Get
    End Property
End Class
End Namespace
