' Registers a readable and writable format with the Formats.Core interfaces. Decode and Encode
' both delegate to DevIL.DevIL with the file path, and the remaining members return constants, so
' instances hold no state. Encode turns any failure into False rather than an exception, while
' Decode lets errors propagate.
Imports System.Drawing
Imports Formats.Core

Public Class Dds
	Implements IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

	''' <summary>
	''' There is no casting or error handling: the result of LoadBitmap is returned as it is.
	''' </summary>
	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		Return ( DevIL.DevIL.LoadBitmap(aFileName) )

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".dds")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("The DirectDraw Surface (.dds) file format, from Microsoft, is used for storing textures and cubic environment maps, both compressed and uncompressed. This makes the format useful for storing DXTn compressed data used in GPUs and consoles like the Playstation 3 and XBox.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.dds")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("DirectDraw Surface")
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
    ''' Converts the Image to Bitmap before saving. An Image that is not a Bitmap, such as a
    ''' Metafile, makes CType throw, and the Catch reports that as False.
    ''' </summary>
    Public Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        Try

            Return(DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))

        Catch
            ' Every exception from the cast or the save collapses to False, so callers cannot tell
            ' the cause.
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
	''' Constant False; the class builds no options object or options page.
	''' </summary>
	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
