Imports Formats.Core
Imports Formats.Extended2

''' <summary>002's and 004's formats, each as the converter uses it, through DevIL.</summary>
Public Class PluginFormatsTests

    ''' <summary>
    ''' Corners are found from the picture's own size, so the same check works for 4 x 2, 2 x 2 and
    ''' 16 x 2 pictures.
    ''' </summary>
    Private Shared Sub AssertCorners(ByVal picture As Bitmap, Optional ByVal tolerance As Integer = 0)
        AssertColor(Color.Red, picture.GetPixel(0, 0), tolerance)
        AssertColor(Color.Blue, picture.GetPixel(picture.Width - 1, picture.Height - 1), tolerance)
    End Sub

    <Fact>
    Public Sub PcxTgaPnmAndRawSaveAndOpen()
        ' RoundTrip has already asserted that Encode succeeded and that the size is 4 x 2; each
        ' format must then keep both corners exact, with tolerance 0.
        AssertCorners(RoundTrip(New Formats.Pcx(), ".pcx"))
        AssertCorners(RoundTrip(New Formats.Tga(), ".tga"))
        AssertCorners(RoundTrip(New Ppm(), ".ppm"))
        AssertCorners(RoundTrip(New Pgm(), ".pgm"))
        AssertCorners(RoundTrip(New Pbm(), ".pbm"))
        AssertCorners(RoundTrip(New Raw(), ".raw"))
    End Sub

    <Fact>
    Public Sub DdsSavesCompressedAndOpens()
        ' DXT1 keeps two colours of a 4 x 4 block exactly enough: the red corner stays red.
        AssertColor(Color.Red, RoundTrip(New Dds(), ".dds").GetPixel(0, 0), 8)
    End Sub

    <Fact>
    Public Sub SgiOpensRowsStoredBottomFirstAndSaves()
        ' 2 x 2, plain, three channels of rows stored bottom row first.
        Dim header As Byte() = Bytes(BE16(474), CByte(0), CByte(1), BE16(3), BE16(2), BE16(2), BE16(3), BE32(0), BE32(255), New Byte(491) {})
        Dim sgi As New Formats.Sgi()
        ' There are three 4-byte planes, one per channel, each holding the bottom row first; 255
        ' at index 2 of the first plane is the top-left pixel, and 255 at index 1 of the last is
        ' the bottom right.
        Dim picture As Bitmap = DecodeBytes(sgi, "picture.sgi", Bytes(header, New Byte() {0, 0, 255, 0}, New Byte(3) {}, New Byte() {0, 255, 0, 0}))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
        ' The same instance must also write and read Picture().
        AssertCorners(RoundTrip(sgi, ".sgi"))
    End Sub

    <Fact>
    Public Sub PsdOpens()
        ' Three 4-byte planes follow the header; rows here run top first, so 255 leading the first
        ' plane is the top left and 255 ending the last plane is the bottom right.
        Dim data As Byte() = Bytes("8BPS", BE16(1), New Byte(5) {}, BE16(3), BE32(2), BE32(2), BE16(8), BE16(3), BE32(0), BE32(0), BE32(0), BE16(0),
                                   New Byte() {255, 0, 0, 0}, New Byte(3) {}, New Byte() {0, 0, 0, 255})
        Dim picture As Bitmap = DecodeBytes(New Formats.Psd(), "picture.psd", data)
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub CutOpensWithThePaletteBesideItAndFailsWithout()
        Dim folder As String = Files.Folder()
        ' Two rows of one literal packet each: indices 1 0, then 0 2.
        File.WriteAllBytes(IO.Path.Combine(folder, "picture.cut"), Bytes(LE16(2), LE16(2), LE16(0), LE16(4), New Byte() {2, 1, 0, 0}, LE16(4), New Byte() {2, 0, 2, 0}))
        ' With no palette file beside it, Decode throws rather than returning Nothing.
        Assert.ThrowsAny(Of Exception)(Function() New Cut().Decode(IO.Path.Combine(folder, "picture.cut")))
        ' There are three entries: index 0 black, 1 red and 2 blue, so index 1 at the top left
        ' gives red and index 2 at the bottom right gives blue.
        File.WriteAllText(IO.Path.Combine(folder, "picture.pal"), "JASC-PAL" & vbLf & "0100" & vbLf & "3" & vbLf & "0 0 0" & vbLf & "255 0 0" & vbLf & "0 0 255")
        ' Only the .pal file was added between the two calls, so its presence alone decides
        ' whether Decode succeeds.
        Dim picture As Bitmap = CType(New Cut().Decode(IO.Path.Combine(folder, "picture.cut")), Bitmap)
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub PalSavesThePicturesPaletteAndOpensItAsItsColours()
        Dim colours As Bitmap = RoundTripPalette()
        Dim found As New List(Of Integer)
        For x As Integer = 0 To colours.Width - 1
            ' Masking with &HFFFFFF drops alpha, so the checks compare RGB only; Color.Gray is
            ' (128, 128, 128), which is &H808080.
            found.Add(colours.GetPixel(x, 0).ToArgb() And &HFFFFFF)
        Next
        Assert.Contains(&HFF0000, found)
        Assert.Contains(&HFF, found)
        Assert.Contains(&H808080, found)
    End Sub

    Private Shared Function RoundTripPalette() As Bitmap
        Dim path As String = IO.Path.Combine(Files.Folder(), "picture.pal")
        Assert.True(New Pal().Encode(path, Picture()))
        Assert.StartsWith("JASC-PAL", File.ReadAllText(path))
        Dim result As Bitmap = CType(New Pal().Decode(path), Bitmap)
        ' The palette opens as a 256 x 1 strip, one pixel per entry.
        Assert.Equal(New Size(256, 1), result.Size)
        Return result
    End Function

    <Fact>
    Public Sub LbmOpensPlanarRows()
        Dim header As Byte() = Bytes("BMHD", BE32(20), BE16(16), BE16(2), New Byte(3) {}, CByte(2), CByte(0), CByte(0), New Byte(8) {})
        Dim palette As Byte() = Bytes("CMAP", BE32(12), New Byte() {0, 0, 0, 255, 0, 0, 0, 0, 255, 255, 255, 255})
        ' Each 16-pixel row takes 2 bytes per plane across 2 planes; the set bit in plane 0 of row
        ' 0 gives the first pixel index 1 (red), and the set bit in plane 1 of row 1 gives the
        ' last pixel index 2 (blue).
        Dim body As Byte() = Bytes("BODY", BE32(8), New Byte() {&H80, 0, 0, 0, 0, 0, 0, 1})
        ' The FORM length is 68: "ILBM" (4), plus BMHD 8 + 20, CMAP 8 + 12 and BODY 8 + 8.
        Dim picture As Bitmap = DecodeBytes(New Lbm(), "picture.lbm", Bytes("FORM", BE32(68), "ILBM", header, palette, body))
        Assert.Equal(New Size(16, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub LifOpens()
        ' The palette is 3 + 253 = 256 entries of 4 bytes each.
        Dim palette As Byte() = Bytes(New Byte() {0, 0, 0, 255, 255, 0, 0, 255, 0, 0, 255, 255}, New Byte(253 * 4 - 1) {})
        Dim picture As Bitmap = DecodeBytes(New Lif(), "picture.lif", Bytes("Willy 7", CByte(0), 260, 50, 2, 2, New Byte(19) {}, New Byte() {0, 255, 255, 1}, palette))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub LmpOpensAPictureLumpWithTheBuiltInPalette()
        Dim columns As Byte() = Bytes(16, 22, New Byte() {0, 1, 0, 176, 0, 255, 1, 1, 0, 200, 0, 255})
        Dim picture As Bitmap = DecodeBytes(New Lmp(), "picture.lmp", Bytes(LE16(2), LE16(2), LE16(0), LE16(0), columns))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub MdlOpensItsTexture()
        ' Nine given bytes plus 759 zero bytes make 768 bytes, which is 256 entries of three.
        Dim palette As Byte() = Bytes(New Byte() {0, 0, 0, 255, 0, 0, 0, 0, 255}, New Byte(758) {})
        Dim texture As Byte() = Bytes(New Byte(63) {}, 0, 2, 2, 272, New Byte() {0, 2, 1, 0}, palette)
        Dim picture As Bitmap = DecodeBytes(New Mdl(), "picture.mdl", Bytes("IDST", 10, New Byte(171) {}, 1, 192, 1, texture))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub PcdOpensTheLargestPicture()
        ' New Byte(786432) has 786,433 elements; only the size and one corner colour are checked.
        Dim picture As Bitmap = DecodeBytes(New Pcd(), "picture.pcd", New Byte(786432) {})
        Assert.Equal(New Size(768, 512), picture.Size)
        AssertColor(Color.FromArgb(0, 154, 0), picture.GetPixel(767, 511))
    End Sub

    <Fact>
    Public Sub PicOpensRawRgbaPackets()
        Dim header As Byte() = Bytes(BE32(&H5380F634), BE32(0), New Byte(79) {}, "PICT", BE16(2), BE16(2), New Byte(7) {})
        ' There are four RGBA pixels: red first, two black, and blue last.
        Dim pixels As Byte() = {255, 0, 0, 255, 0, 0, 0, 255, 0, 0, 0, 255, 0, 0, 255, 255}
        Dim picture As Bitmap = DecodeBytes(New Pic(), "picture.pic", Bytes(header, New Byte() {0, 8, 0, &HF0}, pixels))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub WalOpensWithTheBuiltInPalette()
        Dim header As Byte() = Bytes(New Byte(31) {}, 2, 2, 100, 100, 100, 100, New Byte(43) {})
        Dim picture As Bitmap = DecodeBytes(New Wal(), "picture.wal", Bytes(header, New Byte() {242, 215, 215, 243}))
        Assert.Equal(New Size(2, 2), picture.Size)
        AssertCorners(picture)
    End Sub

    <Fact>
    Public Sub DecodeThrowsWhenDevILCannotReadTheFile()
        ' Unlike the decoders that return Nothing, a format read through DevIL throws on an
        ' unreadable file and on a missing one.
        Assert.ThrowsAny(Of Exception)(Function() DecodeBytes(New Formats.Tga(), "broken.tga", Bytes("not a picture")))
        Assert.ThrowsAny(Of Exception)(Function() New Formats.Pcx().Decode(IO.Path.Combine(Files.Folder(), "missing.pcx")))
    End Sub

    <Fact>
    Public Sub EncodeReturnsFalseWhenTheFileCannotBeWritten()
        Dim missingFolder As String = IO.Path.Combine(Files.Folder(), "missing", "picture.ppm")
        ' The target folder is never created, so Ppm must report failure with False.
        Assert.False(New Ppm().Encode(missingFolder, Picture()))
        ' libIL writes no .int, though it reads one.
        Assert.False(New Formats.Sgi().Encode(IO.Path.Combine(Files.Folder(), "picture.int"), Picture()))
    End Sub

End Class
