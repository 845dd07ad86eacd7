''' <summary>
''' Form for editing a Vs.CalTarget. vsSetFields fills the text boxes and radio buttons from a
''' target and keeps that target in tInfo; vsGetFields parses the boxes back into tInfo and returns
''' it. Picking a size button sets TargetSize and refills the boxes from tInfo, while typing in the
''' size or spacing box marks the target Custom. The noUpdate flag mutes these handlers whenever
''' code, not the user, changes the controls.
''' </summary>
Public Class dlgCalTargetConfig
  Inherits System.Windows.Forms.Form

  Dim tInfo As New Vs.CalTarget
  ''' <summary>
  ''' While True, the CheckedChanged and TextChanged handlers exit at once, so that filling a box
  ''' from code does not turn the target into Custom.
  ''' </summary>
  Dim noUpdate As Boolean = False

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Public Sub vsSetFields(ByVal TargetInfo As Vs.CalTarget)
    noUpdate = True

    txtArea.Text = TargetInfo.SquarePixelArea
    txtSquareSize.Text = TargetInfo.SquareSize
    txtSquareSpacing.Text = TargetInfo.SquarePitch
    ' Setting Checked raises CheckedChanged, and noUpdate keeps that from changing
    ' tInfo.TargetSize.
    Select Case TargetInfo.TargetSize
      Case Vs.CalTarget.TargetType.Large
        rbLarge.Checked = True
      Case Vs.CalTarget.TargetType.Medium
        rbMedium.Checked = True
      Case Vs.CalTarget.TargetType.Small
        rbSmall.Checked = True
      ' For Custom all three buttons are cleared, so no size shows as selected.
      Case Vs.CalTarget.TargetType.Custom
        rbLarge.Checked = False
        rbMedium.Checked = False
        rbSmall.Checked = False
    End Select
    tInfo = TargetInfo

    noUpdate = False
  End Sub

  Public Function vsGetFields() As Vs.CalTarget
    ' On a parse failure no field is changed, FilterDistFraction is not set, and tInfo is
    ' returned as it was.
    Try
      Dim sqArea As Integer = CInt(txtArea.Text)
      Dim sqSize As Single = CSng(txtSquareSize.Text)
      Dim sqPitch As Single = CSng(txtSquareSpacing.Text)
      tInfo.SquarePixelArea = sqArea
      tInfo.SquareSize = sqSize
      tInfo.SquarePitch = sqPitch
      ' Always 0.3 when parsing succeeds, since no control edits it.
      tInfo.FilterDistFraction = 0.3
    Catch ex As Exception
      MessageBox.Show("Target information setting failure.", "Target Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
    Return tInfo
  End Function

  Private Sub btnOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
    ' Lets the caller of ShowDialog see an OK result before reading vsGetFields.
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub rbSmall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSmall.CheckedChanged
    If noUpdate Then Exit Sub

    tInfo.TargetSize = Vs.CalTarget.TargetType.Small
    ' Raised while the boxes are refilled so the TextChanged handler does not set TargetSize back
    ' to Custom.
    noUpdate = True
    txtSquareSize.Text = tInfo.SquareSize
    txtSquareSpacing.Text = tInfo.SquarePitch
    txtArea.Text = tInfo.SquarePixelArea
    noUpdate = False
  End Sub

  Private Sub rbMedium_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMedium.CheckedChanged
    If noUpdate Then Exit Sub

    tInfo.TargetSize = Vs.CalTarget.TargetType.Medium
    noUpdate = True
    txtSquareSize.Text = tInfo.SquareSize
    txtSquareSpacing.Text = tInfo.SquarePitch
    txtArea.Text = tInfo.SquarePixelArea
    noUpdate = False
  End Sub

  Private Sub rbLarge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLarge.CheckedChanged
    If noUpdate Then Exit Sub

    tInfo.TargetSize = Vs.CalTarget.TargetType.Large
    noUpdate = True
    txtSquareSize.Text = tInfo.SquareSize
    txtSquareSpacing.Text = tInfo.SquarePitch
    txtArea.Text = tInfo.SquarePixelArea
    noUpdate = False
  End Sub

  ''' <summary>
  ''' Handles both the size and spacing boxes; editing txtArea does not mark the target Custom.
  ''' </summary>
  Private Sub txtSquareSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSquareSpacing.TextChanged, txtSquareSize.TextChanged
    If noUpdate Then Exit Sub
    tInfo.TargetSize = Vs.CalTarget.TargetType.Custom
  End Sub


End Class
