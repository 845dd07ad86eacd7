' Walks an operator through an area calibration. It edits a calibration region and threshold
' stored in a Vs.AreaCalibration passed in through vsSetForm, and thresholds camera frames so the
' target squares can be checked. It also runs a square-target calibration on that region. A step
' counter in RobotCalibrationSteps decides which controls are live: Next and Previous move it,
' UpdateSteps redraws the controls from the per-step tables, and btnLocate does the work of step 1
' (target setup) or step 2 (calibration). Each accepted edit is written into the held object and
' announced with vsToolChanged. Closing hides the form and raises isClosing instead of disposing
' it.
#Region " Imports "
Imports ObmeRel

#End Region

Public Class dlgAreaCalibration
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' acInitSteps runs before initForm because initForm sets the step to 0 and calls UpdateSteps,
    ''' which reads the per-step description and button tables for that step.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Call RobotCalibrationSteps.acInitSteps()

        Call initForm()
    End Sub

#End Region

#Region "Form Variables"
    ''' <summary>
    ''' Set only by vsSetForm, so handlers that read or write it need vsSetForm to have run first.
    ''' UpdateTool, the trackbar, auto threshold, Locate, file load and calibration reset all write
    ''' their results here.
    ''' </summary>
    Private localCalObject As Vs.AreaCalibration
    Const MAX_CORNERS As Integer = 4
    Private PcCoordinates(MAX_CORNERS - 1, 1) As Single
    ''' <summary>
    ''' True only while vsSetForm sets the checkbox. During that time chkInvert_CheckedChanged
    ''' returns at once, so loading the form neither re-reads the boxes nor raises vsToolChanged.
    ''' </summary>
    Private SkipEvent As Boolean = False
    ''' <summary>
    ''' Copied from the current step's acDynamicThresh in UpdateSteps and cleared by step 2's
    ''' Locate. TimerThreshold_Tick reads it to choose between re-thresholding and stopping.
    ''' </summary>
    Private isThreshEnable As Boolean = False
    ''' <summary>
    ''' Target geometry fed to TargetCalibration: minimum blob area, square size, pitch and filter
    ''' fraction. It is replaced only when step 1's configuration dialog returns OK.
    ''' </summary>
    Dim robTarget As New Vs.CalTarget
#End Region

    Public Sub vsResetSteps()
        Call Me.initForm()
    End Sub

#Region "Set form data"
    Public Sub vsSetForm(ByRef CalObject As Vs.AreaCalibration)

        Me.localCalObject = CalObject

        ' set the form with the correct values
        Me.txtCenterX.Text = CalObject.xPos.ToString
        Me.txtCenterY.Text = CalObject.yPos.ToString
        Me.txtWidth.Text = CalObject.width.ToString
        Me.txtHeight.Text = CalObject.height.ToString
        Me.txtLevel.Text = CalObject.Threshold.ToString
        ' Setting TrackBar1.Value in code does not raise Scroll, so loading the form does not
        ' re-threshold the image. A threshold outside the trackbar's range throws here.
        Me.TrackBar1.Value = CalObject.Threshold

        ' The flag brackets only the checkbox assignment, because that is the one control here
        ' whose change handler writes back into the object.
        SkipEvent = True
        Me.chkDarkObject.Checked = CalObject.DarkSquares
        SkipEvent = False

    End Sub
#End Region

#Region "events"
    Public Event isClosing()
    Public Event vsToolChanged()
#End Region

#Region "Form Load"
    Private Sub dlgCalibration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Closing is always cancelled and routed through btnClose_Click, so the same form instance is
    ''' only hidden and can be shown again with its state intact.
    ''' </summary>
    Private Sub dlgCalibration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.btnClose_Click(New Object(), New System.EventArgs())

    End Sub
#End Region

