Namespace Formats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GifEncoderOptionsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GifEncoderOptionsPage))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CP = New DevComponents.DotNetBar.ColorPickerButton
        Me.UceMaxColors = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ComboItem6 = New DevComponents.Editors.ComboItem
        Me.ComboItem7 = New DevComponents.Editors.ComboItem
        Me.ComboItem8 = New DevComponents.Editors.ComboItem
        Me.ComboItem9 = New DevComponents.Editors.ComboItem
        Me.ComboItem10 = New DevComponents.Editors.ComboItem
        Me.ComboItem11 = New DevComponents.Editors.ComboItem
        Me.UcePalette = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.CbTransparent = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CP)
        Me.Panel1.Controls.Add(Me.UceMaxColors)
        Me.Panel1.Controls.Add(Me.UcePalette)
        Me.Panel1.Controls.Add(Me.CbTransparent)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(0, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(226, 58)
        Me.Panel1.TabIndex = 0
        '
        'CP
        '
        Me.CP.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CP.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.CP.Image = CType(resources.GetObject("CP.Image"), System.Drawing.Image)
        Me.CP.Location = New System.Drawing.Point(166, 30)
        Me.CP.Name = "CP"
        Me.CP.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.CP.Size = New System.Drawing.Size(37, 23)
        Me.CP.TabIndex = 6
        '
        'UceMaxColors
        '
        Me.UceMaxColors.DisplayMember = "Text"
        Me.UceMaxColors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UceMaxColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UceMaxColors.FormattingEnabled = True
        Me.UceMaxColors.ItemHeight = 14
        Me.UceMaxColors.Items.AddRange(New Object() {Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7, Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11})
        Me.UceMaxColors.Location = New System.Drawing.Point(170, 3)
        Me.UceMaxColors.Name = "UceMaxColors"
        Me.UceMaxColors.Size = New System.Drawing.Size(53, 20)
        Me.UceMaxColors.TabIndex = 5
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "256"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "128"
        '
        'ComboItem6
        '
        Me.ComboItem6.Text = "64"
        '
        'ComboItem7
        '
        Me.ComboItem7.Text = "32"
        '
        'ComboItem8
        '
        Me.ComboItem8.Text = "16"
        '
        'ComboItem9
        '
        Me.ComboItem9.Text = "8"
        '
        'ComboItem10
        '
        Me.ComboItem10.Text = "4"
        '
        'ComboItem11
        '
        Me.ComboItem11.Text = "2"
        '
        'UcePalette
        '
        Me.UcePalette.DisplayMember = "Text"
        Me.UcePalette.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UcePalette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UcePalette.FormattingEnabled = True
        Me.UcePalette.ItemHeight = 14
        Me.UcePalette.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3})
        Me.UcePalette.Location = New System.Drawing.Point(42, 3)
        Me.UcePalette.Name = "UcePalette"
        Me.UcePalette.Size = New System.Drawing.Size(85, 20)
        Me.UcePalette.TabIndex = 4
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Web Safe"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Window's Palette"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "None"
        '
        'CbTransparent
        '
        Me.CbTransparent.FocusCuesEnabled = False
        Me.CbTransparent.Location = New System.Drawing.Point(1, 30)
        Me.CbTransparent.Name = "CbTransparent"
        Me.CbTransparent.Size = New System.Drawing.Size(165, 24)
        Me.CbTransparent.TabIndex = 2
        Me.CbTransparent.Text = "Use alpha when quantizing"
        Me.CbTransparent.TextColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(133, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Max Colors"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 18)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Palette"
        '
        'GifEncoderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Panel1)
        Me.Name = "GifEncoderOptionsPage"
        Me.Size = New System.Drawing.Size(232, 65)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CbTransparent As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CP As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents UceMaxColors As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem11 As DevComponents.Editors.ComboItem
    Friend WithEvents UcePalette As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem

End Class
End Namespace
