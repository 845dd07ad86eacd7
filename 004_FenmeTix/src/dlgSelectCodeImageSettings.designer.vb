<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectCodeImageSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents chkLeftToRight As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumericBarcode As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvertUPCtoEAN As System.Windows.Forms.CheckBox
    Friend WithEvents chkBottomToTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkTopToBottom As System.Windows.Forms.CheckBox
    Friend WithEvents chkRightToleft As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCheckDigits As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowDuplicates As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseOversampling As System.Windows.Forms.CheckBox
    Friend WithEvents chkMedianFilter As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtNoiseReduction As System.Windows.Forms.TextBox
    Friend WithEvents txtLineJump As System.Windows.Forms.TextBox
    Friend WithEvents txtSkewTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtSkewLineJump As System.Windows.Forms.TextBox
    Friend WithEvents txtMinLength As System.Windows.Forms.TextBox
    Friend WithEvents txtQuitZone As System.Windows.Forms.TextBox
    Friend WithEvents txtProcessLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtMinSpaceWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtGammaCorrection As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxLength As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMaxLength = New System.Windows.Forms.TextBox()
        Me.txtGammaCorrection = New System.Windows.Forms.TextBox()
        Me.txtMinSpaceWidth = New System.Windows.Forms.TextBox()
        Me.txtProcessLevel = New System.Windows.Forms.TextBox()
        Me.txtQuitZone = New System.Windows.Forms.TextBox()
        Me.txtMinLength = New System.Windows.Forms.TextBox()
        Me.txtSkewLineJump = New System.Windows.Forms.TextBox()
        Me.txtSkewTolerance = New System.Windows.Forms.TextBox()
        Me.txtLineJump = New System.Windows.Forms.TextBox()
        Me.txtNoiseReduction = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkNumericBarcode = New System.Windows.Forms.CheckBox()
        Me.chkConvertUPCtoEAN = New System.Windows.Forms.CheckBox()
        Me.chkShowCheckDigits = New System.Windows.Forms.CheckBox()
        Me.chkAllowDuplicates = New System.Windows.Forms.CheckBox()
        Me.chkUseOversampling = New System.Windows.Forms.CheckBox()
        Me.chkMedianFilter = New System.Windows.Forms.CheckBox()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.chkLeftToRight = New System.Windows.Forms.CheckBox()
        Me.chkBottomToTop = New System.Windows.Forms.CheckBox()
        Me.chkTopToBottom = New System.Windows.Forms.CheckBox()
        Me.chkRightToleft = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtMaxLength)
        Me.GroupBox1.Controls.Add(Me.txtGammaCorrection)
        Me.GroupBox1.Controls.Add(Me.txtMinSpaceWidth)
        Me.GroupBox1.Controls.Add(Me.txtProcessLevel)
        Me.GroupBox1.Controls.Add(Me.txtQuitZone)
        Me.GroupBox1.Controls.Add(Me.txtMinLength)
        Me.GroupBox1.Controls.Add(Me.txtSkewLineJump)
        Me.GroupBox1.Controls.Add(Me.txtSkewTolerance)
        Me.GroupBox1.Controls.Add(Me.txtLineJump)
        Me.GroupBox1.Controls.Add(Me.txtNoiseReduction)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chkNumericBarcode)
        Me.GroupBox1.Controls.Add(Me.chkConvertUPCtoEAN)
        Me.GroupBox1.Controls.Add(Me.chkShowCheckDigits)
        Me.GroupBox1.Controls.Add(Me.chkAllowDuplicates)
        Me.GroupBox1.Controls.Add(Me.chkUseOversampling)
        Me.GroupBox1.Controls.Add(Me.chkMedianFilter)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(346, 240)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Barcode Image Settings"
        '
        'txtMaxLength
        '
        Me.txtMaxLength.Location = New System.Drawing.Point(288, 128)
        Me.txtMaxLength.Name = "txtMaxLength"
        Me.txtMaxLength.Size = New System.Drawing.Size(32, 20)
        Me.txtMaxLength.TabIndex = 49
        Me.txtMaxLength.Text = ""
        Me.txtMaxLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtMaxLength, "Largest length for a barcode string, including checksum characters.")
        '
        'txtGammaCorrection
        '
        Me.txtGammaCorrection.Location = New System.Drawing.Point(288, 104)
        Me.txtGammaCorrection.Name = "txtGammaCorrection"
        Me.txtGammaCorrection.Size = New System.Drawing.Size(32, 20)
        Me.txtGammaCorrection.TabIndex = 48
        Me.txtGammaCorrection.Text = ""
        Me.txtGammaCorrection.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtGammaCorrection, "Value other than '100' a gamma correction value is applied to the image prior to reading.")
        '
        'txtMinSpaceWidth
        '
        Me.txtMinSpaceWidth.Location = New System.Drawing.Point(288, 80)
        Me.txtMinSpaceWidth.Name = "txtMinSpaceWidth"
        Me.txtMinSpaceWidth.Size = New System.Drawing.Size(32, 20)
        Me.txtMinSpaceWidth.TabIndex = 47
        Me.txtMinSpaceWidth.Text = ""
        Me.txtMinSpaceWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtMinSpaceWidth, "The minimum acceptable size for a space between the bars in a barcode.  When set to '0' a value is automatically determined.")
        '
        'txtProcessLevel
        '
        Me.txtProcessLevel.Location = New System.Drawing.Point(288, 56)
        Me.txtProcessLevel.Name = "txtProcessLevel"
        Me.txtProcessLevel.Size = New System.Drawing.Size(32, 20)
        Me.txtProcessLevel.TabIndex = 46
        Me.txtProcessLevel.Text = ""
        Me.txtProcessLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtProcessLevel, "Controls the amount of processing time spent reading barcode values from the image.")
        '
        'txtQuitZone
        '
        Me.txtQuitZone.Location = New System.Drawing.Point(288, 32)
        Me.txtQuitZone.Name = "txtQuitZone"
        Me.txtQuitZone.Size = New System.Drawing.Size(32, 20)
        Me.txtQuitZone.TabIndex = 45
        Me.txtQuitZone.Text = ""
        Me.txtQuitZone.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtQuitZone, "Ignore those parts of the line that are not preceded by the number of white pixels.")
        '
        'txtMinLength
        '
        Me.txtMinLength.Location = New System.Drawing.Point(120, 128)
        Me.txtMinLength.Name = "txtMinLength"
        Me.txtMinLength.Size = New System.Drawing.Size(32, 20)
        Me.txtMinLength.TabIndex = 44
        Me.txtMinLength.Text = ""
        Me.txtMinLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtMinLength, "The smallest length for a barcode string, including checksum characters.")
        '
        'txtSkewLineJump
        '
        Me.txtSkewLineJump.Location = New System.Drawing.Point(120, 104)
        Me.txtSkewLineJump.Name = "txtSkewLineJump"
        Me.txtSkewLineJump.Size = New System.Drawing.Size(32, 20)
        Me.txtSkewLineJump.TabIndex = 43
        Me.txtSkewLineJump.Text = ""
        Me.txtSkewLineJump.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtSkewLineJump, "Effects the phase of the scanning process concerned with searching for skewed barcodes. Default = 9")
        '
        'txtSkewTolerance
        '
        Me.txtSkewTolerance.Location = New System.Drawing.Point(120, 80)
        Me.txtSkewTolerance.Name = "txtSkewTolerance"
        Me.txtSkewTolerance.Size = New System.Drawing.Size(32, 20)
        Me.txtSkewTolerance.TabIndex = 42
        Me.txtSkewTolerance.Text = ""
        Me.txtSkewTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLineJump
        '
        Me.txtLineJump.Location = New System.Drawing.Point(120, 56)
        Me.txtLineJump.Name = "txtLineJump"
        Me.txtLineJump.Size = New System.Drawing.Size(32, 20)
        Me.txtLineJump.TabIndex = 41
        Me.txtLineJump.Text = ""
        Me.txtLineJump.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtLineJump, "Controls how many scan lines are missed between checks for a bardcode.  (Range 1 to n)")
        '
        'txtNoiseReduction
        '
        Me.txtNoiseReduction.Location = New System.Drawing.Point(120, 32)
        Me.txtNoiseReduction.Name = "txtNoiseReduction"
        Me.txtNoiseReduction.Size = New System.Drawing.Size(32, 20)
        Me.txtNoiseReduction.TabIndex = 40
        Me.txtNoiseReduction.Text = ""
        Me.txtNoiseReduction.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtNoiseReduction, "None zero value will run an image through a noise reduction filter before scanning.  Filter removes marks from an image that are unlikely to be part of a barcode. (range 0 to 20).")
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(184, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 23)
        Me.Label10.TabIndex = 39
        Me.Label10.Text = "Gamma Correction"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(184, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 23)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "Quite Zone"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(184, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 23)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Process Level"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(184, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 23)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Min Space Width"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(184, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 23)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Max Length"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 23)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Min length"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 23)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Skew Line Jump"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 23)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Skew Tolerance"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 23)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Line Jump"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 23)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Noise Reduction"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNumericBarcode
        '
        Me.chkNumericBarcode.Location = New System.Drawing.Point(184, 160)
        Me.chkNumericBarcode.Name = "chkNumericBarcode"
        Me.chkNumericBarcode.Size = New System.Drawing.Size(144, 24)
        Me.chkNumericBarcode.TabIndex = 12
        Me.chkNumericBarcode.Text = "Numeric Barcode"
        '
        'chkConvertUPCtoEAN
        '
        Me.chkConvertUPCtoEAN.Location = New System.Drawing.Point(16, 208)
        Me.chkConvertUPCtoEAN.Name = "chkConvertUPCtoEAN"
        Me.chkConvertUPCtoEAN.Size = New System.Drawing.Size(168, 24)
        Me.chkConvertUPCtoEAN.TabIndex = 11
        Me.chkConvertUPCtoEAN.Text = "Convert UPC-E to EAN-13"
        Me.ToolTip1.SetToolTip(Me.chkConvertUPCtoEAN, "Convert type UPC-E barcodes into EAN-13.")
        '
        'chkShowCheckDigits
        '
        Me.chkShowCheckDigits.Location = New System.Drawing.Point(184, 208)
        Me.chkShowCheckDigits.Name = "chkShowCheckDigits"
        Me.chkShowCheckDigits.Size = New System.Drawing.Size(144, 24)
        Me.chkShowCheckDigits.TabIndex = 14
        Me.chkShowCheckDigits.Text = "Show Check Digits"
        Me.ToolTip1.SetToolTip(Me.chkShowCheckDigits, "Include the barcode check digit in the returned string.  Only applys to codes with built in check digits.")
        '
        'chkAllowDuplicates
        '
        Me.chkAllowDuplicates.Location = New System.Drawing.Point(184, 184)
        Me.chkAllowDuplicates.Name = "chkAllowDuplicates"
        Me.chkAllowDuplicates.Size = New System.Drawing.Size(144, 24)
        Me.chkAllowDuplicates.TabIndex = 13
        Me.chkAllowDuplicates.Text = "Allow Duplicates"
        Me.ToolTip1.SetToolTip(Me.chkAllowDuplicates, "Prevent reporting of duplicate barcodes on the same iamge.")
        '
        'chkUseOversampling
        '
        Me.chkUseOversampling.Location = New System.Drawing.Point(16, 184)
        Me.chkUseOversampling.Name = "chkUseOversampling"
        Me.chkUseOversampling.Size = New System.Drawing.Size(168, 24)
        Me.chkUseOversampling.TabIndex = 10
        Me.chkUseOversampling.Text = "Use Oversampling"
        Me.ToolTip1.SetToolTip(Me.chkUseOversampling, "Samples 3 lines at a time (skipping 2 lines between each sample).  Improves performance for large codes.")
        '
        'chkMedianFilter
        '
        Me.chkMedianFilter.Location = New System.Drawing.Point(16, 160)
        Me.chkMedianFilter.Name = "chkMedianFilter"
        Me.chkMedianFilter.Size = New System.Drawing.Size(168, 24)
        Me.chkMedianFilter.TabIndex = 9
        Me.chkMedianFilter.Text = "Median Filter"
        Me.ToolTip1.SetToolTip(Me.chkMedianFilter, "Applies a median filter to the image before checking for barcodes.  For high resolution images that contain speckles of black and white this setting can improve robustness.")
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(272, 336)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 19
        Me.btnDone.Text = "Done"
        '
        'chkLeftToRight
        '
        Me.chkLeftToRight.Location = New System.Drawing.Point(16, 16)
        Me.chkLeftToRight.Name = "chkLeftToRight"
        Me.chkLeftToRight.TabIndex = 15
        Me.chkLeftToRight.Text = "Left to Right"
        Me.ToolTip1.SetToolTip(Me.chkLeftToRight, "Search for codes left to right")
        '
        'chkBottomToTop
        '
        Me.chkBottomToTop.Location = New System.Drawing.Point(184, 40)
        Me.chkBottomToTop.Name = "chkBottomToTop"
        Me.chkBottomToTop.TabIndex = 18
        Me.chkBottomToTop.Text = "Bottom to Top"
        Me.ToolTip1.SetToolTip(Me.chkBottomToTop, "Search for codes bottom to top.")
        '
        'chkTopToBottom
        '
        Me.chkTopToBottom.Location = New System.Drawing.Point(184, 16)
        Me.chkTopToBottom.Name = "chkTopToBottom"
        Me.chkTopToBottom.TabIndex = 17
        Me.chkTopToBottom.Text = "Top to Bottom"
        Me.ToolTip1.SetToolTip(Me.chkTopToBottom, "Search for codes top to bottom")
        '
        'chkRightToleft
        '
        Me.chkRightToleft.Location = New System.Drawing.Point(16, 40)
        Me.chkRightToleft.Name = "chkRightToleft"
        Me.chkRightToleft.TabIndex = 16
        Me.chkRightToleft.Text = "Right to Left"
        Me.ToolTip1.SetToolTip(Me.chkRightToleft, "Search for codes right to left")
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkBottomToTop)
        Me.GroupBox2.Controls.Add(Me.chkTopToBottom)
        Me.GroupBox2.Controls.Add(Me.chkRightToleft)
        Me.GroupBox2.Controls.Add(Me.chkLeftToRight)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 248)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(346, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Search Methods "
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'dlgSelectCodeImageSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 368)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnDone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgSelectCodeImageSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Barcode Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
