<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgZoom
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

    Friend WithEvents lblGain As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents HSZoom As System.Windows.Forms.TrackBar
    Friend WithEvents ZoomTimer As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblGain = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblZoom = New System.Windows.Forms.Label
        Me.HSZoom = New System.Windows.Forms.TrackBar
        Me.ZoomTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.HSZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblGain
        '
        Me.lblGain.Location = New System.Drawing.Point(8, 16)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(72, 23)
        Me.lblGain.TabIndex = 1
        Me.lblGain.Text = "Zoom Factor"
        Me.lblGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(296, 48)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        '
        'lblZoom
        '
        Me.lblZoom.Location = New System.Drawing.Point(168, 48)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(100, 16)
        Me.lblZoom.TabIndex = 9
        Me.lblZoom.Text = ".5"
        Me.lblZoom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'HSZoom
        '
        Me.HSZoom.LargeChange = 1
        Me.HSZoom.Location = New System.Drawing.Point(88, 8)
        Me.HSZoom.Maximum = 50
        Me.HSZoom.Minimum = 2
        Me.HSZoom.Name = "HSZoom"
        Me.HSZoom.Size = New System.Drawing.Size(288, 45)
        Me.HSZoom.TabIndex = 4
        Me.HSZoom.TickFrequency = 2
        Me.HSZoom.Value = 2
        '
        'ZoomTimer
        '
        Me.ZoomTimer.Interval = 500
        '
        'dlgZoom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 80)
        Me.Controls.Add(Me.lblZoom)
        Me.Controls.Add(Me.HSZoom)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblGain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgZoom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Vision Window Zoom Factor"
        CType(Me.HSZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
