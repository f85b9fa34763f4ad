Imports System.Drawing.Imaging
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports Formats
Imports Formats.Core

''' <summary>003's formats and their option pages, as the converter uses them.</summary>
Public Class BuiltInFormatsTests

    ''' <summary>Saves Picture() with System.Drawing, decodes it with the format, then encodes it.</summary>
    Private Shared Function DecodeAndEncode(ByVal format As IEncoder, ByVal kind As ImageFormat, ByVal extension As String) As String
        ' Each call gets its own new folder, so the "made" and "saved" files of one call never
        ' overwrite those of an earlier call in the same test.
        Dim folder As String = Files.Folder()
        Dim made As String = IO.Path.Combine(folder, "made" & extension)
        ' The reference file is written by System.Drawing itself, so the format's Decode is
        ' checked against a file it did not produce.
        Picture().Save(made, kind)
        ' The cast requires every encoder passed in to be a decoder too; one that is not would
        ' fail here with an InvalidCastException.
        Dim decoded As Image = DirectCast(format, IDecoder).Decode(made)
        Assert.Equal(New Size(4, 2), decoded.Size)
        ' Only pixel (0, 0), the red corner, is compared, which catches a shifted or recoloured
        ' origin; the callers check other pixels where they need to.
        Assert.Equal(New Bitmap(made).GetPixel(0, 0), New Bitmap(decoded).GetPixel(0, 0))
        Dim path As String = IO.Path.Combine(folder, "saved" & extension)
        ' Encode reports failure as False, not as an exception, and the path is returned so the
        ' caller can read the written bytes.
        Assert.True(format.Encode(path, decoded))
        Return path
    End Function

    ''' <summary>The option page's control of that name.</summary>
    Private Shared Function Find(Of T As Control)(ByVal format As IEncoder, ByVal name As String) As T
        ' The tests set a control and then call Encode or read EncoderOptions on the same
        ' instance, so they expect this page's state to carry into that encoder's next save.
        Dim page As UserControl = format.EncoderOptionsPage
        ' Passing True searches nested containers too; Single throws when the name is missing or
        ' matches more than one control of type T.
        Return page.Controls.Find(name, True).OfType(Of T)().Single()
    End Function

    ''' <summary>
    ''' Gives the distinct ARGB values in the file, so Picture()'s red, blue and grey give at most
    ''' three.
    ''' </summary>
    Private Shared Function Colours(ByVal path As String) As HashSet(Of Integer)
        Dim result As New HashSet(Of Integer)
        Using picture As New Bitmap(path)
            For y As Integer = 0 To picture.Height - 1
                For x As Integer = 0 To picture.Width - 1
                    ' ToArgb keeps alpha, so the same RGB at two alphas counts as two colours.
                    result.Add(picture.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
        Return result
    End Function

    <Fact>
    Public Sub BmpSaves24BitOr8BitAsThePageSays()
        Dim bmp As New Bmp()
        ' Bytes 28 and 29 of a BMP hold its bits per pixel; 24-bit saves the picture as it is.
        Assert.True(BitConverter.ToInt16(File.ReadAllBytes(DecodeAndEncode(bmp, ImageFormat.Bmp, ".bmp")), 28) >= 24)
        ' Index 0 of the bit-depth list picks 8 bits, which the next line reads back from the
        ' header.
        Find(Of ComboBoxEx)(bmp, "cbBitDepth").SelectedIndex = 0
        Assert.Equal(8, BitConverter.ToInt16(File.ReadAllBytes(DecodeAndEncode(bmp, ImageFormat.Bmp, ".bmp")), 28))
    End Sub

    <Fact>
    Public Sub JpegSavesSmallerAtALowQuality()
        Dim jpeg As New Jpeg()
        ' A gradient gives the encoder detail to lose at low quality; pixel (10, 20), for example,
        ' is (40, 80, 200), and x * 4 stays within 252.
        Dim picture As New Bitmap(64, 64)
        For y As Integer = 0 To 63
            For x As Integer = 0 To 63
                picture.SetPixel(x, y, Color.FromArgb(x * 4, y * 4, (x * y) Mod 256))
            Next
        Next
        Dim folder As String = Files.Folder()
        ' This default-quality round trip runs before any option is touched.
        DecodeAndEncode(jpeg, ImageFormat.Jpeg, ".jpg")
        ' Setting the slider must move the numeric box, and the next steps check the reverse
        ' direction, so the two controls stay in step both ways.
        Find(Of Slider)(jpeg, "SliderQuality").Value = 95
        Assert.Equal(95, Find(Of IntegerInput)(jpeg, "uneQuality").Value)
        jpeg.Encode(IO.Path.Combine(folder, "high.jpg"), picture)
        Find(Of IntegerInput)(jpeg, "uneQuality").Value = 5
        Assert.Equal(5, Find(Of Slider)(jpeg, "SliderQuality").Value)
        jpeg.Encode(IO.Path.Combine(folder, "low.jpg"), picture)
        ' Only file lengths are compared: quality 5 must give fewer bytes than quality 95 for the
        ' same picture.
        Assert.True(New FileInfo(IO.Path.Combine(folder, "low.jpg")).Length < New FileInfo(IO.Path.Combine(folder, "high.jpg")).Length)
    End Sub

    <Fact>
    Public Sub PngSaves8Or24Or32BitAsThePageSays()
        Dim png As New Png()
        ' Byte 25 of a PNG is its colour type: 6 RGBA, 2 RGB, 3 palette.
        Assert.Equal(6, File.ReadAllBytes(DecodeAndEncode(png, ImageFormat.Png, ".png"))(25))
        ' Checking cb24 must clear cb32, so the depth boxes act as one choice.
        Find(Of CheckBoxX)(png, "cb24").Checked = True
        Assert.False(Find(Of CheckBoxX)(png, "cb32").Checked)
        ' A JPEG opened here has no resolution (0 dpi).
        Dim folder As String = Files.Folder()
        Picture().Save(IO.Path.Combine(folder, "made.jpg"), ImageFormat.Jpeg)
        ' The picture comes from the Jpeg decoder, so Png must also save a picture that has no
        ' resolution.
        Assert.True(png.Encode(IO.Path.Combine(folder, "rgb.png"), New Jpeg().Decode(IO.Path.Combine(folder, "made.jpg"))))
        Assert.Equal(2, File.ReadAllBytes(IO.Path.Combine(folder, "rgb.png"))(25))
        ' With cb8 the PNG is paletted, and the blue corner at (3, 1) must still come back exact,
        ' with tolerance 0.
        Find(Of CheckBoxX)(png, "cb8").Checked = True
        Dim saved As String = DecodeAndEncode(png, ImageFormat.Png, ".png")
        Assert.Equal(3, File.ReadAllBytes(saved)(25))
        AssertColor(Color.Blue, New Bitmap(saved).GetPixel(3, 1))
    End Sub

    <Fact>
    Public Sub GifSavesWithEachPaletteAColourCountAndATransparentColour()
        Dim gif As New Gif()
        Assert.Equal("256", Find(Of ComboBoxEx)(gif, "UceMaxColors").Text)
        Dim webSafe As String = DecodeAndEncode(gif, ImageFormat.Gif, ".gif")
        ' With the first palette and 256 colours, red, blue and grey all come back, giving exactly
        ' three.
        Assert.Equal(3, Colours(webSafe).Count)
        Find(Of ComboBoxEx)(gif, "UcePalette").SelectedIndex = 1
        ' Palette index 1 must keep every written colour inside the set that WindowsPalette
        ' builds.
        Assert.True(Colours(DecodeAndEncode(gif, ImageFormat.Gif, ".gif")).All(Function(c) WindowsPalette.Contains(c)))
        Find(Of ComboBoxEx)(gif, "UcePalette").SelectedIndex = 2
        ' Index 2 allows up to 8 per channel of drift in the blue corner.
        AssertColor(Color.Blue, New Bitmap(DecodeAndEncode(gif, ImageFormat.Gif, ".gif")).GetPixel(3, 1), 8)
        Find(Of ComboBoxEx)(gif, "UcePalette").SelectedIndex = 0
        ' Count index 7 leaves exactly two colours, so one of red, blue and grey is merged into
        ' another.
        Find(Of ComboBoxEx)(gif, "UceMaxColors").SelectedIndex = 7
        Assert.Equal(2, Colours(DecodeAndEncode(gif, ImageFormat.Gif, ".gif")).Count)
        Find(Of ComboBoxEx)(gif, "UceMaxColors").SelectedIndex = 0
        Find(Of CheckBoxX)(gif, "CbTransparent").Checked = True
        Find(Of ColorPickerButton)(gif, "CP").SelectedColor = Color.Gray
        ' libgdiplus's GIF writer keeps no transparent index, so the choice is read from the options.
        Dim options As Object = gif.EncoderOptions
        Assert.True(options.UseTransparency)
        Assert.Equal(Color.Gray, options.TransparentColor)
        DecodeAndEncode(gif, ImageFormat.Gif, ".gif")
        ' "None" saves the picture as it is; a 32-bit picture has no palette entries to make transparent.
        Find(Of ComboBoxEx)(gif, "UcePalette").SelectedIndex = 2
        ' Picture() is handed in as it is, with transparency still on, and Encode must still
        ' succeed.
        Assert.True(gif.Encode(IO.Path.Combine(Files.Folder(), "none.gif"), Picture()))
    End Sub

    ''' <summary>The colours of the Windows palette that the dithering quantizer uses.</summary>
    Private Shared ReadOnly Property WindowsPalette As HashSet(Of Integer)
        Get
            ' A new 8bpp indexed Bitmap carries GDI+'s default palette; each read builds a new
            ' bitmap and a new set.
            Return New HashSet(Of Integer)(New Bitmap(1, 1, PixelFormat.Format8bppIndexed).Palette.Entries.Select(Function(c) c.ToArgb()))
        End Get
    End Property

    <Fact>
    Public Sub TifOpensAndItsPageSetsItsOptions()
        Dim tif As New Tif()
        Dim folder As String = Files.Folder()
        Picture().Save(IO.Path.Combine(folder, "made.tif"), ImageFormat.Tiff)
        Dim decoded As Image = tif.Decode(IO.Path.Combine(folder, "made.tif"))
        AssertColor(Color.Blue, New Bitmap(decoded).GetPixel(3, 1))
        ' The MIME type that Encode hands to FindEncoder is one of the file's hidden strings, left
        ' blank, so no encoder is found.
        Assert.False(tif.Encode(IO.Path.Combine(folder, "saved.tif"), decoded))
        ' Single requires exactly one Panel on the page; the combo boxes inside it are told apart
        ' by item count, 5 and 2, not by name.
        Dim combos As ComboBoxEx() = tif.EncoderOptionsPage.Controls.OfType(Of Panel)().Single().Controls.OfType(Of ComboBoxEx)().ToArray()
        combos.Single(Function(c) c.Items.Count = 5).SelectedIndex = 2
        combos.Single(Function(c) c.Items.Count = 2).SelectedIndex = 1
        Dim options As Object = tif.EncoderOptions
        ' Index 2 of the five-item list must give Compression 5, and index 1 of the two-item list
        ' BitDepth 32, so the options hold values rather than list positions.
        Assert.Equal(5, CInt(options.Compression))
        Assert.Equal(32, CInt(options.BitDepth))
    End Sub

    ''' <summary>A placeable WMF, 150 x 75, whose red rectangle covers its top left.</summary>
    Friend Shared Function Wmf() As Byte()
        ' Bytes writes each Integer as four bytes and LE16 as two, so the header is 4 + 6 × 2 + 4
        ' = 20 bytes.
        Dim header As Byte() = Bytes(&H9AC6CDD7, LE16(0), LE16(0), LE16(0), LE16(150), LE16(75), LE16(1440), 0)
        Dim checksum As Integer = 0
        ' The XOR runs over the ten 16-bit words at offsets 0 to 18, which cover all 20 header
        ' bytes, and the result goes in as the next word.
        For i As Integer = 0 To 18 Step 2
            checksum = checksum Xor BitConverter.ToUInt16(header, i)
        Next
        Return Bytes(header, LE16(checksum), LE16(1), LE16(9), LE16(&H300), 40, LE16(1), 7, LE16(0),
                     5, LE16(&H20C), LE16(75), LE16(150), 5, LE16(&H20B), LE16(0), LE16(0),
                     7, LE16(&H2FC), LE16(0), &HFF, LE16(0), 4, LE16(&H12D), LE16(0),
                     7, LE16(&H41B), LE16(75), LE16(150), LE16(0), LE16(0), 3, LE16(0))
    End Function

    <Fact>
    Public Sub WmfAndEmfOpenButWriteNoOtherFormatUnderTheirName()
        Dim picture As Image = DecodeBytes(New Formats.Wmf(), "made.wmf", Wmf())
        Assert.Equal(New Size(150, 75), picture.Size)
        ' Pixel (2, 2) lies inside the red rectangle at the top left.
        AssertColor(Color.Red, CType(picture, Bitmap).GetPixel(2, 2))
        ' No metafile encoder is installed, so Encode fails and writes nothing.
        Dim saved As String = IO.Path.Combine(Files.Folder(), "saved.wmf")
        Assert.False(New Formats.Wmf().Encode(saved, picture))
        ' Checking the file confirms that a failed Encode leaves no partial file behind.
        Assert.False(File.Exists(saved))
        Dim emf As Byte() = Bytes(1, 88, 0, 0, 99, 49, 0, 0, 2646, 1323, &H464D4520, &H10000, 168, 5, LE16(2), LE16(0), 0, 0, 0, 1024, 768, 320, 240,
                                  39, 24, 1, 0, &HFF, 0, 37, 12, 1, 43, 24, 0, 0, 100, 50, 14, 20, 0, 16, 20)
        picture = DecodeBytes(New Emf(), "made.emf", emf)
        ' The EMF is only checked for decoding to something, not for its size or colours.
        Assert.NotNull(picture)
        saved = IO.Path.Combine(Files.Folder(), "saved.emf")
        Assert.False(New Emf().Encode(saved, picture))
        Assert.False(File.Exists(saved))
    End Sub

    <Fact>
    Public Sub AFileThatIsNotAPictureOpensAsNothingOrThroughDevIL()
        ' A String part becomes its ASCII bytes, which none of these decoders reads as a picture.
        Dim text As Byte() = Bytes("not a picture")
        For Each format As IDecoder In New IDecoder() {New Png(), New Tif(), New Emf(), New Formats.Wmf(), New Bmp(), New Jpeg()}
            ' Each of these decoders must return Nothing rather than throw; the file name ends
            ' with the format's Name.
            Assert.Null(DecodeBytes(format, "text" & DirectCast(format, IFormat).Name, text))
        Next
        ' GDI+ reads no Targa; ImageHelpers.LoadImage hands it on to DevIL.
        Dim folder As String = Files.Folder()
        Assert.True(New Formats.Tga().Encode(IO.Path.Combine(folder, "picture.tga"), Picture()))
        ' The Bmp decoder opens the .tga, which shows that decoding does not depend on which
        ' format's decoder is called.
        AssertColor(Color.Red, CType(New Bmp().Decode(IO.Path.Combine(folder, "picture.tga")), Bitmap).GetPixel(0, 0))
    End Sub

    <Fact>
    Public Sub EncodeReturnsFalseWhenTheFileCannotBeWritten()
        ' The "missing" folder is never created, so the write cannot succeed.
        Dim path As String = IO.Path.Combine(Files.Folder(), "missing", "picture")
        For Each format As IEncoder In New IEncoder() {New Bmp(), New Emf(), New Gif(), New Jpeg(), New Png(), New Formats.Wmf()}
            ' Each encoder must return False here rather than throw.
            Assert.False(format.Encode(path, Picture()))
        Next
    End Sub

End Class
