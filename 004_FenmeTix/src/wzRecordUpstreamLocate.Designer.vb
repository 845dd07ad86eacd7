Partial Class wzRecordUpstreamLocate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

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
    Friend WithEvents PanelVisLoc As System.Windows.Forms.Panel
    Friend WithEvents lblRecord2 As System.Windows.Forms.Label
    Friend WithEvents PanelRecord As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.PanelVisLoc = New System.Windows.Forms.Panel
        Me.lblRecord2 = New System.Windows.Forms.Label
        Me.PanelRecord = New System.Windows.Forms.Panel
        Me.PanelVisLoc.SuspendLayout()
        Me.PanelRecord.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRecord
        '
        Me.btnRecord.Location = New System.Drawing.Point(8, 18)
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.TabIndex = 0
        Me.btnRecord.Text = "Record"
        '
        'lblRecord
        '
        Me.lblRecord.BackColor = System.Drawing.SystemColors.Info
        Me.lblRecord.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRecord.Location = New System.Drawing.Point(0, 0)
        Me.lblRecord.Name = "lblRecord"
        Me.lblRecord.Size = New System.Drawing.Size(496, 32)
        Me.lblRecord.TabIndex = 1
        Me.lblRecord.Text = "Place the calibration disc in a quadrant of the camera FOV.  Click 'Vis Locate' to find the disc using vision."
        Me.lblRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(88, 20)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(48, 20)
        Me.txtX.TabIndex = 2
        Me.txtX.Text = "0.00"
        Me.txtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(136, 20)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(48, 20)
        Me.txtY.TabIndex = 3
        Me.txtY.Text = "0.00"
        Me.txtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtZ
        '
        Me.txtZ.Location = New System.Drawing.Point(184, 20)
        Me.txtZ.Name = "txtZ"
        Me.txtZ.Size = New System.Drawing.Size(48, 20)
        Me.txtZ.TabIndex = 4
        Me.txtZ.Text = "0.00"
        Me.txtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblX
        '
        Me.lblX.Location = New System.Drawing.Point(88, 0)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(48, 16)
        Me.lblX.TabIndex = 5
        Me.lblX.Text = "X"
        Me.lblX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblY
        '
        Me.lblY.Location = New System.Drawing.Point(136, 0)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(48, 16)
        Me.lblY.TabIndex = 6
        Me.lblY.Text = "Y"
        Me.lblY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblZ
        '
        Me.lblZ.Location = New System.Drawing.Point(184, 0)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(48, 16)
        Me.lblZ.TabIndex = 7
        Me.lblZ.Text = "Z"
        Me.lblZ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLocate
        '
        Me.lblLocate.BackColor = System.Drawing.SystemColors.Info
        Me.lblLocate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLocate.Location = New System.Drawing.Point(0, 76)
        Me.lblLocate.Name = "lblLocate"
        Me.lblLocate.Size = New System.Drawing.Size(496, 20)
        Me.lblLocate.TabIndex = 10
        Me.lblLocate.Text = "Move disc within reach of robot by running the conveyor belt."
        Me.lblLocate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnVisLocate
        '
        Me.btnVisLocate.Location = New System.Drawing.Point(8, 14)
        Me.btnVisLocate.Name = "btnVisLocate"
        Me.btnVisLocate.TabIndex = 11
        Me.btnVisLocate.Text = "Vis Locate"
        '
        'lblVisY
        '
        Me.lblVisY.Location = New System.Drawing.Point(136, 0)
        Me.lblVisY.Name = "lblVisY"
        Me.lblVisY.Size = New System.Drawing.Size(48, 16)
        Me.lblVisY.TabIndex = 15
        Me.lblVisY.Text = "Y"
        Me.lblVisY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblVisX
        '
        Me.lblVisX.Location = New System.Drawing.Point(88, 0)
        Me.lblVisX.Name = "lblVisX"
        Me.lblVisX.Size = New System.Drawing.Size(48, 16)
        Me.lblVisX.TabIndex = 14
        Me.lblVisX.Text = "X"
        Me.lblVisX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtVisY
        '
        Me.txtVisY.Location = New System.Drawing.Point(136, 16)
        Me.txtVisY.Name = "txtVisY"
        Me.txtVisY.Size = New System.Drawing.Size(48, 20)
        Me.txtVisY.TabIndex = 13
        Me.txtVisY.Text = "0.00"
        Me.txtVisY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtVisX
        '
        Me.txtVisX.Location = New System.Drawing.Point(88, 16)
        Me.txtVisX.Name = "txtVisX"
        Me.txtVisX.Size = New System.Drawing.Size(48, 20)
        Me.txtVisX.TabIndex = 12
        Me.txtVisX.Text = "0.00"
        Me.txtVisX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnFree
        '
        Me.btnFree.Location = New System.Drawing.Point(240, 18)
        Me.btnFree.Name = "btnFree"
        Me.btnFree.TabIndex = 16
        Me.btnFree.Text = "Free Joints"
        '
        'PanelVisLoc
        '
        Me.PanelVisLoc.Controls.Add(Me.btnVisLocate)
        Me.PanelVisLoc.Controls.Add(Me.lblVisY)
        Me.PanelVisLoc.Controls.Add(Me.lblVisX)
        Me.PanelVisLoc.Controls.Add(Me.txtVisY)
        Me.PanelVisLoc.Controls.Add(Me.txtVisX)
        Me.PanelVisLoc.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelVisLoc.Location = New System.Drawing.Point(0, 32)
        Me.PanelVisLoc.Name = "PanelVisLoc"
        Me.PanelVisLoc.Size = New System.Drawing.Size(496, 44)
        Me.PanelVisLoc.TabIndex = 17
        '
        'lblRecord2
        '
        Me.lblRecord2.BackColor = System.Drawing.SystemColors.Info
        Me.lblRecord2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRecord2.Location = New System.Drawing.Point(0, 96)
        Me.lblRecord2.Name = "lblRecord2"
        Me.lblRecord2.Size = New System.Drawing.Size(496, 17)
        Me.lblRecord2.TabIndex = 18
        Me.lblRecord2.Text = "Without moving the disc, place robot pointer on the center of disc and click 'Record'"
        Me.lblRecord2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelRecord
        '
        Me.PanelRecord.Controls.Add(Me.btnFree)
        Me.PanelRecord.Controls.Add(Me.txtX)
        Me.PanelRecord.Controls.Add(Me.txtY)
        Me.PanelRecord.Controls.Add(Me.txtZ)
        Me.PanelRecord.Controls.Add(Me.lblX)
        Me.PanelRecord.Controls.Add(Me.lblY)
        Me.PanelRecord.Controls.Add(Me.lblZ)
        Me.PanelRecord.Controls.Add(Me.btnRecord)
        Me.PanelRecord.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelRecord.Location = New System.Drawing.Point(0, 113)
        Me.PanelRecord.Name = "PanelRecord"
        Me.PanelRecord.Size = New System.Drawing.Size(496, 47)
        Me.PanelRecord.TabIndex = 19
        '
        'wzRecordUpstreamLocate
        '
        Me.Controls.Add(Me.PanelRecord)
        Me.Controls.Add(Me.lblRecord2)
        Me.Controls.Add(Me.lblLocate)
        Me.Controls.Add(Me.PanelVisLoc)
        Me.Controls.Add(Me.lblRecord)
        Me.Name = "wzRecordUpstreamLocate"
        Me.Size = New System.Drawing.Size(496, 160)
        Me.PanelVisLoc.ResumeLayout(False)
        Me.PanelRecord.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
