Partial Class UsbCameraDetails
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents chkName As System.Windows.Forms.CheckBox
    Friend WithEvents txtResolution As System.Windows.Forms.TextBox
    Friend WithEvents txtIndex As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents txtMode As System.Windows.Forms.TextBox
    Friend WithEvents chkColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkReverse As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkName = New System.Windows.Forms.CheckBox
        Me.txtResolution = New System.Windows.Forms.TextBox
        Me.txtIndex = New System.Windows.Forms.TextBox
        Me.btnSelect = New System.Windows.Forms.Button
        Me.lblNum = New System.Windows.Forms.Label
        Me.txtMode = New System.Windows.Forms.TextBox
        Me.chkColor = New System.Windows.Forms.CheckBox
        Me.chkReverse = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkName
        '
        Me.chkName.Location = New System.Drawing.Point(32, 2)
        Me.chkName.Name = "chkName"
        Me.chkName.Size = New System.Drawing.Size(184, 16)
        Me.chkName.TabIndex = 0
        Me.chkName.Text = "CameraName"
        '
        'txtResolution
        '
        Me.txtResolution.Location = New System.Drawing.Point(216, 0)
        Me.txtResolution.Name = "txtResolution"
        Me.txtResolution.Size = New System.Drawing.Size(80, 20)
        Me.txtResolution.TabIndex = 1
        Me.txtResolution.Text = ""
        Me.txtResolution.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIndex
        '
        Me.txtIndex.Location = New System.Drawing.Point(304, 0)
        Me.txtIndex.Name = "txtIndex"
        Me.txtIndex.Size = New System.Drawing.Size(32, 20)
        Me.txtIndex.TabIndex = 2
        Me.txtIndex.Text = "0"
        Me.txtIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(528, 0)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.Text = "Select"
        '
        'lblNum
        '
        Me.lblNum.Location = New System.Drawing.Point(2, 2)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(24, 14)
        Me.lblNum.TabIndex = 4
        Me.lblNum.Text = "1"
        Me.lblNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMode
        '
        Me.txtMode.Location = New System.Drawing.Point(344, 0)
        Me.txtMode.Name = "txtMode"
        Me.txtMode.Size = New System.Drawing.Size(32, 20)
        Me.txtMode.TabIndex = 5
        Me.txtMode.Text = "0"
        Me.txtMode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkColor
        '
        Me.chkColor.Location = New System.Drawing.Point(384, 3)
        Me.chkColor.Name = "chkColor"
        Me.chkColor.Size = New System.Drawing.Size(64, 16)
        Me.chkColor.TabIndex = 6
        Me.chkColor.Text = "Is Color"
        '
        'chkReverse
        '
        Me.chkReverse.Location = New System.Drawing.Point(448, 3)
        Me.chkReverse.Name = "chkReverse"
        Me.chkReverse.Size = New System.Drawing.Size(80, 16)
        Me.chkReverse.TabIndex = 7
        Me.chkReverse.Text = "Is Reverse"
        '
        'UsbCameraDetails
        '
        Me.Controls.Add(Me.chkReverse)
        Me.Controls.Add(Me.chkColor)
        Me.Controls.Add(Me.txtMode)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.txtIndex)
        Me.Controls.Add(Me.txtResolution)
        Me.Controls.Add(Me.chkName)
        Me.Name = "UsbCameraDetails"
        Me.Size = New System.Drawing.Size(608, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
