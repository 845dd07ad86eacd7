<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wzRecordLocate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnRecord As System.Windows.Forms.Button
    Friend WithEvents lblRecord As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtZ As System.Windows.Forms.TextBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblZ As System.Windows.Forms.Label
    Friend WithEvents lblLocate As System.Windows.Forms.Label
    Friend WithEvents btnVisLocate As System.Windows.Forms.Button
    Friend WithEvents lblVisY As System.Windows.Forms.Label
    Friend WithEvents lblVisX As System.Windows.Forms.Label
    Friend WithEvents txtVisY As System.Windows.Forms.TextBox
    Friend WithEvents txtVisX As System.Windows.Forms.TextBox
    Friend WithEvents btnFree As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnRecord = New System.Windows.Forms.Button
        Me.lblRecord = New System.Windows.Forms.Label
        Me.txtX = New System.Windows.Forms.TextBox
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtZ = New System.Windows.Forms.TextBox
        Me.lblX = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblZ = New System.Windows.Forms.Label
        Me.lblLocate = New System.Windows.Forms.Label
        Me.btnVisLocate = New System.Windows.Forms.Button
        Me.lblVisY = New System.Windows.Forms.Label
        Me.lblVisX = New System.Windows.Forms.Label
        Me.txtVisY = New System.Windows.Forms.TextBox
        Me.txtVisX = New System.Windows.Forms.TextBox
        Me.btnFree = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnRecord
        '
        Me.btnRecord.Location = New System.Drawing.Point(0, 56)
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.TabIndex = 0
        Me.btnRecord.Text = "Record"
        '
        'lblRecord
        '
        Me.lblRecord.BackColor = System.Drawing.SystemColors.Info
        Me.lblRecord.Location = New System.Drawing.Point(0, 0)
        Me.lblRecord.Name = "lblRecord"
        Me.lblRecord.Size = New System.Drawing.Size(384, 32)
        Me.lblRecord.TabIndex = 1
        Me.lblRecord.Text = "Place the calibration disc in a quadrant of the camera FOV.  Manually move the rob" & _
            "ot point to this disc and click the 'Record' button."
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(88, 56)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(48, 20)
        Me.txtX.TabIndex = 2
        Me.txtX.Text = "0.00"
        Me.txtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(136, 56)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(48, 20)
        Me.txtY.TabIndex = 3
        Me.txtY.Text = "0.00"
        Me.txtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtZ
        '
        Me.txtZ.Location = New System.Drawing.Point(184, 56)
        Me.txtZ.Name = "txtZ"
        Me.txtZ.Size = New System.Drawing.Size(48, 20)
        Me.txtZ.TabIndex = 4
        Me.txtZ.Text = "0.00"
        Me.txtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblX
        '
        Me.lblX.Location = New System.Drawing.Point(88, 40)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(48, 16)
        Me.lblX.TabIndex = 5
        Me.lblX.Text = "X"
        Me.lblX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblY
        '
        Me.lblY.Location = New System.Drawing.Point(136, 40)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(48, 16)
        Me.lblY.TabIndex = 6
        Me.lblY.Text = "Y"
        Me.lblY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblZ
        '
        Me.lblZ.Location = New System.Drawing.Point(184, 40)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(48, 16)
        Me.lblZ.TabIndex = 7
        Me.lblZ.Text = "Z"
        Me.lblZ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLocate
        '
        Me.lblLocate.BackColor = System.Drawing.SystemColors.Info
        Me.lblLocate.Location = New System.Drawing.Point(0, 88)
        Me.lblLocate.Name = "lblLocate"
        Me.lblLocate.Size = New System.Drawing.Size(384, 32)
        Me.lblLocate.TabIndex = 10
        Me.lblLocate.Text = "Locate the target by clicking on the 'Locate' button."
        '
        'btnVisLocate
        '
        Me.btnVisLocate.Location = New System.Drawing.Point(0, 136)
        Me.btnVisLocate.Name = "btnVisLocate"
        Me.btnVisLocate.TabIndex = 11
        Me.btnVisLocate.Text = "Vis Locate"
        '
        'lblVisY
        '
        Me.lblVisY.Location = New System.Drawing.Point(128, 120)
        Me.lblVisY.Name = "lblVisY"
        Me.lblVisY.Size = New System.Drawing.Size(48, 16)
        Me.lblVisY.TabIndex = 15
        Me.lblVisY.Text = "Y"
        Me.lblVisY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblVisX
        '
        Me.lblVisX.Location = New System.Drawing.Point(80, 120)
        Me.lblVisX.Name = "lblVisX"
        Me.lblVisX.Size = New System.Drawing.Size(48, 16)
        Me.lblVisX.TabIndex = 14
        Me.lblVisX.Text = "X"
        Me.lblVisX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtVisY
        '
        Me.txtVisY.Location = New System.Drawing.Point(128, 136)
        Me.txtVisY.Name = "txtVisY"
        Me.txtVisY.Size = New System.Drawing.Size(48, 20)
        Me.txtVisY.TabIndex = 13
        Me.txtVisY.Text = "0.00"
        Me.txtVisY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtVisX
        '
        Me.txtVisX.Location = New System.Drawing.Point(80, 136)
        Me.txtVisX.Name = "txtVisX"
        Me.txtVisX.Size = New System.Drawing.Size(48, 20)
        Me.txtVisX.TabIndex = 12
        Me.txtVisX.Text = "0.00"
        Me.txtVisX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnFree
        '
        Me.btnFree.Location = New System.Drawing.Point(240, 56)
        Me.btnFree.Name = "btnFree"
        Me.btnFree.TabIndex = 16
        Me.btnFree.Text = "Free Joints"
        '
        'wzRecordLocate
        '
        Me.Controls.Add(Me.btnFree)
        Me.Controls.Add(Me.lblVisY)
        Me.Controls.Add(Me.lblVisX)
        Me.Controls.Add(Me.txtVisY)
        Me.Controls.Add(Me.txtVisX)
        Me.Controls.Add(Me.btnVisLocate)
        Me.Controls.Add(Me.lblLocate)
        Me.Controls.Add(Me.lblZ)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.txtZ)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.lblRecord)
        Me.Controls.Add(Me.btnRecord)
        Me.Name = "wzRecordLocate"
        Me.Size = New System.Drawing.Size(384, 160)
        Me.ResumeLayout(False)

    End Sub

End Class
