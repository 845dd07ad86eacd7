Partial Class dlgCamCalUpward
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Wizard1 As ActiproSoftware.Wizard.Wizard
    Friend WithEvents WizardWelcomePage1 As ActiproSoftware.Wizard.WizardWelcomePage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbCalMethod As System.Windows.Forms.GroupBox
    Friend WithEvents lblCalMethod As System.Windows.Forms.Label
    Friend WithEvents pgCameraCalType As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents pgCalTarget As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents pgAdjustTarget As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents pgConnect As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents WzThreshold1 As wzThreshold
    Friend WithEvents pgCalCamera As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents gbErrors As System.Windows.Forms.GroupBox
    Friend WithEvents txtErrors As System.Windows.Forms.TextBox
    Friend WithEvents btnCalMMtoPixel As System.Windows.Forms.Button
    Friend WithEvents WzRobotCalSetup1 As wzRobotCalSetup
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents TimerThreshold As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents tbLiveVideo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbTakePicture As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbFileOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSaveCalibration As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbResetCalibration As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbThresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TimerCheckThresholding As System.Windows.Forms.Timer
    Friend WithEvents WzCalTarget1 As wzCalTarget
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTargetAdjust As System.Windows.Forms.Label
    Friend WithEvents pgFinal As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents lblComplete1 As System.Windows.Forms.Label
    Friend WithEvents lblComplete2 As System.Windows.Forms.Label
    Friend WithEvents tbManualThresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents pgVacuum1 As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblVisY As System.Windows.Forms.Label
    Friend WithEvents lblVisX As System.Windows.Forms.Label
    Friend WithEvents txtVisY As System.Windows.Forms.TextBox
    Friend WithEvents txtVisX As System.Windows.Forms.TextBox
    Friend WithEvents btnVisLocate As System.Windows.Forms.Button
    Friend WithEvents btnAutoCal As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtAutoCalStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnStopCal As System.Windows.Forms.Button
    Friend WithEvents btnFree2 As System.Windows.Forms.Button
    Friend WithEvents btnLock As System.Windows.Forms.Button
    Friend WithEvents chkDisableRotate As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents pgVacuum3 As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents chkDarkSquares As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkTargetDark As System.Windows.Forms.CheckBox
    Friend WithEvents txtCalType As System.Windows.Forms.TextBox
    Friend WithEvents pgCalRobot As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents pgComputeRob As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnComputeRobCal As System.Windows.Forms.Button
    Friend WithEvents gbResults As System.Windows.Forms.GroupBox
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents WzThreshold2 As wzThreshold
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSkipToRobot As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtMaxArea As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager
        Dim WindowsClassicWizardRenderer1 As ActiproSoftware.Wizard.WindowsClassicWizardRenderer = New ActiproSoftware.Wizard.WindowsClassicWizardRenderer
        resources = New System.Resources.ResourceManager(GetType(dlgCamCalUpward))
        Me.Wizard1 = New ActiproSoftware.Wizard.Wizard
        Me.WizardWelcomePage1 = New ActiproSoftware.Wizard.WizardWelcomePage
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pgCameraCalType = New ActiproSoftware.Wizard.WizardPage
        Me.lblCalMethod = New System.Windows.Forms.Label
        Me.gbCalMethod = New System.Windows.Forms.GroupBox
        Me.txtCalType = New System.Windows.Forms.TextBox
        Me.pgCalTarget = New ActiproSoftware.Wizard.WizardPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnSkipToRobot = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkDarkSquares = New System.Windows.Forms.CheckBox
        Me.WzCalTarget1 = New wzCalTarget
        Me.pgAdjustTarget = New ActiproSoftware.Wizard.WizardPage
        Me.lblTargetAdjust = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.WzThreshold1 = New wzThreshold
        Me.pgCalCamera = New ActiproSoftware.Wizard.WizardPage
        Me.btnCalMMtoPixel = New System.Windows.Forms.Button
        Me.gbErrors = New System.Windows.Forms.GroupBox
        Me.txtErrors = New System.Windows.Forms.TextBox
        Me.pgConnect = New ActiproSoftware.Wizard.WizardPage
        Me.WzRobotCalSetup1 = New wzRobotCalSetup
        Me.pgVacuum1 = New ActiproSoftware.Wizard.WizardPage
        Me.Label24 = New System.Windows.Forms.Label
        Me.txtMaxArea = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.WzThreshold2 = New wzThreshold
        Me.chkTargetDark = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkDisableRotate = New System.Windows.Forms.CheckBox
        Me.lblVisY = New System.Windows.Forms.Label
        Me.lblVisX = New System.Windows.Forms.Label
        Me.txtVisY = New System.Windows.Forms.TextBox
        Me.txtVisX = New System.Windows.Forms.TextBox
        Me.btnVisLocate = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.pgVacuum3 = New ActiproSoftware.Wizard.WizardPage
        Me.btnLock = New System.Windows.Forms.Button
        Me.btnFree2 = New System.Windows.Forms.Button
        Me.btnStopCal = New System.Windows.Forms.Button
        Me.txtAutoCalStatus = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnAutoCal = New System.Windows.Forms.Button
        Me.pgComputeRob = New ActiproSoftware.Wizard.WizardPage
        Me.gbResults = New System.Windows.Forms.GroupBox
        Me.txtResults = New System.Windows.Forms.TextBox
        Me.btnComputeRobCal = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.pgFinal = New ActiproSoftware.Wizard.WizardPage
        Me.lblComplete2 = New System.Windows.Forms.Label
        Me.lblComplete1 = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ilToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerThreshold = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbLiveVideo = New System.Windows.Forms.ToolBarButton
        Me.tbTakePicture = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbFileOpen = New System.Windows.Forms.ToolBarButton
        Me.tbSaveCalibration = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbThresh = New System.Windows.Forms.ToolBarButton
        Me.tbManualThresh = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.tbResetCalibration = New System.Windows.Forms.ToolBarButton
        Me.TimerCheckThresholding = New System.Windows.Forms.Timer(Me.components)
        Me.pgCalRobot = New ActiproSoftware.Wizard.WizardPage
        CType(Me.Wizard1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardWelcomePage1.SuspendLayout()
        Me.pgCameraCalType.SuspendLayout()
        Me.gbCalMethod.SuspendLayout()
        Me.pgCalTarget.SuspendLayout()
        Me.pgAdjustTarget.SuspendLayout()
        Me.pgCalCamera.SuspendLayout()
        Me.gbErrors.SuspendLayout()
        Me.pgConnect.SuspendLayout()
        Me.pgVacuum1.SuspendLayout()
        Me.pgVacuum3.SuspendLayout()
        Me.pgComputeRob.SuspendLayout()
        Me.gbResults.SuspendLayout()
        Me.pgFinal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.Location = New System.Drawing.Point(0, 28)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.AddRange(New ActiproSoftware.Wizard.WizardPage() {Me.WizardWelcomePage1, Me.pgCameraCalType, Me.pgCalTarget, Me.pgAdjustTarget, Me.pgCalCamera, Me.pgConnect, Me.pgVacuum1, Me.pgVacuum3, Me.pgComputeRob, Me.pgFinal})
        Me.Wizard1.Renderer = WindowsClassicWizardRenderer1
        Me.Wizard1.Size = New System.Drawing.Size(498, 444)
        Me.Wizard1.TabIndex = 0
        Me.Wizard1.Text = "Wizard1"
        '
        'WizardWelcomePage1
        '
        Me.WizardWelcomePage1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardWelcomePage1.BackColor = System.Drawing.SystemColors.Window
        Me.WizardWelcomePage1.Controls.Add(Me.Label3)
        Me.WizardWelcomePage1.Controls.Add(Me.Label2)
        Me.WizardWelcomePage1.Controls.Add(Me.Label1)
        Me.WizardWelcomePage1.HelpButtonVisible = False
        Me.WizardWelcomePage1.IsInteriorPage = False
        Me.WizardWelcomePage1.Location = New System.Drawing.Point(0, 0)
        Me.WizardWelcomePage1.Name = "WizardWelcomePage1"
        Me.WizardWelcomePage1.PageCaption = ""
        Me.WizardWelcomePage1.PageDescription = ""
        Me.WizardWelcomePage1.Size = New System.Drawing.Size(498, 405)
        Me.WizardWelcomePage1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(178, 374)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "To continue, click Next."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(178, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(316, 244)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "The following steps are used to calibrate a camera to be used with ObmeRel."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(176, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(309, 55)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Welcome to the Camera Calibration Wizard"
        '
        'pgCameraCalType
        '
        Me.pgCameraCalType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgCameraCalType.Controls.Add(Me.lblCalMethod)
        Me.pgCameraCalType.Controls.Add(Me.gbCalMethod)
        Me.pgCameraCalType.HelpButtonVisible = False
        Me.pgCameraCalType.Location = New System.Drawing.Point(16, 76)
        Me.pgCameraCalType.Name = "pgCameraCalType"
        Me.pgCameraCalType.PageCaption = "Calibration Type"
        Me.pgCameraCalType.PageDescription = "Select the calibration method to use for this camera."
        Me.pgCameraCalType.Size = New System.Drawing.Size(466, 313)
        Me.pgCameraCalType.TabIndex = 1
        '
        'lblCalMethod
        '
        Me.lblCalMethod.BackColor = System.Drawing.SystemColors.Info
        Me.lblCalMethod.Location = New System.Drawing.Point(16, 72)
        Me.lblCalMethod.Name = "lblCalMethod"
        Me.lblCalMethod.Size = New System.Drawing.Size(432, 96)
        Me.lblCalMethod.TabIndex = 2
        Me.lblCalMethod.Text = "Details"
        '
        'gbCalMethod
        '
        Me.gbCalMethod.Controls.Add(Me.txtCalType)
        Me.gbCalMethod.Location = New System.Drawing.Point(16, 0)
        Me.gbCalMethod.Name = "gbCalMethod"
        Me.gbCalMethod.Size = New System.Drawing.Size(304, 64)
        Me.gbCalMethod.TabIndex = 1
        Me.gbCalMethod.TabStop = False
        Me.gbCalMethod.Text = " Calibration Method "
        '
        'txtCalType
        '
        Me.txtCalType.Location = New System.Drawing.Point(16, 24)
        Me.txtCalType.Name = "txtCalType"
        Me.txtCalType.ReadOnly = True
        Me.txtCalType.Size = New System.Drawing.Size(272, 20)
        Me.txtCalType.TabIndex = 0
        Me.txtCalType.Text = "Upward mounted camera looking at tool."
        '
        'pgCalTarget
        '
        Me.pgCalTarget.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgCalTarget.Controls.Add(Me.Label12)
        Me.pgCalTarget.Controls.Add(Me.btnSkipToRobot)
        Me.pgCalTarget.Controls.Add(Me.Label15)
        Me.pgCalTarget.Controls.Add(Me.chkDarkSquares)
        Me.pgCalTarget.Controls.Add(Me.WzCalTarget1)
        Me.pgCalTarget.HelpButtonVisible = False
        Me.pgCalTarget.Location = New System.Drawing.Point(16, 76)
        Me.pgCalTarget.Name = "pgCalTarget"
        Me.pgCalTarget.PageCaption = "Calibration Target Size"
        Me.pgCalTarget.PageDescription = "Select the calibration target size or enter custom information."
        Me.pgCalTarget.Size = New System.Drawing.Size(466, 313)
        Me.pgCalTarget.TabIndex = 2
        Me.pgCalTarget.Text = "pgCalTarget"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Info
        Me.Label12.Location = New System.Drawing.Point(120, 240)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(264, 48)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Note: If camera was previous calibrated for mm/pixel you may skip to the robot to camera calibration."
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSkipToRobot
        '
        Me.btnSkipToRobot.Location = New System.Drawing.Point(24, 240)
        Me.btnSkipToRobot.Name = "btnSkipToRobot"
        Me.btnSkipToRobot.Size = New System.Drawing.Size(64, 24)
        Me.btnSkipToRobot.TabIndex = 5
        Me.btnSkipToRobot.Text = "Skip"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Info
        Me.Label15.Location = New System.Drawing.Point(120, 168)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(264, 32)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Note: uncheck to use white squares on a dark background."
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkDarkSquares
        '
        Me.chkDarkSquares.Checked = True
        Me.chkDarkSquares.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDarkSquares.Location = New System.Drawing.Point(24, 168)
        Me.chkDarkSquares.Name = "chkDarkSquares"
        Me.chkDarkSquares.TabIndex = 3
        Me.chkDarkSquares.Text = "Dark Squares"
        '
        'WzCalTarget1
        '
        Me.WzCalTarget1.Location = New System.Drawing.Point(0, 0)
        Me.WzCalTarget1.Name = "WzCalTarget1"
        Me.WzCalTarget1.Size = New System.Drawing.Size(392, 160)
        Me.WzCalTarget1.TabIndex = 2
        '
        'pgAdjustTarget
        '
        Me.pgAdjustTarget.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgAdjustTarget.Controls.Add(Me.lblTargetAdjust)
        Me.pgAdjustTarget.Controls.Add(Me.PictureBox1)
        Me.pgAdjustTarget.Controls.Add(Me.WzThreshold1)
        Me.pgAdjustTarget.HelpButtonVisible = False
        Me.pgAdjustTarget.Location = New System.Drawing.Point(16, 76)
        Me.pgAdjustTarget.Name = "pgAdjustTarget"
        Me.pgAdjustTarget.PageCaption = "Place Target In Camera FOV"
        Me.pgAdjustTarget.PageDescription = "Adjust the vision AOI around target in image.  Adjust the Threshold of the target."
        Me.pgAdjustTarget.Size = New System.Drawing.Size(466, 313)
        Me.pgAdjustTarget.TabIndex = 3
        Me.pgAdjustTarget.Text = "pgAdjustTarget"
        '
        'lblTargetAdjust
        '
        Me.lblTargetAdjust.BackColor = System.Drawing.SystemColors.Info
        Me.lblTargetAdjust.Location = New System.Drawing.Point(8, 88)
        Me.lblTargetAdjust.Name = "lblTargetAdjust"
        Me.lblTargetAdjust.Size = New System.Drawing.Size(248, 72)
        Me.lblTargetAdjust.TabIndex = 3
        Me.lblTargetAdjust.Text = "Using the mouse, click and hold on the AOI handles and adjust the red square to go all the way around the target.  The more squares used the better the calibration."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(264, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 164)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'WzThreshold1
        '
        Me.WzThreshold1.Location = New System.Drawing.Point(-3, -1)
        Me.WzThreshold1.Name = "WzThreshold1"
        Me.WzThreshold1.Size = New System.Drawing.Size(267, 81)
        Me.WzThreshold1.TabIndex = 0
        '
        'pgCalCamera
        '
        Me.pgCalCamera.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgCalCamera.Controls.Add(Me.btnCalMMtoPixel)
        Me.pgCalCamera.Controls.Add(Me.gbErrors)
        Me.pgCalCamera.HelpButtonVisible = False
        Me.pgCalCamera.Location = New System.Drawing.Point(16, 76)
        Me.pgCalCamera.Name = "pgCalCamera"
        Me.pgCalCamera.PageCaption = "Calibrate the camera using square grid."
        Me.pgCalCamera.PageDescription = "Using the square grid, calibrate the camera mm/pixel ratio."
        Me.pgCalCamera.Size = New System.Drawing.Size(466, 313)
        Me.pgCalCamera.TabIndex = 11
        Me.pgCalCamera.Text = "pgCalCamera"
        '
        'btnCalMMtoPixel
        '
        Me.btnCalMMtoPixel.Location = New System.Drawing.Point(8, 16)
        Me.btnCalMMtoPixel.Name = "btnCalMMtoPixel"
        Me.btnCalMMtoPixel.TabIndex = 7
        Me.btnCalMMtoPixel.Text = "Compute"
        '
        'gbErrors
        '
        Me.gbErrors.Controls.Add(Me.txtErrors)
        Me.gbErrors.Location = New System.Drawing.Point(88, 8)
        Me.gbErrors.Name = "gbErrors"
        Me.gbErrors.Size = New System.Drawing.Size(320, 288)
        Me.gbErrors.TabIndex = 6
        Me.gbErrors.TabStop = False
        Me.gbErrors.Text = "  Messages "
        '
        'txtErrors
        '
        Me.txtErrors.Location = New System.Drawing.Point(8, 16)
        Me.txtErrors.Multiline = True
        Me.txtErrors.Name = "txtErrors"
        Me.txtErrors.ReadOnly = True
        Me.txtErrors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrors.Size = New System.Drawing.Size(304, 264)
        Me.txtErrors.TabIndex = 4
        Me.txtErrors.Text = ""
        '
        'pgConnect
        '
        Me.pgConnect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgConnect.Controls.Add(Me.WzRobotCalSetup1)
        Me.pgConnect.HelpButtonVisible = False
        Me.pgConnect.Location = New System.Drawing.Point(16, 76)
        Me.pgConnect.Name = "pgConnect"
        Me.pgConnect.PageCaption = "Connect to Controller"
        Me.pgConnect.PageDescription = "Connect to the controller to allow automatic robot motion during calibration."
        Me.pgConnect.Size = New System.Drawing.Size(466, 313)
        Me.pgConnect.TabIndex = 5
        Me.pgConnect.Text = "WizardPage1"
        '
        'WzRobotCalSetup1
        '
        Me.WzRobotCalSetup1.Location = New System.Drawing.Point(0, 0)
        Me.WzRobotCalSetup1.Name = "WzRobotCalSetup1"
        Me.WzRobotCalSetup1.Size = New System.Drawing.Size(464, 168)
        Me.WzRobotCalSetup1.TabIndex = 0
        '
        'pgVacuum1
        '
        Me.pgVacuum1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgVacuum1.Controls.Add(Me.Label24)
        Me.pgVacuum1.Controls.Add(Me.txtMaxArea)
        Me.pgVacuum1.Controls.Add(Me.Label11)
        Me.pgVacuum1.Controls.Add(Me.Label10)
        Me.pgVacuum1.Controls.Add(Me.Label9)
        Me.pgVacuum1.Controls.Add(Me.txtMax)
        Me.pgVacuum1.Controls.Add(Me.txtMin)
        Me.pgVacuum1.Controls.Add(Me.WzThreshold2)
        Me.pgVacuum1.Controls.Add(Me.chkTargetDark)
        Me.pgVacuum1.Controls.Add(Me.Label7)
        Me.pgVacuum1.Controls.Add(Me.Label6)
        Me.pgVacuum1.Controls.Add(Me.chkDisableRotate)
        Me.pgVacuum1.Controls.Add(Me.lblVisY)
        Me.pgVacuum1.Controls.Add(Me.lblVisX)
        Me.pgVacuum1.Controls.Add(Me.txtVisY)
        Me.pgVacuum1.Controls.Add(Me.txtVisX)
        Me.pgVacuum1.Controls.Add(Me.btnVisLocate)
        Me.pgVacuum1.Controls.Add(Me.Label5)
        Me.pgVacuum1.HelpButtonVisible = False
        Me.pgVacuum1.Location = New System.Drawing.Point(16, 76)
        Me.pgVacuum1.Name = "pgVacuum1"
        Me.pgVacuum1.PageCaption = "Locate Disc Test"
        Me.pgVacuum1.PageDescription = "Place Disc in center of FOV"
        Me.pgVacuum1.Size = New System.Drawing.Size(466, 313)
        Me.pgVacuum1.TabIndex = 19
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(56, 152)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(48, 16)
        Me.Label24.TabIndex = 41
        Me.Label24.Text = "Area"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxArea
        '
        Me.txtMaxArea.Location = New System.Drawing.Point(112, 152)
        Me.txtMaxArea.Name = "txtMaxArea"
        Me.txtMaxArea.ReadOnly = True
        Me.txtMaxArea.Size = New System.Drawing.Size(96, 20)
        Me.txtMaxArea.TabIndex = 40
        Me.txtMaxArea.Text = "0"
        Me.txtMaxArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(366, 112)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Max"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(296, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Min"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(232, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Blob Finder"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(360, 128)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(64, 20)
        Me.txtMax.TabIndex = 29
        Me.txtMax.Text = "100000"
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(296, 128)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(56, 20)
        Me.txtMin.TabIndex = 28
        Me.txtMin.Text = "50"
        Me.txtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'WzThreshold2
        '
        Me.WzThreshold2.Location = New System.Drawing.Point(16, 176)
        Me.WzThreshold2.Name = "WzThreshold2"
        Me.WzThreshold2.Size = New System.Drawing.Size(440, 80)
        Me.WzThreshold2.TabIndex = 27
        '
        'chkTargetDark
        '
        Me.chkTargetDark.Checked = True
        Me.chkTargetDark.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTargetDark.Location = New System.Drawing.Point(224, 288)
        Me.chkTargetDark.Name = "chkTargetDark"
        Me.chkTargetDark.Size = New System.Drawing.Size(200, 24)
        Me.chkTargetDark.TabIndex = 24
        Me.chkTargetDark.Text = "Dark Target"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Info
        Me.Label7.Location = New System.Drawing.Point(16, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(432, 40)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "If the AOI moves off the screen, please manually adjust it or move the target and re-locate.  The locating blob is represented by a RED bounding box.  If this is not located around the target please adjust the threshold or min/max blob parameters."
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Info
        Me.Label6.Location = New System.Drawing.Point(16, 256)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(432, 32)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "If the tooling does not permit rotation about the 'Z' axis, then this feature can be disabled.  This should only be done for systems without a theta axis."
        '
        'chkDisableRotate
        '
        Me.chkDisableRotate.Location = New System.Drawing.Point(32, 288)
        Me.chkDisableRotate.Name = "chkDisableRotate"
        Me.chkDisableRotate.Size = New System.Drawing.Size(200, 24)
        Me.chkDisableRotate.TabIndex = 21
        Me.chkDisableRotate.Text = "Disable rotation about Z axis"
        '
        'lblVisY
        '
        Me.lblVisY.Location = New System.Drawing.Point(160, 112)
        Me.lblVisY.Name = "lblVisY"
        Me.lblVisY.Size = New System.Drawing.Size(48, 16)
        Me.lblVisY.TabIndex = 20
        Me.lblVisY.Text = "Y"
        Me.lblVisY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblVisX
        '
        Me.lblVisX.Location = New System.Drawing.Point(112, 112)
        Me.lblVisX.Name = "lblVisX"
        Me.lblVisX.Size = New System.Drawing.Size(48, 16)
        Me.lblVisX.TabIndex = 19
        Me.lblVisX.Text = "X"
        Me.lblVisX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtVisY
        '
        Me.txtVisY.Location = New System.Drawing.Point(160, 128)
        Me.txtVisY.Name = "txtVisY"
        Me.txtVisY.Size = New System.Drawing.Size(48, 20)
        Me.txtVisY.TabIndex = 18
        Me.txtVisY.Text = "0.00"
        Me.txtVisY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtVisX
        '
        Me.txtVisX.Location = New System.Drawing.Point(112, 128)
        Me.txtVisX.Name = "txtVisX"
        Me.txtVisX.Size = New System.Drawing.Size(48, 20)
        Me.txtVisX.TabIndex = 17
        Me.txtVisX.Text = "0.00"
        Me.txtVisX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnVisLocate
        '
        Me.btnVisLocate.Location = New System.Drawing.Point(32, 128)
        Me.btnVisLocate.Name = "btnVisLocate"
        Me.btnVisLocate.TabIndex = 16
        Me.btnVisLocate.Text = "Vis Locate"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Info
        Me.Label5.Location = New System.Drawing.Point(16, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(432, 64)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Adjust the red AOI to extend as much of the FOV as possible but be careful not to include any regions that may be mistaken as a target blob.  The robot will use this AOI to base how much it can move the disc around.  Place a round disc in the center of the robot tooling and click the 'Vis Locate' to locate and automatically center the AOI."
        '
        'pgVacuum3
        '
        Me.pgVacuum3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgVacuum3.Controls.Add(Me.btnLock)
        Me.pgVacuum3.Controls.Add(Me.btnFree2)
        Me.pgVacuum3.Controls.Add(Me.btnStopCal)
        Me.pgVacuum3.Controls.Add(Me.txtAutoCalStatus)
        Me.pgVacuum3.Controls.Add(Me.Label8)
        Me.pgVacuum3.Controls.Add(Me.btnAutoCal)
        Me.pgVacuum3.HelpButtonVisible = False
        Me.pgVacuum3.Location = New System.Drawing.Point(16, 76)
        Me.pgVacuum3.Name = "pgVacuum3"
        Me.pgVacuum3.PageCaption = "Place Robot Tooling on Target"
        Me.pgVacuum3.PageDescription = "Manually move the robot vacuum gripper on top and in the center of the target."
        Me.pgVacuum3.Size = New System.Drawing.Size(1258, 873)
        Me.pgVacuum3.TabIndex = 20
        Me.pgVacuum3.Text = "pgVacuum2"
        '
        'btnLock
        '
        Me.btnLock.Location = New System.Drawing.Point(16, 176)
        Me.btnLock.Name = "btnLock"
        Me.btnLock.TabIndex = 30
        Me.btnLock.Text = "Lock Joints"
        '
        'btnFree2
        '
        Me.btnFree2.Location = New System.Drawing.Point(16, 144)
        Me.btnFree2.Name = "btnFree2"
        Me.btnFree2.TabIndex = 29
        Me.btnFree2.Text = "Free Joints"
        '
        'btnStopCal
        '
        Me.btnStopCal.Location = New System.Drawing.Point(16, 112)
        Me.btnStopCal.Name = "btnStopCal"
        Me.btnStopCal.TabIndex = 28
        Me.btnStopCal.Text = "Stop"
        '
        'txtAutoCalStatus
        '
        Me.txtAutoCalStatus.Location = New System.Drawing.Point(112, 80)
        Me.txtAutoCalStatus.Multiline = True
        Me.txtAutoCalStatus.Name = "txtAutoCalStatus"
        Me.txtAutoCalStatus.ReadOnly = True
        Me.txtAutoCalStatus.Size = New System.Drawing.Size(336, 216)
        Me.txtAutoCalStatus.TabIndex = 27
        Me.txtAutoCalStatus.Text = "Cal Status"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Info
        Me.Label8.Location = New System.Drawing.Point(16, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(432, 64)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Click the 'Calibrate' button to begin the calibration process. "
        '
        'btnAutoCal
        '
        Me.btnAutoCal.Location = New System.Drawing.Point(16, 80)
        Me.btnAutoCal.Name = "btnAutoCal"
        Me.btnAutoCal.TabIndex = 21
        Me.btnAutoCal.Text = "Calibrate"
        '
        'pgComputeRob
        '
        Me.pgComputeRob.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgComputeRob.Controls.Add(Me.gbResults)
        Me.pgComputeRob.Controls.Add(Me.btnComputeRobCal)
        Me.pgComputeRob.Controls.Add(Me.Label4)
        Me.pgComputeRob.HelpButtonVisible = False
        Me.pgComputeRob.Location = New System.Drawing.Point(16, 76)
        Me.pgComputeRob.Name = "pgComputeRob"
        Me.pgComputeRob.PageCaption = "Compute the robot to vision calibration"
        Me.pgComputeRob.PageDescription = "Click 'Compute' to calculate the calibration between robot and vision."
        Me.pgComputeRob.PageTitleBarText = "Compute Title"
        Me.pgComputeRob.Size = New System.Drawing.Size(1852, 1281)
        Me.pgComputeRob.TabIndex = 22
        '
        'gbResults
        '
        Me.gbResults.Controls.Add(Me.txtResults)
        Me.gbResults.Location = New System.Drawing.Point(16, 96)
        Me.gbResults.Name = "gbResults"
        Me.gbResults.Size = New System.Drawing.Size(432, 200)
        Me.gbResults.TabIndex = 4
        Me.gbResults.TabStop = False
        Me.gbResults.Text = " Calibration Results"
        '
        'txtResults
        '
        Me.txtResults.Location = New System.Drawing.Point(8, 24)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.Size = New System.Drawing.Size(416, 168)
        Me.txtResults.TabIndex = 0
        Me.txtResults.Text = ""
        '
        'btnComputeRobCal
        '
        Me.btnComputeRobCal.Location = New System.Drawing.Point(16, 56)
        Me.btnComputeRobCal.Name = "btnComputeRobCal"
        Me.btnComputeRobCal.TabIndex = 3
        Me.btnComputeRobCal.Text = "Compute"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Info
        Me.Label4.Location = New System.Drawing.Point(16, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(432, 48)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "After all four points have been properly set, click on the 'Compute' button to calculate the robot to camera calibration.  A save dialog will appear to update or save as new calibration data set."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pgFinal
        '
        Me.pgFinal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgFinal.CancelButtonVisible = False
        Me.pgFinal.Controls.Add(Me.lblComplete2)
        Me.pgFinal.Controls.Add(Me.lblComplete1)
        Me.pgFinal.HelpButtonVisible = False
        Me.pgFinal.Location = New System.Drawing.Point(16, 76)
        Me.pgFinal.Name = "pgFinal"
        Me.pgFinal.PageCaption = "Calibration Complete"
        Me.pgFinal.PageDescription = "This completes the calibration processes for the selected camera."
        Me.pgFinal.Size = New System.Drawing.Size(1852, 1281)
        Me.pgFinal.TabIndex = 13
        Me.pgFinal.Text = "WizardPage1"
        '
        'lblComplete2
        '
        Me.lblComplete2.BackColor = System.Drawing.SystemColors.Info
        Me.lblComplete2.Location = New System.Drawing.Point(16, 56)
        Me.lblComplete2.Name = "lblComplete2"
        Me.lblComplete2.Size = New System.Drawing.Size(432, 40)
        Me.lblComplete2.TabIndex = 3
        Me.lblComplete2.Text = "Any tool that previously used this camera will automatically be scaled.  It may be required to manually adjust some tool positions."
        Me.lblComplete2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblComplete1
        '
        Me.lblComplete1.BackColor = System.Drawing.SystemColors.Info
        Me.lblComplete1.Location = New System.Drawing.Point(16, 0)
        Me.lblComplete1.Name = "lblComplete1"
        Me.lblComplete1.Size = New System.Drawing.Size(432, 40)
        Me.lblComplete1.TabIndex = 2
        Me.lblComplete1.Text = "The calibration for the selected camera is now completed.  Click the 'Finish' button to exit the wizard. "
        Me.lblComplete1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ilToolBar
        '
        Me.ilToolBar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilToolBar.ImageStream = CType(resources.GetObject("ilToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'TimerThreshold
        '
        Me.TimerThreshold.Interval = 1000
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbLiveVideo, Me.tbTakePicture, Me.ToolBarButton1, Me.tbFileOpen, Me.tbSaveCalibration, Me.ToolBarButton2, Me.tbThresh, Me.tbManualThresh, Me.ToolBarButton3, Me.tbResetCalibration})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilToolBar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(498, 28)
        Me.tbMain.TabIndex = 11
        '
        'tbLiveVideo
        '
        Me.tbLiveVideo.ImageIndex = 0
        Me.tbLiveVideo.Tag = "FileLiveVideo"
        Me.tbLiveVideo.ToolTipText = "Live Video Toggle"
        '
        'tbTakePicture
        '
        Me.tbTakePicture.ImageIndex = 1
        Me.tbTakePicture.Tag = "FileAcquire"
        Me.tbTakePicture.ToolTipText = "Single Picture"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbFileOpen
        '
        Me.tbFileOpen.ImageIndex = 4
        Me.tbFileOpen.Tag = "FileLoad"
        Me.tbFileOpen.ToolTipText = "Load Robot Calibration"
        Me.tbFileOpen.Visible = False
        '
        'tbSaveCalibration
        '
        Me.tbSaveCalibration.ImageIndex = 3
        Me.tbSaveCalibration.Tag = "FileSave"
        Me.tbSaveCalibration.ToolTipText = "Save Robot Calibration"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbThresh
        '
        Me.tbThresh.ImageIndex = 5
        Me.tbThresh.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbThresh.Tag = "FileToggleThresh"
        Me.tbThresh.ToolTipText = "Continous threshold operation"
        '
        'tbManualThresh
        '
        Me.tbManualThresh.ImageIndex = 6
        Me.tbManualThresh.Tag = "FileManualThresh"
        Me.tbManualThresh.ToolTipText = "Open Threshold Tool"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbResetCalibration
        '
        Me.tbResetCalibration.ImageIndex = 2
        Me.tbResetCalibration.Tag = "FileResetCal"
        Me.tbResetCalibration.ToolTipText = "Reset calibration to default."
        '
        'TimerCheckThresholding
        '
        Me.TimerCheckThresholding.Enabled = True
        '
        'pgCalRobot
        '
        Me.pgCalRobot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgCalRobot.HelpButtonVisible = False
        Me.pgCalRobot.Location = New System.Drawing.Point(16, 76)
        Me.pgCalRobot.Name = "pgCalRobot"
        Me.pgCalRobot.PageCaption = "Compute the robot to vision calibration."
        Me.pgCalRobot.PageDescription = "Click 'Compute' to calculate the calibration between robot and vision."
        Me.pgCalRobot.Size = New System.Drawing.Size(466, 209)
        Me.pgCalRobot.TabIndex = 10
        Me.pgCalRobot.Text = "WizardPage1"
        '
        'dlgCamCalUpward
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 472)
        Me.Controls.Add(Me.Wizard1)
        Me.Controls.Add(Me.tbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCamCalUpward"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Camera Calibration Wizard"
        CType(Me.Wizard1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardWelcomePage1.ResumeLayout(False)
        Me.pgCameraCalType.ResumeLayout(False)
        Me.gbCalMethod.ResumeLayout(False)
        Me.pgCalTarget.ResumeLayout(False)
        Me.pgAdjustTarget.ResumeLayout(False)
        Me.pgCalCamera.ResumeLayout(False)
        Me.gbErrors.ResumeLayout(False)
        Me.pgConnect.ResumeLayout(False)
        Me.pgVacuum1.ResumeLayout(False)
        Me.pgVacuum3.ResumeLayout(False)
        Me.pgComputeRob.ResumeLayout(False)
        Me.gbResults.ResumeLayout(False)
        Me.pgFinal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
