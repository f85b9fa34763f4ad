' Loads images through GDI+ and, when that throws, through DevIL; it also finds an installed GDI+
' encoder by MIME type and builds an indexed palette sized to a colour count. The functions share
' no state, and the format classes call them to decode and save.
Imports System.Drawing.Imaging
Imports System.IO

Namespace Codecs
Friend Module ImageHelpers
    ''' <summary>
    ''' Returns a clone of the stream-backed bitmap, and disposes the stream and the original before
    ''' returning. On any exception it releases what was created, then tries DevIL.DevIL.LoadBitmap,
    ''' and returns Nothing if that also throws.
    ''' </summary>
    Friend Function LoadImage(ByVal Filename As String) As Image
        Dim Result As Bitmap
        Dim ResultClone As Bitmap
        Dim fileStream As FileStream
        Dim Failed As Boolean = False
        Try
            fileStream = New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Result = New Bitmap(fileStream)
            ResultClone = CType(Result.Clone, Bitmap)
            fileStream.Close()
            fileStream.Dispose()
            fileStream = Nothing
            Result.Dispose()
            Return ResultClone
        Catch
            Failed = True
            If Not fileStream Is Nothing Then
                fileStream.Close()
                fileStream.Dispose()
            End If
            If Not Result Is Nothing Then
                Result.Dispose()
            End If
            If Not ResultClone Is Nothing Then
                ResultClone.Dispose()
            End If
        End Try
        If Failed Then
            Try
                Return DevIL.DevIL.LoadBitmap(Filename)
            Catch ex As Exception
                Return Nothing
            End Try
        End If

    End Function
    ''' <summary>
    ''' Returns the first installed encoder whose MimeType equals the argument, or Nothing when none
    ''' matches.
    ''' </summary>
    Friend Function FindEncoder(ByVal mimeType As String) As ImageCodecInfo
        Dim j As Integer
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders
        For j = 0 To encoders.Length - 1
            If (encoders(j).MimeType = mimeType) Then
                Return encoders(j)
            End If
        Next j
        Return Nothing

    End Function
    ''' <summary>
    ''' A throwaway 1x1 bitmap is made only to read its palette. Two colours or fewer give 1bpp, 3
    ''' to 16 give 4bpp, and above 16 give 8bpp, so 16 gives 4bpp and 17 gives 8bpp.
    ''' </summary>
    Friend Function CreatePalette(ByVal ColorCount As Integer) As ColorPalette
        Dim tmpForm As PixelFormat = PixelFormat.Format1bppIndexed
        If ColorCount > 2 Then tmpForm = PixelFormat.Format4bppIndexed
        If ColorCount > 16 Then tmpForm = PixelFormat.Format8bppIndexed
        Dim tmpBmp As New Bitmap(1, 1, tmpForm)
        Dim tmpPal As Imaging.ColorPalette
        tmpPal = tmpBmp.Palette
        tmpBmp.Dispose()
        Return tmpPal
    End Function
End Module
End Namespace
