' Stand-in for the batch converter's plug-in contract (the converter is a host that is not
' rebuilt): the interfaces that the format plug-ins implement, with only the members they implement.

''' <summary>What a format tells the converter about itself.</summary>
Public Interface IFormat
    ReadOnly Property DefaultExtension As String
    ReadOnly Property Description As String
    ''' <summary>Wildcard patterns separated by ";", e.g. "*.jpg;*.jpeg".</summary>
    ReadOnly Property Extensions As String
    ReadOnly Property Name As String
    ReadOnly Property SupportsAlphaTransparency As Boolean
    ReadOnly Property SupportsIndexTransparency As Boolean
    ReadOnly Property IsLayered As Boolean
    ReadOnly Property IsVector As Boolean
End Interface

''' <summary>A format that opens files of its kind.</summary>
Public Interface IDecoder
    Function Decode(ByVal aFileName As String) As Image
End Interface

''' <summary>A format that saves pictures as its kind, with an optional options page.</summary>
Public Interface IEncoder
    Inherits IFormat
    Function Encode(ByVal aFileName As String, ByVal aImage As Image) As Boolean
    ReadOnly Property EncoderOptions As IEncoderOptions
    ReadOnly Property EncoderOptionsPage As System.Windows.Forms.UserControl
    ReadOnly Property HasOptions As Boolean
End Interface

''' <summary>The settings an encoder saves with.</summary>
Public Interface IEncoderOptions
    Event OptionsChanged()
End Interface
