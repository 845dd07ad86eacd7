<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgJog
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
    Friend WithEvents pnlNameRobot As System.Windows.Forms.Panel
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cbRobotSelect As System.Windows.Forms.ComboBox
    Friend WithEvents pnlMode As System.Windows.Forms.Panel
    Friend WithEvents btnComp As System.Windows.Forms.Button
    Friend WithEvents btnWorld As System.Windows.Forms.Button
    Friend WithEvents btnTool As System.Windows.Forms.Button
    Friend WithEvents btnJoint As System.Windows.Forms.Button
    Friend WithEvents btnFree As System.Windows.Forms.Button
    Friend WithEvents pnlJog As System.Windows.Forms.Panel
    Friend WithEvents lblSelectAxis As System.Windows.Forms.Label
    Friend WithEvents lblJogAxis As System.Windows.Forms.Label
    Friend WithEvents btnJogPlus As System.Windows.Forms.Button
    Friend WithEvents btnJogNegative As System.Windows.Forms.Button
    Friend WithEvents lbSelectAxis As System.Windows.Forms.ListBox
    Friend WithEvents pnlSpeed As System.Windows.Forms.Panel
    Friend WithEvents lblJogSpeed As System.Windows.Forms.Label
    Friend WithEvents pnlPower As System.Windows.Forms.Panel
    Friend WithEvents lblPowerStt As System.Windows.Forms.Label
    Friend WithEvents TimerAutoUpdate As System.Windows.Forms.Timer
    Friend WithEvents lblXpos As System.Windows.Forms.Label
    Friend WithEvents lblYpos As System.Windows.Forms.Label
    Friend WithEvents lblZpos As System.Windows.Forms.Label
    Friend WithEvents lblRollPos As System.Windows.Forms.Label
    Friend WithEvents btnDisablePower As System.Windows.Forms.Button
    Friend WithEvents btnEnablePower As System.Windows.Forms.Button
    Friend WithEvents TimerJog As System.Windows.Forms.Timer
    Friend WithEvents tbSpeed As System.Windows.Forms.TrackBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgJog))
        Me.pnlNameRobot = New System.Windows.Forms.Panel
        Me.cbRobotSelect = New System.Windows.Forms.ComboBox
        Me.lblName = New System.Windows.Forms.Label
        Me.pnlMode = New System.Windows.Forms.Panel
        Me.lblRollPos = New System.Windows.Forms.Label
        Me.lblZpos = New System.Windows.Forms.Label
        Me.lblYpos = New System.Windows.Forms.Label
        Me.lblXpos = New System.Windows.Forms.Label
        Me.btnFree = New System.Windows.Forms.Button
        Me.btnJoint = New System.Windows.Forms.Button
        Me.btnTool = New System.Windows.Forms.Button
        Me.btnWorld = New System.Windows.Forms.Button
        Me.btnComp = New System.Windows.Forms.Button
        Me.pnlJog = New System.Windows.Forms.Panel
        Me.lbSelectAxis = New System.Windows.Forms.ListBox
        Me.btnJogNegative = New System.Windows.Forms.Button
        Me.btnJogPlus = New System.Windows.Forms.Button
        Me.lblJogAxis = New System.Windows.Forms.Label
        Me.lblSelectAxis = New System.Windows.Forms.Label
        Me.pnlSpeed = New System.Windows.Forms.Panel
        Me.tbSpeed = New System.Windows.Forms.TrackBar
        Me.lblJogSpeed = New System.Windows.Forms.Label
        Me.pnlPower = New System.Windows.Forms.Panel
        Me.lblPowerStt = New System.Windows.Forms.Label
        Me.btnDisablePower = New System.Windows.Forms.Button
        Me.btnEnablePower = New System.Windows.Forms.Button
        Me.TimerAutoUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerJog = New System.Windows.Forms.Timer(Me.components)
        Me.pnlNameRobot.SuspendLayout()
        Me.pnlMode.SuspendLayout()
        Me.pnlJog.SuspendLayout()
        Me.pnlSpeed.SuspendLayout()
        CType(Me.tbSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPower.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNameRobot
        '
        Me.pnlNameRobot.Controls.Add(Me.cbRobotSelect)
        Me.pnlNameRobot.Controls.Add(Me.lblName)
        Me.pnlNameRobot.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNameRobot.Location = New System.Drawing.Point(0, 0)
        Me.pnlNameRobot.Name = "pnlNameRobot"
        Me.pnlNameRobot.Size = New System.Drawing.Size(306, 32)
        Me.pnlNameRobot.TabIndex = 0
        '
        'cbRobotSelect
        '
        Me.cbRobotSelect.Location = New System.Drawing.Point(208, 8)
        Me.cbRobotSelect.Name = "cbRobotSelect"
        Me.cbRobotSelect.Size = New System.Drawing.Size(88, 21)
        Me.cbRobotSelect.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(0, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(176, 23)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "N/A"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMode
        '
        Me.pnlMode.Controls.Add(Me.lblRollPos)
        Me.pnlMode.Controls.Add(Me.lblZpos)
        Me.pnlMode.Controls.Add(Me.lblYpos)
        Me.pnlMode.Controls.Add(Me.lblXpos)
        Me.pnlMode.Controls.Add(Me.btnFree)
        Me.pnlMode.Controls.Add(Me.btnJoint)
        Me.pnlMode.Controls.Add(Me.btnTool)
        Me.pnlMode.Controls.Add(Me.btnWorld)
        Me.pnlMode.Controls.Add(Me.btnComp)
        Me.pnlMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMode.Location = New System.Drawing.Point(0, 32)
        Me.pnlMode.Name = "pnlMode"
        Me.pnlMode.Size = New System.Drawing.Size(306, 56)
        Me.pnlMode.TabIndex = 3
        '
        'lblRollPos
        '
        Me.lblRollPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRollPos.Location = New System.Drawing.Point(232, 8)
        Me.lblRollPos.Name = "lblRollPos"
        Me.lblRollPos.Size = New System.Drawing.Size(64, 16)
        Me.lblRollPos.TabIndex = 8
        Me.lblRollPos.Text = "N/A"
        Me.lblRollPos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblZpos
        '
        Me.lblZpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblZpos.Location = New System.Drawing.Point(159, 8)
        Me.lblZpos.Name = "lblZpos"
        Me.lblZpos.Size = New System.Drawing.Size(64, 16)
        Me.lblZpos.TabIndex = 7
        Me.lblZpos.Text = "N/A"
        Me.lblZpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYpos
        '
        Me.lblYpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblYpos.Location = New System.Drawing.Point(85, 8)
        Me.lblYpos.Name = "lblYpos"
        Me.lblYpos.Size = New System.Drawing.Size(64, 16)
        Me.lblYpos.TabIndex = 6
        Me.lblYpos.Text = "N/A"
        Me.lblYpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblXpos
        '
        Me.lblXpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblXpos.Location = New System.Drawing.Point(8, 8)
        Me.lblXpos.Name = "lblXpos"
        Me.lblXpos.Size = New System.Drawing.Size(64, 16)
        Me.lblXpos.TabIndex = 5
        Me.lblXpos.Text = "N/A"
        Me.lblXpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFree
        '
        Me.btnFree.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnFree.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFree.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnFree.Location = New System.Drawing.Point(248, 32)
        Me.btnFree.Name = "btnFree"
        Me.btnFree.Size = New System.Drawing.Size(48, 19)
        Me.btnFree.TabIndex = 4
        Me.btnFree.Text = "Free"
        '
        'btnJoint
        '
        Me.btnJoint.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJoint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJoint.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJoint.Location = New System.Drawing.Point(192, 32)
        Me.btnJoint.Name = "btnJoint"
        Me.btnJoint.Size = New System.Drawing.Size(48, 19)
        Me.btnJoint.TabIndex = 3
        Me.btnJoint.Text = "Joint"
        '
        'btnTool
        '
        Me.btnTool.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnTool.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTool.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnTool.Location = New System.Drawing.Point(136, 32)
        Me.btnTool.Name = "btnTool"
        Me.btnTool.Size = New System.Drawing.Size(48, 19)
        Me.btnTool.TabIndex = 2
        Me.btnTool.Text = "Tool"
        '
        'btnWorld
        '
        Me.btnWorld.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnWorld.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWorld.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnWorld.Location = New System.Drawing.Point(80, 32)
        Me.btnWorld.Name = "btnWorld"
        Me.btnWorld.Size = New System.Drawing.Size(48, 19)
        Me.btnWorld.TabIndex = 1
        Me.btnWorld.Text = "World"
        '
        'btnComp
        '
        Me.btnComp.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnComp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnComp.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnComp.Location = New System.Drawing.Point(8, 32)
        Me.btnComp.Name = "btnComp"
        Me.btnComp.Size = New System.Drawing.Size(64, 19)
        Me.btnComp.TabIndex = 0
        Me.btnComp.Text = "Computer"
        '
        'pnlJog
        '
        Me.pnlJog.Controls.Add(Me.lbSelectAxis)
        Me.pnlJog.Controls.Add(Me.btnJogNegative)
        Me.pnlJog.Controls.Add(Me.btnJogPlus)
        Me.pnlJog.Controls.Add(Me.lblJogAxis)
        Me.pnlJog.Controls.Add(Me.lblSelectAxis)
        Me.pnlJog.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlJog.Location = New System.Drawing.Point(0, 88)
        Me.pnlJog.Name = "pnlJog"
        Me.pnlJog.Size = New System.Drawing.Size(306, 104)
        Me.pnlJog.TabIndex = 4
        '
        'lbSelectAxis
        '
        Me.lbSelectAxis.Items.AddRange(New Object() {"Select Jog Mode"})
        Me.lbSelectAxis.Location = New System.Drawing.Point(16, 24)
        Me.lbSelectAxis.Name = "lbSelectAxis"
        Me.lbSelectAxis.Size = New System.Drawing.Size(144, 69)
        Me.lbSelectAxis.TabIndex = 4
        '
        'btnJogNegative
        '
        Me.btnJogNegative.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJogNegative.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJogNegative.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJogNegative.Location = New System.Drawing.Point(176, 64)
        Me.btnJogNegative.Name = "btnJogNegative"
        Me.btnJogNegative.Size = New System.Drawing.Size(104, 32)
        Me.btnJogNegative.TabIndex = 3
        Me.btnJogNegative.Text = "-"
        '
        'btnJogPlus
        '
        Me.btnJogPlus.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJogPlus.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJogPlus.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJogPlus.Location = New System.Drawing.Point(176, 24)
        Me.btnJogPlus.Name = "btnJogPlus"
        Me.btnJogPlus.Size = New System.Drawing.Size(104, 32)
        Me.btnJogPlus.TabIndex = 2
        Me.btnJogPlus.Text = "+"
        '
        'lblJogAxis
        '
        Me.lblJogAxis.Location = New System.Drawing.Point(176, 8)
        Me.lblJogAxis.Name = "lblJogAxis"
        Me.lblJogAxis.Size = New System.Drawing.Size(100, 16)
        Me.lblJogAxis.TabIndex = 1
        Me.lblJogAxis.Text = "Jog Axis"
        Me.lblJogAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblSelectAxis
        '
        Me.lblSelectAxis.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectAxis.Name = "lblSelectAxis"
        Me.lblSelectAxis.Size = New System.Drawing.Size(100, 16)
        Me.lblSelectAxis.TabIndex = 0
        Me.lblSelectAxis.Text = "Select Axis/Joint"
        Me.lblSelectAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pnlSpeed
        '
        Me.pnlSpeed.Controls.Add(Me.tbSpeed)
        Me.pnlSpeed.Controls.Add(Me.lblJogSpeed)
        Me.pnlSpeed.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpeed.Location = New System.Drawing.Point(0, 192)
        Me.pnlSpeed.Name = "pnlSpeed"
        Me.pnlSpeed.Size = New System.Drawing.Size(306, 64)
        Me.pnlSpeed.TabIndex = 5
        '
        'tbSpeed
        '
        Me.tbSpeed.Location = New System.Drawing.Point(8, 24)
        Me.tbSpeed.Maximum = 100
        Me.tbSpeed.Minimum = 6
        Me.tbSpeed.Name = "tbSpeed"
        Me.tbSpeed.Size = New System.Drawing.Size(288, 45)
        Me.tbSpeed.TabIndex = 2
        Me.tbSpeed.TickFrequency = 10
        Me.tbSpeed.Value = 6
        '
        'lblJogSpeed
        '
        Me.lblJogSpeed.Location = New System.Drawing.Point(24, 8)
        Me.lblJogSpeed.Name = "lblJogSpeed"
        Me.lblJogSpeed.Size = New System.Drawing.Size(248, 16)
        Me.lblJogSpeed.TabIndex = 1
        Me.lblJogSpeed.Text = "N/A"
        Me.lblJogSpeed.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pnlPower
        '
        Me.pnlPower.Controls.Add(Me.lblPowerStt)
        Me.pnlPower.Controls.Add(Me.btnDisablePower)
        Me.pnlPower.Controls.Add(Me.btnEnablePower)
        Me.pnlPower.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPower.Location = New System.Drawing.Point(0, 256)
        Me.pnlPower.Name = "pnlPower"
        Me.pnlPower.Size = New System.Drawing.Size(306, 88)
        Me.pnlPower.TabIndex = 6
        '
        'lblPowerStt
        '
        Me.lblPowerStt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPowerStt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPowerStt.Location = New System.Drawing.Point(136, 16)
        Me.lblPowerStt.Name = "lblPowerStt"
        Me.lblPowerStt.Size = New System.Drawing.Size(144, 56)
        Me.lblPowerStt.TabIndex = 5
        Me.lblPowerStt.Text = "Off: switch on wait"
        Me.lblPowerStt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDisablePower
        '
        Me.btnDisablePower.BackColor = System.Drawing.SystemColors.Control
        Me.btnDisablePower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisablePower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDisablePower.Location = New System.Drawing.Point(16, 48)
        Me.btnDisablePower.Name = "btnDisablePower"
        Me.btnDisablePower.Size = New System.Drawing.Size(104, 24)
        Me.btnDisablePower.TabIndex = 4
        Me.btnDisablePower.Text = "Disable"
        '
        'btnEnablePower
        '
        Me.btnEnablePower.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnablePower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnablePower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnablePower.Location = New System.Drawing.Point(16, 16)
        Me.btnEnablePower.Name = "btnEnablePower"
        Me.btnEnablePower.Size = New System.Drawing.Size(104, 24)
        Me.btnEnablePower.TabIndex = 3
        Me.btnEnablePower.Text = "Enable"
        '
        'TimerAutoUpdate
        '
        Me.TimerAutoUpdate.Interval = 500
        '
        'TimerJog
        '
        Me.TimerJog.Interval = 200
        '
        'dlgJog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(306, 344)
        Me.Controls.Add(Me.pnlPower)
        Me.Controls.Add(Me.pnlSpeed)
        Me.Controls.Add(Me.pnlJog)
        Me.Controls.Add(Me.pnlMode)
        Me.Controls.Add(Me.pnlNameRobot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgJog"
        Me.Text = "Robot Jog Control"
        Me.pnlNameRobot.ResumeLayout(False)
        Me.pnlMode.ResumeLayout(False)
        Me.pnlJog.ResumeLayout(False)
        Me.pnlSpeed.ResumeLayout(False)
        CType(Me.tbSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPower.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
