' Describes a read-only image format to the Formats.Core interfaces: the IFormat properties are
' constant metadata, and Decode passes a path straight to DevIL.DevIL.LoadBitmap. No state is
' kept, so members can be called in any order and on any instance.
Imports System.Drawing
Imports Formats.Core

Public Class Cut
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	''' <summary>
	''' Returns whatever LoadBitmap yields for the path. There is no Try here, so any exception from
	''' the load reaches the caller, unlike the Encode methods of the writable formats.
	''' </summary>
	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		Return ( DevIL.DevIL.LoadBitmap(aFileName) )

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".cut")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("The Dr. Halo file format is a device-independent interchange format used for transporting image data from one hardware environment or operating system to another. This format is associated with the HALO Image File Format Library, the Dr. Halo III paint program, and other software applications written and marketed by Media Cybernetics.")
		End Get
	End Property   

	''' <summary>
	''' This is the wildcard pattern form, while DefaultExtension carries only the dotted suffix;
	''' here both name the same suffix.
	''' </summary>
	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.cut")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Dr. Halo Cut File")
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

End Class
