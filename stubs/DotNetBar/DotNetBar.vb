' Stand-in for the DotNetBar controls that the option pages create (a commercial control library
' that no registry serves), built on Windows Forms controls, with only the members the pages use.

Namespace DevComponents.DotNetBar

    Public Enum eButtonColor
        BlueWithBackground
    End Enum

    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

    ''' <summary>The style of an input's background; the pages only name its class.</summary>
    Public Class ElementStyle
        Public Property [Class] As String
    End Class

    ''' <summary>A button that lets the user pick a colour and shows it.</summary>
    Public Class ColorPickerButton
        Inherits Button

        Private mSelectedColor As Color = Color.Empty

        Public Event SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Property ColorTable As eButtonColor

        ''' <summary>Where on the button the selected colour is painted.</summary>
        Public Property SelectedColorImageRectangle As Rectangle

        Public Property SelectedColor As Color
            Get
                Return mSelectedColor
            End Get
            Set(ByVal value As Color)
                If value = mSelectedColor Then Return
                mSelectedColor = value
                Invalidate()
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dialog As New ColorDialog()
                dialog.Color = SelectedColor
                If dialog.ShowDialog(Me) = DialogResult.OK Then SelectedColor = dialog.Color
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using brush As New SolidBrush(SelectedColor)
                e.Graphics.FillRectangle(brush, SelectedColorImageRectangle)
            End Using
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>A combo box whose owner-drawn items show their text.</summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>A check box that can behave as one of a group of radio buttons.</summary>
    Public Class CheckBoxX
        Inherits CheckBox

        Public Property CheckBoxStyle As eCheckBoxStyle
        Public Property FocusCuesEnabled As Boolean = True

        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(ByVal value As Color)
                ForeColor = value
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            ' A radio button is unchecked only by checking another one.
            If CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Checked Then Return
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            If CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Checked AndAlso Parent IsNot Nothing Then
                For Each other As Control In Parent.Controls
                    Dim radio As CheckBoxX = TryCast(other, CheckBoxX)
                    If radio IsNot Nothing AndAlso radio IsNot Me AndAlso radio.CheckBoxStyle = eCheckBoxStyle.RadioButton Then radio.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub
    End Class

    ''' <summary>A slider over 0 to 100.</summary>
    Public Class Slider
        Inherits TrackBar

        Public Property LabelWidth As Integer
        Public Property TextColor As Color
        Public Property FocusCuesEnabled As Boolean = True

        Public Sub New()
            Minimum = 0
            Maximum = 100
            TickFrequency = 10
        End Sub
    End Class

End Namespace

Namespace DevComponents.Editors

    ''' <summary>An item of a ComboBoxEx, shown by its text.</summary>
    Public Class ComboItem
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A box for a whole number between MinValue and MaxValue.</summary>
    Public Class IntegerInput
        Inherits NumericUpDown

        Public Property AllowEmptyState As Boolean
        Public Property AutoOverwrite As Boolean
        Public Property ShowUpDown As Boolean = True
        Public ReadOnly Property BackgroundStyle As New DotNetBar.ElementStyle()

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(ByVal value As Integer)
                MyBase.Value = value
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(ByVal value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(ByVal value As Integer)
                Maximum = value
            End Set
        End Property
    End Class

End Namespace
