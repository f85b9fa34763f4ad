' Holds the bit depth and compression for TIFF encoding, defaulting to Bits24 and no compression,
' and raises OptionsChanged whenever either is set through its property so a listener can react.
Namespace Codecs

  Friend Class TifEncoderOptions
    Implements Formats.Core.IEncoderOptions

    Private mBitDepth As BitDepth = Codecs.BitDepth.Bits24
    Private mCompression As TiffCompression = Codecs.TiffCompression.None

    Public Property BitDepth() As BitDepth
      Get
        Return mBitDepth
      End Get
      Set(ByVal value As BitDepth)
        mBitDepth = value
        ' Raised after the field is stored, so handlers see the new value; the two-argument
        ' constructor writes the fields directly and raises nothing.
        RaiseEvent OptionsChanged()
      End Set
    End Property

    Public Property Compression() As TiffCompression
      Get
        Return mCompression
      End Get
      Set(ByVal value As TiffCompression)
        mCompression = value
        RaiseEvent OptionsChanged()
      End Set
    End Property

    Public Event OptionsChanged() Implements Formats.Core.IEncoderOptions.OptionsChanged

    Public Sub New()
    End Sub

    Public Sub New(ByVal depthValue As BitDepth, ByVal compressionValue As TiffCompression)
      mBitDepth = depthValue
      mCompression = compressionValue
    End Sub

  End Class

End Namespace
