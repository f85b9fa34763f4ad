' Links a quality slider and a numeric input to the Quality of a JpegEncoderOptions object,
' keeping the two controls equal and writing each change into the options. Prepare must run before
' user edits take effect; until then every ValueChanged event is ignored.
Imports Codecs
Namespace Formats
Public Class JpegEncoderOptionsPage

    Private _JpegOptions As JpegEncoderOptions
    Private _UpdatingControls As Boolean = False
    Private _SuppressControlEvents As Boolean = True

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub Prepare(ByRef Options As IEncoderOptions)
        ' Throws InvalidCastException if the options are not JpegEncoderOptions.
        _JpegOptions = DirectCast(Options, JpegEncoderOptions)

        ' Prepare controls
        _UpdatingControls = True
        SliderQuality.Value = _JpegOptions.Quality
        QualityInput.Value = _JpegOptions.Quality
        _UpdatingControls = False

        _SuppressControlEvents = False
    End Sub

    Private Sub SliderQuality_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderQuality.ValueChanged
        If _SuppressControlEvents Then Exit Sub
        If _UpdatingControls Then Exit Sub
        ' Set before changing the other control so its ValueChanged returns early instead of
        ' echoing the change back.
        _UpdatingControls = True
        QualityInput.Value = SliderQuality.Value
        _JpegOptions.Quality = CInt(SliderQuality.Value)
        _UpdatingControls = False

    End Sub

    Private Sub QualityInput_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QualityInput.ValueChanged
        If _SuppressControlEvents Then Exit Sub
        If _UpdatingControls Then Exit Sub
        _UpdatingControls = True
        SliderQuality.Value = CInt(QualityInput.Value)
        _JpegOptions.Quality = CInt(QualityInput.Value)
        _UpdatingControls = False
    End Sub
End Class
End Namespace
