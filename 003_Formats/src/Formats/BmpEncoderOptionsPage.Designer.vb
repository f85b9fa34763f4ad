Namespace Formats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BmpEncoderOptionsPage
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.BitDepthBox = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.Bits8Item = New DevComponents.Editors.ComboItem
        Me.Bits24Item = New DevComponents.Editors.ComboItem
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BitDepthBox)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(0, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(149, 29)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bit Depth:"
        '
        'BitDepthBox
        '
        Me.BitDepthBox.DisplayMember = "Text"
        Me.BitDepthBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.BitDepthBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitDepthBox.FormattingEnabled = True
        Me.BitDepthBox.ItemHeight = 14
        Me.BitDepthBox.Items.AddRange(New Object() {Me.Bits8Item, Me.Bits24Item})
        Me.BitDepthBox.Location = New System.Drawing.Point(52, 5)
        Me.BitDepthBox.Name = "cbBitDepth"
        Me.BitDepthBox.Size = New System.Drawing.Size(94, 20)
        Me.BitDepthBox.TabIndex = 1
        '
        'Bits8Item
        '
        Me.Bits8Item.Text = "32-bit (8-bit Alpha)"
        '
        'Bits24Item
        '
        Me.Bits24Item.Text = "24-bit"
        '
        'BmpEncoderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Panel1)
        Me.Name = "BmpEncoderOptionsPage"
        Me.Size = New System.Drawing.Size(151, 40)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BitDepthBox As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Bits8Item As DevComponents.Editors.ComboItem
    Friend WithEvents Bits24Item As DevComponents.Editors.ComboItem

End Class
End Namespace
