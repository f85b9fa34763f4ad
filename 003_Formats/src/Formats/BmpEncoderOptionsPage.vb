' Shows a BmpEncoderOptions in a combo box, where index 0 means Bits8 and 1 means Bits24, and
' writes the user's choice back to that shared object. Prepare must run before any selection is
' handled, because it binds Opts.
Imports Formats
Namespace Formats
Public Class BmpEncoderOptionsPage
    Dim Opts As BmpEncoderOptions
    Dim _Updating As Boolean = False
    Dim _firstUpdate As Boolean = True

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Sub Prepare(ByRef Options As IEncoderOptions)
        Opts = Options
        _Updating = True
        Select Case Opts.BitDepth
            Case BmpEncoderOptions.BmpBitDepth.Bits8
                Me.BitDepthBox.SelectedIndex = 0
            Case BmpEncoderOptions.BmpBitDepth.Bits24
                Me.BitDepthBox.SelectedIndex = 1
        End Select
        _Updating = False
        _firstUpdate = False
    End Sub
    Private Sub BitDepthBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BitDepthBox.SelectedIndexChanged
        ' _firstUpdate stays True until Prepare has bound Opts, so earlier selection events are
        ' ignored. _Updating drops the event that Prepare's own index change raises.
        If _firstUpdate Then Exit Sub
        If _Updating Then Exit Sub
        _Updating = True
        Select Case Me.BitDepthBox.SelectedIndex
            Case 0
                Opts.BitDepth = BmpEncoderOptions.BmpBitDepth.Bits8
            Case 1
                Opts.BitDepth = BmpEncoderOptions.BmpBitDepth.Bits24
        End Select
        _Updating = False
    End Sub
End Class
End Namespace
