' Holds one bit-depth setting behind the IEncoderOptions contract. It defaults to 32 bits unless
' the constructor that takes a depth replaces it.
Namespace Codecs

    Friend Class EncoderOptionsHost
        Implements Formats.Core.IEncoderOptions

        ''' <summary>
        ''' Both the parameterless constructor and the property start from this initializer's value.
        ''' </summary>
        Private _Format As BitDepth = BitDepth.Bits32

        Public Property Format() As BitDepth
            Get
                Return _Format
            End Get
            Set(ByVal value As BitDepth)
                _Format = value
            End Set
        End Property

        Public Event OptionsChanged As Formats.Core.IEncoderOptions.OptionsChangedEventHandler Implements Formats.Core.IEncoderOptions.OptionsChanged

        Public Sub New()
        End Sub

        Public Sub New(ByVal depth As BitDepth)
            _Format = depth
        End Sub
    End Class
End Namespace
