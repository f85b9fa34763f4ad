Namespace Quantizers

    ''' <summary>
    ''' Makes an adaptive palette of at most maxColors + 1 colours (maxColors is the highest palette
    ''' index; 256 at most) for a picture (median cut over its colours, each channel kept to its top
    ''' maxColorBits bits) and returns the picture in it as an 8-bit indexed Bitmap with a 256-entry palette.
    ''' </summary>
    Public Class ColorQuantizer

        ''' <summary>
        ''' The number of palette colours to aim for, maxColors + 1 kept within 1 to 256; e.g.
        ''' maxColors 255 gives 256.
        ''' </summary>
        Private ReadOnly mMaxColors As Integer
        ''' <summary>
        ''' Keeps the top maxColorBits bits of red, green and blue and clears alpha: for 5 bits,
        ''' &amp;HFF &lt;&lt; 3 And &amp;HFF is &amp;HF8, and times &amp;H10101 that is
        ''' &amp;HF8F8F8.
        ''' </summary>
        Private ReadOnly mMask As Integer

        Public Sub New(ByVal maxColors As Integer, ByVal maxColorBits As Integer)
            mMaxColors = Math.Max(1, Math.Min(256, maxColors + 1))
            mMask = ((&HFF << (8 - Math.Max(1, Math.Min(8, maxColorBits)))) And &HFF) * &H10101
        End Sub

        Public Function Quantize(ByVal image As Image) As Bitmap
            Dim pixels As Integer() = ReadPixels(image)
            Dim counts As New Dictionary(Of Integer, Integer)
            For Each pixel As Integer In pixels
                ' Alpha and the dropped low bits are masked off, so pixels differing only in those
                ' count as one colour.
                Dim key As Integer = pixel And mMask
                Dim count As Integer
                counts.TryGetValue(key, count)
                counts(key) = count + 1
            Next

            ' Median cut starts from one box holding every distinct masked colour; each pass
            ' splits one box in two.
            Dim boxes As New List(Of List(Of Integer)) From {New List(Of Integer)(counts.Keys)}
            Do While boxes.Count < mMaxColors
                ' Split the box whose colours spread widest on one channel, at its weighted median.
                Dim widest As List(Of Integer) = Nothing
                Dim widestShift As Integer
                Dim widestRange As Integer = 0
                For Each box As List(Of Integer) In boxes
                    For Each shift As Integer In {16, 8, 0}
                        Dim low As Integer = 255, high As Integer = 0
                        For Each colour As Integer In box
                            low = Math.Min(low, colour >> shift And 255)
                            high = Math.Max(high, colour >> shift And 255)
                        Next
                        ' The test is strict and widestRange starts at 0, so a box whose colours
                        ' agree on every channel is never picked; ties keep the earliest box and
                        ' channel, red first.
                        If high - low > widestRange Then
                            widest = box
                            widestShift = shift
                            widestRange = high - low
                        End If
                    Next
                Next
                ' Every box is now a single colour, so the palette stays below mMaxColors entries.
                If widest Is Nothing Then Exit Do
                Dim channel As Integer = widestShift
                widest.Sort(Function(a, b) (a >> channel And 255).CompareTo(b >> channel And 255))
                Dim total As Integer = 0
                For Each colour As Integer In widest
                    total += counts(colour)
                Next
                ' The lower part grows while its pixel count stays within half the total, and both
                ' parts keep a colour; e.g. counts 1, 2, 3, 4 (total 10): 1 + 2 = 3 fits, 6 would
                ' not, giving {1, 2} and {3, 4}.
                Dim split As Integer = 1
                Dim sum As Integer = counts(widest(0))
                Do While split < widest.Count - 1 AndAlso sum + counts(widest(split)) <= total \ 2
                    sum += counts(widest(split))
                    split += 1
                Loop
                ' The upper part becomes a new box; widest, still in boxes, keeps the lower part.
                boxes.Add(widest.GetRange(split, widest.Count - split))
                widest.RemoveRange(split, widest.Count - split)
            Loop

            Dim colours(boxes.Count - 1) As Color
            Dim lookup As New Dictionary(Of Integer, Byte)
            For i As Integer = 0 To boxes.Count - 1
                Dim r As Long = 0, g As Long = 0, b As Long = 0, weight As Long = 0
                For Each colour As Integer In boxes(i)
                    Dim count As Integer = counts(colour)
                    r += (colour >> 16 And 255) * count
                    g += (colour >> 8 And 255) * count
                    b += (colour And 255) * count
                    weight += count
                    lookup(colour) = CByte(i)
                Next
                ' Each palette colour is the pixel-weighted mean of its box, truncated: red 200
                ' seen 3 times and red 100 once give 700 \ 4 = 175.
                colours(i) = Color.FromArgb(CInt(r \ weight), CInt(g \ weight), CInt(b \ weight))
            Next

            Dim indices(pixels.Length - 1) As Byte
            For i As Integer = 0 To pixels.Length - 1
                indices(i) = lookup(pixels(i) And mMask)
            Next
            Return ToIndexedBitmap(image.Width, image.Height, indices, colours)
        End Function

    End Class

End Namespace
