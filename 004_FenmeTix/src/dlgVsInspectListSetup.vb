''' <summary>
''' Setup dialog for an inspect-list tool: initForm keeps the tool and binds one of twelve fixed
''' item controls to each entry of oInsSources, passing that entry's index. The Doit button clears
''' tool graphics on the camera image and runs the tool in edit mode, returning one result. It then
''' calls initForm again so the item controls show the new state. Acquire stops live video, grabs
''' and displays a frame, then clears graphics, and Live restarts live video. Both camera buttons do
''' nothing when the current camera is disabled.
''' </summary>
Public Class dlgVsInspectListSetup
    Public iTool As Vs.InspectList
    Sub initForm(ByVal vTool As Vs.InspectList)
        iTool = vTool
        Dim X As Integer
        ' Sources past the twelfth get no control, because the Select has no case for X of 12 or
        ' more; an empty array binds none.
        For X = 0 To vTool.oInsSources.Length - 1
            Select Case X
                Case 0
                    VsInspectListItem1.VsInitControl(X, vTool)
                Case 1
                    VsInspectListItem2.VsInitControl(X, vTool)
                Case 2
                    VsInspectListItem3.VsInitControl(X, vTool)
                Case 3
                    VsInspectListItem4.VsInitControl(X, vTool)
                Case 4
                    VsInspectListItem5.VsInitControl(X, vTool)
                Case 5
                    VsInspectListItem6.VsInitControl(X, vTool)
                Case 6
                    VsInspectListItem7.VsInitControl(X, vTool)
                Case 7
                    VsInspectListItem8.VsInitControl(X, vTool)
                Case 8
                    VsInspectListItem9.VsInitControl(X, vTool)
                Case 9
                    VsInspectListItem10.VsInitControl(X, vTool)
                Case 10
                    VsInspectListItem11.VsInitControl(X, vTool)
                Case 11
                    VsInspectListItem12.VsInitControl(X, vTool)
            End Select
        Next
    End Sub

    Private Sub btnDoit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoit.Click
        ' initForm must have run first; otherwise iTool is Nothing and the click does nothing.
        If iTool Is Nothing Then Exit Sub
        vsCamI.EraseToolGraphics(vsCamI.oCamImage)
        iTool.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
        initForm(iTool)
    End Sub

    Private Sub btnAcquire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcquire.Click
        Dim Z As Integer
        Try
            If vsCamInfo(vsCamNum).IsEnabled = False Then Exit Sub
            LiveVideo(False)
            vsCamI.Acquire(ObmeRel.CamImage.Wait.vsWaitClear)
            Z = vsEnv.Display(vsCamI.oCamImage, -1, -1)
            ' A negative return from Display signals failure, which is reported with the
            ' environment's error string.
            If (Z < 0) Then
                MessageBox.Show(vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Acquire Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnLive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLive.Click
        If vsCamInfo(vsCamNum).IsEnabled = False Then Exit Sub
        LiveVideo(True)
    End Sub
End Class
