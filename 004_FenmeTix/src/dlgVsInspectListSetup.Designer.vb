<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgVsInspectListSetup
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents VsInspectListItem1 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem2 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem3 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem4 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem5 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem6 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem7 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem8 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem9 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem10 As FenmeTix.VsInspectListItem
    Friend WithEvents VsInspectListItem11 As FenmeTix.VsInspectListItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents VsInspectListItem12 As FenmeTix.VsInspectListItem
    Friend WithEvents btnDoit As System.Windows.Forms.Button
    Friend WithEvents btnAcquire As System.Windows.Forms.Button
    Friend WithEvents btnLive As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.VsInspectListItem1 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem2 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem3 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem4 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem5 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem6 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem7 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem8 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem9 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem10 = New FenmeTix.VsInspectListItem
        Me.VsInspectListItem11 = New FenmeTix.VsInspectListItem
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnLive = New System.Windows.Forms.Button
        Me.btnAcquire = New System.Windows.Forms.Button
        Me.btnDoit = New System.Windows.Forms.Button
        Me.btnDone = New System.Windows.Forms.Button
        Me.VsInspectListItem12 = New FenmeTix.VsInspectListItem
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(658, 56)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(528, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enable and select each vision tool that will be used to determine if the root too" & _
            "l will pass or fail.  "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VsInspectListItem1
        '
        Me.VsInspectListItem1.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem1.Location = New System.Drawing.Point(0, 56)
        Me.VsInspectListItem1.Name = "VsInspectListItem1"
        Me.VsInspectListItem1.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem1.TabIndex = 1
        '
        'VsInspectListItem2
        '
        Me.VsInspectListItem2.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem2.Location = New System.Drawing.Point(0, 96)
        Me.VsInspectListItem2.Name = "VsInspectListItem2"
        Me.VsInspectListItem2.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem2.TabIndex = 2
        '
        'VsInspectListItem3
        '
        Me.VsInspectListItem3.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem3.Location = New System.Drawing.Point(0, 136)
        Me.VsInspectListItem3.Name = "VsInspectListItem3"
        Me.VsInspectListItem3.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem3.TabIndex = 3
        '
        'VsInspectListItem4
        '
        Me.VsInspectListItem4.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem4.Location = New System.Drawing.Point(0, 176)
        Me.VsInspectListItem4.Name = "VsInspectListItem4"
        Me.VsInspectListItem4.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem4.TabIndex = 4
        '
        'VsInspectListItem5
        '
        Me.VsInspectListItem5.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem5.Location = New System.Drawing.Point(0, 216)
        Me.VsInspectListItem5.Name = "VsInspectListItem5"
        Me.VsInspectListItem5.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem5.TabIndex = 5
        '
        'VsInspectListItem6
        '
        Me.VsInspectListItem6.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem6.Location = New System.Drawing.Point(0, 256)
        Me.VsInspectListItem6.Name = "VsInspectListItem6"
        Me.VsInspectListItem6.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem6.TabIndex = 6
        '
        'VsInspectListItem7
        '
        Me.VsInspectListItem7.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem7.Location = New System.Drawing.Point(0, 296)
        Me.VsInspectListItem7.Name = "VsInspectListItem7"
        Me.VsInspectListItem7.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem7.TabIndex = 7
        '
        'VsInspectListItem8
        '
        Me.VsInspectListItem8.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem8.Location = New System.Drawing.Point(0, 336)
        Me.VsInspectListItem8.Name = "VsInspectListItem8"
        Me.VsInspectListItem8.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem8.TabIndex = 8
        '
        'VsInspectListItem9
        '
        Me.VsInspectListItem9.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem9.Location = New System.Drawing.Point(0, 376)
        Me.VsInspectListItem9.Name = "VsInspectListItem9"
        Me.VsInspectListItem9.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem9.TabIndex = 9
        '
        'VsInspectListItem10
        '
        Me.VsInspectListItem10.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem10.Location = New System.Drawing.Point(0, 416)
        Me.VsInspectListItem10.Name = "VsInspectListItem10"
        Me.VsInspectListItem10.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem10.TabIndex = 10
        '
        'VsInspectListItem11
        '
        Me.VsInspectListItem11.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem11.Location = New System.Drawing.Point(0, 456)
        Me.VsInspectListItem11.Name = "VsInspectListItem11"
        Me.VsInspectListItem11.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem11.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnLive)
        Me.Panel2.Controls.Add(Me.btnAcquire)
        Me.Panel2.Controls.Add(Me.btnDoit)
        Me.Panel2.Controls.Add(Me.btnDone)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 536)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(658, 50)
        Me.Panel2.TabIndex = 12
        '
        'btnLive
        '
        Me.btnLive.Location = New System.Drawing.Point(312, 16)
        Me.btnLive.Name = "btnLive"
        Me.btnLive.TabIndex = 3
        Me.btnLive.Text = "Live Video"
        '
        'btnAcquire
        '
        Me.btnAcquire.Location = New System.Drawing.Point(400, 16)
        Me.btnAcquire.Name = "btnAcquire"
        Me.btnAcquire.TabIndex = 2
        Me.btnAcquire.Text = "Acquire"
        '
        'btnDoit
        '
        Me.btnDoit.Location = New System.Drawing.Point(488, 16)
        Me.btnDoit.Name = "btnDoit"
        Me.btnDoit.TabIndex = 1
        Me.btnDoit.Text = "Run List"
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(576, 16)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = "Done"
        '
        'VsInspectListItem12
        '
        Me.VsInspectListItem12.Dock = System.Windows.Forms.DockStyle.Top
        Me.VsInspectListItem12.Location = New System.Drawing.Point(0, 496)
        Me.VsInspectListItem12.Name = "VsInspectListItem12"
        Me.VsInspectListItem12.Size = New System.Drawing.Size(658, 40)
        Me.VsInspectListItem12.TabIndex = 13
        '
        'dlgVsInspectListSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(658, 592)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.VsInspectListItem12)
        Me.Controls.Add(Me.VsInspectListItem11)
        Me.Controls.Add(Me.VsInspectListItem10)
        Me.Controls.Add(Me.VsInspectListItem9)
        Me.Controls.Add(Me.VsInspectListItem8)
        Me.Controls.Add(Me.VsInspectListItem7)
        Me.Controls.Add(Me.VsInspectListItem6)
        Me.Controls.Add(Me.VsInspectListItem5)
        Me.Controls.Add(Me.VsInspectListItem4)
        Me.Controls.Add(Me.VsInspectListItem3)
        Me.Controls.Add(Me.VsInspectListItem2)
        Me.Controls.Add(Me.VsInspectListItem1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgVsInspectListSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Inspect List Tool List Setup"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
