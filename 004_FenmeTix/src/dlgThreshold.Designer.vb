Partial Class dlgThreshold
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents lblGain As System.Windows.Forms.Label
    Friend WithEvents lblGainDesc As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents HSthreshold As System.Windows.Forms.HScrollBar
    Friend WithEvents txtThreshold As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtThreshold = New System.Windows.Forms.TextBox
        Me.lblGain = New System.Windows.Forms.Label
        Me.lblGainDesc = New System.Windows.Forms.Label
        Me.HSthreshold = New System.Windows.Forms.HScrollBar
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtThreshold
        '
        Me.txtThreshold.Location = New System.Drawing.Point(72, 16)
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.ReadOnly = True
        Me.txtThreshold.Size = New System.Drawing.Size(40, 20)
        Me.txtThreshold.TabIndex = 0
        Me.txtThreshold.Text = ""
        Me.txtThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGain
        '
        Me.lblGain.Location = New System.Drawing.Point(8, 16)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(56, 23)
        Me.lblGain.TabIndex = 1
        Me.lblGain.Text = "Threshold"
        Me.lblGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGainDesc
        '
        Me.lblGainDesc.Location = New System.Drawing.Point(120, 16)
        Me.lblGainDesc.Name = "lblGainDesc"
        Me.lblGainDesc.Size = New System.Drawing.Size(40, 23)
        Me.lblGainDesc.TabIndex = 2
        Me.lblGainDesc.Text = "1-255"
        Me.lblGainDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HSthreshold
        '
        Me.HSthreshold.LargeChange = 1
        Me.HSthreshold.Location = New System.Drawing.Point(176, 16)
        Me.HSthreshold.Maximum = 255
        Me.HSthreshold.Minimum = 1
        Me.HSthreshold.Name = "HSthreshold"
        Me.HSthreshold.Size = New System.Drawing.Size(200, 24)
        Me.HSthreshold.TabIndex = 6
        Me.HSthreshold.Value = 50
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(296, 48)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        '
        'dlgThreshold
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 80)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.HSthreshold)
        Me.Controls.Add(Me.txtThreshold)
        Me.Controls.Add(Me.lblGainDesc)
        Me.Controls.Add(Me.lblGain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgThreshold"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tool Threshold"
        Me.ResumeLayout(False)

    End Sub

End Class
