Option Strict On
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Vc = ObmeRel

''' <summary>
''' Summary description for dlgRobotCalibration2.
''' </summary>
Public Class dlgRobotCalibration2
    Inherits System.Windows.Forms.Form
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'RobotCalibration_Steps.
        RobotCalibrationSteps.rcInitSteps()

        ' UpdateSteps reads the step tables, so rcInitSteps must have run before this.
        Call initForm()

    End Sub

#Region " Global varibles "
    ''' <summary>
    ''' Toolbar button Tag strings are parsed by name into this enum. Each member name must match a
    ''' Tag exactly, so renaming one breaks its button. The numeric values are not used by the
    ''' parse.
    ''' </summary>
    Private Enum AppAction
        FileLiveVideo = 0 'Toggle live video
        FileAcquire = 1 'Take single picture
        FileResetCal = 2 'Reset vision to robot calibration.
        FileLoad = 3 ' Load Calibration
        FileSave = 4 ' Save Calibration
    End Enum
    Private WithEvents dlgSetup As New dlgRobotCalSetup()
    ''' <summary>
    ''' Set only by vsSetForm. Most handlers use it without a Nothing check, so vsSetForm has to be
    ''' called before the dialog is used.
    ''' </summary>
    Private localCalObject As Vs.RobotCalibration
    Private PcCoordinates(3, 1) As Single
    ''' <summary>
    ''' Set while vsSetForm changes chkDarkObject, so chkInvert_CheckedChanged does not write the
    ''' half-loaded form back through UpdateTool.
    ''' </summary>
    Private SkipEvent As Boolean = False

    'Threshold thread for thresh adjust and continous mode
    Private isThreshEnable As Boolean = False
    ''' <summary>
    ''' isThreshEnable selects the thresholded preview on each tick (True) or a final restore
    ''' (False). isThreshBusy guards the tick against re-entry.
    ''' </summary>
    Private isThreshBusy As Boolean = False


