<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JogControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlSpeed As System.Windows.Forms.Panel
    Friend WithEvents tbSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents lblJogSpeed As System.Windows.Forms.Label
    Friend WithEvents pnlNameRobot As System.Windows.Forms.Panel
    Friend WithEvents cbRobotSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents TimerAutoUpdate As System.Windows.Forms.Timer
    Friend WithEvents TimerJog As System.Windows.Forms.Timer
    Friend WithEvents pnlPower As System.Windows.Forms.Panel
    Friend WithEvents lblPowerStt As System.Windows.Forms.Label
    Friend WithEvents btnDisablePower As System.Windows.Forms.Button
    Friend WithEvents btnEnablePower As System.Windows.Forms.Button
    Friend WithEvents pnlJog As System.Windows.Forms.Panel
    Friend WithEvents lbSelectAxis As System.Windows.Forms.ListBox
    Friend WithEvents btnJogNegative As System.Windows.Forms.Button
    Friend WithEvents btnJogPlus As System.Windows.Forms.Button
    Friend WithEvents lblJogAxis As System.Windows.Forms.Label
    Friend WithEvents lblSelectAxis As System.Windows.Forms.Label
    Friend WithEvents pnlMode As System.Windows.Forms.Panel
    Friend WithEvents lblRollPos As System.Windows.Forms.Label
    Friend WithEvents lblZpos As System.Windows.Forms.Label
    Friend WithEvents lblYpos As System.Windows.Forms.Label
    Friend WithEvents lblXpos As System.Windows.Forms.Label
    Friend WithEvents btnFree As System.Windows.Forms.Button
    Friend WithEvents btnJoint As System.Windows.Forms.Button
    Friend WithEvents btnTool As System.Windows.Forms.Button
    Friend WithEvents btnWorld As System.Windows.Forms.Button
    Friend WithEvents btnComp As System.Windows.Forms.Button
    Friend WithEvents lblRobotPosition As System.Windows.Forms.Label
    Friend WithEvents lblJogControl As System.Windows.Forms.Label
    Friend WithEvents lblRobotStatus As System.Windows.Forms.Label
    Friend WithEvents pnlRobotSpeed As System.Windows.Forms.Panel
    Friend WithEvents lblRunSpeed As System.Windows.Forms.Label
    Friend WithEvents tbRunSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlSpeed = New System.Windows.Forms.Panel
        Me.lblJogSpeed = New System.Windows.Forms.Label
        Me.tbSpeed = New System.Windows.Forms.TrackBar
        Me.pnlNameRobot = New System.Windows.Forms.Panel
        Me.cbRobotSelect = New System.Windows.Forms.ComboBox
        Me.lblName = New System.Windows.Forms.Label
        Me.TimerAutoUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerJog = New System.Windows.Forms.Timer(Me.components)
        Me.pnlPower = New System.Windows.Forms.Panel
        Me.lblRobotStatus = New System.Windows.Forms.Label
        Me.lblPowerStt = New System.Windows.Forms.Label
        Me.btnDisablePower = New System.Windows.Forms.Button
        Me.btnEnablePower = New System.Windows.Forms.Button
        Me.pnlJog = New System.Windows.Forms.Panel
        Me.lblJogControl = New System.Windows.Forms.Label
        Me.lbSelectAxis = New System.Windows.Forms.ListBox
        Me.btnJogNegative = New System.Windows.Forms.Button
        Me.btnJogPlus = New System.Windows.Forms.Button
        Me.lblJogAxis = New System.Windows.Forms.Label
        Me.lblSelectAxis = New System.Windows.Forms.Label
        Me.btnWorld = New System.Windows.Forms.Button
        Me.btnTool = New System.Windows.Forms.Button
        Me.btnJoint = New System.Windows.Forms.Button
        Me.btnFree = New System.Windows.Forms.Button
        Me.btnComp = New System.Windows.Forms.Button
        Me.pnlMode = New System.Windows.Forms.Panel
        Me.lblRobotPosition = New System.Windows.Forms.Label
        Me.lblRollPos = New System.Windows.Forms.Label
        Me.lblZpos = New System.Windows.Forms.Label
        Me.lblYpos = New System.Windows.Forms.Label
        Me.lblXpos = New System.Windows.Forms.Label
        Me.pnlRobotSpeed = New System.Windows.Forms.Panel
        Me.lblRunSpeed = New System.Windows.Forms.Label
        Me.tbRunSpeed = New System.Windows.Forms.TrackBar
        Me.lblError = New System.Windows.Forms.Label
        Me.lblSpeed = New System.Windows.Forms.Label
        Me.pnlSpeed.SuspendLayout()
        CType(Me.tbSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNameRobot.SuspendLayout()
        Me.pnlPower.SuspendLayout()
        Me.pnlJog.SuspendLayout()
        Me.pnlMode.SuspendLayout()
        Me.pnlRobotSpeed.SuspendLayout()
        CType(Me.tbRunSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSpeed
        '
        Me.pnlSpeed.Controls.Add(Me.lblSpeed)
        Me.pnlSpeed.Controls.Add(Me.lblJogSpeed)
        Me.pnlSpeed.Controls.Add(Me.tbSpeed)
        Me.pnlSpeed.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpeed.Location = New System.Drawing.Point(0, 328)
        Me.pnlSpeed.Name = "pnlSpeed"
        Me.pnlSpeed.Size = New System.Drawing.Size(280, 80)
        Me.pnlSpeed.TabIndex = 10
        '
        'lblJogSpeed
        '
        Me.lblJogSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJogSpeed.Location = New System.Drawing.Point(24, 24)
        Me.lblJogSpeed.Name = "lblJogSpeed"
        Me.lblJogSpeed.Size = New System.Drawing.Size(232, 18)
        Me.lblJogSpeed.TabIndex = 1
        Me.lblJogSpeed.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tbSpeed
        '
        Me.tbSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSpeed.LargeChange = 2
        Me.tbSpeed.Location = New System.Drawing.Point(8, 40)
        Me.tbSpeed.Maximum = 100
        Me.tbSpeed.Minimum = 6
        Me.tbSpeed.Name = "tbSpeed"
        Me.tbSpeed.Size = New System.Drawing.Size(264, 45)
        Me.tbSpeed.TabIndex = 2
        Me.tbSpeed.TickFrequency = 6
        Me.tbSpeed.Value = 10
        '
        'pnlNameRobot
        '
        Me.pnlNameRobot.Controls.Add(Me.cbRobotSelect)
        Me.pnlNameRobot.Controls.Add(Me.lblName)
        Me.pnlNameRobot.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNameRobot.Location = New System.Drawing.Point(0, 0)
        Me.pnlNameRobot.Name = "pnlNameRobot"
        Me.pnlNameRobot.Size = New System.Drawing.Size(280, 32)
        Me.pnlNameRobot.TabIndex = 7
        '
        'cbRobotSelect
        '
        Me.cbRobotSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbRobotSelect.Location = New System.Drawing.Point(184, 8)
        Me.cbRobotSelect.Name = "cbRobotSelect"
        Me.cbRobotSelect.Size = New System.Drawing.Size(88, 21)
        Me.cbRobotSelect.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.Location = New System.Drawing.Point(16, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(128, 23)
        Me.lblName.TabIndex = 0
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimerAutoUpdate
        '
        Me.TimerAutoUpdate.Interval = 500
        '
        'TimerJog
        '
        Me.TimerJog.Interval = 200
        '
        'pnlPower
        '
        Me.pnlPower.Controls.Add(Me.lblRobotStatus)
        Me.pnlPower.Controls.Add(Me.lblPowerStt)
        Me.pnlPower.Controls.Add(Me.btnDisablePower)
        Me.pnlPower.Controls.Add(Me.btnEnablePower)
        Me.pnlPower.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPower.Location = New System.Drawing.Point(0, 32)
        Me.pnlPower.Name = "pnlPower"
        Me.pnlPower.Size = New System.Drawing.Size(280, 84)
        Me.pnlPower.TabIndex = 11
        '
        'lblRobotStatus
        '
        Me.lblRobotStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRobotStatus.BackColor = System.Drawing.SystemColors.Info
        Me.lblRobotStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRobotStatus.Location = New System.Drawing.Point(4, 4)
        Me.lblRobotStatus.Name = "lblRobotStatus"
        Me.lblRobotStatus.Size = New System.Drawing.Size(268, 16)
        Me.lblRobotStatus.TabIndex = 10
        Me.lblRobotStatus.Text = "Robot Status"
        Me.lblRobotStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPowerStt
        '
        Me.lblPowerStt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPowerStt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPowerStt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPowerStt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPowerStt.Location = New System.Drawing.Point(128, 24)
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
        Me.btnDisablePower.Location = New System.Drawing.Point(8, 54)
        Me.btnDisablePower.Name = "btnDisablePower"
        Me.btnDisablePower.Size = New System.Drawing.Size(112, 26)
        Me.btnDisablePower.TabIndex = 4
        Me.btnDisablePower.Text = "Disable"
        '
        'btnEnablePower
        '
        Me.btnEnablePower.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnablePower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnablePower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnablePower.Location = New System.Drawing.Point(8, 24)
        Me.btnEnablePower.Name = "btnEnablePower"
        Me.btnEnablePower.Size = New System.Drawing.Size(112, 26)
        Me.btnEnablePower.TabIndex = 3
        Me.btnEnablePower.Text = "Enable"
        '
        'pnlJog
        '
        Me.pnlJog.Controls.Add(Me.lblJogControl)
        Me.pnlJog.Controls.Add(Me.lbSelectAxis)
        Me.pnlJog.Controls.Add(Me.btnJogNegative)
        Me.pnlJog.Controls.Add(Me.btnJogPlus)
        Me.pnlJog.Controls.Add(Me.lblJogAxis)
        Me.pnlJog.Controls.Add(Me.lblSelectAxis)
        Me.pnlJog.Controls.Add(Me.btnWorld)
        Me.pnlJog.Controls.Add(Me.btnTool)
        Me.pnlJog.Controls.Add(Me.btnJoint)
        Me.pnlJog.Controls.Add(Me.btnFree)
        Me.pnlJog.Controls.Add(Me.btnComp)
        Me.pnlJog.Controls.Add(Me.lblError)
        Me.pnlJog.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlJog.Location = New System.Drawing.Point(0, 164)
        Me.pnlJog.Name = "pnlJog"
        Me.pnlJog.Size = New System.Drawing.Size(280, 164)
        Me.pnlJog.TabIndex = 9
        '
        'lblJogControl
        '
        Me.lblJogControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJogControl.BackColor = System.Drawing.SystemColors.Info
        Me.lblJogControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJogControl.Location = New System.Drawing.Point(4, 4)
        Me.lblJogControl.Name = "lblJogControl"
        Me.lblJogControl.Size = New System.Drawing.Size(268, 16)
        Me.lblJogControl.TabIndex = 10
        Me.lblJogControl.Text = "Jog Control"
        Me.lblJogControl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbSelectAxis
        '
        Me.lbSelectAxis.Items.AddRange(New Object() {"Select Jog Mode"})
        Me.lbSelectAxis.Location = New System.Drawing.Point(8, 68)
        Me.lbSelectAxis.Name = "lbSelectAxis"
        Me.lbSelectAxis.Size = New System.Drawing.Size(128, 69)
        Me.lbSelectAxis.TabIndex = 4
        '
        'btnJogNegative
        '
        Me.btnJogNegative.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnJogNegative.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJogNegative.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJogNegative.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJogNegative.Location = New System.Drawing.Point(144, 106)
        Me.btnJogNegative.Name = "btnJogNegative"
        Me.btnJogNegative.Size = New System.Drawing.Size(128, 34)
        Me.btnJogNegative.TabIndex = 3
        Me.btnJogNegative.Text = "-"
        '
        'btnJogPlus
        '
        Me.btnJogPlus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnJogPlus.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJogPlus.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJogPlus.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJogPlus.Location = New System.Drawing.Point(144, 68)
        Me.btnJogPlus.Name = "btnJogPlus"
        Me.btnJogPlus.Size = New System.Drawing.Size(128, 34)
        Me.btnJogPlus.TabIndex = 2
        Me.btnJogPlus.Text = "+"
        '
        'lblJogAxis
        '
        Me.lblJogAxis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJogAxis.Location = New System.Drawing.Point(168, 52)
        Me.lblJogAxis.Name = "lblJogAxis"
        Me.lblJogAxis.Size = New System.Drawing.Size(104, 16)
        Me.lblJogAxis.TabIndex = 1
        Me.lblJogAxis.Text = "Jog Axis"
        Me.lblJogAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblSelectAxis
        '
        Me.lblSelectAxis.Location = New System.Drawing.Point(12, 52)
        Me.lblSelectAxis.Name = "lblSelectAxis"
        Me.lblSelectAxis.Size = New System.Drawing.Size(140, 16)
        Me.lblSelectAxis.TabIndex = 0
        Me.lblSelectAxis.Text = "Select Axis/Joint"
        Me.lblSelectAxis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnWorld
        '
        Me.btnWorld.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnWorld.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWorld.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnWorld.Location = New System.Drawing.Point(74, 24)
        Me.btnWorld.Name = "btnWorld"
        Me.btnWorld.Size = New System.Drawing.Size(48, 21)
        Me.btnWorld.TabIndex = 1
        Me.btnWorld.Text = "World"
        '
        'btnTool
        '
        Me.btnTool.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnTool.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTool.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnTool.Location = New System.Drawing.Point(124, 24)
        Me.btnTool.Name = "btnTool"
        Me.btnTool.Size = New System.Drawing.Size(48, 21)
        Me.btnTool.TabIndex = 2
        Me.btnTool.Text = "Tool"
        '
        'btnJoint
        '
        Me.btnJoint.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnJoint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnJoint.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnJoint.Location = New System.Drawing.Point(174, 24)
        Me.btnJoint.Name = "btnJoint"
        Me.btnJoint.Size = New System.Drawing.Size(48, 21)
        Me.btnJoint.TabIndex = 3
        Me.btnJoint.Text = "Joint"
        '
        'btnFree
        '
        Me.btnFree.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnFree.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFree.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnFree.Location = New System.Drawing.Point(224, 24)
        Me.btnFree.Name = "btnFree"
        Me.btnFree.Size = New System.Drawing.Size(48, 21)
        Me.btnFree.TabIndex = 4
        Me.btnFree.Text = "Free"
        '
        'btnComp
        '
        Me.btnComp.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnComp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnComp.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnComp.Location = New System.Drawing.Point(8, 24)
        Me.btnComp.Name = "btnComp"
        Me.btnComp.Size = New System.Drawing.Size(64, 21)
        Me.btnComp.TabIndex = 0
        Me.btnComp.Text = "Computer"
        '
        'pnlMode
        '
        Me.pnlMode.Controls.Add(Me.lblRobotPosition)
        Me.pnlMode.Controls.Add(Me.lblRollPos)
        Me.pnlMode.Controls.Add(Me.lblZpos)
        Me.pnlMode.Controls.Add(Me.lblYpos)
        Me.pnlMode.Controls.Add(Me.lblXpos)
        Me.pnlMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMode.Location = New System.Drawing.Point(0, 116)
        Me.pnlMode.Name = "pnlMode"
        Me.pnlMode.Size = New System.Drawing.Size(280, 48)
        Me.pnlMode.TabIndex = 8
        '
        'lblRobotPosition
        '
        Me.lblRobotPosition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRobotPosition.BackColor = System.Drawing.SystemColors.Info
        Me.lblRobotPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRobotPosition.Location = New System.Drawing.Point(4, 4)
        Me.lblRobotPosition.Name = "lblRobotPosition"
        Me.lblRobotPosition.Size = New System.Drawing.Size(268, 16)
        Me.lblRobotPosition.TabIndex = 9
        Me.lblRobotPosition.Text = "Cartesian Position"
        Me.lblRobotPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRollPos
        '
        Me.lblRollPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRollPos.Location = New System.Drawing.Point(206, 24)
        Me.lblRollPos.Name = "lblRollPos"
        Me.lblRollPos.Size = New System.Drawing.Size(64, 16)
        Me.lblRollPos.TabIndex = 8
        Me.lblRollPos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblZpos
        '
        Me.lblZpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblZpos.Location = New System.Drawing.Point(140, 24)
        Me.lblZpos.Name = "lblZpos"
        Me.lblZpos.Size = New System.Drawing.Size(64, 16)
        Me.lblZpos.TabIndex = 7
        Me.lblZpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYpos
        '
        Me.lblYpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblYpos.Location = New System.Drawing.Point(74, 24)
        Me.lblYpos.Name = "lblYpos"
        Me.lblYpos.Size = New System.Drawing.Size(64, 16)
        Me.lblYpos.TabIndex = 6
        Me.lblYpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblXpos
        '
        Me.lblXpos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblXpos.Location = New System.Drawing.Point(8, 24)
        Me.lblXpos.Name = "lblXpos"
        Me.lblXpos.Size = New System.Drawing.Size(64, 16)
        Me.lblXpos.TabIndex = 5
        Me.lblXpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlRobotSpeed
        '
        Me.pnlRobotSpeed.Controls.Add(Me.lblRunSpeed)
        Me.pnlRobotSpeed.Controls.Add(Me.tbRunSpeed)
        Me.pnlRobotSpeed.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRobotSpeed.Location = New System.Drawing.Point(0, 408)
        Me.pnlRobotSpeed.Name = "pnlRobotSpeed"
        Me.pnlRobotSpeed.Size = New System.Drawing.Size(280, 64)
        Me.pnlRobotSpeed.TabIndex = 12
        '
        'lblRunSpeed
        '
        Me.lblRunSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRunSpeed.Location = New System.Drawing.Point(24, 3)
        Me.lblRunSpeed.Name = "lblRunSpeed"
        Me.lblRunSpeed.Size = New System.Drawing.Size(232, 18)
        Me.lblRunSpeed.TabIndex = 1
        Me.lblRunSpeed.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tbRunSpeed
        '
        Me.tbRunSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRunSpeed.LargeChange = 2
        Me.tbRunSpeed.Location = New System.Drawing.Point(8, 18)
        Me.tbRunSpeed.Maximum = 100
        Me.tbRunSpeed.Minimum = 1
        Me.tbRunSpeed.Name = "tbRunSpeed"
        Me.tbRunSpeed.Size = New System.Drawing.Size(264, 45)
        Me.tbRunSpeed.TabIndex = 2
        Me.tbRunSpeed.TickFrequency = 10
        Me.tbRunSpeed.Value = 1
        '
        'lblError
        '
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblError.Location = New System.Drawing.Point(8, 144)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(262, 16)
        Me.lblError.TabIndex = 11
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSpeed
        '
        Me.lblSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpeed.BackColor = System.Drawing.SystemColors.Info
        Me.lblSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpeed.Location = New System.Drawing.Point(4, 0)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(268, 16)
        Me.lblSpeed.TabIndex = 11
        Me.lblSpeed.Text = "Speed Control"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'JogControl
        '
        Me.Controls.Add(Me.pnlRobotSpeed)
        Me.Controls.Add(Me.pnlSpeed)
        Me.Controls.Add(Me.pnlJog)
        Me.Controls.Add(Me.pnlMode)
        Me.Controls.Add(Me.pnlPower)
        Me.Controls.Add(Me.pnlNameRobot)
        Me.Name = "JogControl"
        Me.Size = New System.Drawing.Size(280, 472)
        Me.pnlSpeed.ResumeLayout(False)
        CType(Me.tbSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNameRobot.ResumeLayout(False)
        Me.pnlPower.ResumeLayout(False)
        Me.pnlJog.ResumeLayout(False)
        Me.pnlMode.ResumeLayout(False)
        Me.pnlRobotSpeed.ResumeLayout(False)
        CType(Me.tbRunSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
