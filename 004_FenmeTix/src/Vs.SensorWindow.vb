' A motion-sensing camera tool: it grabs frames into two alternating buffers, takes their absolute
' difference inside the tool rectangle, runs a Sobel edge filter and an erosion on that
' difference, then counts the white pixels left. The count is compared with PixelChangeAmount to
' decide that motion has started or stopped, according to SenseMode. Settings live in the sSize,
' iOpr and sOpr arrays, indexed by the enums below and exposed through the properties.
' SetToolButton drives PerformOperation, which shares vsToolBusy, vsToolAbort, vsMotionInfo and
' vsPixelCount with the ShowStatus dialog thread and appends one VisionResult to Results per run.
Imports ObmeRel
Imports System.Math
Imports System.IO
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Threading
Imports Microsoft.VisualBasic
Imports Logging
Imports FenmeTix.ObmeRelInterface
Partial Public Class Vs
    Partial Public Class SensorWindow
        Implements IVisionTool

        ''' <summary>
        ''' Placeholder inspection type with a single NONE member.
        ''' </summary>
        Public Enum SWInspectType
            NONE
        End Enum

        ''' <summary>
        ''' Slot names for the sSize geometry array; eleven names index into sixteen slots.
        ''' </summary>
        Public Enum eAsize
            oXpos
            oYpos
            oWidth
            oHeight
            oAngle
            oRelXpos
            oRelYpos
            oRelAngle
            oXoffset
            oYoffset
            oAngleOffset
        End Enum
        ''' <summary>
        ''' Slot names for the iIns integer inspection array.
        ''' </summary>
        Public Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Slot names for the iOpr array; oWindowMode holds SenseMode and oThreshold holds
        ''' EdgeThreshold, not what their names suggest.
        ''' </summary>
        Public Enum iOperate
            oCamera
            oWindowMode
            oBitPlane
            oCountWhitePixels
            oThreshold
            oPixelChange
            oShowResults
            oMaxResults
        End Enum

        ''' <summary>
        ''' Positions inside VisionResult.sData: slot 0 is the final pixel count, slot 1 the elapsed
        ''' seconds, as written by PerformOperation and read by the Result properties.
        ''' </summary>
        Public Enum ResultIndex
            iPixelCount
            sActualTime
        End Enum
        ''' <summary>
        ''' Index names for the oVt related-tool array, whose single slot holds the tool named by
        ''' RelativeToolName.
        ''' </summary>
        Public Enum oVisionTools
            oRelTool
        End Enum
        ''' <summary>
        ''' Slot names for the sOpr single-precision settings array: delay, timeout and the three
        ''' camera settings applied before acquisition.
        ''' </summary>
        Public Enum sOperate
            oDelayTime
            oTimeout
            sExposureTime
            sGain
            sOffset
        End Enum

        ''' <summary>
        ''' Slot names for the sIns array; oInsActual is the slot InspectionTest resets.
        ''' </summary>
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum

        ''' <summary>
        ''' WAIT_MOTION_START finishes once the changed-pixel count rises above PixelChangeAmount;
        ''' WAIT_MOTION_STOP finishes once it falls below it.
        ''' </summary>
        Public Enum iSenseMode
            WAIT_MOTION_START
            WAIT_MOTION_STOP
        End Enum

        ''' <summary>
        ''' Builds a tool with working defaults: camera from the global camera number, a 100-pixel
        ''' change limit, edge threshold 15, 5 s timeout, no post-delay, and waiting for motion to
        ''' stop.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)
            iOpr(iOperate.oCamera) = VsGlobal.vsCamNum
            iOpr(iOperate.oShowResults) = 0
            eGraphic = Graphics
            Dim Toolrect As New vbVsToolRect
            Toolrect.dCenter = New Double(1) {}
            ' The pixel window starts with a zeroed rectangle; InitTool later rebuilds it from the
            ' stored geometry.
            pixelWindow = New ObmeRel.CountPixels(camImage.oCamImage, ObmeRel.CountPixels.Mode.MODE_BINARY, 7, Toolrect, 1)
            pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE
            PixelChangeAmount = 100
            EdgeThreshold = 15
            MaximumTimeout = 5
            DelayAfterComplete = 0
            SenseMode = iSenseMode.WAIT_MOTION_STOP

            ExposureTime = 20
            VideoGain = 1
            VideoOffset = 0

            InitButtons()
        End Sub

        ''' <summary>
        ''' Drag handles are rebuilt on demand and marked NonSerialized, so they are left out of any
        ''' serialized copy of the tool.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0

        ''' <summary>
        ''' Unlike the handles, these fields carry no NonSerialized mark, so the setting arrays
        ''' travel with the tool when it is serialized.
        ''' </summary>
        Private oResult As New ResultObject
        Private oVt(0 To 0) As IVisionTool
        Private sSize(0 To 15) As Single

        Private sIns(0 To 10) As Single
        Private iIns(0 To 10) As Integer
        Private sOpr(0 To 10) As Single
        Private iOpr(0 To 10) As Integer

        ''' <summary>
        ''' With a Nothing path only the graphics object is swapped; otherwise the handles and pixel
        ''' window are recreated and the window takes its centre, size, angle and white-pixel flag
        ''' from sSize and iOpr, so those arrays must already be filled.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            If Path Is Nothing Then
            Else
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate
                Dim Toolrect As New vbVsToolRect
                Toolrect.dCenter = New Double(1) {}

                pixelWindow = New ObmeRel.CountPixels(camImage.oCamImage, ObmeRel.CountPixels.Mode.MODE_BINARY, 7, Toolrect, 1)
                pixelWindow.tToolRect.dCenter(0) = sSize(eAsize.oXpos)
                pixelWindow.tToolRect.dCenter(1) = sSize(eAsize.oYpos)
                pixelWindow.tToolRect.dWidth = sSize(eAsize.oWidth)
                pixelWindow.tToolRect.dHeight = sSize(eAsize.oHeight)
                pixelWindow.tToolRect.dAngle = sSize(eAsize.oAngle)

                pixelWindow.yCountWhitePixels = iOpr(iOperate.oCountWhitePixels)


                pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE
                ' Clearing the result list means results from before the reload are not reported.
                Results.Results = New ArrayList
                InitButtons()
            End If

        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SaveTool

        End Function

        ''' <summary>
        ''' Hit test against the tool's axis-aligned centre, width and height, delegated to the
        ''' global helper.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.Contains
            Return VsGlobal.vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Returns 0 when the pixel window is released and 1 if releasing it throws.
        ''' </summary>
        Public Function Dispose() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Dispose
            Try
                pixelWindow.Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Copies settings onto a fresh tool bound to the global camera image; xPos, yPos and width
        ''' are assigned after RelativeToolName, so they win over anything the link setter writes.
        ''' </summary>
        Public Function Clone() As FenmeTix.ObmeRelInterface.IVisionTool Implements FenmeTix.ObmeRelInterface.IVisionTool.Clone
            Dim vt As Vs.SensorWindow = New Vs.SensorWindow(VsGlobal.vsCamI, eGraphic)

            vt.Name = Name
            vt.angle = angle
            vt.camera = camera
            vt.DisplayMode = DisplayMode

            vt.height = height


            vt.AngleOffset = AngleOffset
            vt.xOffset = xOffset
            vt.yOffset = yOffset
            vt.relAngle = relAngle
            vt.RelativeToolName = RelativeToolName
            vt.relXpos = relXpos
            vt.relYpos = relYpos
            vt.ShowResults = ShowResults
            vt.toolShape = toolShape
            vt.SenseMode = SenseMode
            vt.PixelChangeAmount = PixelChangeAmount
            vt.EdgeThreshold = EdgeThreshold
            vt.MaximumTimeout = MaximumTimeout
            vt.DelayAfterComplete = DelayAfterComplete
            vt.ExposureTime = ExposureTime
            vt.VideoGain = VideoGain
            vt.VideoOffset = VideoOffset


            vt.width = width
            vt.xPos = xPos
            vt.yPos = yPos


            Return vt
        End Function

        ''' <summary>
        ''' Hands back the button arrays that InitButtons fills.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As Color) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetToolButtons
            Dim ss As iSenseMode
            ss = SenseMode

            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled

        End Function

        ''' <summary>
        ''' Button 0 starts the continuous test (mode 1); button 1 switches the display to mono and
        ''' shows the thresholded difference once (mode 2). Any other index does nothing.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    PerformOperation(1)
                Case 1
                    VsGlobal.VsSetMonoDisplay()
                    PerformOperation(2)
            End Select
        End Function


        ''' <summary>
        ''' Two buttons whose indexes must match the cases handled in SetToolButton.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(1)
            ReDim oButtonEnabled(1)

            oButtonNames(0) = "Test Motion (Continuous)"
            oButtonEnabled(0) = True

            oButtonNames(1) = "Show Motion Image"
            oButtonEnabled(1) = True


        End Sub


        ''' <summary>
        ''' Rejects every property query with the same error code, whatever the mode or name.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery

            Return PVCOMM.VisionServer.ErrorCodes.NOT_A_VISION_TOOL_ERROR
        End Function

        ''' <summary>
        ''' Pairs each result name with its sData slot from ResultIndex.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(3)
            ReDim RIndex(3)

            ResultNames(0) = "ResultPixelCount"
            RIndex(0) = ResultIndex.iPixelCount

            ResultNames(1) = "ResultActualTime"
            RIndex(1) = ResultIndex.sActualTime
        End Function

        ''' <summary>
        ''' Puts handles at the edge midpoints and the rotate handle at a corner; for xPos 100, yPos
        ''' 50, width 40, height 20 that gives top (100,60), bottom (100,40), left (80,50), right
        ''' (120,50) and rotate (80,40).
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + height / 2
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - height / 2
            oLeftHandle.XPos = xPos - width / 2
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + width / 2
            oRightHandle.Ypos = yPos
            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2
        End Sub

        ''' <summary>
        ''' A nonzero pixel-window flag word is passed out as the inspection result; when the flags
        ''' are zero, InspectionResult keeps its incoming value. Exceptions end in a message box,
        ''' not a return code.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                sIns(sInspect.oInsActual) = 0
                If pixelWindow.iResultFlags <> 0 Then
                    sIns(sInspect.oInsActual) = 0
                    InspectionResult = CInt(pixelWindow.iResultFlags)
                    Exit Sub
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try
        End Sub

        ''' <summary>
        ''' Index above 1 adds the overlay to the image display; in run mode GraphicOff hides
        ''' everything, while the automatic and on settings behave alike here.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As OperationMode, ByVal Index As Integer)
            If oMode = OperationMode.VsRunMode Then
                Select Case VsGlobal.vsToolOverlay
                    Case VsGlobal.GraphicMode.GraphicAutomatic
                        pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE + DisplayMode.DISPLAY_OVERLAY
                        End If
                    Case VsGlobal.GraphicMode.GraphicOff
                        pixelWindow.eDisplayMode = DisplayMode.DISPLAY_NONE
                    Case VsGlobal.GraphicMode.GraphicOn
                        pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE + DisplayMode.DISPLAY_OVERLAY
                        End If
                End Select
            Else
                pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE
                If Index > 1 Then
                    pixelWindow.eDisplayMode = DisplayMode.DISPLAY_IMAGE + DisplayMode.DISPLAY_OVERLAY
                End If
            End If
        End Sub

        Private Sub SetToolProperties()

        End Sub

        ''' <summary>
        ''' Runs one sense session and returns 0 on a decision, -1 if another session is busy,
        ''' AcquireFailed or Failed codes, or -999 on an exception. Mode 1 loops until aborted, mode
        ''' 2 shows one thresholded difference, and any other mode waits for the SenseMode condition
        ''' until MaximumTimeout.
        ''' </summary>
        Private Function PerformOperation(ByVal Mode As Integer) As Integer
            Dim rc As Integer = 0
            Dim dElapsed As Double
            Dim nCurrImage As Integer
            Try
                ' The busy flag is shared by every sensor window, so only one session can run at a
                ' time.
                If vsToolBusy Then
                    rc = -1
                    Return rc
                End If

                vsToolBusy = True
                vsToolAbort = False

                ' The text shown by the status dialog thread depends on the mode and on which
                ' condition is awaited.
                If Mode = 1 Then
                    vsMotionInfo = "Test Motion Sense."
                ElseIf SenseMode = iSenseMode.WAIT_MOTION_START Then
                    vsMotionInfo = "Waiting For Motion" & vbCrLf & _
                                  "Please Stand By ..."
                Else
                    vsMotionInfo = "Waiting For NO Motion" & vbCrLf & _
                                  "Please Stand By ..."
                End If
                'Can we aquire a image.
                Dim vsToolRect As New vbVsToolRect
                vsToolRect.dCenter = New Double(1) {}

                'Aquire frames
                For Index As Integer = 0 To 1
                    ' Both frame buffers use the camera's pixel format, YUV packed for colour and
                    ' 8-bit otherwise, so the difference operation gets matching inputs.
                    If IsCameraColor(vsCamI) Then
                        vscamimage(Index) = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.IMG_YUV24_PACKED, ObmeRel.CamImage.ImagePixelSize.IMG_CUSTOM_FLAT, -1)
                    Else
                        vscamimage(Index) = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.IMG_8_BITS, ObmeRel.CamImage.ImagePixelSize.IMG_CUSTOM_FLAT, -1)
                    End If
                Next
                Dim sAbsDiff As ObmeRel.Arithmetic
                Dim BMorph As ObmeRel.BMorph
                Dim EdgeFilter As ObmeRel.EdgeFilter
                Dim svImageInfo As ObmeRel.CamImage.CamImageInfo
                Dim sCountPixels As ObmeRel.CountPixels
                Dim oRes As Vs.VisionResult
                Dim iThreshImage As CamImage
                Dim DisplayStatus As Integer

                If IsCameraColor(vsCamI) Then
                    iThreshImage = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.IMG_YUV24_PACKED, ObmeRel.CamImage.ImagePixelSize.IMG_CUSTOM_FLAT, -1)
                Else
                    iThreshImage = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.IMG_8_BITS, ObmeRel.CamImage.ImagePixelSize.IMG_CUSTOM_FLAT, -1)
                End If

                vsToolRect.dCenter(0) = xPos
                vsToolRect.dCenter(1) = yPos
                vsToolRect.dWidth = width
                vsToolRect.dHeight = height

                ' The pipeline is built once and rerun every loop: the absolute difference of
                ' buffers 0 and 1 lands in iThreshImage, then the edge filter and erosion work on
                ' it in place, and the counter reads the result, all limited to the tool
                ' rectangle.
                sAbsDiff = New ObmeRel.Arithmetic(vscamimage(0).oCamImage, vscamimage(1).oCamImage, _
                vsToolRect, ObmeRel.Arithmetic.Operation.OPERATION_ABS_DIFF, _
                iThreshImage.oCamImage)

                EdgeFilter = New ObmeRel.EdgeFilter(iThreshImage.oCamImage, 7, vsToolRect, ObmeRel.EdgeFilter.Method.FILTER_SOBEL, -1, iThreshImage.oCamImage, 7, 0)
                EdgeFilter.iThreshold = EdgeThreshold

                BMorph = New ObmeRel.BMorph(iThreshImage.oCamImage, 7, vsToolRect, ObmeRel.BMorph.Operation.MORPH_EROSION7, iThreshImage.oCamImage, 7, 0)

                sCountPixels = New ObmeRel.CountPixels(iThreshImage.oCamImage, ObmeRel.CountPixels.Mode.MODE_BINARY, 7, vsToolRect, -1)
                sCountPixels.yCountWhitePixels = -1
                svImageInfo = New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)

                ' Inq loads the camera's current settings so that only exposure, gain and offset
                ' are overridden before Set applies them.
                svImageInfo.Inq()
                svImageInfo.dExposureTime = ExposureTime
                svImageInfo.dGain = VideoGain
                svImageInfo.dOffset = VideoOffset
                svImageInfo.Set()

                ' Timer is seconds since midnight; adding 86400 and taking Mod 86400 keeps elapsed
                ' times correct across midnight, e.g. start 86399.5 and now 0.7 give 1.2 s.
                Dim Start As Double = Microsoft.VisualBasic.DateAndTime.Timer

                dElapsed = 0
                ' The first frame goes into buffer 0 as the baseline that the first loop pass is
                ' compared against.
                If vscamimage(0).Acquire(ObmeRel.CamImage.Wait.WAIT) < 0 Then
                    rc = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                Else
                    Dim tp As Thread
                    tp = New Threading.Thread(AddressOf ShowStatus)

                    ' Mode 2 ends after one pass with its own message box, so no status dialog is
                    ' started for it.
                    If Mode <> 2 Then
                        tp.Start()
                    End If

                    vsToolAbort = False
                    vsPixelCount = 0
                    LogFile.WriteLine("Entering WHILE LOOP")
                    Dim CurrentImage As Integer
                    CurrentImage = 1
                    ' In mode 1 the time limit is ignored, so the loop ends only on abort or an
                    ' acquire failure.
                    While ((Microsoft.VisualBasic.DateAndTime.Timer - Start + 86400) Mod 86400 < MaximumTimeout Or Mode = 1)
                        Console.Write("p.")
                        ' CurrentImage starts at 1, so acquisitions alternate buffers 1, 0, 1,
                        ' ..., and the difference always compares the two newest frames.
                        nCurrImage = CurrentImage And 1
                        CurrentImage += 1

                        If vscamimage(nCurrImage).Acquire(ObmeRel.CamImage.Wait.WAIT) < 0 Then
                            rc = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                            GoTo CreateResult
                        End If

                        DisplayStatus = vsEnv.Display(vscamimage(nCurrImage).oCamImage, -1, -1)

                        ' A nonzero DoIt return is only logged; the pass continues with whatever
                        ' the image holds.
                        If sAbsDiff.DoIt() Then
                            LogFile.WriteLine("Arithmetic failed")
                            LogFile.WriteLine(sAbsDiff.ErrorString)
                        End If
                        If EdgeFilter.DoIt() Then
                            LogFile.WriteLine("EdgeFilter failed")
                            LogFile.WriteLine(EdgeFilter.ErrorString)
                        End If
                        If BMorph.DoIt <> 0 Then
                            LogFile.WriteLine("BMorph failed")
                            LogFile.WriteLine(BMorph.ErrorString)
                        End If

                        ' Shows the thresholded difference and waits for the user to dismiss it
                        ' before restoring the live image and reporting success.
                        If Mode = 2 Then
                            vsEnv.Display(iThreshImage.oCamImage, -1, -1)
                            Dim Msg As String
                            Msg = "Motion Sense Threhold Image." & vbCrLf
                            Msg &= "No motion will show all black in AOI." & vbCrLf
                            Msg &= "Motion will show up as white pixels."
                            System.Windows.Forms.MessageBox.Show(Msg, "Image Threshold", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            vsEnv.Display(vsCamI.oCamImage, -1, -1)
                            rc = 0
                            GoTo CreateResult
                        End If

                        ' vsPixelCount is published for the status dialog before the decision, so
                        ' the dialog shows every count, including in test mode.
                        If sCountPixels.DoIt <> 0 Then
                            System.Console.WriteLine("Pixel counter failed")
                            System.Console.WriteLine(sCountPixels.ErrorString)
                        Else
                            vsPixelCount = sCountPixels.iPixelCount
                            Select Case SenseMode
                                ' Strict comparisons: with PixelChangeAmount 100, a count of 150
                                ' means motion and 80 means no motion, while exactly 100 satisfies
                                ' neither mode and the loop goes on.
                                Case iSenseMode.WAIT_MOTION_START
                                    If sCountPixels.iPixelCount > PixelChangeAmount Then
                                        System.Console.WriteLine("Motion detected!")
                                        ' Mode 1 logs the decision but keeps looping so the
                                        ' operator can watch the count change.
                                        If Mode <> 1 Then
                                            GoTo CreateResult
                                        End If
                                    End If
                                Case iSenseMode.WAIT_MOTION_STOP
                                    If sCountPixels.iPixelCount < PixelChangeAmount Then
                                        System.Console.WriteLine("No Motion")
                                        If Mode <> 1 Then
                                            GoTo CreateResult
                                        End If
                                    End If
                            End Select
                        End If
                        ' The abort flag is checked once per pass, after the pixel count.
                        If vsToolAbort Then
                            rc = PVCOMM.VisionServer.ErrorCodes.Failed
                            GoTo CreateResult
                        End If

                        'Put back the original frame
                        vsEnv.Display(vscamimage(nCurrImage).oCamImage, -1, -1)
                        ' Pumps the UI message queue so the form stays responsive while this loop
                        ' runs on its thread.
                        Application.DoEvents()
                    End While
                    ' Reached only when the timeout expires without a decision.
                    System.Console.WriteLine("Exit Failed")

                    rc = PVCOMM.VisionServer.ErrorCodes.Failed
                End If
CreateResult:
                ' Elapsed time uses the same midnight-safe formula as the loop.
                dElapsed = (Microsoft.VisualBasic.DateAndTime.Timer - Start + 86400) Mod 86400
                oRes = New VisionResult
                oRes.sData = New Single(1) {}
                oRes.Xpos = xPos
                oRes.Ypos = yPos
                oRes.Theta = angle


                ' Reads the counter even after an acquire failure, so the reported count is
                ' whatever the last successful pass produced.
                oRes.sData(ResultIndex.iPixelCount) = sCountPixels.iPixelCount
                oRes.sData(ResultIndex.sActualTime) = dElapsed
                oRes.ObjectErrorCode = rc
                Select Case rc
                    Case 0
                        oRes.ObjectErrorCodeString = "Success"
                        ' On success, either wait the configured delay (checking abort every 10
                        ' ms) and then grab a fresh frame, or copy the last sensed frame into the
                        ' main camera image.
                        If DelayAfterComplete > 0 Then
                            Dim DelayStart As Double = Microsoft.VisualBasic.DateAndTime.Timer
                            vsMotionInfo = "Waiting " & DelayAfterComplete & " seconds." & vbCrLf & _
                                          "Please Stand By ..."
                            While (Microsoft.VisualBasic.DateAndTime.Timer - DelayStart + 86400) Mod 86400 < DelayAfterComplete
                                If vsToolAbort Then
                                    Exit While
                                End If
                                System.Threading.Thread.Sleep(10)
                            End While
                            vsCamI.Acquire(ObmeRel.CamImage.Wait.WAIT)
                        Else

                            ' The copy rectangle covers the whole frame; a 640 by 480 frame gives
                            ' centre (319.5, 239.5) and size 640 by 480.
                            vsToolRect.dCenter(0) = (vsFrameWidth - 1) / 2.0
                            vsToolRect.dCenter(1) = (vsFrameHeight - 1) / 2.0

                            vsToolRect.dWidth = vsFrameWidth
                            vsToolRect.dHeight = vsFrameHeight
                            Dim sCopy As New ObmeRel.Copy( _
                                    vscamimage(nCurrImage).oCamImage, _
                                    0, _
                                    vsToolRect, _
                                    0, _
                                    vsCamI.oCamImage)
                            sCopy.DoIt()
                            sCopy.Dispose()

                            ' Colour cameras get a fresh acquisition after the copy.
                            If IsCameraColor(vsCamI) Then
                                vsCamI.Acquire(ObmeRel.CamImage.Wait.WAIT)
                            End If
                        End If
                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    Case PVCOMM.VisionServer.ErrorCodes.Failed
                        oRes.ObjectErrorCodeString = "Operation Failed"
                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    Case PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                        oRes.ObjectErrorCodeString = "Acquire Failed"
                    Case Else
                        oRes.ObjectErrorCodeString = "Unknown Error"
                End Select
                System.Console.WriteLine(oRes.ObjectErrorCodeString)
                ' Every session that gets this far appends one result, so Results grows with each
                ' run until InitTool clears it.
                Results.Results.Add(oRes)

                System.Console.WriteLine("Disposing Objects")
                ' The pipeline objects and buffers are created per session and released here.
                BMorph.Dispose()
                sCountPixels.Dispose()
                EdgeFilter.Dispose()
                sAbsDiff.Dispose()
                vscamimage(0).Dispose()
                vscamimage(1).Dispose()
                iThreshImage.Dispose()
                System.Console.WriteLine("Disposing Complete")
                ' Setting abort ends the ShowStatus loop so its dialog closes, and clearing busy
                ' lets the next session start.
                vsToolAbort = True
                vsToolBusy = False
                System.Console.WriteLine("Returning From Sense")

                Return rc
            Catch ex As Exception
                vsToolAbort = True
                vsToolBusy = False
                Return -999
            End Try
        End Function

        ''' <summary>
        ''' Runs on its own thread: shows a topmost status dialog and refreshes it from the shared
        ''' count and message until the session sets vsToolAbort or the dialog reports done.
        ''' </summary>
        Private Sub ShowStatus()
            Dim SenseDlg As New dlgStatus2
            SenseDlg.SetStatus = vsMotionInfo
            SenseDlg.Show()
            SenseDlg.TopMost = True
            While vsToolAbort = False
                SenseDlg.GplSenseInfo = "Sense: " & vsPixelCount
                SenseDlg.SetStatus = vsMotionInfo
                If SenseDlg.GplStatusDone Then
                    Exit While
                End If
                Application.DoEvents()
            End While
            SenseDlg.Close()
        End Sub

        ''' <summary>
        ''' Thresholds the live camera image in place inside the tool rectangle, keeping values
        ''' between the two limits.
        ''' </summary>
        Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
            Dim Thresh As Threshold
            Dim Toolrect As New vbVsToolRect
            Toolrect.dCenter = New Double(1) {}
            Dim tempwidth, tempheight As Double
            tempwidth = width
            tempheight = height

            Toolrect.dCenter(0) = xPos
            Toolrect.dCenter(1) = yPos
            Toolrect.dWidth = tempwidth
            Toolrect.dHeight = tempheight

            Thresh = New Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, Toolrect, vsCamI.oCamImage, 7, 0)

            Thresh.DoIt()

        End Sub
        ''' <summary>
        ''' Runs a Sobel edge filter in place on the live camera image inside the tool rectangle;
        ''' the threshold actually applied is EdgeThreshold, set just before DoIt.
        ''' </summary>
        Private Sub EdgeThresholdImage(ByVal Thresh As Integer)
            Dim Edge As EdgeFilter
            Dim Toolrect As New vbVsToolRect
            Toolrect.dCenter = New Double(1) {}
            Dim tempwidth, tempheight As Double
            tempwidth = width
            tempheight = height

            Toolrect.dCenter(0) = xPos
            Toolrect.dCenter(1) = yPos
            Toolrect.dWidth = tempwidth
            Toolrect.dHeight = tempheight

            Edge = New EdgeFilter( _
                vsCamI.oCamImage, _
                7, _
                Toolrect, _
                ObmeRel.EdgeFilter.Method.FILTER_SOBEL, _
                Thresh, _
                vsCamI.oCamImage, _
                7, _
                0 _
            )
            Edge.iThreshold = EdgeThreshold
            Edge.DoIt()

        End Sub

#Region "3. Operation"

        ''' <summary>
        ''' Stored in the oWindowMode slot of iOpr; PerformOperation reads it on each pass to pick
        ''' the motion test.
        ''' </summary>
        <DefaultValue(iSenseMode.WAIT_MOTION_START), Category("3. Operation"), Description("Operating Mode")> _
        Public Property SenseMode() As iSenseMode
            Get
                Return iOpr(iOperate.oWindowMode)
            End Get
            Set(ByVal Value As iSenseMode)
                iOpr(iOperate.oWindowMode) = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to the edge filter in each sense session and in EdgeThresholdImage.
        ''' </summary>
        <DefaultValue(128), Category("3. Operation"), Description("Threshold Value (0-255)")> _
        Public Property EdgeThreshold() As Integer
            Get
                Return iOpr(iOperate.oThreshold)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oThreshold) = Value
            End Set
        End Property

        ''' <summary>
        ''' Seconds to hold after a successful sense before reacquiring; zero or less skips the wait
        ''' and copies the sensed frame instead.
        ''' </summary>
        <DefaultValue(128), Category("3. Operation"), Description("Delay after complete (seconds)")> _
        Public Property DelayAfterComplete() As Single
            Get
                Return sOpr(sOperate.oDelayTime)
            End Get
            Set(ByVal Value As Single)
                sOpr(sOperate.oDelayTime) = Value
            End Set
        End Property

        ''' <summary>
        ''' Seconds compared with the midnight-safe elapsed time; e.g. 5 ends a non-test session
        ''' that has reached no decision after 5 s with Failed.
        ''' </summary>
        <DefaultValue(128), Category("3. Operation"), Description("Wait Timeout (seconds)")> _
        Public Property MaximumTimeout() As Single
            Get
                Return sOpr(sOperate.oTimeout)
            End Get
            Set(ByVal Value As Single)
                sOpr(sOperate.oTimeout) = Value
            End Set
        End Property

        ''' <summary>
        ''' Pixel-count limit compared strictly against the eroded difference count.
        ''' </summary>
        <DefaultValue(128), Category("3. Operation"), Description("Change Threshold (in pixels)")> _
            Public Property PixelChangeAmount() As Integer
            Get
                Return iOpr(iOperate.oPixelChange)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oPixelChange) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns "NONE" when no tool is linked, otherwise the linked tool's property name.
        ''' </summary>
        <DefaultValue(""), Category("3. Operation"), Description("Select a tool name from the defined vision tools."), Browsable(False), TypeConverter(GetType(ToolList))> _
        Public Property RelativeToolName() As String
            Get
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    Dim vt As IVisionTool

                    vt = CType(oVt(0), IVisionTool)
                    Return vsGetPropertyName(vt)
                End If
            End Get
            Set(ByVal Value As String)
                ' The old link is cleared first, so an unknown name or a circular link leaves the
                ' tool unlinked.
                oVt(0) = Nothing
                vsSelectedRelChanged = True
                Dim vt As IVisionTool
                Dim TempAngle As Double
                Dim TempX As Double
                Dim TempY As Double


                For Each vt In vsToolList
                    If vsGetPropertyName(vt) = Value Then
                        If vsCheckCircularLink(vt, Name, Type) Then
                            System.Windows.Forms.MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return
                        Else
                            ' Position and angle are captured before linking and written back
                            ' after, so the tool keeps its values across the change, and the
                            ' handles are then realigned.
                            TempX = xPos
                            TempY = yPos
                            TempAngle = angle

                            oVt(0) = vt

                            xPos = CSng(TempX)
                            yPos = CSng(TempY)
                            angle = CSng(TempAngle)
                            setToolHandles()
                            Return
                        End If
                    End If
                Next
            End Set
        End Property

