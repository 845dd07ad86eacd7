Partial Public Class dlgRobotCalibration
    Inherits System.Windows.Forms.Form

    Friend WithEvents gbToolPos As System.Windows.Forms.GroupBox
    Friend WithEvents txtCenterX As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtCenterY As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblCenterX As System.Windows.Forms.Label
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblCenterY As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbThreshold As System.Windows.Forms.GroupBox
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents btnAutoThreshold As System.Windows.Forms.Button
    Friend WithEvents txtErrors As System.Windows.Forms.TextBox
    Friend WithEvents gbErrors As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents tbLiveVideo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbTakePicture As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbResetCalibration As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkDarkObject As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents gbSteps As System.Windows.Forms.GroupBox
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents btnLocate As System.Windows.Forms.Button
    Friend WithEvents TimerThreshold As System.Windows.Forms.Timer
    Friend WithEvents tbFileOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSaveCalibration As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblZ As System.Windows.Forms.Label
    Friend WithEvents txtZ As System.Windows.Forms.TextBox
    Friend WithEvents chkUseZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkAvgZ As System.Windows.Forms.CheckBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgRobotCalibration))
        Me.gbToolPos = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblCenterY = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.lblCenterX = New System.Windows.Forms.Label
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.txtCenterY = New System.Windows.Forms.TextBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.txtCenterX = New System.Windows.Forms.TextBox
        Me.gbThreshold = New System.Windows.Forms.GroupBox
        Me.chkDarkObject = New System.Windows.Forms.CheckBox
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnAutoThreshold = New System.Windows.Forms.Button
        Me.lblLevel = New System.Windows.Forms.Label
        Me.txtLevel = New System.Windows.Forms.TextBox
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.gbSteps = New System.Windows.Forms.GroupBox
        Me.chkAvgZ = New System.Windows.Forms.CheckBox
        Me.chkUseZ = New System.Windows.Forms.CheckBox
        Me.lblZ = New System.Windows.Forms.Label
        Me.txtZ = New System.Windows.Forms.TextBox
        Me.btnLocate = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.txtX = New System.Windows.Forms.TextBox
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtErrors = New System.Windows.Forms.TextBox
        Me.gbErrors = New System.Windows.Forms.GroupBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbLiveVideo = New System.Windows.Forms.ToolBarButton
        Me.tbTakePicture = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbFileOpen = New System.Windows.Forms.ToolBarButton
        Me.tbSaveCalibration = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbResetCalibration = New System.Windows.Forms.ToolBarButton
        Me.ilToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerThreshold = New System.Windows.Forms.Timer(Me.components)
        Me.gbToolPos.SuspendLayout()
        Me.gbThreshold.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSteps.SuspendLayout()
        Me.gbErrors.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbToolPos
        '
        Me.gbToolPos.Controls.Add(Me.Label1)
        Me.gbToolPos.Controls.Add(Me.lblCenterY)
        Me.gbToolPos.Controls.Add(Me.lblWidth)
        Me.gbToolPos.Controls.Add(Me.lblCenterX)
        Me.gbToolPos.Controls.Add(Me.txtHeight)
        Me.gbToolPos.Controls.Add(Me.txtCenterY)
        Me.gbToolPos.Controls.Add(Me.txtWidth)
        Me.gbToolPos.Controls.Add(Me.txtCenterX)
        Me.gbToolPos.Location = New System.Drawing.Point(8, 32)
        Me.gbToolPos.Name = "gbToolPos"
        Me.gbToolPos.Size = New System.Drawing.Size(280, 72)
        Me.gbToolPos.TabIndex = 0
        Me.gbToolPos.TabStop = False
        Me.gbToolPos.Text = " Tool Rectangle "
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(136, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Height"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCenterY
        '
        Me.lblCenterY.Location = New System.Drawing.Point(136, 16)
        Me.lblCenterY.Name = "lblCenterY"
        Me.lblCenterY.Size = New System.Drawing.Size(56, 23)
        Me.lblCenterY.TabIndex = 6
        Me.lblCenterY.Text = "CenterY:"
        Me.lblCenterY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(8, 40)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(56, 23)
        Me.lblWidth.TabIndex = 5
        Me.lblWidth.Text = "Width:"
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCenterX
        '
        Me.lblCenterX.Location = New System.Drawing.Point(8, 16)
        Me.lblCenterX.Name = "lblCenterX"
        Me.lblCenterX.Size = New System.Drawing.Size(56, 23)
        Me.lblCenterX.TabIndex = 4
        Me.lblCenterX.Text = "Center X:"
        Me.lblCenterX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(200, 40)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(56, 20)
        Me.txtHeight.TabIndex = 3
        Me.txtHeight.Text = ""
        '
        'txtCenterY
        '
        Me.txtCenterY.Location = New System.Drawing.Point(200, 16)
        Me.txtCenterY.Name = "txtCenterY"
        Me.txtCenterY.Size = New System.Drawing.Size(56, 20)
        Me.txtCenterY.TabIndex = 1
        Me.txtCenterY.Text = ""
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(72, 40)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(56, 20)
        Me.txtWidth.TabIndex = 2
        Me.txtWidth.Text = ""
        '
        'txtCenterX
        '
        Me.txtCenterX.Location = New System.Drawing.Point(72, 16)
        Me.txtCenterX.Name = "txtCenterX"
        Me.txtCenterX.Size = New System.Drawing.Size(56, 20)
        Me.txtCenterX.TabIndex = 0
        Me.txtCenterX.Text = ""
        '
        'gbThreshold
        '
        Me.gbThreshold.Controls.Add(Me.chkDarkObject)
        Me.gbThreshold.Controls.Add(Me.btnPreview)
        Me.gbThreshold.Controls.Add(Me.btnAutoThreshold)
        Me.gbThreshold.Controls.Add(Me.lblLevel)
        Me.gbThreshold.Controls.Add(Me.txtLevel)
        Me.gbThreshold.Controls.Add(Me.TrackBar1)
        Me.gbThreshold.Location = New System.Drawing.Point(8, 112)
        Me.gbThreshold.Name = "gbThreshold"
        Me.gbThreshold.Size = New System.Drawing.Size(280, 96)
        Me.gbThreshold.TabIndex = 1
        Me.gbThreshold.TabStop = False
        Me.gbThreshold.Text = " Threshhold"
        '
        'chkDarkObject
        '
        Me.chkDarkObject.Location = New System.Drawing.Point(209, 54)
        Me.chkDarkObject.Name = "chkDarkObject"
        Me.chkDarkObject.Size = New System.Drawing.Size(56, 32)
        Me.chkDarkObject.TabIndex = 3
        Me.chkDarkObject.Text = "Dark Target"
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(210, 16)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(56, 23)
        Me.btnPreview.TabIndex = 2
        Me.btnPreview.Text = "Preview"
        '
        'btnAutoThreshold
        '
        Me.btnAutoThreshold.Location = New System.Drawing.Point(144, 16)
        Me.btnAutoThreshold.Name = "btnAutoThreshold"
        Me.btnAutoThreshold.Size = New System.Drawing.Size(56, 23)
        Me.btnAutoThreshold.TabIndex = 1
        Me.btnAutoThreshold.Text = "Auto"
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(8, 16)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(56, 23)
        Me.lblLevel.TabIndex = 7
        Me.lblLevel.Text = "Level:"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(72, 16)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(56, 20)
        Me.txtLevel.TabIndex = 0
        Me.txtLevel.Text = ""
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(16, 48)
        Me.TrackBar1.Maximum = 255
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TrackBar1.Size = New System.Drawing.Size(184, 45)
        Me.TrackBar1.TabIndex = 9
        Me.TrackBar1.TickFrequency = 32
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'gbSteps
        '
        Me.gbSteps.Controls.Add(Me.chkAvgZ)
        Me.gbSteps.Controls.Add(Me.chkUseZ)
        Me.gbSteps.Controls.Add(Me.lblZ)
        Me.gbSteps.Controls.Add(Me.txtZ)
        Me.gbSteps.Controls.Add(Me.btnLocate)
        Me.gbSteps.Controls.Add(Me.btnPrevious)
        Me.gbSteps.Controls.Add(Me.btnNext)
        Me.gbSteps.Controls.Add(Me.btnCancel)
        Me.gbSteps.Controls.Add(Me.lblInfo)
        Me.gbSteps.Controls.Add(Me.lblY)
        Me.gbSteps.Controls.Add(Me.lblX)
        Me.gbSteps.Controls.Add(Me.lblFields)
        Me.gbSteps.Controls.Add(Me.txtX)
        Me.gbSteps.Controls.Add(Me.txtY)
        Me.gbSteps.Location = New System.Drawing.Point(8, 216)
        Me.gbSteps.Name = "gbSteps"
        Me.gbSteps.Size = New System.Drawing.Size(280, 208)
        Me.gbSteps.TabIndex = 2
        Me.gbSteps.TabStop = False
        Me.gbSteps.Text = " Step By Step "
        '
        'chkAvgZ
        '
        Me.chkAvgZ.Location = New System.Drawing.Point(96, 152)
        Me.chkAvgZ.Name = "chkAvgZ"
        Me.chkAvgZ.Size = New System.Drawing.Size(64, 16)
        Me.chkAvgZ.TabIndex = 31
        Me.chkAvgZ.Text = "Avg Z"
        '
        'chkUseZ
        '
        Me.chkUseZ.Location = New System.Drawing.Point(32, 152)
        Me.chkUseZ.Name = "chkUseZ"
        Me.chkUseZ.Size = New System.Drawing.Size(56, 16)
        Me.chkUseZ.TabIndex = 30
        Me.chkUseZ.Text = "Use Z"
        '
        'lblZ
        '
        Me.lblZ.Enabled = False
        Me.lblZ.Location = New System.Drawing.Point(216, 136)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(40, 16)
        Me.lblZ.TabIndex = 29
        Me.lblZ.Text = "Z"
        Me.lblZ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtZ
        '
        Me.txtZ.Enabled = False
        Me.txtZ.Location = New System.Drawing.Point(208, 152)
        Me.txtZ.Name = "txtZ"
        Me.txtZ.Size = New System.Drawing.Size(56, 20)
        Me.txtZ.TabIndex = 28
        Me.txtZ.Text = ""
        Me.txtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnLocate
        '
        Me.btnLocate.Enabled = False
        Me.btnLocate.Location = New System.Drawing.Point(16, 110)
        Me.btnLocate.Name = "btnLocate"
        Me.btnLocate.Size = New System.Drawing.Size(75, 24)
        Me.btnLocate.TabIndex = 27
        Me.btnLocate.Text = "Locate"
        '
        'btnPrevious
        '
        Me.btnPrevious.Enabled = False
        Me.btnPrevious.Location = New System.Drawing.Point(16, 176)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(75, 24)
        Me.btnPrevious.TabIndex = 26
        Me.btnPrevious.Text = "Test Current"
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(104, 176)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 24)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "Start New"
        '
        'btnCancel
        '
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(192, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Gainsboro
        Me.lblInfo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(8, 16)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(264, 80)
        Me.lblInfo.TabIndex = 23
        Me.lblInfo.Text = "Step by Step Calibration"
        '
        'lblY
        '
        Me.lblY.Enabled = False
        Me.lblY.Location = New System.Drawing.Point(216, 96)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(40, 16)
        Me.lblY.TabIndex = 22
        Me.lblY.Text = "Y"
        Me.lblY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblX
        '
        Me.lblX.Enabled = False
        Me.lblX.Location = New System.Drawing.Point(152, 96)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(40, 16)
        Me.lblX.TabIndex = 21
        Me.lblX.Text = "X"
        Me.lblX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblFields
        '
        Me.lblFields.Enabled = False
        Me.lblFields.Location = New System.Drawing.Point(104, 114)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(40, 16)
        Me.lblFields.TabIndex = 19
        Me.lblFields.Text = "Vision:"
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtX
        '
        Me.txtX.Enabled = False
        Me.txtX.Location = New System.Drawing.Point(144, 112)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(56, 20)
        Me.txtX.TabIndex = 0
        Me.txtX.Text = ""
        Me.txtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtY
        '
        Me.txtY.Enabled = False
        Me.txtY.Location = New System.Drawing.Point(208, 112)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(56, 20)
        Me.txtY.TabIndex = 1
        Me.txtY.Text = ""
        Me.txtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtErrors
        '
        Me.txtErrors.Location = New System.Drawing.Point(16, 16)
        Me.txtErrors.Multiline = True
        Me.txtErrors.Name = "txtErrors"
        Me.txtErrors.ReadOnly = True
        Me.txtErrors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrors.Size = New System.Drawing.Size(248, 56)
        Me.txtErrors.TabIndex = 4
        Me.txtErrors.Text = ""
        '
        'gbErrors
        '
        Me.gbErrors.Controls.Add(Me.txtErrors)
        Me.gbErrors.Location = New System.Drawing.Point(8, 424)
        Me.gbErrors.Name = "gbErrors"
        Me.gbErrors.Size = New System.Drawing.Size(280, 80)
        Me.gbErrors.TabIndex = 5
        Me.gbErrors.TabStop = False
        Me.gbErrors.Text = "  Messages "
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(224, 512)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Done"
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbLiveVideo, Me.tbTakePicture, Me.ToolBarButton1, Me.tbFileOpen, Me.tbSaveCalibration, Me.ToolBarButton2, Me.tbResetCalibration})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilToolBar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(296, 28)
        Me.tbMain.TabIndex = 10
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
        'tbResetCalibration
        '
        Me.tbResetCalibration.ImageIndex = 2
        Me.tbResetCalibration.Tag = "FileResetCal"
        Me.tbResetCalibration.ToolTipText = "Reset calibration to default."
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
        'dlgRobotCalibration
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 542)
        Me.Controls.Add(Me.tbMain)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbErrors)
        Me.Controls.Add(Me.gbSteps)
        Me.Controls.Add(Me.gbThreshold)
        Me.Controls.Add(Me.gbToolPos)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgRobotCalibration"
        Me.Text = "Robot Vision Calibration"
        Me.gbToolPos.ResumeLayout(False)
        Me.gbThreshold.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSteps.ResumeLayout(False)
        Me.gbErrors.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
