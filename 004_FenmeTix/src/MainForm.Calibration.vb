Imports ObmeRel
Imports PVCOMM

Partial Public Class MainForm
    Inherits Form


    Private Function pvComm_CamCalQuery(ByVal access As PVCOMM.VisionServer.PropertyAcess, ByVal SystemObject As String, ByRef value As String, ByRef status As Integer) As Integer
        Dim rc As Integer
        Select Case True
            Case SystemObject.ToLower = "help"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    Dim t As String
                    t = ""
                    t = t & "CalErrorNum     - 0 is success" & vbCrLf
                    t = t & " --- Camera Only Calibration --- " & vbCrLf
                    t = t & "CalErrorString  - string message of error" & vbCrLf
                    t = t & "CalFileName     - string of the name of the file name" & vbCrLf
                    t = t & "CalSave         - save calibration to file" & vbCrLf
                    t = t & "CalSaveStatus   - save error status" & vbCrLf
                    t = t & "CalType         - 0 = manual cal, 1 = square calibration (default)" & vbCrLf
                    t = t & "Camera          - number of camera 1 to 6" & vbCrLf
                    t = t & "CameraToRobot   - camera to robot matrix" & vbCrLf
                    t = t & "CameraFrameSize - returns frame size in pixels Width,Height" & vbCrLf
                    t = t & "dxPixPerMM      - Manual X pixels per mm value" & vbCrLf
                    t = t & "dyPixPerMM      - Manual Y pixels per mm value" & vbCrLf
                    t = t & "Execute         - run calibration based on type" & vbCrLf
                    t = t & "Help            - provides a list of commands" & vbCrLf
                    t = t & "Height          - AOI Height in pixels" & vbCrLf
                    t = t & "mmToPixelTrans  - millimeter to pixel matrix" & vbCrLf
                    t = t & "PixelTommTrans  - pixel to millimeter matrix" & vbCrLf
                    t = t & "PixelPerMM      - average pixel per mm of current camera calibration" & vbCrLf
                    t = t & "RobotToCamera   - robot to camera matrix" & vbCrLf
                    t = t & "SquareIsDark    - 1=dark 0=white squares" & vbCrLf
                    t = t & "SquareMinArea   - Min pixel area of target square" & vbCrLf
                    t = t & "SquarePitch     - Pitch of squares in mm" & vbCrLf
                    t = t & "SquareSize      - Size of squares in mm" & vbCrLf
                    t = t & "Threshold       - Binary threshold for locating squares" & vbCrLf
                    t = t & "ResultRMS       - RMS value of calibration" & vbCrLf
                    t = t & "ResultMaxError  - Max error of calibration" & vbCrLf
                    t = t & "ResultNumCornerFound - Number of corners found" & vbCrLf
                    t = t & "ResultNumCornerUsed - Number of corners used" & vbCrLf
                    t = t & "Width           - AOI Width in pixels" & vbCrLf
                    t = t & "X               - AOI X position in pixels" & vbCrLf
                    t = t & "Y               - AOI Y position in pixels" & vbCrLf
                    t = t & " --- Robot To Camera Calibration Extension ----" & vbCrLf
                    t = t & "ExecuteRobCal   - compute robot to camera calibration" & vbCrLf
                    t = t & "robCalPos       - {x1,y1,z1},...{x4,y4,z4} world coordinates" & vbCrLf
                    t = t & "robCalVisPos    - {x1,y1},...{x4,y4} camera coordinates" & vbCrLf

                    value = t
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "camera"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.cam
                Else
                    'change the camera num
                    setCamTitle("Camera " + value.ToString())
                    rCal.cam = value
                    rCal.FileName = vsCurrentCalFile(rCal.cam)
                End If
            Case SystemObject.ToLower = "x"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.X
                Else
                    rCal.X = value
                    status = 0
                End If

            Case SystemObject.ToLower = "y"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.Y
                Else
                    rCal.Y = value
                    status = 0
                End If
            Case SystemObject.ToLower = "height"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.Height
                Else
                    rCal.Height = value
                    status = 0
                End If
            Case SystemObject.ToLower = "width"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.Width
                Else
                    rCal.Width = value
                    status = 0
                End If
            Case SystemObject.ToLower = "squareisdark"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.SquareIsDark
                Else
                    rCal.SquareIsDark = value
                    status = 0
                End If
            Case SystemObject.ToLower = "squareminarea"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.SquareMinArea
                Else
                    rCal.SquareMinArea = value
                    status = 0
                End If
            Case SystemObject.ToLower = "squarepitch"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.SquarePitch
                Else
                    rCal.SquarePitch = value
                    status = 0
                End If
            Case SystemObject.ToLower = "squaresize"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.SquareSize
                Else
                    rCal.SquareSize = value
                    status = 0
                End If
            Case SystemObject.ToLower = "threshold"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.Thresh
                Else
                    rCal.Thresh = value
                    status = 0
                End If
            Case SystemObject.ToLower = "caltype"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.CalType
                Else
                    rCal.CalType = value
                    status = 0
                End If
            Case InStr(SystemObject.ToLower, "calfilename") = 1
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = 0
                    value = rCal.FileName
                Else
                    rCal.FileName = value
                    status = 0
                End If
            Case InStr(SystemObject.ToLower, "loadimage") = 1
                Dim ImageLoad As New ObmeRel.LoadStoreImage
                ImageLoad.pcFileName = value
                rc = ImageLoad.LoadImageData(vsCamI.oCamImage)
                If (rc) Then
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                Else
                    vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                    status = 0
                End If
            Case SystemObject.ToLower = "mmtopixeltrans"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = GetCamCalTrans(1, rCal.cam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "pixeltommtrans"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = GetCamCalTrans(0, rCal.cam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case SystemObject.ToLower = "robottocamera"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = GetRobCalTrans(1, rCal.cam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "cameratorobot"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = GetRobCalTrans(0, rCal.cam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case SystemObject.ToLower = "cameraframesize"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = vsFrameWidth & "," & vsFrameHeight
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "execute"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    'do calibration
                    status = 0
                    Select Case rCal.CalType
                        Case RemoteCal.RemoteCalType.AreaSquareCal
                            Dim calOk As Boolean = TargetCalibration(rCal)
                            value = rCal.CalErrorNum
                            If calOk Then VsCalType(rCal.cam) = VsCalTypes.VsCameraOnly

                        Case RemoteCal.RemoteCalType.Manual
                            ManualMMperPixelCal(rCal)
                            value = rCal.CalErrorNum
                            If rCal.CalErrorNum = 0 Then VsCalType(rCal.cam) = VsCalTypes.VsManual
                        Case Else
                            status = PVCOMM.VisionServer.ErrorCodes.InvalideCalType
                    End Select
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "calmanual"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

                'these get handled after calibration
            Case SystemObject.ToLower = "resultrms"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.ResultRMS
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "resultmaxerror"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.ResultMaxError
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "resultnumcornersfound"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.ResultNumCornersFound
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "resultnumcornersused"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.ResultNumCornersUsed
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "calerrornumber"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.CalErrorNum
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "calerrorstring"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.CalErrorStr
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case SystemObject.ToLower = "calsave"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                Else
                    Dim cLs As New ObmeRel.CalibLoadStore
                    'before saving check if param are passed
                    If (value.Length = 0) Then
                        rCal.FileName = vsCurrentCalFile(rCal.cam)
                    Else
                        rCal.FileName = value
                    End If
                    'select camera 
                    SelectCamera(rCal.cam)
                    rc = cLs.SaveCalib(vsCamI.oCamImage, rCal.FileName)
                    If rc = 0 Then vsCurrentCalFile(rCal.cam) = rCal.FileName
                    rCal.SaveStatus = rc
                    status = rCal.SaveStatus
                    'save robot transformation if it exists
                    Dim fn As String = rCal.FileName
                    Dim sa() As String = fn.Split("\"c, "/"c)
                    Dim lsa As String = sa(sa.Length - 1)
                    Dim sb() As String = lsa.Split(".")
                    Dim TRfn = ""
                    Dim ii As Integer
                    Dim tfn As String
                    tfn = sb(0)
                    For ii = 0 To sa.Length - 2
                        TRfn = TRfn & sa(ii) & "\"
                    Next

                    If rc = 0 AndAlso vsCalType(vsCamNum) <> VsCalTypes.VsNone Then
                        Dim v As New ToCam
                        v.RobTrans = vsRobTransI(vsCamNum)
                        v.CalType = vsCalType(vsCamNum)
                        SaveRobotCalibration(v, TRfn & tfn & ".tmx")
                    End If
                End If
            Case SystemObject.ToLower = "calsavestatus"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.SaveStatus
                    status = 0
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "pixelpermm"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    Dim fp As Double()
                    Dim mm As Double()
                    fp = New Double(1) {}
                    mm = New Double(1) {}
                    fp(0) = 1.0#
                    fp(1) = 1.0#
                    vsCamI.PixelPerMM(fp, mm)
                    value = Format(mm(0), "###0.000")
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case SystemObject.ToLower = "dxpixpermm"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.XpixPerMM
                    status = 0
                Else
                    rCal.XpixPerMM = value
                    status = 0
                End If
            Case SystemObject.ToLower = "dypixpermm"
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    value = rCal.YpixPerMM
                    status = 0
                Else
                    rCal.YpixPerMM = value
                    status = 0
                End If
            Case SystemObject.ToLower = "robcalpos"
                'these are world coordinates
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    Dim kk As Integer
                    value = ""
                    For kk = 0 To 3
                        value = value & Format(vsRobotCalibI(rCal.CamIdx).dRobotPts(kk, 0), "0.0000") & ","
                        value = value & Format(vsRobotCalibI(rCal.CamIdx).dRobotPts(kk, 1), "0.0000") & ","
                        value = value & Format(vsRobotCalibI(rCal.CamIdx).dRobotPts(kk, 2), "0.0000") & ","
                    Next
                    value = value.TrimEnd(",")
                    status = 0
                Else
                    'convert serialized data to array
                    Dim p() As String = value.Split(",")
                    Dim cnt As Integer
                    cnt = 0
                    Dim k As Integer
                    For k = 0 To 3
                        rCal.robotLocations(k, 0) = p(cnt + 0)    'x
                        rCal.robotLocations(k, 1) = p(cnt + 1)  'y
                        rCal.robotLocations(k, 2) = p(cnt + 2)    'z
                        cnt = cnt + 3
                    Next
                    status = 0
                End If
            Case SystemObject.ToLower = "robcalvispos"
                'these are image coordinates
                If (access = VisionServer.PropertyAcess.GetProperty) Then
                    Dim kim As Integer
                    value = ""
                    For kim = 0 To 3
                        value = value & Format(vsRobotCalibI(rCal.CamIdx).dImagePts(kim, 0), "0.0000") & ","
                        value = value & Format(vsRobotCalibI(rCal.CamIdx).dImagePts(kim, 1), "0.0000") & ","
                    Next

                    value = value.TrimEnd(",")
                    status = 0
                Else
                    'convert serialized data to array
                    Dim p() As String = value.Split(",")
                    Dim cnt As Integer
                    cnt = 0
                    Dim k As Integer
                    For k = 0 To 3
                        rCal.visionLocations(k, 0) = p(cnt + 0)    'x
                        rCal.visionLocations(k, 1) = p(cnt + 1)  'y
                        cnt = cnt + 2

                    Next
                    status = 0
                End If
            Case SystemObject.ToLower = "executearmcal"
                'perform a robot arm calibration
                status = RemoteRobotCalibration(rCal)
                If status = 0 Then VsCalType(rCal.CamIdx) = VsCalTypes.VsArm
            Case Else
                Dim pli As String() = value.Split(",")
                pvRemote_RemoteCommand(SystemObject, pli, rc)
                status = rc
        End Select
        UpdateStatus(False)
        Return (rc)
    End Function

    ''' <summary>
    ''' The robot arm calibration of the remote calibration's camera from its four vision and robot
    ''' locations; 0 when the transform was made, -1 when not.
    ''' </summary>
    Private Function RemoteRobotCalibration(ByVal RC As RemoteCal) As Integer
        Dim trans As New RobotTranslation
        For k As Integer = 0 To 3
            For axis As Integer = 0 To 2
                trans.RobotCalLoc(k, axis) = RC.robotLocations(k, axis)
            Next
            trans.VisionCalLoc(k, 0) = RC.visionLocations(k, 0)
            trans.VisionCalLoc(k, 1) = RC.visionLocations(k, 1)
        Next
        trans.IsValid = True
        Dim robCalib As RobotVisionCalib = SetRobotTranslationMatrix(trans)
        If robCalib Is Nothing Then Return -1
        vsRobTransI(RC.CamIdx) = trans
        vsRobotCalibI(RC.CamIdx) = robCalib
        Return 0
    End Function

    Private Function TargetCalibration(ByVal RC As RemoteCal) As Boolean
        Dim i As Integer
        SelectCamera(RC.cam)
        Dim cb As New ObmeRel.TargetCalibrate(vsCamI.oCamImage)
        Dim area As vbVsToolRect
        area = New vbVsToolRect
        area.dCenter = New Double(1) {}
        area.dCenter(0) = RC.X
        area.dCenter(1) = vsFrameHeight - RC.Y
        area.dWidth = RC.Width
        area.dHeight = RC.Height
        cb.iThreshold = RC.Thresh
        cb.yDarkSquares = RC.SquareIsDark
        cb.iMinBlobArea = RC.SquareMinArea
        cb.tToolRect = area
        cb.dSquareSize = RC.SquareSize
        cb.dFilterDistFraction = 20.0  'filter that nearest neighbor Must be this value of the nearest neighbor distance
        cb.dSquareSpacing = RC.SquarePitch
        cb.yDrawGraphics = -1                'graphic on 

        i = cb.SquaresCalibrate()
        If i = 0 Then

            RC.ResultRMS = cb.RMS
            RC.ResultMaxError = cb.MaxError
            RC.ResultNumCornersFound = cb.NumCornersFound
            RC.ResultNumCornersUsed = cb.NumCornersUsed
            RC.CalErrorNum = cb.iResultFlags
            RC.CalErrorStr = cb.ErrorString
            Return True
        Else
            RC.ResultRMS = 0
            RC.ResultMaxError = 0
            RC.ResultNumCornersFound = 0
            RC.ResultNumCornersUsed = 0
            RC.CalErrorNum = cb.iResultFlags
            RC.CalErrorStr = cb.ErrorString
            Return False
        End If
    End Function
    'calculate the pixel to mm calibration
    Private Sub ManualMMperPixelCal(ByVal RC As RemoteCal)
        Try
            'Reset to calibrate 
            Dim cc As New ObmeRel.Calibrate(vsCamI.oCamImage, 4)
            Dim idx As Integer
            Dim XmmPerPix As Double
            Dim YmmPerPix As Double
            ' Manual (pixel value to mm value) calibration
            XmmPerPix = 1 / RC.XpixPerMM
            YmmPerPix = 1 / RC.YpixPerMM
            ' erase current calibration
            Dim cEC As New ObmeRel.Calibrate(vsCamI.oCamImage, 0)
            'reset the calibration to no calibration
            If (cEC.DoIt() <> 0) Then Logging.LogFile.WriteLine("Erasing the calibration failed")

            'pixelwise target to make pixel to mm cal
            cc.dImagePts(0, 0) = 0.0
            cc.dImagePts(0, 1) = 0.0
            cc.dImagePts(1, 0) = 1.0
            cc.dImagePts(1, 1) = 0.0
            cc.dImagePts(2, 0) = 1.0
            cc.dImagePts(2, 1) = 1.0
            cc.dImagePts(3, 0) = 0.0
            cc.dImagePts(3, 1) = 1.0

            'compute world points from the given mm per pixel
            For idx = 0 To 3
                cc.dWorldPts(idx, 0) = cc.dImagePts(idx, 0) * XmmPerPix
                cc.dWorldPts(idx, 1) = cc.dImagePts(idx, 1) * YmmPerPix
            Next
            If (cc.DoIt() = 0) Then
                'done
                RC.CalErrorNum = 0
                RC.CalErrorStr = "Success"
            Else
                RC.CalErrorNum = ObmeRel.TargetCalibrate.ResultFlags.TCALIB_INVALID_PARAMETER
                RC.CalErrorStr = "TCALIB_INVALID_PARAMETER"
            End If


        Catch ex As Exception
            Logging.LogFile.WriteLine("ManualMMperPixelCal: " & ex.Message)
            RC.CalErrorNum = ObmeRel.TargetCalibrate.ResultFlags.TCALIB_INVALID_PARAMETER
            RC.CalErrorStr = ex.Message
        End Try

    End Sub

    Private Sub InitMenuItems()

    End Sub
End Class
