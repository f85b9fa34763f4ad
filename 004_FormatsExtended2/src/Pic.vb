' Declares a decode-only format: Decode forwards the path to DevIL.DevIL.LoadBitmap, and the
' IFormat members are constants, so there is no state or call order to keep.
Imports System.Drawing
Imports Formats.Core

Public Class Pic
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Load errors are not caught here.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
			Return(".pic")
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			Return("Default picture format for Macintosh operating systems before version OS X.")
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			' Three patterns separated by semicolons; DefaultExtension's .pic is the first.
			Return("*.pic;*.pct;*.pict")
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
            ' Short name string; Description carries the longer text.
            Return ("PIC")
		End Get
	End Property   

	''' <summary>
	''' Both transparency flags are False.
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

	''' <summary>
	''' IsLayered and IsVector are False as well.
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
