' Supports reading and writing one format through DevIL.DevIL. Decode returns LoadBitmap's result
' for a path, and Encode casts the Image to Bitmap and returns SaveBitmap's Boolean. Name and
' Description return the same text. The class holds no fields, so Encode and Decode need no set-up
' or order.
Imports System.Drawing
Imports Formats.Core

Public Class Pal
	Implements IFormat
    Implements IEncoder
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Exceptions from LoadBitmap are not caught, in contrast to Encode.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
            Return (".pal")   
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("Palette")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.pal")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Palette")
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
    ''' Returns True or False as SaveBitmap does. When aImage is not a Bitmap, the cast throws and
    ''' the Catch yields False, so a caller never sees an exception from this method.
    ''' </summary>
    Public Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean Implements IEncoder.Encode

        Try

            Return (DevIL.DevIL.SaveBitmap(aFileName, CType(aImage, Bitmap)))

        Catch
            Return (False)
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
	''' Constant False; the class creates no options object or page.
	''' </summary>
	Public ReadOnly Property HasOptions() As Boolean Implements IEncoder.HasOptions
		Get
			Return(False)
		End Get
	End Property

	#End Region

End Class
