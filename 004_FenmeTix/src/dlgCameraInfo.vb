' When the dialog loads, this builds a read-only text report in txtInfo for the selected camera.
' The report holds the camera image's pixel-to-mm and mm-to-pixel transforms, then the
' vision-to-robot and robot-to-vision calibration matrices with their error figures. It then lists
' the mm-to-pixel transforms for each buffer, followed by global vision environment details chosen
' by the configured acquisition hardware. All data comes from shared state (VsGlobal, vsCamNum,
' vsRobotCalibI, vsCamBuffer, vsCameraType) and ObmeRel info objects, whose fields are read only
' after Inq() fills them. The box is cleared first, so each load rebuilds the whole report.
Partial Public Class dlgCameraInfo

    ''' <summary>
    ''' Sections are appended strictly top to bottom. A nonzero Inq() on the camera image skips only
    ''' the image section, while a failing environment query ends the method after the calibration
    ''' and buffer sections are already written.
    ''' </summary>
    Private Sub DisplayCamInfo()
        Dim iBuf, iRow, err As Integer
        Dim imgi As ObmeRel.CamImage.CamImageInfo
        Dim gimgi As ObmeRel.VisionEnviron.EnvironInfo
        Dim iCamImage As ObmeRel.CamImage

        imgi = New ObmeRel.CamImage.CamImageInfo(VsGlobal.vsCamI.oCamImage)
        ' Inq returns 0 on success; any other value means imgi's transform fields are not printed
        ' for the selected camera.
        err = imgi.Inq()

        txtInfo.Clear()
        txtInfo.AppendText("Selected Camera = " & vsCamNum & vbCrLf)
        If err <> 0 Then
            txtInfo.AppendText("Camera Image Information not available" & vbCrLf)
        Else
        txtInfo.AppendText("Image size is " & imgi.iBufWidth & "x" & imgi.iBufHeight & vbCrLf)
        txtInfo.AppendText("PixelToMM transform:" & vbCrLf)
        ' The image transforms are 3x3, printed one row per line as three comma-separated values.
        For iRow = 0 To 2
            txtInfo.AppendText(imgi.dPixelToMM(iRow, 0).ToString & ", " & imgi.dPixelToMM(iRow, 1).ToString & ", " & imgi.dPixelToMM(iRow, 2).ToString & vbCrLf)
        Next
        txtInfo.AppendText(vbCrLf)

        txtInfo.AppendText("MMToPixel transform:" & vbCrLf)
        For iRow = 0 To 2
            txtInfo.AppendText(imgi.dMMToPixel(iRow, 0).ToString & ", " & imgi.dMMToPixel(iRow, 1).ToString & ", " & imgi.dMMToPixel(iRow, 2).ToString & vbCrLf)
        Next
        End If
        Console.WriteLine()

        ' Vision to robot calibration parameters
        txtInfo.AppendText(vbCrLf & "Vision-to-robot Calibration:" & vbCrLf)
        ' Calibration matrices are 4x4 and indexed by vsCamNum, so vsCamNum must be a valid index
        ' into vsRobotCalibI.
        For iRow = 0 To 3
            txtInfo.AppendText((vsRobotCalibI(vsCamNum).VisionToRobotTrans(iRow, 0)) & ", " & _
                               (vsRobotCalibI(vsCamNum).VisionToRobotTrans(iRow, 1)) & ", " & _
                               (vsRobotCalibI(vsCamNum).VisionToRobotTrans(iRow, 2)) & ", " & _
                               (vsRobotCalibI(vsCamNum).VisionToRobotTrans(iRow, 3)) & vbCrLf)
        Next
        txtInfo.AppendText("  RMS: " & vsRobotCalibI(vsCamNum).RMS & ", Max Error: " & vsRobotCalibI(vsCamNum).MaxError & vbCrLf)

        ' Robot to vision calibration parameters
        txtInfo.AppendText(vbCrLf & "Robot-to-vision Calibration:" & vbCrLf)
        For iRow = 0 To 3
            txtInfo.AppendText((vsRobotCalibI(vsCamNum).RobotToVisionTrans(iRow, 0)) & ", " & _
                               (vsRobotCalibI(vsCamNum).RobotToVisionTrans(iRow, 1)) & ", " & _
                               (vsRobotCalibI(vsCamNum).RobotToVisionTrans(iRow, 2)) & ", " & _
                               (vsRobotCalibI(vsCamNum).RobotToVisionTrans(iRow, 3)) & vbCrLf)
        Next
        ' The A-suffixed RMS and maximum error are the figures printed for the robot-to-vision
        ' direction.
        txtInfo.AppendText("  RMS: " & vsRobotCalibI(vsCamNum).RmsA & ", Max Error: " & vsRobotCalibI(vsCamNum).MaxErrorA & vbCrLf)

        txtInfo.AppendText("-------------" & vbCrLf)
        ' MMToPixel for buffers
        For iBuf = 1 To vsCamBuffer.Length - 1
            iCamImage = vsCamBuffer(iBuf)
            imgi = New ObmeRel.CamImage.CamImageInfo(iCamImage.oCamImage)
            err = imgi.Inq()
            txtInfo.AppendText(vbCrLf)
            txtInfo.AppendText("MMToPixel transform for buffer:" & iBuf & vbCrLf)
            For iRow = 0 To 2
                txtInfo.AppendText(imgi.dMMToPixel(iRow, 0).ToString & ", " & imgi.dMMToPixel(iRow, 1).ToString & ", " & imgi.dMMToPixel(iRow, 2).ToString & vbCrLf)
            Next
            txtInfo.AppendText("-------------" & vbCrLf)
        Next


        ' Vision Global Information
        gimgi = New ObmeRel.VisionEnviron.EnvironInfo(VsGlobal.vsEnv.oVisionEnv)
        txtInfo.AppendText("-------------" & vbCrLf)
        ' A nonzero result exits at once, so neither the version line nor any hardware lines are
        ' written.
        err = gimgi.Inq()
        If err <> 0 Then
            txtInfo.AppendText("Vision Environment Information not available" & vbCrLf)
            Exit Sub
        End If
        txtInfo.AppendText("Vision version: " & gimgi.pcVersionString() & vbCrLf)

        ' The branch follows the configured acquisition hardware, not what was detected; any other
        ' hardware value adds nothing after the version line.
        Select Case (vsCameraType)
            Case ObmeRel.VisionEnviron.AcquireHardware.cnIport
                ' iPort system - Pleora
                txtInfo.AppendText("Configured for Pleora Iport:" & vbCrLf)
                ' Only the first entry of iPortDevice is reported.
                txtInfo.AppendText("iPort 2-cam device detected: " & gimgi.iPortDevice(0).iIPort2Connected & vbCrLf)
                txtInfo.AppendText("iPort 6-cam device detected: " & gimgi.iPortDevice(0).iIPort6Connected & vbCrLf)
                txtInfo.AppendText("iPort MAC: " & gimgi.iPortDevice(0).MACname & vbCrLf)
                txtInfo.AppendText("iPort  IP: " & gimgi.iPortDevice(0).IPname & vbCrLf)
            Case ObmeRel.VisionEnviron.AcquireHardware.cnNone
                ' No camera
                txtInfo.AppendText("No Camera Configured:" & vbCrLf)
            Case ObmeRel.VisionEnviron.AcquireHardware.cnGenie  'Dalsa
                ' Dalsa GigE cameras
                txtInfo.AppendText("Configured for Dalsa GENIE:" & vbCrLf)
                txtInfo.AppendText("# GENIE cameras detected: " & gimgi.iNumGenieCamsDetected & vbCrLf)
                ' The count of detected cameras bounds the loop, so only that many GenieCameras
                ' entries are read.
                If gimgi.iNumGenieCamsDetected > 0 Then   ' GENIE cameras detected
                    ' err is reused as the zero-based camera index, and the labels print it plus
                    ' one, so with 3 cameras they show as 1, 2 and 3.
                    For err = 0 To gimgi.iNumGenieCamsDetected - 1
                        txtInfo.AppendText("   Genie " & (err + 1) & "  Frame: " & gimgi.GenieCameras(err).iWidth & " x " & gimgi.GenieCameras(err).iHeight & vbCrLf)
                        txtInfo.AppendText("   Genie " & (err + 1) & "    MAC: " & gimgi.GenieCameras(err).MACname & vbCrLf)
                        txtInfo.AppendText("   Genie " & (err + 1) & " Active: " & gimgi.GenieCameras(err).yEnabled & vbCrLf)
                    Next
                    txtInfo.AppendText(vbCrLf)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds the full report each time the dialog loads.
    ''' </summary>
    Private Sub dlgCameraInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayCamInfo()
    End Sub
End Class
