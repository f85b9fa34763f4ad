Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Quantizers

    ''' <summary>Reading a picture's pixels and writing an 8-bit indexed picture, for the quantizers.</summary>
    Friend Module IndexedPixels

        ''' <summary>The picture's pixels as ARGB values, row by row from the top.</summary>
        Function ReadPixels(ByVal picture As Image) As Integer()
            Using copy As New Bitmap(picture)
                Dim bits As BitmapData = copy.LockBits(New Rectangle(0, 0, copy.Width, copy.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Dim pixels(copy.Width * copy.Height - 1) As Integer
                For y As Integer = 0 To copy.Height - 1
                    Marshal.Copy(IntPtr.Add(bits.Scan0, y * bits.Stride), pixels, y * copy.Width, copy.Width)
                Next
                copy.UnlockBits(bits)
                Return pixels
            End Using
        End Function

        ''' <summary>An 8-bit indexed Bitmap of the indices, its 256-entry palette starting with the colours.</summary>
        Function ToIndexedBitmap(ByVal width As Integer, ByVal height As Integer, ByVal indices As Byte(), ByVal colours As Color()) As Bitmap
            Dim result As New Bitmap(width, height, PixelFormat.Format8bppIndexed)
            Dim palette As ColorPalette = result.Palette
            For i As Integer = 0 To palette.Entries.Length - 1
                palette.Entries(i) = If(i < colours.Length, colours(i), Color.Black)
            Next
            result.Palette = palette
            Dim bits As BitmapData = result.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            For y As Integer = 0 To height - 1
                Marshal.Copy(indices, y * width, IntPtr.Add(bits.Scan0, y * bits.Stride), width)
            Next
            result.UnlockBits(bits)
            Return result
        End Function

        ''' <summary>The index of the colour nearest to (r, g, b).</summary>
        Function Nearest(ByVal colours As Color(), ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As Integer
            Dim best As Integer = 0
            Dim bestDistance As Integer = Integer.MaxValue
            For i As Integer = 0 To colours.Length - 1
                Dim distance As Integer = (colours(i).R - r) * (colours(i).R - r) + (colours(i).G - g) * (colours(i).G - g) + (colours(i).B - b) * (colours(i).B - b)
                If distance < bestDistance Then
                    best = i
                    bestDistance = distance
                End If
            Next
            Return best
        End Function

    End Module

End Namespace
