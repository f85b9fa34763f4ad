' Enumerations for encoder settings: BitDepth values equal bits per pixel, and TiffCompression
' values match the codes of the TIFF Compression tag.
Namespace Codecs

    Friend Enum BitDepth
        Bits8 = 8
        Bits16 = 16
        Bits24 = 24
        Bits32 = 32
    End Enum

    Friend Enum QualityLevel
        Low
        Medium
        High
    End Enum

    Friend Enum TiffCompression
        None = 1
        Group3 = 3
        Group4 = 4
        Huffman = 2
        Jpeg = 6
        Lzw = 5
    End Enum
End Namespace
