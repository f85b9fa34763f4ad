Namespace Formats
  ''' <summary>
  ''' Edits the bit depth in the encoder options it is given: Prepare shows the current Format as
  ''' one checked option, and each option's handler writes its depth back.
  ''' </summary>
  Public Class PngEncoderOptionsPage
    Public Sub New()

      ' This method is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private mEncoderOptions As Codecs.EncoderOptionsHost
    ''' <summary>
    ''' True while Prepare sets the options, so the handlers don't write those programmatic changes
    ''' back into the options.
    ''' </summary>
    Private mInitializing As Boolean = False
    ''' <summary>
    ''' True until the first Prepare, so changes made before any options are attached, such as
    ''' during InitializeComponent, are ignored.
    ''' </summary>
    Private mCtor As Boolean = True

    Public Sub Prepare(ByRef options As IEncoderOptions)
      mEncoderOptions = options

      mInitializing = True

      ' All three are cleared first, so a Format other than the three depths leaves none of them
      ' checked.
      EightBitOption.Checked = False
      TwentyFourBitOption.Checked = False
      ThirtyTwoBitOption.Checked = False

      Select Case mEncoderOptions.Format
        Case Codecs.BitDepth.Bits8
          EightBitOption.Checked = True
        Case Codecs.BitDepth.Bits24
          TwentyFourBitOption.Checked = True
        Case Codecs.BitDepth.Bits32
          ThirtyTwoBitOption.Checked = True
      End Select

      mInitializing = False
      mCtor = False
    End Sub

    ''' <summary>
    ''' Only a change to checked sets Format; a change to unchecked leaves Format as it is.
    ''' </summary>
    Private Sub EightBitOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EightBitOption.CheckedChanged
      If mInitializing = False AndAlso mCtor = False Then
        If EightBitOption.Checked = True Then
          mEncoderOptions.Format = Codecs.BitDepth.Bits8
        End If
      End If
    End Sub

    Private Sub TwentyFourBitOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TwentyFourBitOption.CheckedChanged
      If mInitializing = False AndAlso mCtor = False Then
        If TwentyFourBitOption.Checked = True Then
          mEncoderOptions.Format = Codecs.BitDepth.Bits24
        End If
      End If
    End Sub

    Private Sub ThirtyTwoBitOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThirtyTwoBitOption.CheckedChanged
      If mInitializing = False AndAlso mCtor = False Then
        If ThirtyTwoBitOption.Checked = True Then
          mEncoderOptions.Format = Codecs.BitDepth.Bits32
        End If
      End If
    End Sub
  End Class
End Namespace
