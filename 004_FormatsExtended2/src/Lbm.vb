' Describes a read-only image format: Decode forwards the path to DevIL.DevIL.LoadBitmap and
' returns its result, and every other member returns a constant. No fields exist, so there is no
' shared state or call order.
Imports System.Drawing
Imports Formats.Core

Public Class Lbm
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Exceptions from the load are not caught here and reach the caller.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".lbm")
		End Get
	End Property
   
	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("Interchange File Format (IFF), is a generic file format originally introduced by the Electronic Arts company in 1985 (in cooperation with Commodore-Amiga) in order to ease transfer of data between software products produced by different companies.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
            ' Three semicolon-separated patterns. The first matches DefaultExtension, and the
            ' other two cover further suffixes for the same format.
            Return ("*.lbm;*.iff;*.ilbm")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Interlaced Bitmap")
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

	''' <summary>
	''' Constant False, like both transparency flags.
	''' </summary>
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

End Class