#Region "Target Calibration"
    ''' <summary>
    ''' Works in the calibration library's own form of rectangle: a centre point plus width and
    ''' height in PC coordinates. The result goes only into txtErrors, so callers get no success
    ''' flag back.
    ''' </summary>
    Private Sub TargetCalibration(ByVal toolRect As Rectangle, ByVal Thresh As Integer, ByVal vsCami As CamImage)

        Dim targcal As New TargetCalibrate(vsCami.oCamImage)
        Dim rectVs As New vbVsToolRect

        Dim xvs As Double, yvs As Double, wvs As Double, hvs As Double
        xvs = toolRect.X
        yvs = toolRect.Y
        wvs = toolRect.Width
        hvs = toolRect.Height

        Dim PcRect As New Rectangle

        ' The rectangle arrives in vision coordinates. For example, a PC rectangle of X 100, Y 50,
        ' W 200, H 100 becomes centre (200, 100), width 200, height 100. VB's / is floating
        ' division, so odd widths give half-pixel centres.
        PcRect = VsGlobal.RectangleVis2PC(xvs, yvs, wvs, hvs)

        ReDim rectVs.dCenter(1)

        rectVs.dCenter(0) = PcRect.X + PcRect.Width / 2
        rectVs.dCenter(1) = PcRect.Y + PcRect.Height / 2
        rectVs.dWidth = PcRect.Width
        rectVs.dHeight = PcRect.Height

        targcal.iThreshold = Thresh
        ' CInt of a Boolean gives -1 for True and 0 for False, which is the flag form these
        ' properties take. yDrawGraphics = -1 below uses the same True value.
        targcal.yDarkSquares = CInt(Me.chkDarkObject.Checked)
        targcal.iMinBlobArea = robTarget.SquarePixelArea
        targcal.tToolRect = rectVs
        targcal.dSquareSize = robTarget.SquareSize
        targcal.dSquareSpacing = robTarget.SquarePitch
        targcal.dFilterDistFraction = robTarget.FilterDistFraction
        targcal.yDrawGraphics = -1

        ' Zero means success, and the RMS, maximum error and corner counts are then listed. Any
        ' other value clears the box and shows the library's error text instead.
        If targcal.SquaresCalibrate() = 0 Then
            Call Me.txtErrors.Clear()
            Me.txtErrors.AppendText("RMS = " & targcal.RMS & vbCrLf)
            Me.txtErrors.AppendText("MaxError = " & targcal.MaxError & vbCrLf)
            Me.txtErrors.AppendText("Number Corners Found = " & targcal.NumCornersFound & vbCrLf)
            Me.txtErrors.AppendText("Number Corners Used = " & targcal.NumCornersUsed & vbCrLf)
        Else
            Call Me.txtErrors.Clear()
            Me.txtErrors.AppendText("Calibration Failed" & vbCrLf)
            Me.txtErrors.AppendText(targcal.ErrorString())
        End If

    End Sub
#End Region

#Region "Auto Threshold Button"
    ''' <summary>
    ''' Measures a threshold inside the region typed in the boxes, stores it, and briefly shows the
    ''' thresholded frame. It then reacquires a plain frame and tells listeners the tool changed.
    ''' </summary>
    Private Sub btnAutoThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoThreshold.Click

        Dim aThresh As New CamImage.AutoThreshold
        Dim ret As Integer
        Dim rectVs As New vbVsToolRect

        ReDim rectVs.dCenter(1)

        ' An acquire failure is only written to the console, and the measurement still runs on
        ' whatever the image holds.
        ret = vsCamI.Acquire(CamImage.Wait.WaitForever)
        If (ret < 0) Then
            Console.WriteLine(vsCamI.ErrorString())
        End If

        Dim currWidth As Double, currHeight As Double, currX As Double, currY As Double
        ' The box texts are used as centre and size directly, with no coordinate conversion. CType
        ' throws on empty or non-numeric text, and nothing here catches it.
        currX = CType(Me.txtCenterX.Text, Double)
        currY = CType(Me.txtCenterY.Text, Double)
        currWidth = CType(Me.txtWidth.Text, Double)
        currHeight = CType(Me.txtHeight.Text, Double)

        rectVs.dCenter(0) = currX
        rectVs.dCenter(1) = currY
        rectVs.dWidth = currWidth
        rectVs.dHeight = currHeight

        aThresh.oCamImage = vsCamI.oCamImage   ' camera image to measure
        aThresh.tToolRect = rectVs              ' set up rectangle

        ' Only the first entry of iThresholds is used. A negative return leaves the threshold,
        ' trackbar and image unchanged and raises no event.
        ret = aThresh.DoIt()
        If (ret >= 0) Then

            Me.txtLevel.Text = aThresh.iThresholds(0).ToString
            localCalObject.Threshold = aThresh.iThresholds(0)

            ' Dark squares keep the band 0 to t, light squares keep t to 255. For example, t = 90
            ' gives 0–90 when dark and 90–255 when light.
            If Me.chkDarkObject.Checked Then
                Call ThresholdImage(0, aThresh.iThresholds(0))
            Else
                Call ThresholdImage(aThresh.iThresholds(0), 255)
            End If
            Dim strMess As String
            strMess = "Automatic Threshold value = " & localCalObject.Threshold
            MessageBox.Show(strMess, "Auto-Thresh", MessageBoxButtons.OK)
            Me.TrackBar1.Value = localCalObject.Threshold

            'update local tool 
            ret = vsCamI.Acquire(CamImage.Wait.WaitForever)
            ' Thresholding overwrote the acquired frame, so a fresh frame is acquired and
            ' displayed before listeners redraw the tool over it.
            ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)


            RaiseEvent vsToolChanged()

        End If

    End Sub
#End Region

#Region "Threshold Images"
    ''' <summary>
    ''' Builds the region from the text boxes, thresholds that part of the current camera image to
    ''' the given band, and displays it. Source and destination are the same image, so the frame is
    ''' modified in place.
    ''' </summary>
    Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
        Dim currWidth As Double, currHeight As Double, currX As Double, currY As Double
        Dim rectVs As New vbVsToolRect

        ReDim rectVs.dCenter(1)

        currX = CType(Me.txtCenterX.Text, Double)
        currY = CType(Me.txtCenterY.Text, Double)
        currWidth = CType(Me.txtWidth.Text, Double)
        currHeight = CType(Me.txtHeight.Text, Double)

        rectVs.dCenter(0) = currX
        rectVs.dCenter(1) = currY
        rectVs.dWidth = currWidth
        rectVs.dHeight = currHeight

        Dim Thresh As New Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, rectVs, vsCamI.oCamImage, 7, 0)

        ' Because the frame is overwritten here, every caller acquires a fresh frame before
        ' thresholding again or before showing an unthresholded view.
        Thresh.DoIt()
        vsEnv.Display(vsCamI.oCamImage, 0, -1)


    End Sub
