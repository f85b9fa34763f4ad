' Copies an EncoderOptionsData object into GIF option controls and writes each user edit back into
' that same object. Prepare must run first: it casts the options, loads the colour count,
' quantization level and transparency into the controls, and only then clears the flags that keep
' the change handlers idle. Each handler returns early while preparing or while another change is
' in progress, then updates one option field.
Imports Codecs

Namespace Formats
Public Class GifEncoderOptionsPage
    Private _CurrentOptions As EncoderOptionsData
    Private _IsChanging As Boolean = False
    ''' <summary>
    ''' Starts True so that control events raised before Prepare finishes are ignored.
    ''' </summary>
    Private _IsPreparing As Boolean = True

    Public Sub Prepare(ByRef options As IEncoderOptions)
        ' The cast throws if the options object is not an EncoderOptionsData.
        _CurrentOptions = CType(options, EncoderOptionsData)
        _IsChanging = True

        ' The index falls as the count rises, with 256 at index 0 and 2 at index 7, so the list
        ' runs from most to fewest colours; any other count leaves the selection as it was.
        Select Case _CurrentOptions.ColorCount
            Case 2 : Me.UceMaxColors.SelectedIndex = 7
            Case 4 : Me.UceMaxColors.SelectedIndex = 6
            Case 8 : Me.UceMaxColors.SelectedIndex = 5
            Case 16 : Me.UceMaxColors.SelectedIndex = 4
            Case 32 : Me.UceMaxColors.SelectedIndex = 3
            Case 64 : Me.UceMaxColors.SelectedIndex = 2
            Case 128 : Me.UceMaxColors.SelectedIndex = 1
            Case 256 : Me.UceMaxColors.SelectedIndex = 0
        End Select

        ' Only Low enables the colour-count list, which matches the rule in
        ' UcePalette_SelectedIndexChanged.
        Select Case _CurrentOptions.Quantization
            Case QualityLevel.Low
                Me.UcePalette.SelectedIndex = 0
                Me.UceMaxColors.Enabled = True
            Case QualityLevel.Medium
                Me.UcePalette.SelectedIndex = 1
                Me.UceMaxColors.Enabled = False
            Case QualityLevel.High
                Me.UcePalette.SelectedIndex = 2
                Me.UceMaxColors.Enabled = False
        End Select

        Me.CbTransparent.Checked = _CurrentOptions.UseTransparency
        Me.CP.SelectedColor = _CurrentOptions.TransparentColor
        Me.CP.Visible = _CurrentOptions.UseTransparency

        _IsChanging = False
        _IsPreparing = False
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CbTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbTransparent.CheckedChanged
        If _IsPreparing Then Exit Sub
        If _IsChanging Then Exit Sub

        _IsChanging = True
        Me.CP.Visible = Me.CbTransparent.Checked
        _CurrentOptions.UseTransparency = Me.CbTransparent.Checked
        _IsChanging = False
    End Sub

    Private Sub UcePalette_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UcePalette.SelectedIndexChanged
        If _IsPreparing Then Exit Sub
        If _IsChanging Then Exit Sub

        _IsChanging = True
        Me.UceMaxColors.Enabled = (Me.UcePalette.SelectedIndex = 0)
        ' The index is cast straight to QualityLevel, so the list order must match the enum's
        ' underlying values.
        _CurrentOptions.Quantization = CType(Me.UcePalette.SelectedIndex, QualityLevel)
        _IsChanging = False
    End Sub

    Private Sub UceMaxColors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UceMaxColors.SelectedIndexChanged
        If _IsPreparing Then Exit Sub
        If _IsChanging Then Exit Sub

        _IsChanging = True
        ' The count is parsed from the selected item's text, so an item reading 64 stores 64; text
        ' that is not an integer makes CInt throw.
        _CurrentOptions.ColorCount = CInt(CType(Me.UceMaxColors.Items(Me.UceMaxColors.SelectedIndex), DevComponents.Editors.ComboItem).Text)
        _IsChanging = False
    End Sub
    Private Sub CP_SelectedColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CP.SelectedColorChanged
        If _IsPreparing Then Exit Sub
        If _IsChanging Then Exit Sub

        _IsChanging = True
        _CurrentOptions.TransparentColor = CP.SelectedColor
        _IsChanging = False
    End Sub
End Class
End Namespace
