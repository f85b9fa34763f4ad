' Adapts four raster formats to the program's shared format interfaces by handing all pixel work
' to the DevIL library. Each class passes the file path straight to DevIL.DevIL.LoadBitmap to
' decode. Pcx, Sgi and Tga also pass the path and image to DevIL.DevIL.SaveBitmap to encode, while
' Psd only decodes. The classes keep no fields, so instances share no state, need no call order,
' and every property returns a constant. Decode lets any exception from the loader reach the
' caller, whereas Encode turns any exception into a False result.
#Region " Imports "

Imports System.Drawing

#End Region

#Region " Extended "

#Region " Pcx "

'''------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' Class that handles *.pcx encoding, decoding and extend image format properties.
''' </summary>
Public Class Pcx

    Implements IFormat

    Implements IDecoder
    Implements IEncoder

#Region " Decode "

#Region " Methods "

    ''' <summary>
    ''' Decodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the decoding file.</param>
    Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

        ' No Try block here, so a missing or unreadable file reaches the caller as whatever
        ' exception the loader throws, not as Nothing. The path is passed unchanged, and nothing
        ' here checks that its extension is .pcx.
        Return DevIL.DevIL.LoadBitmap(aFileName)

    End Function

#End Region

#End Region

#Region " Encode "

#Region " Methods "

    ''' <summary>
    ''' Encodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the encoding file.</param>
    ''' <param name="aImage">The image to encode.</param>
    Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        ' The bare Catch traps every exception type, so a caller only ever sees True or False and
        ' cannot learn why a save failed. When nothing throws, SaveBitmap's own Boolean passes
        ' through unchanged.
        Try

            Return DevIL.DevIL.SaveBitmap(aFileName, aImage)

        Catch

            Return False

        End Try

    End Function

#End Region

#End Region

#Region " Properties "

    ''' <summary>
    ''' Carries the leading dot, unlike Extensions, which uses the wildcard form. Code that compares
    ''' against one must not assume the shape of the other.
    ''' </summary>
    ReadOnly Property DefaultExtension As String Implements IFormat.DefaultExtension
        Get
            Return ".pcx"
        End Get
    End Property

    ReadOnly Property Description As String Implements IFormat.Description
        Get
            ' Display text only: nothing in this class reads it or uses it to choose behaviour.
            Return "PCX is an image file format developed by the ZSoft Corporation of Marietta, Georgia, USA. It was the native file format for PC Paintbrush and became one of the first widely accepted DOS imaging standards, although its use has since been succeeded by more sophisticated image formats such as GIF, JPEG, and PNG."
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing agrees with HasOptions returning False. If options are ever added,
    ''' EncoderOptions, EncoderOptionsPage and HasOptions have to change together so they stay
    ''' consistent.
    ''' </summary>
    ReadOnly Property EncoderOptions As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property EncoderOptionsPage As Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A single wildcard pattern. Sgi shows the semicolon-joined form used when a format has
    ''' several extensions.
    ''' </summary>
    ReadOnly Property Extensions As String Implements IFormat.Extensions
        Get
            Return "*.pcx"
        End Get
    End Property

    ReadOnly Property HasOptions As Boolean Implements IEncoder.HasOptions
        Get
            Return False
        End Get
    End Property

    ReadOnly Property Name As String Implements IFormat.Name
        Get
            Return "PC Paintbrush Exchange"
        End Get
    End Property

    ''' <summary>
    ''' Both transparency flags are False for Pcx, so through this class the format claims no alpha
    ''' or palette-index transparency.
    ''' </summary>
    ReadOnly Property SupportsAlphaTransparency As Boolean Implements IFormat.SupportsAlphaTransparency
        Get
            Return False
        End Get
    End Property

    ReadOnly Property SupportsIndexTransparency As Boolean Implements IFormat.SupportsIndexTransparency
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' IsLayered and IsVector are both False, which marks Pcx as a flat raster format in the
    ''' IFormat metadata.
    ''' </summary>
    ReadOnly Property IsLayered As Boolean Implements IFormat.IsLayered
        Get
            Return False
        End Get
    End Property

    ReadOnly Property IsVector As Boolean Implements IFormat.IsVector
        Get
            Return False
        End Get
    End Property

#End Region

End Class

