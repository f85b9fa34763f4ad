Namespace Formats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JpegEncoderOptionsPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents SliderQuality As DevComponents.DotNetBar.Controls.Slider
    Friend WithEvents QualityInput As DevComponents.Editors.IntegerInput

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SliderQuality = New DevComponents.DotNetBar.Controls.Slider
        Me.QualityInput = New DevComponents.Editors.IntegerInput
        CType(Me.QualityInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SliderQuality
        '
        Me.SliderQuality.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SliderQuality.FocusCuesEnabled = False
        Me.SliderQuality.LabelWidth = 45
        Me.SliderQuality.Location = New System.Drawing.Point(0, 12)
        Me.SliderQuality.Name = "SliderQuality"
        Me.SliderQuality.Size = New System.Drawing.Size(204, 34)
        Me.SliderQuality.TabIndex = 0
        Me.SliderQuality.Text = "Quality"
        Me.SliderQuality.TextColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.SliderQuality.Value = 75
        '
        'QualityInput
        '
        Me.QualityInput.AllowEmptyState = False
        Me.QualityInput.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.QualityInput.AutoOverwrite = True
        Me.QualityInput.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.QualityInput.Location = New System.Drawing.Point(210, 18)
        Me.QualityInput.MaxValue = 100
        Me.QualityInput.MinValue = 0
        Me.QualityInput.Name = "uneQuality"
        Me.QualityInput.ShowUpDown = True
        Me.QualityInput.Size = New System.Drawing.Size(61, 20)
        Me.QualityInput.TabIndex = 1
        '
        'JpegEncoderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.QualityInput)
        Me.Controls.Add(Me.SliderQuality)
        Me.Name = "JpegEncoderOptionsPage"
        Me.Size = New System.Drawing.Size(274, 53)
        CType(Me.QualityInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
