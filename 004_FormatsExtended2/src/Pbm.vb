' Wraps DevIL.DevIL for a readable and writable format. Decode forwards a path to LoadBitmap,
' Encode casts an Image to Bitmap and forwards it to SaveBitmap, and the IFormat members are
' constants. Instances keep no state between calls.
Imports System.Drawing
Imports Formats.Core

Public Class Pbm
	Implements IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' There is no Try here, so load errors reach the caller.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".pbm")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
            Return ("A simple black and white graphics format. It uses 1 bit per pixel. It is related to the PGM (grayscale) and PPM (color) graphics file formats.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
            ' Two patterns. The Pgm and Ppm classes also return *.pnm, so a .pnm file matches all
            ' three formats.
            Return ("*.pbm;*.pnm")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Portable Bitmap")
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

            ' The CType cast throws InvalidCastException for an Image that is not a Bitmap; that
            ' exception and any SaveBitmap exception land in the Catch.
            Return (DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))


		Catch
			' False covers both a failed save and any exception.
			Return(False)
		End Try

	End Function

	Public ReadOnly Property EncoderOptions() As Core.IEncoderOptions Implements Core.IEncoder.EncoderOptions
		Get

		End Get
	End Property

	Public ReadOnly Property EncoderOptionsPage() As System.Windows.Forms.UserControl Implements IEncoder.EncoderOptionsPage
		Get
			' Returns Nothing explicitly, consistent with HasOptions being False.
			Return(Nothing)
		End Get
	End Property

	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