#End Region

#Region "3A. Advanced Operation"
        ''' <summary>
        ''' Applied to the camera through CamImageInfo just before a session starts acquiring.
        ''' </summary>
        <DefaultValue(25), Description("Camera Exposure time in milliseconds"), Category("3A. Advanced Operation")> _
        Public Property ExposureTime() As Single
            Get
                Return sOpr(sOperate.sExposureTime)
            End Get
            Set(ByVal Value As Single)
                sOpr(sOperate.sExposureTime) = Value
            End Set
        End Property

        <DefaultValue(1), Description("Camera Gain (.5 to 2.0)"), Category("3A. Advanced Operation")> _
        Public Property VideoGain() As Single
            Get
                Return sOpr(sOperate.sGain)
            End Get
            Set(ByVal Value As Single)
                sOpr(sOperate.sGain) = Value
            End Set
        End Property

        <DefaultValue(0), Description("Camera Offset (-127 to 127)"), Category("3A. Advanced Operation")> _
        Public Property VideoOffset() As Single
            Get
                Return sOpr(sOperate.sOffset)
            End Get
            Set(ByVal Value As Single)
                sOpr(sOperate.sOffset) = Value
            End Set
        End Property

#End Region

#Region "5. Results Settings"

        ''' <summary>
        ''' Chooses which stored result the Result properties below report.
        ''' </summary>
        <DefaultValue(0), Description("Select Result"), Category("5. Results Settings"), Browsable(False)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

