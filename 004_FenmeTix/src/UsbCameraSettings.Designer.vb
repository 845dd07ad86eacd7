Partial Public Class UsbCameraSettings
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.pBrightness = New FenmeTix.PropertySlider()
        Me.pContrast = New FenmeTix.PropertySlider()
        Me.pHue = New FenmeTix.PropertySlider()
        Me.pSaturation = New FenmeTix.PropertySlider()
        Me.pSharpness = New FenmeTix.PropertySlider()
        Me.pGamma = New FenmeTix.PropertySlider()
        Me.pColorEnable = New FenmeTix.PropertySlider()
        Me.pWhiteBalance = New FenmeTix.PropertySlider()
        Me.pBacklight = New FenmeTix.PropertySlider()
        Me.pGain = New FenmeTix.PropertySlider()
        Me.pExposure = New FenmeTix.PropertySlider()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pGraph2 = New PreciseGraph.Precise2dMultiGraph()
        Me.pGraph1 = New PreciseGraph.Precise2dMultiGraph()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkHistogram = New System.Windows.Forms.CheckBox()
        Me.pGainRed = New FenmeTix.PropertySliderRGB()
        Me.pGainGreen = New FenmeTix.PropertySliderRGB()
        Me.pGainBlue = New FenmeTix.PropertySliderRGB()
        Me.pPixelClock = New FenmeTix.PropertySlider()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(408, 704)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 11
        Me.btnDone.Text = "Done"
        '
        'pBrightness
        '
        Me.pBrightness.Dock = System.Windows.Forms.DockStyle.Top
        Me.pBrightness.Location = New System.Drawing.Point(0, 0)
        Me.pBrightness.Name = "pBrightness"
        Me.pBrightness.pvIsExposure = False
        Me.pBrightness.Size = New System.Drawing.Size(498, 40)
        Me.pBrightness.TabIndex = 13
        '
        'pContrast
        '
        Me.pContrast.Dock = System.Windows.Forms.DockStyle.Top
        Me.pContrast.Location = New System.Drawing.Point(0, 40)
        Me.pContrast.Name = "pContrast"
        Me.pContrast.pvIsExposure = False
        Me.pContrast.Size = New System.Drawing.Size(498, 40)
        Me.pContrast.TabIndex = 14
        '
        'pHue
        '
        Me.pHue.Dock = System.Windows.Forms.DockStyle.Top
        Me.pHue.Location = New System.Drawing.Point(0, 80)
        Me.pHue.Name = "pHue"
        Me.pHue.pvIsExposure = False
        Me.pHue.Size = New System.Drawing.Size(498, 40)
        Me.pHue.TabIndex = 15
        '
        'pSaturation
        '
        Me.pSaturation.Dock = System.Windows.Forms.DockStyle.Top
        Me.pSaturation.Location = New System.Drawing.Point(0, 120)
        Me.pSaturation.Name = "pSaturation"
        Me.pSaturation.pvIsExposure = False
        Me.pSaturation.Size = New System.Drawing.Size(498, 40)
        Me.pSaturation.TabIndex = 16
        '
        'pSharpness
        '
        Me.pSharpness.Dock = System.Windows.Forms.DockStyle.Top
        Me.pSharpness.Location = New System.Drawing.Point(0, 160)
        Me.pSharpness.Name = "pSharpness"
        Me.pSharpness.pvIsExposure = False
        Me.pSharpness.Size = New System.Drawing.Size(498, 40)
        Me.pSharpness.TabIndex = 17
        '
        'pGamma
        '
        Me.pGamma.Dock = System.Windows.Forms.DockStyle.Top
        Me.pGamma.Location = New System.Drawing.Point(0, 200)
        Me.pGamma.Name = "pGamma"
        Me.pGamma.pvIsExposure = False
        Me.pGamma.Size = New System.Drawing.Size(498, 40)
        Me.pGamma.TabIndex = 18
        '
        'pColorEnable
        '
        Me.pColorEnable.Dock = System.Windows.Forms.DockStyle.Top
        Me.pColorEnable.Location = New System.Drawing.Point(0, 240)
        Me.pColorEnable.Name = "pColorEnable"
        Me.pColorEnable.pvIsExposure = False
        Me.pColorEnable.Size = New System.Drawing.Size(498, 40)
        Me.pColorEnable.TabIndex = 19
        '
        'pWhiteBalance
        '
        Me.pWhiteBalance.Dock = System.Windows.Forms.DockStyle.Top
        Me.pWhiteBalance.Location = New System.Drawing.Point(0, 280)
        Me.pWhiteBalance.Name = "pWhiteBalance"
        Me.pWhiteBalance.pvIsExposure = False
        Me.pWhiteBalance.Size = New System.Drawing.Size(498, 40)
        Me.pWhiteBalance.TabIndex = 20
        '
        'pBacklight
        '
        Me.pBacklight.Dock = System.Windows.Forms.DockStyle.Top
        Me.pBacklight.Location = New System.Drawing.Point(0, 320)
        Me.pBacklight.Name = "pBacklight"
        Me.pBacklight.pvIsExposure = False
        Me.pBacklight.Size = New System.Drawing.Size(498, 40)
        Me.pBacklight.TabIndex = 21
        '
        'pGain
        '
        Me.pGain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pGain.Location = New System.Drawing.Point(0, 360)
        Me.pGain.Name = "pGain"
        Me.pGain.pvIsExposure = False
        Me.pGain.Size = New System.Drawing.Size(498, 40)
        Me.pGain.TabIndex = 22
        '
        'pExposure
        '
        Me.pExposure.Dock = System.Windows.Forms.DockStyle.Top
        Me.pExposure.Location = New System.Drawing.Point(0, 400)
        Me.pExposure.Name = "pExposure"
        Me.pExposure.pvIsExposure = True
        Me.pExposure.Size = New System.Drawing.Size(498, 40)
        Me.pExposure.TabIndex = 23
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(328, 704)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "Start Live"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pGraph2)
        Me.Panel1.Controls.Add(Me.pGraph1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 588)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(498, 136)
        Me.Panel1.TabIndex = 25
        '
        'pGraph2
        '
        Me.pGraph2.BackColor = System.Drawing.SystemColors.Control
        Me.pGraph2.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.LINE
        Me.pGraph2.Location = New System.Drawing.Point(256, 8)
        Me.pGraph2.Name = "pGraph2"
        Me.pGraph2.Size = New System.Drawing.Size(232, 120)
        Me.pGraph2.TabIndex = 1
        '
        'pGraph1
        '
        Me.pGraph1.BackColor = System.Drawing.SystemColors.Control
        Me.pGraph1.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.LINE
        Me.pGraph1.Location = New System.Drawing.Point(8, 8)
        Me.pGraph1.Name = "pGraph1"
        Me.pGraph1.Size = New System.Drawing.Size(232, 120)
        Me.pGraph1.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'chkHistogram
        '
        Me.chkHistogram.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHistogram.Location = New System.Drawing.Point(24, 704)
        Me.chkHistogram.Name = "chkHistogram"
        Me.chkHistogram.Size = New System.Drawing.Size(152, 24)
        Me.chkHistogram.TabIndex = 26
        Me.chkHistogram.Text = "Auto Update Histogram"
        '
        'pGainRed
        '
        Me.pGainRed.Dock = System.Windows.Forms.DockStyle.Top
        Me.pGainRed.Location = New System.Drawing.Point(0, 480)
        Me.pGainRed.Name = "pGainRed"
        Me.pGainRed.Size = New System.Drawing.Size(498, 36)
        Me.pGainRed.TabIndex = 27
        '
        'pGainGreen
        '
        Me.pGainGreen.Dock = System.Windows.Forms.DockStyle.Top
        Me.pGainGreen.Location = New System.Drawing.Point(0, 516)
        Me.pGainGreen.Name = "pGainGreen"
        Me.pGainGreen.Size = New System.Drawing.Size(498, 36)
        Me.pGainGreen.TabIndex = 28
        '
        'pGainBlue
        '
        Me.pGainBlue.Dock = System.Windows.Forms.DockStyle.Top
        Me.pGainBlue.Location = New System.Drawing.Point(0, 552)
        Me.pGainBlue.Name = "pGainBlue"
        Me.pGainBlue.Size = New System.Drawing.Size(498, 36)
        Me.pGainBlue.TabIndex = 29
        '
        'pPixelClock
        '
        Me.pPixelClock.Dock = System.Windows.Forms.DockStyle.Top
        Me.pPixelClock.Location = New System.Drawing.Point(0, 440)
        Me.pPixelClock.Name = "pPixelClock"
        Me.pPixelClock.pvIsExposure = False
        Me.pPixelClock.Size = New System.Drawing.Size(498, 40)
        Me.pPixelClock.TabIndex = 30
        '
        'UsbCameraSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 736)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pGainBlue)
        Me.Controls.Add(Me.pGainGreen)
        Me.Controls.Add(Me.pGainRed)
        Me.Controls.Add(Me.pPixelClock)
        Me.Controls.Add(Me.chkHistogram)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.pExposure)
        Me.Controls.Add(Me.pGain)
        Me.Controls.Add(Me.pBacklight)
        Me.Controls.Add(Me.pWhiteBalance)
        Me.Controls.Add(Me.pColorEnable)
        Me.Controls.Add(Me.pGamma)
        Me.Controls.Add(Me.pSharpness)
        Me.Controls.Add(Me.pSaturation)
        Me.Controls.Add(Me.pHue)
        Me.Controls.Add(Me.pContrast)
        Me.Controls.Add(Me.pBrightness)
        Me.Controls.Add(Me.btnDone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "UsbCameraSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Camera Settings"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents pBrightness As FenmeTix.PropertySlider
    Friend WithEvents pContrast As FenmeTix.PropertySlider
    Friend WithEvents pHue As FenmeTix.PropertySlider
    Friend WithEvents pSaturation As FenmeTix.PropertySlider
    Friend WithEvents pSharpness As FenmeTix.PropertySlider
    Friend WithEvents pGamma As FenmeTix.PropertySlider
    Friend WithEvents pColorEnable As FenmeTix.PropertySlider
    Friend WithEvents pWhiteBalance As FenmeTix.PropertySlider
    Friend WithEvents pBacklight As FenmeTix.PropertySlider
    Friend WithEvents pGain As FenmeTix.PropertySlider
    Friend WithEvents pExposure As FenmeTix.PropertySlider
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkHistogram As System.Windows.Forms.CheckBox
    Friend WithEvents pGraph1 As PreciseGraph.Precise2dMultiGraph
    Friend WithEvents pGraph2 As PreciseGraph.Precise2dMultiGraph
    Friend WithEvents pGainRed As FenmeTix.PropertySliderRGB
    Friend WithEvents pGainGreen As FenmeTix.PropertySliderRGB
    Friend WithEvents pGainBlue As FenmeTix.PropertySliderRGB
    Friend WithEvents pPixelClock As FenmeTix.PropertySlider
End Class
