<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UeyeUsbCameraSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkHistogram As System.Windows.Forms.CheckBox
    Friend WithEvents pGraph1 As PreciseGraph.Precise2dMultiGraph
    Friend WithEvents pGraph2 As PreciseGraph.Precise2dMultiGraph
    Friend WithEvents UeyePropertySlider1 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider2 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider3 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider4 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider5 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider6 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider7 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider8 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider9 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider10 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider11 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider12 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider13 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider14 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider15 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider16 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider17 As FenmeTix.UeyePropertySlider
    Friend WithEvents UeyePropertySlider18 As FenmeTix.UeyePropertySlider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnDone = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pGraph2 = New PreciseGraph.Precise2dMultiGraph
        Me.pGraph1 = New PreciseGraph.Precise2dMultiGraph
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkHistogram = New System.Windows.Forms.CheckBox
        Me.UeyePropertySlider1 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider2 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider3 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider4 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider5 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider6 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider7 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider8 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider9 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider10 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider11 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider12 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider13 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider14 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider15 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider16 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider17 = New FenmeTix.UeyePropertySlider
        Me.UeyePropertySlider18 = New FenmeTix.UeyePropertySlider
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(408, 792)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 11
        Me.btnDone.Text = "Done"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(328, 792)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "Start Live"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pGraph2)
        Me.Panel1.Controls.Add(Me.pGraph1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(498, 136)
        Me.Panel1.TabIndex = 25
        '
        'pGraph2
        '
        Me.pGraph2.BackColor = System.Drawing.SystemColors.Control
        Me.pGraph2.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.dmPoints
        Me.pGraph2.Location = New System.Drawing.Point(256, 8)
        Me.pGraph2.Name = "pGraph2"
        Me.pGraph2.Size = New System.Drawing.Size(232, 120)
        Me.pGraph2.TabIndex = 1
        '
        'pGraph1
        '
        Me.pGraph1.BackColor = System.Drawing.SystemColors.Control
        Me.pGraph1.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.dmPoints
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
        Me.chkHistogram.Location = New System.Drawing.Point(24, 792)
        Me.chkHistogram.Name = "chkHistogram"
        Me.chkHistogram.Size = New System.Drawing.Size(152, 24)
        Me.chkHistogram.TabIndex = 26
        Me.chkHistogram.Text = "Auto Update Histogram"
        '
        'UeyePropertySlider1
        '
        Me.UeyePropertySlider1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider1.Location = New System.Drawing.Point(0, 136)
        Me.UeyePropertySlider1.Name = "UeyePropertySlider1"
        Me.UeyePropertySlider1.PvIsExposure = False
        Me.UeyePropertySlider1.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider1.TabIndex = 27
        '
        'UeyePropertySlider2
        '
        Me.UeyePropertySlider2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider2.Location = New System.Drawing.Point(0, 172)
        Me.UeyePropertySlider2.Name = "UeyePropertySlider2"
        Me.UeyePropertySlider2.PvIsExposure = False
        Me.UeyePropertySlider2.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider2.TabIndex = 28
        '
        'UeyePropertySlider3
        '
        Me.UeyePropertySlider3.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider3.Location = New System.Drawing.Point(0, 208)
        Me.UeyePropertySlider3.Name = "UeyePropertySlider3"
        Me.UeyePropertySlider3.PvIsExposure = False
        Me.UeyePropertySlider3.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider3.TabIndex = 29
        '
        'UeyePropertySlider4
        '
        Me.UeyePropertySlider4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider4.Location = New System.Drawing.Point(0, 244)
        Me.UeyePropertySlider4.Name = "UeyePropertySlider4"
        Me.UeyePropertySlider4.PvIsExposure = False
        Me.UeyePropertySlider4.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider4.TabIndex = 30
        '
        'UeyePropertySlider5
        '
        Me.UeyePropertySlider5.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider5.Location = New System.Drawing.Point(0, 280)
        Me.UeyePropertySlider5.Name = "UeyePropertySlider5"
        Me.UeyePropertySlider5.PvIsExposure = False
        Me.UeyePropertySlider5.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider5.TabIndex = 31
        '
        'UeyePropertySlider6
        '
        Me.UeyePropertySlider6.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider6.Location = New System.Drawing.Point(0, 316)
        Me.UeyePropertySlider6.Name = "UeyePropertySlider6"
        Me.UeyePropertySlider6.PvIsExposure = False
        Me.UeyePropertySlider6.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider6.TabIndex = 32
        '
        'UeyePropertySlider7
        '
        Me.UeyePropertySlider7.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider7.Location = New System.Drawing.Point(0, 352)
        Me.UeyePropertySlider7.Name = "UeyePropertySlider7"
        Me.UeyePropertySlider7.PvIsExposure = False
        Me.UeyePropertySlider7.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider7.TabIndex = 33
        '
        'UeyePropertySlider8
        '
        Me.UeyePropertySlider8.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider8.Location = New System.Drawing.Point(0, 388)
        Me.UeyePropertySlider8.Name = "UeyePropertySlider8"
        Me.UeyePropertySlider8.PvIsExposure = False
        Me.UeyePropertySlider8.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider8.TabIndex = 34
        '
        'UeyePropertySlider9
        '
        Me.UeyePropertySlider9.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider9.Location = New System.Drawing.Point(0, 424)
        Me.UeyePropertySlider9.Name = "UeyePropertySlider9"
        Me.UeyePropertySlider9.PvIsExposure = False
        Me.UeyePropertySlider9.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider9.TabIndex = 35
        '
        'UeyePropertySlider10
        '
        Me.UeyePropertySlider10.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider10.Location = New System.Drawing.Point(0, 460)
        Me.UeyePropertySlider10.Name = "UeyePropertySlider10"
        Me.UeyePropertySlider10.PvIsExposure = False
        Me.UeyePropertySlider10.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider10.TabIndex = 36
        '
        'UeyePropertySlider11
        '
        Me.UeyePropertySlider11.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider11.Location = New System.Drawing.Point(0, 496)
        Me.UeyePropertySlider11.Name = "UeyePropertySlider11"
        Me.UeyePropertySlider11.PvIsExposure = False
        Me.UeyePropertySlider11.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider11.TabIndex = 37
        '
        'UeyePropertySlider12
        '
        Me.UeyePropertySlider12.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider12.Location = New System.Drawing.Point(0, 532)
        Me.UeyePropertySlider12.Name = "UeyePropertySlider12"
        Me.UeyePropertySlider12.PvIsExposure = False
        Me.UeyePropertySlider12.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider12.TabIndex = 38
        '
        'UeyePropertySlider13
        '
        Me.UeyePropertySlider13.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider13.Location = New System.Drawing.Point(0, 568)
        Me.UeyePropertySlider13.Name = "UeyePropertySlider13"
        Me.UeyePropertySlider13.PvIsExposure = False
        Me.UeyePropertySlider13.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider13.TabIndex = 39
        '
        'UeyePropertySlider14
        '
        Me.UeyePropertySlider14.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider14.Location = New System.Drawing.Point(0, 604)
        Me.UeyePropertySlider14.Name = "UeyePropertySlider14"
        Me.UeyePropertySlider14.PvIsExposure = False
        Me.UeyePropertySlider14.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider14.TabIndex = 40
        '
        'UeyePropertySlider15
        '
        Me.UeyePropertySlider15.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider15.Location = New System.Drawing.Point(0, 640)
        Me.UeyePropertySlider15.Name = "UeyePropertySlider15"
        Me.UeyePropertySlider15.PvIsExposure = False
        Me.UeyePropertySlider15.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider15.TabIndex = 41
        '
        'UeyePropertySlider16
        '
        Me.UeyePropertySlider16.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider16.Location = New System.Drawing.Point(0, 676)
        Me.UeyePropertySlider16.Name = "UeyePropertySlider16"
        Me.UeyePropertySlider16.PvIsExposure = False
        Me.UeyePropertySlider16.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider16.TabIndex = 42
        '
        'UeyePropertySlider17
        '
        Me.UeyePropertySlider17.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider17.Location = New System.Drawing.Point(0, 712)
        Me.UeyePropertySlider17.Name = "UeyePropertySlider17"
        Me.UeyePropertySlider17.PvIsExposure = False
        Me.UeyePropertySlider17.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider17.TabIndex = 43
        '
        'UeyePropertySlider18
        '
        Me.UeyePropertySlider18.Dock = System.Windows.Forms.DockStyle.Top
        Me.UeyePropertySlider18.Location = New System.Drawing.Point(0, 748)
        Me.UeyePropertySlider18.Name = "UeyePropertySlider18"
        Me.UeyePropertySlider18.PvIsExposure = False
        Me.UeyePropertySlider18.Size = New System.Drawing.Size(498, 36)
        Me.UeyePropertySlider18.TabIndex = 44
        '
        'UeyeUsbCameraSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 824)
        Me.Controls.Add(Me.UeyePropertySlider18)
        Me.Controls.Add(Me.UeyePropertySlider17)
        Me.Controls.Add(Me.UeyePropertySlider16)
        Me.Controls.Add(Me.UeyePropertySlider15)
        Me.Controls.Add(Me.UeyePropertySlider14)
        Me.Controls.Add(Me.UeyePropertySlider13)
        Me.Controls.Add(Me.UeyePropertySlider12)
        Me.Controls.Add(Me.UeyePropertySlider11)
        Me.Controls.Add(Me.UeyePropertySlider10)
        Me.Controls.Add(Me.UeyePropertySlider9)
        Me.Controls.Add(Me.UeyePropertySlider8)
        Me.Controls.Add(Me.UeyePropertySlider7)
        Me.Controls.Add(Me.UeyePropertySlider6)
        Me.Controls.Add(Me.UeyePropertySlider5)
        Me.Controls.Add(Me.UeyePropertySlider4)
        Me.Controls.Add(Me.UeyePropertySlider3)
        Me.Controls.Add(Me.UeyePropertySlider2)
        Me.Controls.Add(Me.UeyePropertySlider1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkHistogram)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnDone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "UeyeUsbCameraSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Camera Settings"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
