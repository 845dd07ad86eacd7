<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgShowImage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblRed As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblRedValue As System.Windows.Forms.Label
    Friend WithEvents lblGreenValue As System.Windows.Forms.Label
    Friend WithEvents lblBlueValue As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblGainValue As System.Windows.Forms.Label
    Friend WithEvents lblOffsetValue As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lblExposureValue As System.Windows.Forms.Label
    Friend WithEvents gbColor As System.Windows.Forms.GroupBox
    Friend WithEvents lblExposure As System.Windows.Forms.Label
    Friend WithEvents tbRed As System.Windows.Forms.HScrollBar
    Friend WithEvents tbGreen As System.Windows.Forms.HScrollBar
    Friend WithEvents tbBlue As System.Windows.Forms.HScrollBar
    Friend WithEvents tbGain As System.Windows.Forms.HScrollBar
    Friend WithEvents tbOffset As System.Windows.Forms.HScrollBar
    Friend WithEvents tbExposure As System.Windows.Forms.HScrollBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents PGraph1 As PreciseGraph.Precise2dMultiGraph
    Friend WithEvents chkHistogram As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PGraph2 As PreciseGraph.Precise2dMultiGraph
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgShowImage))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblRed = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblRedValue = New System.Windows.Forms.Label
        Me.lblGreenValue = New System.Windows.Forms.Label
        Me.lblBlueValue = New System.Windows.Forms.Label
        Me.gbColor = New System.Windows.Forms.GroupBox
        Me.tbBlue = New System.Windows.Forms.HScrollBar
        Me.tbGreen = New System.Windows.Forms.HScrollBar
        Me.tbRed = New System.Windows.Forms.HScrollBar
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tbExposure = New System.Windows.Forms.HScrollBar
        Me.tbOffset = New System.Windows.Forms.HScrollBar
        Me.tbGain = New System.Windows.Forms.HScrollBar
        Me.lblExposureValue = New System.Windows.Forms.Label
        Me.lblExposure = New System.Windows.Forms.Label
        Me.lblOffsetValue = New System.Windows.Forms.Label
        Me.lblGainValue = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.PGraph1 = New PreciseGraph.Precise2dMultiGraph
        Me.chkHistogram = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PGraph2 = New PreciseGraph.Precise2dMultiGraph
        Me.gbColor.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(698, 485)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'lblRed
        '
        Me.lblRed.Location = New System.Drawing.Point(16, 24)
        Me.lblRed.Name = "lblRed"
        Me.lblRed.Size = New System.Drawing.Size(72, 16)
        Me.lblRed.TabIndex = 4
        Me.lblRed.Text = "Red (0-12)"
        Me.lblRed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Green (0-12)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Blue (0-12)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRedValue
        '
        Me.lblRedValue.Location = New System.Drawing.Point(296, 24)
        Me.lblRedValue.Name = "lblRedValue"
        Me.lblRedValue.Size = New System.Drawing.Size(40, 17)
        Me.lblRedValue.TabIndex = 7
        Me.lblRedValue.Text = "10"
        Me.lblRedValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGreenValue
        '
        Me.lblGreenValue.Location = New System.Drawing.Point(296, 56)
        Me.lblGreenValue.Name = "lblGreenValue"
        Me.lblGreenValue.Size = New System.Drawing.Size(40, 16)
        Me.lblGreenValue.TabIndex = 8
        Me.lblGreenValue.Text = "10"
        Me.lblGreenValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBlueValue
        '
        Me.lblBlueValue.Location = New System.Drawing.Point(296, 88)
        Me.lblBlueValue.Name = "lblBlueValue"
        Me.lblBlueValue.Size = New System.Drawing.Size(40, 16)
        Me.lblBlueValue.TabIndex = 9
        Me.lblBlueValue.Text = "10"
        Me.lblBlueValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbColor
        '
        Me.gbColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbColor.Controls.Add(Me.tbBlue)
        Me.gbColor.Controls.Add(Me.tbGreen)
        Me.gbColor.Controls.Add(Me.lblBlueValue)
        Me.gbColor.Controls.Add(Me.lblGreenValue)
        Me.gbColor.Controls.Add(Me.lblRedValue)
        Me.gbColor.Controls.Add(Me.Label2)
        Me.gbColor.Controls.Add(Me.Label1)
        Me.gbColor.Controls.Add(Me.lblRed)
        Me.gbColor.Controls.Add(Me.tbRed)
        Me.gbColor.Location = New System.Drawing.Point(8, 8)
        Me.gbColor.Name = "gbColor"
        Me.gbColor.Size = New System.Drawing.Size(344, 136)
        Me.gbColor.TabIndex = 10
        Me.gbColor.TabStop = False
        Me.gbColor.Text = " Color Gain "
        '
        'tbBlue
        '
        Me.tbBlue.LargeChange = 1
        Me.tbBlue.Location = New System.Drawing.Point(96, 88)
        Me.tbBlue.Maximum = 120
        Me.tbBlue.Name = "tbBlue"
        Me.tbBlue.Size = New System.Drawing.Size(192, 17)
        Me.tbBlue.TabIndex = 14
        '
        'tbGreen
        '
        Me.tbGreen.LargeChange = 1
        Me.tbGreen.Location = New System.Drawing.Point(96, 56)
        Me.tbGreen.Maximum = 120
        Me.tbGreen.Name = "tbGreen"
        Me.tbGreen.Size = New System.Drawing.Size(192, 17)
        Me.tbGreen.TabIndex = 13
        '
        'tbRed
        '
        Me.tbRed.LargeChange = 1
        Me.tbRed.Location = New System.Drawing.Point(96, 24)
        Me.tbRed.Maximum = 120
        Me.tbRed.Name = "tbRed"
        Me.tbRed.Size = New System.Drawing.Size(192, 17)
        Me.tbRed.TabIndex = 12
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tbExposure)
        Me.GroupBox2.Controls.Add(Me.tbOffset)
        Me.GroupBox2.Controls.Add(Me.tbGain)
        Me.GroupBox2.Controls.Add(Me.lblExposureValue)
        Me.GroupBox2.Controls.Add(Me.lblExposure)
        Me.GroupBox2.Controls.Add(Me.lblOffsetValue)
        Me.GroupBox2.Controls.Add(Me.lblGainValue)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(352, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(328, 136)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Video Gain "
        '
        'tbExposure
        '
        Me.tbExposure.LargeChange = 1
        Me.tbExposure.Location = New System.Drawing.Point(104, 96)
        Me.tbExposure.Maximum = 500
        Me.tbExposure.Minimum = 1
        Me.tbExposure.Name = "tbExposure"
        Me.tbExposure.Size = New System.Drawing.Size(168, 17)
        Me.tbExposure.TabIndex = 20
        Me.tbExposure.Value = 50
        '
        'tbOffset
        '
        Me.tbOffset.LargeChange = 1
        Me.tbOffset.Location = New System.Drawing.Point(104, 64)
        Me.tbOffset.Maximum = 127
        Me.tbOffset.Minimum = -127
        Me.tbOffset.Name = "tbOffset"
        Me.tbOffset.Size = New System.Drawing.Size(168, 17)
        Me.tbOffset.TabIndex = 19
        Me.tbOffset.Value = 50
        '
        'tbGain
        '
        Me.tbGain.LargeChange = 1
        Me.tbGain.Location = New System.Drawing.Point(104, 32)
        Me.tbGain.Maximum = 200
        Me.tbGain.Minimum = 50
        Me.tbGain.Name = "tbGain"
        Me.tbGain.Size = New System.Drawing.Size(168, 17)
        Me.tbGain.TabIndex = 18
        Me.tbGain.Value = 50
        '
        'lblExposureValue
        '
        Me.lblExposureValue.Location = New System.Drawing.Point(280, 96)
        Me.lblExposureValue.Name = "lblExposureValue"
        Me.lblExposureValue.Size = New System.Drawing.Size(40, 16)
        Me.lblExposureValue.TabIndex = 17
        Me.lblExposureValue.Text = "10"
        Me.lblExposureValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblExposure
        '
        Me.lblExposure.Location = New System.Drawing.Point(8, 96)
        Me.lblExposure.Name = "lblExposure"
        Me.lblExposure.Size = New System.Drawing.Size(80, 16)
        Me.lblExposure.TabIndex = 15
        Me.lblExposure.Text = "Exposure"
        Me.lblExposure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOffsetValue
        '
        Me.lblOffsetValue.Location = New System.Drawing.Point(280, 64)
        Me.lblOffsetValue.Name = "lblOffsetValue"
        Me.lblOffsetValue.Size = New System.Drawing.Size(40, 16)
        Me.lblOffsetValue.TabIndex = 14
        Me.lblOffsetValue.Text = "10"
        Me.lblOffsetValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGainValue
        '
        Me.lblGainValue.Location = New System.Drawing.Point(280, 32)
        Me.lblGainValue.Name = "lblGainValue"
        Me.lblGainValue.Size = New System.Drawing.Size(40, 16)
        Me.lblGainValue.TabIndex = 12
        Me.lblGainValue.Text = "10"
        Me.lblGainValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Gain (.5 - 2)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 24)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Offset (-22 to 127)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(610, 152)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 11
        Me.btnDone.Text = "Done"
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Location = New System.Drawing.Point(16, 152)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(104, 23)
        Me.btnStart.TabIndex = 12
        Me.btnStart.Text = "Display Mode"
        '
        'PGraph1
        '
        Me.PGraph1.BackColor = System.Drawing.SystemColors.Control
        Me.PGraph1.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.Define_Area
        Me.PGraph1.Location = New System.Drawing.Point(8, 8)
        Me.PGraph1.Name = "PGraph1"
        Me.PGraph1.Size = New System.Drawing.Size(344, 112)
        Me.PGraph1.TabIndex = 13
        '
        'chkHistogram
        '
        Me.chkHistogram.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkHistogram.Checked = True
        Me.chkHistogram.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHistogram.Location = New System.Drawing.Point(136, 152)
        Me.chkHistogram.Name = "chkHistogram"
        Me.chkHistogram.Size = New System.Drawing.Size(136, 24)
        Me.chkHistogram.TabIndex = 14
        Me.chkHistogram.Text = "Enable Histogram"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.btnDone)
        Me.Panel1.Controls.Add(Me.gbColor)
        Me.Panel1.Controls.Add(Me.chkHistogram)
        Me.Panel1.Controls.Add(Me.btnStart)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 616)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(698, 184)
        Me.Panel1.TabIndex = 15
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PGraph1)
        Me.Panel2.Controls.Add(Me.PGraph2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 485)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(698, 131)
        Me.Panel2.TabIndex = 16
        '
        'PGraph2
        '
        Me.PGraph2.BackColor = System.Drawing.SystemColors.Control
        Me.PGraph2.GplGraphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.Define_Area
        Me.PGraph2.Location = New System.Drawing.Point(360, 9)
        Me.PGraph2.Name = "PGraph2"
        Me.PGraph2.Size = New System.Drawing.Size(328, 112)
        Me.PGraph2.TabIndex = 14
        '
        'dlgShowImage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(698, 800)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgShowImage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Camera Image"
        Me.gbColor.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
