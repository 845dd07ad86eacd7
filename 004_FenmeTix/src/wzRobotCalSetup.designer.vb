<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wzRobotCalSetup
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblInfo1 As System.Windows.Forms.Label
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents btnRecord As System.Windows.Forms.Button
    Friend WithEvents txtPicturePoint As System.Windows.Forms.TextBox
    Friend WithEvents btnMove As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnConnect = New System.Windows.Forms.Button
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblInfo1 = New System.Windows.Forms.Label
        Me.lblInfo2 = New System.Windows.Forms.Label
        Me.btnRecord = New System.Windows.Forms.Button
        Me.txtPicturePoint = New System.Windows.Forms.TextBox
        Me.btnMove = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(8, 64)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(88, 64)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(128, 20)
        Me.txtIP.TabIndex = 1
        Me.txtIP.Text = "192.168.0.1"
        Me.txtIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(88, 88)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(104, 16)
        Me.lblIP.TabIndex = 2
        Me.lblIP.Text = "(192.168.0.1)"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblInfo1
        '
        Me.lblInfo1.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo1.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.Size = New System.Drawing.Size(224, 56)
        Me.lblInfo1.TabIndex = 3
        Me.lblInfo1.Text = "Enter the IP address of the robot controller and click 'Connect' to establish com" & _
            "munication."
        '
        'lblInfo2
        '
        Me.lblInfo2.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo2.Location = New System.Drawing.Point(248, 0)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(208, 56)
        Me.lblInfo2.TabIndex = 4
        Me.lblInfo2.Text = "Manually move the robot to a position where it will move to take a picture.  Clic" & _
            "k the 'Record' button to save this point."
        '
        'btnRecord
        '
        Me.btnRecord.Location = New System.Drawing.Point(360, 64)
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.Size = New System.Drawing.Size(96, 23)
        Me.btnRecord.TabIndex = 5
        Me.btnRecord.Text = "Record"
        '
        'txtPicturePoint
        '
        Me.txtPicturePoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPicturePoint.Location = New System.Drawing.Point(248, 96)
        Me.txtPicturePoint.Name = "txtPicturePoint"
        Me.txtPicturePoint.ReadOnly = True
        Me.txtPicturePoint.Size = New System.Drawing.Size(208, 18)
        Me.txtPicturePoint.TabIndex = 6
        Me.txtPicturePoint.Text = ""
        Me.txtPicturePoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnMove
        '
        Me.btnMove.Location = New System.Drawing.Point(248, 64)
        Me.btnMove.Name = "btnMove"
        Me.btnMove.Size = New System.Drawing.Size(96, 23)
        Me.btnMove.TabIndex = 11
        Me.btnMove.Text = "Move To"
        '
        'wzRobotCalSetup
        '
        Me.Controls.Add(Me.lblInfo1)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.btnRecord)
        Me.Controls.Add(Me.txtPicturePoint)
        Me.Controls.Add(Me.btnMove)
        Me.Controls.Add(Me.lblInfo2)
        Me.Name = "wzRobotCalSetup"
        Me.Size = New System.Drawing.Size(464, 128)
        Me.ResumeLayout(False)

    End Sub

End Class
