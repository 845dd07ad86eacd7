' Runs a step-by-step wizard that calibrates a camera and relates it to a robot. The index
' rcCurrentStep selects entries in the rc step tables, which UpdateSteps reads to set the prompt,
' the point fields and the buttons. The host passes in a Vs.RobotCalibration through vsSetForm.
' The tool boxes, trackbar and dark-object box edit that object, and every change is reported
' through vsToolChanged. btnLocate does different work at each step: it configures the target,
' calibrates on the square grid, reads the robot pose over GPLCOMM, or finds the largest blob.
' SetCalPoints stores each point, and at step 11 ComputeCalibration builds the per-camera
' transform before FileSave writes the .dat and .tmx files. Closing the form only hides it and
' raises isClosing.
Option Strict Off
Option Explicit On
Imports ObmeRel
Imports System.ComponentModel
Public Class dlgRobotCalibration
    ''' <summary>
    ''' Set by vsSetForm. The constructor already reaches DisplayCalPoints through initForm before
    ''' that call, which is why DisplayCalPoints and SetCalPoints return early while this is
    ''' Nothing.
    ''' </summary>
    Private localCalObject As Vs.RobotCalibration
    ''' <summary>
    ''' Four rows, one per calibration point, holding X and Y in screen (PC) coordinates.
    ''' SetCalPoints fills them through VisionToPC whenever a vision location is stored.
    ''' </summary>
    Private PcCoordinates(3, 1) As Single
    ''' <summary>
    ''' Raised only while vsSetForm assigns chkDarkObject.Checked, so chkInvert_CheckedChanged does
    ''' not treat that assignment as a user edit and rerun UpdateTool.
    ''' </summary>
    Private SkipEvent As Boolean = False
    ''' <summary>
    ''' Copied from rcDynamicThresh by UpdateSteps. TimerThreshold_Tick reads it to choose between
    ''' showing a thresholded frame and restoring the raw frame and stopping itself.
    ''' </summary>
    Private isThreshEnable As Boolean = False
    ''' <summary>
    ''' Holds the target geometry passed to TargetCalibration: square pixel area, size, pitch and
    ''' filter fraction. It is replaced only when the step 1 configuration dialog returns OK.
    ''' </summary>
    Private robTarget As New Vs.CalTarget
    ''' <summary>
    ''' Jog dialog shown by initForm, kept so that repeated resets reuse it.
    ''' </summary>
    Private dlgJog1 As dlgJog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' InitializeComponent must run first because the following calls touch controls.
        ' rcInitSteps runs before initForm because UpdateSteps indexes the rc step tables at step
        ' 0.
        rcInitSteps()
        initForm()

    End Sub

    ''' <summary>
    ''' Returns the wizard to step 0. This goes through initForm, which shows the jog dialog
    ''' again.
    ''' </summary>
    Public Sub vsResetSteps()
        initForm()
    End Sub

    ''' <summary>
    ''' tbMain_ButtonClick parses each toolbar button's Tag by member name into this enum, so
    ''' renaming a member detaches the button whose Tag holds the old name.
    ''' </summary>
    Private Enum AppAction As Integer
        FileLiveVideo
        FileAcquire
        FileResetCal
        FileLoad
        FileSave
    End Enum

#Region " Public Events for Host Application"
    ''' <summary>
    ''' Raised after the tool rectangle, the threshold or the displayed frame changes, so the host
    ''' can redraw.
    ''' </summary>
    Public Event vsToolChanged()
    Public Event isClosing()
#End Region

