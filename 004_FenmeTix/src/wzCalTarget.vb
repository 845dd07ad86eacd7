' User control for viewing and editing a calibration target's pixel area, square size, square
' spacing and size preset. vsSetFields loads a Vs.CalTarget into the text boxes and radio buttons
' and keeps it as tInfo, and vsGetFields parses the boxes back into tInfo and returns it. Picking
' a preset sets TargetSize and refills the boxes from tInfo, while typing a size or spacing marks
' the target Custom.
Option Strict Off
Option Explicit On 
Public Class wzCalTarget
	Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private tInfo As New Vs.CalTarget
    ''' <summary>
    ''' True while code itself writes the fields, so the change handlers exit instead of altering
    ''' tInfo's TargetSize.
    ''' </summary>
    Private noUpdate As Boolean = False

    Public Sub vsSetFields(ByVal TargetInfo As Vs.CalTarget)
        noUpdate = True
        txtArea.Text = TargetInfo.SquarePixelArea
        txtSquareSize.Text = TargetInfo.SquareSize
        txtSquareSpacing.Text = TargetInfo.SquarePitch

        Select Case TargetInfo.TargetSize
            Case Vs.CalTarget.TargetType.Large
                rbLarge.Checked = True
            Case Vs.CalTarget.TargetType.Medium
                rbMedium.Checked = True
            Case Vs.CalTarget.TargetType.Small
                rbSmall.Checked = True
            ' A Custom target leaves no preset button checked.
            Case Vs.CalTarget.TargetType.Custom
                rbLarge.Checked = False
                rbMedium.Checked = False
                rbSmall.Checked = False
        End Select
        tInfo = TargetInfo
        noUpdate = False
    End Sub
    Public Function vsGetFields() As Vs.CalTarget
        Try
            ' Non-numeric text makes CInt or CSng throw, and any fields converted before the
            ' failure stay written to tInfo; the caller then gets Nothing after the message box.
            tInfo.SquarePixelArea = CInt(txtArea.Text)
            tInfo.SquareSize = CSng(txtSquareSize.Text)
            tInfo.SquarePitch = CSng(txtSquareSpacing.Text)
            tInfo.FilterDistFraction = 0.3F
            Return tInfo
        Catch ex As Exception
            MessageBox.Show("Target information setting failure.", "Target Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing

    End Function

    Private Sub rbSmall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSmall.CheckedChanged
        If noUpdate Then Exit Sub
        tInfo.TargetSize = Vs.CalTarget.TargetType.Small
        ' Without this flag, the refill would raise TextChanged and reset TargetSize to Custom
        ' right after a preset is chosen.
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
    ''' The area box is not wired to this handler, so editing only the area keeps the chosen preset.
    ''' </summary>
    Private Sub txtSquareSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSquareSize.TextChanged, txtSquareSpacing.TextChanged
        If noUpdate Then Exit Sub
        tInfo.TargetSize = Vs.CalTarget.TargetType.Custom
    End Sub
End Class
