<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uEyeCameraDiscovery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.DsMapped = New System.Windows.Forms.TabPage()
        Me.UsbCameraDetails6 = New FenmeTix.UsbCameraDetails()
        Me.UsbCameraDetails5 = New FenmeTix.UsbCameraDetails()
        Me.UsbCameraDetails4 = New FenmeTix.UsbCameraDetails()
        Me.UsbCameraDetails3 = New FenmeTix.UsbCameraDetails()
        Me.UsbCameraDetails2 = New FenmeTix.UsbCameraDetails()
        Me.UsbCameraDetails1 = New FenmeTix.UsbCameraDetails()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.DsMapped.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(610, 32)
        Me.Panel1.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(376, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 24)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Camera Buffer Type"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(0, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 24)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Cam Buf"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(344, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Mode"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(304, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Idx"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(224, -3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Camera Resolution"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enable"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(528, 224)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 7
        Me.btnDone.Text = "Update"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(448, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.DsMapped)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(618, 208)
        Me.TabControl1.TabIndex = 9
        '
        'DsMapped
        '
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails6)
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails5)
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails4)
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails3)
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails2)
        Me.DsMapped.Controls.Add(Me.UsbCameraDetails1)
        Me.DsMapped.Controls.Add(Me.Panel1)
        Me.DsMapped.Location = New System.Drawing.Point(4, 22)
        Me.DsMapped.Name = "DsMapped"
        Me.DsMapped.Size = New System.Drawing.Size(610, 182)
        Me.DsMapped.TabIndex = 0
        Me.DsMapped.Text = "Mapping"
        '
        'UsbCameraDetails6
        '
        Me.UsbCameraDetails6.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails6.GplCameraIndex = 0
        Me.UsbCameraDetails6.GplCameraMode = 0
        Me.UsbCameraDetails6.GplID = 6
        Me.UsbCameraDetails6.GplIsUeyeType = True
        Me.UsbCameraDetails6.Location = New System.Drawing.Point(0, 152)
        Me.UsbCameraDetails6.Name = "UsbCameraDetails6"
        Me.UsbCameraDetails6.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails6.TabIndex = 6
        '
        'UsbCameraDetails5
        '
        Me.UsbCameraDetails5.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails5.GplCameraIndex = 0
        Me.UsbCameraDetails5.GplCameraMode = 0
        Me.UsbCameraDetails5.GplID = 5
        Me.UsbCameraDetails5.GplIsUeyeType = True
        Me.UsbCameraDetails5.Location = New System.Drawing.Point(0, 128)
        Me.UsbCameraDetails5.Name = "UsbCameraDetails5"
        Me.UsbCameraDetails5.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails5.TabIndex = 5
        '
        'UsbCameraDetails4
        '
        Me.UsbCameraDetails4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails4.GplCameraIndex = 0
        Me.UsbCameraDetails4.GplCameraMode = 0
        Me.UsbCameraDetails4.GplID = 4
        Me.UsbCameraDetails4.GplIsUeyeType = True
        Me.UsbCameraDetails4.Location = New System.Drawing.Point(0, 104)
        Me.UsbCameraDetails4.Name = "UsbCameraDetails4"
        Me.UsbCameraDetails4.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails4.TabIndex = 4
        '
        'UsbCameraDetails3
        '
        Me.UsbCameraDetails3.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails3.GplCameraIndex = 0
        Me.UsbCameraDetails3.GplCameraMode = 0
        Me.UsbCameraDetails3.GplID = 3
        Me.UsbCameraDetails3.GplIsUeyeType = True
        Me.UsbCameraDetails3.Location = New System.Drawing.Point(0, 80)
        Me.UsbCameraDetails3.Name = "UsbCameraDetails3"
        Me.UsbCameraDetails3.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails3.TabIndex = 3
        '
        'UsbCameraDetails2
        '
        Me.UsbCameraDetails2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails2.GplCameraIndex = 0
        Me.UsbCameraDetails2.GplCameraMode = 0
        Me.UsbCameraDetails2.GplID = 2
        Me.UsbCameraDetails2.GplIsUeyeType = True
        Me.UsbCameraDetails2.Location = New System.Drawing.Point(0, 56)
        Me.UsbCameraDetails2.Name = "UsbCameraDetails2"
        Me.UsbCameraDetails2.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails2.TabIndex = 2
        '
        'UsbCameraDetails1
        '
        Me.UsbCameraDetails1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbCameraDetails1.GplCameraIndex = 0
        Me.UsbCameraDetails1.GplCameraMode = 0
        Me.UsbCameraDetails1.GplID = 1
        Me.UsbCameraDetails1.GplIsUeyeType = True
        Me.UsbCameraDetails1.Location = New System.Drawing.Point(0, 32)
        Me.UsbCameraDetails1.Name = "UsbCameraDetails1"
        Me.UsbCameraDetails1.Size = New System.Drawing.Size(610, 24)
        Me.UsbCameraDetails1.TabIndex = 1
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.SystemColors.Info
        Me.lblWarning.Location = New System.Drawing.Point(8, 214)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(432, 42)
        Me.lblWarning.TabIndex = 10
        Me.lblWarning.Text = "Camera Error"
        '
        'uEyeCameraDiscovery
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 264)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "uEyeCameraDiscovery"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "uEye (IDS) Camera Mapping"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.DsMapped.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents DsMapped As System.Windows.Forms.TabPage
    Friend WithEvents UsbCameraDetails1 As FenmeTix.UsbCameraDetails
    Friend WithEvents UsbCameraDetails2 As FenmeTix.UsbCameraDetails
    Friend WithEvents UsbCameraDetails3 As FenmeTix.UsbCameraDetails
    Friend WithEvents UsbCameraDetails4 As FenmeTix.UsbCameraDetails
    Friend WithEvents UsbCameraDetails5 As FenmeTix.UsbCameraDetails
    Friend WithEvents UsbCameraDetails6 As FenmeTix.UsbCameraDetails
    Friend WithEvents lblWarning As System.Windows.Forms.Label
End Class
