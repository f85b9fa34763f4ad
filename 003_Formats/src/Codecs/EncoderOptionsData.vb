' Holds the settings an encoder reads: quantization level, transparent colour, whether
' transparency is used, and colour count. Each property setter stores its value and then raises
' OptionsChanged so listeners can react, while the constructors write the fields directly, so
' building an instance raises no event.
Namespace Codecs
Friend Class EncoderOptionsData
    Implements Formats.Core.IEncoderOptions

    Private _Quantization As QualityLevel = QualityLevel.Low
    Private _TransparentColor As Color = Color.White
    Private _UseTransparency As Boolean = False
    ''' <summary>
    ''' Default of 256; Gif's Low quantization uses ColorCount - 1 as its highest palette index, so
    ''' 256 gives index 255.
    ''' </summary>
    Private _ColorCount As Integer = 256
    Public Event OptionsChanged() Implements Formats.Core.IEncoderOptions.OptionsChanged
    Public Property Quantization() As QualityLevel
        Get
            Return _Quantization
        End Get
        Set(ByVal Value As QualityLevel)
            _Quantization = Value
            ' Raised on every set, even when the new value equals the old one.
            RaiseEvent OptionsChanged()
        End Set
    End Property
    Public Property TransparentColor() As Color
        Get
            Return _TransparentColor
        End Get
        Set(ByVal Value As Color)
            _TransparentColor = Value
            RaiseEvent OptionsChanged()
        End Set
    End Property


    Public Property UseTransparency() As Boolean
        Get
            Return _UseTransparency
        End Get
        Set(ByVal Value As Boolean)
            _UseTransparency = Value
            RaiseEvent OptionsChanged()
        End Set
    End Property


    Public Property ColorCount() As Integer
        Get
            Return _ColorCount
        End Get
        Set(ByVal Value As Integer)
            _ColorCount = Value
            RaiseEvent OptionsChanged()
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal colorCount As Integer)
        _ColorCount = colorCount
    End Sub
    Public Sub New(ByVal isTransparent As Boolean, ByVal colorCount As Integer)
        _UseTransparency = isTransparent
        _ColorCount = colorCount
    End Sub
End Class
End Namespace
