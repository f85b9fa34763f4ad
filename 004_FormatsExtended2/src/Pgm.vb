' Wraps DevIL.DevIL to read and write one format. Decode and Encode each pass the file name
' straight through. Encode first casts the Image to Bitmap and converts every failure to False,
' while Decode lets failures propagate. The IFormat and HasOptions members are constants, so the
' class holds no state.
Imports System.Drawing
Imports Formats.Core

Public Class Pgm
	Implements IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

    Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

        ' Returns LoadBitmap's result without checks.
        Return (DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".pgm")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
            Return ("A simple gray scale graphics format. It uses 8 bits per pixel. Unlike most graphics file formats, a PGM file is plain text and can be processed with text processing tools. It is related to the PBM (black and white) and PPM (color) graphics file formats.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
            ' The *.pnm pattern also appears in Pbm and Ppm, so one file name can match three
            ' format classes.
            Return ("*.pgm;*.pnm")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Portable Graymap")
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

            ' aImage must be a Bitmap at run time; otherwise the cast throws and Encode returns
            ' False without calling SaveBitmap.
            Return (DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))

		Catch
			' Any exception becomes False.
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
	''' Constant False; no options object or page is built.
	''' </summary>
	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
