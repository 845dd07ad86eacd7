<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectCodes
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCode39 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode128 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode25_Interleaved As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode25_nonInterleaved As System.Windows.Forms.CheckBox
    Friend WithEvents chkCodabar As System.Windows.Forms.CheckBox
    Friend WithEvents chkEAN_8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUPC_E As System.Windows.Forms.CheckBox
    Friend WithEvents chkPDF_417 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataMatrix As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataBar As System.Windows.Forms.CheckBox
    Friend WithEvents chkPatchCodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode39_checksum As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode39_startstop As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode25_checksum As System.Windows.Forms.CheckBox
    Friend WithEvents chkEAN_13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUPC_a As System.Windows.Forms.CheckBox
    Friend WithEvents chkPDF_417_Micro As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode39_extended As System.Windows.Forms.CheckBox
    Friend WithEvents chkCode128_Short As System.Windows.Forms.CheckBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents chkCode93 As System.Windows.Forms.CheckBox
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkCode93 = New System.Windows.Forms.CheckBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.chkCode128_Short = New System.Windows.Forms.CheckBox
        Me.chkCode39_extended = New System.Windows.Forms.CheckBox
        Me.chkPDF_417_Micro = New System.Windows.Forms.CheckBox
        Me.chkUPC_a = New System.Windows.Forms.CheckBox
        Me.chkEAN_13 = New System.Windows.Forms.CheckBox
        Me.chkCode25_checksum = New System.Windows.Forms.CheckBox
        Me.chkCode39_startstop = New System.Windows.Forms.CheckBox
        Me.chkCode39_checksum = New System.Windows.Forms.CheckBox
        Me.chkPatchCodes = New System.Windows.Forms.CheckBox
        Me.chkDataBar = New System.Windows.Forms.CheckBox
        Me.chkDataMatrix = New System.Windows.Forms.CheckBox
        Me.chkPDF_417 = New System.Windows.Forms.CheckBox
        Me.chkUPC_E = New System.Windows.Forms.CheckBox
        Me.chkEAN_8 = New System.Windows.Forms.CheckBox
        Me.chkCodabar = New System.Windows.Forms.CheckBox
        Me.chkCode25_nonInterleaved = New System.Windows.Forms.CheckBox
        Me.chkCode25_Interleaved = New System.Windows.Forms.CheckBox
        Me.chkCode128 = New System.Windows.Forms.CheckBox
        Me.chkCode39 = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkCode93)
        Me.GroupBox1.Controls.Add(Me.btnDone)
        Me.GroupBox1.Controls.Add(Me.chkCode128_Short)
        Me.GroupBox1.Controls.Add(Me.chkCode39_extended)
        Me.GroupBox1.Controls.Add(Me.chkPDF_417_Micro)
        Me.GroupBox1.Controls.Add(Me.chkUPC_a)
        Me.GroupBox1.Controls.Add(Me.chkEAN_13)
        Me.GroupBox1.Controls.Add(Me.chkCode25_checksum)
        Me.GroupBox1.Controls.Add(Me.chkCode39_startstop)
        Me.GroupBox1.Controls.Add(Me.chkCode39_checksum)
        Me.GroupBox1.Controls.Add(Me.chkPatchCodes)
        Me.GroupBox1.Controls.Add(Me.chkDataBar)
        Me.GroupBox1.Controls.Add(Me.chkDataMatrix)
        Me.GroupBox1.Controls.Add(Me.chkPDF_417)
        Me.GroupBox1.Controls.Add(Me.chkUPC_E)
        Me.GroupBox1.Controls.Add(Me.chkEAN_8)
        Me.GroupBox1.Controls.Add(Me.chkCodabar)
        Me.GroupBox1.Controls.Add(Me.chkCode25_nonInterleaved)
        Me.GroupBox1.Controls.Add(Me.chkCode25_Interleaved)
        Me.GroupBox1.Controls.Add(Me.chkCode128)
        Me.GroupBox1.Controls.Add(Me.chkCode39)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(226, 522)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Barcode Types "
        '
        'chkCode93
        '
        Me.chkCode93.Location = New System.Drawing.Point(16, 488)
        Me.chkCode93.Name = "chkCode93"
        Me.chkCode93.TabIndex = 20
        Me.chkCode93.Text = "Code 93"
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(144, 488)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 19
        Me.btnDone.Text = "Done"
        '
        'chkCode128_Short
        '
        Me.chkCode128_Short.Location = New System.Drawing.Point(16, 152)
        Me.chkCode128_Short.Name = "chkCode128_Short"
        Me.chkCode128_Short.TabIndex = 5
        Me.chkCode128_Short.Text = "Code 128 Short"
        '
        'chkCode39_extended
        '
        Me.chkCode39_extended.Location = New System.Drawing.Point(32, 96)
        Me.chkCode39_extended.Name = "chkCode39_extended"
        Me.chkCode39_extended.Size = New System.Drawing.Size(136, 24)
        Me.chkCode39_extended.TabIndex = 3
        Me.chkCode39_extended.Text = "Extended"
        '
        'chkPDF_417_Micro
        '
        Me.chkPDF_417_Micro.Location = New System.Drawing.Point(16, 392)
        Me.chkPDF_417_Micro.Name = "chkPDF_417_Micro"
        Me.chkPDF_417_Micro.TabIndex = 15
        Me.chkPDF_417_Micro.Text = "PDF-417 Micro"
        '
        'chkUPC_a
        '
        Me.chkUPC_a.Location = New System.Drawing.Point(32, 320)
        Me.chkUPC_a.Name = "chkUPC_a"
        Me.chkUPC_a.TabIndex = 12
        Me.chkUPC_a.Text = "UPC-A"
        '
        'chkEAN_13
        '
        Me.chkEAN_13.Location = New System.Drawing.Point(16, 296)
        Me.chkEAN_13.Name = "chkEAN_13"
        Me.chkEAN_13.TabIndex = 11
        Me.chkEAN_13.Text = "EAN-13"
        '
        'chkCode25_checksum
        '
        Me.chkCode25_checksum.Location = New System.Drawing.Point(32, 224)
        Me.chkCode25_checksum.Name = "chkCode25_checksum"
        Me.chkCode25_checksum.Size = New System.Drawing.Size(136, 24)
        Me.chkCode25_checksum.TabIndex = 8
        Me.chkCode25_checksum.Text = "Code 25 Checksum"
        '
        'chkCode39_startstop
        '
        Me.chkCode39_startstop.Location = New System.Drawing.Point(32, 72)
        Me.chkCode39_startstop.Name = "chkCode39_startstop"
        Me.chkCode39_startstop.Size = New System.Drawing.Size(136, 24)
        Me.chkCode39_startstop.TabIndex = 2
        Me.chkCode39_startstop.Text = "Code 39 Start/Stop"
        '
        'chkCode39_checksum
        '
        Me.chkCode39_checksum.Location = New System.Drawing.Point(32, 48)
        Me.chkCode39_checksum.Name = "chkCode39_checksum"
        Me.chkCode39_checksum.Size = New System.Drawing.Size(136, 24)
        Me.chkCode39_checksum.TabIndex = 1
        Me.chkCode39_checksum.Text = "Code 39 Checksum"
        '
        'chkPatchCodes
        '
        Me.chkPatchCodes.Location = New System.Drawing.Point(16, 464)
        Me.chkPatchCodes.Name = "chkPatchCodes"
        Me.chkPatchCodes.TabIndex = 18
        Me.chkPatchCodes.Text = "Patch Codes"
        '
        'chkDataBar
        '
        Me.chkDataBar.Location = New System.Drawing.Point(16, 440)
        Me.chkDataBar.Name = "chkDataBar"
        Me.chkDataBar.TabIndex = 17
        Me.chkDataBar.Text = "Databar"
        '
        'chkDataMatrix
        '
        Me.chkDataMatrix.Location = New System.Drawing.Point(16, 416)
        Me.chkDataMatrix.Name = "chkDataMatrix"
        Me.chkDataMatrix.TabIndex = 16
        Me.chkDataMatrix.Text = "Data Matrix"
        '
        'chkPDF_417
        '
        Me.chkPDF_417.Location = New System.Drawing.Point(16, 368)
        Me.chkPDF_417.Name = "chkPDF_417"
        Me.chkPDF_417.TabIndex = 14
        Me.chkPDF_417.Text = "PDF-417"
        '
        'chkUPC_E
        '
        Me.chkUPC_E.Location = New System.Drawing.Point(16, 344)
        Me.chkUPC_E.Name = "chkUPC_E"
        Me.chkUPC_E.TabIndex = 13
        Me.chkUPC_E.Text = "UPC-E"
        '
        'chkEAN_8
        '
        Me.chkEAN_8.Location = New System.Drawing.Point(16, 272)
        Me.chkEAN_8.Name = "chkEAN_8"
        Me.chkEAN_8.TabIndex = 10
        Me.chkEAN_8.Text = "EAN-8"
        '
        'chkCodabar
        '
        Me.chkCodabar.Location = New System.Drawing.Point(16, 248)
        Me.chkCodabar.Name = "chkCodabar"
        Me.chkCodabar.TabIndex = 9
        Me.chkCodabar.Text = "Codabar"
        '
        'chkCode25_nonInterleaved
        '
        Me.chkCode25_nonInterleaved.Location = New System.Drawing.Point(16, 200)
        Me.chkCode25_nonInterleaved.Name = "chkCode25_nonInterleaved"
        Me.chkCode25_nonInterleaved.Size = New System.Drawing.Size(160, 24)
        Me.chkCode25_nonInterleaved.TabIndex = 7
        Me.chkCode25_nonInterleaved.Text = "Code 25 (non-interleaved)"
        '
        'chkCode25_Interleaved
        '
        Me.chkCode25_Interleaved.Location = New System.Drawing.Point(16, 176)
        Me.chkCode25_Interleaved.Name = "chkCode25_Interleaved"
        Me.chkCode25_Interleaved.Size = New System.Drawing.Size(152, 24)
        Me.chkCode25_Interleaved.TabIndex = 6
        Me.chkCode25_Interleaved.Text = "Code 25 (interleaved)"
        '
        'chkCode128
        '
        Me.chkCode128.Location = New System.Drawing.Point(16, 128)
        Me.chkCode128.Name = "chkCode128"
        Me.chkCode128.TabIndex = 4
        Me.chkCode128.Text = "Code 128"
        '
        'chkCode39
        '
        Me.chkCode39.Location = New System.Drawing.Point(16, 24)
        Me.chkCode39.Name = "chkCode39"
        Me.chkCode39.TabIndex = 0
        Me.chkCode39.Text = "Code 39"
        '
        'dlgSelectCodes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(242, 536)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgSelectCodes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search for Barcode Types"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
