' Describes a decode-only format whose reading is handed to DevIL.DevIL.LoadBitmap. All IFormat
' members return fixed values, and there is no state.
Imports System.Drawing
Imports Formats.Core

Public Class Pcd
	Implements IFormat
    Implements IDecoder

	#Region "IDecoder Members"

	Public Function Decode(ByVal aFileName As String) As Image Implements IDecoder.Decode

		' Returns the loader's result as it is; any exception propagates.
		Return(DevIL.DevIL.LoadBitmap(aFileName))

	End Function

	#End Region

	#Region "IFormat Members"

	Public ReadOnly Property DefaultExtension() As String Implements IFormat.DefaultExtension
		Get
            Return (".pcd")      
		End Get
	End Property   

	Public ReadOnly Property Description() As String Implements IFormat.Description
		Get
			' Short display text; it has no effect on decoding.
			Return("Proprietary Kodak format, lossy, 24-bit color.")   
		End Get
	End Property   

	Public ReadOnly Property Extensions() As String Implements IFormat.Extensions
		Get
			' One pattern, agreeing with DefaultExtension's suffix.
			Return("*.pcd")         
		End Get
	End Property   

	Public ReadOnly Property Name() As String Implements IFormat.Name
		Get
            ' Display name; it is constant and independent of the file.
            Return ("ImagePac Photo CD")   
		End Get
	End Property   

	''' <summary>
	''' The transparency, layer and vector flags in this class are all False.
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
