<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAdvancedOptions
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
    Friend WithEvents chkAvgZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseZ As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoLocate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoMove As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkJt1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoFree As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkAvgZ = New System.Windows.Forms.CheckBox
        Me.chkUseZ = New System.Windows.Forms.CheckBox
        Me.chkAutoLocate = New System.Windows.Forms.CheckBox
        Me.chkAutoMove = New System.Windows.Forms.CheckBox
        Me.chkJt6 = New System.Windows.Forms.CheckBox
        Me.chkJt5 = New System.Windows.Forms.CheckBox
        Me.chkJt4 = New System.Windows.Forms.CheckBox
        Me.chkJt3 = New System.Windows.Forms.CheckBox
        Me.chkJt2 = New System.Windows.Forms.CheckBox
        Me.chkJt1 = New System.Windows.Forms.CheckBox
        Me.chkAutoFree = New System.Windows.Forms.CheckBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblFree = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkAvgZ
        '
        Me.chkAvgZ.Location = New System.Drawing.Point(32, 144)
        Me.chkAvgZ.Name = "chkAvgZ"
        Me.chkAvgZ.Size = New System.Drawing.Size(376, 24)
        Me.chkAvgZ.TabIndex = 26
        Me.chkAvgZ.Text = "Average the Z results (assumes flat surface with robot work surface)"
        '
        'chkUseZ
        '
        Me.chkUseZ.Location = New System.Drawing.Point(16, 120)
        Me.chkUseZ.Name = "chkUseZ"
        Me.chkUseZ.Size = New System.Drawing.Size(264, 24)
        Me.chkUseZ.TabIndex = 25
        Me.chkUseZ.Text = "Use the Z axis results as part of the calibration"
        '
        'chkAutoLocate
        '
        Me.chkAutoLocate.Location = New System.Drawing.Point(32, 88)
        Me.chkAutoLocate.Name = "chkAutoLocate"
        Me.chkAutoLocate.Size = New System.Drawing.Size(264, 24)
        Me.chkAutoLocate.TabIndex = 24
        Me.chkAutoLocate.Text = "Automatically locate object after teaching"
        '
        'chkAutoMove
        '
        Me.chkAutoMove.Location = New System.Drawing.Point(16, 64)
        Me.chkAutoMove.Name = "chkAutoMove"
        Me.chkAutoMove.Size = New System.Drawing.Size(264, 24)
        Me.chkAutoMove.TabIndex = 23
        Me.chkAutoMove.Text = "Automatically move robot back to picture point"
        '
        'chkJt6
        '
        Me.chkJt6.Location = New System.Drawing.Point(288, 32)
        Me.chkJt6.Name = "chkJt6"
        Me.chkJt6.Size = New System.Drawing.Size(48, 24)
        Me.chkJt6.TabIndex = 22
        Me.chkJt6.Text = "Jt6"
        '
        'chkJt5
        '
        Me.chkJt5.Location = New System.Drawing.Point(248, 32)
        Me.chkJt5.Name = "chkJt5"
        Me.chkJt5.Size = New System.Drawing.Size(48, 24)
        Me.chkJt5.TabIndex = 21
        Me.chkJt5.Text = "Jt5"
        '
        'chkJt4
        '
        Me.chkJt4.Location = New System.Drawing.Point(208, 32)
        Me.chkJt4.Name = "chkJt4"
        Me.chkJt4.Size = New System.Drawing.Size(48, 24)
        Me.chkJt4.TabIndex = 20
        Me.chkJt4.Text = "Jt4"
        '
        'chkJt3
        '
        Me.chkJt3.Location = New System.Drawing.Point(168, 32)
        Me.chkJt3.Name = "chkJt3"
        Me.chkJt3.Size = New System.Drawing.Size(48, 24)
        Me.chkJt3.TabIndex = 19
        Me.chkJt3.Text = "Jt3"
        '
        'chkJt2
        '
        Me.chkJt2.Location = New System.Drawing.Point(128, 32)
        Me.chkJt2.Name = "chkJt2"
        Me.chkJt2.Size = New System.Drawing.Size(48, 24)
        Me.chkJt2.TabIndex = 18
        Me.chkJt2.Text = "Jt2"
        '
        'chkJt1
        '
        Me.chkJt1.Location = New System.Drawing.Point(88, 32)
        Me.chkJt1.Name = "chkJt1"
        Me.chkJt1.Size = New System.Drawing.Size(48, 24)
        Me.chkJt1.TabIndex = 17
        Me.chkJt1.Text = "Jt1"
        '
        'chkAutoFree
        '
        Me.chkAutoFree.Location = New System.Drawing.Point(16, 8)
        Me.chkAutoFree.Name = "chkAutoFree"
        Me.chkAutoFree.Size = New System.Drawing.Size(232, 24)
        Me.chkAutoFree.TabIndex = 16
        Me.chkAutoFree.Text = "Automatically Free Joints during teaching"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(328, 176)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 27
        Me.btnClose.Text = "Close"
        '
        'lblFree
        '
        Me.lblFree.Location = New System.Drawing.Point(16, 32)
        Me.lblFree.Name = "lblFree"
        Me.lblFree.Size = New System.Drawing.Size(64, 23)
        Me.lblFree.TabIndex = 28
        Me.lblFree.Text = "Jts to Free"
        Me.lblFree.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgAdvancedOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 208)
        Me.Controls.Add(Me.lblFree)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkAvgZ)
        Me.Controls.Add(Me.chkUseZ)
        Me.Controls.Add(Me.chkAutoLocate)
        Me.Controls.Add(Me.chkAutoMove)
        Me.Controls.Add(Me.chkJt6)
        Me.Controls.Add(Me.chkJt5)
        Me.Controls.Add(Me.chkJt4)
        Me.Controls.Add(Me.chkJt3)
        Me.Controls.Add(Me.chkJt2)
        Me.Controls.Add(Me.chkJt1)
        Me.Controls.Add(Me.chkAutoFree)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgAdvancedOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Robot Calibration Options"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblFree As System.Windows.Forms.Label
End Class
