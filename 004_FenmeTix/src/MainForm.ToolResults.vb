' Answers vision-server requests for tool results and result counts, runs a single tool or a whole
' process for a given tree node, and dispatches menu and toolbar actions for the main form. Result
' lookups walk the global process list and match process and tool names without regard to case.
' When no tool name is given, they use the process's last tool. Each outcome is packed into a
' PvResults record whose Status holds an error code. Running a tool sets the shared current tool
' and display list, which the property grid, the finder wizard and the redraw code read
' afterwards. Overlay redraws use the last-run process name and last displayed result position,
' both kept in shared state.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports ActiproSoftware.DockableWindow
Imports ActiproSoftware.ToolWindow
Imports FenmeTix.ObmeRelInterface
Imports FenmeTix.DrawingControl
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Rectangle
Imports FenmeTix.ObmeRelAutomation
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography
Imports Logging

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Tool-definition panel; its toolbar is refreshed after a tool runs and whenever the property
    ''' grid updates, but only while the toolbox window is active.
    ''' </summary>
    Private vsToolDef           As ToolDefinitionControl
    ''' <summary>
    ''' Results panel; it receives a tool's result list and timings after a single tool run.
    ''' </summary>
    Private vsResults           As VisionResultsControl

#Region " My Windows property controls "


    ''' <summary>
    ''' Popup menu of layouts, shown just below the layouts toolbar button by the ViewLayouts
    ''' action.
    ''' </summary>
    Friend WithEvents cmLayouts As System.Windows.Forms.ContextMenu
    Friend WithEvents tbLayouts As System.Windows.Forms.ToolBarButton

#End Region

#Region " ObmeRel Comm components "
    'ObmeRel Comm Client
    Private WithEvents pvComms As PVCOMM.VisionServer

#End Region
    

#Region " ObmeRel Comm methods "
    'ObmeRel Comm methods

    Private Function VsToolGetResults(ByVal ProcessName As String, ByVal ToolName As String, ByVal ResultIndex As Integer) As PVCOMM.VisionServer.PvResults
        ' Looks up one result of a tool in a named process and returns it as a PvResults record.
        ' Status carries either the error code or the selected result's own code. When
        ' vsDisableResultFrame is nonzero, a frame is also drawn at the result's position.
        Dim VsProcess As VsProcess
        Dim VsVisionTool As ObmeRelInterface.IVisionTool
        Dim VsVisionResult As New Vs.VisionResult
        Dim VsResult As PVCOMM.VisionServer.PvResults
        Dim VsResultOffset As Integer
        Dim vsDrawObjects As VsDraw


        VsResultOffset = 0
        VsVisionResult.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.UnknownProcessName
        ' Index 0 is rejected before any lookup, so result indices accepted here start at 1.
        If ResultIndex = 0 Then
            'invalid result index 
            VsVisionResult.ObjectErrorCode = RStatus.VSERR_INVALID_OBJECT_RESULT

        Else
            ' Any exception during the lookup, including a failure inside the tool's results
            ' object, ends in VSERR_SYSTEM rather than reaching the caller.
            Try
                For Each VsProcess In VsGlobal.vsProcessList
                    ' A process whose tool list is Nothing is skipped as if its name did not
                    ' match, so it can end in the invalid-process-name code.
                    If VsProcess.ProcessName.ToLower = ProcessName.ToLower AndAlso VsProcess.VisionToolList IsNot Nothing Then
                        If ToolName.Length > 0 Then
                            ' Match to tool name
                            For Each VsVisionTool In VsProcess.VisionToolList
                                If VsVisionTool.Name.ToLower = ToolName.ToLower Then
                                    ' Writing ResultSelect and reading it back checks the index:
                                    ' if the results object did not keep the requested index, the
                                    ' read-back differs and the result is flagged invalid.
                                    VsVisionTool.Results.ResultSelect = ResultIndex
                                    If VsVisionTool.Results.ResultSelect = ResultIndex Then
                                        VsVisionResult = VsVisionTool.Results.ResultSelected
                                    Else
                                        VsVisionResult.ObjectErrorCode = RStatus.VSERR_INVALID_OBJECT_RESULT
                                    End If
                                    ' Exit Try skips the process-not-found assignment after the
                                    ' loop. If a process matches but none of its tools has the
                                    ' name, the loops run to the end and the method returns
                                    ' VSERR_INVALID_PROCESS_NAME.
                                    Exit Try
                                End If
                            Next VsVisionTool
                        Else
                            'default case use last tool
                            VsVisionTool = CType(VsProcess.VisionToolList.Item(VsProcess.VisionToolList.Count - 1), ObmeRelInterface.IVisionTool)
                            ' With no tool name the last tool in the process is used. A last tool
                            ' without a results object yields the invalid-result code instead of a
                            ' lookup.
                            If VsVisionTool.Results IsNot Nothing Then
                                VsVisionTool.Results.ResultSelect = ResultIndex
                                If ResultIndex = VsVisionTool.Results.ResultSelect Then
                                    VsVisionResult = VsVisionTool.Results.ResultSelected
                                Else
                                    VsVisionResult.ObjectErrorCode = RStatus.VSERR_INVALID_OBJECT_RESULT
                                End If
                            Else
                                VsVisionResult.ObjectErrorCode = RStatus.VSERR_INVALID_OBJECT_RESULT
                            End If
                            Exit Try
                        End If
                    End If
                Next VsProcess

                'process name not found 
                VsVisionResult.ObjectErrorCode = RStatus.VSERR_INVALID_PROCESS_NAME
            Catch ex As Exception
                VsVisionResult.ObjectErrorCode = RStatus.VSERR_SYSTEM
            End Try
        End If

        ' Both success and failure reach this point, so a failed lookup still returns a record,
        ' filled from a fresh VisionResult with its error code set.
        VsResult = New PVCOMM.VisionServer.PvResults
        VsResult.Index = VsVisionResult.ObjectIndex
        VsResult.Status = VsVisionResult.ObjectErrorCode
        ' The returned coordinates are the robot-space values. The frame drawn below uses the
        ' image-space Xpos, Ypos and Theta of the same result.
        VsResult.Xpos = VsVisionResult.RobXPos
        VsResult.Ypos = VsVisionResult.RobYPos
        VsResult.Zpos = VsVisionResult.RobZPos
        VsResult.Yaw = VsVisionResult.RobYawPos
        VsResult.Pitch = VsVisionResult.RobPitchPos
        VsResult.Roll = VsVisionResult.RobRollPos
        VsResult.InsActual = VsVisionResult.InspectActual
        VsResult.InsStatus = VsVisionResult.InspectStatus
        VsResult.srtData = VsVisionResult.vsStringData
        ' Info is filled only when the result carries string data, so callers can see Info as
        ' Nothing.
        If Not VsVisionResult.sData Is Nothing Then
            ReDim VsResult.Info(VsVisionResult.sData.Length)
            VsResult.Info = VsVisionResult.sData
        End If

        If vsDisableResultFrame <> 0 Then
            vsDrawObjects = New VsDraw
            ' The Graphics object is created on the display panel and disposed by Using straight
            ' after the green frame is drawn.
            Using frameGraphics As Graphics = vsWindow1.vsPanel.CreateGraphics
                vsDrawObjects.Frame(frameGraphics, VsVisionResult.Xpos, VsVisionResult.Ypos, VsVisionResult.Theta, Color.Green)
            End Using
        End If

        Return VsResult


    End Function


    ''' <summary>
    ''' Returns how many results a tool holds, in the Index field of a PvResults record, with an
    ''' error code in Status. Name matching and the last-tool default follow the same rules as
    ''' VsToolGetResults.
    ''' </summary>
    Private Function VsToolGetNumResults(ByVal ProcessName As String, ByVal Toolname As String) As PVCOMM.VisionServer.PvResults
        Dim VsProcess As VsProcess
        Dim VsVisionTool As ObmeRelInterface.IVisionTool
        Dim VsResult As New PVCOMM.VisionServer.PvResults

        ' Failed is the starting status; every path through the Try below replaces it.
        VsResult.Status = PVCOMM.VisionServer.ErrorCodes.Failed
        Try
            For Each VsProcess In VsGlobal.vsProcessList
                If VsProcess.ProcessName.ToLower = ProcessName.ToLower AndAlso VsProcess.VisionToolList IsNot Nothing Then
                    If Toolname.Length > 0 Then
                        ' Match to tool name
                        For Each VsVisionTool In VsProcess.VisionToolList
                            If VsVisionTool.Name.ToLower = Toolname.ToLower Then
                                VsResult.Index = VsVisionTool.Results.ResultCount
                                VsResult.Status = RStatus.VSERR_NO_ERROR
                                Exit Try
                            End If
                        Next VsVisionTool
                    Else
                        'default case use last tool
                        VsVisionTool = CType(VsProcess.VisionToolList.Item(VsProcess.VisionToolList.Count - 1), ObmeRelInterface.IVisionTool)
                        ' An acquisition tool as the last tool reports zero results with status 0
                        ' instead of reading its results object.
                        If VsVisionTool.Type = ToolType.VsAcquisition Then
                            VsResult.Index = 0
                            VsResult.Status = 0
                        Else
                            VsResult.Index = VsVisionTool.Results.ResultCount
                            VsResult.Status = RStatus.VSERR_NO_ERROR
                        End If
                        'check for any funny stuff that might be going on with cameras. 
                        For Each VsVisionTool In VsProcess.VisionToolList
                            If VsVisionTool.Type = ToolType.VsAcquisition Then
                                Dim acqTool As Vs.Acquire = DirectCast(VsVisionTool, Vs.Acquire)
                                If acqTool.GetErrorStatus = True Then
                                    VsResult.Status = RStatus.VSERR_CAMERA
                                    VsResult.Index = 0
                                    Exit For
                                End If
                            End If
                        Next VsVisionTool
                        ' As in VsToolGetResults, a matching process with no tool of the given
                        ' name falls through to the invalid-process-name code.
                        Exit Try
                    End If
                End If
            Next VsProcess

            'process name not found 
            VsResult.Status = RStatus.VSERR_INVALID_PROCESS_NAME
        Catch ex As Exception
            VsResult.Status = RStatus.VSERR_SYSTEM
        End Try

        Return VsResult


    End Function

    
