Imports System.Math

Partial Public Class dlgPreferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPreferences))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.AutoStart = New System.Windows.Forms.TabPage
        Me.lblWaitStart = New System.Windows.Forms.Label
        Me.txtWaitStart = New System.Windows.Forms.TextBox
        Me.chkStartupLocked = New System.Windows.Forms.CheckBox
        Me.chkStartupMinimized = New System.Windows.Forms.CheckBox
        Me.lblFrameZoom = New System.Windows.Forms.Label
        Me.cbStartMode = New System.Windows.Forms.ComboBox
        Me.btnSelectProject = New System.Windows.Forms.Button
        Me.lblProjectFile = New System.Windows.Forms.Label
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.chkAutoLoadProject = New System.Windows.Forms.CheckBox
        Me.LiveVideo = New System.Windows.Forms.TabPage
        Me.lblFrameRate = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbFrameRate = New System.Windows.Forms.TrackBar
        Me.lblLiveVideo = New System.Windows.Forms.Label
        Me.ResultSettings = New System.Windows.Forms.TabPage
        Me.chkLogResults = New System.Windows.Forms.CheckBox
        Me.btnLogFile = New System.Windows.Forms.Button
        Me.lblLogResults = New System.Windows.Forms.Label
        Me.txtLogFile = New System.Windows.Forms.TextBox
        Me.chkTraceLog = New System.Windows.Forms.CheckBox
        Me.VisionGraphics = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkDisableResultFrame = New System.Windows.Forms.CheckBox
        Me.lblGraphics = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbGOverlayAutomatic = New System.Windows.Forms.RadioButton
        Me.rbGOverlayOff = New System.Windows.Forms.RadioButton
        Me.rbGOverlayOn = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbVsAutomatic = New System.Windows.Forms.RadioButton
        Me.rbVsOff = New System.Windows.Forms.RadioButton
        Me.rbVsOn = New System.Windows.Forms.RadioButton
        Me.Environment = New System.Windows.Forms.TabPage
        Me.gbSwitches = New System.Windows.Forms.GroupBox
        Me.chkAutoZoom = New System.Windows.Forms.CheckBox
        Me.chkShowTool = New System.Windows.Forms.CheckBox
        Me.chkShowStatus = New System.Windows.Forms.CheckBox
        Me.chkCloseLocked = New System.Windows.Forms.CheckBox
        Me.chkMinimizeToTray = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblProcessMsec = New System.Windows.Forms.Label
        Me.lblProcessTime = New System.Windows.Forms.Label
        Me.lblProcessDelay = New System.Windows.Forms.Label
        Me.txtProcessDelay = New System.Windows.Forms.TextBox
        Me.CameraHardware = New System.Windows.Forms.TabPage
        Me.btnuEyeMapping = New System.Windows.Forms.Button
        Me.rbuEye = New System.Windows.Forms.RadioButton
        Me.btnDSMapping = New System.Windows.Forms.Button
        Me.btnSelectConfig = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtCustomConfig = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtWaitTime = New System.Windows.Forms.TextBox
        Me.chkForceColor = New System.Windows.Forms.CheckBox
        Me.lblH = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.txtFrmHeight = New System.Windows.Forms.TextBox
        Me.txtFrmWidth = New System.Windows.Forms.TextBox
        Me.lblFrameSize = New System.Windows.Forms.Label
        Me.chkScanAllCameras = New System.Windows.Forms.CheckBox
        Me.chkPromptSelect = New System.Windows.Forms.CheckBox
        Me.btnGenie = New System.Windows.Forms.Button
        Me.btnDetails = New System.Windows.Forms.Button
        Me.rbDirectShow = New System.Windows.Forms.RadioButton
        Me.rbCameraGenie = New System.Windows.Forms.RadioButton
        Me.rbCameraNone = New System.Windows.Forms.RadioButton
        Me.lblCameraSelect = New System.Windows.Forms.Label
        Me.WebInterface = New System.Windows.Forms.TabPage
        Me.gbWebInterface = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSelect3 = New System.Windows.Forms.Button
        Me.btnSelect2 = New System.Windows.Forms.Button
        Me.btnSelect1 = New System.Windows.Forms.Button
        Me.txtWebI1 = New System.Windows.Forms.TextBox
        Me.WebI1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtWebI2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtWebI3 = New System.Windows.Forms.TextBox
        Me.lblWebSetup = New System.Windows.Forms.Label
        Me.lblWebInterface = New System.Windows.Forms.Label
        Me.ClientSettings = New System.Windows.Forms.TabPage
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblIpDescription = New System.Windows.Forms.Label
        Me.lblIpAddress = New System.Windows.Forms.Label
        Me.txtIpAddress = New System.Windows.Forms.TextBox
        Me.AcquireSe = New System.Windows.Forms.TabPage
        Me.lblAcquireExample = New System.Windows.Forms.Label
        Me.lblAcquireExt = New System.Windows.Forms.Label
        Me.lblTimestampExample = New System.Windows.Forms.Label
        Me.lblTimestampFormat = New System.Windows.Forms.Label
        Me.lblAcquirePrefix = New System.Windows.Forms.Label
        Me.txtTimestampExample = New System.Windows.Forms.TextBox
        Me.txtTimestampFormat = New System.Windows.Forms.TextBox
        Me.txtAcquirePrefix = New System.Windows.Forms.TextBox
        Me.lblAcquirePath = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAcquireSelect = New System.Windows.Forms.Button
        Me.txtAcquirePath = New System.Windows.Forms.TextBox
        Me.Layouts = New System.Windows.Forms.TabPage
        Me.gbCal = New System.Windows.Forms.GroupBox
        Me.btnCurrentCal = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnSelCal = New System.Windows.Forms.Button
        Me.txtLayoutCal = New System.Windows.Forms.TextBox
        Me.cbZoomCal = New System.Windows.Forms.ComboBox
        Me.txtHeightCal = New System.Windows.Forms.TextBox
        Me.txtWidthCal = New System.Windows.Forms.TextBox
        Me.txtXposCal = New System.Windows.Forms.TextBox
        Me.txtYposCal = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.gbEdit = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnSelEdit = New System.Windows.Forms.Button
        Me.txtLayoutEdit = New System.Windows.Forms.TextBox
        Me.cbZoomEdit = New System.Windows.Forms.ComboBox
        Me.txtHeightEdit = New System.Windows.Forms.TextBox
        Me.txtWidthEdit = New System.Windows.Forms.TextBox
        Me.btnCurrentEdit = New System.Windows.Forms.Button
        Me.txtYposEdit = New System.Windows.Forms.TextBox
        Me.txtXposEdit = New System.Windows.Forms.TextBox
        Me.gbRun = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtYposRun = New System.Windows.Forms.TextBox
        Me.txtXposRun = New System.Windows.Forms.TextBox
        Me.btnCurrentRun = New System.Windows.Forms.Button
        Me.lblLayoutRun = New System.Windows.Forms.Label
        Me.lblZoomRun = New System.Windows.Forms.Label
        Me.lblWinRun = New System.Windows.Forms.Label
        Me.btnSelRun = New System.Windows.Forms.Button
        Me.txtLayoutRun = New System.Windows.Forms.TextBox
        Me.cbZoomRun = New System.Windows.Forms.ComboBox
        Me.txtHeightRun = New System.Windows.Forms.TextBox
        Me.txtWidthRun = New System.Windows.Forms.TextBox
        Me.UserAccess = New System.Windows.Forms.TabPage
        Me.Label17 = New System.Windows.Forms.Label
        Me.btnChangePassword = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ToolOperation = New System.Windows.Forms.TabPage
        Me.Label18 = New System.Windows.Forms.Label
        Me.chkResultOnNotFound = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.TabControl1.SuspendLayout()
        Me.AutoStart.SuspendLayout()
        Me.LiveVideo.SuspendLayout()
        CType(Me.tbFrameRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ResultSettings.SuspendLayout()
        Me.VisionGraphics.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Environment.SuspendLayout()
        Me.gbSwitches.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.CameraHardware.SuspendLayout()
        Me.WebInterface.SuspendLayout()
        Me.gbWebInterface.SuspendLayout()
        Me.ClientSettings.SuspendLayout()
        Me.AcquireSe.SuspendLayout()
        Me.Layouts.SuspendLayout()
        Me.gbCal.SuspendLayout()
        Me.gbEdit.SuspendLayout()
        Me.gbRun.SuspendLayout()
        Me.UserAccess.SuspendLayout()
        Me.ToolOperation.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.AutoStart)
        Me.TabControl1.Controls.Add(Me.LiveVideo)
        Me.TabControl1.Controls.Add(Me.ResultSettings)
        Me.TabControl1.Controls.Add(Me.VisionGraphics)
        Me.TabControl1.Controls.Add(Me.Environment)
        Me.TabControl1.Controls.Add(Me.CameraHardware)
        Me.TabControl1.Controls.Add(Me.WebInterface)
        Me.TabControl1.Controls.Add(Me.ClientSettings)
        Me.TabControl1.Controls.Add(Me.AcquireSe)
        Me.TabControl1.Controls.Add(Me.Layouts)
        Me.TabControl1.Controls.Add(Me.UserAccess)
        Me.TabControl1.Controls.Add(Me.ToolOperation)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(474, 352)
        Me.TabControl1.TabIndex = 0
        '
        'AutoStart
        '
        Me.AutoStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AutoStart.Controls.Add(Me.lblWaitStart)
        Me.AutoStart.Controls.Add(Me.txtWaitStart)
        Me.AutoStart.Controls.Add(Me.chkStartupLocked)
        Me.AutoStart.Controls.Add(Me.chkStartupMinimized)
        Me.AutoStart.Controls.Add(Me.lblFrameZoom)
        Me.AutoStart.Controls.Add(Me.cbStartMode)
        Me.AutoStart.Controls.Add(Me.btnSelectProject)
        Me.AutoStart.Controls.Add(Me.lblProjectFile)
        Me.AutoStart.Controls.Add(Me.txtProject)
        Me.AutoStart.Controls.Add(Me.chkAutoLoadProject)
        Me.AutoStart.Location = New System.Drawing.Point(4, 40)
        Me.AutoStart.Name = "AutoStart"
        Me.AutoStart.Size = New System.Drawing.Size(466, 308)
        Me.AutoStart.TabIndex = 0
        Me.AutoStart.Text = "Auto Start"
        '
        'lblWaitStart
        '
        Me.lblWaitStart.Location = New System.Drawing.Point(56, 208)
        Me.lblWaitStart.Name = "lblWaitStart"
        Me.lblWaitStart.Size = New System.Drawing.Size(400, 32)
        Me.lblWaitStart.TabIndex = 16
        Me.lblWaitStart.Text = "Delay Start.  Time in seconds the system will delay before loading. Used to allow" & _
            " PC networking to come on-line during auto start. (0=disable)"
        '
        'txtWaitStart
        '
        Me.txtWaitStart.Location = New System.Drawing.Point(16, 208)
        Me.txtWaitStart.Name = "txtWaitStart"
        Me.txtWaitStart.Size = New System.Drawing.Size(32, 20)
        Me.txtWaitStart.TabIndex = 15
        Me.txtWaitStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkStartupLocked
        '
        Me.chkStartupLocked.Location = New System.Drawing.Point(16, 144)
        Me.chkStartupLocked.Name = "chkStartupLocked"
        Me.chkStartupLocked.Size = New System.Drawing.Size(368, 24)
        Me.chkStartupLocked.TabIndex = 14
        Me.chkStartupLocked.Text = "Start ObmeRel locked.  Requires users password to unlock."
        '
        'chkStartupMinimized
        '
        Me.chkStartupMinimized.Location = New System.Drawing.Point(16, 120)
        Me.chkStartupMinimized.Name = "chkStartupMinimized"
        Me.chkStartupMinimized.Size = New System.Drawing.Size(312, 24)
        Me.chkStartupMinimized.TabIndex = 13
        Me.chkStartupMinimized.Text = "Start ObmeRel minimized (used for remote support)"
        '
        'lblFrameZoom
        '
        Me.lblFrameZoom.Location = New System.Drawing.Point(16, 72)
        Me.lblFrameZoom.Name = "lblFrameZoom"
        Me.lblFrameZoom.Size = New System.Drawing.Size(96, 23)
        Me.lblFrameZoom.TabIndex = 12
        Me.lblFrameZoom.Text = "Startup Layout:"
        Me.lblFrameZoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbStartMode
        '
        Me.cbStartMode.Items.AddRange(New Object() {"Edit Mode", "Run Mode", "Calibration Mode"})
        Me.cbStartMode.Location = New System.Drawing.Point(120, 72)
        Me.cbStartMode.Name = "cbStartMode"
        Me.cbStartMode.Size = New System.Drawing.Size(144, 21)
        Me.cbStartMode.TabIndex = 11
        '
        'btnSelectProject
        '
        Me.btnSelectProject.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectProject.Location = New System.Drawing.Point(392, 40)
        Me.btnSelectProject.Name = "btnSelectProject"
        Me.btnSelectProject.Size = New System.Drawing.Size(24, 23)
        Me.btnSelectProject.TabIndex = 10
        Me.btnSelectProject.Text = "..."
        '
        'lblProjectFile
        '
        Me.lblProjectFile.Location = New System.Drawing.Point(16, 40)
        Me.lblProjectFile.Name = "lblProjectFile"
        Me.lblProjectFile.Size = New System.Drawing.Size(96, 23)
        Me.lblProjectFile.TabIndex = 9
        Me.lblProjectFile.Text = "Project File:"
        Me.lblProjectFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtProject
        '
        Me.txtProject.Location = New System.Drawing.Point(120, 40)
        Me.txtProject.Name = "txtProject"
        Me.txtProject.Size = New System.Drawing.Size(264, 20)
        Me.txtProject.TabIndex = 8
        '
        'chkAutoLoadProject
        '
        Me.chkAutoLoadProject.Location = New System.Drawing.Point(16, 16)
        Me.chkAutoLoadProject.Name = "chkAutoLoadProject"
        Me.chkAutoLoadProject.Size = New System.Drawing.Size(280, 24)
        Me.chkAutoLoadProject.TabIndex = 7
        Me.chkAutoLoadProject.Text = "Automatically load the specified project."
        '
        'LiveVideo
        '
        Me.LiveVideo.Controls.Add(Me.lblFrameRate)
        Me.LiveVideo.Controls.Add(Me.Label2)
        Me.LiveVideo.Controls.Add(Me.tbFrameRate)
        Me.LiveVideo.Controls.Add(Me.lblLiveVideo)
        Me.LiveVideo.Location = New System.Drawing.Point(4, 40)
        Me.LiveVideo.Name = "LiveVideo"
        Me.LiveVideo.Size = New System.Drawing.Size(466, 308)
        Me.LiveVideo.TabIndex = 8
        Me.LiveVideo.Text = "Live Video"
        '
        'lblFrameRate
        '
        Me.lblFrameRate.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblFrameRate.Location = New System.Drawing.Point(360, 128)
        Me.lblFrameRate.Name = "lblFrameRate"
        Me.lblFrameRate.Size = New System.Drawing.Size(48, 24)
        Me.lblFrameRate.TabIndex = 29
        Me.lblFrameRate.Text = "30 fps"
        Me.lblFrameRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(224, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 23)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Live Video Frame Rate:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbFrameRate
        '
        Me.tbFrameRate.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.tbFrameRate.Location = New System.Drawing.Point(32, 80)
        Me.tbFrameRate.Maximum = 30
        Me.tbFrameRate.Minimum = 1
        Me.tbFrameRate.Name = "tbFrameRate"
        Me.tbFrameRate.Size = New System.Drawing.Size(400, 45)
        Me.tbFrameRate.TabIndex = 27
        Me.tbFrameRate.Value = 1
        '
        'lblLiveVideo
        '
        Me.lblLiveVideo.Location = New System.Drawing.Point(16, 24)
        Me.lblLiveVideo.Name = "lblLiveVideo"
        Me.lblLiveVideo.Size = New System.Drawing.Size(400, 48)
        Me.lblLiveVideo.TabIndex = 26
        Me.lblLiveVideo.Text = "Adjust the number of frame per second that are displayed when the camera is put i" & _
            "nto live video mode.  A very high frame rate may slow down network response."
        '
        'ResultSettings
        '
        Me.ResultSettings.Controls.Add(Me.chkLogResults)
        Me.ResultSettings.Controls.Add(Me.btnLogFile)
        Me.ResultSettings.Controls.Add(Me.lblLogResults)
        Me.ResultSettings.Controls.Add(Me.txtLogFile)
        Me.ResultSettings.Controls.Add(Me.chkTraceLog)
        Me.ResultSettings.Location = New System.Drawing.Point(4, 40)
        Me.ResultSettings.Name = "ResultSettings"
        Me.ResultSettings.Size = New System.Drawing.Size(466, 308)
        Me.ResultSettings.TabIndex = 4
        Me.ResultSettings.Text = "Data Logging"
        '
        'chkLogResults
        '
        Me.chkLogResults.Location = New System.Drawing.Point(16, 16)
        Me.chkLogResults.Name = "chkLogResults"
        Me.chkLogResults.Size = New System.Drawing.Size(280, 24)
        Me.chkLogResults.TabIndex = 10
        Me.chkLogResults.Text = "Log results to file."
        '
        'btnLogFile
        '
        Me.btnLogFile.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogFile.Location = New System.Drawing.Point(416, 48)
        Me.btnLogFile.Name = "btnLogFile"
        Me.btnLogFile.Size = New System.Drawing.Size(24, 23)
        Me.btnLogFile.TabIndex = 9
        Me.btnLogFile.Text = "..."
        '
        'lblLogResults
        '
        Me.lblLogResults.Location = New System.Drawing.Point(16, 48)
        Me.lblLogResults.Name = "lblLogResults"
        Me.lblLogResults.Size = New System.Drawing.Size(88, 23)
        Me.lblLogResults.TabIndex = 8
        Me.lblLogResults.Text = "Log File Name:"
        Me.lblLogResults.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLogFile
        '
        Me.txtLogFile.Location = New System.Drawing.Point(112, 48)
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.Size = New System.Drawing.Size(296, 20)
        Me.txtLogFile.TabIndex = 7
        '
        'chkTraceLog
        '
        Me.chkTraceLog.Location = New System.Drawing.Point(16, 96)
        Me.chkTraceLog.Name = "chkTraceLog"
        Me.chkTraceLog.Size = New System.Drawing.Size(136, 16)
        Me.chkTraceLog.TabIndex = 2
        Me.chkTraceLog.Text = "Log server requests"
        '
        'VisionGraphics
        '
        Me.VisionGraphics.Controls.Add(Me.GroupBox4)
        Me.VisionGraphics.Controls.Add(Me.lblGraphics)
        Me.VisionGraphics.Controls.Add(Me.GroupBox1)
        Me.VisionGraphics.Controls.Add(Me.GroupBox2)
        Me.VisionGraphics.Location = New System.Drawing.Point(4, 40)
        Me.VisionGraphics.Name = "VisionGraphics"
        Me.VisionGraphics.Size = New System.Drawing.Size(466, 308)
        Me.VisionGraphics.TabIndex = 3
        Me.VisionGraphics.Text = "Vision Graphics"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkDisableResultFrame)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 152)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(160, 64)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Results Graphics"
        '
        'chkDisableResultFrame
        '
        Me.chkDisableResultFrame.Location = New System.Drawing.Point(16, 16)
        Me.chkDisableResultFrame.Name = "chkDisableResultFrame"
        Me.chkDisableResultFrame.Size = New System.Drawing.Size(104, 40)
        Me.chkDisableResultFrame.TabIndex = 0
        Me.chkDisableResultFrame.Text = "Disable Display Result Frame"
        Me.chkDisableResultFrame.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGraphics
        '
        Me.lblGraphics.Location = New System.Drawing.Point(16, 16)
        Me.lblGraphics.Name = "lblGraphics"
        Me.lblGraphics.Size = New System.Drawing.Size(248, 23)
        Me.lblGraphics.TabIndex = 4
        Me.lblGraphics.Text = "Graphic modes during runtime operations."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbGOverlayAutomatic)
        Me.GroupBox1.Controls.Add(Me.rbGOverlayOff)
        Me.GroupBox1.Controls.Add(Me.rbGOverlayOn)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 96)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Graphic Overlay"
        '
        'rbGOverlayAutomatic
        '
        Me.rbGOverlayAutomatic.Enabled = False
        Me.rbGOverlayAutomatic.Location = New System.Drawing.Point(16, 56)
        Me.rbGOverlayAutomatic.Name = "rbGOverlayAutomatic"
        Me.rbGOverlayAutomatic.Size = New System.Drawing.Size(104, 16)
        Me.rbGOverlayAutomatic.TabIndex = 2
        Me.rbGOverlayAutomatic.Text = "Automatic"
        '
        'rbGOverlayOff
        '
        Me.rbGOverlayOff.Location = New System.Drawing.Point(16, 40)
        Me.rbGOverlayOff.Name = "rbGOverlayOff"
        Me.rbGOverlayOff.Size = New System.Drawing.Size(104, 16)
        Me.rbGOverlayOff.TabIndex = 1
        Me.rbGOverlayOff.Text = "Off"
        '
        'rbGOverlayOn
        '
        Me.rbGOverlayOn.Location = New System.Drawing.Point(16, 24)
        Me.rbGOverlayOn.Name = "rbGOverlayOn"
        Me.rbGOverlayOn.Size = New System.Drawing.Size(104, 16)
        Me.rbGOverlayOn.TabIndex = 0
        Me.rbGOverlayOn.Text = "On"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbVsAutomatic)
        Me.GroupBox2.Controls.Add(Me.rbVsOff)
        Me.GroupBox2.Controls.Add(Me.rbVsOn)
        Me.GroupBox2.Location = New System.Drawing.Point(200, 48)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 96)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Vision Tool Overlay"
        '
        'rbVsAutomatic
        '
        Me.rbVsAutomatic.Enabled = False
        Me.rbVsAutomatic.Location = New System.Drawing.Point(16, 56)
        Me.rbVsAutomatic.Name = "rbVsAutomatic"
        Me.rbVsAutomatic.Size = New System.Drawing.Size(104, 16)
        Me.rbVsAutomatic.TabIndex = 2
        Me.rbVsAutomatic.Text = "Automatic"
        '
        'rbVsOff
        '
        Me.rbVsOff.Location = New System.Drawing.Point(16, 40)
        Me.rbVsOff.Name = "rbVsOff"
        Me.rbVsOff.Size = New System.Drawing.Size(104, 16)
        Me.rbVsOff.TabIndex = 1
        Me.rbVsOff.Text = "Off"
        '
        'rbVsOn
        '
        Me.rbVsOn.Location = New System.Drawing.Point(16, 24)
        Me.rbVsOn.Name = "rbVsOn"
        Me.rbVsOn.Size = New System.Drawing.Size(104, 16)
        Me.rbVsOn.TabIndex = 0
        Me.rbVsOn.Text = "On"
        '
        'Environment
        '
        Me.Environment.Controls.Add(Me.gbSwitches)
        Me.Environment.Controls.Add(Me.GroupBox3)
        Me.Environment.Location = New System.Drawing.Point(4, 40)
        Me.Environment.Name = "Environment"
        Me.Environment.Size = New System.Drawing.Size(466, 308)
        Me.Environment.TabIndex = 2
        Me.Environment.Text = "Environment"
        '
        'gbSwitches
        '
        Me.gbSwitches.Controls.Add(Me.chkAutoZoom)
        Me.gbSwitches.Controls.Add(Me.chkShowTool)
        Me.gbSwitches.Controls.Add(Me.chkShowStatus)
        Me.gbSwitches.Controls.Add(Me.chkCloseLocked)
        Me.gbSwitches.Controls.Add(Me.chkMinimizeToTray)
        Me.gbSwitches.Location = New System.Drawing.Point(8, 16)
        Me.gbSwitches.Name = "gbSwitches"
        Me.gbSwitches.Size = New System.Drawing.Size(440, 144)
        Me.gbSwitches.TabIndex = 5
        Me.gbSwitches.TabStop = False
        Me.gbSwitches.Text = " Switches "
        '
        'chkAutoZoom
        '
        Me.chkAutoZoom.Location = New System.Drawing.Point(16, 64)
        Me.chkAutoZoom.Name = "chkAutoZoom"
        Me.chkAutoZoom.Size = New System.Drawing.Size(176, 16)
        Me.chkAutoZoom.TabIndex = 3
        Me.chkAutoZoom.Text = "Auto zoom vision window to fit"
        '
        'chkShowTool
        '
        Me.chkShowTool.Enabled = False
        Me.chkShowTool.Location = New System.Drawing.Point(16, 16)
        Me.chkShowTool.Name = "chkShowTool"
        Me.chkShowTool.Size = New System.Drawing.Size(136, 16)
        Me.chkShowTool.TabIndex = 1
        Me.chkShowTool.Text = "Show Tool Bar"
        '
        'chkShowStatus
        '
        Me.chkShowStatus.Enabled = False
        Me.chkShowStatus.Location = New System.Drawing.Point(16, 40)
        Me.chkShowStatus.Name = "chkShowStatus"
        Me.chkShowStatus.Size = New System.Drawing.Size(136, 16)
        Me.chkShowStatus.TabIndex = 0
        Me.chkShowStatus.Text = "Show Status Bar"
        '
        'chkCloseLocked
        '
        Me.chkCloseLocked.Location = New System.Drawing.Point(16, 84)
        Me.chkCloseLocked.Name = "chkCloseLocked"
        Me.chkCloseLocked.Size = New System.Drawing.Size(240, 24)
        Me.chkCloseLocked.TabIndex = 17
        Me.chkCloseLocked.Text = "Allow user to close PV while locked"
        '
        'chkMinimizeToTray
        '
        Me.chkMinimizeToTray.Location = New System.Drawing.Point(16, 108)
        Me.chkMinimizeToTray.Name = "chkMinimizeToTray"
        Me.chkMinimizeToTray.Size = New System.Drawing.Size(240, 24)
        Me.chkMinimizeToTray.TabIndex = 18
        Me.chkMinimizeToTray.Text = "Minimize ObmeRel to System Tray"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblProcessMsec)
        Me.GroupBox3.Controls.Add(Me.lblProcessTime)
        Me.GroupBox3.Controls.Add(Me.lblProcessDelay)
        Me.GroupBox3.Controls.Add(Me.txtProcessDelay)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(440, 80)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Process Delay"
        '
        'lblProcessMsec
        '
        Me.lblProcessMsec.Location = New System.Drawing.Point(120, 56)
        Me.lblProcessMsec.Name = "lblProcessMsec"
        Me.lblProcessMsec.Size = New System.Drawing.Size(48, 16)
        Me.lblProcessMsec.TabIndex = 6
        Me.lblProcessMsec.Text = "msec."
        Me.lblProcessMsec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProcessTime
        '
        Me.lblProcessTime.Location = New System.Drawing.Point(16, 56)
        Me.lblProcessTime.Name = "lblProcessTime"
        Me.lblProcessTime.Size = New System.Drawing.Size(32, 16)
        Me.lblProcessTime.TabIndex = 5
        Me.lblProcessTime.Text = "Time"
        Me.lblProcessTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProcessDelay
        '
        Me.lblProcessDelay.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblProcessDelay.Location = New System.Drawing.Point(8, 16)
        Me.lblProcessDelay.Name = "lblProcessDelay"
        Me.lblProcessDelay.Size = New System.Drawing.Size(416, 32)
        Me.lblProcessDelay.TabIndex = 4
        Me.lblProcessDelay.Text = "When debugging and running in continuous mode, this delay is asserted between cyc" & _
            "les."
        '
        'txtProcessDelay
        '
        Me.txtProcessDelay.Location = New System.Drawing.Point(56, 56)
        Me.txtProcessDelay.Name = "txtProcessDelay"
        Me.txtProcessDelay.Size = New System.Drawing.Size(56, 20)
        Me.txtProcessDelay.TabIndex = 3
        '
        'CameraHardware
        '
        Me.CameraHardware.Controls.Add(Me.btnuEyeMapping)
        Me.CameraHardware.Controls.Add(Me.rbuEye)
        Me.CameraHardware.Controls.Add(Me.btnDSMapping)
        Me.CameraHardware.Controls.Add(Me.btnSelectConfig)
        Me.CameraHardware.Controls.Add(Me.Label14)
        Me.CameraHardware.Controls.Add(Me.txtCustomConfig)
        Me.CameraHardware.Controls.Add(Me.Label13)
        Me.CameraHardware.Controls.Add(Me.txtWaitTime)
        Me.CameraHardware.Controls.Add(Me.chkForceColor)
        Me.CameraHardware.Controls.Add(Me.lblH)
        Me.CameraHardware.Controls.Add(Me.lblWidth)
        Me.CameraHardware.Controls.Add(Me.txtFrmHeight)
        Me.CameraHardware.Controls.Add(Me.txtFrmWidth)
        Me.CameraHardware.Controls.Add(Me.lblFrameSize)
        Me.CameraHardware.Controls.Add(Me.chkScanAllCameras)
        Me.CameraHardware.Controls.Add(Me.chkPromptSelect)
        Me.CameraHardware.Controls.Add(Me.btnGenie)
        Me.CameraHardware.Controls.Add(Me.btnDetails)
        Me.CameraHardware.Controls.Add(Me.rbDirectShow)
        Me.CameraHardware.Controls.Add(Me.rbCameraGenie)
        Me.CameraHardware.Controls.Add(Me.rbCameraNone)
        Me.CameraHardware.Controls.Add(Me.lblCameraSelect)
        Me.CameraHardware.Location = New System.Drawing.Point(4, 40)
        Me.CameraHardware.Name = "CameraHardware"
        Me.CameraHardware.Size = New System.Drawing.Size(466, 308)
        Me.CameraHardware.TabIndex = 7
        Me.CameraHardware.Text = "Camera Hardware"
        '
        'btnuEyeMapping
        '
        Me.btnuEyeMapping.Location = New System.Drawing.Point(224, 100)
        Me.btnuEyeMapping.Name = "btnuEyeMapping"
        Me.btnuEyeMapping.Size = New System.Drawing.Size(96, 23)
        Me.btnuEyeMapping.TabIndex = 47
        Me.btnuEyeMapping.Text = "uEye Mapping"
        '
        'rbuEye
        '
        Me.rbuEye.Location = New System.Drawing.Point(16, 100)
        Me.rbuEye.Name = "rbuEye"
        Me.rbuEye.Size = New System.Drawing.Size(184, 24)
        Me.rbuEye.TabIndex = 46
        Me.rbuEye.Text = "uEye (IDS) Camera"
        Me.ToolTip1.SetToolTip(Me.rbuEye, "Select this if you are using the Pleora 2 or 6 camera interface).")
        '
        'btnDSMapping
        '
        Me.btnDSMapping.Location = New System.Drawing.Point(224, 72)
        Me.btnDSMapping.Name = "btnDSMapping"
        Me.btnDSMapping.Size = New System.Drawing.Size(96, 23)
        Me.btnDSMapping.TabIndex = 45
        Me.btnDSMapping.Text = "DS Mapping"
        '
        'btnSelectConfig
        '
        Me.btnSelectConfig.Location = New System.Drawing.Point(328, 152)
        Me.btnSelectConfig.Name = "btnSelectConfig"
        Me.btnSelectConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectConfig.TabIndex = 44
        Me.btnSelectConfig.Text = "Browse"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(32, 152)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 16)
        Me.Label14.TabIndex = 43
        Me.Label14.Text = "Custom Config"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCustomConfig
        '
        Me.txtCustomConfig.Location = New System.Drawing.Point(112, 152)
        Me.txtCustomConfig.Name = "txtCustomConfig"
        Me.txtCustomConfig.Size = New System.Drawing.Size(208, 20)
        Me.txtCustomConfig.TabIndex = 42
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(72, 216)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(392, 16)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "Time (in sec) to wait for camera hardware to become available (-1 = nowait)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWaitTime
        '
        Me.txtWaitTime.Location = New System.Drawing.Point(16, 216)
        Me.txtWaitTime.Name = "txtWaitTime"
        Me.txtWaitTime.Size = New System.Drawing.Size(48, 20)
        Me.txtWaitTime.TabIndex = 40
        Me.txtWaitTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtWaitTime, "Time in seconds to wait for camera hardware to become available when PV starts up" & _
                ".")
        '
        'chkForceColor
        '
        Me.chkForceColor.Location = New System.Drawing.Point(16, 184)
        Me.chkForceColor.Name = "chkForceColor"
        Me.chkForceColor.Size = New System.Drawing.Size(240, 24)
        Me.chkForceColor.TabIndex = 39
        Me.chkForceColor.Text = "Force all buffers to be color."
        '
        'lblH
        '
        Me.lblH.Location = New System.Drawing.Point(280, 32)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(24, 16)
        Me.lblH.TabIndex = 38
        Me.lblH.Text = "H"
        Me.lblH.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(232, 32)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(24, 16)
        Me.lblWidth.TabIndex = 37
        Me.lblWidth.Text = "W"
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtFrmHeight
        '
        Me.txtFrmHeight.Location = New System.Drawing.Point(272, 48)
        Me.txtFrmHeight.Name = "txtFrmHeight"
        Me.txtFrmHeight.Size = New System.Drawing.Size(40, 20)
        Me.txtFrmHeight.TabIndex = 36
        Me.txtFrmHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtFrmWidth
        '
        Me.txtFrmWidth.Location = New System.Drawing.Point(224, 48)
        Me.txtFrmWidth.Name = "txtFrmWidth"
        Me.txtFrmWidth.Size = New System.Drawing.Size(40, 20)
        Me.txtFrmWidth.TabIndex = 35
        Me.txtFrmWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblFrameSize
        '
        Me.lblFrameSize.Location = New System.Drawing.Point(144, 52)
        Me.lblFrameSize.Name = "lblFrameSize"
        Me.lblFrameSize.Size = New System.Drawing.Size(72, 16)
        Me.lblFrameSize.TabIndex = 34
        Me.lblFrameSize.Text = "Frame Size"
        Me.lblFrameSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkScanAllCameras
        '
        Me.chkScanAllCameras.Location = New System.Drawing.Point(128, 267)
        Me.chkScanAllCameras.Name = "chkScanAllCameras"
        Me.chkScanAllCameras.Size = New System.Drawing.Size(240, 24)
        Me.chkScanAllCameras.TabIndex = 31
        Me.chkScanAllCameras.Text = "Scan unmapped cameras at startup"
        '
        'chkPromptSelect
        '
        Me.chkPromptSelect.Location = New System.Drawing.Point(128, 248)
        Me.chkPromptSelect.Name = "chkPromptSelect"
        Me.chkPromptSelect.Size = New System.Drawing.Size(240, 24)
        Me.chkPromptSelect.TabIndex = 31
        Me.chkPromptSelect.Text = "Prompt for camera selection during startup"
        '
        'btnGenie
        '
        Me.btnGenie.Location = New System.Drawing.Point(224, 128)
        Me.btnGenie.Name = "btnGenie"
        Me.btnGenie.Size = New System.Drawing.Size(96, 23)
        Me.btnGenie.TabIndex = 30
        Me.btnGenie.Text = "Genie Mapping"
        Me.btnGenie.Visible = False
        '
        'btnDetails
        '
        Me.btnDetails.Location = New System.Drawing.Point(16, 248)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(75, 23)
        Me.btnDetails.TabIndex = 29
        Me.btnDetails.Text = "Details"
        '
        'rbDirectShow
        '
        Me.rbDirectShow.Location = New System.Drawing.Point(16, 74)
        Me.rbDirectShow.Name = "rbDirectShow"
        Me.rbDirectShow.Size = New System.Drawing.Size(184, 24)
        Me.rbDirectShow.TabIndex = 28
        Me.rbDirectShow.Text = "Direct Show (USB)"
        Me.ToolTip1.SetToolTip(Me.rbDirectShow, "Select this if you are using the Pleora 2 or 6 camera interface).")
        '
        'rbCameraGenie
        '
        Me.rbCameraGenie.Location = New System.Drawing.Point(16, 128)
        Me.rbCameraGenie.Name = "rbCameraGenie"
        Me.rbCameraGenie.Size = New System.Drawing.Size(200, 24)
        Me.rbCameraGenie.TabIndex = 27
        Me.rbCameraGenie.Text = "Genie (Dalsa Ethernet Camera)"
        Me.ToolTip1.SetToolTip(Me.rbCameraGenie, "Select this if you are using the Genie Ethernet based camera hardware.")
        Me.rbCameraGenie.Visible = False
        '
        'rbCameraNone
        '
        Me.rbCameraNone.Location = New System.Drawing.Point(16, 48)
        Me.rbCameraNone.Name = "rbCameraNone"
        Me.rbCameraNone.Size = New System.Drawing.Size(128, 24)
        Me.rbCameraNone.TabIndex = 26
        Me.rbCameraNone.Text = "None (demo mode)"
        Me.ToolTip1.SetToolTip(Me.rbCameraNone, "Select this mode if no camera drivers are installed on the computer.")
        '
        'lblCameraSelect
        '
        Me.lblCameraSelect.Location = New System.Drawing.Point(16, 16)
        Me.lblCameraSelect.Name = "lblCameraSelect"
        Me.lblCameraSelect.Size = New System.Drawing.Size(400, 16)
        Me.lblCameraSelect.TabIndex = 25
        Me.lblCameraSelect.Text = "Select camera hardware to use by ObmeRel."
        '
        'WebInterface
        '
        Me.WebInterface.Controls.Add(Me.gbWebInterface)
        Me.WebInterface.Controls.Add(Me.lblWebSetup)
        Me.WebInterface.Controls.Add(Me.lblWebInterface)
        Me.WebInterface.Location = New System.Drawing.Point(4, 40)
        Me.WebInterface.Name = "WebInterface"
        Me.WebInterface.Size = New System.Drawing.Size(466, 308)
        Me.WebInterface.TabIndex = 9
        Me.WebInterface.Text = "Web Interface"
        '
        'gbWebInterface
        '
        Me.gbWebInterface.Controls.Add(Me.Label5)
        Me.gbWebInterface.Controls.Add(Me.btnSelect3)
        Me.gbWebInterface.Controls.Add(Me.btnSelect2)
        Me.gbWebInterface.Controls.Add(Me.btnSelect1)
        Me.gbWebInterface.Controls.Add(Me.txtWebI1)
        Me.gbWebInterface.Controls.Add(Me.WebI1)
        Me.gbWebInterface.Controls.Add(Me.Label3)
        Me.gbWebInterface.Controls.Add(Me.txtWebI2)
        Me.gbWebInterface.Controls.Add(Me.Label4)
        Me.gbWebInterface.Controls.Add(Me.txtWebI3)
        Me.gbWebInterface.Location = New System.Drawing.Point(24, 96)
        Me.gbWebInterface.Name = "gbWebInterface"
        Me.gbWebInterface.Size = New System.Drawing.Size(424, 120)
        Me.gbWebInterface.TabIndex = 8
        Me.gbWebInterface.TabStop = False
        Me.gbWebInterface.Text = "Guidance Web Panel Setup "
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(32, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(320, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "(i.e. 'ROMDISK/web/Opr/master/masterfs.html')"
        '
        'btnSelect3
        '
        Me.btnSelect3.Location = New System.Drawing.Point(360, 72)
        Me.btnSelect3.Name = "btnSelect3"
        Me.btnSelect3.Size = New System.Drawing.Size(56, 21)
        Me.btnSelect3.TabIndex = 10
        Me.btnSelect3.Text = "Select"
        '
        'btnSelect2
        '
        Me.btnSelect2.Location = New System.Drawing.Point(360, 48)
        Me.btnSelect2.Name = "btnSelect2"
        Me.btnSelect2.Size = New System.Drawing.Size(56, 21)
        Me.btnSelect2.TabIndex = 9
        Me.btnSelect2.Text = "Select"
        '
        'btnSelect1
        '
        Me.btnSelect1.Location = New System.Drawing.Point(360, 24)
        Me.btnSelect1.Name = "btnSelect1"
        Me.btnSelect1.Size = New System.Drawing.Size(56, 21)
        Me.btnSelect1.TabIndex = 8
        Me.btnSelect1.Text = "Select"
        '
        'txtWebI1
        '
        Me.txtWebI1.Location = New System.Drawing.Point(32, 24)
        Me.txtWebI1.Name = "txtWebI1"
        Me.txtWebI1.Size = New System.Drawing.Size(320, 20)
        Me.txtWebI1.TabIndex = 3
        '
        'WebI1
        '
        Me.WebI1.Location = New System.Drawing.Point(8, 24)
        Me.WebI1.Name = "WebI1"
        Me.WebI1.Size = New System.Drawing.Size(16, 23)
        Me.WebI1.TabIndex = 2
        Me.WebI1.Text = "1."
        Me.WebI1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 23)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "2."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWebI2
        '
        Me.txtWebI2.Location = New System.Drawing.Point(32, 48)
        Me.txtWebI2.Name = "txtWebI2"
        Me.txtWebI2.Size = New System.Drawing.Size(320, 20)
        Me.txtWebI2.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 23)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "3."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWebI3
        '
        Me.txtWebI3.Location = New System.Drawing.Point(32, 72)
        Me.txtWebI3.Name = "txtWebI3"
        Me.txtWebI3.Size = New System.Drawing.Size(320, 20)
        Me.txtWebI3.TabIndex = 5
        '
        'lblWebSetup
        '
        Me.lblWebSetup.BackColor = System.Drawing.SystemColors.Info
        Me.lblWebSetup.Location = New System.Drawing.Point(24, 56)
        Me.lblWebSetup.Name = "lblWebSetup"
        Me.lblWebSetup.Size = New System.Drawing.Size(424, 32)
        Me.lblWebSetup.TabIndex = 1
        Me.lblWebSetup.Text = "Specify the URL for each web panel.  URLs that do not contain 'http' will automati" & _
            "cally use the Client IP address when opening the page."
        '
        'lblWebInterface
        '
        Me.lblWebInterface.BackColor = System.Drawing.SystemColors.Info
        Me.lblWebInterface.Location = New System.Drawing.Point(24, 8)
        Me.lblWebInterface.Name = "lblWebInterface"
        Me.lblWebInterface.Size = New System.Drawing.Size(424, 40)
        Me.lblWebInterface.TabIndex = 0
        Me.lblWebInterface.Text = "Up to 3 web panel controls can be used within ObmeRel environment.  These co" & _
            "ntrols provide a convenient way to display controller web pages (i.e. Operator C" & _
            "ontrol Panels)."
        '
        'ClientSettings
        '
        Me.ClientSettings.Controls.Add(Me.Label6)
        Me.ClientSettings.Controls.Add(Me.lblIpDescription)
        Me.ClientSettings.Controls.Add(Me.lblIpAddress)
        Me.ClientSettings.Controls.Add(Me.txtIpAddress)
        Me.ClientSettings.Location = New System.Drawing.Point(4, 40)
        Me.ClientSettings.Name = "ClientSettings"
        Me.ClientSettings.Size = New System.Drawing.Size(466, 308)
        Me.ClientSettings.TabIndex = 5
        Me.ClientSettings.Text = "Client Settings"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(112, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(256, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "(i.e. '192.168.0.1')"
        '
        'lblIpDescription
        '
        Me.lblIpDescription.Location = New System.Drawing.Point(24, 16)
        Me.lblIpDescription.Name = "lblIpDescription"
        Me.lblIpDescription.Size = New System.Drawing.Size(392, 23)
        Me.lblIpDescription.TabIndex = 11
        Me.lblIpDescription.Text = "Enter the IP address of the controller that will be used for integrated web pages" & _
            " and for the camera calibration process."
        Me.lblIpDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIpAddress
        '
        Me.lblIpAddress.Location = New System.Drawing.Point(16, 56)
        Me.lblIpAddress.Name = "lblIpAddress"
        Me.lblIpAddress.Size = New System.Drawing.Size(88, 23)
        Me.lblIpAddress.TabIndex = 10
        Me.lblIpAddress.Text = "IP Address:"
        Me.lblIpAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIpAddress
        '
        Me.txtIpAddress.Location = New System.Drawing.Point(112, 56)
        Me.txtIpAddress.Name = "txtIpAddress"
        Me.txtIpAddress.Size = New System.Drawing.Size(256, 20)
        Me.txtIpAddress.TabIndex = 9
        '
        'AcquireSe
        '
        Me.AcquireSe.Controls.Add(Me.lblAcquireExample)
        Me.AcquireSe.Controls.Add(Me.lblAcquireExt)
        Me.AcquireSe.Controls.Add(Me.lblTimestampExample)
        Me.AcquireSe.Controls.Add(Me.lblTimestampFormat)
        Me.AcquireSe.Controls.Add(Me.lblAcquirePrefix)
        Me.AcquireSe.Controls.Add(Me.txtTimestampExample)
        Me.AcquireSe.Controls.Add(Me.txtTimestampFormat)
        Me.AcquireSe.Controls.Add(Me.txtAcquirePrefix)
        Me.AcquireSe.Controls.Add(Me.lblAcquirePath)
        Me.AcquireSe.Controls.Add(Me.Label1)
        Me.AcquireSe.Controls.Add(Me.btnAcquireSelect)
        Me.AcquireSe.Controls.Add(Me.txtAcquirePath)
        Me.AcquireSe.Location = New System.Drawing.Point(4, 40)
        Me.AcquireSe.Name = "AcquireSe"
        Me.AcquireSe.Size = New System.Drawing.Size(466, 308)
        Me.AcquireSe.TabIndex = 6
        Me.AcquireSe.Text = "Acquire"
        Me.AcquireSe.ToolTipText = "Set Acquire Options"
        '
        'lblAcquireExample
        '
        Me.lblAcquireExample.Location = New System.Drawing.Point(64, 96)
        Me.lblAcquireExample.Name = "lblAcquireExample"
        Me.lblAcquireExample.Size = New System.Drawing.Size(96, 16)
        Me.lblAcquireExample.TabIndex = 29
        Me.lblAcquireExample.Text = "(example: 'image')"
        '
        'lblAcquireExt
        '
        Me.lblAcquireExt.Location = New System.Drawing.Point(142, 68)
        Me.lblAcquireExt.Name = "lblAcquireExt"
        Me.lblAcquireExt.Size = New System.Drawing.Size(121, 24)
        Me.lblAcquireExt.TabIndex = 28
        Me.lblAcquireExt.Text = ".bmp/.png/.jpg"
        Me.lblAcquireExt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTimestampExample
        '
        Me.lblTimestampExample.Location = New System.Drawing.Point(24, 143)
        Me.lblTimestampExample.Name = "lblTimestampExample"
        Me.lblTimestampExample.Size = New System.Drawing.Size(90, 25)
        Me.lblTimestampExample.TabIndex = 27
        Me.lblTimestampExample.Text = "Example"
        Me.lblTimestampExample.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTimestampFormat
        '
        Me.lblTimestampFormat.Location = New System.Drawing.Point(24, 119)
        Me.lblTimestampFormat.Name = "lblTimestampFormat"
        Me.lblTimestampFormat.Size = New System.Drawing.Size(99, 25)
        Me.lblTimestampFormat.TabIndex = 27
        Me.lblTimestampFormat.Text = "Timestamp format"
        Me.lblTimestampFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAcquirePrefix
        '
        Me.lblAcquirePrefix.Location = New System.Drawing.Point(24, 72)
        Me.lblAcquirePrefix.Name = "lblAcquirePrefix"
        Me.lblAcquirePrefix.Size = New System.Drawing.Size(40, 16)
        Me.lblAcquirePrefix.TabIndex = 27
        Me.lblAcquirePrefix.Text = "Prefix"
        Me.lblAcquirePrefix.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTimestampExample
        '
        Me.txtTimestampExample.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTimestampExample.Location = New System.Drawing.Point(124, 148)
        Me.txtTimestampExample.Name = "txtTimestampExample"
        Me.txtTimestampExample.ReadOnly = True
        Me.txtTimestampExample.Size = New System.Drawing.Size(204, 20)
        Me.txtTimestampExample.TabIndex = 26
        '
        'txtTimestampFormat
        '
        Me.txtTimestampFormat.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTimestampFormat.Location = New System.Drawing.Point(124, 122)
        Me.txtTimestampFormat.Name = "txtTimestampFormat"
        Me.txtTimestampFormat.Size = New System.Drawing.Size(204, 20)
        Me.txtTimestampFormat.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.txtTimestampFormat, resources.GetString("txtTimestampFormat.ToolTip"))
        '
        'txtAcquirePrefix
        '
        Me.txtAcquirePrefix.Location = New System.Drawing.Point(64, 72)
        Me.txtAcquirePrefix.Name = "txtAcquirePrefix"
        Me.txtAcquirePrefix.Size = New System.Drawing.Size(72, 20)
        Me.txtAcquirePrefix.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.txtAcquirePrefix, "Enter a prefix used for generating or playing back images stored on disk.  The pre" & _
                "fix will automatically have numeric values append starting at '0000'.")
        '
        'lblAcquirePath
        '
        Me.lblAcquirePath.Location = New System.Drawing.Point(24, 48)
        Me.lblAcquirePath.Name = "lblAcquirePath"
        Me.lblAcquirePath.Size = New System.Drawing.Size(40, 16)
        Me.lblAcquirePath.TabIndex = 25
        Me.lblAcquirePath.Text = "Path:"
        Me.lblAcquirePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 16)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Configuration when acquire mode is set to Record or Playback."
        '
        'btnAcquireSelect
        '
        Me.btnAcquireSelect.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAcquireSelect.Location = New System.Drawing.Point(384, 48)
        Me.btnAcquireSelect.Name = "btnAcquireSelect"
        Me.btnAcquireSelect.Size = New System.Drawing.Size(24, 20)
        Me.btnAcquireSelect.TabIndex = 22
        Me.btnAcquireSelect.Text = "..."
        '
        'txtAcquirePath
        '
        Me.txtAcquirePath.Location = New System.Drawing.Point(64, 48)
        Me.txtAcquirePath.Name = "txtAcquirePath"
        Me.txtAcquirePath.Size = New System.Drawing.Size(312, 20)
        Me.txtAcquirePath.TabIndex = 21
        '
        'Layouts
        '
        Me.Layouts.Controls.Add(Me.gbCal)
        Me.Layouts.Controls.Add(Me.gbEdit)
        Me.Layouts.Controls.Add(Me.gbRun)
        Me.Layouts.Location = New System.Drawing.Point(4, 40)
        Me.Layouts.Name = "Layouts"
        Me.Layouts.Size = New System.Drawing.Size(466, 308)
        Me.Layouts.TabIndex = 10
        Me.Layouts.Text = "Layouts"
        '
        'gbCal
        '
        Me.gbCal.Controls.Add(Me.btnCurrentCal)
        Me.gbCal.Controls.Add(Me.Label12)
        Me.gbCal.Controls.Add(Me.Label10)
        Me.gbCal.Controls.Add(Me.Label11)
        Me.gbCal.Controls.Add(Me.btnSelCal)
        Me.gbCal.Controls.Add(Me.txtLayoutCal)
        Me.gbCal.Controls.Add(Me.cbZoomCal)
        Me.gbCal.Controls.Add(Me.txtHeightCal)
        Me.gbCal.Controls.Add(Me.txtWidthCal)
        Me.gbCal.Controls.Add(Me.txtXposCal)
        Me.gbCal.Controls.Add(Me.txtYposCal)
        Me.gbCal.Controls.Add(Me.Label22)
        Me.gbCal.Location = New System.Drawing.Point(8, 200)
        Me.gbCal.Name = "gbCal"
        Me.gbCal.Size = New System.Drawing.Size(456, 96)
        Me.gbCal.TabIndex = 2
        Me.gbCal.TabStop = False
        Me.gbCal.Text = "Calibration Layout"
        '
        'btnCurrentCal
        '
        Me.btnCurrentCal.Location = New System.Drawing.Point(80, 16)
        Me.btnCurrentCal.Name = "btnCurrentCal"
        Me.btnCurrentCal.Size = New System.Drawing.Size(80, 23)
        Me.btnCurrentCal.TabIndex = 20
        Me.btnCurrentCal.Text = "Current"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Size (W,H)"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(224, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(144, 16)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Layout Filename"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(168, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 16)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Zoom"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnSelCal
        '
        Me.btnSelCal.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelCal.Location = New System.Drawing.Point(424, 40)
        Me.btnSelCal.Name = "btnSelCal"
        Me.btnSelCal.Size = New System.Drawing.Size(24, 23)
        Me.btnSelCal.TabIndex = 14
        Me.btnSelCal.Text = "..."
        '
        'txtLayoutCal
        '
        Me.txtLayoutCal.Location = New System.Drawing.Point(224, 40)
        Me.txtLayoutCal.Name = "txtLayoutCal"
        Me.txtLayoutCal.Size = New System.Drawing.Size(192, 20)
        Me.txtLayoutCal.TabIndex = 13
        '
        'cbZoomCal
        '
        Me.cbZoomCal.Items.AddRange(New Object() {".5", ".75", "1", "1.5", "2", "4"})
        Me.cbZoomCal.Location = New System.Drawing.Point(168, 40)
        Me.cbZoomCal.Name = "cbZoomCal"
        Me.cbZoomCal.Size = New System.Drawing.Size(48, 21)
        Me.cbZoomCal.TabIndex = 12
        '
        'txtHeightCal
        '
        Me.txtHeightCal.Location = New System.Drawing.Point(120, 40)
        Me.txtHeightCal.Name = "txtHeightCal"
        Me.txtHeightCal.Size = New System.Drawing.Size(40, 20)
        Me.txtHeightCal.TabIndex = 1
        Me.txtHeightCal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtWidthCal
        '
        Me.txtWidthCal.Location = New System.Drawing.Point(80, 40)
        Me.txtWidthCal.Name = "txtWidthCal"
        Me.txtWidthCal.Size = New System.Drawing.Size(40, 20)
        Me.txtWidthCal.TabIndex = 0
        Me.txtWidthCal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtXposCal
        '
        Me.txtXposCal.Location = New System.Drawing.Point(80, 64)
        Me.txtXposCal.Name = "txtXposCal"
        Me.txtXposCal.Size = New System.Drawing.Size(40, 20)
        Me.txtXposCal.TabIndex = 23
        Me.txtXposCal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtYposCal
        '
        Me.txtYposCal.Location = New System.Drawing.Point(120, 64)
        Me.txtYposCal.Name = "txtYposCal"
        Me.txtYposCal.Size = New System.Drawing.Size(40, 20)
        Me.txtYposCal.TabIndex = 24
        Me.txtYposCal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 64)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(56, 16)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Pos (X,Y)"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbEdit
        '
        Me.gbEdit.Controls.Add(Me.Label21)
        Me.gbEdit.Controls.Add(Me.Label9)
        Me.gbEdit.Controls.Add(Me.Label7)
        Me.gbEdit.Controls.Add(Me.Label8)
        Me.gbEdit.Controls.Add(Me.btnSelEdit)
        Me.gbEdit.Controls.Add(Me.txtLayoutEdit)
        Me.gbEdit.Controls.Add(Me.cbZoomEdit)
        Me.gbEdit.Controls.Add(Me.txtHeightEdit)
        Me.gbEdit.Controls.Add(Me.txtWidthEdit)
        Me.gbEdit.Controls.Add(Me.btnCurrentEdit)
        Me.gbEdit.Controls.Add(Me.txtYposEdit)
        Me.gbEdit.Controls.Add(Me.txtXposEdit)
        Me.gbEdit.Location = New System.Drawing.Point(8, 8)
        Me.gbEdit.Name = "gbEdit"
        Me.gbEdit.Size = New System.Drawing.Size(456, 96)
        Me.gbEdit.TabIndex = 1
        Me.gbEdit.TabStop = False
        Me.gbEdit.Text = "Edit Layout"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(16, 64)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(56, 16)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "Pos (X,Y)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Size (W,H)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(224, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(144, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Layout Filename"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(168, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Zoom"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnSelEdit
        '
        Me.btnSelEdit.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelEdit.Location = New System.Drawing.Point(424, 40)
        Me.btnSelEdit.Name = "btnSelEdit"
        Me.btnSelEdit.Size = New System.Drawing.Size(24, 23)
        Me.btnSelEdit.TabIndex = 14
        Me.btnSelEdit.Text = "..."
        '
        'txtLayoutEdit
        '
        Me.txtLayoutEdit.Location = New System.Drawing.Point(224, 40)
        Me.txtLayoutEdit.Name = "txtLayoutEdit"
        Me.txtLayoutEdit.Size = New System.Drawing.Size(192, 20)
        Me.txtLayoutEdit.TabIndex = 13
        '
        'cbZoomEdit
        '
        Me.cbZoomEdit.Items.AddRange(New Object() {".5", ".75", "1", "1.5", "2", "4"})
        Me.cbZoomEdit.Location = New System.Drawing.Point(168, 40)
        Me.cbZoomEdit.Name = "cbZoomEdit"
        Me.cbZoomEdit.Size = New System.Drawing.Size(48, 21)
        Me.cbZoomEdit.TabIndex = 12
        '
        'txtHeightEdit
        '
        Me.txtHeightEdit.Location = New System.Drawing.Point(120, 40)
        Me.txtHeightEdit.Name = "txtHeightEdit"
        Me.txtHeightEdit.Size = New System.Drawing.Size(40, 20)
        Me.txtHeightEdit.TabIndex = 1
        Me.txtHeightEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtWidthEdit
        '
        Me.txtWidthEdit.Location = New System.Drawing.Point(80, 40)
        Me.txtWidthEdit.Name = "txtWidthEdit"
        Me.txtWidthEdit.Size = New System.Drawing.Size(40, 20)
        Me.txtWidthEdit.TabIndex = 0
        Me.txtWidthEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCurrentEdit
        '
        Me.btnCurrentEdit.Location = New System.Drawing.Point(80, 16)
        Me.btnCurrentEdit.Name = "btnCurrentEdit"
        Me.btnCurrentEdit.Size = New System.Drawing.Size(80, 23)
        Me.btnCurrentEdit.TabIndex = 19
        Me.btnCurrentEdit.Text = "Current"
        '
        'txtYposEdit
        '
        Me.txtYposEdit.Location = New System.Drawing.Point(120, 64)
        Me.txtYposEdit.Name = "txtYposEdit"
        Me.txtYposEdit.Size = New System.Drawing.Size(40, 20)
        Me.txtYposEdit.TabIndex = 22
        Me.txtYposEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtXposEdit
        '
        Me.txtXposEdit.Location = New System.Drawing.Point(80, 64)
        Me.txtXposEdit.Name = "txtXposEdit"
        Me.txtXposEdit.Size = New System.Drawing.Size(40, 20)
        Me.txtXposEdit.TabIndex = 21
        Me.txtXposEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gbRun
        '
        Me.gbRun.Controls.Add(Me.Label20)
        Me.gbRun.Controls.Add(Me.Label19)
        Me.gbRun.Controls.Add(Me.txtYposRun)
        Me.gbRun.Controls.Add(Me.txtXposRun)
        Me.gbRun.Controls.Add(Me.btnCurrentRun)
        Me.gbRun.Controls.Add(Me.lblLayoutRun)
        Me.gbRun.Controls.Add(Me.lblZoomRun)
        Me.gbRun.Controls.Add(Me.lblWinRun)
        Me.gbRun.Controls.Add(Me.btnSelRun)
        Me.gbRun.Controls.Add(Me.txtLayoutRun)
        Me.gbRun.Controls.Add(Me.cbZoomRun)
        Me.gbRun.Controls.Add(Me.txtHeightRun)
        Me.gbRun.Controls.Add(Me.txtWidthRun)
        Me.gbRun.Location = New System.Drawing.Point(8, 104)
        Me.gbRun.Name = "gbRun"
        Me.gbRun.Size = New System.Drawing.Size(456, 96)
        Me.gbRun.TabIndex = 0
        Me.gbRun.TabStop = False
        Me.gbRun.Text = "Runtime Layout"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(168, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 16)
        Me.Label20.TabIndex = 22
        Me.Label20.Text = "-1 = center"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(16, 64)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(56, 16)
        Me.Label19.TabIndex = 21
        Me.Label19.Text = "Pos (X,Y)"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYposRun
        '
        Me.txtYposRun.Location = New System.Drawing.Point(120, 64)
        Me.txtYposRun.Name = "txtYposRun"
        Me.txtYposRun.Size = New System.Drawing.Size(40, 20)
        Me.txtYposRun.TabIndex = 20
        Me.txtYposRun.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtXposRun
        '
        Me.txtXposRun.Location = New System.Drawing.Point(80, 64)
        Me.txtXposRun.Name = "txtXposRun"
        Me.txtXposRun.Size = New System.Drawing.Size(40, 20)
        Me.txtXposRun.TabIndex = 19
        Me.txtXposRun.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCurrentRun
        '
        Me.btnCurrentRun.Location = New System.Drawing.Point(80, 12)
        Me.btnCurrentRun.Name = "btnCurrentRun"
        Me.btnCurrentRun.Size = New System.Drawing.Size(80, 24)
        Me.btnCurrentRun.TabIndex = 18
        Me.btnCurrentRun.Text = "Current"
        '
        'lblLayoutRun
        '
        Me.lblLayoutRun.Location = New System.Drawing.Point(224, 24)
        Me.lblLayoutRun.Name = "lblLayoutRun"
        Me.lblLayoutRun.Size = New System.Drawing.Size(144, 16)
        Me.lblLayoutRun.TabIndex = 17
        Me.lblLayoutRun.Text = "Layout Filename"
        Me.lblLayoutRun.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblZoomRun
        '
        Me.lblZoomRun.Location = New System.Drawing.Point(168, 24)
        Me.lblZoomRun.Name = "lblZoomRun"
        Me.lblZoomRun.Size = New System.Drawing.Size(40, 16)
        Me.lblZoomRun.TabIndex = 16
        Me.lblZoomRun.Text = "Zoom"
        Me.lblZoomRun.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblWinRun
        '
        Me.lblWinRun.Location = New System.Drawing.Point(8, 40)
        Me.lblWinRun.Name = "lblWinRun"
        Me.lblWinRun.Size = New System.Drawing.Size(64, 16)
        Me.lblWinRun.TabIndex = 15
        Me.lblWinRun.Text = "Size (W,H)"
        Me.lblWinRun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSelRun
        '
        Me.btnSelRun.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelRun.Location = New System.Drawing.Point(424, 40)
        Me.btnSelRun.Name = "btnSelRun"
        Me.btnSelRun.Size = New System.Drawing.Size(24, 23)
        Me.btnSelRun.TabIndex = 14
        Me.btnSelRun.Text = "..."
        '
        'txtLayoutRun
        '
        Me.txtLayoutRun.Location = New System.Drawing.Point(224, 40)
        Me.txtLayoutRun.Name = "txtLayoutRun"
        Me.txtLayoutRun.Size = New System.Drawing.Size(192, 20)
        Me.txtLayoutRun.TabIndex = 13
        '
        'cbZoomRun
        '
        Me.cbZoomRun.Items.AddRange(New Object() {".5", ".75", "1", "1.5", "2", "4"})
        Me.cbZoomRun.Location = New System.Drawing.Point(168, 40)
        Me.cbZoomRun.Name = "cbZoomRun"
        Me.cbZoomRun.Size = New System.Drawing.Size(48, 21)
        Me.cbZoomRun.TabIndex = 12
        '
        'txtHeightRun
        '
        Me.txtHeightRun.Location = New System.Drawing.Point(120, 40)
        Me.txtHeightRun.Name = "txtHeightRun"
        Me.txtHeightRun.Size = New System.Drawing.Size(40, 20)
        Me.txtHeightRun.TabIndex = 1
        Me.txtHeightRun.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtWidthRun
        '
        Me.txtWidthRun.Location = New System.Drawing.Point(80, 40)
        Me.txtWidthRun.Name = "txtWidthRun"
        Me.txtWidthRun.Size = New System.Drawing.Size(40, 20)
        Me.txtWidthRun.TabIndex = 0
        Me.txtWidthRun.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UserAccess
        '
        Me.UserAccess.Controls.Add(Me.Label17)
        Me.UserAccess.Controls.Add(Me.btnChangePassword)
        Me.UserAccess.Controls.Add(Me.Label16)
        Me.UserAccess.Controls.Add(Me.txtPassword)
        Me.UserAccess.Controls.Add(Me.Label15)
        Me.UserAccess.Location = New System.Drawing.Point(4, 40)
        Me.UserAccess.Name = "UserAccess"
        Me.UserAccess.Size = New System.Drawing.Size(466, 308)
        Me.UserAccess.TabIndex = 11
        Me.UserAccess.Text = "User Access"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Info
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(32, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(368, 40)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "To change the password, enter new password and click the 'Change' button."
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnChangePassword
        '
        Me.btnChangePassword.Location = New System.Drawing.Point(328, 72)
        Me.btnChangePassword.Name = "btnChangePassword"
        Me.btnChangePassword.Size = New System.Drawing.Size(75, 23)
        Me.btnChangePassword.TabIndex = 5
        Me.btnChangePassword.Text = "Change"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 72)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 23)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Enter Password"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(112, 72)
        Me.txtPassword.Multiline = False
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Info
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(440, 40)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Set the access password for the application.  When the application is locked, this" & _
            " password is required to unlock the application."
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolOperation
        '
        Me.ToolOperation.Controls.Add(Me.Label18)
        Me.ToolOperation.Controls.Add(Me.chkResultOnNotFound)
        Me.ToolOperation.Location = New System.Drawing.Point(4, 40)
        Me.ToolOperation.Name = "ToolOperation"
        Me.ToolOperation.Size = New System.Drawing.Size(466, 308)
        Me.ToolOperation.TabIndex = 12
        Me.ToolOperation.Text = "Tool Operation"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Info
        Me.Label18.Location = New System.Drawing.Point(40, 48)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(272, 40)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "*Note: this featuer should be enabled when using the InspectList vision tool."
        '
        'chkResultOnNotFound
        '
        Me.chkResultOnNotFound.Location = New System.Drawing.Point(24, 24)
        Me.chkResultOnNotFound.Name = "chkResultOnNotFound"
        Me.chkResultOnNotFound.Size = New System.Drawing.Size(320, 24)
        Me.chkResultOnNotFound.TabIndex = 8
        Me.chkResultOnNotFound.Text = "Return results if not found (vision tool does not locate)"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnApply)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 352)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(474, 48)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Location = New System.Drawing.Point(376, 16)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 0
        Me.btnApply.Text = "Update"
        '
        'dlgPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 400)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "dlgPreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.AutoStart.ResumeLayout(False)
        Me.AutoStart.PerformLayout()
        Me.LiveVideo.ResumeLayout(False)
        Me.LiveVideo.PerformLayout()
        CType(Me.tbFrameRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResultSettings.ResumeLayout(False)
        Me.ResultSettings.PerformLayout()
        Me.VisionGraphics.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Environment.ResumeLayout(False)
        Me.gbSwitches.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.CameraHardware.ResumeLayout(False)
        Me.CameraHardware.PerformLayout()
        Me.WebInterface.ResumeLayout(False)
        Me.gbWebInterface.ResumeLayout(False)
        Me.gbWebInterface.PerformLayout()
        Me.ClientSettings.ResumeLayout(False)
        Me.ClientSettings.PerformLayout()
        Me.AcquireSe.ResumeLayout(False)
        Me.AcquireSe.PerformLayout()
        Me.Layouts.ResumeLayout(False)
        Me.gbCal.ResumeLayout(False)
        Me.gbCal.PerformLayout()
        Me.gbEdit.ResumeLayout(False)
        Me.gbEdit.PerformLayout()
        Me.gbRun.ResumeLayout(False)
        Me.gbRun.PerformLayout()
        Me.UserAccess.ResumeLayout(False)
        Me.UserAccess.PerformLayout()
        Me.ToolOperation.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