#End Region

#Region "Update Tool Rectangle"
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCenterX.KeyPress, txtCenterY.KeyPress, txtLevel.KeyPress, txtWidth.KeyPress, txtHeight.KeyPress
        ' Only Enter commits typed values. Focus loss also commits for the four geometry boxes,
        ' but not for the level box.
        If e.KeyChar = vbCr Then
            Call UpdateTool()
        End If
    End Sub

    Private Sub UpdateTool()

        ' All five boxes are parsed with CType. An empty or non-numeric entry, or a level outside
        ' the trackbar's 0 to 255, is reported and vsToolChanged is not raised. Fields assigned
        ' before the bad one keep their new values; the level is stored only once TrackBar1 took it.
        Try
            localCalObject.xPos = CType(Me.txtCenterX.Text, Double)
            localCalObject.yPos = CType(Me.txtCenterY.Text, Double)
            localCalObject.width = CType(Me.txtWidth.Text, Double)
            localCalObject.height = CType(Me.txtHeight.Text, Double)
            localCalObject.DarkSquares = Me.chkDarkObject.Checked
            Me.TrackBar1.Value = CType(Me.txtLevel.Text, Integer)
            localCalObject.Threshold = CType(Me.txtLevel.Text, Integer)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update Tool Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        RaiseEvent vsToolChanged()
    End Sub

#End Region

