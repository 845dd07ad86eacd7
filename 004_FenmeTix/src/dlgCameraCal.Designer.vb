Partial Class dlgCameraCal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    
    Friend WithEvents btnSelect6 As System.Windows.Forms.Button
    Friend WithEvents btnSelect5 As System.Windows.Forms.Button
    Friend WithEvents txtCam6Cal As System.Windows.Forms.TextBox
    Friend WithEvents txtCam5Cal As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect4 As System.Windows.Forms.Button
    Friend WithEvents btnSelect3 As System.Windows.Forms.Button
    Friend WithEvents txtCam4Cal As System.Windows.Forms.TextBox
    Friend WithEvents txtCam3Cal As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect2 As System.Windows.Forms.Button
    Friend WithEvents txtCam2Cal As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect1 As System.Windows.Forms.Button
    Friend WithEvents txtCam1Cal As System.Windows.Forms.TextBox
    Friend WithEvents lblCamera1 As System.Windows.Forms.Label
    Friend WithEvents lblCamera2 As System.Windows.Forms.Label
    Friend WithEvents lblCamera3 As System.Windows.Forms.Label
    Friend WithEvents lblCamera4 As System.Windows.Forms.Label
    Friend WithEvents lblCamera5 As System.Windows.Forms.Label
    Friend WithEvents lblCamera6 As System.Windows.Forms.Label
    Friend WithEvents brnReset6 As System.Windows.Forms.Button
    Friend WithEvents btnReset5 As System.Windows.Forms.Button
    Friend WithEvents btnReset4 As System.Windows.Forms.Button
    Friend WithEvents btnReset3 As System.Windows.Forms.Button
    Friend WithEvents btnReset2 As System.Windows.Forms.Button
    Friend WithEvents btnReset1 As System.Windows.Forms.Button
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgCameraCal))
        Me.btnSelect6 = New System.Windows.Forms.Button
        Me.btnSelect5 = New System.Windows.Forms.Button
        Me.txtCam6Cal = New System.Windows.Forms.TextBox
        Me.txtCam5Cal = New System.Windows.Forms.TextBox
        Me.btnSelect4 = New System.Windows.Forms.Button
        Me.btnSelect3 = New System.Windows.Forms.Button
        Me.txtCam4Cal = New System.Windows.Forms.TextBox
        Me.txtCam3Cal = New System.Windows.Forms.TextBox
        Me.btnSelect2 = New System.Windows.Forms.Button
        Me.txtCam2Cal = New System.Windows.Forms.TextBox
        Me.btnSelect1 = New System.Windows.Forms.Button
        Me.txtCam1Cal = New System.Windows.Forms.TextBox
        Me.lblCamera1 = New System.Windows.Forms.Label
        Me.lblCamera2 = New System.Windows.Forms.Label
        Me.lblCamera3 = New System.Windows.Forms.Label
        Me.lblCamera4 = New System.Windows.Forms.Label
        Me.lblCamera5 = New System.Windows.Forms.Label
        Me.lblCamera6 = New System.Windows.Forms.Label
        Me.brnReset6 = New System.Windows.Forms.Button
        Me.btnReset5 = New System.Windows.Forms.Button
        Me.btnReset4 = New System.Windows.Forms.Button
        Me.btnReset3 = New System.Windows.Forms.Button
        Me.btnReset2 = New System.Windows.Forms.Button
        Me.btnReset1 = New System.Windows.Forms.Button
        Me.lblDetails = New System.Windows.Forms.Label
        Me.btnDone = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'btnSelect6
        '
        Me.btnSelect6.Location = New System.Drawing.Point(344, 184)
        Me.btnSelect6.Name = "btnSelect6"
        Me.btnSelect6.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect6.TabIndex = 42
        Me.btnSelect6.Text = "Load"
        '
        'btnSelect5
        '
        Me.btnSelect5.Location = New System.Drawing.Point(344, 160)
        Me.btnSelect5.Name = "btnSelect5"
        Me.btnSelect5.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect5.TabIndex = 41
        Me.btnSelect5.Text = "Load"
        '
        'txtCam6Cal
        '
        Me.txtCam6Cal.Location = New System.Drawing.Point(72, 184)
        Me.txtCam6Cal.Name = "txtCam6Cal"
        Me.txtCam6Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam6Cal.TabIndex = 40
        Me.txtCam6Cal.Text = ""
        '
        'txtCam5Cal
        '
        Me.txtCam5Cal.Location = New System.Drawing.Point(72, 160)
        Me.txtCam5Cal.Name = "txtCam5Cal"
        Me.txtCam5Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam5Cal.TabIndex = 39
        Me.txtCam5Cal.Text = ""
        '
        'btnSelect4
        '
        Me.btnSelect4.Location = New System.Drawing.Point(344, 136)
        Me.btnSelect4.Name = "btnSelect4"
        Me.btnSelect4.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect4.TabIndex = 35
        Me.btnSelect4.Text = "Load"
        '
        'btnSelect3
        '
        Me.btnSelect3.Location = New System.Drawing.Point(344, 112)
        Me.btnSelect3.Name = "btnSelect3"
        Me.btnSelect3.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect3.TabIndex = 34
        Me.btnSelect3.Text = "Load"
        '
        'txtCam4Cal
        '
        Me.txtCam4Cal.Location = New System.Drawing.Point(72, 136)
        Me.txtCam4Cal.Name = "txtCam4Cal"
        Me.txtCam4Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam4Cal.TabIndex = 33
        Me.txtCam4Cal.Text = ""
        '
        'txtCam3Cal
        '
        Me.txtCam3Cal.Location = New System.Drawing.Point(72, 112)
        Me.txtCam3Cal.Name = "txtCam3Cal"
        Me.txtCam3Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam3Cal.TabIndex = 32
        Me.txtCam3Cal.Text = ""
        '
        'btnSelect2
        '
        Me.btnSelect2.Location = New System.Drawing.Point(344, 88)
        Me.btnSelect2.Name = "btnSelect2"
        Me.btnSelect2.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect2.TabIndex = 30
        Me.btnSelect2.Text = "Load"
        '
        'txtCam2Cal
        '
        Me.txtCam2Cal.Location = New System.Drawing.Point(72, 88)
        Me.txtCam2Cal.Name = "txtCam2Cal"
        Me.txtCam2Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam2Cal.TabIndex = 29
        Me.txtCam2Cal.Text = ""
        '
        'btnSelect1
        '
        Me.btnSelect1.Location = New System.Drawing.Point(344, 64)
        Me.btnSelect1.Name = "btnSelect1"
        Me.btnSelect1.Size = New System.Drawing.Size(48, 20)
        Me.btnSelect1.TabIndex = 28
        Me.btnSelect1.Text = "Load"
        '
        'txtCam1Cal
        '
        Me.txtCam1Cal.Location = New System.Drawing.Point(72, 64)
        Me.txtCam1Cal.Name = "txtCam1Cal"
        Me.txtCam1Cal.Size = New System.Drawing.Size(264, 20)
        Me.txtCam1Cal.TabIndex = 27
        Me.txtCam1Cal.Text = ""
        '
        'lblCamera1
        '
        Me.lblCamera1.Location = New System.Drawing.Point(16, 64)
        Me.lblCamera1.Name = "lblCamera1"
        Me.lblCamera1.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera1.TabIndex = 43
        Me.lblCamera1.Text = "Camera 1"
        Me.lblCamera1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCamera2
        '
        Me.lblCamera2.Location = New System.Drawing.Point(16, 88)
        Me.lblCamera2.Name = "lblCamera2"
        Me.lblCamera2.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera2.TabIndex = 44
        Me.lblCamera2.Text = "Camera 2"
        Me.lblCamera2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCamera3
        '
        Me.lblCamera3.Location = New System.Drawing.Point(16, 112)
        Me.lblCamera3.Name = "lblCamera3"
        Me.lblCamera3.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera3.TabIndex = 45
        Me.lblCamera3.Text = "Camera 3"
        Me.lblCamera3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCamera4
        '
        Me.lblCamera4.Location = New System.Drawing.Point(16, 136)
        Me.lblCamera4.Name = "lblCamera4"
        Me.lblCamera4.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera4.TabIndex = 46
        Me.lblCamera4.Text = "Camera 4"
        Me.lblCamera4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCamera5
        '
        Me.lblCamera5.Location = New System.Drawing.Point(16, 160)
        Me.lblCamera5.Name = "lblCamera5"
        Me.lblCamera5.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera5.TabIndex = 47
        Me.lblCamera5.Text = "Camera 5"
        Me.lblCamera5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCamera6
        '
        Me.lblCamera6.Location = New System.Drawing.Point(16, 184)
        Me.lblCamera6.Name = "lblCamera6"
        Me.lblCamera6.Size = New System.Drawing.Size(56, 16)
        Me.lblCamera6.TabIndex = 48
        Me.lblCamera6.Text = "Camera 6"
        Me.lblCamera6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'brnReset6
        '
        Me.brnReset6.Location = New System.Drawing.Point(400, 184)
        Me.brnReset6.Name = "brnReset6"
        Me.brnReset6.Size = New System.Drawing.Size(48, 20)
        Me.brnReset6.TabIndex = 54
        Me.brnReset6.Text = "Reset"
        '
        'btnReset5
        '
        Me.btnReset5.Location = New System.Drawing.Point(400, 160)
        Me.btnReset5.Name = "btnReset5"
        Me.btnReset5.Size = New System.Drawing.Size(48, 20)
        Me.btnReset5.TabIndex = 53
        Me.btnReset5.Text = "Reset"
        '
        'btnReset4
        '
        Me.btnReset4.Location = New System.Drawing.Point(400, 136)
        Me.btnReset4.Name = "btnReset4"
        Me.btnReset4.Size = New System.Drawing.Size(48, 20)
        Me.btnReset4.TabIndex = 52
        Me.btnReset4.Text = "Reset"
        '
        'btnReset3
        '
        Me.btnReset3.Location = New System.Drawing.Point(400, 112)
        Me.btnReset3.Name = "btnReset3"
        Me.btnReset3.Size = New System.Drawing.Size(48, 20)
        Me.btnReset3.TabIndex = 51
        Me.btnReset3.Text = "Reset"
        '
        'btnReset2
        '
        Me.btnReset2.Location = New System.Drawing.Point(400, 88)
        Me.btnReset2.Name = "btnReset2"
        Me.btnReset2.Size = New System.Drawing.Size(48, 20)
        Me.btnReset2.TabIndex = 50
        Me.btnReset2.Text = "Reset"
        '
        'btnReset1
        '
        Me.btnReset1.Location = New System.Drawing.Point(400, 64)
        Me.btnReset1.Name = "btnReset1"
        Me.btnReset1.Size = New System.Drawing.Size(48, 20)
        Me.btnReset1.TabIndex = 49
        Me.btnReset1.Text = "Reset"
        '
        'lblDetails
        '
        Me.lblDetails.Location = New System.Drawing.Point(16, 16)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(432, 32)
        Me.lblDetails.TabIndex = 55
        Me.lblDetails.Text = "Each camera supports an independant calibration.  This page allows configuration " & _
            "of the calibration for all cameras for the loaded project."
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(384, 224)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 56
        Me.btnDone.Text = "Done"
        '
        'dlgCameraCal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 256)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.brnReset6)
        Me.Controls.Add(Me.btnReset5)
        Me.Controls.Add(Me.btnReset4)
        Me.Controls.Add(Me.btnReset3)
        Me.Controls.Add(Me.btnReset2)
        Me.Controls.Add(Me.btnReset1)
        Me.Controls.Add(Me.lblCamera6)
        Me.Controls.Add(Me.lblCamera5)
        Me.Controls.Add(Me.lblCamera4)
        Me.Controls.Add(Me.lblCamera3)
        Me.Controls.Add(Me.lblCamera2)
        Me.Controls.Add(Me.lblCamera1)
        Me.Controls.Add(Me.btnSelect6)
        Me.Controls.Add(Me.btnSelect5)
        Me.Controls.Add(Me.txtCam6Cal)
        Me.Controls.Add(Me.txtCam5Cal)
        Me.Controls.Add(Me.btnSelect4)
        Me.Controls.Add(Me.btnSelect3)
        Me.Controls.Add(Me.txtCam4Cal)
        Me.Controls.Add(Me.txtCam3Cal)
        Me.Controls.Add(Me.btnSelect2)
        Me.Controls.Add(Me.txtCam2Cal)
        Me.Controls.Add(Me.btnSelect1)
        Me.Controls.Add(Me.txtCam1Cal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCameraCal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Camera Calibration Configuration"
        Me.ResumeLayout(False)

    End Sub

End Class