#End Region

#Region " Psd "

''' <summary>
''' Class that handles *.psd decoding and extend image format properties.
''' </summary>
Public Class Psd

    Implements IFormat

    Implements IDecoder

#Region " Decode "

#Region " Methods "

    ''' <summary>
    ''' Decodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the decoding file.</param>
    Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

        ' Psd implements IDecoder but not IEncoder, so this is its only image operation and it has
        ' no encoder option members. As in the other classes, loader exceptions are not caught.
        Return DevIL.DevIL.LoadBitmap(aFileName)

    End Function

#End Region

#End Region

#Region " Properties "

    ReadOnly Property DefaultExtension As String Implements IFormat.DefaultExtension
        Get
            ' Dotted form, matching the single pattern that Extensions returns.
            Return ".psd"
        End Get
    End Property

    ReadOnly Property Description As String Implements IFormat.Description
        Get
            Return "Default proprietary format for Adobe Photoshop documents."
        End Get
    End Property

    ReadOnly Property Extensions As String Implements IFormat.Extensions
        Get
            Return "*.psd"
        End Get
    End Property

    ReadOnly Property Name As String Implements IFormat.Name
        Get
            Return "Photoshop Document"
        End Get
    End Property

    ReadOnly Property SupportsAlphaTransparency As Boolean Implements IFormat.SupportsAlphaTransparency
        Get
            Return False
        End Get
    End Property

    ReadOnly Property SupportsIndexTransparency As Boolean Implements IFormat.SupportsIndexTransparency
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The only one of the four classes that returns True here. Decode still returns one Image, so
    ''' whatever the layer flag implies, this class produces no per-layer data.
    ''' </summary>
    ReadOnly Property IsLayered As Boolean Implements IFormat.IsLayered
        Get
            Return True
        End Get
    End Property

    ReadOnly Property IsVector As Boolean Implements IFormat.IsVector
        Get
            Return False
        End Get
    End Property

#End Region

End Class

#End Region

#Region " Sgi "

''' <summary>
''' Class that handles Sgi encoding, decoding and extend image format properties.
''' </summary>
Public Class Sgi

    Implements IFormat

    Implements IDecoder
    Implements IEncoder

#Region " Decode "

#Region " Methods "

    ''' <summary>
    ''' Decodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the decoding file.</param>
    Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

        ' Same delegation as Pcx. Because DevIL receives only the path, one method serves all six
        ' patterns listed in Extensions.
        Return DevIL.DevIL.LoadBitmap(aFileName)

    End Function

#End Region

#End Region

#Region " Encode "

#Region " Methods "

    ''' <summary>
    ''' Encodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the encoding file.</param>
    ''' <param name="aImage">The image to encode.</param>
    Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        Try

            ' Any exception is converted to False below, so callers cannot tell a write error
            ' apart from a failed conversion.
            Return DevIL.DevIL.SaveBitmap(aFileName, aImage)

        Catch

            Return False

        End Try

    End Function

#End Region

#End Region

#Region " Properties "

    ReadOnly Property DefaultExtension As String Implements IFormat.DefaultExtension
        Get
            ' Only the first of the six patterns in Extensions. A file opened as .rgb would
            ' therefore be saved as .sgi if a caller appends this default.
            Return ".sgi"
        End Get
    End Property

    ReadOnly Property Description As String Implements IFormat.Description
        Get
            Return "Silicon Graphics Image (SGI) or the RGB file format is the native raster graphics file format for Silicon Graphics workstations."
        End Get
    End Property

    ReadOnly Property EncoderOptions As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            ' Nothing, consistent with HasOptions being False. Sgi exposes no encoder settings at
            ' all.
            Return Nothing
        End Get
    End Property

    ReadOnly Property EncoderOptionsPage As Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property Extensions As String Implements IFormat.Extensions
        Get
            ' Six patterns joined by semicolons with no spaces. For example, photo.rgba matches
            ' the fourth entry, *.rgba, and int/inta sit at the end, so a split on ";" yields
            ' exactly six items.
            Return "*.sgi;*.bw;*.rgb;*.rgba;*.int;*.inta"
        End Get
    End Property

    ReadOnly Property HasOptions As Boolean Implements IEncoder.HasOptions
        Get
            ' False means callers are told there is nothing to configure, which matches both
            ' option members returning Nothing.
            Return False
        End Get
    End Property

    ReadOnly Property Name As String Implements IFormat.Name
        Get
            Return "Silicon Graphics Image"
        End Get
    End Property

    ReadOnly Property SupportsAlphaTransparency As Boolean Implements IFormat.SupportsAlphaTransparency
        Get
            ' Reported False here even though the pattern list includes rgba and inta extensions.
            ' The flag describes this class's metadata, not each file's channels.
            Return False
        End Get
    End Property

    ReadOnly Property SupportsIndexTransparency As Boolean Implements IFormat.SupportsIndexTransparency
        Get
            Return False
        End Get
    End Property

    ReadOnly Property IsLayered As Boolean Implements IFormat.IsLayered
        Get
            ' Not layered and not vector, the same as Pcx and Tga.
            Return False
        End Get
    End Property

    ReadOnly Property IsVector As Boolean Implements IFormat.IsVector
        Get
            Return False
        End Get
    End Property

#End Region

End Class

#End Region

#Region " Tga "

''' <summary>
''' Class that handles Tga encoding, decoding and extend image format properties.
''' </summary>
Public Class Tga

    Implements IFormat

    Implements IDecoder
    Implements IEncoder

