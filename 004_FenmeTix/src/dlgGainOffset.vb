' Shows the camera's gain and offset and lets the user change them with two scroll bars or two
' text boxes. On opening, SetFields copies the camera's current values into the controls.
' Scrolling or pressing Enter calls SetCamera, which writes the values back and shows a new frame.
Imports ObmeRel
Public Class dlgGainOffset
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        initForm()
    End Sub

#End Region

    Private Sub initForm()
        Call SetFields()
    End Sub

    Private Sub SetCamera()

        Try

            ' Remember whether live video was running so it can be restarted once the new settings
            ' are applied.
            Dim CamRun As Boolean = isLiveVideo
            If isLiveVideo Then LiveVideo(False)

            Dim infoImg As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
            ' Inq reads the current settings first, so Set writes back everything unchanged except
            ' gain and offset.
            infoImg.Inq()
            infoImg.dGain = CSng(txtGain.Text)
            infoImg.dOffset = CSng(txtOffset.Text)
            infoImg.Set()

            Dim nRC As Integer
            ' Acquire and display a fresh frame so the effect of the new settings is visible.
            nRC = vsCamI.Acquire(ObmeRel.CamImage.Wait.AcquisitionAndCameraState)
            nRC = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            If CamRun Then LiveVideo(True)

        Catch
        End Try

    End Sub

    Private Sub SetFields()
        Try

            Dim infoImg As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
            infoImg.Inq()

            txtGain.Text = CSng(infoImg.dGain).ToString
            txtOffset.Text = infoImg.dOffset.ToString
            ' The gain bar holds gain times 100, e.g. gain 1.5 becomes 150; the scroll handlers
            ' divide by 100 again.
            HSGain.Value = CInt(infoImg.dGain * 100)
            HSOffset.Value = CInt(infoImg.dOffset)
        Catch
        End Try
    End Sub

    Private Sub HSGain_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HSGain.Scroll
        HSGain.Value = e.NewValue
        txtGain.Text = CStr(HSGain.Value / 100).ToString
        txtOffset.Text = HSOffset.Value.ToString
        SetCamera()
    End Sub

    Private Sub HSOffset_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HSOffset.Scroll
        HSOffset.Value = e.NewValue
        ' Both text boxes are refreshed from both bars because SetCamera reads its values from the
        ' text boxes.
        txtGain.Text = CStr(HSGain.Value / 100).ToString
        txtOffset.Text = HSOffset.Value.ToString
        SetCamera()
    End Sub

    Private Sub txtGain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGain.KeyPress, txtOffset.KeyPress
        If e.KeyChar = CChar(ChrW(Keys.Enter)) Then
            SetCamera()
            ' Reloading the fields afterwards shows the values the camera reports after Set.
            SetFields()
        End If

        Const nums As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ!@#$%^&*():;'|\=+~`,<>*-+{}[]/?"
        ' Digits and '.' are not in the list, so they are still accepted.
        If InStr(nums, e.KeyChar.ToString) > 0 Then
            ' Ignore characters
            e.Handled = True
        End If
    End Sub
End Class