#Region " Public Interface Methods for Host Application "
    ''' <summary>
    ''' Pushes the object's geometry, threshold and dark flag into the controls, and keeps the
    ''' reference so that later edits write straight into this object. Assigning TrackBar1.Value
    ''' throws when the threshold is outside the trackbar range, and it raises ValueChanged, not
    ''' Scroll, so no new frame is grabbed.
    ''' </summary>
    Public Sub vsSetForm(ByRef CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        txtCenterX.Text = CalObject.xPos.ToString
        txtCenterY.Text = CalObject.yPos.ToString
        txtWidth.Text = CalObject.width.ToString
        txtHeight.Text = CalObject.height.ToString
        txtLevel.Text = CalObject.Threshold.ToString
        TrackBar1.Value = CalObject.Threshold
        ' The flag surrounds the Checked assignment only, so the CheckedChanged it raises returns
        ' at once.
        SkipEvent = True
        chkDarkObject.Checked = CalObject.DarkSquares
        SkipEvent = False
    End Sub

#End Region

#Region " Form Event Code"
    Private Sub dlgCalibration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub dlgCalibration_Closing(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling keeps the form and its wizard state alive. The close becomes the same
        ' hide-and-notify path as the Close button, so the host can show the form again.
        e.Cancel = True
        btnClose_Click(New Object(), New EventArgs())

    End Sub
#End Region

    ''' <summary>
    ''' Takes the tool rectangle in vision values and converts it with RectangleVis2PC. It then
    ''' rebuilds it in center form, because TargetCalibrate takes a vbVsToolRect. It returns True
    ''' when SquaresCalibrate returns 0, after writing the fit statistics to txtErrors. Otherwise it
    ''' shows the library error text and a message box and returns False.
    ''' </summary>
    Private Function TargetCalibration(ByVal toolRect As System.Drawing.Rectangle, _
                    ByVal Thresh As Integer, _
                    ByVal vsCami As CamImage) As Boolean

        Dim oTargetCalibrate As New TargetCalibrate(vsCami.oCamImage)
        Dim toolPCrect As System.Drawing.Rectangle
        Dim toolPARectTemp As vbVsToolRect
        Dim Vx, Vy, Vw, Vh As Double

        toolPARectTemp = New vbVsToolRect
        With toolRect
            Vx = .X
            Vy = .Y
            Vw = .Width
            Vh = .Height
        End With
        toolPCrect = New System.Drawing.Rectangle
        toolPCrect = RectangleVis2PC(Vx, Vy, Vw, Vh)
        ReDim toolPARectTemp.dCenter(1)
        ' "/" is floating-point division, so the center keeps halves. For example, a PC rect at X
        ' 100, Y 50, width 41, height 20 gives a center of (120.5, 60).
        toolPARectTemp.dCenter(0) = toolPCrect.X + toolPCrect.Width / 2
        toolPARectTemp.dCenter(1) = toolPCrect.Y + toolPCrect.Height / 2
        toolPARectTemp.dWidth = toolPCrect.Width
        toolPARectTemp.dHeight = toolPCrect.Height

        oTargetCalibrate.iThreshold = Thresh
        ' In VB, CInt(True) is -1 and CInt(False) is 0, so the flag reaches the library as -1 or
        ' 0.
        oTargetCalibrate.yDarkSquares = CInt(chkDarkObject.Checked)
        oTargetCalibrate.iMinBlobArea = robTarget.SquarePixelArea
        oTargetCalibrate.tToolRect = toolPARectTemp
        oTargetCalibrate.dSquareSize = robTarget.SquareSize
        oTargetCalibrate.dSquareSpacing = robTarget.SquarePitch
        oTargetCalibrate.dFilterDistFraction = robTarget.FilterDistFraction
        oTargetCalibrate.yDrawGraphics = True

        ' Only a return of 0 counts as success; any other value takes the failure path below.
        If oTargetCalibrate.SquaresCalibrate() = 0 Then
            txtErrors.Clear()
            txtErrors.AppendText("RMS = " & CStr(oTargetCalibrate.RMS) & vbCrLf)
            txtErrors.AppendText("MaxError = " & CStr(oTargetCalibrate.MaxError) & vbCrLf)
            txtErrors.AppendText("Number Corners Found = " & CStr(oTargetCalibrate.NumCornersFound) & vbCrLf)
            txtErrors.AppendText("Number Corners Used = " & CStr(oTargetCalibrate.NumCornersUsed) & vbCrLf)
            Return True
        End If
        txtErrors.Clear()
        txtErrors.AppendText("Calibration Failed" & vbCrLf)
        txtErrors.AppendText(oTargetCalibrate.ErrorString)
        Dim msg As String = ""
        msg &= "The area calibration portion has failed.  Please be sure" & vbCrLf
        msg &= "the calibration squares fall inside the calibration window (AOI)" & vbCrLf
        msg &= "and has a proper threshold." & vbCrLf & vbCrLf
        msg &= "After making the needed adjustments, try calibrating again."
        MessageBox.Show(msg, "Calibration Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False

    End Function

    ''' <summary>
    ''' Grabs a fresh frame and builds the AOI from the text boxes in center form, without PC
    ''' conversion. The first value that AutoThreshold finds becomes the level in the box, the
    ''' object and the trackbar. The binarized frame is shown until the message box is dismissed,
    ''' then a new raw frame replaces it. An Acquire failure is only logged, and an empty or
    ''' non-numeric box makes CDbl throw inside this handler.
    ''' </summary>
    Private Sub btnAutoThreshold_Click(ByVal sender As System.Object, _
             ByVal e As System.EventArgs) Handles btnAutoThreshold.Click
        Dim AutoThreshold As New CamImage.AutoThreshold
        Dim retVal As Integer
        Dim toolPARect As vbVsToolRect
        Dim Vx, Vy, Vw, Vh As Double

        toolPARect = New vbVsToolRect
        ReDim toolPARect.dCenter(1)
        retVal = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
        If retVal < 0 Then
            Console.WriteLine(vsCamI.ErrorString)
        End If
        Vx = CDbl(txtCenterX.Text)
        Vy = CDbl(txtCenterY.Text)
        Vw = CDbl(txtWidth.Text)
        Vh = CDbl(txtHeight.Text)
        toolPARect.dCenter(0) = Vx
        toolPARect.dCenter(1) = Vy
        toolPARect.dWidth = Vw
        toolPARect.dHeight = Vh
        AutoThreshold.oCamImage = VsGlobal.vsCamI.oCamImage
        AutoThreshold.tToolRect = toolPARect
        If AutoThreshold.DoIt >= 0 Then
            txtLevel.Text = AutoThreshold.iThresholds(0).ToString
            localCalObject.Threshold = AutoThreshold.iThresholds(0)
            ' Dark objects keep the band from 0 up to the level, light objects the band from the
            ' level to 255. With a level of 90 that is 0 to 90, or 90 to 255.
            If chkDarkObject.Checked Then
                ThresholdImage(0, AutoThreshold.iThresholds(0))
            Else
                ThresholdImage(AutoThreshold.iThresholds(0), 255)
            End If
            MessageBox.Show("Automatic Threshold value = " & CStr(localCalObject.Threshold), "Auto-Thresh", MessageBoxButtons.OK)
            TrackBar1.Value = localCalObject.Threshold
            ' Because ThresholdImage overwrote the camera image, a second grab is needed before
            ' redisplaying the live scene.
            retVal = VsGlobal.vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
            VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()

        End If
    End Sub
    ''' <summary>
    ''' Binarizes the camera image inside the AOI read from the text boxes, keeping the band
    ''' LowerThresh to UpperThresh, then displays it. The remaining numeric arguments are passed as
    ''' they stand.
    ''' </summary>
    Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)

        Dim thresh As ObmeRel.Threshold
        Dim toolPArect As vbVsToolRect
        Dim tmpStat As Integer
        Dim Vx, Vy, Vw, Vh As Double

        toolPArect = New vbVsToolRect
        ReDim toolPArect.dCenter(1)
        Vx = CDbl(txtCenterX.Text)
        Vy = CDbl(txtCenterY.Text)
        Vw = CDbl(txtWidth.Text)
        Vh = CDbl(txtHeight.Text)
        toolPArect.dCenter(0) = Vx
        toolPArect.dCenter(1) = Vy
        toolPArect.dWidth = Vw
        toolPArect.dHeight = Vh
        ' The source and destination are the same camera image, so the grabbed frame is replaced
        ' by its binarized form. This is why callers Acquire before thresholding and again to
        ' restore the raw view.
        thresh = New ObmeRel.Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, toolPArect, vsCamI.oCamImage, 7, 0)
        tmpStat = thresh.DoIt
        vsEnv.Display(vsCamI.oCamImage, 0, -1)

    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCenterX.KeyPress, txtCenterY.KeyPress, _
                txtHeight.KeyPress, txtWidth.KeyPress, txtLevel.KeyPress
        ' Enter (character 13) commits every tool box at once through UpdateTool.
        If e.KeyChar = Chr(13) Then
            UpdateTool()
        End If
    End Sub
    Private Sub UpdateTool()

        ' An empty or non-numeric box, or a level outside the trackbar's 0 to 255, is reported and
        ' vsToolChanged is not raised. The level is stored only once the trackbar took it.
        Try
            ' The geometry and dark flag are written before the level is parsed. With a level of
            ' "300", the position, size and flag are already stored when the trackbar throws,
            ' while Threshold keeps its old value.
            localCalObject.xPos = CDbl(txtCenterX.Text)
            localCalObject.yPos = CDbl(txtCenterY.Text)
            localCalObject.width = CDbl(txtWidth.Text)
            localCalObject.height = CDbl(txtHeight.Text)
            localCalObject.DarkSquares = chkDarkObject.Checked
            TrackBar1.Value = CInt(txtLevel.Text)
            localCalObject.Threshold = CInt(txtLevel.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update Tool Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' Stopping the timer first keeps ticks from grabbing and thresholding frames while the form is
    ''' hidden. The form is hidden, not disposed, so a later Show keeps its state.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        TimerThreshold.Enabled = False
        If GPLCOMM.IsActive Then GPLCOMM.DisConnect()
        Me.Hide()
        RaiseEvent isClosing()


    End Sub
    ''' <summary>
    ''' Lets the user pick a .dat file and loads it into the camera image. The calibration type is
    ''' set to CameraOnly, or to Area when the matching .tmx reports robot data. The translation
    ''' matrix is refreshed, and the tool is moved back to its earlier screen rectangle in the
    ''' vision coordinates of the new calibration.
    ''' </summary>
    Private Sub FileLoad()
        'Reads the calib file and breaks the components into separate objects
        Dim toolPCRect As System.Drawing.Rectangle
        Dim FullFileName, PathString, FileNameString, FileExtString As String
        Dim bRobot As Boolean
        Dim oCalLoadStore As ObmeRel.CalibLoadStore
        Dim Vx, Vy, W, H As Single
        Dim toolVIsRect As System.Drawing.Rectangle

        With OpenFileDialog1
            .Filter = "Calibration Files (*.dat)|*.dat|All Files (*.*)|*.*"
            If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then

                toolPCRect = New System.Drawing.Rectangle
                ' The geometry is read from the global vsCurrentTool, but the converted result is
                ' written into localCalObject below.
                With vsCurrentTool
                    Vx = .xPos
                    Vy = .yPos
                    W = .width
                    H = .height
                End With
                ' The screen rectangle is captured before the new calibration is applied, so it
                ' reflects the mapping that was in force when the user placed the AOI.
                toolPCRect = RectangleVis2PC(Vx, Vy, W, H)

                FullFileName = .FileName
                PathString = Nothing
                FileNameString = Nothing
                FileExtString = Nothing
                GetPathFileInfo(FullFileName, PathString, FileNameString, FileExtString)
                oCalLoadStore = New CalibLoadStore
                ' The type is cleared before loading, so a failed load never leaves the previous
                ' type in place. On failure VsResetCalibration also runs and nothing else changes.
                vsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsNone
                If oCalLoadStore.LoadCalib(VsGlobal.vsCamI.oCamImage, FullFileName) <> 0 Then
                    MessageBox.Show(oCalLoadStore.ErrorString(), "Calibration Load Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    VsGlobal.VsResetCalibration(VsGlobal.vsCamNum)
                    Exit Sub
                End If
                vsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsCameraOnly
                ' The robot file is looked for beside the .dat under the same base name with a
                ' .tmx extension. bRobot comes back True only when that file carried robot data,
                ' which is what upgrades the type to Area.
                vsRobTransI(VsGlobal.vsCamNum) = LoadRobotCalibration(PathString & FileNameString & ".tmx", False, bRobot)
                If bRobot Then vsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsArea
                vsRobotCalibI(VsGlobal.vsCamNum) = SetRobotTranslationMatrix(vsRobTransI(VsGlobal.vsCamNum))

                vsCurrentCalFile(VsGlobal.vsCamNum) = FullFileName

                'This needs to go last because it uses a diferrent image to compute the tool rectangle
                toolVIsRect = New System.Drawing.Rectangle
                toolVIsRect = RectanglePCtoVis(toolPCRect)
                localCalObject.xPos = toolVIsRect.X
                localCalObject.yPos = toolVIsRect.Y
                localCalObject.width = toolVIsRect.Width
                localCalObject.height = toolVIsRect.Height
                localCalObject.TargetClear()
                ' Writes the converted rectangle back into the boxes. TargetClear runs first, so
                ' targets shown for the old calibration are dropped.
                vsSetForm(localCalObject)
            End If
        End With


    End Sub
    ''' <summary>
    ''' Splits the chosen path on "\", keeps the part of the last element before its first ".", and
    ''' rejoins the folders with a trailing "\". For example, D:\cal\cam1.v2.dat gives FilePath
    ''' D:\cal\ and base cam1, so the files written are D:\cal\cam1.dat and D:\cal\cam1.tmx.
    ''' </summary>
    Private Sub FileSave()
        With SaveFileDialog1
            Dim FileNameString, PathString, FilePath, FullFilePathString() As String
            Dim i As Integer
            Dim tmpToCam As ToCam
            Dim oCalLoadStore As ObmeRel.CalibLoadStore

            .Filter = "Calibration Files (*.dat)|*.dat|All Documents (*.*)|*.*"
            .CheckPathExists = True
            If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
                PathString = .FileName
                FullFilePathString = PathString.Split("\")

                FilePath = ""
                FileNameString = FullFilePathString(FullFilePathString.Length - 1).Split(".")(0)
                For i = 0 To FullFilePathString.Length - 2
                    FilePath += FullFilePathString(i) & "\"
                Next


                oCalLoadStore = New ObmeRel.CalibLoadStore
                oCalLoadStore.SaveCalib(vsCamI.oCamImage, FilePath & FileNameString & ".dat")
                vsCurrentCalFile(vsCamNum) = FilePath & FileNameString & ".dat"
                ' The .tmx bundles this camera's robot translation with its calibration type.
                ' ComputeCalibration must therefore run first for a fresh robot calibration to be
                ' saved.
                tmpToCam = New VsGlobal.ToCam
                tmpToCam.RobTrans = vsRobTransI(vsCamNum)
                tmpToCam.CalType = vsCalType(vsCamNum)
                SaveRobotCalibration(tmpToCam, FilePath & FileNameString & ".tmx")
            End If
        End With

    End Sub

    ''' <summary>
    ''' Does the work of the current step. Step 1 configures the target. Step 2 calibrates on the
    ''' square grid. Steps 3, 5, 7 and 9 read the robot pose, and every other step finds a blob to
    ''' use as a vision point.
    ''' </summary>
    Private Sub btnLocate_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles btnLocate.Click
        Select Case rcCurrentStep
            Case 1
                Dim dlgTarget As New dlgCalTargetConfig
                dlgTarget.Owner = Me
                dlgTarget.vsSetFields(robTarget)
                ' robTarget changes only on OK. Cancelling leaves the earlier target settings in
                ' place.
                If dlgTarget.ShowDialog() = Windows.Forms.DialogResult.OK _
                     Then robTarget = dlgTarget.vsGetFields()

            Case 2
                Dim toolRect As System.Drawing.Rectangle
                Dim toolPRect As System.Drawing.Rectangle
                Dim foundCal As Boolean
                Dim Thresh As Integer
                Dim Vx, Vy, Vw, Vh As Single

                ' CInt throws on an empty or non-numeric level box, and this handler does not
                ' catch it.
                Thresh = CInt(txtLevel.Text)
                With localCalObject
                    Vx = .xPos
                    Vy = .yPos
                    Vw = .width
                    Vh = .height

                End With
                toolPRect = New System.Drawing.Rectangle
                ' The screen rectangle is taken before calibrating so it can be turned back into
                ' vision values under the new calibration if the calibration succeeds.
                toolPRect = RectangleVis2PC(Vx, Vy, Vw, Vh)
                toolRect = New System.Drawing.Rectangle
                ' Under Option Strict Off each Single is rounded to Integer with banker's
                ' rounding, so 120.5 becomes 120 and 121.5 becomes 122.
                toolRect.X = Vx
                toolRect.Y = Vy
                toolRect.Width = Vw
                toolRect.Height = Vh

                foundCal = TargetCalibration(toolRect, Thresh, VsGlobal.vsCamI)
                If foundCal Then
                    ' A successful grid calibration replaces any earlier robot type with
                    ' CameraOnly until ComputeCalibration sets Area again.
                    vsCalType(vsCamNum) = VsGlobal.VsCalTypes.VsCameraOnly
                    toolPRect = RectanglePCtoVis(toolPRect)
                    localCalObject.xPos = toolPRect.X
                    localCalObject.yPos = toolPRect.Y
                    localCalObject.width = toolPRect.Width
                    localCalObject.height = toolPRect.Height
                    vsSetForm(localCalObject)

                End If

            ' Odd steps record a robot pose for the step's point position. The Yes/No prompt
            ' guards against overwriting a pose that was already taught.
            Case 3, 5, 7, 9
                Dim s As String
                Dim VisPts(), tmpStr As String
                s = "This operation will record the current position of the robot and store the" & vbCrLf
                s &= "results in the selected calibration step." & vbCrLf & vbCrLf
                s &= "Are you sure you want to overwrite the current data ?"
                If MessageBox.Show(s, "Are You Sure?", MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    ' With no active link, the user may connect to the configured controller. A
                    ' failed connect is reported, and the IsActive check below then skips the
                    ' read.
                    If Not GPLCOMM.IsActive Then
                        s = "This operation requires an active connection to the robot controller." & vbCrLf
                        s &= "IP address: " & IpAddress & " is currently configured in the preferences for" & vbCrLf
                        s &= "this operation." & vbCrLf
                        s &= "Okay to attempt to connect to this controller?"
                        If MessageBox.Show(s, "Okay To Proceed?", MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question) = DialogResult.Yes _
                              Then
                            Try
                                GPLCOMM.Connect(IpAddress, "1402")
                                GPLCOMM.KeepAlive = True
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                            End Try
                        End If
                    End If



                    ' Checked again because the user may have declined, or the connect may have
                    ' failed.
                    If GPLCOMM.IsActive Then
                        Dim dataID As New TcpGplEdit.Communications.DataIDObj
                        dataID.objDataID = 3506
                        dataID.objDataUnit1 = 1
                        dataID.objDataUnit2 = 1
                        dataID.objArrayIdx = 0
                        GPLCOMM.DataIdGet(dataID)
                        ' A status code of 0 means the read succeeded. The value is a
                        ' comma-separated string whose first fields are X, Y and Z.
                        If dataID.objStatusCode = 0 Then
                            tmpStr = dataID.objDataValue
                            VisPts = tmpStr.Split(",")
                            ' A reply with too few fields throws here and is reported, and
                            ' nothing is stored for the step.
                            Try
                                txtX.Text = VisPts(0)
                                txtY.Text = VisPts(1)
                                ' Example: "250.1,-30.5,12.0" with chkUseZ off gives X 250.1, Y
                                ' -30.5 and Z "0". Z must still be non-empty for SetCalPoints to
                                ' store anything.
                                If chkUseZ.Checked Then
                                    txtZ.Text = VisPts(2)
                                Else
                                    txtZ.Text = "0"
                                End If
                                ' Passing True stores the fields as robot coordinates at
                                ' rcCurrentPosition for this step.
                                SetCalPoints(rcCurrentPosition(rcCurrentStep), True)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "Robot Position Error", MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                            End Try

                        End If
                    End If
                End If

            Case Else
                FindBlob()
        End Select



    End Sub
    ''' <summary>
    ''' Stops the threshold preview and live video so one fixed frame is analyzed. It runs
    ''' connectivity inside the tool's AOI at the object's level and keeps the largest blob. It then
    ''' marks the blob, records it on the global current tool, and stores its center as the vision
    ''' location for the step's point position.
    ''' </summary>
    Private Sub FindBlob()
        Dim Relation As Integer
        Dim oConnectivity As ObmeRel.Connectivity
        Dim toolArectTemp As vbVsToolRect
        Dim tmpTool As Vs.RobotCalibration
        Dim stepNum As Integer

        tmpTool = vsCurrentTool
        Relation = 1
        stepNum = rcCurrentPosition(rcCurrentStep)

        ' The preview timer is stopped before the image is grabbed, so a later tick cannot
        ' overwrite the frame with a thresholded copy.
        If TimerThreshold.Enabled Then
            isThreshEnable = False
            TimerThreshold.Enabled = False
            PreviewImage(True)
        End If
        SetLiveVideo(False)
        toolArectTemp = New vbVsToolRect
        ReDim toolArectTemp.dCenter(1)
        toolArectTemp.dCenter(0) = localCalObject.xPos
        toolArectTemp.dCenter(1) = localCalObject.yPos
        toolArectTemp.dWidth = localCalObject.width
        toolArectTemp.dHeight = localCalObject.height

        oConnectivity = New ObmeRel.Connectivity(vsCamI.oCamImage, toolArectTemp, 1, 1000, 5000, 10000) ' setup connectivity
        oConnectivity.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_NONE
        oConnectivity.yGrayscaleInput = -1
        oConnectivity.lBlackToWhite = 0
        ' Only one transition level is taken from the object. For example, a dark object at level
        ' 80 gives lWhiteToBlack 80 with lBlackToWhite left at 0.
        If chkDarkObject.Checked Then
            oConnectivity.lWhiteToBlack = localCalObject.Threshold
        Else
            oConnectivity.lBlackToWhite = localCalObject.Threshold
        End If

        'do connectivity, find largest blob
        If oConnectivity.DoIt() Then
            Console.WriteLine("Connectivity failed " & vbCrLf & oConnectivity.ErrorString)
        ElseIf oConnectivity.FindConnectivityBlob(ObmeRel.Connectivity.Relation.VS_CONNECTIVITY_FIRST) Then
            Console.WriteLine("No blobs found")
        Else
            Dim objectVertices(VsFrameWidth) As Byte
            Dim vertResult(3) As Double
            Dim BlobResult(2) As Integer
            Dim ObjectResult(20000) As Byte
            Dim llArea As Double
            Dim blobLabel As Integer
            Dim objectMoments(2) As Double
            Dim blobArea As Double
            llArea = 0
            blobLabel = 0


            'find largest blob  if there is one
            Do
                blobArea = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_AREA)
                If (blobArea) > llArea Then 'found a bigger area, keep it
                    llArea = blobArea
                    blobLabel = oConnectivity.GetConnectivityLongFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_LONG_LABEL)
                    vertResult(0) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_X)
                    vertResult(1) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_Y)
                    vertResult(2) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_MAX_LENGTH)
                End If
            Loop While (oConnectivity.FindConnectivityBlob(ObmeRel.Connectivity.Relation.VS_CONNECTIVITY_NEXT) = 0)

            ' The maximum length is passed as both width and height, so the marker is a circle
            ' with that diameter.
            DrawTarget(vertResult(0), vertResult(1), vertResult(2), vertResult(2))

            ' The old marker is removed using the values still in the boxes. Any exception is
            ' ignored, so a missing earlier marker does not stop the new one from being added.
            Try
                tmpTool.TargetRemoveDisplay(txtX.Text, txtY.Text)
            Catch
            End Try

            tmpTool.TargetAddDisplay(vertResult(0), vertResult(1), vertResult(2))

            txtX.Text = vertResult(0).ToString
            txtY.Text = vertResult(1).ToString
            ' This assigns "0" as the box text. The value matters because SetCalPoints refuses to
            ' store a point while any of the three boxes is empty.
            txtZ.Text = 0
            SetCalPoints(stepNum, False)

        End If
        ' Reached on all three branches, so the connectivity object is disposed whether or not a
        ' blob was found.
        oConnectivity.Dispose()
        'Clean up memory usage

    End Sub
    ''' <summary>
    ''' Clears earlier overlays by refreshing the panel, and redraws the tool in edit mode. It then
    ''' converts the vision rectangle to screen coordinates and draws a white outline with a
    ''' white-to-blue horizontal gradient fill. Drawing through CreateGraphics lasts only until the
    ''' panel next repaints.
    ''' </summary>
    Private Sub DrawTarget(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        Dim tmpG As System.Drawing.Graphics
        tmpG = vsWindow1.vsPanel.CreateGraphics
        vsWindow1.vsPanel.Refresh()
        localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False)
        Dim vertPCRect As System.Drawing.Rectangle
        vertPCRect = New System.Drawing.Rectangle
        vertPCRect = RectangleVis2PC(x, y, width, height)


        Using whitePen As New Pen(Color.White)
            tmpG.DrawEllipse(whitePen, vertPCRect)
        End Using

        Dim linGrBrush As New System.Drawing.Drawing2D.LinearGradientBrush( _
         vertPCRect, Color.White, Color.Blue, _
         System.Drawing.Drawing2D.LinearGradientMode.Horizontal)

        tmpG.FillEllipse(linGrBrush, vertPCRect)
        linGrBrush.Dispose()
        tmpG.Dispose()
    End Sub

    Private Sub btnTeach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Each scroll step grabs a new raw frame before thresholding, so the preview always binarizes
    ''' a live image rather than the previous binary one. The level is stored in the object
    ''' immediately.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        txtLevel.Text = CStr(TrackBar1.Value)
        localCalObject.Threshold = TrackBar1.Value

        Dim retVal As Integer
        retVal = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
        If retVal < 0 Then
            Console.WriteLine(vsCamI.ErrorString)

        End If
        If chkDarkObject.Checked Then
            ThresholdImage(0, TrackBar1.Value)
        Else
            ThresholdImage(TrackBar1.Value, 255)

        End If

    End Sub

    ''' <summary>
    ''' Releasing the slider replaces the binarized view with a raw frame and notifies the host.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp

        Dim retVal As Integer
        retVal = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
        vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
        RaiseEvent vsToolChanged()

    End Sub


    ''' <summary>
    ''' Together with MouseDown, this gives press-and-hold: holding the button shows the thresholded
    ''' frame, and releasing it restores the raw frame.
    ''' </summary>
    Private Sub btnPreview_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseUp
        PreviewImage(True)
    End Sub

    Private Sub btnPreview_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseDown
        PreviewImage(False)
    End Sub
    ''' <summary>
    ''' With reset True it grabs and displays a raw frame. With reset False it grabs a frame and
    ''' thresholds it with the object's level and dark flag. Either way the host is notified and
    ''' isLiveVideo is cleared, since a single frame is now shown.
    ''' </summary>
    Private Sub PreviewImage(ByVal reset As Boolean)
        Dim retVal As Integer
        If reset Then
            retVal = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
            vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()
        Else
            retVal = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
            If retVal < 0 Then
                Console.WriteLine(vsCamI.ErrorString)
            End If
            If chkDarkObject.Checked Then
                ThresholdImage(0, localCalObject.Threshold)
            Else
                ThresholdImage(localCalObject.Threshold, 255)
            End If
            RaiseEvent vsToolChanged()
        End If
        isLiveVideo = False

    End Sub

    Private Sub txtCal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtX.KeyPress, txtY.KeyPress

        If e.KeyChar = Chr(13) Then

            ' The case-insensitive label "vision:" marks a vision step. Any other label text
            ' stores the fields as robot coordinates.
            If rcLabelDesc(rcCurrentStep).ToLower = "vision:" Then
                SetCalPoints(rcCurrentPosition(rcCurrentStep), False)

            Else
                SetCalPoints(rcCurrentPosition(rcCurrentStep), True)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Shows the stored robot or vision values for a point position. Positions 1 to 5 read row
    ''' position minus 1, so position 3 reads row 2. Any other position, such as 0, blanks the three
    ''' boxes.
    ''' </summary>
    Private Sub DisplayCalPoints(ByVal position As Integer, ByVal forRobot As Boolean)


        ' Reached from UpdateSteps during construction, before the host has called vsSetForm.
        If localCalObject Is Nothing Then
            Exit Sub
        End If

        Select Case (position - 1)
            Case 0 To 4
                If forRobot Then
                    txtX.Text = localCalObject.RobotCoordinates(position - 1, 0).ToString
                    txtY.Text = localCalObject.RobotCoordinates(position - 1, 1).ToString
                    txtZ.Text = localCalObject.RobotCoordinates(position - 1, 2).ToString
                Else
                    txtX.Text = localCalObject.VisionLocations(position - 1, 0).ToString
                    txtY.Text = localCalObject.VisionLocations(position - 1, 1).ToString
                    txtZ.Text = "0"
                End If

            Case Else
                txtX.Text = ""
                txtY.Text = ""
                txtZ.Text = ""

        End Select

    End Sub
    ''' <summary>
    ''' Stores the fields as point position (1 to 4): robot coordinates when setRobot is True,
    ''' otherwise the vision location and its pixel location.
    ''' </summary>
    Private Sub SetCalPoints(ByVal position As Integer, ByVal setRobot As Boolean)
        If localCalObject Is Nothing Then Exit Sub
        ' Example: position 2 as a vision point with "312.5" and "188" fills row 1 of
        ' VisionLocations and row 1 of PcCoordinates from VisionToPC. A position outside 1 to 4,
        ' or any empty box, stores nothing and reports nothing.
        Dim i As Integer = position - 1
        Try
            If (i >= 0 And i <= 3) And (txtX.Text.Length > 0 And _
                txtY.Text.Length > 0 And txtZ.Text.Length > 0) Then
                If setRobot Then
                    ' A non-numeric Y or Z throws after the earlier axes were written, so a row
                    ' can be left partly updated before the error box appears.
                    localCalObject.RobotCoordinates(i, 0) = CDbl(txtX.Text)
                    localCalObject.RobotCoordinates(i, 1) = CDbl(txtY.Text)
                    localCalObject.RobotCoordinates(i, 2) = CDbl(txtZ.Text)
                Else
                    localCalObject.VisionLocations(i, 0) = CDbl(txtX.Text)
                    localCalObject.VisionLocations(i, 1) = CDbl(txtY.Text)
                    Dim pv As PointF = VisionToPC(localCalObject.VisionLocations(i, 0), _
                        localCalObject.VisionLocations(i, 1), 0, 0)
                    PcCoordinates(i, 0) = pv.X
                    PcCoordinates(i, 1) = pv.Y
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Data entry error for position " & position.ToString, "Entry error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the vision to robot transform of this camera from the four point pairs.
    ''' </summary>
    Private Sub ComputeCalibration()
        ' Copies all four point pairs as they stand, without checking that each was taught. The
        ' result is marked valid and stored for this camera before its matrix is built, and the
        ' type is set to Area. FileSave later reads these same arrays.
        Dim robTrans As New RobotTranslation
        Dim i, axis As Integer
        For i = 0 To 3
            For axis = 0 To 2
                robTrans.RobotCalLoc(i, axis) = localCalObject.RobotCoordinates(i, axis)
            Next
            robTrans.VisionCalLoc(i, 0) = localCalObject.VisionLocations(i, 0)
            robTrans.VisionCalLoc(i, 1) = localCalObject.VisionLocations(i, 1)
        Next
        robTrans.IsValid = True
        vsRobTransI(vsCamNum) = robTrans
        vsRobotCalibI(vsCamNum) = SetRobotTranslationMatrix(robTrans)
        vsCalType(vsCamNum) = VsGlobal.VsCalTypes.VsArea
    End Sub

    ''' <summary>
    ''' Turning live video off notifies the host so it can redraw the tool over the frozen frame.
    ''' Turning it on raises nothing.
    ''' </summary>
    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        LiveVideo(isLive)
        If Not isLive Then
            RaiseEvent vsToolChanged()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user check a finished calibration. Live video runs until the message box is
    ''' dismissed, then the frame is frozen and the largest blob in the AOI is found as in FindBlob.
    ''' Its center, with Z set to 0, is mapped through VisionToRobotTrans, and the robot X, Y and Z
    ''' are written to txtErrors. When no matrix exists for this camera, a notice is written there
    ''' instead.
    ''' </summary>
    Private Sub TestCurrent()
        SetLiveVideo(True)
        Dim s As String
        s = "Place the calibration target anywhere in the area of interest" & vbCrLf
        s &= "Click OK to take a picture."
        MessageBox.Show(s, "Live Video", MessageBoxButtons.OK, MessageBoxIcon.Information)
        SetLiveVideo(False)
        Dim oConnectivity As ObmeRel.Connectivity
        Dim toolArectTemp As vbVsToolRect

        toolArectTemp = New vbVsToolRect
        ReDim toolArectTemp.dCenter(1)
        toolArectTemp.dCenter(0) = localCalObject.xPos
        toolArectTemp.dCenter(1) = localCalObject.yPos
        toolArectTemp.dWidth = localCalObject.width
        toolArectTemp.dHeight = localCalObject.height

        oConnectivity = New ObmeRel.Connectivity(vsCamI.oCamImage, toolArectTemp, 1, 1000, 5000, 10000) ' setup connectivity
        oConnectivity.yGrayscaleInput = -1
        ' Both transition levels are set here: the one for the object's polarity gets the level
        ' and the other gets 0.
        If chkDarkObject.Checked Then
            oConnectivity.lWhiteToBlack = localCalObject.Threshold
            oConnectivity.lBlackToWhite = 0
        Else
            oConnectivity.lBlackToWhite = localCalObject.Threshold

            oConnectivity.lWhiteToBlack = 0

        End If
        oConnectivity.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_NONE
        'do connectivity, find largest blob
        If oConnectivity.DoIt() Then
            Console.WriteLine("Connectivity failed " & vbCrLf & oConnectivity.ErrorString)
        ElseIf oConnectivity.FindConnectivityBlob(ObmeRel.Connectivity.Relation.VS_CONNECTIVITY_FIRST) Then
            Console.WriteLine("No blobs found")
        Else
            Dim objectVertices(VsFrameWidth) As Byte
            Dim tmpG As System.Drawing.Graphics

            Dim vertResult(2) As Double
            Dim BlobResult(2) As Integer
            Dim ObjectResult(20000) As Byte
            Dim llArea As Double
            Dim blobLabel As Integer
            Dim objectMoments(2), tmpRobot(), tmpWorld() As Double
            Dim blobArea As Double
            llArea = 0
            blobLabel = 0

            tmpG = vsWindow1.vsPanel.CreateGraphics
            vsWindow1.vsPanel.Refresh()
            tmpG.Dispose()
            'find largest blob  if there is one
            Do
                blobArea = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_AREA)

                If (blobArea) > llArea Then 'found a bigger area, keep it
                    llArea = blobArea
                    blobLabel = oConnectivity.GetConnectivityLongFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_LONG_LABEL)
                    vertResult(0) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_X)
                    vertResult(1) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_Y)
                    vertResult(2) = oConnectivity.GetConnectivityDoubleFeature(ObmeRel.Connectivity.Feature.VS_CONNECTIVITY_DOUBLE_OBJECT_MAX_LENGTH)
                End If
            Loop While (oConnectivity.FindConnectivityBlob(ObmeRel.Connectivity.Relation.VS_CONNECTIVITY_NEXT) = 0)

            DrawTarget(vertResult(0), vertResult(1), vertResult(2), vertResult(2))
            txtErrors.Clear()
            ReDim tmpRobot(2)
            ReDim tmpWorld(2)
            tmpWorld(0) = vertResult(0)
            tmpWorld(1) = vertResult(1)
            tmpWorld(2) = 0
            ' vsRobotCalibI is filled only by FileLoad and ComputeCalibration, so before either
            ' has run for this camera the notice is shown.
            If vsRobotCalibI(vsCamNum) Is Nothing Then
                txtErrors.AppendText("Vision to Robot translation matrix not available.")
            Else
                vsRobotCalibI(VsGlobal.vsCamNum).TransPt(vsRobotCalibI(vsCamNum).VisionToRobotTrans, tmpWorld, tmpRobot)
                txtErrors.AppendText("World X = " & CStr(tmpRobot(0)) & vbCrLf)
                txtErrors.AppendText("World Y = " & CStr(tmpRobot(1)) & vbCrLf)
                txtErrors.AppendText("World Z = " & CStr(tmpRobot(2)))

            End If
        End If


        ' Runs on every branch, so the tool outline is redrawn even when no blob was found.
        localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False)
        oConnectivity.Dispose()
        'Clean up memory usage

    End Sub

    ''' <summary>
    ''' UpdateTool already raises vsToolChanged when it succeeds, so the host gets the event twice
    ''' after a good edit and once after a rejected one.
    ''' </summary>
    Private Sub chkInvert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDarkObject.CheckedChanged
        If SkipEvent Then Exit Sub
        UpdateTool()
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' txtLevel is not in this list, so the level box is committed only by Enter or by the
    ''' trackbar.
    ''' </summary>
    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCenterY.LostFocus, txtCenterX.LostFocus, txtHeight.LostFocus, txtWidth.LostFocus
        UpdateTool()
    End Sub

    ''' <summary>
    ''' txtZ is not handled here, so a Z edit is stored only on Enter or when X or Y loses focus.
    ''' </summary>
    Private Sub txtPos_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtX.LostFocus, txtY.LostFocus
        If rcLabelDesc(rcCurrentStep).ToLower = "vision:" Then
            SetCalPoints(rcCurrentPosition(rcCurrentStep), False)

        Else
            SetCalPoints(rcCurrentPosition(rcCurrentStep), True)
        End If

    End Sub
#Region " Toolbar Code "
    Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick

        Dim action As AppAction

        Try
            ' A Tag that is Nothing or does not match a member name throws. So does any action
            ' that fails, and each such error is shown in the same error box.
            action = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString), AppAction)
            ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

    Private Sub ExecuteAppAction(ByVal action As AppAction)

        Dim xstat As Integer
        Select Case action
            Case AppAction.FileAcquire
                ' The preview timer is stopped so that a tick cannot threshold the freshly
                ' acquired frame. The display is refreshed and tool graphics erased only when
                ' Acquire returns 0 or more.
                If TimerThreshold.Enabled = True Then TimerThreshold.Enabled = False
                vsCamI.Fill(128)
                SetCameraBinMode(vsCamNum)

                xstat = vsCamI.Acquire(CamImage.Wait.VS_WAIT_INFINITE)
                isLiveVideo = False
                If xstat < 0 Then
                    MessageBox.Show(vsCamI.ErrorString, "Acquire Failed", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    xstat = vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    If xstat < 0 Then
                        MessageBox.Show(vsEnv.ErrorString, "Display Failed", _
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)


                End If

            Case AppAction.FileLiveVideo
                If TimerThreshold.Enabled = True Then TimerThreshold.Enabled = False
                ' Toggles on the global isLiveVideo flag. Bin mode is set only when live video
                ' starts.
                If isLiveVideo Then
                    SetLiveVideo(False)
                Else
                    SetCameraBinMode(vsCamNum)
                    SetLiveVideo(True)
                End If

            Case AppAction.FileResetCal
                Dim s As String
                Dim Vx, Vy, Vw, Vh As Single
                Dim llSel As Integer

                ' On OK, the tool's screen rectangle is captured and the image calibration call is
                ' run with 0, which clears the type to None. The rectangle is then turned back
                ' into vision values so the AOI keeps its place on screen, and the targets of the
                ' current tool are cleared.
                s = "This operation will reset the current robot and camera calibration." & vbCrLf
                s &= "Do you want to continue?"

                ' Under Option Strict Off the DialogResult is stored as an Integer and compared
                ' with DialogResult.OK numerically.
                llSel = MessageBox.Show(s, "Reset Calibration?", MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Question)

                If llSel = DialogResult.OK Then
                    SetLiveVideo(False)
                    Dim toolPCRect As System.Drawing.Rectangle
                    toolPCRect = New System.Drawing.Rectangle
                    With localCalObject
                        Vx = .xPos
                        Vy = .yPos
                        Vw = .width
                        Vh = .height
                    End With
                    toolPCRect = RectangleVis2PC(Vx, Vy, Vw, Vh)
                    Dim CalMatrix As ObmeRel.Calibrate
                    CalMatrix = New ObmeRel.Calibrate(vsCamI.oCamImage, 0)
                    CalMatrix.DoIt()
                    vsCalType(vsCamNum) = VsGlobal.VsCalTypes.VsNone
                    Dim toolVIsRect As System.Drawing.Rectangle
                    toolVIsRect = New System.Drawing.Rectangle
                    toolVIsRect = RectanglePCtoVis(toolPCRect)
                    localCalObject.xPos = toolVIsRect.X
                    localCalObject.yPos = toolVIsRect.Y
                    localCalObject.width = toolVIsRect.Width
                    localCalObject.height = toolVIsRect.Height
                    vsSetForm(localCalObject)
                    Dim tmpTarget As Vs.RobotCalibration
                    ' The cast throws InvalidCastException if the global current tool is not a
                    ' RobotCalibration. The toolbar handler catches that and reports it.
                    tmpTarget = CType(VsGlobal.vsCurrentTool, Vs.RobotCalibration)
                    tmpTarget.TargetClear()

                    RaiseEvent vsToolChanged()

                End If
            Case AppAction.FileLoad
                FileLoad()
            Case AppAction.FileSave
                FileSave()
        End Select
    End Sub
#End Region

    Private Sub initForm()
        ' A modeless jog dialog, owned by this form, is created on the first init and reused after.
        If dlgJog1 Is Nothing OrElse dlgJog1.IsDisposed Then dlgJog1 = New dlgJog
        ' The interval is 5000 divided by the live frame rate, in milliseconds: 10 fps gives 500
        ' and 30 fps gives 166.67, rounded to 167. A frame rate of 0 gives Infinity, which CInt
        ' cannot convert, so it throws OverflowException.
        TimerThreshold.Interval = CInt(5000 / ModuleGlobal.vsLiveFrameRate)
        rcCurrentStep = 0
        UpdateSteps()
        dlgJog1.Owner = Me
        dlgJog1.Show()

    End Sub
    ''' <summary>
    ''' Disables every wizard control, then enables what the tables give for the current step. The
    ''' prompt gets a "Step:n" prefix above step 0. A non-empty field label enables X and Y, and Z
    ''' as well when chkUseZ is checked. Non-empty captions enable Previous and Next. The stored
    ''' point for the step is shown, and the threshold timer follows rcDynamicThresh.
    ''' </summary>
    Private Sub UpdateSteps()

        lblX.Enabled = False
        lblY.Enabled = False
        lblZ.Enabled = False
        txtX.Enabled = False
        txtY.Enabled = False
        txtZ.Enabled = False
        lblFields.Enabled = False
        lblInfo.Enabled = True
        lblInfo.Text = ""
        btnPrevious.Enabled = False
        btnNext.Enabled = False
        btnLocate.Enabled = False
        btnCancel.Enabled = True

        If rcCurrentStep > 0 Then
            lblInfo.Text = "Step:" & rcCurrentStep.ToString & vbCrLf
            lblInfo.Text &= rcStepDescription(rcCurrentStep)
        Else

            lblInfo.Text = rcStepDescription(rcCurrentStep)
        End If
        lblFields.Text = rcLabelDesc(rcCurrentStep)
        If rcLabelDesc(rcCurrentStep).Length > 0 Then
            lblFields.Enabled = True
            txtX.Enabled = True
            txtY.Enabled = True
            ' The boxes are cleared here and then refilled by DisplayCalPoints below, so values
            ' from the previous step never carry over.
            txtX.Clear()
            txtY.Clear()
            txtZ.Clear()
            lblX.Enabled = True
            lblY.Enabled = True
            If chkUseZ.Checked Then
                txtZ.Enabled = True
                lblZ.Enabled = True
            End If

        End If

        btnPrevious.Text = rcPrevButtonName(rcCurrentStep)
        If rcPrevButtonName(rcCurrentStep).Length > 0 Then btnPrevious.Enabled = True
        btnNext.Text = rcNextButtonName(rcCurrentStep)
        If rcNextButtonName(rcCurrentStep).Length > 0 Then btnNext.Enabled = True

        ' When the caption table is Nothing the Locate button gets a blank caption, but
        ' rcLocateButton still decides whether it is enabled.
        If rcLocateButtonName Is Nothing Then
            btnLocate.Text = ""
        Else
            btnLocate.Text = rcLocateButtonName(rcCurrentStep)
        End If

        btnLocate.Enabled = rcLocateButton(rcCurrentStep)

        ' The same case-insensitive "vision:" test used by the entry handlers decides whether
        ' vision or robot values are shown.
        If lblFields.Text.ToLower = "vision:" Then
            DisplayCalPoints(rcCurrentPosition(rcCurrentStep), False)

        Else
            DisplayCalPoints(rcCurrentPosition(rcCurrentStep), True)
        End If
        If rcDynamicThresh(rcCurrentStep) Then
            isThreshEnable = True
            TimerThreshold.Enabled = True
        Else
            isThreshEnable = False
            TimerThreshold.Enabled = False
        End If


    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim doIncrement As Boolean
        ' At step 11, PerformStep saves, resets to step 0 and returns False. The check below then
        ' sees 0, does not increment, and runs UpdateSteps again. At any other step below 11 a
        ' True result advances one step.
        doIncrement = PerformStep(rcCurrentStep, True)
        If (rcCurrentStep < 11) Then
            If doIncrement Then rcCurrentStep += 1
            UpdateSteps()
        End If
    End Sub
    ''' <summary>
    ''' isNext tells Next from Previous. Previous at step 0 runs the calibration test. Step 1
    ''' refreshes the raw frame in both directions. Next at step 11 computes, saves and restarts,
    ''' and returns False so the caller does not advance. Every other step returns True with no
    ''' action.
    ''' </summary>
    Private Function PerformStep(ByVal stepNum As Integer, ByVal isNext As Boolean) As Boolean

        Select Case stepNum


            Case 0 'Live Video
                If Not isNext Then TestCurrent()
                Return True
            Case 1  ' Select Calibration Image
                PreviewImage(True)
                Return True
            Case 11
                If isNext Then
                    ComputeCalibration()
                    ExecuteAppAction(AppAction.FileSave)
                    rcCurrentStep = 0
                    UpdateSteps()
                End If
                Return False

        End Select
        Return True
    End Function
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        ' The result is ignored. At step 0 the calibration test still runs, but the step does not
        ' change and UpdateSteps is not called.
        PerformStep(rcCurrentStep, False)
        If rcCurrentStep > 0 Then
            rcCurrentStep -= 1
            UpdateSteps()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Returns to the first step while keeping every stored point and the current calibration.
        rcCurrentStep = 0
        UpdateSteps()


    End Sub

    Private Sub TimerThreshold_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerThreshold.Tick
        ' While isThreshEnable is set, each tick shows a freshly thresholded frame. Otherwise it
        ' shows one raw frame and stops the timer, so the display is not left binarized.
        If isThreshEnable Then
            PreviewImage(False)
        Else
            PreviewImage(True)
            TimerThreshold.Enabled = False
        End If
    End Sub

    Private Sub btnConfigCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

    End Sub

    Private Sub chkUseZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseZ.CheckedChanged
        ' Only enables or disables the Z box. Its text is kept and still counts in the non-empty
        ' check in SetCalPoints.
        If chkUseZ.Checked Then
            txtZ.Enabled = True
            lblZ.Enabled = True
        Else
            txtZ.Enabled = False
            lblZ.Enabled = False
        End If
    End Sub

    Private Sub chkAvgZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAvgZ.CheckedChanged

    End Sub

    Private Sub txtZ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZ.KeyPress
        If e.KeyChar = Chr(13) Then

            ' Enter in Z uses the same label rule as X and Y to decide between a vision point and
            ' a robot point.
            If rcLabelDesc(rcCurrentStep).ToLower = "vision:" Then
                SetCalPoints(rcCurrentPosition(rcCurrentStep), False)

            Else
                SetCalPoints(rcCurrentPosition(rcCurrentStep), True)
            End If

        End If
    End Sub
End Class
