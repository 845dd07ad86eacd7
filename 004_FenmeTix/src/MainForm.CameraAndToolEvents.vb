' Handles the main form's camera setup and the events raised by the vision window, tool tree,
' property grid, startup dialog and process runner. InitEnvironment initializes the vision
' environment, wires the vision window's events to handlers here, and pushes frame settings
' through an EnvironInfo cycle of Inq, modify, then Set; ReInitCameraConnection and vsSelectCamera
' reuse that cycle to detach, reattach or resize cameras. Selecting a tool sets the shared
' vsCurrentTool and vsCurrentDisplayList, switches to that tool's camera and refreshes the
' property grid and overlays, while VsToolRunProcess runs the tools of a named process in order,
' timing each and feeding the results window and log. Several handlers act only while the toolbox
' or process manager window is active.
Option Strict Off
Option Explicit On

Imports Vs.VisionRoutines
Imports FenmeTix.ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports System.IO
Imports ActiproSoftware.UIStudio
Imports PvManual

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Docked process manager window; its Active state decides whether calls reach vsProcessManager
    ''' in the startup and process-run handlers.
    ''' </summary>
    Dim twProcessManager As ActiproSoftware.DockableWindow.DWToolWindow

    ''' <summary>
    ''' Hidden at the start of VsStartupevent, so it must hold a dialog instance before that event
    ''' can fire.
    ''' </summary>
    Dim Startupform As dlgStartup
    ''' <summary>
    ''' Status bar panel that VsDisplayGrayValue rewrites with the cursor position, gray value and
    ''' scale text.
    ''' </summary>
    Friend WithEvents sbGrayValue As System.Windows.Forms.StatusBarPanel


    ''' <summary>
    ''' Acts only for VsGenie hardware and only after the user confirms. Each enabled camera is
    ''' detached and then reattached by flipping its yEnabled flag, and the first failure shows an
    ''' error and stops the loop. Entries from index 7 upward are then matched by MAC address and
    ''' detached only.
    ''' </summary>
    Private Sub ReInitCameraConnection()

        If vsCameraType <> ObmeRel.VisionEnviron.AcquireHardware.VsGenie Then Exit Sub

        Dim iResult As Integer
        Dim envInfo As ObmeRel.VisionEnviron.EnvironInfo = New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)

        ' Inq loads the environment's current settings into envInfo; a nonzero result means the
        ' environment is not ready, so no camera is touched.
        iResult = envInfo.Inq()
        If iResult <> 0 Then
            'environment not initialized
            envInfo.yDetachAttachGenieIfAcquireFailure = -1
            Exit Sub
        End If

        ' Any answer other than Yes leaves every camera as it was.
        If MessageBox.Show("Re-initialize camera connections ?", "Re-connect?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub

        'disconnect all the cameras...
        Dim vsCamNum As Integer
        Dim oSuccess As Boolean = True
        Dim sMsg As String
        Dim iCamNumber As Integer
        Dim vsMacAddress As String
        ' Slot 0 is skipped, and vsCamInfo is read with the same numbers, so it must be at least
        ' as long as vsCamBuffer. PhysicalCamera maps the logical slot to its GenieCameras entry.
        For vsCamNum = 1 To vsCamBuffer.Length - 1
            If vsCamInfo(vsCamNum).IsEnabled Then
                iCamNumber = vsCamInfo(vsCamNum).PhysicalCamera
                envInfo.GenieCameras(iCamNumber).yEnabled = 0
                ' Set is called after each flag change so the detach is applied before the
                ' reattach; setting 0 then 1 with a single Set would leave the flag at 1 and
                ' change nothing.
                iResult = envInfo.Set()
                If iResult <> 0 Then
                    sMsg = "Cammera Not Detaching"
                    MessageBox.Show(sMsg, "Camera Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    oSuccess = False
                    ' Stopping here leaves the remaining cameras untouched, and oSuccess = False
                    ' suppresses the completion message.
                    Exit For
                End If
                'now reconnect it:
                envInfo.GenieCameras(iCamNumber).yEnabled = 1
                iResult = envInfo.Set()
                If iResult <> 0 Then
                    sMsg = "Cammera Not Attaching"
                    MessageBox.Show(sMsg, "Camera Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    oSuccess = False
                    Exit For
                End If
            End If
        Next

        ' MAC matching ignores case, and only the first matching GenieCameras entry is detached.
        ' These entries are never reattached, and a failure here is reported but does not clear
        ' oSuccess.
        For vsCamNum = 7 To vsCamInfo.Length - 1
            If vsCamInfo(vsCamNum).MacAddress.Length > 0 Then
                For iCamNumber = 0 To envInfo.GenieCameras.Length - 1
                    If vsCamInfo(vsCamNum).MacAddress.ToLower = envInfo.GenieCameras(iCamNumber).MACname.ToLower Then
                        envInfo.GenieCameras(iCamNumber).yEnabled = 0
                        iResult = envInfo.Set()
                        If iResult <> 0 Then
                            vsMacAddress = "Could Not Release Camera: "
                            vsMacAddress = vsMacAddress & vsCamInfo(vsCamNum).MacAddress
                            MessageBox.Show(vsMacAddress, "Error Releasing Camera", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        Exit For
                    End If
                Next
            End If
        Next

        If oSuccess Then
            MessageBox.Show("Camera(s) initialization complete.", "Complete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        envInfo.yDetachAttachGenieIfAcquireFailure = -1

    End Sub

    ''' <summary>
    ''' Initializes the environment, attaches vsWindow1 to vsEnv, subscribes to its events, docks it
    ''' as the "Camera 1" document, then applies frame toss, live frame rate and display flags.
    ''' </summary>
    Private Sub InitEnvironment()

        ObmeRel.VisionEnviron.minitialize()

        'set-up window for Vision
        vsWindow1.VsActivateControl(vsEnv)
        ' Each AddHandler adds another subscription, so running this setup twice would make every
        ' handler fire twice per event.
        AddHandler vsWindow1.VsMouseUp, New VisionWindow.VsMouseUpEventHandler(AddressOf VsWindowMouseUpEvent)
        AddHandler vsWindow1.VsToolDropped, New VisionWindow.VsToolDroppedEventHandler(AddressOf VsCreateTool)
        AddHandler vsWindow1.VsModified, New VisionWindow.VsModifiedEventHandler(AddressOf VsSetProjectModified)
        AddHandler vsWindow1.VsMouseMove, New VisionWindow.VsMouseMoveEventHandler(AddressOf VsDisplayGrayValue)
        AddHandler vsWindow1.VsIsLocked, New VisionWindow.VsIsLockedEventHandler(AddressOf VsCheckLocked)

        Dim X As ActiproSoftware.DockableWindow.DWDocumentWindow = DWM.CreateDocumentWindow("vs1", "Camera 1", 6, vsWindow1)
        X.Activate()
        vsWindow1.VsZoomFactor(vsZoomFactor)
        Dim iResult As Integer
        Dim envInfo As ObmeRel.VisionEnviron.EnvironInfo = New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)

        iResult = envInfo.Inq()

        envInfo.iNumImagesToToss = vsNumFrameToss

        ' For VsGenieUsb and VsUeye the rate reported by the environment replaces vsLiveFrameRate,
        ' so the comparison below is false for them. For other hardware a differing configured
        ' rate is written back: configured 30 against a reported 15 sets 30 and calls Set.
        If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsGenieUsb Then
            vsLiveFrameRate = envInfo.iMaxLiveFrameRate
        End If
        If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsUeye Then
            vsLiveFrameRate = envInfo.iMaxLiveFrameRate
        End If
        If envInfo.iMaxLiveFrameRate <> vsLiveFrameRate Then
            envInfo.iMaxLiveFrameRate = vsLiveFrameRate
            iResult = envInfo.Set()
        End If

        ' This Set also commits iNumImagesToToss, which until now was only assigned on the object.
        envInfo.yDetachAttachGenieIfAcquireFailure = -1
        envInfo.yDisplayColorImages = -1
        iResult = envInfo.Set()


    End Sub

    ''' <summary>
    ''' Makes CamNum the active camera. For VsGenieUsb, the mode, size and flip bit of the
    ''' DirectShow entry mapped from CamNum are written on every call, even when the camera does not
    ''' change. The actual switch runs only when CamNum differs from vsCamNum or forceSwitch is set.
    ''' Errors are logged and never reach the caller, because the outer Catch absorbs the rethrow
    ''' from the inner block.
    ''' </summary>
    Public Sub vsSelectCamera(ByVal CamNum As Integer, ByVal forceSwitch As Boolean, ByVal updateDisplay As Boolean)

        Dim iResult As Integer

        Try
            Try
                If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsGenieUsb Then
                    iResult = vsEnvInfo.Inq
                    vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(CamNum)
                    vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iWidth = vsUsbCamera.FrameWidth(CamNum)
                    vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iHeight = vsUsbCamera.FrameHeight(CamNum)
                    ' Only bit 0 of UserIntData is used: a value of 5 (binary 101) gives 1, and 4
                    ' gives 0.
                    vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).yReverseOrder = vsUsbCamera.UserIntData(CamNum) And 1 'Flip the image if needed
                    vsEnvInfo.Set()
                End If
            Catch ex As Exception
                Dim x As String() = {"vsSelectCamera.vsEnvInfo Setting Properties: CamNum = ",
                                     CamNum, " : ", ex.Message, " : ", ex.Source}
                LogFile.WriteLine(String.Concat(x))
                ' The rethrow skips the whole switch; the outer handler logs the error a second
                ' time.
                Throw ex
            End Try

            ' Without forceSwitch, selecting the camera that is already current does no display
            ' work, which keeps the per-tool calls in VsToolRunProcess cheap when tools share a
            ' camera.
            If CamNum <> VsGlobal.vsCamNum Or forceSwitch Then
                'if vsCamNum = -1 VS was just initialized and hasn't done a selectCamera

                If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.VsUeye Then
                    iResult = vsEnvInfo.Inq
                    ' A negative index marks an unused uEye slot, which is skipped. Unlike the
                    ' DirectShow block above, this one runs only when a switch happens.
                    If Not VsGlobal.vsUsbCamera.DirectShowCameraIndex(CamNum) < 0 Then 'skip unitialized (Not used cameras)
                        vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(CamNum)
                        vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iWidth = vsUsbCamera.FrameWidth(CamNum)
                        vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iHeight = vsUsbCamera.FrameHeight(CamNum)
                        vsEnvInfo.Set()
                    End If
                End If

                ' Valid numbers run from 0 to vsCamBuffer.Length - 1; with five buffers, 0 to 4
                ' are accepted and 5 shows the error.
                If (CamNum >= 0 And CamNum <= vsCamBuffer.Length - 1) Then
                    SelectCamera(CamNum)
                    setCamTitle("Camera " & CamNum.ToString)
                    ' Overlays are erased before the new image is shown, so tool graphics drawn on
                    ' the previous view do not linger.
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)

                    If updateDisplay Then
                        vsEnv.Display(vsCamBuffer(CamNum).oCamImage, -1, -1)
                    End If

                    Dim MousePoint As System.Drawing.PointF
                    MousePoint.X = 1
                    MousePoint.Y = 1

                    ' Passing the point (1,1) with gray 0 rewrites the status panel, which
                    ' replaces the stale reading and recomputes the Pix/MM figure.
                    VsDisplayGrayValue(MousePoint, 0)  'erases GrayValue
                Else
                    ' On a bad number the selection is cleared and vsCamNum becomes -1, so the
                    ' next call with any valid number switches.
                    MessageBox.Show("Illegal Camera Selection " & CamNum, "Illegal Value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    vsCamI = Nothing
                    vsCamNum = -1
                    vsWindow1.Text = "none"
                    vsCurrentCalFile(vsCamNum) = "none"
                    Exit Sub
                End If

                ' vsCamNum is updated only after a successful switch, so a failed switch is
                ' retried on the next call.
                vsCamNum = CamNum
            End If
        Catch ex As Exception
            LogFile.WriteLine("VsSelectCamera.Exception: " & ex.Message & " " & ex.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Renames the tab of the document window hosting vsWindow1; nothing changes if no such
    ''' document exists.
    ''' </summary>
    Private Sub setCamTitle(ByVal Title As String)

        For Each X As ActiproSoftware.DockableWindow.DWDocumentWindow In DWM.Documents
            If X.Child Is vsWindow1 Then
                X.Text = Title
                Exit Sub
            End If
        Next

    End Sub



    ''' <summary>
    ''' On mouse release in the vision window, calibration tools load their current values into
    ''' their forms. For a finder, a selected first template becomes the current tool, so the
    ''' property grid edits the template rather than the finder.
    ''' </summary>
    Private Sub VsWindowMouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If vsCurrentTool Is Nothing Then
            Exit Sub
        Else
            Select Case vsCurrentTool.Type()
                Case FenmeTix.ObmeRelInterface.ToolType.VsAreaCalibration
                    Dim x As Vs.AreaCalibration = vsCurrentTool
                    calAreaForm.vsSetForm(x)
                Case FenmeTix.ObmeRelInterface.ToolType.VsRobotCalibration
                    Dim x As Vs.RobotCalibration = vsCurrentTool
                    calRobotForm.vsSetForm(x)
                Case FenmeTix.ObmeRelInterface.ToolType.VsFinder
                    'when tool is selected with mouse click vsWindow1.VsIsSelected is driven
                    Dim x As Vs.Finder = vsCurrentTool
                    ' Only the first template is examined here.
                    Dim y As Vs.FinderTemplate = x.Templates(0)
                    If y.IsSelected Then vsCurrentTool = y
                    UpdatePropertyGrid()
                Case Else
                    UpdatePropertyGrid()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Adds a dropped or copied tool to vsToolList and returns True once it is added. With
    ''' prompting, copying "Edge1" shows "Copy Of (Edge1):" with the default "Edge1_copy", and a
    ''' name matching an existing tool in any letter case is rejected. With noPrompt, CopyName is
    ''' used as given and no duplicate check is made. False is also returned when vsToolList is
    ''' Nothing or the dialog is cancelled.
    ''' </summary>
    Private Function VsWindowToolDropEvent(ByVal CopyName As String, ByVal iVisionTool As FenmeTix.ObmeRelInterface.IVisionTool, ByVal noPrompt As Boolean) As Boolean
        VsWindowToolDropEvent = False
        If vsToolList Is Nothing Then Exit Function

        If Not noPrompt Then
            Using MyForm As New dlgPrompt
            If CopyName.Length > 0 Then
                MyForm.GplSetTitle = "Copy Of (" & CopyName & "):"
                MyForm.GplAskUser = CopyName & "_copy"
            Else
                MyForm.GplSetTitle = "Enter Name for: "
            End If

            MyForm.GplSetDetail = VsToolTypeDescription(iVisionTool.Type)
            MyForm.SetImage(Me.ilVisionTools, iVisionTool.Type())
            MyForm.Owner = Me

            If MyForm.ShowDialog() = DialogResult.OK Then
                For Each existingTool As FenmeTix.ObmeRelInterface.IVisionTool In vsToolList
                    If existingTool.Name.ToLower = MyForm.GplAskUser.ToLower Then
                        Dim vsMacAddress As String
                        vsMacAddress = "Duplicate name not allowed!"
                        MessageBox.Show(vsMacAddress, "Duplicate Tool!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                    End If
                Next
                ' The tool becomes current and the grid is refreshed before it joins the list; the
                ' tool definition view is updated only while the toolbox is active.
                iVisionTool.Name = MyForm.GplAskUser
                vsCurrentTool = iVisionTool
                UpdatePropertyGrid()
                vsToolList.Add(iVisionTool)
                If twToolBox.Active Then
                    vsToolDef.VsUpdateTool(iVisionTool)
                End If
                VsProjectModified = True
                UpdateStatus(True)
            Else
                Exit Function 'do not add to list if NO Clicked!
            End If
            End Using
        Else
            iVisionTool.Name = CopyName
            vsCurrentTool = iVisionTool
            UpdatePropertyGrid()
            vsToolList.Add(iVisionTool)
            If twToolBox.Active Then
                vsToolDef.VsUpdateTool(iVisionTool)
            End If
            VsProjectModified = True
            UpdateStatus(True)
        End If
        VsWindowToolDropEvent = True
    End Function

    ''' <summary>
    ''' Mode 0 builds a detached node carrying the name and type tag, activates the toolbox, and
    ''' asks the tool definition view to select it; mode 1 expands the named process; other modes do
    ''' nothing.
    ''' </summary>
    Private Sub VsWizSelectToolEvent(ByVal Mode As Integer, ByVal ToolName As String, ByVal ToolType As Integer)
        Select Case Mode
            Case 0
                Dim ToolNode As New TreeNode
                ToolNode.Text = ToolName
                ToolNode.Tag = ToolType
                If Not twToolBox.Active Then twToolBox.Activate()
                vsToolDef.VsSelectTool(ToolNode)


            Case 1
                vsProcessManager.VsExpandProcess(ToolName)

        End Select
    End Sub

    ''' <summary>
    ''' Redraws the current tool, marks the project modified, and clears the last process name that
    ''' VsToolRunProcess records.
    ''' </summary>
    Private Sub VsToolChangedEvent()
        VsGlobal.vsCamI.EraseToolGraphics(vsCamI.oCamImage)
        vsWindow1.VsUpdateToolDisplay(VsGlobal.vsCurrentTool)
        VsSetProjectModified()
        vsProcessLastName = ""
    End Sub

    ''' <summary>
    ''' Passed to VsLoadProject when a sample project is opened.
    ''' </summary>
    Private VsMenuLoadProject As LoadResults

    ''' <summary>
    ''' Hides the startup dialog and then acts on the chosen mode. A template is loaded only if
    ''' closing the current project returns True.
    ''' </summary>
    Private Sub VsStartupevent(ByVal Mode As dlgStartup.Mode)
        Startupform.Hide()
        Select Case Mode
            Case dlgStartup.Mode.NewProject
                Dim Result As Boolean
                Result = vsCloseProject(False)
                If Result Then ExecuteAppAction(AppAction.FileLoadTemplate)

            Case dlgStartup.Mode.OpenExisting
                ExecuteAppAction(AppAction.FileLoadProject)

            Case dlgStartup.Mode.SampleProjects
                ' The previous start folder is saved and restored at the end, so the samples
                ' folder does not become the default for later dialogs.
                Dim CurrentDir As String = OpenFileDialog1.InitialDirectory
                OpenFileDialog1.Title = "Load Example Vision Project:"
                OpenFileDialog1.InitialDirectory = VsAppPath & VsDemoProjects 'current path of application
                OpenFileDialog1.RestoreDirectory = True
                OpenFileDialog1.FileName = ""
                OpenFileDialog1.Filter = "ObmeRel Project (*.pvp; *.pvr)|*.pvp;*.pvr|All Files(*.*)|*.*"

                If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    VsLoadProject(OpenFileDialog1.FileName, False, VsMenuLoadProject)
                    Dim VsProcessLoad As VsProcess = Nothing
                    ' Only the first process is run, since the loop exits after one pass, and
                    ' VsProcessLoad still holds that process when it is expanded in the manager.
                    If vsProcessList.Count > 0 Then
                        For Each VsProcessLoad In vsProcessList
                            VsToolRunProcess(VsProcessLoad.ProcessName, 0, True, False, False)
                            Exit For
                        Next

                        If twProcessManager.Active Then
                            vsProcessManager.VsExpandProcess(VsProcessLoad.ProcessName)
                        End If
                    End If
                End If

                OpenFileDialog1.InitialDirectory = CurrentDir
        End Select
    End Sub

    'name located in toolclipboard and in current vstool object
    Private Sub VsPropertyNameChangedEvent(ByVal oldName As String, ByVal newName As String)

        ' Both views are renamed only while the toolbox is active; the process manager is updated
        ' under the same check.
        If twToolBox.Active Then
            vsToolDef.VsToolNameChanged(oldName, newName)
            vsProcessManager.VsToolNameChanged(oldName, newName)
        End If


    End Sub

    ''' <summary>
    ''' After a grid edit, redraws and marks the project modified, then consumes two one-shot flags.
    ''' Each flag is reset to False even when the toolbox is inactive and its action is skipped.
    ''' </summary>
    Private Sub VsPropertyValueChangedEvent(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)

        VsToolChangedEvent()
        UpdatePropertyGrid()
        If vsSelectedRelChanged Then
            If twToolBox.Active Then vsToolDef.VsUpdateTool(vsCurrentTool)
            vsSelectedRelChanged = False
        End If

        'For adding gray levels to a finder template
        If vsInsertTemplate Then
            If twToolBox.Active Then VsCreateTemplate()
            vsInsertTemplate = False

        End If

    End Sub

    ''' <summary>
    ''' Builds the status text from the cursor point and gray value: X 12.5, Y 3 and gray 128 give
    ''' "X=12.50, Y=3.00 Gray=128". Then it passes a (1,1) array to vsCamI.PixelPerMM and appends
    ''' the first output element to three decimals.
    ''' </summary>
    Private Sub VsDisplayGrayValue(ByRef MousePoint As System.Drawing.PointF, ByRef GrayValue As Integer)


        Dim DisplayValue As String = "X=" & Format(MousePoint.X, "###0.00")
        DisplayValue = DisplayValue & ", Y=" & Format(MousePoint.Y, "###0.00")

        DisplayValue = DisplayValue & " Gray=" & GrayValue
        Dim PixAry(1) As Double
        Dim MMAry(1) As Double
        PixAry(0) = 1
        PixAry(1) = 1
        vsCamI.PixelPerMM(PixAry, MMAry)
        DisplayValue = DisplayValue & " Pix/MM=" & Format(MMAry(0), "###0.000")

        sbGrayValue.Text = DisplayValue

    End Sub

    ''' <summary>
    ''' Marks the project modified and activates the toolbox. It then consumes the one-shot
    ''' vsFinderStateChanged flag, pushing the current tool to the tool definition view and the
    ''' property grid.
    ''' </summary>
    Private Sub VsSetProjectModified()
        VsProjectModified = True
        UpdateStatus(True)
        If Not twToolBox.Active Then twToolBox.Activate()


        If vsFinderStateChanged Then
            vsFinderStateChanged = False
            vsToolDef.VsUpdateTool(VsGlobal.vsCurrentTool)
            UpdatePropertyGrid()
        End If
    End Sub

    ''' <summary>
    ''' When a calibration form closes, the selection, display list and overlays are cleared and the
    ''' window is redrawn. VsToolChangedEvent then runs with no current tool, which also marks the
    ''' project modified.
    ''' </summary>
    Private Sub VsCalClosingEvent()
        vsCurrentDisplayList.Clear()
        vsCurrentTool = Nothing

        vsCamI.EraseToolGraphics(vsCamI.oCamImage)
        VsWindow1.VsRefreshVision()
        UpdateStatus()

        'update result form and other items as if a new triger fired
        VsToolChangedEvent()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Forwards a tool chosen in the process manager to the tool definition view, but only while
    ''' the toolbox is active.
    ''' </summary>
    Private Sub VsProcessSelectedEvent(ByVal VisionToolNode As TreeNode)
        If twToolBox.Active Then
            vsToolDef.VsSelectTool(VisionToolNode)
        End If


    End Sub

    ''' <summary>
    ''' Stops live video first. A missing node, or a top-level node unless SkipParentCheck is set,
    ''' clears the selection. Otherwise it stops the process manager, finds the tool matching the
    ''' node's type tag and name, switches to its camera, and rebuilds the display list. Any
    ''' exception is logged and reported as a corrupt or undefined tool.
    ''' </summary>
    Private Sub VsToolSelectedEvent(ByVal VisionToolNode As TreeNode, ByVal SkipParentCheck As Boolean)

        Try
            If isLiveVideo Then Call LiveVideo(False)

            If VisionToolNode Is Nothing Then
                vsCurrentTool = Nothing
                VsClearGraphics()
                vsCurrentDisplayList.Clear()

                vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                UpdatePropertyGrid()
                Exit Sub
            ElseIf VisionToolNode.Parent Is Nothing And Not SkipParentCheck Then
                vsCurrentTool = Nothing
                VsClearGraphics()
                vsCurrentDisplayList.Clear()
                vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                UpdatePropertyGrid()
                Exit Sub
            End If

            If twProcessManager.Active Then
                vsProcessManager.VsStopExecution()
            End If

            ' The node's Tag holds the tool type; with Option Strict Off the Object converts
            ' implicitly. The node text is passed through vsGetNameFromProperty and compared
            ' without regard to case, and the first match wins.
            Dim aType As ToolType = VisionToolNode.Tag
            Dim Tool As FenmeTix.ObmeRelInterface.IVisionTool

            For Each Tool In vsToolList
                Select Case Tool.Type
                    Case aType
                        If Tool.Name.ToLower = vsGetNameFromProperty(VisionToolNode.Text).ToLower Then
                            vsCurrentTool = Tool
                            vsSelectCamera(vsCurrentTool.camera, False, True)
                            vsCurrentDisplayList.Clear()
                            vsCurrentDisplayList.Add(Tool) 'this is for display of the tool
                            ' For a finder, the display list holds the finder and all its
                            ' templates; a selected template becomes the current tool, and if
                            ' several are selected the last one wins.
                            If Tool.Type = ToolType.VsFinder Then 'handles two-step tool
                                Dim Finder As Vs.Finder = CType(Tool, Vs.Finder)
                                Dim tTool As Vs.FinderTemplate
                                If Not Finder.Templates Is Nothing Then
                                    For Each tTool In Finder.Templates
                                        vsCurrentDisplayList.Add(tTool)
                                        If tTool.IsSelected Then vsCurrentTool = tTool
                                    Next
                                End If
                            End If
                            'a timer was set for changing finder template:
                            Select Case Tool.Type()
                                Case ToolType.VsFinder, ToolType.VsFinderTemplate
                                    TimerAutoChangeTool.Enabled = True
                                Case Else
                                    TimerAutoChangeTool.Enabled = False
                            End Select

                            ' Old overlays are erased before the newly selected tool is drawn.
                            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                            vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                            UpdatePropertyGrid()
                            Exit For
                        End If
                End Select
            Next
            ' If no tool matched, vsCurrentTool and the display list keep their earlier contents.
            UpdateStatus()

        Catch ex As Exception
            LogFile.WriteLine(ex.Message & "VsToolSelectedEvent:")
            MessageBox.Show("An attempt has been made to select a tool that is corrupt or undefined", "Selection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Erases the overlays and repaints the panel so the erasure shows at once.
    ''' </summary>
    Private Sub VsClearGraphics()
        vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
        vsWindow1.vsPanel.Refresh()
    End Sub


    ''' <summary>
    ''' Runs the named process, refusing to start while vsToolBusy is set. It clears the current
    ''' tool, records the process name for overlays, and stops live video. Links are cleared for
    ''' every tool before the first Doit, and then the tools run in list order. Finally it shows the
    ''' elapsed time and restarts live video if vsAutoLive is set.
    ''' </summary>
    Private Sub VsToolRunProcess(ByVal ProcessName As String, ByVal KeyNumber As Integer, ByVal EraseGraphics As Boolean, ByVal IgnoreErrors As Boolean, ByVal IsRemote As Boolean)
        Dim LastName As String = ""
        Try
            Dim XAry() As Double
            Dim YAry() As Double
            Dim tTool As FenmeTix.ObmeRelInterface.IVisionTool
            Dim ErrorReturn As Integer
            Dim AcquireTool As Vs.Acquire

            Dim sbLiveText As String = sbLive.Text
            If vsToolBusy Then
                MessageBox.Show("Vision Operator Still Busy", "Vision Busy!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub

            End If

            ElapsedTime.Seconds()
            ' The process time shown at the end is the difference between this reading and the
            ' final TimerValue.
            Dim nStartTime As Double = ElapsedTime.TimerValue

            If Not vsCurrentTool Is Nothing Then
                vsCurrentTool = Nothing
            End If
            vsProcessOverlayFlag = True
            vsProcessOverlayName = ProcessName
            vsProcessLastName = ProcessName

            If EraseGraphics Then
                vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
                vsWindow1.vsPanel.Refresh()
            End If

            VsGlobal.LiveVideo(False)

            UpdateStatus()
            Dim Indx As Integer = 0

            For Each ToolProcess As VsProcess In vsProcessList
                If ToolProcess.ProcessName.ToLower = ProcessName.ToLower Then
                    If Not ToolProcess.VisionToolList Is Nothing Then
                        ' The arrays hold one slot per tool, filled in run order through Indx.
                        ReDim XAry(ToolProcess.VisionToolList.Count - 1)
                        ReDim YAry(ToolProcess.VisionToolList.Count - 1)
                        For Each tTool In ToolProcess.VisionToolList
                            tTool.ClearLinks(FenmeTix.ObmeRelInterface.OperationMode.VsRunMode)
                        Next
                        ErrorReturn = 0
                        For Each tTool In ToolProcess.VisionToolList
                            LastName = tTool.Name
                            Dim TimeStamp As Double = ElapsedTime.Seconds
                            ' No forced switch, so consecutive tools on the same camera do not
                            ' redisplay.
                            vsSelectCamera(tTool.camera, False, True)
                            ' A tool that needs training ends the whole run at once, skipping the
                            ' results update, the live video restart and the time display.
                            If tTool.TrainingRequired Then
                                MessageBox.Show("A finder that requires training has been detected.", "Finder template training required", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                vsProcessManager.VsStopExecution()
                                Exit Sub
                            End If
                            If tTool.Type = ToolType.VsAcquisition Then
                                AcquireTool = tTool
                                ' "Trigger Wait" is shown only while a triggered acquisition runs,
                                ' and the saved status text is restored afterward.
                                If AcquireTool.TriggerEnable Then
                                    sbLive.Text = "Trigger Wait"
                                End If
                                ErrorReturn = 0
                                ErrorReturn = tTool.Doit(FenmeTix.ObmeRelInterface.OperationMode.VsRunMode, FenmeTix.ObmeRelInterface.ReturnMode.VsReturnAll, IsRemote)
                                sbLive.Text = sbLiveText
                            Else
                                ErrorReturn = 0
                                ErrorReturn = tTool.Doit(FenmeTix.ObmeRelInterface.OperationMode.VsRunMode, FenmeTix.ObmeRelInterface.ReturnMode.VsReturnAll, IsRemote)
                            End If

                            ' Loops until vsToolBusy clears, pumping messages so the form stays
                            ' responsive.
                            If vsToolBusy Then
                                While vsToolBusy
                                    Application.DoEvents()
                                End While

                            End If


                            ' With Option Strict Off, the Integer And Boolean is bitwise on -1 for
                            ' True: ErrorReturn 2 gives 2, which is True. When the manager is
                            ' inactive the result is 0, so errors are not acted on. A failed
                            ' acquisition always stops and jumps past the results update; for
                            ' other tools, stopping the manager does not end this loop.
                            If ErrorReturn And twProcessManager.Active Then
                                If Not IgnoreErrors Then
                                    vsProcessManager.VsStopExecution()
                                End If
                                If tTool.Type = ToolType.VsAcquisition Then
                                    vsProcessManager.VsStopExecution()
                                    GoTo ProcessDone
                                End If
                            End If
                            VsVisionToRobotCoord(tTool)

                            ' Each tool adds one pair for the results window: XAry takes
                            ' ElapsedTime.Seconds and YAry the time since nStartTime.
                            XAry(Indx) = ElapsedTime.Seconds
                            YAry(Indx) = ElapsedTime.TimerValue - nStartTime
                            Indx = Indx + 1
                        Next
                        If twResults.Active Then
                            vsResults.VsUpdateResults("Process: " & ToolProcess.ProcessName, ToolProcess.VisionToolList, XAry, YAry)
                        End If
                        If vsLogResults Then
                            ModuleGlobal.LogResults(vsLogFileName, ToolProcess.VisionToolList)
                        End If

                        ' Only the first process whose name matches, ignoring case, is run.
                        Exit For
                    End If
                End If
            Next
ProcessDone:

            If vsAutoLive Then
                VsGlobal.LiveVideo(True)
            End If
            Dim nStopTime As Double = ElapsedTime.TimerValue
            sbProcessTime.Text = "Process Time: " & Format(nStopTime - nStartTime, "0.000") & " sec."
            vsLastProcessTime = nStopTime - nStartTime
            UpdateStatus()
        Catch ex As Exception
            ' LastName identifies the tool that was running when the exception occurred; on this
            ' path, live video is not restarted and no time is shown.
            LogFile.WriteLine("VsToolRunProcess: " & ProcessName & ": ToolName: " & LastName & " " & ex.Message & ":" & ex.Source)
        End Try

    End Sub


End Class