#End Region

#Region " ObmeRel COM events "

    ''' <summary>
    ''' Runs what a tree node stands for. The node's Tag holds its ToolType and its Text holds the
    ''' name. A process node runs the whole process. Any other node runs the first tool in
    ''' VsToolList whose type and name both match, then makes it the current tool and reports its
    ''' timing to the results panel.
    ''' </summary>
    Private Sub VsToolRunEvent(ByVal VisionToolNode As TreeNode, ByVal EraseGraphics As Boolean, ByVal ClearProperties As Boolean, ByVal IgnoreError As Boolean)
        Dim VsToolTypeName As String
        Dim VsToolType As ToolType
        Dim VsStartTime As Double
        Dim VsTimerElapse() As Double
        Dim VsToolSelTimerElapse() As Double
        Dim VsVisionTool As ObmeRelInterface.IVisionTool
        Dim VsResultsList As ArrayList
        Dim VsFinderTool As Vs.Finder
        Dim vsFinderTemplate As Vs.FinderTemplate
        Dim VsExceptionError As Exception

        ' Clearing the last process name means a later vsRefreshGraphics redraws no process
        ' overlay after a single-tool run.
        VsGlobal.vsProcessLastName = ""

        ' A Nothing node does nothing beyond the name reset above.
        If VisionToolNode Is Nothing Then Exit Sub

        VsToolTypeName = VisionToolNode.Text
        VsToolType = CType(VisionToolNode.Tag, ToolType)

        ' The start value feeds the total time set in VsToolSelTimerElapse. The timer arrays each
        ' hold one entry because only one tool is reported.
        VsStartTime = ElapsedTime.TimerValue()
        ReDim VsTimerElapse(0)
        ReDim VsToolSelTimerElapse(0)
        If VsToolType = ToolType.VsProcess Then
            ' When ClearProperties is set, the property grid is emptied before the process runs so
            ' it shows no tool's properties.
            If ClearProperties Then
                vsCurrentTool = Nothing
                UpdatePropertyGrid()
            End If
            VsToolRunProcess(VisionToolNode.Text, 0, EraseGraphics, IgnoreError, False)
        Else
            ' Update tool
            For Each VsVisionTool In VsToolList
                If VsVisionTool.Type = VsToolType Then
                    If VsVisionTool.Name.ToLower = VsToolTypeName.ToLower Then
                        VsGlobal.vsCurrentTool = VsVisionTool
                        ' The display list is rebuilt with the tool at index 0. For a finder, its
                        ' templates follow, so the overlay draws them too. FileFinderWizard reads
                        ' the tool back from index 0.
                        VsGlobal.vsCurrentDisplayList.Clear()
                        VsGlobal.vsCurrentDisplayList.Add(VsVisionTool)
                        If VsVisionTool.Type = ToolType.VsFinder Then
                            VsFinderTool = DirectCast(VsVisionTool, Vs.Finder)
                            If VsFinderTool.Templates IsNot Nothing Then
                                For Each vsFinderTemplate In VsFinderTool.Templates
                                    VsGlobal.vsCurrentDisplayList.Add(vsFinderTemplate)
                                Next vsFinderTemplate
                            End If
                        End If
                        'check for color settings for image processing tools 
                        Select Case VsVisionTool.Type
                            ' Each run of an image-processing tool flips the color display mode
                            ' and refreshes the status bar.
                            Case ToolType.VsImageProcess
                                vsIsColorDisplayMode = Not vsIsColorDisplayMode
                                VsSetColorDisplayMode()
                                UpdateStatus(False)
                        End Select
                        UpdatePropertyGrid()
                        ' Switches to the tool's own camera before erasing graphics and running,
                        ' so the erase and the run use that camera's image.
                        VsSelectCamera(VsCurrentTool.camera, False, True)
                        If EraseGraphics Then
                            vsWindow1.vsPanel.Refresh()
                            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                        End If

                        ' The value returned here is discarded. The value read after Doit is the
                        ' one stored as the tool's run time.
                        ElapsedTime.Seconds()
                        ' Finder templates have their links cleared in edit mode; all other tools
                        ' are cleared in run mode before Doit.
                        If VsVisionTool.Type = ToolType.VsFinderTemplate Then
                            VsCurrentTool.ClearLinks(OperationMode.VsEditMode)
                        Else
                            VsCurrentTool.ClearLinks(OperationMode.VsRunMode)
                        End If

                        VsCurrentTool.Doit(OperationMode.VsRunMode, ReturnMode.VsReturnAll, False)
                        UpdatePropertyGrid()
                        VsTimerElapse(0) = ElapsedTime.Seconds()
                        If twToolBox.Active Then vsToolDef.VsUpdateToolBar()

                        VsResultsList = New ArrayList
                        VsResultsList.Add(VsGlobal.vsCurrentTool)
                        ' This second figure covers the whole event from its start, including
                        ' property grid and toolbar updates, not just Doit.
                        VsToolSelTimerElapse(0) = ElapsedTime.TimerValue - VsStartTime
                        If twResults.Active Then
                            ' Any exception from updating the results panel is swallowed, so the
                            ' run itself still counts as complete.
                            Try
                                vsResults.VsUpdateResults("Vision tool: " & VsGlobal.vsCurrentTool.Name, VsResultsList, VsTimerElapse, VsToolSelTimerElapse)
                            Catch VsExceptionError
                            End Try
                        End If
                        Exit For
                    End If
                End If
            Next VsVisionTool
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the property display only while its tool window is active. It also refreshes the
    ''' toolbox toolbar when a current tool exists and the toolbox window is active.
    ''' </summary>
    Private Sub UpdatePropertyGrid()
        If twPropertyDisplay.Active Then
            vsPropertyDisplay.GPLUpdateControl()
            If vsCurrentTool IsNot Nothing Then
                If twToolBox.Active Then vsToolDef.VsUpdateToolBar()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records a chosen result's position and angle as the last displayed result and clears links
    ''' in every tool of the named process. It then flags the process overlay for that process and
    ''' invalidates the panel, so drawing happens on the next paint.
    ''' </summary>
    Private Sub VsResultSelectedEvent(ByVal ProcessName As String, ByVal Xpos As Single, ByVal Ypos As Single, ByVal Angle As Single)
        Dim VsProcess As VsProcess
        Dim VsVisionTool As ObmeRelInterface.IVisionTool

        vsLastDisplayResultX = Xpos
        vsLastDisplayResultY = Ypos
        vsLastDisplayResultAngle = Angle
        For Each VsProcess In VsGlobal.vsProcessList
            If VsProcess.ProcessName.ToLower = ProcessName.ToLower Then
                ' Unlike the result lookups, this loop does not check VisionToolList for Nothing
                ' before walking it.
                For Each VsVisionTool In VsProcess.VisionToolList
                    VsVisionTool.ClearLinks(OperationMode.VsNoMode)
                Next VsVisionTool
            End If
        Next VsProcess

        VsProcessOverlayFlag = True
        VsProcessOverlayName = ProcessName
        vsWindow1.vsPanel.Invalidate()

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Central dispatcher for menu and toolbar actions. Most cases hand off to a single helper. The
    ''' acquire, preferences and zoom cases do their work inline. The status bar is updated after
    ''' every action that reaches the Select.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal Action As AppAction)
        Dim _nRetry As Integer
        Dim _nReturn As Integer
        Dim _dlgPreferences As dlgPreferences
        Dim _tCamImageInfo As Global.ObmeRel.CamImage.CamImageInfo
        Dim _vsHWAcqMode As Global.ObmeRel.VisionEnviron.AcquireHardware
        Dim _FirewireConfig As String
        Dim _SaveNumFrameToss As Integer
        Dim _eiEnvironInfo As Global.ObmeRel.VisionEnviron.EnvironInfo
        Dim _ReturnValue As Integer
        Dim _HWConfig As Integer
        Dim _vsFinderTool As ObmeRelInterface.IVisionTool
        Dim _vsNewFinderTool As ObmeRelInterface.IVisionTool
        Dim _DisplayGraphics As Graphics
        Dim LoadResult As LoadResults

        ' While the application is locked, only FileLock is let through; any other action just
        ' calls VsCheckLocked and returns, skipping the status update.
        If isLocked And Not (Action = AppAction.FileLock) Then
            VsCheckLocked()
            Exit Sub
        Else
            ' The form is taken out of TopMost before any action runs, so it no longer stays above
            ' dialogs and message boxes the action opens.
            If Not Me.TopMost Then
                'nothing
            Else
                Me.TopMost = False
            End If
        End If
        Select Case Action
            Case AppAction.HelpContents
                PVOpenHelp()

            Case AppAction.FileAcquireImage
                'Temporarily Stop Live Video
                LiveVideo(False)

                ' A disabled camera ends the action after live video has already been stopped.
                ' Nothing is acquired or redrawn.
                If vsCamInfo(vsCamNum).IsEnabled = False Then Exit Select
                SetCameraBinMode(vsCamNum)

                ' The image is filled with the value 128 first, so a failed grab leaves a uniform
                ' image rather than the previous frame.
                vsCamI.Fill(128)
                ' With _nRetry starting at 1, a failure logs a retry and drops the count to 0. A
                ' second failure meets _nRetry <= 0 and leaves the loop, so at most two acquires
                ' are tried.
                _nRetry = 1
                Do
                    If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsMindVision Then
                        _HWConfig = vsEnvInfo.Inq
                        vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(vsCamNum)
                        vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).iWidth = vsUsbCamera.FrameWidth(vsCamNum)
                        vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).iHeight = vsUsbCamera.FrameHeight(vsCamNum)
                        ' Only bit 0 of the camera's user data is copied into yReverseOrder, for
                        ' example 3 And &H1 gives 1 and 2 And &H1 gives 0.
                        vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).yReverseOrder = vsUsbCamera.UserIntData(vsCamNum) And &H1
                        vsEnvInfo.Set()
                    End If

                    If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.UEye Then
                        _HWConfig = vsEnvInfo.Inq
                        vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).iWidth = vsUsbCamera.FrameWidth(vsCamNum)
                        vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).iHeight = vsUsbCamera.FrameHeight(vsCamNum)
                        vsEnvInfo.Set()
                    End If

                    ' Capture settings are read, changed and written back on every attempt: a
                    ' full-frame AOI from 0,0 to the frame size is stored but left disabled, async
                    ' triggering is off, and the timeout is 1.
                    _tCamImageInfo = New Global.ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
                    _tCamImageInfo.Inq()
                    _tCamImageInfo.yAsyncTriggered = 0
                    _tCamImageInfo.dTimeout = 1
                    _tCamImageInfo.tCaptureAOI.lXMin = 0
                    _tCamImageInfo.tCaptureAOI.lYMin = 0
                    _tCamImageInfo.tCaptureAOI.lXMax = vsFrameWidth
                    _tCamImageInfo.tCaptureAOI.lYMax = vsFrameHeight
                    _tCamImageInfo.yEnableCaptureAOI = 0
                    _tCamImageInfo.Set()

                    _nReturn = vsCamI.Acquire(Global.ObmeRel.CamImage.Wait.vsWaitForFrame)
                    If (_nReturn >= vsErrorType.VsStsNoErr) Or (_nRetry <= 0) Then
                        Exit Do
                    Else
                        LogFile.WriteLine("Select Acquire: retry Acquire")
                    End If
                    _nRetry -= 1
                Loop
                ' A failed acquire shows the camera error and reconnects the camera. A success
                ' displays the image, clears old tool graphics and redraws the current tool in
                ' edit mode.
                If _nReturn < vsErrorType.VsStsNoErr Then
                    System.Windows.Forms.MessageBox.Show(vsCamI.ErrorString, "Acquire Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    ReInitCameraConnection()
                Else
                    _nReturn = vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    If _nReturn < vsErrorType.VsStsNoErr Then
                        System.Windows.Forms.MessageBox.Show(vsEnv.ErrorString, "Display Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    End If
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                    If VsCurrentTool IsNot Nothing Then
                        VsCurrentTool.Draw(OperationMode.VsEditMode, False)
                    End If
                End If

            Case AppAction.FileReInitCamera
                ReInitCameraConnection()

            Case AppAction.ViewLiveVideo, AppAction.FileLiveVideo
                vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                SetCameraBinMode(vsCamNum)
                ' Toggles live video. The return value of LiveVideo is kept in _ReturnValue but
                ' not checked.
                If isLiveVideo = True Then
                    _ReturnValue = CInt(LiveVideo(False))
                Else
                    _ReturnValue = CInt(LiveVideo(True))
                End If
            Case AppAction.FileDisplayColor
                vsIsColorDisplayMode = Not vsIsColorDisplayMode
                VsSetColorDisplayMode()

            Case AppAction.ViewProcessManager
                twInitialize(twType.ProcessManager, True)

            Case AppAction.ViewPropertyControl
                twInitialize(twType.PropertyDisplay, True)

            Case AppAction.ViewLayouts
                ' Places the layouts menu at the button's left edge and bottom edge; a button at Y
                ' 2 with height 24 opens the menu at Y 26.
                Dim LocationPoint As Point
                LocationPoint = New Point
                LocationPoint.X = tbLayouts.Rectangle.X
                LocationPoint.Y = tbLayouts.Rectangle.Y + tbLayouts.Rectangle.Height
                cmLayouts.Show(CType(Me, Control), LocationPoint)

            Case AppAction.ViewWeb1
                twInitialize(twType.Web1, True)

            Case AppAction.ViewWeb2
                twInitialize(twType.Web2, True)

            Case AppAction.ViewWeb3
                twInitialize(twType.Web3, True)

            Case AppAction.ViewToolDefControl
                twInitialize(twType.ToolDef, True)

            Case AppAction.ViewToolBoxControl
                twInitialize(twType.ToolBox, True)

            Case AppAction.ViewResultsControl
                twInitialize(twType.ResultsControl, True)

            Case AppAction.FileAreaCalibrate
                vsAreaCalibrate()

            Case AppAction.FileRobotCalibrate
                vsRobotCalibrate()

            Case AppAction.FileCameraCalWizard
                Call vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraManual)

            Case AppAction.CamCalCameraOnly
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraOnly)

            Case AppAction.CamCalCameraUpstream
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraUpstream)

            Case AppAction.CamCalManual
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraManual)

            Case AppAction.CamCalRobotAreaMounted
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraAboveRobot)

            Case AppAction.CamCalRobotArmMounted
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraOnRobot)

            Case AppAction.CamCalUpward
                vsCameraCalWizard(Vs.RobotCalibration.CalType.CameraUpward)

            Case AppAction.FileLoadProject
                vsLoadProject("", False, -1)

            Case AppAction.FileImportProject
                vsImportProject("", False)

            Case AppAction.FileLoadTemplate
                vsLoadTemplate("")

            Case AppAction.FileSaveTemplate
                vsSaveTemplate(True)

            Case AppAction.FileFinderWizard
                ' The display list is cast at index 0 to a finder, relying on VsToolRunEvent
                ' having put the selected tool first.
                If Not vsCurrentDisplayList Is Nothing Then
                    _vsFinderTool = DirectCast(vsCurrentDisplayList.Item(0), Vs.Finder)
                    vsRunFinderWizard(_vsFinderTool.Name)
                End If

            Case AppAction.FileSaveProject
                vsSaveProject(False)

            Case AppAction.FileExportProject
                vsExportProject(VsCurrentProject, False, True, True)

            Case AppAction.FileSaveAsProject
                vsSaveProject(True)

            Case AppAction.FileCloseProject
                vsCloseProject(False)

            ' A new project starts by closing the current one with the same call as
            ' FileCloseProject.
            Case AppAction.FileNewProject
                vsCloseProject(False)

            Case AppAction.FilePreferences
                ' Camera type, frame-toss count and camera config are saved before the dialog so
                ' the values after OK can be compared with them.
                _vsHWAcqMode = vsCameraType
                _dlgPreferences = New dlgPreferences
                _SaveNumFrameToss = vsNumFrameToss
                _FirewireConfig = vsDalsaConfig
                _dlgPreferences.Owner = Me
                If _dlgPreferences.ShowDialog() = DialogResult.OK Then

                    SavePreferences(FilePreferences)
                    ' A change of camera hardware or camera config does not take effect until
                    ' restart, so the user is only warned.
                    If _vsHWAcqMode <> vsCameraType Then
                        System.Windows.Forms.MessageBox.Show("Camera hardware selection has been changed." & _
                                                                                                         "  This requires ObmeRel to be restarted for the setting to take " & _
                                                                                                         "effect.", "ObmeRel Restart Required", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    End If
                    If _FirewireConfig <> vsDalsaConfig Then
                        System.Windows.Forms.MessageBox.Show("Camera configuration has been changed." & _
                                                                                "  This requires ObmeRel to be restarted for the settings to take " & _
                                                                                "effect.", "ObmeRel Restart Required", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    End If

                Else
                    ' Cancel reloads the preferences file, undoing any values the dialog changed
                    ' in memory.
                    LoadPreferences(FilePreferences)
                End If
                ' The trace flags and the environment settings below are applied whether the
                ' dialog was accepted or cancelled.
                pvComms.TraceLog = vsTraceLog
                pvRemote.TraceLog = vsTraceLog


                ' set Capture Queue size
                _eiEnvironInfo = New Global.ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                _ReturnValue = _eiEnvironInfo.Inq()
                ' The frame-toss count is written to the environment only when it differs from the
                ' value saved before the dialog.
                If _SaveNumFrameToss <> vsNumFrameToss Then
                    _eiEnvironInfo.iNumImagesToToss = vsNumFrameToss
                    _ReturnValue = _eiEnvironInfo.Set
                End If

                ' set Live Frame Rate
                If (vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsDalsa) Then
                    _ReturnValue = _eiEnvironInfo.Inq
                    _eiEnvironInfo.iMaxLiveFrameRate = vsLiveFrameRate
                    _ReturnValue = _eiEnvironInfo.Set()
                ElseIf (vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsMindVision) Then
                End If
                ' The detach-on-failure flag is set to -1 and written on every preferences close,
                ' for every camera type.
                _eiEnvironInfo.yDetachAttachGenieIfAcquireFailure = -1
                _ReturnValue = _eiEnvironInfo.Set()

            Case AppAction.FileLock
                LockUnlockApplication()

            Case AppAction.FileLoadImage
                ' Before loading an image, the current tool, graphics, display list and property
                ' grid are cleared and live video is stopped, so no tool overlay remains on the
                ' new image.
                vsCurrentTool = Nothing
                VsClearGraphics()
                vsCurrentDisplayList.Clear()
                vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                UpdatePropertyGrid()
                LiveVideo(False)
                vsImageLoadStore(vsImage.Load)

            Case AppAction.FileStoreImage
                vsImageLoadStore(vsImage.Store)

            Case AppAction.ViewLoadLayout
                vsLoadLayout("")

            Case AppAction.ViewSaveLayout
                vsSaveLayout("")

            Case AppAction.ViewZoomIn
                ' Zooming in clears the zoom lock and grows the factor by 0.1 only while it is
                ' below 4; from the default of 1, ten steps give about 2.
                vsZoomLock = False
                VsAutoZoomLock()
                If vsZoomFactor < 4 Then
                    vsZoomFactor += 0.1
                End If
                vsWindow1.VsZoomFactor(vsZoomFactor)
                ' After any zoom change, each tool is re-initialised with a fresh Graphics from
                ' the panel, with its own camera selected, so its graphics match the new scale.
                _DisplayGraphics = vsWindow1.vsPanel.CreateGraphics
                For Each _vsFinderTool In VsToolList
                    VsGlobal.SelectCamera(_vsFinderTool.camera)
                    _vsFinderTool.InitTool(Nothing, Nothing, _DisplayGraphics)
                Next _vsFinderTool

            Case AppAction.ViewZoomOut
                vsZoomLock = False
                VsAutoZoomLock()
                ' Zooming out shrinks the factor by 0.1 only while it is above 0.3.
                If vsZoomFactor > 0.3 Then
                    vsZoomFactor -= 0.1
                End If
                vsWindow1.VsZoomFactor(vsZoomFactor)
                _DisplayGraphics = vsWindow1.vsPanel.CreateGraphics
                Application.DoEvents() 'Clears prior graphics after zoom
                For Each _vsFinderTool In VsToolList
                    VsGlobal.SelectCamera(_vsFinderTool.camera)
                    _vsFinderTool.InitTool(Nothing, Nothing, _DisplayGraphics)
                Next _vsFinderTool
                Application.DoEvents() 'Clears prior graphics after zoom

            Case AppAction.RefreshBuffer
                vsRefreshGraphics()

            Case AppAction.ViewZoomDefault
                ' The default zoom resets the factor to exactly 1, then re-initialises the tools
                ' the same way as the other zoom actions.
                vsZoomLock = False
                VsAutoZoomLock()
                vsZoomFactor = 1
                vsWindow1.VsZoomFactor(vsZoomFactor)
                _DisplayGraphics = vsWindow1.vsPanel.CreateGraphics
                Application.DoEvents() 'Clears prior graphics after zoom
                For Each _vsNewFinderTool In VsToolList
                    VsGlobal.SelectCamera(_vsNewFinderTool.camera)
                    _vsNewFinderTool.InitTool(Nothing, Nothing, _DisplayGraphics)
                Next _vsNewFinderTool
                Application.DoEvents() 'Clears prior graphics after zoom
        End Select
        UpdateStatus(False)
    End Sub

    ''' <summary>
    ''' Redisplays the camera image and re-initialises every tool against the panel. It resets the
    ''' last displayed result to 0, 0 and angle 0, clears links in the last-run process and restores
    ''' the camera that was selected before. It then sets the process overlay for that process and
    ''' invalidates the panel.
    ''' </summary>
    Private Sub vsRefreshGraphics()
        Dim vsSelectedCameraNumber As Integer = vsCamNum

        vsEnv.Display(vsCamI.oCamImage, 0, -1)
        Dim _DisplayGraphics As Graphics = vsWindow1.vsPanel.CreateGraphics
        Dim vsVisionTool As ObmeRelInterface.IVisionTool
        ' Each tool selects its own camera while it is re-initialised, which changes the selected
        ' camera; the original number saved above is restored afterwards.
        For Each vsVisionTool In VsToolList
            VsGlobal.SelectCamera(vsVisionTool.camera)
            vsVisionTool.InitTool(Nothing, Nothing, _DisplayGraphics)
        Next vsVisionTool

        Dim VsProcess As VsProcess

        vsLastDisplayResultX = 0
        vsLastDisplayResultY = 0
        vsLastDisplayResultAngle = 0

        For Each vsProcess In VsGlobal.vsProcessList
            ' When the last process name has been cleared by a single-tool run, no process matches
            ' and no links are cleared here.
            If vsProcess.ProcessName.ToLower = vsProcessLastName.ToLower Then
                For Each vsVisionTool In vsProcess.VisionToolList
                    vsVisionTool.ClearLinks(OperationMode.VsNoMode)
                Next vsVisionTool
            End If
        Next vsProcess
        VsGlobal.SelectCamera(vsSelectedCameraNumber)
        VsProcessOverlayFlag = True
        VsProcessOverlayName = vsProcessLastName
        vsWindow1.vsPanel.Invalidate()
    End Sub

#End Region


End Class
