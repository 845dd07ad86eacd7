' Runs a Windows Forms wizard that calibrates a camera looking up at the robot tooling. The user
' picks a calibration type, sets up the target and threshold, and calibrates the camera against a
' square grid. The robot is then driven through four points, a vision-to-robot transform is fitted
' to them, and the result is saved. The host must call vsSetForm with the calibration object
' before the form is shown or SetCalMode is called, because nearly every handler reads
' localCalObject. Page-change handlers prepare each page, two timers keep a thresholded preview
' running while vsEnableThresholdTimer is set, and controller commands offer a yes/no retry loop.
' Results go into per-camera arrays indexed by vsCamNum, and vsToolChanged tells listeners to
' redraw.
Imports ObmeRel
Imports TcpGplEdit

Public Class dlgCamCalUpward
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kind of calibration the wizard makes; it defaults to the upward camera and is copied into
    ''' the calibration object each time the type page or the connect page is entered, so a
    ''' different type set on the object in between is overwritten there.
    ''' </summary>
    Public CalMode As Vs.RobotCalibration.CalType = Vs.RobotCalibration.CalType.CameraUpward
    ''' <summary>
    ''' Calibration object handed in by vsSetForm and shared with both threshold pages; handlers
    ''' dereference it without checks, so it must be bound before the form is used.
    ''' </summary>
    Dim localCalObject As Vs.RobotCalibration
    Dim PcCoordinates(3, 1) As Single
    ''' <summary>
    ''' True while code itself sets controls, so the handlers that test it ignore those changes
    ''' instead of writing them back to the calibration object.
    ''' </summary>
    Dim noUpdate As Boolean = False
    ''' <summary>
    ''' Re-entry guard for TimerThreshold_Tick: PreviewImage pumps messages with DoEvents, which can
    ''' dispatch another tick before the first one finishes.
    ''' </summary>
    Dim isThreshBusy As Boolean = False
    Dim isThreshEnable As Boolean = False
    ''' <summary>
    ''' Set by the Stop button and cleared when btnAutoCal_Click starts a run.
    ''' </summary>
    Dim AbortCalibration As Boolean = False
    ''' <summary>
    ''' True for the whole of btnAutoCal_Click; the Next and Back handlers refuse to change pages
    ''' while it is set.
    ''' </summary>
    Dim AutoCalActive As Boolean = False
    ''' <summary>
    ''' Member names must match the Tag text of the toolbar buttons exactly, because
    ''' tbMain_ButtonClick turns a Tag into a member with Enum.Parse.
    ''' </summary>
    Private Enum AppAction
        FileLiveVideo
        FileAcquire
        FileResetCal
        FileLoad
        FileSave
        FileToggleThresh
        FileManualThresh
    End Enum
    ''' <summary>
    ''' Raised by Finish and Cancel, and so also by closing the window, just before the form hides.
    ''' </summary>
    Public Event isClosing()
    ''' <summary>
    ''' Raised after a new image, a calibration change or a save so listeners can redraw the tools
    ''' on this camera.
    ''' </summary>
    Public Event vsToolChanged()

    ''' <summary>
    ''' noUpdate is held True across InitializeComponent so values set by the designer do not reach
    ''' the guarded handlers before any calibration object exists. btnAutoCal has no Handles clause,
    ''' so it is wired here; without the AddHandler the button would do nothing.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        noUpdate = True
        InitializeComponent()
        UpdateDefaultFields()

        noUpdate = False

        AddHandler btnAutoCal.Click, AddressOf btnAutoCal_Click
    End Sub
    ''' <summary>Sets the kind of calibration the wizard makes.</summary>
    Public Sub SetCalMode(ByVal Mode As Vs.RobotCalibration.CalType)
        ' Writes through localCalObject, so vsSetForm must have run first or this throws a
        ' NullReferenceException.
        CalMode = Mode
        localCalObject.vsCalType = Mode
    End Sub

    ''' <summary>
    ''' Binds the wizard and both threshold pages to one calibration object, so later edits on any
    ''' of them act on that same object. Call before showing the form or calling SetCalMode.
    ''' </summary>
    Public Sub vsSetForm(ByRef CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        WzThreshold1.vsSetForm(CalObject)
        WzThreshold2.vsSetForm(CalObject)
    End Sub
    ''' <summary>
    ''' Closing is cancelled and routed to the Cancel path, which stops the preview, clears the
    ''' setup page's controller connection and hides the form, so the instance survives and can be
    ''' shown again.
    ''' </summary>
    Private Sub dlgCamCalWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = True
        Wizard1_CancelButtonClick(sender, New EventArgs)
    End Sub

    ''' <summary>
    ''' Runs before the wizard moves forward from the current page. Setting e.Cancel stops the
    ''' wizard's own step, so where a page is chosen here, that page stays selected.
    ''' </summary>
    Private Sub Wizard1_NextButtonClick(ByVal sender As Object, ByVal e As ActiproSoftware.Wizard.WizardPageCancelEventArgs) Handles Wizard1.NextButtonClick
        'This routine will check calibration steps to be sure the user adheres to
        'the wizard order of operation.
        'An area cal must be done first to allow for local robot calibration.
        'Leaving a newly created calibration file without saving it to disk causes many
        'problems when used in a GPL program.
        If AutoCalActive Then
            MessageBox.Show("Automatic Calibration is currently in process.", "Not Allowed While Calibrating.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Exit Sub
        End If


        ' Every calibration type except the manual one skips straight to the target page.
        If Wizard1.SelectedPage Is pgCameraCalType Then
            If localCalObject.vsCalType <> Vs.RobotCalibration.CalType.CameraManual Then
                Wizard1.SelectedPage = pgCalTarget
                e.Cancel = True
            End If
        End If

        If Wizard1.SelectedPage Is pgCalTarget Then
            'Set Target distances.
        End If

        ' Camera-only mode has no robot steps, so leaving this page means either staying (Cancel)
        ' or jumping to the last page (OK); other modes move on normally.
        If Wizard1.SelectedPage Is pgCalCamera Then
            If localCalObject.vsCalType = Vs.RobotCalibration.CalType.CameraOnly Then
                Dim msg As String = "The calibration data has not been saved to disk.  Click 'OK' to skip" & vbNewLine
                msg += "this step else click the 'Compute' button to calibrate and save."
                If MessageBox.Show(msg, "Calibration not saved", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then
                    e.Cancel = True
                Else
                    Wizard1.SelectedPage = pgFinal
                    e.Cancel = True
                End If

            End If
        End If
        ' The pages after this one send commands to the controller, so this page cannot be left
        ' without an active GPLCOMM connection.
        If Wizard1.SelectedPage Is pgConnect Then
            If GPLCOMM.IsActive = False Then
                Dim msg As String = "It is required to have an active connection to the controller.  Please connect to the controller first."
                MessageBox.Show(msg, "Active Connection Required!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End If
        End If

    End Sub


    ''' <summary>
    ''' Runs after a page becomes current and prepares it for use; a Nothing selection is ignored.
    ''' </summary>
    Private Sub Wizard1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.SelectionChanged
        If Wizard1.SelectedPage Is Nothing Then Exit Sub
        ' The description is written while noUpdate is set, then the wizard's mode is reapplied to
        ' the calibration object.
        If Wizard1.SelectedPage Is pgCameraCalType Then
            noUpdate = True
            UpdateDescription()
            localCalObject.vsCalType = CalMode
            noUpdate = False


        End If

        ' Loads the target fields from the calibration object. If the threshold toggle was off, it
        ' is turned on and the override cleared, so the timed preview thresholds again.
        If Wizard1.SelectedPage Is pgCalTarget Then
            WzCalTarget1.vsSetFields(localCalObject.vsCalTarget)
            If Not tbThresh.Pushed Then
                tbThresh.Pushed = True
                localCalObject.vsOverrideThreshold = False
            End If
        End If
        If Wizard1.SelectedPage Is pgAdjustTarget Then
            'start the auto thresholding.
            localCalObject.vsEnableThresholdTimer = True

        End If
        ' Stops the preview before calibrating. DoEvents lets queued timer work finish, then
        ' TakePicture grabs a fresh frame, since the preview writes thresholded output into the
        ' camera image. The target entered earlier is then copied back into the object, where
        ' TargetCalibration reads it.
        If Wizard1.SelectedPage Is pgCalCamera Then
            If localCalObject.vsEnableThresholdTimer Then
                localCalObject.vsEnableThresholdTimer = False
                Application.DoEvents()
                TakePicture()

            End If
            localCalObject.vsCalTarget = WzCalTarget1.vsGetFields

        End If
        ' Reapplies the mode and binds the robot setup control to the calibration object before
        ' the robot pages use it.
        If Wizard1.SelectedPage Is pgConnect Then
            localCalObject.vsCalType = CalMode
            WzRobotCalSetup1.VsSetForm(localCalObject)
        End If
        If Wizard1.SelectedPage Is localCalObject Then
            If Not localCalObject Is Nothing Then
                localCalObject.vsIsDarkTarget = chkTargetDark.Checked
            End If

        End If
        ' Entering the vacuum page restarts the timed threshold preview.
        If Wizard1.SelectedPage Is pgVacuum1 Then
            localCalObject.vsEnableThresholdTimer = True
        End If

    End Sub
    ''' <summary>
    ''' Sends the free command for each joint flagged in the calibration object, joined by '|' with
    ''' the last separator trimmed: joints 1, 2 and 4 give '1|2|4', and none gives an empty
    ''' argument. Does nothing unless auto-free is on and the controller is connected. The reply is
    ''' not checked.
    ''' </summary>
    Private Sub FreeJoints()
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Joint As String = ""

        If localCalObject.vsAutoFreeRobot = False Then
            Exit Sub
        End If
        If GPLCOMM.IsActive = False Then
            Exit Sub
        End If
        If localCalObject.vsAutoFreeJt1 = True Then Joint += "1|"
        If localCalObject.vsAutoFreeJt2 = True Then Joint += "2|"
        If localCalObject.vsAutoFreeJt3 = True Then Joint += "3|"
        If localCalObject.vsAutoFreeJt4 = True Then Joint += "4|"
        If localCalObject.vsAutoFreeJt5 = True Then Joint += "5|"
        If localCalObject.vsAutoFreeJt6 = True Then Joint += "6|"
        Joint = Joint.TrimEnd("|"c)

        PVsend.CmdOut = "free"
        PVsend.argOut1 = Joint
        PVreply = PVcmdSend(PVsend)

    End Sub
    ''' <summary>
    ''' Refreshes the dark-target box from the object while noUpdate is set; the box's
    ''' CheckedChanged handler can at most write the same value back.
    ''' </summary>
    Private Sub updateRobotSetupPage()
        noUpdate = True

        chkTargetDark.Checked = localCalObject.vsIsDarkTarget


        noUpdate = False
    End Sub

    ''' <summary>
    ''' Order of steps: save the AOI in PC coordinates, reset the calibration, convert the AOI back
    ''' and use it for the grid calibration. On success, mark the camera camera-only and write the
    ''' converted AOI to the object. Returns False on success and True on failure, the opposite
    ''' sense to TargetCalibration.
    ''' </summary>
    Private Function CamCalMMtoPixel() As Boolean
        'This function is used to calibrate the camera mm/pixel constant.
        'The user will enter in the size of a NxN grid with M squares with size P mm/square
        'Using this information, the camera will 
        '   Find the pixel size of each square.
        '   Determine an roughly equivalent mm/pixel value for each square
        '   Average the mm/pixel values and update the vision tool
        'Returns True if an error occured else False
        Dim ReturnValue As Boolean = False

        Try

            ' The threshold comes from the first threshold page, not from
            ' localCalObject.Threshold.
            Dim Thresh As Integer = WzThreshold1.vsGetThresh()


            '--------------------------------------------
            'Make sure the Vision tool is RCS compliant
            Dim centerX As Single
            Dim centerY As Single
            Dim width As Single
            Dim height As Single
            Dim TempRect As Rectangle
            ' The AOI centre and size are read before the calibration reset so they can be carried
            ' across it in PC coordinates.
            centerX = localCalObject.xPos
            centerY = localCalObject.yPos
            width = localCalObject.width
            height = localCalObject.height


            TempRect = New Rectangle
            TempRect = RectangleVis2PC(centerX, centerY, width, height)


            'Remove the calibration grid if there is one
            Dim PVPcal As New Calibrate(vsCamI.oCamImage, 0)
            PVPcal.DoIt()

            'Now we have a clear debug window to render our graphics
            Dim TempRect2 As Rectangle = New Rectangle
            ' Converted back after the reset; this rectangle, not the stored AOI, is what the grid
            ' calibration works on.
            TempRect2 = RectanglePCtoVis(TempRect)
            If TargetCalibration(TempRect2, Thresh, vsCamI) = False Then
                Return True
            End If

            'Mark the camera as calibrated for vision only
            VsCalType(vsCamNum) = VsCalTypes.VsCameraOnly
            ' Reached only when the grid calibration succeeded. The PC rectangle is converted
            ' again with the new calibration in place and replaces the stored AOI, and vsSetForm
            ' rebinds the threshold pages to the updated object.
            TempRect = RectanglePCtoVis(TempRect)
            localCalObject.xPos = TempRect.X
            localCalObject.yPos = TempRect.Y
            localCalObject.width = TempRect.Width
            localCalObject.height = TempRect.Height
            vsSetForm(localCalObject)

            '--------------------------------------------

        Catch ee As Exception
            ' Any exception is shown with its source and counted as a failure.
            MessageBox.Show(ee.Message, "Calibration Error " & ee.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns True on success. The AOI centre becomes the tool rectangle with Y flipped against
    ''' the frame height: with a 480-line frame, Y 100 becomes 380. Minimum blob area, square size,
    ''' pitch and filter fraction all come from the target stored on the calibration object.
    ''' </summary>
    Private Function TargetCalibration(ByVal toolRect As Rectangle, ByVal Thresh As Integer, ByVal vsCami As CamImage) As Boolean

        ' Instantiate Calibrate class for the given camera image set of squares.
        Dim vbPcal As New TargetCalibrate(vsCami.oCamImage)
        Dim tToolRect As New vbVsToolRect
        Dim yRetStatus As Integer

        ' Initialize rectangle to the calibration window (AOI)
        tToolRect = New vbVsToolRect
        ReDim tToolRect.dCenter(1)
        tToolRect.dCenter(0) = toolRect.X
        tToolRect.dCenter(1) = vsFrameHeight - toolRect.Y
        tToolRect.dWidth = toolRect.Width
        tToolRect.dHeight = toolRect.Height

        'Setup some calibration commands
        vbPcal.iThreshold = Thresh
        ' CInt of a Boolean gives -1 for True and 0 for False, so a dark grid is passed as -1;
        ' graphics drawing is switched on the same way, with -1.
        vbPcal.yDarkSquares = CInt(localCalObject.vsIsGridDark)
        vbPcal.iMinBlobArea = localCalObject.vsCalTarget.SquarePixelArea
        vbPcal.tToolRect = tToolRect
        vbPcal.dSquareSize = localCalObject.vsCalTarget.SquareSize
        vbPcal.dSquareSpacing = localCalObject.vsCalTarget.SquarePitch
        vbPcal.dFilterDistFraction = localCalObject.vsCalTarget.FilterDistFraction
        vbPcal.yDrawGraphics = -1

        ' Execute the command and return a status.  If there was an error, NOP.
        ' Otherwise set the calibration status to OK and save the results.
        yRetStatus = vbPcal.SquaresCalibrate()
        ' A zero status is success, and the fit statistics go to the errors box. Any other status
        ' clears the box, shows the library's error text and a message box, and returns False.
        If yRetStatus = 0 Then

            Me.txtErrors.Clear()
            Me.txtErrors.AppendText("RMS = " & vbPcal.RMS & vbNewLine)
            Me.txtErrors.AppendText("MaxError = " & vbPcal.MaxError & vbNewLine)
            Me.txtErrors.AppendText("Number Corners Found = " & vbPcal.NumCornersFound & vbNewLine)
            Me.txtErrors.AppendText("Number Corners Used = " & vbPcal.NumCornersUsed & vbNewLine)

            Return True

        Else

            'Raise "Calibration Failed" warning to user and disassociate
            Me.txtErrors.Clear()
            Me.txtErrors.AppendText("Calibration Failed" & vbNewLine)
            Me.txtErrors.AppendText(vbPcal.ErrorString())
            Dim msg As String = ""
            msg += "The area calibration portion has failed.  Please be sure" & vbNewLine
            msg += "the calibration squares fall inside the calibration window (AOI)" & vbNewLine
            msg += "and has a proper threshold." & vbNewLine & vbNewLine
            msg += "After making the needed adjustments, try calibrating again."
            MessageBox.Show(msg, "Calibration Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False

        End If
    End Function
    ''' <summary>
    ''' The camera's calibration type is the kind of calibration the wizard makes (Upward otherwise).
    ''' </summary>
    Private Sub SetCamCalType()
        ' Maps the wizard's calibration type to the per-camera type; any type not listed, the
        ' upward one included, becomes VsUpward. It runs after a successful compute, before
        ' FileSave writes VsCalType into the robot calibration file.
        Select Case localCalObject.vsCalType
            Case Vs.RobotCalibration.CalType.CameraAboveRobot
                VsCalType(vsCamNum) = VsCalTypes.VsArea

            Case Vs.RobotCalibration.CalType.CameraOnly
                VsCalType(vsCamNum) = VsCalTypes.VsCameraOnly

            Case Vs.RobotCalibration.CalType.CameraOnRobot
                VsCalType(vsCamNum) = VsCalTypes.VsArm

            Case Vs.RobotCalibration.CalType.CameraUpstream
                VsCalType(vsCamNum) = VsCalTypes.VsUpStream

            Case Vs.RobotCalibration.CalType.CameraManual
                VsCalType(vsCamNum) = VsCalTypes.VsManual

            Case Else
                VsCalType(vsCamNum) = VsCalTypes.VsUpward
        End Select
    End Sub

    ''' <summary>
    ''' Runs the grid calibration. Only in camera-only mode does success go on to set the camera
    ''' type and ask for a file. If the file is saved (FileSave returns False) the wizard jumps to
    ''' the last page; a cancelled dialog leaves the page as it is. vsToolChanged is raised in both
    ''' cases.
    ''' </summary>
    Private Sub btnCalMMtoPixel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalMMtoPixel.Click
        Dim Err As Boolean

        Err = CamCalMMtoPixel()
        If Err = False Then
            If localCalObject.vsCalType = Vs.RobotCalibration.CalType.CameraOnly Then
                SetCamCalType()
                Dim ret As Boolean = FileSave()
                RaiseEvent vsToolChanged()
                If ret = False Then
                    Wizard1.SelectedPage = pgFinal
                End If
            End If




        End If
    End Sub
    Private Sub btnComputeRobCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim err As Integer = ComputeCalibration()
        'if an error did not occur, then save the file and update all the tools using this camera.
        If err = 0 Then
            FileSave()
        End If
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' Grabs one frame without waiting, clears the live-video flag, then displays the frame and
    ''' erases tool graphics. Acquire or display failures go to a message box; listeners are told
    ''' only after a successful acquire.
    ''' </summary>
    Private Sub Acquire()
        Dim Ret As Integer
        Ret = vsCamI.Acquire(CamImage.Wait.vsAcqNoWait)
        isLiveVideo = False


        If Ret < 0 Then
            MessageBox.Show(vsCamI.ErrorString(), "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            Ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            If Ret < 0 Then
                MessageBox.Show(vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Ret = vsCamI.EraseToolGraphics(vsCamI.oCamImage)

            RaiseEvent vsToolChanged()
        End If
    End Sub

    ''' <summary>
    ''' The button's Tag text selects the action. A missing Tag, or text that is not an AppAction
    ''' name, throws, and the error is shown instead of running anything.
    ''' </summary>
    Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Dim actionString As String
        Dim action As AppAction
        Try
            actionString = e.Button.Tag.ToString()
            action = [Enum].Parse(GetType(AppAction), actionString)
            ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        'This is a common routine used to call a standard menu options based on the enum AppAction
        Select Case action
            ' Both the flag and the timer are stopped, because TimerCheckThresholding would
            ' otherwise restart TimerThreshold from the flag, and a running preview would
            ' overwrite the new frame with thresholded output.
            Case AppAction.FileAcquire
                'Get a single image and take thershold off if needed.
                localCalObject.vsEnableThresholdTimer = False
                If TimerThreshold.Enabled Then
                    TimerThreshold.Enabled = False
                End If
                Dim Ret As Integer
                Ret = vsCamI.Acquire(CamImage.Wait.vsAcqNoWait)
                isLiveVideo = False


                If Ret < 0 Then
                    MessageBox.Show(vsCamI.ErrorString(), "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else
                    Ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    If Ret < 0 Then
                        MessageBox.Show(vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    Ret = vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                End If
            ' A pushed toggle clears the override, which lets TimerThreshold_Tick run the preview;
            ' an unpushed toggle sets it, and the tick then does nothing.
            Case AppAction.FileToggleThresh
                'Set the state for the threshold timer event
                localCalObject.vsOverrideThreshold = Not (tbThresh.Pushed)
            ' The timer state is saved and stopped; if the timer was running, a fresh frame
            ' replaces the thresholded preview before the dialog opens. The dialog counts white
            ' pixels when the target is dark and starts from the stored threshold. Its value is
            ' written back when it closes, then the image is redisplayed and the timer state
            ' restored.
            Case AppAction.FileManualThresh
                'Show the manual threshold window
                Dim enableVideo As Boolean = localCalObject.vsEnableThresholdTimer
                localCalObject.vsEnableThresholdTimer = False
                If enableVideo = True Then
                    ExecuteAppAction(AppAction.FileAcquire)
                End If
                Dim tempDlg As New dlgThreshold
                tempDlg.PvCountWhite = localCalObject.vsIsDarkTarget
                tempDlg.PvThreshOpr = dlgThreshold.PvtMode.Binary
                tempDlg.PvThreshValue = localCalObject.Threshold
                tempDlg.PvDoit()
                tempDlg.ShowDialog()
                localCalObject.Threshold = tempDlg.PvThreshValue
                tempDlg.Dispose()
                vsEnv.Display(vsCamI.oCamImage, 0, -1)
                localCalObject.vsEnableThresholdTimer = enableVideo

            ' Stops the preview and flips the live-video state.
            Case AppAction.FileLiveVideo
                localCalObject.vsEnableThresholdTimer = False
                If isLiveVideo Then
                    SetLiveVideo(False)
                Else
                    SetLiveVideo(True)

                End If
            ' After confirmation, does the same AOI round trip through PC coordinates as
            ' CamCalMMtoPixel. Instead of calibrating, it marks the camera uncalibrated (VsNone)
            ' and clears every target on the current tool.
            Case AppAction.FileResetCal
                'Reset current camera calibration.
                Dim msg As String = "This operation will reset the current robot and camera calibration." & vbNewLine
                msg += "Do you want to continue?"
                If MessageBox.Show(msg, "Reset Calibration?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                localCalObject.vsEnableThresholdTimer = False
                SetLiveVideo(False)

                '---------------------------------------------
                'Make sure the Vision tool is RCS compliant
                Dim centerX As Single
                Dim centerY As Single
                Dim width As Single
                Dim height As Single
                Dim TempRect As Rectangle = New Rectangle
                centerX = localCalObject.xPos
                centerY = localCalObject.yPos
                width = localCalObject.width
                height = localCalObject.height


                TempRect = RectangleVis2PC(centerX, centerY, width, height)

                'Remove the calibration grid if there is one
                Dim PVPcal As New Calibrate(vsCamI.oCamImage, 0)
                PVPcal.DoIt()


                VsCalType(vsCamNum) = VsCalTypes.VsNone
                TempRect = RectanglePCtoVis(TempRect)
                localCalObject.xPos = TempRect.X
                localCalObject.yPos = TempRect.Y
                localCalObject.width = TempRect.Width
                localCalObject.height = TempRect.Height
                vsSetForm(localCalObject)

                'Clear all the targets in the cameras.
                Dim calObject As Vs.RobotCalibration
                calObject = vsCurrentTool
                calObject.TargetClear()

                'Update Display
                RaiseEvent vsToolChanged()

            Case AppAction.FileLoad
                FileLoad()
            Case AppAction.FileSave
                FileSave()

        End Select
    End Sub
    ''' <summary>
    ''' Only turning live video off notifies listeners and pumps messages, so the still image is
    ''' redrawn at once.
    ''' </summary>
    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        LiveVideo(isLive)
        If isLive = False Then
            RaiseEvent vsToolChanged()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
    Private Sub FileLoad()
        FileLoadRobotCalibration(Me, "", "", vsCamNum, True, True, False)
    End Sub

    ''' <summary>
    ''' Returns True when the dialog is cancelled or saving throws, and False after a save. The name
    ''' is cut at its first dot and '.dat' is forced: 'C:\cal\cam1.v2.dat' splits into 'C:', 'cal'
    ''' and 'cam1.v2.dat', the base becomes 'cam1' and the directory 'C:\cal\', so the image
    ''' calibration goes to 'C:\cal\cam1.dat'.
    ''' </summary>
    Private Function FileSave() As Boolean
        'Bool function returns true if canceled.
        Dim fName As String
        Dim PVCalibLoadStore As CalibLoadStore
        Dim TCString() As String
        Dim fDirary() As String
        Dim fName2 As String
        Dim DirString As String
        Dim i As Integer
        Dim ToCam As ToCam

        FileSave = False
        Try

            SaveFileDialog1.Filter = "Calibration Files (*.dat)|*.dat|All Documents (*.*)|*.*"
            SaveFileDialog1.CheckPathExists = True

            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                fName = SaveFileDialog1.FileName

                PVCalibLoadStore = New CalibLoadStore

                'Split the path into its directory and the base file name
                TCString = fName.Split("\"c, "/"c)
                fName2 = TCString(TCString.Length - 1)
                fDirary = fName2.Split("."c)
                DirString = ""
                fName = fDirary(0)
                ' Directory parts are rejoined with backslashes, so forward slashes in the chosen
                ' path come out as backslashes.
                For i = 0 To TCString.Length - 2
                    DirString = DirString & TCString(i) & "\"
                Next i

                'Finally Save the Calibration to disk.
                PVCalibLoadStore.SaveCalib(vsCamI.oCamImage, DirString & fName & ".dat")
                ' Recorded per camera as its current calibration file.
                vsCurrentCalFile(vsCamNum) = DirString & fName & ".dat"

                ' In every mode but camera-only, this camera's robot transform and calibration
                ' type also go to a '.tmx' file with the same base name, such as
                ' 'C:\cal\cam1.tmx'. The transform is read from vsRobTransI, so ComputeCalibration
                ' must have stored it first.
                If Not (localCalObject.vsCalType = Vs.RobotCalibration.CalType.CameraOnly) Then
                    'We take the triplet from the tool object and save into GPL module
                    ToCam = New ToCam()
                    ToCam.RobTrans = vsRobTransI(vsCamNum)
                    ToCam.CalType = VsCalType(vsCamNum)
                    SaveRobotCalibration(ToCam, DirString & fName & ".tmx")

                End If


            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " " & ex.Source, "Calibration Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End Try

    End Function


    ''' <summary>
    ''' With reset, acquires and displays a raw frame and notifies listeners. Otherwise it acts only
    ''' while the threshold toggle is pushed: it acquires a frame and thresholds the AOI. With
    ''' threshold 120, a dark target keeps levels 0 to 120 and a light target 120 to 255. Acquire
    ''' errors only go to the console here, and live video is marked off in every case.
    ''' </summary>
    Private Sub PreviewImage(ByVal reset As Boolean)
        Dim ret As Integer

        If reset Then
            'Prepare for auto threshold checking.  Turn off live video and acquire image.
            ret = vsCamI.Acquire(CamImage.Wait.vsAcqNoWait)
            ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()
            System.Windows.Forms.Application.DoEvents()
        ElseIf tbThresh.Pushed Then

            ret = vsCamI.Acquire(CamImage.Wait.vsAcqNoWait)
            If ret < 0 Then
                System.Console.WriteLine(vsCamI.ErrorString)
            End If
            If localCalObject.vsIsDarkTarget Then
                ThresholdImage(0, localCalObject.Threshold)
            Else
                ThresholdImage(localCalObject.Threshold, 255)
            End If
            RaiseEvent vsToolChanged()
            System.Windows.Forms.Application.DoEvents()
        End If
        isLiveVideo = False
    End Sub

    ''' <summary>
    ''' The window is the stored AOI used as is, with no Y flip as in TargetCalibration. The camera
    ''' image is both input and output, so the thresholded result replaces the frame, which is then
    ''' displayed.
    ''' </summary>
    Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
        '_______________________________________________
        '           ThresholdImage
        '
        '   Threshold image using current tool center, width and height.
        '   Input: current tool center, width and height.
        '   Output: highlighted region on screen
        '_______________________________________________
        ' Instantiate Threshold method with the current AOI
        Dim Threshold1 As Threshold
        Dim ROI1 As New vbVsToolRect
        Dim Ret As Integer

        'set the region of interest (ROI) to the current tool AOI
        ReDim ROI1.dCenter(1)
        Dim XCenter As Double
        Dim YCenter As Double
        Dim Width As Double
        Dim Height As Double

        XCenter = localCalObject.xPos
        YCenter = localCalObject.yPos
        Width = localCalObject.width
        Height = localCalObject.height

        ROI1.dCenter(0) = XCenter
        ROI1.dCenter(1) = YCenter
        ROI1.dWidth = Width
        ROI1.dHeight = Height

        Threshold1 = New Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, ROI1, vsCamI.oCamImage, 7, 0)
        Ret = Threshold1.DoIt()

        ' Display the image (thresholded)
        Ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)

    End Sub


    ''' <summary>
    ''' Polls the enable flag and starts or stops TimerThreshold to match. This is how setting
    ''' vsEnableThresholdTimer anywhere turns the preview on or off, taking effect at this timer's
    ''' next tick. Does nothing before a calibration object is bound.
    ''' </summary>
    Private Sub TimerCheckThresholding_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckThresholding.Tick
        'This event is firing to see if the threshold timer should run.
        If localCalObject Is Nothing Then Exit Sub
        Try
            If localCalObject.vsEnableThresholdTimer Then
                If TimerThreshold.Enabled = False Then
                    TimerThreshold.Enabled = True
                End If
            Else
                TimerThreshold.Enabled = False
            End If
        Catch ex As Exception
            System.Console.WriteLine("TimerCheckThreshold " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' While another tick is still inside PreviewImage, this tick only pumps messages. The busy
    ''' flag is cleared again on an exception, so one failure does not stop the preview for good.
    ''' </summary>
    Private Sub TimerThreshold_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerThreshold.Tick
        'Continue to auto-threshold. No drawing should be enabled at this time.
        Try
            If isThreshBusy = False Then
                isThreshBusy = True
                If localCalObject.vsOverrideThreshold = False Then
                    PreviewImage(False)
                End If
                isThreshBusy = False
            Else
                Application.DoEvents()
            End If
        Catch ex As Exception
            System.Console.WriteLine("TimerThreshold " & ex.Message)
            isThreshBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Stops the preview, clears the setup page's controller connection, tells listeners and hides
    ''' the form; the form is not disposed.
    ''' </summary>
    Private Sub Wizard1_CancelButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.CancelButtonClick
        localCalObject.vsEnableThresholdTimer = False
        WzRobotCalSetup1.GplClearConnection()
        RaiseEvent isClosing()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes only the upward-camera description, whatever CalMode holds.
    ''' </summary>
    Private Sub UpdateDescription()
        Dim msg As String

        msg = "This method is used when the camera is mounted in a fixed position looking up at the robot tooling." & vbNewLine
        msg += "The camera is pointing upward along the world 'Z' of the work surface.  " & vbNewLine
        msg += "Attach a calibration grid to the tooling, along with setting the robot tooling to the proper 'Z' height. " & vbNewLine
        msg += "Focus the camera.  Click 'Next' to continue."
        Me.lblCalMethod.Text = msg


    End Sub

    ''' <summary>
    ''' Same shutdown as Cancel.
    ''' </summary>
    Private Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.FinishButtonClick
        localCalObject.vsEnableThresholdTimer = False
        WzRobotCalSetup1.GplClearConnection()

        RaiseEvent isClosing()
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Blocked during auto calibration. From the last page in camera-only mode it returns to the
    ''' camera page, skipping the robot pages that mode never visited. From the target page it
    ''' selects the type page, mirroring the forward jump in NextButtonClick.
    ''' </summary>
    Private Sub Wizard1_BackButtonClick(ByVal sender As Object, ByVal e As ActiproSoftware.Wizard.WizardPageCancelEventArgs) Handles Wizard1.BackButtonClick
        If AutoCalActive Then
            MessageBox.Show("Automatic Calibration is currently in process.", "Not Allowed While Calibrating.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Exit Sub
        End If

        ' Any step backward stops the timed preview.
        localCalObject.vsEnableThresholdTimer = False

        If Wizard1.SelectedPage Is pgFinal Then
            Select Case localCalObject.vsCalType
                Case Vs.RobotCalibration.CalType.CameraOnly
                    Wizard1.SelectedPage = pgCalCamera
                    e.Cancel = True
            End Select
        End If
        If Wizard1.SelectedPage Is pgCalTarget Then
            Wizard1.SelectedPage = pgCameraCalType
        End If

    End Sub
    ''' <summary>
    ''' Opens the advanced options dialog bound to the same calibration object through VsSetForm.
    ''' </summary>
    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Dlg As New dlgAdvancedOptions
        Dlg.VsSetForm(localCalObject)
        Dlg.ShowDialog()
    End Sub

    Private Sub chkTargetDark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        localCalObject.vsIsDarkTarget = chkTargetDark.Checked
    End Sub


    Private Sub txtVacuumAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If noUpdate Then Exit Sub

    End Sub

    ''' <summary>
    ''' The pointer and vacuum buttons each set vsUseVacuum, unless noUpdate is set, and then
    ''' refresh the setup page.
    ''' </summary>
    Private Sub rbPointer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If noUpdate Then Exit Sub
        localCalObject.vsUseVacuum = False

        updateRobotSetupPage()
    End Sub

    Private Sub rbVacuum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If noUpdate Then Exit Sub
        localCalObject.vsUseVacuum = True

        updateRobotSetupPage()
    End Sub

    ''' <summary>
    ''' Turns the vacuum output on by signalling its address as a positive number; btnOff_Click
    ''' sends the negated address, for example 12 and -12. Replies are not checked.
    ''' </summary>
    Private Sub btnON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse

        PVsend.CmdOut = "signal"
        PVsend.argOut1 = CStr(localCalObject.vsVacuumAddr)
        PVreply = PVcmdSend(PVsend)
        updateRobotSetupPage()
    End Sub

    Private Sub btnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse

        PVsend.CmdOut = "signal"
        PVsend.argOut1 = CStr(-1 * localCalObject.vsVacuumAddr)
        PVreply = PVcmdSend(PVsend)
        updateRobotSetupPage()
    End Sub

    Private Sub txtVacuumAddr_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        updateRobotSetupPage()
    End Sub


    ''' <summary>
    ''' Stores the selected robot number as vsBelt and sends it to the controller with setbelt.
    ''' </summary>
    Private Sub RobotOnlySelect1_GPLSelectionChanged(ByVal Robot As Integer, ByVal Axis As Integer, ByVal ControlID As Integer)
        localCalObject.vsBelt = Robot
        Dim sender As New PvCommand
        Dim reply As New PvResponse
        sender.CmdOut = "setbelt" : sender.argOut1 = Robot
        reply = PVcmdSend(sender)

    End Sub

    Private Sub lblVisX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVisX.Click

    End Sub

    Private Sub lblVisY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVisY.Click

    End Sub

    Private Sub txtVisX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVisX.TextChanged

    End Sub

    ''' <summary>
    ''' Stops the preview, takes a picture and searches the AOI for the largest blob. If one is
    ''' found, the current tool's targets are replaced by one at the blob centre, sized by its
    ''' diameter. A yellow cross is drawn there, the coordinates are shown to four decimals, and
    ''' they become the current tool's position.
    ''' </summary>
    Private Sub btnVisLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisLocate.Click
        Dim err As Integer
        Dim vis As GplLoc
        Dim calObject As Vs.RobotCalibration
        localCalObject.vsEnableThresholdTimer = False
        err = TakePicture()

        vis = New GplLoc
        vis = FindBlob()


        ' A failed search has already told the user, so nothing more is done.
        If vis.ObjStt <> 0 Then
            Exit Sub
        End If

        Try
            calObject = vsCurrentTool
            calObject.TargetClear()
            calObject.TargetAddDisplay(vis.X, vis.Y, vis.width)

            DrawTarget(vis.X, vis.Y, vis.width, vis.height)

            txtVisX.Text = Format(vis.X, "##00.0000")
            txtVisY.Text = Format(vis.Y, "##00.0000")

            calObject.xPos = vis.X
            calObject.yPos = vis.Y
            FindBlob()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Locate Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Stops the preview, then acquires without waiting, displays the frame and erases tool
    ''' graphics. DoEvents before and after the erase lets pending window messages run around it.
    ''' </summary>
    Private Function TakePicture() As Integer
        Dim Ret As Integer

        localCalObject.vsEnableThresholdTimer = False


        Ret = vsCamI.Acquire(CamImage.Wait.vsAcqNoWait)
        isLiveVideo = False
        If Ret < 0 Then
            MessageBox.Show(vsCamI.ErrorString(), "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else


            '2.  Display the Picture
            Ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            If Ret < 0 Then
                MessageBox.Show(vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            '4.  Erase current tool from ImageWindow
            Try
                System.Windows.Forms.Application.DoEvents()

                Ret = vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                System.Console.WriteLine("TakePicture: erase graphics failed")
            End Try

        End If

    End Function
    ''' <summary>
    ''' Runs a connectivity search on the stored AOI and returns the centre and defined diameter of
    ''' the largest blob with ObjStt 0; any failure returns ObjStt -1. Live video is stopped first
    ''' so the search works on a still frame.
    ''' </summary>
    Private Function FindBlob() As GplLoc
        Dim VisBlob As Connectivity
        Dim Center As New vbVsToolRect
        Dim VisXY() As Double
        Dim ErrStat As Integer
        Dim lcalib As CamImage.CamImageInfo
        Dim pixelarea As Single
        Dim blobProps() As Integer
        Dim blobWork() As Byte

        Dim Objs As New GplLoc


        Try

            Objs.ObjStt = -1
            ' The status starts at -1 and is set to 0 only after the blob loop completes.
            Dim calObject As Vs.RobotCalibration = vsCurrentTool


            SetLiveVideo(False)

            Center = New vbVsToolRect
            ReDim Center.dCenter(1)
            Center.dCenter(0) = localCalObject.xPos
            Center.dCenter(1) = localCalObject.yPos
            Center.dWidth = localCalObject.width
            Center.dHeight = localCalObject.height

            VisBlob = New Connectivity(vsCamI.oCamImage, Center, 1, 1000, 5000, 10000)
            ' The area limits are parsed from the text boxes; non-numeric text throws and ends in
            ' the Catch with a message box.
            VisBlob.lMinArea = CType(txtMin.Text, Integer)
            VisBlob.lMaxArea = CType(txtMax.Text, Integer)
            VisBlob.eDisplayMode = DisplayMode.vsGraphNone
            VisBlob.yDrawBoundary = True
            VisBlob.yDrawBoundingBox = True
            VisBlob.yDrawCentroid = True
            VisBlob.yDrawBestEllipse = True
            VisBlob.yDrawRadii = True
            VisBlob.yGrayscaleInput = True

            'For vision, set the lower threshold to 0 and upper threshold equal to the user-
            'specified threshold.
            VisBlob.lBlackToWhite = 0
            ' A dark target sets the white-to-black level and a light target the black-to-white
            ' level; the other level keeps the value it already had.
            If localCalObject.vsIsDarkTarget Then
                VisBlob.lWhiteToBlack = localCalObject.Threshold
            Else
                VisBlob.lBlackToWhite = localCalObject.Threshold
            End If

            ' Exit Try jumps past End Try, so the -1 status is returned.
            If VisBlob.DoIt <> 0 Then
                ErrStat = -1
                Console.WriteLine("Connectivity failed " & vbNewLine & VisBlob.ErrorString)
                Objs.ObjStt = -1
                Exit Try
            End If

            'Return first blob "under" the crosshairs. If no blob under the crosshairs, then don't test
            ErrStat = VisBlob.FindConnectivityBlob(Connectivity.Relation.vsTestNone)
            ' The first blob is taken without a relation test. If there is none, the readouts show
            ' N/A and the current tool's targets are cleared, ignoring any error there.
            If ErrStat <> 0 Then
                Console.WriteLine("No blobs found")
                MessageBox.Show("Target not located.  Try adjusting AOI and Threshold.", "No Blob Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtVisX.Text = "N/A"
                txtVisY.Text = "N/A"
                txtMaxArea.Text = "N/A"
                Try
                    calObject.TargetClear()

                Catch

                End Try

                Exit Try
            End If
            Dim tempStr(vsFrameWidth) As Byte
            Dim pixelSize As Double
            Dim PCoordinates(3) As Double
            Dim ConArea As Double
            ReDim blobProps(2)
            ReDim blobWork(20000)
            ReDim VisXY(2)
            lcalib = New CamImage.CamImageInfo(vsCamI.oCamImage)
            lcalib.Inq()
            ' Area is divided by the product of the X and Y pixel sizes; for example, an area of
            ' 2.5 with sizes 0.05 by 0.05 gives 1000.
            pixelarea = lcalib.dXPixelSize * lcalib.dYPixelSize
            Dim drawn As Integer
            ConArea = 0
            drawn = 0
            ' Visits every blob: the first through the call above, the rest through vsTestNext
            ' until it returns nonzero. ConArea starts at 0 and only a strictly larger area
            ' replaces the kept blob, so of two equal areas the earlier one wins.
            Do
                pixelSize = VisBlob.GetConnectivityDoubleFeature(Connectivity.Feature.vsArea) / pixelarea

                If pixelSize > ConArea Then
                    ConArea = pixelSize
                    drawn = VisBlob.GetConnectivityLongFeature(Connectivity.Feature.vsLabel)
                    PCoordinates(0) = VisBlob.GetConnectivityDoubleFeature(Connectivity.Feature.vsCenterX)
                    PCoordinates(1) = VisBlob.GetConnectivityDoubleFeature(Connectivity.Feature.vsCenterY)
                    PCoordinates(2) = VisBlob.GetConnectivityDoubleFeature(Connectivity.Feature.vsDefinedDiameter)
                End If

            Loop While VisBlob.FindConnectivityBlob(Connectivity.Relation.vsTestNext) = 0
            ' Width, height and radius all take the defined diameter, so the target is treated as
            ' round.
            txtMaxArea.Text = CType(ConArea, Integer)
            Objs.X = PCoordinates(0)
            Objs.Y = PCoordinates(1)
            Objs.width = PCoordinates(2)
            Objs.height = PCoordinates(2)
            Objs.ObjStt = 0
            Objs.targetRadius = PCoordinates(2)


        Catch ex As Exception
            Objs.ObjStt = -1

            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        System.Windows.Forms.Application.DoEvents()

        FindBlob = Objs


    End Function
    ''' <summary>
    ''' Repaints the panel, redraws the calibration object in edit mode, then draws a yellow cross
    ''' at (x, y). Refresh comes first so its repaint does not paint over the cross.
    ''' </summary>
    Private Sub DrawTarget(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        Dim vsDrw As VsDraw
        Dim gr As Graphics

        gr = vsWindow1.vsPanel.CreateGraphics
        vsWindow1.vsPanel.Refresh()
        localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False)
        vsDrw = New VsDraw
        vsDrw.Cross(gr, x, y, 0, Color.Yellow)
        gr.Dispose()

    End Sub
    ''' <summary>
    ''' Shows nothing for a reply with a zero or positive code. A negative code is shown with its
    ''' reply data, and a missing reply is shown as a communications error.
    ''' </summary>
    Private Sub HandleError(ByVal PVReply As PvResponse)

        If PVReply Is Nothing = False Then
            If PVReply.CmdReply < 0 Then
                Dim Ret As String
                Ret = CStr(PVReply.CmdReply) & ", " & PVReply.ReplyData1
                MessageBox.Show(Ret, "GPL Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Critical Communications Error", "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
    End Sub
    ''' <summary>
    ''' Appends a line to the auto-calibration status box, clearing the box first when ClearAll is
    ''' True.
    ''' </summary>
    Private Sub PostMessage(ByVal ClearAll As Boolean, ByVal Message As String)
        If ClearAll = True Then
            txtAutoCalStatus.Clear()
        End If

        txtAutoCalStatus.AppendText(Message & vbNewLine)

    End Sub

    ''' <summary>
    ''' Moves the disc on the tooling from the picture location to four points, a quarter of the
    ''' AOI each way in X and Y, and stores the robot location and the disc's vision location of
    ''' each as calibration points 1 to 4. Unless rotation is disabled, the vision location is the
    ''' midpoint of the disc seen before and after half a turn about Z, which is the tool's axis.
    ''' Stop ends the run before the next point.
    ''' </summary>
    Private Sub btnAutoCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sign pairs give the four corners in order: (-,-), (+,-), (-,+), (+,+).
        Dim SignX() As Double = {-1, 1, -1, 1}
        Dim SignY() As Double = {-1, -1, 1, 1}
        Dim PicLoc As GplLoc
        Dim MoveTo As New GplLoc
        Dim RobLoc As GplLoc
        Dim Vis As GplLoc
        Dim Vis2 As GplLoc
        Dim Offset As Double
        Dim i As Integer

        ' Start of a run: page changes are blocked, Stop is reset and the preview stopped, so the
        ' timer does not alter the images the points are taken from.
        AutoCalActive = True
        AbortCalibration = False
        localCalObject.vsEnableThresholdTimer = False
        PostMessage(True, "Moving to the picture location.")
        PicLoc = GetPictureLoc(vsCamNum)
        MovePicture(vsCamNum)

        ' The offset is a quarter of the smaller AOI side. A 200 by 120 AOI gives 30, so point 1
        ' is the picture location shifted by -30 in X and Y, and point 4 by +30.
        Offset = Math.Min(localCalObject.width, localCalObject.height) / 4
        MoveTo.Robot = localCalObject.vsRobot
        MoveTo.Z = PicLoc.Z
        MoveTo.Yaw = PicLoc.Yaw
        MoveTo.Pitch = PicLoc.Pitch
        For i = 0 To 3
            ' DoEvents lets a Stop click be handled between points. Stop is checked only here, so
            ' a point already under way finishes.
            Application.DoEvents()
            If AbortCalibration Then
                PostMessage(False, "Calibration stopped.")
                Exit For
            End If
            ' If the picture location could not be read, the run ends before any move.
            If PicLoc.ObjStt <> 0 Then Exit For
            MoveTo.X = PicLoc.X + SignX(i) * Offset
            MoveTo.Y = PicLoc.Y + SignY(i) * Offset
            MoveTo.Roll = PicLoc.Roll
            PostMessage(False, "Moving to point " & CStr(i + 1) & ".")
            If MoveLoc(MoveTo.Robot, MoveTo) <> 0 Then Exit For
            TakePicture()
            Vis = FindBlob()
            If Vis.ObjStt <> 0 Then Exit For
            ' With rotation, the disc is also seen after a 180 degree turn of Roll, and the two
            ' centres are averaged; for example, X 310 and 330 give 320.
            If Not chkDisableRotate.Checked Then
                MoveTo.Roll = PicLoc.Roll + 180
                If MoveLoc(MoveTo.Robot, MoveTo) <> 0 Then Exit For
                TakePicture()
                Vis2 = FindBlob()
                If Vis2.ObjStt <> 0 Then Exit For
                Vis.X = (Vis.X + Vis2.X) / 2
                Vis.Y = (Vis.Y + Vis2.Y) / 2
            End If
            ' The robot location is read after the last move, so with rotation it is taken at the
            ' turned pose; only X, Y and Z are kept.
            RobLoc = GetRobotLoc(MoveTo.Robot)
            localCalObject.RobotLocations(i, 0) = RobLoc.X
            localCalObject.RobotLocations(i, 1) = RobLoc.Y
            localCalObject.RobotLocations(i, 2) = RobLoc.Z
            localCalObject.VisionLocations(i, 0) = Vis.X
            localCalObject.VisionLocations(i, 1) = Vis.Y
            PostMessage(False, "Point " & CStr(i + 1) & ": robot " & Format(RobLoc.X, "0.000") & ", " & _
                Format(RobLoc.Y, "0.000") & "  vision " & Format(Vis.X, "0.000") & ", " & Format(Vis.Y, "0.000"))
        Next
        ' The robot returns to the picture location whether the run finished, stopped or failed.
        MovePicture(vsCamNum)
        ' After a full loop the counter is 4, while any Exit For leaves it at the point index 0 to
        ' 3, so the message appears only when all four points were stored. Points stored before a
        ' stop stay in the object.
        If i = 4 Then
            PostMessage(False, "All four points are set. Click 'Next' to compute the calibration.")
        End If
        ' Page changes are allowed again.
        AutoCalActive = False
    End Sub

    ''' <summary>
    ''' Fits the vision to robot transform of this camera to the four calibration points and shows
    ''' its errors. Returns 0 when the transform is made and kept, otherwise the error of the fit
    ''' (-1 when none was made).
    ''' </summary>
    Private Function ComputeCalibration() As Integer
        Dim RobTrans As New RobotTranslation
        Dim RobCal As RobotVisionCalib
        Dim Ret As Integer
        Dim i, axis As Integer

        ' Copies the four robot points (X, Y, Z) and vision points (X, Y) into a new transform,
        ' which is marked valid before fitting.
        For i = 0 To 3
            For axis = 0 To 2
                RobTrans.RobotCalLoc(i, axis) = localCalObject.RobotLocations(i, axis)
            Next
            RobTrans.VisionCalLoc(i, 0) = localCalObject.VisionLocations(i, 0)
            RobTrans.VisionCalLoc(i, 1) = localCalObject.VisionLocations(i, 1)
        Next
        RobTrans.IsValid = True
        RobCal = SetRobotTranslationMatrix(RobTrans)
        If RobCal Is Nothing Then Return -1
        ' SetRobotTranslationMatrix does not pass on the result of the fit, so the fit is run again
        ' for it.
        Ret = RobCal.DoIt()
        txtResults.Clear()
        ' On failure, nothing per-camera changes and the results box shows only the failure line.
        If Ret <> 0 Then
            txtResults.AppendText("Calibration Failed" & vbNewLine)
            Return Ret
        End If
        ' On success, the transform and fit are stored for this camera and the camera type
        ' updated, before the caller saves them.
        vsRobTransI(vsCamNum) = RobTrans
        vsRobotCalibI(vsCamNum) = RobCal
        SetCamCalType()
        txtResults.AppendText("RMS = " & RobCal.RMS & vbNewLine)
        txtResults.AppendText("MaxError = " & RobCal.MaxError & vbNewLine)
        Return 0
    End Function

    ''' <summary>
    ''' Only sets the flag; btnAutoCal_Click reads it at the top of each point.
    ''' </summary>
    Private Sub btnStopCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopCal.Click
        AbortCalibration = True
    End Sub

    ''' <summary>
    ''' Reads a location from the controller through a data request. Fields 0, 1, 2 and 5 of the
    ''' comma-separated reply become X, Y, Z and Roll: '10,20,30,0,180,45' gives X 10, Y 20, Z 30,
    ''' Roll 45. A parse failure sets ObjStt to -1. With no connection or a nonzero status, the new
    ''' GplLoc comes back unfilled.
    ''' </summary>
    Public Function GetRobotLoc(ByVal Robot As Integer) As GplLoc
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        GetRobotLoc = New GplLoc

        If GPLCOMM.IsActive = False Then
            Exit Function
        End If
        Dim DataPkt As New Communications.DataIDObj
        Dim JtString() As String

        'Setup the data request
        DataPkt.objDataID = 3506
        DataPkt.objDataUnit1 = Robot
        DataPkt.objDataUnit2 = 1
        DataPkt.objArrayIdx = 0
        GPLCOMM.DataIdGet(DataPkt)

        If DataPkt.objStatusCode = 0 Then
            JtString = DataPkt.objDataValue.Split(","c)
            Try
                GetRobotLoc.X = CDbl(JtString(0))
                GetRobotLoc.Y = CDbl(JtString(1))
                GetRobotLoc.Z = CDbl(JtString(2))
                GetRobotLoc.Roll = CDbl(JtString(5))
            Catch ex As Exception
                GetRobotLoc.ObjStt = -1
            End Try
        End If

    End Function
    ''' <summary>
    ''' Asks the controller for the picture location of vsCamNum. Any exception sets ObjStt to -1;
    ''' fields already set stay set and the rest keep their defaults.
    ''' </summary>
    Public Function GetPictureLoc(ByVal Camera As Integer) As GplLoc
        ' Sends getpicture and parses the first '|'-separated part of the reply. Its comma fields
        ' 2 to 7 become X, Y, Z, Yaw, Pitch and Roll, so '0,0,250,10,300,0,180,90|...' gives X
        ' 250, Y 10, Z 300, Yaw 0, Pitch 180, Roll 90.
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        GetPictureLoc = New GplLoc

        Try
            If GPLCOMM.IsActive = False Then
                Exit Function
            End If
            PVsend.CmdOut = "getpicture"
            PVsend.argOut1 = CStr(vsCamNum)
            PVreply = PVcmdSend(PVsend)
            ' A negative reply code is shown to the user, and the reply is then parsed the same
            ' way.
            If PVreply.CmdReply < 0 Then
                If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Get Picture Error", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) <> Windows.Forms.DialogResult.Yes Then
                End If
            End If

            Dim JtString() As String
            Dim LocString() As String
            LocString = PVreply.ReplyData1.Split("|"c)
            JtString = LocString(0).Split(","c)
            GetPictureLoc.X = CDbl(JtString(2))
            GetPictureLoc.Y = CDbl(JtString(3))
            GetPictureLoc.Z = CDbl(JtString(4))
            GetPictureLoc.Yaw = CDbl(JtString(5))
            GetPictureLoc.Pitch = CDbl(JtString(6))
            GetPictureLoc.Roll = CDbl(JtString(7))

        Catch ex As Exception
            GetPictureLoc.ObjStt = -1
        End Try
    End Function
    ''' <summary>
    ''' Sends movepicture for the camera. Yes on the error box resends, and No leaves the result at
    ''' 0. Only an exception gives -1; with no connection it returns 0 without a move.
    ''' </summary>
    Public Function MovePicture(ByVal Camera As Integer) As Integer
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim RobotLoc As New GplLoc

        MovePicture = 0
        Do
            If GPLCOMM.IsActive = False Then
                Exit Function
            End If

            Try
                Dim Loc As String
                Loc = CStr(Camera)
                PVsend.CmdOut = "movepicture"
                PVsend.argOut1 = Loc
                PVreply = PVcmdSend(PVsend)
                If PVreply.CmdReply < 0 Then
                    If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Continue Do

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Move Exception", MessageBoxButtons.OK)
                MovePicture = -1
            End Try
            Exit Do
        Loop
    End Function

    ''' <summary>
    ''' Sends moveloc with the target as robot|X|Y|Z|Yaw|Pitch|Roll|ZClearance, such as
    ''' '1|100|50|20|0|180|90|0'; the robot number sent comes from RobotLoc.Robot. Yes on the error
    ''' box resends, while No or an exception returns -1. With no connection it returns 0 without
    ''' moving.
    ''' </summary>
    Public Function MoveLoc(ByVal Robot As Integer, ByVal RobotLoc As GplLoc) As Integer
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Loc As New GplLoc
        Dim curLoc As GplLoc
        MoveLoc = 0

        Do
            If GPLCOMM.IsActive = False Then
                Exit Function
            End If

            Try

                curLoc = GetRobotLoc(Robot)


                Dim TempStr As String
                TempStr = CStr(RobotLoc.Robot) & "|"
                TempStr += CStr(RobotLoc.X) & "|"
                TempStr += CStr(RobotLoc.Y) & "|"
                TempStr += CStr(RobotLoc.Z) & "|"
                TempStr += CStr(RobotLoc.Yaw) & "|"
                TempStr += CStr(RobotLoc.Pitch) & "|"
                TempStr += CStr(RobotLoc.Roll) & "|"
                TempStr += CStr(RobotLoc.ZClearance)

                PVsend.CmdOut = "moveloc"
                PVsend.argOut1 = TempStr
                PVreply = PVcmdSend(PVsend)
                If PVreply.CmdReply < 0 Then
                    If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Continue Do

                    End If
                    MoveLoc = -1

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Move Exception", MessageBoxButtons.OK)
                MoveLoc = -1
            End Try
            Exit Do
        Loop
    End Function
    ''' <summary>
    ''' Switches an output by address: positive to set and negated to clear, such as 7 or -7. Yes on
    ''' an error resends and No gives -1. WaitTime is divided by 1000 for WaitFor, so 500 passes
    ''' 0.5; the wait also runs after a declined error.
    ''' </summary>
    Public Function Signal(ByVal Address As Integer, ByVal Active As Boolean, ByVal WaitTime As Integer) As Integer
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Loc As New GplLoc
        Signal = 0

        Do

            If GPLCOMM.IsActive = False Then
                Exit Function
            End If


            Try
                PVsend.CmdOut = "signal"
                If Active Then
                    PVsend.argOut1 = CStr(Address)
                Else
                    PVsend.argOut1 = CStr(-1 * Address)
                End If
                PVreply = PVcmdSend(PVsend)
                If PVreply.CmdReply < 0 Then
                    If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Continue Do
                    Else
                        Signal = -1

                    End If

                End If
                WaitFor(WaitTime / 1000)


            Catch ex As Exception
                MessageBox.Show(ex.Message, "Move Exception", MessageBoxButtons.OK)
                Signal = -1
            End Try
            Exit Do
        Loop
    End Function


    ''' <summary>
    ''' Uses the same location string and retry rules as MoveLoc, but sends moveappro and does not
    ''' read the current location first.
    ''' </summary>
    Public Function DepartLoc(ByVal Robot As Integer, ByVal RobotLoc As GplLoc) As Integer
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Loc As New GplLoc
        DepartLoc = 0

        Do
            If GPLCOMM.IsActive = False Then
                Exit Function
            End If

            Try
                Dim TempStr As String
                TempStr = CStr(RobotLoc.Robot) & "|"
                TempStr += CStr(RobotLoc.X) & "|"
                TempStr += CStr(RobotLoc.Y) & "|"
                TempStr += CStr(RobotLoc.Z) & "|"
                TempStr += CStr(RobotLoc.Yaw) & "|"
                TempStr += CStr(RobotLoc.Pitch) & "|"
                TempStr += CStr(RobotLoc.Roll) & "|"
                TempStr += CStr(RobotLoc.ZClearance)

                PVsend.CmdOut = "moveappro"
                PVsend.argOut1 = TempStr
                PVreply = PVcmdSend(PVsend)
                If PVreply.CmdReply < 0 Then
                    If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Continue Do

                    End If
                    DepartLoc = -1

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Move Exception", MessageBoxButtons.OK)
                DepartLoc = -1
            End Try
            Exit Do
        Loop

    End Function

    ''' <summary>
    ''' Sends retract with the argument '1'. Yes on the error box resends, and exceptions are only
    ''' shown.
    ''' </summary>
    Public Function Retract(ByVal Robot As Integer) As Integer
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Loc As New GplLoc

        Do
            If GPLCOMM.IsActive = False Then
                Exit Function
            End If

            Try
                Dim Temp As String
                Temp = "1"

                PVsend.CmdOut = "retract"
                PVsend.argOut1 = Temp
                PVreply = PVcmdSend(PVsend)
                If PVreply.CmdReply < 0 Then
                    If MessageBox.Show(CStr(PVreply.CmdReply) & ", " & PVreply.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Continue Do

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Move Exception", MessageBoxButtons.OK)
            End Try
            Exit Do
        Loop

    End Function

    ''' <summary>
    ''' Does the same as FreeJoints, triggered by btnFree2.
    ''' </summary>
    Private Sub btnFree1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFree2.Click
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse
        Dim Joint As String = ""

        If localCalObject.vsAutoFreeRobot = False Then
            Exit Sub
        End If
        If GPLCOMM.IsActive = False Then
            Exit Sub
        End If
        If localCalObject.vsAutoFreeJt1 = True Then Joint += "1|"
        If localCalObject.vsAutoFreeJt2 = True Then Joint += "2|"
        If localCalObject.vsAutoFreeJt3 = True Then Joint += "3|"
        If localCalObject.vsAutoFreeJt4 = True Then Joint += "4|"
        If localCalObject.vsAutoFreeJt5 = True Then Joint += "5|"
        If localCalObject.vsAutoFreeJt6 = True Then Joint += "6|"
        Joint = Joint.TrimEnd("|"c)

        PVsend.CmdOut = "free"
        PVsend.argOut1 = Joint
        PVreply = PVcmdSend(PVsend)
    End Sub


    ''' <summary>
    ''' Sends comp with an empty argument, under the same auto-free and connection checks as the
    ''' free buttons.
    ''' </summary>
    Private Sub btnLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLock.Click
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse

        If localCalObject.vsAutoFreeRobot = False Then
            Exit Sub
        End If
        If GPLCOMM.IsActive = False Then
            Exit Sub
        End If


        PVsend.CmdOut = "comp"
        PVsend.argOut1 = ""
        PVreply = PVcmdSend(PVsend)
    End Sub

    ''' <summary>
    ''' Turns the tool extend output on with its positive address; btnOffTool_Click sends the
    ''' negated address.
    ''' </summary>
    Private Sub btnOnTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse

        PVsend.CmdOut = "signal"
        PVsend.argOut1 = CStr(localCalObject.vsToolExtendAddr)
        PVreply = PVcmdSend(PVsend)
        updateRobotSetupPage()
    End Sub

    Private Sub btnOffTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PVsend As New PvCommand
        Dim PVreply As New PvResponse

        PVsend.CmdOut = "signal"
        PVsend.argOut1 = CStr(-1 * localCalObject.vsToolExtendAddr)
        PVreply = PVcmdSend(PVsend)
        updateRobotSetupPage()
    End Sub

    Private Sub UpdateDefaultFields()


    End Sub

    ''' <summary>
    ''' The dark-grid flag feeds the dark-squares setting of the grid calibration; changes are
    ''' ignored while noUpdate is set.
    ''' </summary>
    Private Sub chkDarkSquares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDarkSquares.CheckedChanged
        If noUpdate Then Exit Sub

        localCalObject.vsIsGridDark = chkDarkSquares.Checked


    End Sub

    ''' <summary>
    ''' Computes the robot calibration and asks where to save it only when the compute succeeds;
    ''' listeners are told either way.
    ''' </summary>
    Private Sub btnComputeRobCal_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComputeRobCal.Click
        Dim err As Integer = ComputeCalibration()
        'if an error did not occur, then save the file and update all the tools using this camera.
        If err = 0 Then
            FileSave()
        End If
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' Guarded by a null check rather than noUpdate, since it can fire during InitializeComponent
    ''' before any calibration object is bound.
    ''' </summary>
    Private Sub chkTargetDark_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTargetDark.CheckedChanged
        If localCalObject Is Nothing Then
            Exit Sub
        End If

        localCalObject.vsIsDarkTarget = chkTargetDark.Checked
    End Sub

    ''' <summary>
    ''' Jumps straight to the controller-connect page, bypassing the Next checks for the pages in
    ''' between.
    ''' </summary>
    Private Sub btnSkipToRobot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkipToRobot.Click
        Wizard1.SelectedPage = pgConnect
    End Sub


End Class
