' Stand-in for the .NET wrapper of the DevIL image library that the formats call, which no
' registry serves: its two calls only, handing on to DevIL itself (libIL.so.1, Debian's libdevil1c2).
Namespace DevIL

    Public NotInheritable Class DevIL

        Private Const IL_COLOUR_INDEX As Integer = &H1900
        Private Const IL_RGBA As Integer = &H1908
        Private Const IL_BGRA As Integer = &H80E1
        Private Const IL_UNSIGNED_BYTE As Integer = &H1401
        Private Const IL_PAL_BGRA32 As Integer = &H406
        Private Const IL_DOOM As Integer = &H422
        Private Const IL_RAW As Integer = &H430
        Private Const IL_ORIGIN_UPPER_LEFT As Integer = &H602
        Private Const IL_FILE_OVERWRITE As Integer = &H620
        Private Const IL_IMAGE_WIDTH As Integer = &HDE4
        Private Const IL_IMAGE_HEIGHT As Integer = &HDE5
        Private Const IL_PALETTE_NUM_COLS As Integer = &HDEF
        Private Const IL_IMAGE_ORIGIN As Integer = &HDFE

        Private Declare Ansi Sub ilInit Lib "libIL.so.1" ()
        Private Declare Ansi Function ilEnable Lib "libIL.so.1" (ByVal mode As Integer) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Sub ilGenImages Lib "libIL.so.1" (ByVal count As Integer, ByRef id As Integer)
        Private Declare Ansi Sub ilBindImage Lib "libIL.so.1" (ByVal id As Integer)
        Private Declare Ansi Sub ilDeleteImages Lib "libIL.so.1" (ByVal count As Integer, ByRef id As Integer)
        Private Declare Ansi Function ilGetError Lib "libIL.so.1" () As Integer
        Private Declare Ansi Function ilGetInteger Lib "libIL.so.1" (ByVal mode As Integer) As Integer
        Private Declare Ansi Function ilGetData Lib "libIL.so.1" () As IntPtr
        Private Declare Ansi Function ilGetPalette Lib "libIL.so.1" () As IntPtr
        Private Declare Ansi Function ilLoadImage Lib "libIL.so.1" (ByVal fileName As String) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Function ilLoad Lib "libIL.so.1" (ByVal type As Integer, ByVal fileName As String) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Function ilLoadPal Lib "libIL.so.1" (ByVal fileName As String) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Function ilSaveImage Lib "libIL.so.1" (ByVal fileName As String) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Function ilConvertImage Lib "libIL.so.1" (ByVal format As Integer, ByVal type As Integer) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Sub ilRegisterOrigin Lib "libIL.so.1" (ByVal origin As Integer)
        Private Declare Ansi Function ilConvertPal Lib "libIL.so.1" (ByVal format As Integer) As <MarshalAs(UnmanagedType.U1)> Boolean
        Private Declare Ansi Function ilTexImage Lib "libIL.so.1" (ByVal width As Integer, ByVal height As Integer, ByVal depth As Integer, ByVal channels As Byte, ByVal format As Integer, ByVal type As Integer, ByVal data As Byte()) As <MarshalAs(UnmanagedType.U1)> Boolean

        ' libIL keeps one current image for the whole process, so each call holds it alone.
        Private Shared ReadOnly Gate As New Object()

        Shared Sub New()
            ilInit()
            ilEnable(IL_FILE_OVERWRITE)
        End Sub

        ''' <summary>
        ''' Opens the file with libIL, the reader chosen by its extension, and returns its picture as
        ''' a 32-bit Bitmap, top row first. Throws when libIL can't read it.
        ''' </summary>
        Public Shared Function LoadBitmap(ByVal path As String) As Bitmap
            SyncLock Gate
                Dim id As Integer = NewImage()
                Try
                    Dim loaded As Boolean
                    Select Case IO.Path.GetExtension(path).ToLowerInvariant()
                        Case ".raw"
                            loaded = ilLoad(IL_RAW, path)
                        Case ".lmp"
                            loaded = ilLoad(IL_DOOM, path)
                        Case ".pal"
                            ' A picture of the palette's colours, one pixel a colour.
                            If ilTexImage(1, 1, 1, 1, IL_COLOUR_INDEX, IL_UNSIGNED_BYTE, New Byte() {0}) AndAlso ilLoadPal(path) AndAlso ilConvertPal(IL_PAL_BGRA32) Then
                                Return ToBitmap(ilGetPalette(), ilGetInteger(IL_PALETTE_NUM_COLS), 1, True)
                            End If
                        Case ".cut"
                            ' A Dr. Halo picture keeps its palette in the .pal of the same name.
                            Dim palette As String = IO.Path.ChangeExtension(path, ".pal")
                            loaded = ilLoadImage(path) AndAlso (Not File.Exists(palette) OrElse ilLoadPal(palette))
                        Case Else
                            loaded = ilLoadImage(path)
                    End Select
                    If loaded AndAlso ilConvertImage(IL_BGRA, IL_UNSIGNED_BYTE) Then
                        Return ToBitmap(ilGetData(), ilGetInteger(IL_IMAGE_WIDTH), ilGetInteger(IL_IMAGE_HEIGHT), ilGetInteger(IL_IMAGE_ORIGIN) = IL_ORIGIN_UPPER_LEFT)
                    End If
                    Throw New IOException(String.Format("DevIL could not load {0} (error 0x{1:X4}).", path, ilGetError()))
                Finally
                    ilDeleteImages(1, id)
                End Try
            End SyncLock
        End Function

        ''' <summary>
        ''' Saves the picture with libIL, the writer chosen by the file's extension. True when libIL
        ''' wrote the file.
        ''' </summary>
        Public Shared Function SaveBitmap(ByVal path As String, ByVal bitmap As Bitmap) As Boolean
            Dim width As Integer = bitmap.Width
            Dim height As Integer = bitmap.Height
            Dim data(width * height * 4 - 1) As Byte
            Dim bits As BitmapData = bitmap.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            For y As Integer = 0 To height - 1
                Marshal.Copy(IntPtr.Add(bits.Scan0, y * bits.Stride), data, y * width * 4, width * 4)
            Next
            bitmap.UnlockBits(bits)
            SyncLock Gate
                Dim id As Integer = NewImage()
                Try
                    If Not ilTexImage(width, height, 1, 4, IL_BGRA, IL_UNSIGNED_BYTE, data) Then Return False
                    ilRegisterOrigin(IL_ORIGIN_UPPER_LEFT)
                    ' A palette file holds the palette of libIL's own colour-index conversion; the
                    ' other writers get RGBA, which the raw writer stores as it is.
                    Dim palette As Boolean = IO.Path.GetExtension(path).ToLowerInvariant() = ".pal"
                    Return ilConvertImage(If(palette, IL_COLOUR_INDEX, IL_RGBA), IL_UNSIGNED_BYTE) AndAlso ilSaveImage(path)
                Finally
                    ilDeleteImages(1, id)
                End Try
            End SyncLock
        End Function

        ''' <summary>Makes and binds a new libIL image, with no error left from an earlier call.</summary>
        Private Shared Function NewImage() As Integer
            Do While ilGetError() <> 0
            Loop
            Dim id As Integer
            ilGenImages(1, id)
            ilBindImage(id)
            Return id
        End Function

        ''' <summary>Copies BGRA rows into a new 32-bit Bitmap, top row first.</summary>
        Private Shared Function ToBitmap(ByVal data As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal topFirst As Boolean) As Bitmap
            Dim result As New Bitmap(width, height, PixelFormat.Format32bppArgb)
            Dim bits As BitmapData = result.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim row(width * 4 - 1) As Byte
            For y As Integer = 0 To height - 1
                Marshal.Copy(IntPtr.Add(data, y * row.Length), row, 0, row.Length)
                Marshal.Copy(row, 0, IntPtr.Add(bits.Scan0, If(topFirst, y, height - 1 - y) * bits.Stride), row.Length)
            Next
            result.UnlockBits(bits)
            Return result
        End Function

    End Class

End Namespace