#End Region

    ' User defined events
    Public Event isClosing() 'Close the current parent forms port.
    ''' <summary>
    ''' Raised after the tool or the displayed image changes, so the owner can redraw.
    ''' </summary>
    Public Event vsToolChanged() ' Fires when the current tool is changed

    ''' <summary>
    ''' Target parameters for TargetCalibration. They are replaced only when the target dialog in
    ''' step 1 returns OK.
    ''' </summary>
    Private robTarget As New Vs.CalTarget
    Public Sub vsResetSteps()
        Call initForm()
    End Sub
    ''' <summary>
    ''' VsSetForm - Sets the form feilds for the given tool
    ''' </summary>
    Public Sub vsSetForm(ByRef CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        txtCenterX.Text = CalObject.xPos.ToString
        txtCenterY.Text = CalObject.yPos.ToString
        txtWidth.Text = CalObject.width.ToString
        txtHeight.Text = CalObject.height.ToString
        txtLevel.Text = CalObject.Threshold.ToString
        ' TrackBar1 runs from 0 to 255, and a threshold outside that range throws here. Setting
        ' Value in code does not raise Scroll, so the image is not re-thresholded.
        TrackBar1.Value = CalObject.Threshold 'Set thresh trackbar value.
        SkipEvent = True
        chkDarkObject.Checked = CalObject.DarkSquares
        SkipEvent = False
    End Sub

    ''' <summary>
    ''' dlgCalibrate_Closing - Called when closing the form
    ''' </summary>
    Private Sub dlgCalibration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        TimerThreshold.Enabled = False
        '--- Should we modify calTarget parameters or call Dialog
        e.Cancel = True
        ' Cancelling keeps the form alive; the close box only hides it through btnClose_Click. Its
        ' fields stay readable and it can be shown again.
        btnClose_Click(New Object, New EventArgs)
    End Sub

  ''' <summary>
  ''' TargetCalibration - Calibrates the camera from the target squares inside the tool rectangle.
  ''' </summary>
  Private Function TargetCalibration(ByVal toolRect As Rectangle, ByVal Thresh As Integer, ByVal vsCami As Vc.CamImage) As Boolean
    'First, copy the AOI from the main display
    Dim Tcal As New Vc.TargetCalibrate(vsCami.oCamImage)
        Dim tool As New Vc.vbVsToolRect
        ' Change top-left corner to center of rectangle
        Dim xcenter, ycenter, width, height As Double
        xcenter = CType(toolRect.X, Double)
        ycenter = CType(toolRect.Y, Double)
        width = CType(toolRect.Width, Double)
        height = CType(toolRect.Height, Double)
        Dim rect As New System.Drawing.Rectangle

        rect = VsGlobal.RectangleVis2PC(xcenter, ycenter, width, height)
        ReDim tool.dCenter(1)
        ' RectangleVis2PC returns a top-left rectangle, so the centre is rebuilt from it. Integer
        ' / gives a Double: X 100, Width 41 gives 120.5.
        tool.dCenter(0) = rect.X + rect.Width / 2
        tool.dCenter(1) = rect.Y + rect.Height / 2
        tool.dWidth = rect.Width
        tool.dHeight = rect.Height
        '--- Now do the target calibration
        Tcal.iThreshold = Thresh
        Tcal.yDarkSquares = CInt(chkDarkObject.Checked) ' (D/B squares) booleon
        Tcal.iMinBlobArea = robTarget.SquarePixelArea
        Tcal.tToolRect = tool
        Tcal.dSquareSize = robTarget.SquareSize
        Tcal.dSquareSpacing = robTarget.SquarePitch
        Tcal.dFilterDistFraction = robTarget.FilterDistFraction

    Tcal.yDrawGraphics = -1

    ' A result of 0 means success. Any other value shows ErrorString and returns False, and the
    ' caller then leaves the cal type unchanged.
    If Tcal.SquaresCalibrate() = 0 Then
      txtErrors.Clear()
      txtErrors.AppendText("RMS = " & Tcal.RMS & vbNewLine)
      ' Report the MaxError and the number corners found.
      txtErrors.AppendText("MaxError = " & Tcal.MaxError & vbNewLine)
      txtErrors.AppendText("Number Corners Found = " & Tcal.NumCornersFound & vbNewLine)
      txtErrors.AppendText("Number Corners Used = " & Tcal.NumCornersUsed & vbNewLine)

            Return True
        Else
            txtErrors.Clear()
            txtErrors.AppendText("Calibration Failed" & vbNewLine)
            txtErrors.AppendText(Tcal.ErrorString())

            Dim Msg As String = ""
            Msg &= "The area calibration portion has failed.  Please be sure" & vbNewLine
            Msg &= "the calibration squares fall inside the calibration window (AOI)" & vbNewLine
            Msg &= "and has a proper threshold." & vbNewLine & vbNewLine
            Msg &= "After making the needed adjustments, try calibrating again."

            MessageBox.Show(Msg, "Calibration Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

    End Function

    ''' <summary>
    ''' btnAutoThreshold_Click - Calculates and sets the threshold of the current tool.
    ''' </summary>
    Private Sub btnAutoThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoThreshold.Click
        'Call auto thresh algorithm and set levels.
        Dim tool As New Vc.CamImage.AutoThreshold
        Dim stat As Integer
        Dim xcenter, ycenter, width, height As Double
        Dim ptool As New Vc.vbVsToolRect
        ReDim ptool.dCenter(1)
        'Determine if the camera has any error occured,
        stat = VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
        If stat < 0 Then
            Console.WriteLine(VsGlobal.vsCamI.ErrorString())
        End If
        ' CDbl throws on empty or non-numeric text, and nothing here catches it.
        xcenter = CDbl(txtCenterX.Text)
        ycenter = CDbl(txtCenterY.Text)
        width = CDbl(txtWidth.Text)
        height = CDbl(txtHeight.Text)
        ptool.dCenter(0) = xcenter
        ptool.dCenter(1) = ycenter
        ptool.dWidth = width
        ptool.dHeight = height
        tool.oCamImage = VsGlobal.vsCamI.oCamImage
        tool.tToolRect = ptool
        stat = tool.DoIt()
        If stat >= 0 Then
            txtLevel.Text = tool.iThresholds(0).ToString
            ' update cal table value.
            localCalObject.Threshold = tool.iThresholds(0)
            ' A dark target keeps 0 up to the threshold; a bright one keeps the threshold up to
            ' 255.
            If chkDarkObject.Checked = True Then
                ThresholdImage(0, tool.iThresholds(0))
            Else
                ThresholdImage(tool.iThresholds(0), 255)
            End If
            MessageBox.Show("Automatic Threshold value = " & localCalObject.Threshold, "Auto-Thresh", MessageBoxButtons.OK)
            TrackBar1.Value = localCalObject.Threshold 'Set thresh trackbar value.

            ' Acquiring again after the message box replaces the thresholded picture with a plain
            ' one.
            stat = VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
            stat = VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()
        End If
    End Sub

#Region " Image Manipulation "
    ''' <summary>
    ''' ThresholdImage - Thresholds the current image.
    ''' </summary>
    Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
    ' Create any needed resources.
    Dim tool As New Vc.vbVsToolRect
    Dim xcenter, ycenter, width, height As Double
    tool.dCenter = New Double(1) {}
    xcenter = CDbl(txtCenterX.Text)
    ycenter = CDbl(txtCenterY.Text)
    width = CDbl(txtWidth.Text)
    height = CDbl(txtHeight.Text)
    tool.dCenter(0) = xcenter
    tool.dCenter(1) = ycenter
    tool.dWidth = width
    tool.dHeight = height
    '--- Use the Cam Image Constructor
    Dim threshold1 As New Vc.Threshold(VsGlobal.vsCamI.oCamImage, _
    Vc.Threshold.Mode.Threshold, LowerThresh, _
    UpperThresh, tool, _
    VsGlobal.vsCamI.oCamImage, Vc.Threshold.Mode.Threshold, 0)
    ' Source and destination are the same oCamImage, so the thresholded pixels replace the
    ' acquired frame. Callers acquire again (PreviewImage(True), TrackBar1_MouseUp) to get a plain
    ' picture back.
    threshold1.DoIt()
    VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
  End Sub
#End Region

    ''' <summary>
    ''' txt_KeyPress - Watches for the enter key and then updates the registers.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLevel.KeyPress, txtHeight.KeyPress, txtWidth.KeyPress, txtCenterY.KeyPress, txtCenterX.KeyPress
        ' Chr(13) is Enter. txtLevel is committed only here; the LostFocus handler covers just the
        ' rectangle boxes.
        If CStr(e.KeyChar) = Chr(13) Then
            ' Enter was pressed
            ' updateRobotCalibration calibration object.
            UpdateTool()
        End If
    End Sub
    ''' <summary>
    ''' UpdateCalibration - Updates the current robot/Camera calibration from the form.
    ''' </summary>
    Private Sub UpdateTool()
        ' An empty or non-numeric box, or a level outside the trackbar's 0 to 255, is reported and
        ' vsToolChanged is not raised. The level is stored only once the trackbar took it.
        Try
            localCalObject.xPos = CType(txtCenterX.Text, Single)
            localCalObject.yPos = CType(txtCenterY.Text, Single)
            localCalObject.width = CType(txtWidth.Text, Single)
            localCalObject.height = CType(txtHeight.Text, Single)
            localCalObject.DarkSquares = chkDarkObject.Checked
            TrackBar1.Value = CInt(txtLevel.Text)
            localCalObject.Threshold = CInt(txtLevel.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update Tool Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        RaiseEvent vsToolChanged()
    End Sub

  '''<summary> Closes the current parent form's port, saves the device info
  ''' and hides the dialog box
  '''</summary>
  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    TimerThreshold.Enabled = False

    ' Close the server connection.
    If ModuleGlobal.GPLCOMM.IsActive = True Then
      ' The server is unloaded over the live connection before disconnecting.
      PvUnloadServer()
      ModuleGlobal.GPLCOMM.DisConnect()
    End If
    ' Hide the setup dialog box and leave it loaded so it's properties can be read
    Me.Hide()
    RaiseEvent isClosing()
  End Sub

#Region "Button Events"

  ''' <summary>
  ''' FileLoad - Gets the filename and loads it. Then sets the user interface stuff to loaded file.
  ''' </summary>
  Private Sub FileLoad()
    ' Open a file and load the values.
    OpenFileDialog1.Filter = "Calibration Files (*.dat)|*.dat|All Files (*.*)|*.*"
    If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
      Dim Rect As New Rectangle

            ' The tool rectangle is captured in PC coordinates before the calibration changes. It
            ' is converted back at 850 so the rectangle keeps its place on the image. btnLocate
            ' step 2 and Reset follow the same pattern.
            Rect = VsGlobal.RectangleVis2PC(VsGlobal.vsCurrentTool.xPos, VsGlobal.vsCurrentTool.yPos, VsGlobal.vsCurrentTool.width, VsGlobal.vsCurrentTool.height)
            Dim filenamePath As String = OpenFileDialog1.FileName
            Dim fName, fPath As String
            fName = ""
            fPath = ""
            Dim fNameExt As String = ""
            GetPathFileInfo(filenamePath, fPath, fName, fNameExt)
            Dim calLoadStore As New Vc.CalibLoadStore
            ' Lowering the status first means a LoadCalib exception leaves the camera marked
            ' VsNone rather than keeping the previous status.
            Dim tmpVsType As Boolean
            'Set cal type to none prior to loading file.
            VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsNone
            ' Attempt to load the given file. One that does not load is reported and the camera's
            ' calibration is reset.
            If calLoadStore.LoadCalib(VsGlobal.vsCamI.oCamImage, filenamePath) <> 0 Then
                MessageBox.Show(calLoadStore.ErrorString(), "Calibration Load Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                VsGlobal.VsResetCalibration(VsGlobal.vsCamNum)
                Exit Sub
            End If
            ' Update the global camera calibrtaion status.
            VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsCameraOnly
            ' Load the robot vision calibration
            VsGlobal.vsRobTransI(VsGlobal.vsCamNum) = VsGlobal.LoadRobotCalibration(fPath & fName & ".tmx", False, tmpVsType)
      ' tmpVsType is filled by LoadRobotCalibration; True raises the status to VsArea.
      If tmpVsType = True Then
        VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsArea
      End If
      ' Update the robot calibration data.
      VsGlobal.vsRobotCalibI(VsGlobal.vsCamNum) = VsGlobal.SetRobotTranslationMatrix(VsGlobal.vsRobTransI(VsGlobal.vsCamNum))
      ' Update the current calibration file name
      VsGlobal.vsCurrentCalFile(VsGlobal.vsCamNum) = filenamePath
      ' Update the form with the new calibration data.
      Dim Tmp As New Rectangle
      Tmp = VsGlobal.RectanglePCtoVis(Rect)
      localCalObject.xPos = Tmp.X
      localCalObject.yPos = Tmp.Y
      localCalObject.width = Tmp.Width
      localCalObject.height = Tmp.Height
      localCalObject.TargetClear()
      vsSetForm(localCalObject)
    End If
  End Sub
  ''' <summary>
  ''' FileSave - Gets the filename and saves it. Also saves the calibration to camImage
  ''' </summary>
  Private Sub FileSave()
    SaveFileDialog1.Filter = "Calibration Files (*.dat)|*.dat|All Documents (*.*)|*.*"
    SaveFileDialog1.CheckPathExists = True
    If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
      Dim filenamePath As String = SaveFileDialog1.FileName

      Dim fplit() As String
      ' Example: "C:\cal\cam1.dat" gives fPath "C:\cal\" and fName "cam1". A name with extra dots,
      ' such as "cam1.v2.dat", keeps only "cam1". The extension is always forced to .dat.
      fplit = filenamePath.Split("\"c, "/"c)
      Dim fNameExt() As String = fplit(fplit.Length - 1).Split("."c)
      Dim fPath As String = ""
      Dim fName As String = fNameExt(0)
      For i As Integer = 0 To fplit.Length - 2
        fPath = fPath & fplit(i) & "\"
      Next
            'Save the camera calibration. 
            Dim calLoadStore As New Vc.CalibLoadStore
            ' The camera calibration (.dat) and the robot transform (.tmx) share one base name,
            ' and FileLoad finds the .tmx only by that rule.
            calLoadStore.SaveCalib(VsGlobal.vsCamI.oCamImage, fPath & fName & ".dat")
            ' Save the current calibration file name.
            VsGlobal.vsCurrentCalFile(VsGlobal.vsCamNum) = fPath & fName & ".dat"

      'Save the robot calibration
            Dim tmpForm As VsGlobal.ToCam
      tmpForm = New VsGlobal.ToCam
            tmpForm.RobTrans = VsGlobal.vsRobTransI(VsGlobal.vsCamNum)
            ' Storing the cal type lets LoadRobotCalibration report an area calibration back
            ' through tmpVsType when the file is loaded.
            tmpForm.CalType = VsGlobal.VsCalType(VsGlobal.vsCamNum)
            VsGlobal.SaveRobotCalibration(tmpForm, fPath & fName & ".tmx")
        End If
    End Sub
#End Region
    ''' <summary>
    ''' btnLocate_Click - Checks the current step and takes the appropriate action.
    ''' </summary>
    Private Sub btnLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocate.Click
        Dim Cmd As New ModulePvCmdServer.PvCommand
        Dim Resp As New ModulePvCmdServer.PvResponse

        ' Called when pressing the locate button during setup.
        Select Case RobotCalibrationSteps.rcCurrentStep
            Case 1
                ' Preview Image
                ' Get target parameters.
                Dim TargetDialog As New dlgCalTargetConfig
                TargetDialog.Owner = Me
                TargetDialog.vsSetFields(robTarget)
                If TargetDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Update current target object.
                    robTarget = TargetDialog.vsGetFields
                End If
                If ModuleGlobal.GPLCOMM.IsActive = True Then
                    If RobotCalibrationSteps.rcCurrentStep < 10 And ModuleGlobal.vsAutoFreeRobot = True Then
                        Cmd.CmdOut = "free"
                        Resp = PvCmdSend(Cmd)
                    End If
                End If
            Case 2
                ' Take picture.
                ' find calibration squares from current picture.
                '--- First, copy the AOI from the main display
                Dim threshold As Integer = CInt(Me.txtLevel.Text)
                ' adjust the image parameters
                Dim toolRect As Rectangle
                Dim toolPc As Rectangle
                Dim xcenter, ycenter, width, height As Single
        xcenter = localCalObject.xPos
        ycenter = localCalObject.yPos
                width = localCalObject.width
                height = localCalObject.height
                'convert from visionGui to PC.
                toolPc = New Rectangle
                ' toolPc is taken before calibrating. TargetCalibration converts toolRect itself,
                ' so toolRect stays in vision units.
                toolPc = VsGlobal.RectangleVis2PC(xcenter, ycenter, width, height)

                toolRect = New Rectangle
                ' CInt rounds half to even: 12.5 gives 12 and 13.5 gives 14.
                toolRect.X = CInt(xcenter)
                toolRect.Y = CInt(ycenter)
                toolRect.Width = CInt(width)
                toolRect.Height = CInt(height)
                If Me.TargetCalibration(toolRect, threshold, VsGlobal.vsCamI) = False Then
                    Exit Select
                End If
                ' Reached only after a successful target calibration.
                VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsCameraOnly

                'Convert back to vision $@#%^
                toolPc = VsGlobal.RectanglePCtoVis(toolPc)

                ' Update the calibration object to reflect visionGui coordinates.
                localCalObject.xPos = toolPc.X
                localCalObject.yPos = toolPc.Y
                localCalObject.width = toolPc.Width
                localCalObject.height = toolPc.Height

                vsSetForm(localCalObject)
            Case 3, 5, 7, 9 ' camera points.
                Dim TmpStr As String
                TmpStr = "This operation will record the current position of the robot and store the" & vbNewLine
                TmpStr &= "results in the selected calibration step." & vbNewLine & vbNewLine
                TmpStr &= "Are you sure you want to overwrite the current data ?"
                If MessageBox.Show(TmpStr, "Are You Sure?", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Select
                End If
                ' make sure that the proper Game driver is loaded and active.
                If ModuleGlobal.GPLCOMM.IsActive = False Then
                    ' Need to connect
                    TmpStr = "This operation requires an active connection to the robot controller." & vbNewLine
                    TmpStr &= "IP address: " & ModuleGlobal.IpAddress & " is currently configured in the preferences for" & vbNewLine
                    TmpStr &= "this operation." & vbNewLine
                    TmpStr &= "Okay to attempt to connect to this controller?"
                    If MessageBox.Show(TmpStr, "Okay To Proceed?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Try
                            ' If the connection fails, IsActive stays False and the recording
                            ' block below is skipped.
                            ModuleGlobal.GPLCOMM.Connect(ModuleGlobal.IpAddress, CInt("1402"))
                ModuleGlobal.GPLCOMM.KeepAlive = True
            Catch ex As Exception
              MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                End If
                ' test current position.
                If ModuleGlobal.GPLCOMM.IsActive = True Then

                    Dim dataID As New TcpGplEdit.Communications.DataIDObj
                    dataID.objDataID = 3506
                    dataID.objDataUnit1 = 1
                    dataID.objDataUnit2 = 1
                    dataID.objArrayIdx = 0
                    ModuleGlobal.GPLCOMM.DataIdGet(dataID)
                    ' A nonzero status skips recording without any message.
                    If dataID.objStatusCode = 0 Then
                        Dim TmpRes() As String
                        Dim TmpDataTag() As Char = {","c}
                        ' The controller reply is comma separated: X, Y and then Z. With too few
                        ' fields, the index error is swallowed by the Catch below. The boxes are
                        ' then left partly filled and SetCalPoints is not called.
                        TmpRes = dataID.objDataValue.Split(TmpDataTag)
                        Try
                            txtX.Text = TmpRes(0)
                            txtY.Text = TmpRes(1)
                            If chkUseZ.Checked = True Then
                                txtZ.Text = TmpRes(2)
                            Else
                                txtZ.Text = "0"
                            End If
                            ' True stores the values as a robot point for the position mapped from
                            ' the current step.
                            SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), True)
                        Catch ex As Exception

                        End Try

                        'Move back to picture (may not be comp)
                        If vsAutoMoveRobot = True Then
                            ' Repeats the move until the reply is non-negative or the operator
                            ' declines a retry. OrElse shows the retry prompt only after a failed
                            ' reply. Answering No to the first prompt leaves without moving.
                            Do
                                TmpStr = "Okay to move back to picture?"
                                If MessageBox.Show(Me, TmpStr, "Move to Picture?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    Exit Do
                                End If
                                Cmd.CmdOut = "comp"
                                Resp = PvCmdSend(Cmd)
                                ' The status window is modeless and stays up only while the
                                ' blocking PvCmdSend runs.
                                Dim dlgRes As New dlgStatus
                                dlgRes.SetStatus = "Moving Robot" & vbNewLine & "Stand By ..."
                                dlgRes.Owner = Me
                dlgRes.Show()
                Cmd.CmdOut = "movepicture"
                                Cmd.argOut1 = CType(VsGlobal.vsCamNum, String)
                Resp = PvCmdSend(Cmd)
                                dlgRes.Close()
            Loop Until (Resp.CmdReply >= 0) OrElse MessageBox.Show(CType(Resp.CmdReply, String) & ", " & Resp.ReplyData1 & vbNewLine & "Retry Action?", "GPL Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No
                        End If

                    End If
                End If
            ' The remaining steps locate the target in the image and can then free the robot.
            Case Else
                ' step by step.
                FindBlob() ' ## Vision
                If ModuleGlobal.GPLCOMM.IsActive = True Then
                    If RobotCalibrationSteps.rcCurrentStep < 10 And ModuleGlobal.vsAutoFreeRobot = True Then
                        Cmd.CmdOut = "free"
                        Resp = PvCmdSend(Cmd)
                    End If
                End If
        End Select
    End Sub

  ''' <summary>
  ''' FindBlob - Finds the target square in the AOI and returns it's center.
  ''' </summary>
  Private Sub FindBlob()
    Try
      Dim Step1 As Integer
      Dim calTryObj As Vs.RobotCalibration
            ' Throws if the current tool is not a RobotCalibration. The outer Catch reports it.
            calTryObj = CType(VsGlobal.vsCurrentTool, Vs.RobotCalibration)
            Step1 = 1
            Step1 = CType(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), Integer)

            ' ThresholdImage writes its result back into the acquired image. A running preview is
            ' therefore stopped and a plain frame restored first, so connectivity never sees a
            ' thresholded picture.
            If TimerThreshold.Enabled = True Then
                isThreshEnable = False
                TimerThreshold.Enabled = False
                Call PreviewImage(True)
            End If
            ' Live video is stopped so the frame does not change during the analysis.
            Call SetLiveVideo(False)
            'Create resources
            Dim Tool2 As New Vc.vbVsToolRect ' Pre-inspection tool
            ReDim Tool2.dCenter(1)
            Tool2.dCenter(0) = localCalObject.xPos
            Tool2.dCenter(1) = localCalObject.yPos
            Tool2.dWidth = localCalObject.width
            Tool2.dHeight = localCalObject.height
            '--- Use the connectivity object
            Dim vsFindArea As New Vc.Connectivity( _
                VsGlobal.vsCamI.oCamImage, Tool2, 1, 1000, 5000, 10000)
            vsFindArea.eDisplayMode = CType(0, Vc.DisplayMode)
            vsFindArea.yGrayscaleInput = -1
            ' Only one transition carries the threshold, and Dark Target decides which one.
            vsFindArea.lBlackToWhite = 0
            If chkDarkObject.Checked = True Then
                vsFindArea.lWhiteToBlack = localCalObject.Threshold
            Else
                vsFindArea.lBlackToWhite = localCalObject.Threshold
            End If
            ' Failures are written to the console only, and the form fields stay as they were.
            If vsFindArea.DoIt <> 0 Then
                Console.WriteLine("Connectivity failed " & vbNewLine & vsFindArea.ErrorString())
            ElseIf vsFindArea.FindConnectivityBlob(CType(-1, Vc.Connectivity.Relation)) <> 0 Then
                '--- Find all of the connectivity blobs
                Console.WriteLine("No blobs found")
            Else
                Dim chain() As Byte = New Byte((VsGlobal.vsFrameWidth + 1) - 1) {}  ' VsFrameWidth
                Dim Area, tmpArea As Double
                Dim center(3) As Double
                Dim intPt(2) As Integer
                Dim chainCode() As Byte = New Byte(20000) {}  ' size of array?
                Dim SrcPt() As Double = New Double(2) {}
                tmpArea = 0
                Dim ContourSeq As Integer = 0
                ' loop through reading all of the blobs looking
                ' for the maximum sized connectivity blob.
                Do
                    Area = vsFindArea.GetConnectivityDoubleFeature(Vc.Connectivity.Feature.CBLOB_DIAGRECTWIDTH)
                    If Area > tmpArea Then
                        tmpArea = Area
                        ' Read the widest connectivity blobs parameters
                        ContourSeq = vsFindArea.GetConnectivityLongFeature(Vc.Connectivity.Feature.CBLOB_CONTOURS_SEQUENCE) 'CBLOB_CONTOURS_SEQUENCE = 351000
                        ' The three feature codes are read only for the widest blob found so far.
                        ' center(2) is later passed as both the width and the height of the drawn
                        ' target.
                        center(0) = vsFindArea.GetConnectivityDoubleFeature(CType(352020, Vc.Connectivity.Feature))
                        center(1) = vsFindArea.GetConnectivityDoubleFeature(CType(352021, Vc.Connectivity.Feature))
                        center(2) = vsFindArea.GetConnectivityDoubleFeature(CType(352028, Vc.Connectivity.Feature))
                    End If
                Loop While vsFindArea.FindConnectivityBlob(Vc.Connectivity.Relation.En_Next) = 0
                '--- Put a graphic on the current picture to delineate the found item
                DrawTarget(center(0), center(1), center(2), center(2))
                Try
                    ' Removes the display target at the coordinates still shown in txtX and txtY,
                    ' so it has to run before they are overwritten below. Empty or non-integer
                    ' text makes CInt throw, and that is ignored here.
                    calTryObj.TargetRemoveDisplay(CInt(txtX.Text), CInt(txtY.Text))
                Catch
                End Try
                calTryObj.TargetAddDisplay(CType(center(0), Single), CType(center(1), Single), CType(center(2), Single))
                'Set vision to robot target data, (in PC type coordinates).
                txtX.Text = center(0).ToString
                txtY.Text = center(1).ToString
                txtZ.Text = CType(0, String)
                ' update target object.
                SetCalPoints(Step1, False) ' this will update the target for the current camera image and store it.
            End If
            vsFindArea.Dispose()
        Catch ex As Exception
      MessageBox.Show(ex.Source, ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' DrawTarget - Graphically displays the found target on the picture.
  ''' </summary>
  Private Sub DrawTarget(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
    ' Create local resources
    Dim Gr As Graphics = vsWindow1.vsPanel.CreateGraphics()
    ' Refresh clears the previous cross, so the tool and cross are drawn after it. Graphics from
    ' CreateGraphics is lost on the next repaint.
    vsWindow1.vsPanel.Refresh()
    ' May want to center the cross hairs in the target
    localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False) 'Draw Target
    ' Create vision graphic
    Dim PtDraw As New VsDraw
    ' draw a cross on the picture at the target
    PtDraw.Cross(Gr, x, y, 0.0!, Color.Yellow)
  End Sub
    Private Sub btnTeach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

#Region "Threshold Events"
    ''' <summary>
    ''' TrackBar1_Scroll - Handles the scroll event from the Thresh trackbar
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' Each scroll acquires a new frame and thresholds it, so the preview follows the live
        ' scene.
        txtLevel.Text = CStr(TrackBar1.Value)
        localCalObject.Threshold = TrackBar1.Value
        Dim stat As Integer
        'Determine if the camera has any error occured,
        stat = VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
        If stat < 0 Then
            Console.WriteLine(VsGlobal.vsCamI.ErrorString())
        End If
        If chkDarkObject.Checked = True Then
            ThresholdImage(0, TrackBar1.Value)
        Else
            ThresholdImage(TrackBar1.Value, 255)
        End If

    End Sub
    ''' <summary>
    ''' TrackBar1_MouseUp - Handles the MouseUp event from the Thresh trackbar
    ''' </summary>
    Private Sub TrackBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        'Natural picture and Threshold change event.
        VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
        ' Restores the plain picture when the drag ends. Keyboard scrolling raises no MouseUp, so
        ' the thresholded image stays until the next acquire.
        VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
        RaiseEvent vsToolChanged()
    End Sub
    Private Sub btnPreview_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseUp
        PreviewImage(True)
    End Sub
    Private Sub btnPreview_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseDown
        ' Holding the button shows the thresholded image, but only when Auto Continous is checked.
        ' Releasing it restores the plain image.
        PreviewImage(False)
    End Sub
    Private Sub PreviewImage(ByVal reset As Boolean)
        If reset = True Then
            VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
            VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()
            Application.DoEvents()
        Else
            If chkContinous.Checked = True Then
                Dim stat As Integer
                'Determine if the camera has any error occured,
                stat = VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
                If stat < 0 Then
                    Console.WriteLine(VsGlobal.vsCamI.ErrorString())
                End If
                If chkDarkObject.Checked = True Then
                    ThresholdImage(0, localCalObject.Threshold)
                Else
                    ThresholdImage(localCalObject.Threshold, 255)
                End If
                RaiseEvent vsToolChanged()
                Application.DoEvents()
            End If
        End If
        ' Cleared on every call, even when nothing was acquired. The live video toggle next turns
        ' video on.
        ModuleGlobal.isLiveVideo = False
    End Sub
    Private Sub txtCal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtY.KeyPress, txtX.KeyPress
        If CStr(e.KeyChar) = Chr(13) Then
            ' Enter was pressed
            If RobotCalibrationSteps.rcLabelDesc(RobotCalibrationSteps.rcCurrentStep).ToLower = "vision:" Then
                SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), False)
            Else
                SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), True)
            End If

        End If
    End Sub
