' Wraps DevIL.DevIL as a readable and writable format for Formats.Core. Decode returns
' LoadBitmap's result for a path, and Encode casts the Image to Bitmap and returns SaveBitmap's
' Boolean. The IFormat members supply a fixed name, suffix, description and flags. Unlike the
' other classes here, it names IFormat by its full Formats.Core path, which resolves to the same
' interface through the import.
Imports System.Drawing
Imports Formats.Core

Public Class Raw
	Implements Formats.Core.IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Errors from LoadBitmap propagate uncaught.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".raw")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			' Display text only; neither Decode nor Encode reads it.
			Return("A raw image file contains minimally processed data from the image sensor of a digital camera or image scanner. Raw files are so named because they are not yet processed and ready to be used with a bitmap graphics editor or printed. Normally, the image will be processed by a raw converter in a wide-gamut internal colorspace where precise adjustments can be made before conversion to an RGB file format such as TIFF or JPEG for storage, printing, or further manipulation.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.raw")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Raw Image File")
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

    ''' <summary>
    ''' The cast runs inside the Try, so an Image that is not a Bitmap yields False rather than an
    ''' InvalidCastException.
    ''' </summary>
    Public Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        Try

            Return(DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))

        Catch
            ' Any exception, from the cast or from SaveBitmap, becomes False.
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
	''' Constant False; nothing in this class builds options.
	''' </summary>
	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
