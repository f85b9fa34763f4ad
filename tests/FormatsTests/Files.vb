Imports Formats.Core

''' <summary>Pictures and files that the tests make.</summary>
Module Files

    ''' <summary>A new empty folder for one test's files.</summary>
    Function Folder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "formats-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>4 x 2: red at the top left, blue at the bottom right, the rest grey.</summary>
    Function Picture() As Bitmap
        Dim result As New Bitmap(4, 2)
        For y As Integer = 0 To 1
            For x As Integer = 0 To 3
                result.SetPixel(x, y, Color.Gray)
            Next
        Next
        result.SetPixel(0, 0, Color.Red)
        result.SetPixel(3, 1, Color.Blue)
        Return result
    End Function

    ''' <summary>Saves Picture() through the format's own Encode, opens it with its Decode.</summary>
    Function RoundTrip(ByVal format As IEncoder, ByVal extension As String) As Bitmap
        Dim path As String = IO.Path.Combine(Folder(), "picture" & extension)
        Assert.True(format.Encode(path, Picture()))
        Dim result As Bitmap = CType(DirectCast(format, IDecoder).Decode(path), Bitmap)
        Assert.Equal(New Size(4, 2), result.Size)
        Return result
    End Function

    Sub AssertColor(ByVal expected As Color, ByVal actual As Color, Optional ByVal tolerance As Integer = 0)
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) <= tolerance AndAlso Math.Abs(CInt(expected.G) - actual.G) <= tolerance AndAlso Math.Abs(CInt(expected.B) - actual.B) <= tolerance,
                    String.Format("expected {0}, got {1}", expected, actual))
    End Sub

    ''' <summary>Writes the bytes, then decodes the file with the format.</summary>
    Function DecodeBytes(ByVal format As IDecoder, ByVal name As String, ByVal data As Byte()) As Bitmap
        Dim path As String = IO.Path.Combine(Folder(), name)
        File.WriteAllBytes(path, data)
        Return CType(format.Decode(path), Bitmap)
    End Function

    ''' <summary>Bytes in order: a Byte, an Integer as 4 bytes little-endian, a String as ASCII, or an array.</summary>
    Function Bytes(ByVal ParamArray parts As Object()) As Byte()
        Dim stream As New MemoryStream()
        For Each part As Object In parts
            Dim chunk As Byte()
            If TypeOf part Is Byte Then
                chunk = New Byte() {CByte(part)}
            ElseIf TypeOf part Is Integer Then
                chunk = BitConverter.GetBytes(CInt(part))
            ElseIf TypeOf part Is String Then
                chunk = Text.Encoding.ASCII.GetBytes(CStr(part))
            Else
                chunk = CType(part, Byte())
            End If
            stream.Write(chunk, 0, chunk.Length)
        Next
        Return stream.ToArray()
    End Function

    Function LE16(ByVal value As Integer) As Byte()
        Return New Byte() {CByte(value And 255), CByte(value >> 8 And 255)}
    End Function

    Function BE16(ByVal value As Integer) As Byte()
        Return New Byte() {CByte(value >> 8 And 255), CByte(value And 255)}
    End Function

    Function BE32(ByVal value As Integer) As Byte()
        Return New Byte() {CByte(value >> 24 And 255), CByte(value >> 16 And 255), CByte(value >> 8 And 255), CByte(value And 255)}
    End Function

End Module
