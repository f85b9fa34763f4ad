Namespace Formats
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class PngEncoderOptionsPage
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Me.EightBitOption = New DevComponents.DotNetBar.Controls.CheckBoxX()
      Me.TwentyFourBitOption = New DevComponents.DotNetBar.Controls.CheckBoxX()
      Me.ThirtyTwoBitOption = New DevComponents.DotNetBar.Controls.CheckBoxX()
      Me.SuspendLayout()
      '
      'EightBitOption
      '
      Me.EightBitOption.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.EightBitOption.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
      Me.EightBitOption.FocusCuesEnabled = False
      Me.EightBitOption.Location = New System.Drawing.Point(0, 0)
      Me.EightBitOption.Name = "cb8"
      Me.EightBitOption.Size = New System.Drawing.Size(63, 22)
      Me.EightBitOption.TabIndex = 0
      Me.EightBitOption.Text = "8-bit"
      '
      'TwentyFourBitOption
      '
      Me.TwentyFourBitOption.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.TwentyFourBitOption.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
      Me.TwentyFourBitOption.FocusCuesEnabled = False
      Me.TwentyFourBitOption.Location = New System.Drawing.Point(69, 0)
      Me.TwentyFourBitOption.Name = "cb24"
      Me.TwentyFourBitOption.Size = New System.Drawing.Size(63, 22)
      Me.TwentyFourBitOption.TabIndex = 1
      Me.TwentyFourBitOption.Text = "24-bit"
      '
      'ThirtyTwoBitOption
      '
      Me.ThirtyTwoBitOption.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.ThirtyTwoBitOption.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
      Me.ThirtyTwoBitOption.FocusCuesEnabled = False
      Me.ThirtyTwoBitOption.Location = New System.Drawing.Point(138, 0)
      Me.ThirtyTwoBitOption.Name = "cb32"
      Me.ThirtyTwoBitOption.Size = New System.Drawing.Size(63, 22)
      Me.ThirtyTwoBitOption.TabIndex = 2
      Me.ThirtyTwoBitOption.Text = "32-bit" & Global.Microsoft.VisualBasic.ChrW(9)
      '
      'PngEncoderOptionsPage
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.Transparent
      Me.Controls.Add(Me.ThirtyTwoBitOption)
      Me.Controls.Add(Me.TwentyFourBitOption)
      Me.Controls.Add(Me.EightBitOption)
      Me.Name = "PngEncoderOptionsPage"
      Me.Size = New System.Drawing.Size(194, 23)
      Me.ResumeLayout(False)

    End Sub

    Friend WithEvents EightBitOption As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents TwentyFourBitOption As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ThirtyTwoBitOption As DevComponents.DotNetBar.Controls.CheckBoxX

  End Class
End Namespace
