Partial Class dlgCalTargetConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblArea As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtArea As System.Windows.Forms.TextBox
    Friend WithEvents lblAreaPixels As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSmall As System.Windows.Forms.RadioButton
    Friend WithEvents rbMedium As System.Windows.Forms.RadioButton
    Friend WithEvents rbLarge As System.Windows.Forms.RadioButton
    Friend WithEvents lblSpacemm As System.Windows.Forms.Label
    Friend WithEvents lblSizemm As System.Windows.Forms.Label
    Friend WithEvents txtSquareSpacing As System.Windows.Forms.TextBox
    Friend WithEvents txtSquareSize As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSquareSize As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgCalTargetConfig))
        Me.lblArea = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtArea = New System.Windows.Forms.TextBox()
        Me.rbSmall = New System.Windows.Forms.RadioButton()
        Me.rbMedium = New System.Windows.Forms.RadioButton()
        Me.rbLarge = New System.Windows.Forms.RadioButton()
        Me.txtSquareSpacing = New System.Windows.Forms.TextBox()
        Me.txtSquareSize = New System.Windows.Forms.TextBox()
        Me.lblAreaPixels = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblSpacemm = New System.Windows.Forms.Label()
        Me.lblSizemm = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSquareSize = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblArea
        '
        Me.lblArea.Location = New System.Drawing.Point(13, 64)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(99, 16)
        Me.lblArea.TabIndex = 0
        Me.lblArea.Text = "Target min area"
        Me.lblArea.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtArea
        '
        Me.txtArea.Location = New System.Drawing.Point(117, 64)
        Me.txtArea.Name = "txtArea"
        Me.txtArea.Size = New System.Drawing.Size(56, 20)
        Me.txtArea.TabIndex = 2
        Me.txtArea.Text = ""
        Me.txtArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtArea, "Minimum area in pixels of each target element.")
        '
        'rbSmall
        '
        Me.rbSmall.Location = New System.Drawing.Point(16, 32)
        Me.rbSmall.Name = "rbSmall"
        Me.rbSmall.Size = New System.Drawing.Size(56, 24)
        Me.rbSmall.TabIndex = 0
        Me.rbSmall.Text = "Small"
        Me.ToolTip1.SetToolTip(Me.rbSmall, "5mm square, 7.5mm pitch")
        '
        'rbMedium
        '
        Me.rbMedium.Location = New System.Drawing.Point(72, 32)
        Me.rbMedium.Name = "rbMedium"
        Me.rbMedium.Size = New System.Drawing.Size(64, 24)
        Me.rbMedium.TabIndex = 1
        Me.rbMedium.Text = "Medium"
        Me.ToolTip1.SetToolTip(Me.rbMedium, "10mm square, 15mm pitch")
        '
        'rbLarge
        '
        Me.rbLarge.Checked = True
        Me.rbLarge.Location = New System.Drawing.Point(136, 32)
        Me.rbLarge.Name = "rbLarge"
        Me.rbLarge.Size = New System.Drawing.Size(56, 24)
        Me.rbLarge.TabIndex = 2
        Me.rbLarge.TabStop = True
        Me.rbLarge.Text = "Large"
        Me.ToolTip1.SetToolTip(Me.rbLarge, "20mm square, 30mm pitch")
        '
        'txtSquareSpacing
        '
        Me.txtSquareSpacing.Location = New System.Drawing.Point(117, 40)
        Me.txtSquareSpacing.Name = "txtSquareSpacing"
        Me.txtSquareSpacing.Size = New System.Drawing.Size(56, 20)
        Me.txtSquareSpacing.TabIndex = 1
        Me.txtSquareSpacing.Text = ""
        Me.txtSquareSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSquareSpacing, "Minimum area in pixels of each target element.")
        '
        'txtSquareSize
        '
        Me.txtSquareSize.Location = New System.Drawing.Point(117, 16)
        Me.txtSquareSize.Name = "txtSquareSize"
        Me.txtSquareSize.Size = New System.Drawing.Size(56, 20)
        Me.txtSquareSize.TabIndex = 0
        Me.txtSquareSize.Text = ""
        Me.txtSquareSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSquareSize, "Minimum area in pixels of each target element.")
        '
        'lblAreaPixels
        '
        Me.lblAreaPixels.Location = New System.Drawing.Point(181, 64)
        Me.lblAreaPixels.Name = "lblAreaPixels"
        Me.lblAreaPixels.Size = New System.Drawing.Size(48, 16)
        Me.lblAreaPixels.TabIndex = 2
        Me.lblAreaPixels.Text = "pixels"
        Me.lblAreaPixels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(144, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnOkay
        '
        Me.btnOkay.Location = New System.Drawing.Point(32, 176)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.TabIndex = 3
        Me.btnOkay.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbLarge)
        Me.GroupBox1.Controls.Add(Me.rbMedium)
        Me.GroupBox1.Controls.Add(Me.rbSmall)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 96)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 64)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Target Presets "
        '
        'lblSpacemm
        '
        Me.lblSpacemm.Location = New System.Drawing.Point(181, 40)
        Me.lblSpacemm.Name = "lblSpacemm"
        Me.lblSpacemm.Size = New System.Drawing.Size(48, 16)
        Me.lblSpacemm.TabIndex = 20
        Me.lblSpacemm.Text = "mm"
        Me.lblSpacemm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSizemm
        '
        Me.lblSizemm.Location = New System.Drawing.Point(181, 16)
        Me.lblSizemm.Name = "lblSizemm"
        Me.lblSizemm.Size = New System.Drawing.Size(48, 16)
        Me.lblSizemm.TabIndex = 19
        Me.lblSizemm.Text = "mm"
        Me.lblSizemm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 16)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Square Spacing"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSquareSize
        '
        Me.lblSquareSize.Location = New System.Drawing.Point(13, 16)
        Me.lblSquareSize.Name = "lblSquareSize"
        Me.lblSquareSize.Size = New System.Drawing.Size(99, 16)
        Me.lblSquareSize.TabIndex = 15
        Me.lblSquareSize.Text = "Square Size"
        Me.lblSquareSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgCalTargetConfig
        '
        Me.AcceptButton = Me.btnOkay
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(242, 208)
        Me.Controls.Add(Me.lblSpacemm)
        Me.Controls.Add(Me.lblSizemm)
        Me.Controls.Add(Me.txtSquareSpacing)
        Me.Controls.Add(Me.txtSquareSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSquareSize)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOkay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblAreaPixels)
        Me.Controls.Add(Me.txtArea)
        Me.Controls.Add(Me.lblArea)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgCalTargetConfig"
        Me.Text = "Calibration Target Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
