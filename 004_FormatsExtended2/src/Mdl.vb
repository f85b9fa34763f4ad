' Adds a decode-only entry to the Formats.Core format set. All loading is done by
' DevIL.DevIL.LoadBitmap, called once per Decode with the given path; the rest of the class is
' constant metadata with no shared state.
Imports System.Drawing
Imports Formats.Core

Public Class Mdl
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Nothing is cached: each call loads the file again through LoadBitmap.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
            Return (".mdl")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			' Free-form text for display; Decode does not depend on it.
			Return("Half-Life, often abbreviated as HL or HL1, is a sci-fi first-person shooter computer game developed by Valve Software, first released by Sierra Studios on November 19, 1998. Designed for PCs running Microsoft Windows, the game uses a heavily modified version of the Quake engine, called GoldSrc.")
		End Get
	End Property   

	''' <summary>
	''' Same suffix as DefaultExtension, written as a wildcard pattern.
	''' </summary>
	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.mdl")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Half-Life Model")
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
	''' Both structure flags, IsLayered and IsVector, are constant False.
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
