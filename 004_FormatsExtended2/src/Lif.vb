' Registers a decode-only format: Decode passes the file path to DevIL.DevIL.LoadBitmap unchanged,
' and the IFormat members are fixed strings and flags. The class keeps no state.
Imports System.Drawing
Imports Formats.Core

Public Class Lif
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Whatever LoadBitmap returns or throws passes straight to the caller.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".lif")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			' Descriptive text only; nothing in the class reads it.
			Return("Homeworld is a real-time strategy (RTS) computer game released in 1999 developed by Relic Entertainment and published by Sierra Entertainment. It is best known for its full three-dimensional movement and engrossing storyline.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			' A single pattern, matching DefaultExtension with a leading wildcard.
			Return("*.lif")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Homeworld Layered Image")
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
	''' Fixed at False; no member inspects the file to change it.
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
