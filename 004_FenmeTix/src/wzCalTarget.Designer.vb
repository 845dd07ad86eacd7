Partial Class wzCalTarget
	Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

	'UserControl overrides dispose to clean up the component list.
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
	Friend WithEvents lblSpacemm As System.Windows.Forms.Label
    Friend WithEvents lblSizemm As System.Windows.Forms.Label
	Friend WithEvents txtSquareSpacing As System.Windows.Forms.TextBox
	Friend WithEvents txtSquareSize As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents lblSquareSize As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents rbLarge As System.Windows.Forms.RadioButton
	Friend WithEvents rbMedium As System.Windows.Forms.RadioButton
    Friend WithEvents rbSmall As System.Windows.Forms.RadioButton
    Friend WithEvents lblAreaPixels As System.Windows.Forms.Label
    Friend WithEvents txtArea As System.Windows.Forms.TextBox
    Friend WithEvents lblArea As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(wzCalTarget))
        Me.lblSpacemm = New System.Windows.Forms.Label
        Me.lblSizemm = New System.Windows.Forms.Label
        Me.txtSquareSpacing = New System.Windows.Forms.TextBox
        Me.txtSquareSize = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblSquareSize = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbLarge = New System.Windows.Forms.RadioButton
        Me.rbMedium = New System.Windows.Forms.RadioButton
        Me.rbSmall = New System.Windows.Forms.RadioButton
        Me.lblAreaPixels = New System.Windows.Forms.Label
        Me.txtArea = New System.Windows.Forms.TextBox
        Me.lblArea = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSpacemm
        '
        Me.lblSpacemm.Location = New System.Drawing.Point(176, 32)
        Me.lblSpacemm.Name = "lblSpacemm"
        Me.lblSpacemm.Size = New System.Drawing.Size(48, 16)
        Me.lblSpacemm.TabIndex = 32
        Me.lblSpacemm.Text = "mm"
        Me.lblSpacemm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSizemm
        '
        Me.lblSizemm.Location = New System.Drawing.Point(176, 8)
        Me.lblSizemm.Name = "lblSizemm"
        Me.lblSizemm.Size = New System.Drawing.Size(48, 16)
        Me.lblSizemm.TabIndex = 31
        Me.lblSizemm.Text = "mm"
        Me.lblSizemm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSquareSpacing
        '
        Me.txtSquareSpacing.Location = New System.Drawing.Point(112, 32)
        Me.txtSquareSpacing.Name = "txtSquareSpacing"
        Me.txtSquareSpacing.Size = New System.Drawing.Size(56, 20)
        Me.txtSquareSpacing.TabIndex = 23
        Me.txtSquareSpacing.Text = ""
        Me.txtSquareSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSquareSpacing, "Minimum area in pixels of each target element.")
        '
        'txtSquareSize
        '
        Me.txtSquareSize.Location = New System.Drawing.Point(112, 8)
        Me.txtSquareSize.Name = "txtSquareSize"
        Me.txtSquareSize.Size = New System.Drawing.Size(56, 20)
        Me.txtSquareSize.TabIndex = 21
        Me.txtSquareSize.Text = ""
        Me.txtSquareSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSquareSize, "Minimum area in pixels of each target element.")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 16)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Square Spacing"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSquareSize
        '
        Me.lblSquareSize.Location = New System.Drawing.Point(8, 8)
        Me.lblSquareSize.Name = "lblSquareSize"
        Me.lblSquareSize.Size = New System.Drawing.Size(99, 16)
        Me.lblSquareSize.TabIndex = 29
        Me.lblSquareSize.Text = "Square Size"
        Me.lblSquareSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbLarge)
        Me.GroupBox1.Controls.Add(Me.rbMedium)
        Me.GroupBox1.Controls.Add(Me.rbSmall)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 64)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Target Presets "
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
        'rbMedium
        '
        Me.rbMedium.Location = New System.Drawing.Point(72, 32)
        Me.rbMedium.Name = "rbMedium"
        Me.rbMedium.Size = New System.Drawing.Size(64, 24)
        Me.rbMedium.TabIndex = 1
        Me.rbMedium.Text = "Medium"
        Me.ToolTip1.SetToolTip(Me.rbMedium, "10mm square, 15mm pitch")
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
        'lblAreaPixels
        '
        Me.lblAreaPixels.Location = New System.Drawing.Point(176, 56)
        Me.lblAreaPixels.Name = "lblAreaPixels"
        Me.lblAreaPixels.Size = New System.Drawing.Size(48, 16)
        Me.lblAreaPixels.TabIndex = 24
        Me.lblAreaPixels.Text = "pixels"
        Me.lblAreaPixels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtArea
        '
        Me.txtArea.Location = New System.Drawing.Point(112, 56)
        Me.txtArea.Name = "txtArea"
        Me.txtArea.Size = New System.Drawing.Size(56, 20)
        Me.txtArea.TabIndex = 25
        Me.txtArea.Text = "50"
        Me.txtArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtArea, "Minimum area in pixels of each target element.")
        '
        'lblArea
        '
        Me.lblArea.Location = New System.Drawing.Point(8, 56)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(99, 16)
        Me.lblArea.TabIndex = 22
        Me.lblArea.Text = "Target min area"
        Me.lblArea.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(120, 152)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(232, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(152, 152)
        Me.Panel1.TabIndex = 34
        '
        'wzCalTarget
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblSizemm)
        Me.Controls.Add(Me.txtSquareSpacing)
        Me.Controls.Add(Me.txtSquareSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSquareSize)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblAreaPixels)
        Me.Controls.Add(Me.txtArea)
        Me.Controls.Add(Me.lblArea)
        Me.Controls.Add(Me.lblSpacemm)
        Me.Name = "wzCalTarget"
        Me.Size = New System.Drawing.Size(504, 160)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