#Region "Button Click Events"
    ' Close the dialog box
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Stopping the timer first keeps its ticks from acquiring and thresholding while the form
        ' is hidden. The GPLCOMM link is dropped only if it is open.
        Me.TimerThreshold.Enabled = False
        If GPLCOMM.IsActive = True Then
            GPLCOMM.DisConnect()
        End If
        Me.Hide()
        RaiseEvent isClosing()

    End Sub

    ' Open dialog box for loading calibration file
    Private Sub FileLoad()

        Dim strCalName As String
        Const strDefault As String = "noname.dat"

        Me.OpenFileDialog1.Filter = "Calibration Files (*.dat)|*.dat|All Files (*.*)|*.*"
        If (Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then

            Dim locBoxImage As Rectangle
            locBoxImage = New Rectangle()

            ' The region is taken from vsCurrentTool, not localCalObject, and converted to PC
            ' coordinates under the calibration in force before the load.
            Dim xtemp As Single = vsCurrentTool.xPos
            Dim ytemp As Single = vsCurrentTool.yPos
            Dim wtemp As Single = vsCurrentTool.width
            Dim htemp As Single = vsCurrentTool.height

            locBoxImage = VsGlobal.RectangleVis2PC(xtemp, ytemp, wtemp, htemp)

            strCalName = Me.OpenFileDialog1.FileName

            Dim vsCalib As CalibLoadStore = New CalibLoadStore
            ' The type is VsNone while the file loads and VsCameraOnly afterwards. A file that
            ' does not load is reported and the camera's calibration is reset.
            VsCalType(vsCamNum) = VsCalTypes.VsNone
            ' A non-zero return from LoadCalib means failure. On failure the file name is not
            ' recorded and the region values are left untouched.
            If vsCalib.LoadCalib(vsCamI.oCamImage, strCalName) <> 0 Then
                MessageBox.Show(vsCalib.ErrorString(), "Calibration Load Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                VsResetCalibration(vsCamNum)
                Exit Sub
            End If
            vsCurrentCalFile(vsCamNum) = strCalName
            VsGlobal.VsCalType(vsCamNum) = VsCalTypes.VsCameraOnly

            ' Converting the saved PC rectangle back under the newly loaded calibration keeps the
            ' region at the same place on screen while its vision coordinates change.
            Dim locBox As Rectangle
            locBox = New Rectangle()
            locBox = RectanglePCtoVis(locBoxImage)

            localCalObject.xPos = locBox.X
            localCalObject.yPos = locBox.Y
            localCalObject.width = locBox.Width
            localCalObject.height = locBox.Height

            Me.vsSetForm(localCalObject)

        End If
    End Sub

    ' open dialog box for saving calibration file
    Private Sub FileSave()

        ' CheckPathExists makes the dialog reject a folder that does not exist. The calibration of
        ' vsCamI's image is written to the chosen file, and that name becomes the camera's current
        ' calibration file.
        Me.SaveFileDialog1.Filter = "Calibration Files (*.dat)|*.dat|All Documents (*.*)|*.*"
        Me.SaveFileDialog1.CheckPathExists = True

        If (Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then

            Dim strCalName As String = SaveFileDialog1.FileName

            Dim vsCalib As CalibLoadStore = New CalibLoadStore
            vsCalib.SaveCalib(vsCamI.oCamImage, strCalName)
            vsCurrentCalFile(vsCamNum) = strCalName
        End If

    End Sub
#End Region

    Private Sub btnLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocate.Click

        ' Locate acts only on steps 1 and 2. Every other step value falls through without doing
        ' anything.
        Select Case RobotCalibrationSteps.acCurrentStep

            Case 1      ' define target dots
                ' The configuration dialog is seeded with the current target. Cancelling it keeps
                ' robTarget as it was.
                Dim dlgTarget As New FenmeTix.dlgCalTargetConfig

                Call dlgTarget.vsSetFields(robTarget)
                If dlgTarget.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    robTarget = dlgTarget.vsGetFields()
                End If

            Case 2

                Dim i As Integer, k As Integer
                Dim spacing As Single

                ' The threshold comes from the level box text, not from the trackbar or the stored
                ' object. A non-numeric entry throws before anything has changed.
                Dim ThrValue As Integer = CType(txtLevel.Text, Integer)
                Dim xvs As Single
                Dim yvs As Single
                Dim widthvs As Single
                Dim heightvs As Single
                Dim locBox As Rectangle

                xvs = localCalObject.xPos
                yvs = localCalObject.yPos
                widthvs = localCalObject.width
                heightvs = localCalObject.height

                ' The region is converted to PC coordinates before calibrating, under the old
                ' calibration, so it can be mapped back afterwards to the same screen position.
                locBox = VsGlobal.RectangleVis2PC(xvs, yvs, widthvs, heightvs)

                Dim locBoxImage As Rectangle
                locBoxImage = New Rectangle()         ' tool rectangle image space (start at upper left corner of image)
                ' CType from Single to Integer rounds to the nearest integer, halves to even. For
                ' example, 120.5 becomes 120 and 121.5 becomes 122.
                locBoxImage.X = CType(xvs, Integer)
                locBoxImage.Y = CType(yvs, Integer)
                locBoxImage.Width = CType(widthvs, Integer)
                locBoxImage.Height = CType(heightvs, Integer)


                ' Dynamic thresholding is switched off so no timer tick overwrites the frame while
                ' the calibration runs on it.
                Me.isThreshEnable = False
                Me.TimerThreshold.Enabled = False
                VsCalType(vsCamNum) = VsCalTypes.VsNone

                ' calibrate tool within cal box
                Call TargetCalibration(locBoxImage, ThrValue, vsCamI)
                ' The type becomes VsCameraOnly whatever TargetCalibration found, since that
                ' routine reports its outcome only in txtErrors.
                VsCalType(vsCamNum) = VsCalTypes.VsCameraOnly

                ' set local values to cal box value
                Dim locBoxVis As Rectangle
                locBoxVis = New Rectangle()
                ' Mapping the pre-calibration PC rectangle through the new calibration gives the
                ' region's vision coordinates. vsSetForm then shows them in the boxes.
                locBoxVis = RectanglePCtoVis(locBox)

                localCalObject.xPos = locBoxVis.X
                localCalObject.yPos = locBoxVis.Y
                localCalObject.width = locBoxVis.Width
                localCalObject.height = locBoxVis.Height

                Call Me.vsSetForm(localCalObject)


                ' validate tool location with new calibration data - if fail - ask for reorient
            Case 3

            Case 4

                ' setup end effector
            Case 5

                ' take pictures
            Case 6

                ' calibrate tool 
            Case 7

            Case 8

        End Select


    End Sub

#Region "Draw Target"
    ''' <summary>
    ''' Clears the panel by refreshing it, redraws the calibration tool in edit mode, then paints a
    ''' white-outlined, white-to-blue filled ellipse over the given vision rectangle. Drawing
    ''' through CreateGraphics is lost on the panel's next repaint.
    ''' </summary>
    Private Sub DrawTarget(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        Dim g As Graphics = vsWindow1.vsPanel.CreateGraphics()
        vsWindow1.vsPanel.Refresh()

        localCalObject.Draw(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode, False)

        Dim locBox As Rectangle
        locBox = New Rectangle()
        locBox = RectangleVis2PC(x, y, width, height)

        g.DrawEllipse(New Pen(Color.White), locBox)

        ' Fill with gradient brush
        Dim myBrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(locBox, Color.White, Color.Blue, Drawing2D.LinearGradientMode.Horizontal)
        g.FillEllipse(myBrush, locBox)

    End Sub
#End Region

#Region "Threshold bar commands"
    ''' <summary>
    ''' Each scroll step stores the new level and thresholds a freshly acquired frame, so the
    ''' preview follows the slider. For example, value 120 with dark squares keeps 0–120.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        Me.txtLevel.Text = CType(Me.TrackBar1.Value, String)
        localCalObject.Threshold = Me.TrackBar1.Value

        ' Fresh acquisition matters here because ThresholdImage overwrites the frame, so
        ' thresholding the same frame twice would compound the effect.
        Dim ret As Integer = vsCamI.Acquire(CamImage.Wait.WaitForever)

        If (ret < 0) Then
            Console.WriteLine(vsCamI.ErrorString())
        End If

        If Me.chkDarkObject.Checked Then
            Call ThresholdImage(0, Me.TrackBar1.Value)
        Else
            Call ThresholdImage(Me.TrackBar1.Value, 255)
        End If

    End Sub

    ''' <summary>
    ''' When the drag ends, the plain frame is shown again and vsToolChanged is raised once, instead
    ''' of on every Scroll event.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        vsCamI.Acquire(CamImage.Wait.WaitForever)
        vsEnv.Display(vsCamI.oCamImage, 0, -1)
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' Together with MouseDown below, this makes Preview a press-and-hold button: the thresholded
    ''' view shows while it is held and the plain frame returns on release.
    ''' </summary>
    Private Sub btnPreview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseUp
        Call PreviewImage(True)
    End Sub

    Private Sub btnPreview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseDown
        Call PreviewImage(False)
    End Sub
#End Region

#Region "Preview Image"
    ''' <summary>
    ''' Both branches grab a single frame and raise vsToolChanged. False shows the frame thresholded
    ''' at the stored level, and True shows it plain.
    ''' </summary>
    Private Sub PreviewImage(ByVal reset As Boolean)
        Dim ret As Integer
        If reset Then
            ret = vsCamI.Acquire(CamImage.Wait.WaitForever)
            ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            RaiseEvent vsToolChanged()
        Else

            ret = vsCamI.Acquire(CamImage.Wait.WaitForever)
            If (ret < 0) Then
                Console.WriteLine(vsCamI.ErrorString())
            End If


            If (Me.chkDarkObject.Checked) Then
                Call ThresholdImage(0, localCalObject.Threshold)
            Else
                Call ThresholdImage(localCalObject.Threshold, 255)
            End If
            RaiseEvent vsToolChanged()
        End If
        ' Clearing isLiveVideo means the next Live Video toolbar action turns live video on rather
        ' than off.
        isLiveVideo = False
    End Sub
#End Region

    Private Sub txtCal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtX.KeyPress, txtY.KeyPress
    End Sub

    ''' <summary>
    ''' Listeners are told only when live video stops, so they can draw the tool over the now still
    ''' frame.
    ''' </summary>
    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        Call VsGlobal.LiveVideo(isLive)
        If Not isLive Then

            RaiseEvent vsToolChanged()
        End If
    End Sub

    Private Sub chkInvert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDarkObject.CheckedChanged
        If SkipEvent Then Exit Sub
        Call Me.UpdateTool()
        ' UpdateTool already raises vsToolChanged when it succeeds, so listeners get two events
        ' for a valid change and one when parsing fails.
        RaiseEvent vsToolChanged()
    End Sub

    ''' <summary>
    ''' txtLevel is left out here, so a typed level is committed only by Enter or by moving the
    ''' trackbar.
    ''' </summary>
    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCenterX.LostFocus, txtCenterY.LostFocus, txtHeight.LostFocus, txtWidth.LostFocus
        Call Me.UpdateTool()
    End Sub

#Region "Camera Toolbar"

    Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Try
            ' Evaluate the Button property to determine which button was clicked.
            Dim action As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
            ' The button's Tag text must spell an AppAction name exactly. A missing Tag, an
            ' unknown name, or any exception from the action itself ends in the error box.
            ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Enum AppAction
        FileLiveVideo
        FileAcquire
        FileResetCal
        FileLoad
        FileSave

    End Enum

    Private Sub ExecuteAppAction(ByVal action As AppAction)

        Select Case action
            Case AppAction.FileAcquire
                If Me.TimerThreshold.Enabled = True Then Me.TimerThreshold.Enabled = False
                ' The image is filled with 128 and the bin mode set before acquiring. Display and
                ' graphics erasing run only if Acquire returns a non-negative value.
                vsCamI.Fill(128)
                SetCameraBinMode(vsCamNum)
                Dim ret As Integer = vsCamI.Acquire(CamImage.Wait.WaitForever)
                isLiveVideo = False
                If (ret < 0) Then
                    MessageBox.Show(vsCamI.ErrorString(), "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    If (ret < 0) Then
                        MessageBox.Show(vsEnv.ErrorString(), "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                End If
            Case AppAction.FileLiveVideo
                If Me.TimerThreshold.Enabled = True Then Me.TimerThreshold.Enabled = False
                ' Toggles on isLiveVideo. Bin mode is set only when starting live video.
                If isLiveVideo Then
                    Call SetLiveVideo(False)
                Else
                    ' setup bining mode
                    SetCameraBinMode(vsCamNum)
                    Call SetLiveVideo(True)
                End If


            Case AppAction.FileResetCal

                ' Runs only after OK. Live video is stopped first so the reset and the later
                ' redraw use a still frame.
                Dim strMessage As String = "This operation will reset the current robot and camera calibration." + vbCrLf
                strMessage += "Do you want to continue?"
                If MessageBox.Show(strMessage, "Reset Calibration?", MessageBoxButtons.OKCancel, _
                   MessageBoxIcon.Question) = DialogResult.OK Then

                    Call SetLiveVideo(False)

                    Dim locBoxImage As Rectangle
                    locBoxImage = New Rectangle()

                    Dim xtemp As Single = localCalObject.xPos
                    Dim ytemp As Single = localCalObject.yPos
                    Dim wtemp As Single = localCalObject.width
                    Dim htemp As Single = localCalObject.height

                    ' As with file load, the region is taken into PC coordinates under the old
                    ' calibration so it can be mapped back after the reset.
                    locBoxImage = VsGlobal.RectangleVis2PC(xtemp, ytemp, wtemp, htemp)

                    Dim camCal As New ObmeRel.Calibrate(vsCamI.oCamImage, 0)
                    camCal.DoIt()
                    ' After this reset the camera counts as uncalibrated, unlike file load or
                    ' Locate, which leave VsCameraOnly.
                    VsCalType(vsCamNum) = VsCalTypes.VsNone
                    Dim locBox As Rectangle
                    locBox = New Rectangle()
                    locBox = RectanglePCtoVis(locBoxImage)
                    localCalObject.xPos = locBox.X
                    localCalObject.yPos = locBox.Y
                    localCalObject.width = locBox.Width
                    localCalObject.height = locBox.Height
                    vsSetForm(localCalObject)

                    'update current tool
                    Dim currentTool As Vs.AreaCalibration
                    currentTool = CType(VsGlobal.vsCurrentTool, Vs.AreaCalibration)
                    RaiseEvent vsToolChanged()
                End If

            Case AppAction.FileLoad
                Call FileLoad()
            Case AppAction.FileSave
                Call FileSave()

        End Select

    End Sub


#End Region

#Region "Camera Functions"
    Private Sub initForm()
        ' The interval is five frame periods in milliseconds. For example, 25 fps gives 5000 / 25
        ' = 200 ms. A rate of 0 makes CInt throw OverflowException on the infinite quotient.
        TimerThreshold.Interval = CInt(5000 / vsLiveFrameRate)
        RobotCalibrationSteps.acCurrentStep = 0

        Call UpdateSteps()

    End Sub
#End Region

#Region "Robot Calibration Routines"

    ''' <summary>
    ''' Disables the step controls, then re-enables each one only where the current step's table
    ''' entry gives it text or a True flag. It also starts or stops the threshold timer and opens
    ''' the save dialog on entering step 3.
    ''' </summary>
    Private Sub UpdateSteps()

        Me.lblX.Enabled = False
        Me.lblY.Enabled = False
        Me.txtX.Enabled = False
        Me.txtY.Enabled = False
        Me.lblFields.Enabled = False
        Me.lblInfo.Enabled = True
        Me.lblInfo.Text = ""

        Me.btnPrevious.Enabled = False
        Me.btnNext.Enabled = False
        Me.btnLocate.Enabled = False
        Me.btnCancel.Enabled = True

        'Update the instructions 
        If RobotCalibrationSteps.acCurrentStep > 0 Then
            Me.lblInfo.Text = "Step:" & RobotCalibrationSteps.acCurrentStep.ToString & vbCrLf
            Me.lblInfo.Text = Me.lblInfo.Text + (RobotCalibrationSteps.acStepDescription(RobotCalibrationSteps.acCurrentStep))
        Else
            Me.lblInfo.Text = RobotCalibrationSteps.acStepDescription(RobotCalibrationSteps.acCurrentStep)
        End If

        'Update the index field Label
        Me.lblFields.Text = RobotCalibrationSteps.acLabelDesc(RobotCalibrationSteps.acCurrentStep)

        ' Entering a step with field labels clears the X and Y boxes, so values typed in an
        ' earlier step do not carry over.
        If RobotCalibrationSteps.acLabelDesc(RobotCalibrationSteps.acCurrentStep).Length > 0 Then
            Me.lblFields.Enabled = True
            Me.txtX.Enabled = True
            Me.txtY.Enabled = True
            Me.txtX.Clear()
            Me.txtY.Clear()
            Me.lblX.Enabled = True
            Me.lblY.Enabled = True
        End If

        ' if the Previous button contains some text, enable the button 
        Me.btnPrevious.Text = RobotCalibrationSteps.acPrevButtonName(RobotCalibrationSteps.acCurrentStep)
        If RobotCalibrationSteps.acPrevButtonName(RobotCalibrationSteps.acCurrentStep).Length > 0 Then
            Me.btnPrevious.Enabled = True
        End If

        ' if the next button contains some text, enable the button 
        Me.btnNext.Text = RobotCalibrationSteps.acNextButtonName(RobotCalibrationSteps.acCurrentStep)
        If RobotCalibrationSteps.acNextButtonName(RobotCalibrationSteps.acCurrentStep).Length > 0 Then
            Me.btnNext.Enabled = True
        End If

        ' if locate button contains some text, enable the button 
        If RobotCalibrationSteps.acLocateButtonName Is Nothing = True Then
            ' The Locate name table may be absent as a whole, and then the button is left blank.
            ' Whether it is enabled still comes from acLocateButton.
            Me.btnLocate.Text = ""
        Else
            Me.btnLocate.Text = RobotCalibrationSteps.acLocateButtonName(RobotCalibrationSteps.acCurrentStep)
        End If

        Me.btnLocate.Enabled = RobotCalibrationSteps.acLocateButton(RobotCalibrationSteps.acCurrentStep)

        'sets if this step performs dynamic thresholding
        If RobotCalibrationSteps.acDynamicThresh(RobotCalibrationSteps.acCurrentStep) Then
            ' Both the flag and the timer are set, since TimerThreshold_Tick stops the timer once
            ' the flag is off.
            isThreshEnable = True
            Me.TimerThreshold.Enabled = True
        Else
            isThreshEnable = False
            Me.TimerThreshold.Enabled = False
        End If

        ' Reaching step 3 runs the save action at once, and cancelling that dialog saves nothing.
        If RobotCalibrationSteps.acCurrentStep = 3 Then
            Call ExecuteAppAction(AppAction.FileSave)
        End If

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Dim isStepDone As Boolean = PerformStep(RobotCalibrationSteps.acCurrentStep, True)

        ' The step advances only while it is below 3 and PerformStep approved it. For example,
        ' from step 2 PerformStep returns True, the step becomes 3, and UpdateSteps opens the save
        ' dialog. From step 3 on, Next changes nothing.
        If RobotCalibrationSteps.acCurrentStep < 3 Then
            If isStepDone Then
                RobotCalibrationSteps.acCurrentStep = RobotCalibrationSteps.acCurrentStep + 1
            End If

            Me.UpdateSteps()
        End If

    End Sub

    ''' <summary>
    ''' Returns whether the caller may advance. Step 1 shows a plain frame, and every listed case
    ''' except 10 returns True.
    ''' </summary>
    Private Function PerformStep(ByVal stepNum As Integer, ByVal isNext As Boolean) As Boolean

        Select Case stepNum
            Case 0
                Return True
            Case 1
                Call PreviewImage(True)
                Return True
            ' Step 10 handles the move itself when going forward, resetting to step 0. It returns
            ' False so the caller does not add 1 on top of that.
            Case 10
                If isNext Then
                    RobotCalibrationSteps.acCurrentStep = 0
                    Me.UpdateSteps()
                End If
                Return False
            Case Else
                Return True
        End Select
    End Function

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        ' PerformStep's result is ignored going back, but its side effects still run. Leaving step
        ' 1 backwards still shows a plain frame.
        Call PerformStep(RobotCalibrationSteps.acCurrentStep, False)

        If RobotCalibrationSteps.acCurrentStep > 0 Then
            RobotCalibrationSteps.acCurrentStep = RobotCalibrationSteps.acCurrentStep - 1
            Me.UpdateSteps()
        End If
    End Sub

    ''' <summary>
    ''' Cancel returns to step 0 without undoing changes already made to the calibration or the
    ''' region.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RobotCalibrationSteps.acCurrentStep = 0
        Me.UpdateSteps()
    End Sub

    Private Sub TimerThreshold_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerThreshold.Tick

        ' While dynamic thresholding is on, each tick re-thresholds a fresh frame. Once it is off,
        ' one plain frame is shown and the timer stops.
        If Me.isThreshEnable Then
            Me.PreviewImage(False)
        Else
            PreviewImage(True)
            Me.TimerThreshold.Enabled = False
        End If
    End Sub
#End Region

End Class
