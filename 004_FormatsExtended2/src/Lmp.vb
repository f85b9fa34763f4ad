' Lets the host read one more bitmap format without any decoding code of its own. Decode delegates
' to DevIL.DevIL.LoadBitmap, and the IFormat properties give the format's name, suffix and fixed
' capability flags. There are no fields, so the members are independent of each other and of call
' order.
Imports System.Drawing
Imports Formats.Core

Public Class Lmp
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' aFileName goes to LoadBitmap without checks here.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			' Leading-dot form, unlike the wildcard form returned by Extensions.
			Return(".lmp")           
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("Doom (or DOOM) is a 1993 computer game by id Software that is among the landmark titles in the first-person shooter genre. It is widely recognized for its pioneering use of immersive 3D graphics, networked multiplayer gaming on the PC platform, and the support for players to create custom expansions (WADs).")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			Return("*.lmp")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
			Return("Doom Walls / Flats")
		End Get
	End Property   

	''' <summary>
	''' Both transparency flags are False, so the format reports no alpha and no palette-index
	''' transparency.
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