#End Region

#Region " Auto Calibration Routines "
    ''' <summary>
    ''' DisplaycalPoints - Displays the current calibration points for the given point number.
    ''' </summary>
    Private Sub DisplayCalPoints(ByVal position As Integer, ByVal forRobot As Boolean)
        If localCalObject Is Nothing Then Exit Sub
        Select Case position
            ' Positions 1 to 5 map to rows 0 to 4, so position 3 reads row 2. Any other position
            ' blanks the boxes.
            Case 1 To 5
        If forRobot = True Then
          txtX.Text = CType(localCalObject.Item(position - 1, 0), String)
          txtY.Text = CType(localCalObject.Item(position - 1, 1), String)
          txtZ.Text = CType(localCalObject.Item(position - 1, 2), String)
        Else
          txtX.Text = CType(localCalObject.VisionLocations(position - 1, 0), String)
          txtY.Text = CType(localCalObject.VisionLocations(position - 1, 1), String)
          txtZ.Text = "0"
        End If
            Case Else ' Default
                txtX.Text = ""
                txtY.Text = ""
                txtZ.Text = ""
        End Select
    End Sub
    ''' <summary>
    ''' SetCalPoints - Stores the fields as point position (1 to 4): robot coordinates when
    ''' setRobot is True, otherwise the vision location and its pixel location.
    ''' </summary>
    Private Sub SetCalPoints(ByVal position As Integer, ByVal setRobot As Boolean)
        If localCalObject Is Nothing Then Exit Sub
        Dim pt As PointF
        Try
            If position > 0 And position < 5 Then
                If txtX.Text.Length > 0 And txtY.Text.Length > 0 And txtZ.Text.Length > 0 Then
                    If setRobot = True Then
                        localCalObject.Item(position - 1, 0) = CDbl(txtX.Text)
                        localCalObject.Item(position - 1, 1) = CDbl(txtY.Text)
                        localCalObject.Item(position - 1, 2) = CDbl(txtZ.Text)
                    Else
                        localCalObject.VisionLocations(position - 1, 0) = CDbl(txtX.Text)
                        localCalObject.VisionLocations(position - 1, 1) = CDbl(txtY.Text)
                        pt = VsGlobal.VisionToPC(localCalObject.VisionLocations(position - 1, 0), localCalObject.VisionLocations(position - 1, 1), 0.0, 0.0)
                        PcCoordinates(position - 1, 0) = pt.X
                        PcCoordinates(position - 1, 1) = pt.Y
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Data entry error for position " & position.ToString, "Entry error", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' ComputeCalibration - Makes the vision to robot transform of this camera from the four
    ''' point pairs.
    ''' </summary>
    Private Sub ComputeCalibration()
        Dim robTrans As New VsGlobal.RobotTranslation
        For i As Integer = 0 To 3
            For axis As Integer = 0 To 2
                robTrans.RobotCalLoc(i, axis) = localCalObject.Item(i, axis)
            Next
            robTrans.VisionCalLoc(i, 0) = localCalObject.VisionLocations(i, 0)
            robTrans.VisionCalLoc(i, 1) = localCalObject.VisionLocations(i, 1)
        Next
        robTrans.IsValid = True
        VsGlobal.vsRobTransI(VsGlobal.vsCamNum) = robTrans
        VsGlobal.vsRobotCalibI(VsGlobal.vsCamNum) = VsGlobal.SetRobotTranslationMatrix(robTrans)
        VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsArea
    End Sub
    ''' <summary>
    ''' SetLiveVideo - Toggles live video and thresh updates
    ''' </summary>
    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        'Toggle live video
        VsGlobal.LiveVideo(isLive)
        ' Raised only when stopping, so the owner redraws the tool over the still frame.
        If isLive = False Then RaiseEvent vsToolChanged()
    End Sub
    ''' <summary>
    ''' TestCurrent - Calculates the location of the target and displays it.
    ''' </summary>
    Private Sub TestCurrent()
        'Take a test picture
        SetLiveVideo(True)
        Dim st As String = "Place the calibration target anywhere in the area of interest" & vbNewLine
        st &= "Click OK to take a picture."
        ' The message box is modal. Live video runs until OK, and the frame frozen then is the one
        ' analysed.
        MessageBox.Show(st, "Live Video", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        SetLiveVideo(False)

        ' locate the target and convert vision to world.

        ' Create local resources
        Dim Tool2 As New Vc.vbVsToolRect ' Pre-inspection tool
        ReDim Tool2.dCenter(1)
        Tool2.dCenter(0) = localCalObject.xPos
        Tool2.dCenter(1) = localCalObject.yPos
        Tool2.dWidth = localCalObject.width
        Tool2.dHeight = localCalObject.height
        ' Use the connectivity blog at vbVsToolRect
        Dim vsFindArea As New Vc.Connectivity( _
          VsGlobal.vsCamI.oCamImage, Tool2, 1, 1000, 5000, 10000)
        vsFindArea.yGrayscaleInput = -1
        If chkDarkObject.Checked = True Then
            vsFindArea.lWhiteToBlack = localCalObject.Threshold
            vsFindArea.lBlackToWhite = 0
        Else
            vsFindArea.lBlackToWhite = localCalObject.Threshold
            vsFindArea.lWhiteToBlack = 0
        End If
        vsFindArea.eDisplayMode = CType(0, Vc.DisplayMode) 'NONE | GRAPHIC
        If vsFindArea.DoIt <> 0 Then
            Console.WriteLine("Connectivity failed " & vbNewLine & vsFindArea.ErrorString())
        ElseIf vsFindArea.FindConnectivityBlob(CType(-1, Vc.Connectivity.Relation)) <> 0 Then
            ' Find the blob objects
            Console.WriteLine("No blobs found")
        Else
            Dim chain() As Byte = New Byte((VsGlobal.vsFrameWidth + 1) - 1) {}
            Dim Area, tmpArea As Double
            Dim center(2) As Double
            Dim intPt(2) As Integer
            Dim chainCode() As Byte = New Byte(20000) {}
            Dim SrcPt() As Double = New Double(2) {}
            tmpArea = 0
            Dim ContourSeq As Integer = 0
            Dim Gr As Graphics = vsWindow1.vsPanel.CreateGraphics()
            vsWindow1.vsPanel.Refresh()
            Do
                ' Use to determine this is the largest blob found.
                Area = vsFindArea.GetConnectivityDoubleFeature(Vc.Connectivity.Feature.CBLOB_DIAGRECTWIDTH)
                If Area > tmpArea Then
                    tmpArea = Area
                    ContourSeq = vsFindArea.GetConnectivityLongFeature(Vc.Connectivity.Feature.CBLOB_CONTOURS_SEQUENCE) 'CBLOB_CONTOURS_SEQUENCE = 351000
                    center(0) = vsFindArea.GetConnectivityDoubleFeature(CType(352020, Vc.Connectivity.Feature))
                    center(1) = vsFindArea.GetConnectivityDoubleFeature(CType(352021, Vc.Connectivity.Feature))
                    center(2) = vsFindArea.GetConnectivityDoubleFeature(CType(352028, Vc.Connectivity.Feature))
                End If
            Loop While vsFindArea.FindConnectivityBlob(Vc.Connectivity.Relation.En_Next) = 0
            ' Put a graphic on the current picture to delineate the found item
            DrawTarget(center(0), center(1), center(2), center(2))
            txtErrors.Clear()
            ' Convert from objects to world coordinates
            Dim translation(2) As Double
            Dim SrcPoint(2) As Double
            SrcPoint(0) = center(0)
            SrcPoint(1) = center(1)
            SrcPoint(2) = 0
            ' A translation exists only after a calibration was computed or loaded.
            If VsGlobal.vsRobotCalibI(VsGlobal.vsCamNum) Is Nothing Then
                txtErrors.AppendText("Vision to Robot translation matrix not available.")
            Else
                VsGlobal.vsRobotCalibI(VsGlobal.vsCamNum).TransPt(VsGlobal.vsRobotCalibI(VsGlobal.vsCamNum).VisionToRobotTrans, SrcPoint, translation)
                txtErrors.AppendText("World X = " & translation(0) & vbNewLine)
                txtErrors.AppendText("World Y = " & translation(1) & vbNewLine)
                txtErrors.AppendText("World Z = " & translation(2))
            End If
        End If
        ' May want to center the cross hairs in the target
        localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False) 'Draw Target
        vsFindArea.Dispose()
    End Sub

#End Region

    Private Sub chkInvert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDarkObject.CheckedChanged
        If SkipEvent = True Then Exit Sub
        UpdateTool()
        RaiseEvent vsToolChanged()
    End Sub

    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeight.LostFocus, txtWidth.LostFocus, txtCenterY.LostFocus, txtCenterX.LostFocus
        UpdateTool()
    End Sub

    Private Sub txtPos_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtY.LostFocus, txtX.LostFocus
        If RobotCalibrationSteps.rcLabelDesc(RobotCalibrationSteps.rcCurrentStep).ToLower = "vision:" Then
      SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), False)
    Else
      SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), True)
    End If
  End Sub

#Region " Toolbar Methods "
  ''' <summary>
  ''' tbMain_ButtonClick - Button handler for toolbar
  ''' </summary>
  Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
    Try
      ' The tag of the toolbar button corresponds to an AppAction enum member that is then executed.
      Dim ThisAction As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
      ExecuteAppAction(ThisAction)
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
  ''' <summary>
  ''' ExecuteAppAction - Takes an action and then executes the code for that action.
  ''' </summary>
  Private Sub ExecuteAppAction(ByVal action As AppAction)
    Select Case action
      ' The threshold timer is stopped so a tick cannot threshold the new picture.
      Case AppAction.FileAcquire
        'Display picture.
        If TimerThreshold.Enabled = True Then TimerThreshold.Enabled = False
        Dim stat As Integer
        stat = VsGlobal.vsCamI.Acquire(Vc.CamImage.Wait.Buffer)
        isLiveVideo = False
        If stat < 0 Then
          System.Windows.Forms.MessageBox.Show(VsGlobal.vsCamI.ErrorString(), "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
          stat = VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
          If stat < 0 Then
            System.Windows.Forms.MessageBox.Show(VsGlobal.vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
          End If
          ' Tool graphics are erased only after a successful acquire.
          VsGlobal.vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
        End If
      Case AppAction.FileLiveVideo
        If TimerThreshold.Enabled = True Then TimerThreshold.Enabled = False
        If isLiveVideo = True Then
          SetLiveVideo(False)
        Else
          SetLiveVideo(True)
        End If
      Case AppAction.FileResetCal
        Dim str As String = "This operation will reset the current robot and camera calibration." & vbNewLine
        str &= "Do you want to continue?"
        If CType(MessageBox.Show(str, "Reset Calibration?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question), DialogResult) = DialogResult.OK Then
          SetLiveVideo(False)

          ' adjust the image parameters
          Dim toolRect As Rectangle
          Dim toolPc As Rectangle
          Dim xcenter, ycenter, width, height As Single
          xcenter = localCalObject.xPos
          ycenter = localCalObject.yPos
          width = localCalObject.width
          height = localCalObject.height
          'convert from visionGui to PC.
          toolRect = New Rectangle
          toolRect = VsGlobal.RectangleVis2PC(xcenter, ycenter, width, height)

          Dim calObj As New Vc.Calibrate(VsGlobal.vsCamI.oCamImage, 0)
          calObj.DoIt()
          VsGlobal.VsCalType(VsGlobal.vsCamNum) = VsGlobal.VsCalTypes.VsNone


          'Convert back to vision $@#%^
          toolPc = New Rectangle
          toolPc = VsGlobal.RectanglePCtoVis(toolRect)

          ' Update the calibration object to reflect visionGui coordinates.
          localCalObject.xPos = toolPc.X
          localCalObject.yPos = toolPc.Y
          localCalObject.width = toolPc.Width
          localCalObject.height = toolPc.Height
          vsSetForm(localCalObject)
          Dim rcTarget As Vs.RobotCalibration
          rcTarget = CType(VsGlobal.vsCurrentTool, Vs.RobotCalibration)
          rcTarget.TargetClear()
          RaiseEvent vsToolChanged()
        End If
      Case AppAction.FileLoad
        FileLoad()
      Case AppAction.FileSave
        FileSave()
    End Select
  End Sub

#End Region

#Region " Main Methods "
  ''' <summary>
  ''' initForm - Initalizes Main form
  ''' </summary>
  Private Sub initForm()
        ' Initialize the threshold timer
        TimerThreshold.Interval = CInt(5000 / ModuleGlobal.vsLiveFrameRate)
    ' Step 0 starts the sequence. The interval set above fires once every five video frames: 30
    ' frames per second gives CInt(166.67) = 167 ms. A frame rate of 0 makes the division
    ' infinite, and CInt throws.
    RobotCalibrationSteps.rcCurrentStep = 0
    Call UpdateSteps()
  End Sub
  ''' <summary>
  ''' UpdateSteps - Main function for updating user interface with current step data.
  ''' </summary>
  Private Sub UpdateSteps()
    ' Everything is disabled first and then enabled from the step tables. Every table needs an
    ' entry for each step from 0 to 11.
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

    'Update the information box.
    If RobotCalibrationSteps.rcCurrentStep > 0 Then
      lblInfo.Text &= "Step:" & RobotCalibrationSteps.rcCurrentStep.ToString & vbNewLine
      lblInfo.Text &= RobotCalibrationSteps.rcStepDescription(RobotCalibrationSteps.rcCurrentStep)
    Else
      lblInfo.Text = RobotCalibrationSteps.rcStepDescription(RobotCalibrationSteps.rcCurrentStep)
    End If


    'Updat the labels and text boxes
    lblFields.Text = RobotCalibrationSteps.rcLabelDesc(RobotCalibrationSteps.rcCurrentStep) ' Used for step by steps
    ' An empty label means the step has no point entry, so the boxes stay disabled.
    If RobotCalibrationSteps.rcLabelDesc(RobotCalibrationSteps.rcCurrentStep).Length > 0 Then
      lblFields.Enabled = True
      txtX.Enabled = True
      txtY.Enabled = True
      ' The boxes are cleared here and refilled by DisplayCalPoints below.
      txtX.Clear()
      txtY.Clear()
      txtZ.Clear()
      lblX.Enabled = True
      lblY.Enabled = True
      If chkUseZ.Checked = True Then
        txtZ.Enabled = True
        lblZ.Enabled = True
      End If
    End If


    'Display the current set of point.


    btnPrevious.Text = RobotCalibrationSteps.rcPrevButtonName(RobotCalibrationSteps.rcCurrentStep)
    If RobotCalibrationSteps.rcPrevButtonName(RobotCalibrationSteps.rcCurrentStep).Length > 0 Then
      btnPrevious.Enabled = True
    End If

    btnNext.Text = RobotCalibrationSteps.rcNextButtonName(RobotCalibrationSteps.rcCurrentStep)
    If RobotCalibrationSteps.rcNextButtonName(RobotCalibrationSteps.rcCurrentStep).Length > 0 Then
      btnNext.Enabled = True
    End If

    ' rcLocateButtonName may be Nothing, and the button then has no text.
    If RobotCalibrationSteps.rcLocateButtonName Is Nothing Then
      btnLocate.Text = ""
    Else
      btnLocate.Text = RobotCalibrationSteps.rcLocateButtonName(RobotCalibrationSteps.rcCurrentStep)
    End If
    btnLocate.Enabled = RobotCalibrationSteps.rcLocateButton(RobotCalibrationSteps.rcCurrentStep)

    If lblFields.Text.ToLower = "vision:" Then
      DisplayCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), False)
    Else
      DisplayCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), True)
    End If
    ' Check for setting up a dynamic thresh.
    If RobotCalibrationSteps.rcDynamicThresh(RobotCalibrationSteps.rcCurrentStep) = True Then
      isThreshEnable = True
      isThreshBusy = False
      TimerThreshold.Enabled = True
    Else
      isThreshEnable = False
      TimerThreshold.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' btnNext_Click - Event handler for next button
  ''' </summary>
  Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
    ' PerformStep runs before the bound check. At step 11 it computes, saves and resets to 0, and
    ' the UpdateSteps below then redraws step 0.
    Dim res As Boolean = PerformStep(RobotCalibrationSteps.rcCurrentStep, True)
    If RobotCalibrationSteps.rcCurrentStep < 11 Then
      If res = True Then RobotCalibrationSteps.rcCurrentStep += 1
      UpdateSteps()
    End If
  End Sub
  ''' <summary>
  ''' performStep - Takes the current step and performs needed work.
  ''' </summary>
    Private Function PerformStep(ByVal stepNum As Integer, ByVal isNext As Boolean) As Boolean

        Select Case stepNum
            Case 0 'Set calibration targer and position
                If isNext = False Then
                    TestCurrent()
                    Return True
                End If
                ' dlgSetup is modeless, so this returns at once and Next advances to step 1 while
                ' the setup dialog is still open. A Cancel there steps back through
                ' dlgSetup_GplGetDialogResults.
                dlgSetup.Owner = Me
                dlgSetup.Show()
                Return True
            Case 1 'Setup the vision tool
                PreviewImage(True)
                Return True
            Case 11 'Location of computation
                If isNext = True Then
                    ComputeCalibration()
                    ' Cancelling the save dialog keeps the computed calibration in memory but
                    ' writes no files.
                    ExecuteAppAction(AppAction.FileSave)
                    RobotCalibrationSteps.rcCurrentStep = 0
                    UpdateSteps()
                End If
                ' Returning False stops btnNext_Click from incrementing. The step has already been
                ' reset to 0 here.
                Return False
            Case Else
                Return True
        End Select
    End Function
  ''' <summary>
  ''' btnPrevious_Click - Event handler for previous button
  ''' </summary>
  Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
    ' At step 0 this runs TestCurrent, and the step stays at 0.
    PerformStep(RobotCalibrationSteps.rcCurrentStep, False)
    If RobotCalibrationSteps.rcCurrentStep > 0 Then
      RobotCalibrationSteps.rcCurrentStep -= 1
      UpdateSteps()
    End If
  End Sub
  ''' <summary>
  ''' btnCancel_Click - Event hamdler for Cancel button
  ''' </summary>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    TimerThreshold.Enabled = False
    RobotCalibrationSteps.rcCurrentStep = 0
    UpdateSteps()
  End Sub

    Private Sub TimerThreshold_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerThreshold.Tick
        ' PreviewImage calls Application.DoEvents, which can dispatch another Tick while one is
        ' still running. This flag drops those nested ticks.
        If isThreshBusy = False Then
            isThreshBusy = True
            If isThreshEnable = True Then
                PreviewImage(False)
            Else
                ' When isThreshEnable is cleared, the next tick restores the plain image once and
                ' stops the timer.
                PreviewImage(True)
                TimerThreshold.Enabled = False
            End If
            isThreshBusy = False
        Else
            Application.DoEvents()
        End If
    End Sub
#End Region

    Private Sub btnConfigCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

    End Sub

    Private Sub chkUseZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseZ.CheckedChanged
        If chkUseZ.Checked = True Then
            txtZ.Enabled = True
            lblZ.Enabled = True
        Else
            txtZ.Enabled = False
            lblZ.Enabled = False
        End If
    End Sub

    Private Sub txtZ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZ.KeyPress
        'handles enter pressed
        If CStr(e.KeyChar) = Chr(13) Then
            ' Enter was pressed
            If RobotCalibrationSteps.rcLabelDesc(RobotCalibrationSteps.rcCurrentStep).ToLower = "vision:" Then
                SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), False)
            Else
                SetCalPoints(RobotCalibrationSteps.rcCurrentPosition(RobotCalibrationSteps.rcCurrentStep), True)
            End If
        End If
    End Sub

    Private Sub dlgSetup_GplGetDialogResults(ByVal Res As System.Windows.Forms.DialogResult) Handles dlgSetup.GplGetDialogResults
        ' Cancel in the setup dialog undoes the advance Next made when the dialog was shown.
        If Res = Windows.Forms.DialogResult.Cancel Then
            ' back up a step.
            RobotCalibrationSteps.rcCurrentStep -= 1
            UpdateSteps()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the form really closes; the close box is cancelled in dlgCalibration_Closing.
    ''' </summary>
    Private Sub dlgRobotCalibration2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        TimerThreshold.Enabled = False
    End Sub
End Class
