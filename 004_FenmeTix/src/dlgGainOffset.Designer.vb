<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgGainOffset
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtGain As System.Windows.Forms.TextBox
    Friend WithEvents lblGain As System.Windows.Forms.Label
    Friend WithEvents lblGainDesc As System.Windows.Forms.Label
    Friend WithEvents lblOffsetDesc As System.Windows.Forms.Label
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents HSGain As System.Windows.Forms.HScrollBar
    Friend WithEvents HSOffset As System.Windows.Forms.HScrollBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtGain = New System.Windows.Forms.TextBox()
        Me.lblGain = New System.Windows.Forms.Label()
        Me.lblGainDesc = New System.Windows.Forms.Label()
        Me.lblOffsetDesc = New System.Windows.Forms.Label()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.HSGain = New System.Windows.Forms.HScrollBar()
        Me.HSOffset = New System.Windows.Forms.HScrollBar()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtGain
        '
        Me.txtGain.Location = New System.Drawing.Point(56, 16)
        Me.txtGain.Name = "txtGain"
        Me.txtGain.Size = New System.Drawing.Size(40, 20)
        Me.txtGain.TabIndex = 0
        Me.txtGain.Text = ""
        '
        'lblGain
        '
        Me.lblGain.Location = New System.Drawing.Point(8, 16)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(40, 23)
        Me.lblGain.TabIndex = 1
        Me.lblGain.Text = "Gain"
        Me.lblGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGainDesc
        '
        Me.lblGainDesc.Location = New System.Drawing.Point(104, 16)
        Me.lblGainDesc.Name = "lblGainDesc"
        Me.lblGainDesc.Size = New System.Drawing.Size(40, 23)
        Me.lblGainDesc.TabIndex = 2
        Me.lblGainDesc.Text = "(.5 - 2)"
        Me.lblGainDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOffsetDesc
        '
        Me.lblOffsetDesc.Location = New System.Drawing.Point(104, 48)
        Me.lblOffsetDesc.Name = "lblOffsetDesc"
        Me.lblOffsetDesc.Size = New System.Drawing.Size(72, 23)
        Me.lblOffsetDesc.TabIndex = 5
        Me.lblOffsetDesc.Text = "(-122 to 127)"
        Me.lblOffsetDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOffset
        '
        Me.lblOffset.Location = New System.Drawing.Point(8, 48)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(40, 23)
        Me.lblOffset.TabIndex = 4
        Me.lblOffset.Text = "Offset"
        Me.lblOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(56, 48)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(40, 20)
        Me.txtOffset.TabIndex = 3
        Me.txtOffset.Text = ""
        '
        'HSGain
        '
        Me.HSGain.Location = New System.Drawing.Point(176, 16)
        Me.HSGain.LargeChange = 1
        Me.HSGain.Maximum = 200
        Me.HSGain.Minimum = 50
        Me.HSGain.Name = "HSGain"
        Me.HSGain.Size = New System.Drawing.Size(200, 24)
        Me.HSGain.TabIndex = 6
        Me.HSGain.Value = 50
        '
        'HSOffset
        '
        Me.HSOffset.Location = New System.Drawing.Point(176, 48)
        Me.HSOffset.LargeChange = 1
        Me.HSOffset.Maximum = 127
        Me.HSOffset.Minimum = -127
        Me.HSOffset.Name = "HSOffset"
        Me.HSOffset.Size = New System.Drawing.Size(200, 24)
        Me.HSOffset.TabIndex = 7
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(296, 88)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        '
        'dlgGainOffset
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 120)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.HSOffset)
        Me.Controls.Add(Me.HSGain)
        Me.Controls.Add(Me.lblOffsetDesc)
        Me.Controls.Add(Me.lblOffset)
        Me.Controls.Add(Me.txtOffset)
        Me.Controls.Add(Me.lblGainDesc)
        Me.Controls.Add(Me.lblGain)
        Me.Controls.Add(Me.txtGain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgGainOffset"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Camera Gain and Offset"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
