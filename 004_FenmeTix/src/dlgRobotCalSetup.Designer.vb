<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRobotCalSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblInfo1 As System.Windows.Forms.Label
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents btnRecord As System.Windows.Forms.Button
    Friend WithEvents txtPicturePoint As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoMove As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkAutoFree As System.Windows.Forms.CheckBox
    Friend WithEvents gbAutoRobot As System.Windows.Forms.GroupBox
    Friend WithEvents btnMove As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgRobotCalSetup))
        Me.btnConnect = New System.Windows.Forms.Button
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblInfo1 = New System.Windows.Forms.Label
        Me.lblInfo2 = New System.Windows.Forms.Label
        Me.btnRecord = New System.Windows.Forms.Button
        Me.txtPicturePoint = New System.Windows.Forms.TextBox
        Me.chkAutoMove = New System.Windows.Forms.CheckBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkAutoFree = New System.Windows.Forms.CheckBox
        Me.gbAutoRobot = New System.Windows.Forms.GroupBox
        Me.btnMove = New System.Windows.Forms.Button
        Me.gbAutoRobot.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(16, 64)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(96, 64)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(128, 20)
        Me.txtIP.TabIndex = 1
        Me.txtIP.Text = "192.168.0.1"
        Me.txtIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(96, 88)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(104, 16)
        Me.lblIP.TabIndex = 2
        Me.lblIP.Text = "(192.168.0.1)"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblInfo1
        '
        Me.lblInfo1.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo1.Location = New System.Drawing.Point(8, 8)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.Size = New System.Drawing.Size(224, 48)
        Me.lblInfo1.TabIndex = 3
        Me.lblInfo1.Text = "Enter the IP address of the robot controller and click 'Connect' to establish com" & _
            "munication."
        '
        'lblInfo2
        '
        Me.lblInfo2.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo2.Location = New System.Drawing.Point(8, 16)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(208, 56)
        Me.lblInfo2.TabIndex = 4
        Me.lblInfo2.Text = "Manually move the robot to a position where it will move to take a picture.  Click" & _
            " the 'Record' button to save this point."
        '
        'btnRecord
        '
        Me.btnRecord.Location = New System.Drawing.Point(112, 80)
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.Size = New System.Drawing.Size(96, 23)
        Me.btnRecord.TabIndex = 5
        Me.btnRecord.Text = "Record"
        '
        'txtPicturePoint
        '
        Me.txtPicturePoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPicturePoint.Location = New System.Drawing.Point(8, 104)
        Me.txtPicturePoint.Name = "txtPicturePoint"
        Me.txtPicturePoint.ReadOnly = True
        Me.txtPicturePoint.Size = New System.Drawing.Size(200, 18)
        Me.txtPicturePoint.TabIndex = 6
        Me.txtPicturePoint.Text = ""
        Me.txtPicturePoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkAutoMove
        '
        Me.chkAutoMove.Location = New System.Drawing.Point(8, 120)
        Me.chkAutoMove.Name = "chkAutoMove"
        Me.chkAutoMove.Size = New System.Drawing.Size(168, 24)
        Me.chkAutoMove.TabIndex = 7
        Me.chkAutoMove.Text = "Automatically move robot."
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(64, 336)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(152, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'chkAutoFree
        '
        Me.chkAutoFree.BackColor = System.Drawing.SystemColors.Info
        Me.chkAutoFree.Location = New System.Drawing.Point(8, 144)
        Me.chkAutoFree.Name = "chkAutoFree"
        Me.chkAutoFree.Size = New System.Drawing.Size(208, 40)
        Me.chkAutoFree.TabIndex = 10
        Me.chkAutoFree.Text = "Automatically free joints during calibration."
        '
        'gbAutoRobot
        '
        Me.gbAutoRobot.Controls.Add(Me.btnMove)
        Me.gbAutoRobot.Controls.Add(Me.lblInfo2)
        Me.gbAutoRobot.Controls.Add(Me.btnRecord)
        Me.gbAutoRobot.Controls.Add(Me.txtPicturePoint)
        Me.gbAutoRobot.Controls.Add(Me.chkAutoFree)
        Me.gbAutoRobot.Location = New System.Drawing.Point(8, 136)
        Me.gbAutoRobot.Name = "gbAutoRobot"
        Me.gbAutoRobot.Size = New System.Drawing.Size(224, 192)
        Me.gbAutoRobot.TabIndex = 11
        Me.gbAutoRobot.TabStop = False
        '
        'btnMove
        '
        Me.btnMove.Location = New System.Drawing.Point(8, 80)
        Me.btnMove.Name = "btnMove"
        Me.btnMove.Size = New System.Drawing.Size(96, 23)
        Me.btnMove.TabIndex = 11
        Me.btnMove.Text = "Move To"
        '
        'dlgRobotCalSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(242, 368)
        Me.Controls.Add(Me.gbAutoRobot)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkAutoMove)
        Me.Controls.Add(Me.lblInfo1)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.btnConnect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgRobotCalSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Robot Area Calibration Setup"
        Me.gbAutoRobot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
