' Holds the JPEG quality, 85 unless given; assigning the property raises OptionsChanged, while the
' constructor argument sets it silently.
Imports Formats
Namespace Codecs
Friend Class JpegEncoderOptions
    Implements IEncoderOptions
    Sub New(ByVal Quality As Integer)
        _Quality = Quality
    End Sub
    Sub New()

    End Sub
    Public Property Quality() As Integer
        Get
            Return _Quality
        End Get
        Set(ByVal value As Integer)
            _Quality = value
            RaiseEvent OptionsChanged()
        End Set
    End Property
    Dim _Quality As Integer = 85
    Event OptionsChanged() Implements IEncoderOptions.OptionsChanged


End Class
End Namespace
