Namespace Quantizers

    ''' <summary>
    ''' Returns a picture in the Windows palette (Codecs.ImageHelpers.CreatePalette) as an 8-bit
    ''' indexed Bitmap, spreading each pixel's error onto its neighbours (Floyd-Steinberg).
    ''' </summary>
    Public Class DitheringQuantizer

        ''' <summary>
        ''' Visits pixels top row first and left to right, so each pixel's error only reaches pixels
        ''' not yet chosen.
        ''' </summary>
        Public Function Quantize(ByVal image As Image) As Bitmap
            Dim colours As Color() = Codecs.ImageHelpers.CreatePalette(256).Entries
            Dim width As Integer = image.Width
            Dim height As Integer = image.Height
            Dim pixels As Integer() = ReadPixels(image)
            ' The wanted red, green and blue of each pixel, its neighbours' errors added in.
            Dim wanted(pixels.Length * 3 - 1) As Single
            ' Alpha is dropped; only red, green and blue are matched.
            For i As Integer = 0 To pixels.Length - 1
                wanted(i * 3) = pixels(i) >> 16 And 255
                wanted(i * 3 + 1) = pixels(i) >> 8 And 255
                wanted(i * 3 + 2) = pixels(i) And 255
            Next
            Dim indices(pixels.Length - 1) As Byte
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    Dim i As Integer = y * width + x
                    ' Carried errors can push a channel outside 0 to 255; it is clamped before
                    ' matching, and the error is taken from the clamped value, so the excess is
                    ' not passed on.
                    Dim r As Integer = CInt(Math.Max(0, Math.Min(255, wanted(i * 3))))
                    Dim g As Integer = CInt(Math.Max(0, Math.Min(255, wanted(i * 3 + 1))))
                    Dim b As Integer = CInt(Math.Max(0, Math.Min(255, wanted(i * 3 + 2))))
                    Dim index As Integer = Nearest(colours, r, g, b)
                    indices(i) = CByte(index)
                    ' E.g. red wanted 130 against a palette red of 128 leaves 2, passing 0.875
                    ' right, 0.375 down-left, 0.625 down and 0.125 down-right.
                    Dim errors As Single() = {r - colours(index).R, g - colours(index).G, b - colours(index).B}
                    For c As Integer = 0 To 2
                        ' At the right, left and bottom edges the share for a missing neighbour is
                        ' dropped, not given to the others.
                        If x + 1 < width Then wanted((i + 1) * 3 + c) += errors(c) * 7 / 16
                        If y + 1 < height Then
                            If x > 0 Then wanted((i + width - 1) * 3 + c) += errors(c) * 3 / 16
                            wanted((i + width) * 3 + c) += errors(c) * 5 / 16
                            If x + 1 < width Then wanted((i + width + 1) * 3 + c) += errors(c) / 16
                        End If
                    Next
                Next
            Next
            Return ToIndexedBitmap(width, height, indices, colours)
        End Function

    End Class

End Namespace