#Region " Decode "

#Region " Methods "

    ''' <summary>
    ''' Decodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the decoding file.</param>
    Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

        ' Same direct delegation as the other decoders. A missing file or a loader failure
        ' surfaces as an exception rather than as a Nothing result.
        Return DevIL.DevIL.LoadBitmap(aFileName)

    End Function

#End Region

#End Region

#Region " Encode "

#Region " Methods "

    ''' <summary>
    ''' Encodes image.
    ''' </summary>
    ''' <param name="aFileName">The path of the encoding file.</param>
    ''' <param name="aImage">The image to encode.</param>
    Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        Try

            ' The Try/Catch wraps only this single call, so the whole encode is one attempt with
            ' no retry and no cleanup of a partly written file.
            Return DevIL.DevIL.SaveBitmap(aFileName, aImage)

        Catch

            Return False

        End Try

    End Function

#End Region

#End Region

#Region " Properties "

    ReadOnly Property DefaultExtension As String Implements IFormat.DefaultExtension
        Get
            ' Dotted form of the lone *.tga pattern in Extensions.
            Return ".tga"
        End Get
    End Property

    ReadOnly Property Description As String Implements IFormat.Description
        Get
            ' Free descriptive text exposed through IFormat. Editing it changes no behaviour in
            ' this class.
            Return "Truevision originally created a specification for a high-end image file format that will support images suitable for display on the Truevision hardware line of graphic display cards. As the image format's popularity increased, this format, has been migrated to many other platforms and applications."
        End Get
    End Property

    ReadOnly Property EncoderOptions As IEncoderOptions Implements IEncoder.EncoderOptions
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property EncoderOptionsPage As Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
        Get
            ' Nothing, as for the other encoders: there is no options page, in agreement with
            ' HasOptions returning False.
            Return Nothing
        End Get
    End Property

    ReadOnly Property Extensions As String Implements IFormat.Extensions
        Get
            Return "*.tga"
        End Get
    End Property

    ReadOnly Property HasOptions As Boolean Implements IEncoder.HasOptions
        Get
            Return False
        End Get
    End Property

    ReadOnly Property Name As String Implements IFormat.Name
        Get
            Return "Truevision Targa"
        End Get
    End Property

    ReadOnly Property SupportsAlphaTransparency As Boolean Implements IFormat.SupportsAlphaTransparency
        Get
            ' Both transparency flags are False for Tga, the same as for the other three classes
            ' here.
            Return False
        End Get
    End Property

    ReadOnly Property SupportsIndexTransparency As Boolean Implements IFormat.SupportsIndexTransparency
        Get
            Return False
        End Get
    End Property

    ReadOnly Property IsLayered As Boolean Implements IFormat.IsLayered
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' All four classes return False for IsVector, so every format in this file is described as
    ''' raster.
    ''' </summary>
    ReadOnly Property IsVector As Boolean Implements IFormat.IsVector
        Get
            Return False
        End Get
    End Property

#End Region

End Class

#End Region

#End Region
