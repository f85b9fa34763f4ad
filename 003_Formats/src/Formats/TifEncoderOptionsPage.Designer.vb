Namespace Formats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TifEncoderOptionsPage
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
        Me.CompressionLabel = New System.Windows.Forms.Label
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.ColorCombo = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.Bits24Item = New DevComponents.Editors.ComboItem
        Me.Bits32Item = New DevComponents.Editors.ComboItem
        Me.CompressionCombo = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.JpegItem = New DevComponents.Editors.ComboItem
        Me.HuffmanItem = New DevComponents.Editors.ComboItem
        Me.LzwItem = New DevComponents.Editors.ComboItem
        Me.Group3Item = New DevComponents.Editors.ComboItem
        Me.Group4Item = New DevComponents.Editors.ComboItem
        Me.ColorLabel = New System.Windows.Forms.Label
        Me.OptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CompressionLabel
        '
        Me.CompressionLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CompressionLabel.Location = New System.Drawing.Point(0, 6)
        Me.CompressionLabel.Name = ""
        Me.CompressionLabel.Size = New System.Drawing.Size(73, 16)
        Me.CompressionLabel.TabIndex = 0
        Me.CompressionLabel.Text = ""
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.ColorCombo)
        Me.OptionsPanel.Controls.Add(Me.CompressionCombo)
        Me.OptionsPanel.Controls.Add(Me.ColorLabel)
        Me.OptionsPanel.Controls.Add(Me.CompressionLabel)
        Me.OptionsPanel.Location = New System.Drawing.Point(1, 7)
        Me.OptionsPanel.Name = ""
        Me.OptionsPanel.Size = New System.Drawing.Size(171, 51)
        Me.OptionsPanel.TabIndex = 2
        '
        'ColorCombo
        '
        Me.ColorCombo.DisplayMember = ""
        Me.ColorCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ColorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColorCombo.FormattingEnabled = True
        Me.ColorCombo.ItemHeight = 14
        Me.ColorCombo.Items.AddRange(New Object() {Me.Bits24Item, Me.Bits32Item})
        Me.ColorCombo.Location = New System.Drawing.Point(68, 28)
        Me.ColorCombo.Name = ""
        Me.ColorCombo.Size = New System.Drawing.Size(100, 20)
        Me.ColorCombo.TabIndex = 5
        '
        'Bits24Item
        '
        Me.Bits24Item.Text = ""
        '
        'Bits32Item
        '
        Me.Bits32Item.Text = ""
        '
        'CompressionCombo
        '
        Me.CompressionCombo.DisplayMember = ""
        Me.CompressionCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CompressionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CompressionCombo.FormattingEnabled = True
        Me.CompressionCombo.ItemHeight = 14
        Me.CompressionCombo.Items.AddRange(New Object() {Me.JpegItem, Me.HuffmanItem, Me.LzwItem, Me.Group3Item, Me.Group4Item})
        Me.CompressionCombo.Location = New System.Drawing.Point(68, 6)
        Me.CompressionCombo.Name = ""
        Me.CompressionCombo.Size = New System.Drawing.Size(100, 20)
        Me.CompressionCombo.TabIndex = 4
        '
        'JpegItem
        '
        Me.JpegItem.Text = ""
        '
        'HuffmanItem
        '
        Me.HuffmanItem.Text = ""
        '
        'LzwItem
        '
        Me.LzwItem.Text = ""
        '
        'Group3Item
        '
        Me.Group3Item.Text = ""
        '
        'Group4Item
        '
        Me.Group4Item.Text = ""
        '
        'ColorLabel
        '
        Me.ColorLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ColorLabel.Location = New System.Drawing.Point(0, 30)
        Me.ColorLabel.Name = ""
        Me.ColorLabel.Size = New System.Drawing.Size(73, 16)
        Me.ColorLabel.TabIndex = 2
        Me.ColorLabel.Text = ""
        '
        'TifEncoderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.OptionsPanel)
        Me.Name = ""
        Me.Size = New System.Drawing.Size(178, 60)
        Me.OptionsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CompressionLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ColorLabel As System.Windows.Forms.Label
    Friend WithEvents ColorCombo As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Bits24Item As DevComponents.Editors.ComboItem
    Friend WithEvents Bits32Item As DevComponents.Editors.ComboItem
    Friend WithEvents CompressionCombo As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents JpegItem As DevComponents.Editors.ComboItem
    Friend WithEvents HuffmanItem As DevComponents.Editors.ComboItem
    Friend WithEvents LzwItem As DevComponents.Editors.ComboItem
    Friend WithEvents Group3Item As DevComponents.Editors.ComboItem
    Friend WithEvents Group4Item As DevComponents.Editors.ComboItem
End Class
End Namespace
