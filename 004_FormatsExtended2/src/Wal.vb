' Declares a decode-only format. DevIL.DevIL.LoadBitmap does all the reading, called once per
' Decode with the given path, and the IFormat members return constants with no shared state.
Imports System.Drawing
Imports Formats.Core

Public Class Wal
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' The loader's result or exception passes straight to the caller.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function
	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".wal")               
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			' Descriptive text for display; no member reads it.
			Return("Quake II, released on December 6, 1997, is a first person shooter computer game developed by id Software and distributed by Activision. It is not a sequel to Quake; it merely uses the name of the former game for commercial purposes.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			' A single wildcard pattern for the DefaultExtension suffix.
			Return("*.wal")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			' Constant display name.
			Return("Quake2 Texture")   
		End Get
	End Property   

	''' <summary>
	''' All four capability flags in this class are False.
	''' </summary>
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
