' Holds the bit depth used when encoding BMP, Bits24 by default.
Namespace Formats
Public Class BmpEncoderOptions
    Implements IEncoderOptions

    Public Enum BmpBitDepth As Integer
        Bits8 = 0
        Bits24 = 2
    End Enum

    Public Property BitDepth() As BmpBitDepth
        Get
            Return _BitDepth
        End Get
        Set(ByVal value As BmpBitDepth)
            ' Every assignment raises OptionsChanged, even an unchanged value; the constructors
            ' set the field directly and raise nothing.
            _BitDepth = value
            RaiseEvent OptionsChanged()
        End Set
    End Property

    Private _BitDepth As BmpBitDepth = BmpBitDepth.Bits24

    Event OptionsChanged() Implements IEncoderOptions.OptionsChanged

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Bitdepth As BmpBitDepth)
        MyBase.New()
        _BitDepth = Bitdepth
    End Sub

End Class
End Namespace
