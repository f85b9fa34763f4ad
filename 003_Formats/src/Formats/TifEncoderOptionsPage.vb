' Options page that shows a TIFF encoder's compression and colour depth in two combo boxes and
' writes the user's changes back into the same options object. Prepare must run first: it stores
' the options, selects the matching entries and only then clears the flag that blocks both change
' handlers. Each handler maps the selected index back to an enum value. The compression list runs
' Jpeg, Huffman, Lzw, Group3, Group4, and the colour list runs 24-bit, then 32-bit.
Imports System.Drawing.Imaging
Imports Codecs

Namespace Formats
Public Class TifEncoderOptionsPage
    Inherits UserControl

    Private _EncoderOptions As TifEncoderOptions
    Dim _Loading As Boolean = False
    ''' <summary>
    ''' Starts True so that no handler writes to the options before Prepare has stored them.
    ''' </summary>
    Dim _SuppressComboEvents As Boolean = True

    Public Sub Prepare(ByRef Options As IEncoderOptions)

        ' The interface reference is narrowed to TifEncoderOptions here, so passing any other
        ' options type throws.
        _EncoderOptions = Options
        _Loading = True

        ' Compression
        Select Case _EncoderOptions.Compression
            ' None has no entry in the list, so it leaves the current selection unchanged.
            Case TiffCompression.Group3
                CompressionCombo.SelectedIndex = 3
            Case TiffCompression.Group4
                CompressionCombo.SelectedIndex = 4
            Case TiffCompression.Huffman
                CompressionCombo.SelectedIndex = 1
            Case TiffCompression.Lzw
                CompressionCombo.SelectedIndex = 2
            Case TiffCompression.Jpeg
                CompressionCombo.SelectedIndex = 0
        End Select

        ' Color
        Select Case _EncoderOptions.BitDepth
            Case BitDepth.Bits32 : ColorCombo.SelectedIndex = 1
            Case BitDepth.Bits24 : ColorCombo.SelectedIndex = 0
            ' Depths other than 24 or 32 leave the colour combo as it is, but both flags are still
            ' reset so the handlers work afterwards.
            Case Else
                _Loading = False
                _SuppressComboEvents = False
                Return
        End Select

        _Loading = False
        _SuppressComboEvents = False

    End Sub


    Private Sub CompressionCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompressionCombo.SelectedIndexChanged
        If _SuppressComboEvents = True Then Return
        If _Loading Then Return
        _Loading = True
        ' An index of -1 (no selection) matches no case and leaves the options untouched.
        Select Case CompressionCombo.SelectedIndex
            Case 0 : _EncoderOptions.Compression = TiffCompression.Jpeg
            Case 1 : _EncoderOptions.Compression = TiffCompression.Huffman
            Case 2 : _EncoderOptions.Compression = TiffCompression.Lzw
            Case 3 : _EncoderOptions.Compression = TiffCompression.Group3
            Case 4 : _EncoderOptions.Compression = TiffCompression.Group4

        End Select
        _Loading = False
    End Sub

    Private Sub ColorCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorCombo.SelectedIndexChanged
        If _SuppressComboEvents = True Then Return
        If _Loading Then Return
        _Loading = True
        Select Case ColorCombo.SelectedIndex
            Case 0 : _EncoderOptions.BitDepth = BitDepth.Bits24
            Case 1 : _EncoderOptions.BitDepth = BitDepth.Bits32

        End Select
        _Loading = False
    End Sub
End Class
End Namespace
