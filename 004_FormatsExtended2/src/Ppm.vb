' Provides read and write support for one format by delegating to DevIL.DevIL. Decode hands the
' path to LoadBitmap, and Encode hands the path and the image, cast to Bitmap, to SaveBitmap.
' Every other member returns a constant, and with no fields there is no state shared between the
' two operations.
Imports System.Drawing
Imports Formats.Core

Public Class Ppm
	Implements IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

            ' There is no Try block, so a failing load raises to the caller instead of returning a
            ' value.
            Return (DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".ppm")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
            Return ("A simple color graphics format. It uses 24 bit per pixel, 8 for red, 8 for blue, and 8 for green. Unlike most graphics file formats, a PPM file is plain text and can be processed with text processing tools. It is related to the PBM (black and white) and PGM (grayscale) graphics file formats.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
            ' Pbm and Pgm return *.pnm as well, so the same .pnm file matches three classes.
            Return ("*.ppm;*.pnm")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Portable Pixmap")
		End Get
	End Property   

	Public ReadOnly Property SupportsAlphaTransparency() As Boolean Implements IFormat.SupportsAlphaTransparency
		Get
			Return(False)
		End Get
	End Property

	Public ReadOnly Property SupportsIndexTransparency() As Boolean Implements IFormat.SupportsIndexTransparency
		Get
			Return(False)
		End Get
	End Property

	Public ReadOnly Property IsLayered As Boolean Implements Core.IFormat.IsLayered
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property IsVector As Boolean Implements Core.IFormat.IsVector
		Get
			Return False
		End Get
	End Property

	#End Region

	#Region "IEncoder Members"

	Public Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

		Try

            ' Example: a Bitmap passes the cast and SaveBitmap's Boolean is returned; a Metafile
            ' fails the cast and the Catch returns False.
            Return (DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))

		Catch
			Return(False)
		End Try

	End Function

	Public ReadOnly Property EncoderOptions() As Core.IEncoderOptions Implements Core.IEncoder.EncoderOptions
		Get

		End Get
	End Property

	Public ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
		Get

		End Get
	End Property

	''' <summary>
	''' Constant False; the class makes no options object or page.
	''' </summary>
	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