#End Region

#Region "6. Results"
        '************************************************
        '             RESULTS
        '     The following are Results.  A Results
        '     should NOT have any default values.  All
        '     results must have a ReadOnly Attribute.
        '     It is also advised that results be
        '     categorized under "Results".  This
        '     mechanism is designed to show the User
        '     the results of runtime operation of the
        '     interface.  It should not be used to
        '     configure the interface.
        '
        '************************************************

        <DefaultValue(0), Description("X position of selected result"), Category("6. Results")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <DefaultValue(0), Description("Y position of selected result"), Category("6. Results")> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <DefaultValue(0), Description("Angle of selected result"), Category("6. Results")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <DefaultValue(0), Description("Number of results available"), Category("6. Results"), Browsable(False)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        ''' <summary>
        ''' With no stored results, reports the low 16 bits of the pixel window's flags; e.g. flags
        ''' &amp;H10002 give 2.
        ''' </summary>
        <DefaultValue(0), Description("Tool Error Code"), Category("6. Results")> _
        Public ReadOnly Property ResultErrorCode() As Integer
            Get
                If Results.ResultCount = 0 Then
                    Return CInt(pixelWindow.iResultFlags) And &HFFFF
                End If
                Return Results.ResultErrorCode
            End Get
        End Property

        <DefaultValue(0), Description("Tool Error String"), Category("6. Results"), Browsable(False)> _
        Public ReadOnly Property ResultErrorString() As String
            Get
                Return Results.ResultSelected.ObjectErrorCodeString
            End Get
        End Property

        ''' <summary>
        ''' Reads the sData slot that PerformOperation fills with the final pixel count.
        ''' </summary>
        <DefaultValue(0), Description("Pixel Count (Binary only)"), Category("6. Results")> _
        Public ReadOnly Property ResultPixelCount() As Single
            Get
                Return Results.ResultsData(ResultIndex.iPixelCount)
            End Get
        End Property
        ''' <summary>
        ''' Seconds from the start of acquisition to the decision, timeout or abort.
        ''' </summary>
        <DefaultValue(0), Description("Actual Time (seconds)"), Category("6. Results")> _
        Public ReadOnly Property ResultActualTime() As Single
            Get
                Return Results.ResultsData(ResultIndex.sActualTime)
            End Get
        End Property
#End Region
#Region "Display"

        ''' <summary>
        ''' Passes straight through to the pixel window, so this setting is lost when InitTool
        ''' recreates that window.
        ''' </summary>
        <DefaultValue(0), Description("Tool display mode"), Category("Display"), Browsable(False)> _
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

#End Region

    End Class
End Class
