<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents cbObject As System.Windows.Forms.ComboBox
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents pnl2 As System.Windows.Forms.Panel
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents pnl3 As System.Windows.Forms.Panel
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents pnl4 As System.Windows.Forms.Panel
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents pnl5 As System.Windows.Forms.Panel
    Friend WithEvents btn5 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.cbObject = New System.Windows.Forms.ComboBox
        Me.pnl1 = New System.Windows.Forms.Panel
        Me.btn1 = New System.Windows.Forms.Button
        Me.pnl2 = New System.Windows.Forms.Panel
        Me.btn2 = New System.Windows.Forms.Button
        Me.pnl3 = New System.Windows.Forms.Panel
        Me.btn3 = New System.Windows.Forms.Button
        Me.pnl4 = New System.Windows.Forms.Panel
        Me.btn4 = New System.Windows.Forms.Button
        Me.pnl5 = New System.Windows.Forms.Panel
        Me.btn5 = New System.Windows.Forms.Button
        Me.pnl1.SuspendLayout()
        Me.pnl2.SuspendLayout()
        Me.pnl3.SuspendLayout()
        Me.pnl4.SuspendLayout()
        Me.pnl5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.CommandsVisibleIfAvailable = True
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.LargeButtons = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 129)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(250, 335)
        Me.PropertyGrid1.TabIndex = 1
        Me.PropertyGrid1.Text = "PropertyGrid1"
        Me.PropertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'cbObject
        '
        Me.cbObject.BackColor = System.Drawing.Color.White
        Me.cbObject.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbObject.Enabled = False
        Me.cbObject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbObject.Location = New System.Drawing.Point(0, 0)
        Me.cbObject.Name = "cbObject"
        Me.cbObject.Size = New System.Drawing.Size(250, 21)
        Me.cbObject.TabIndex = 3
        Me.cbObject.Text = "none"
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.btn1)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl1.Location = New System.Drawing.Point(0, 21)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(250, 27)
        Me.pnl1.TabIndex = 10
        Me.pnl1.Visible = False
        '
        'btn1
        '
        Me.btn1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn1.BackColor = System.Drawing.SystemColors.Control
        Me.btn1.Location = New System.Drawing.Point(8, 2)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(232, 23)
        Me.btn1.TabIndex = 7
        '
        'pnl2
        '
        Me.pnl2.Controls.Add(Me.btn2)
        Me.pnl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl2.Location = New System.Drawing.Point(0, 48)
        Me.pnl2.Name = "pnl2"
        Me.pnl2.Size = New System.Drawing.Size(250, 27)
        Me.pnl2.TabIndex = 11
        Me.pnl2.Visible = False
        '
        'btn2
        '
        Me.btn2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn2.BackColor = System.Drawing.SystemColors.Control
        Me.btn2.Location = New System.Drawing.Point(8, 2)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(232, 23)
        Me.btn2.TabIndex = 7
        '
        'pnl3
        '
        Me.pnl3.Controls.Add(Me.btn3)
        Me.pnl3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl3.Location = New System.Drawing.Point(0, 75)
        Me.pnl3.Name = "pnl3"
        Me.pnl3.Size = New System.Drawing.Size(250, 27)
        Me.pnl3.TabIndex = 12
        Me.pnl3.Visible = False
        '
        'btn3
        '
        Me.btn3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn3.BackColor = System.Drawing.SystemColors.Control
        Me.btn3.Location = New System.Drawing.Point(8, 2)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(232, 23)
        Me.btn3.TabIndex = 7
        '
        'pnl4
        '
        Me.pnl4.Controls.Add(Me.btn4)
        Me.pnl4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl4.Location = New System.Drawing.Point(0, 102)
        Me.pnl4.Name = "pnl4"
        Me.pnl4.Size = New System.Drawing.Size(250, 27)
        Me.pnl4.TabIndex = 13
        Me.pnl4.Visible = False
        '
        'btn4
        '
        Me.btn4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn4.BackColor = System.Drawing.SystemColors.Control
        Me.btn4.Location = New System.Drawing.Point(8, 2)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(232, 23)
        Me.btn4.TabIndex = 7
        '
        'pnl5
        '
        Me.pnl5.Controls.Add(Me.btn5)
        Me.pnl5.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl5.Location = New System.Drawing.Point(0, 102)
        Me.pnl5.Name = "pnl5"
        Me.pnl5.Size = New System.Drawing.Size(250, 27)
        Me.pnl5.TabIndex = 13
        Me.pnl5.Visible = False
        '
        'btn5
        '
        Me.btn5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn5.BackColor = System.Drawing.SystemColors.Control
        Me.btn5.Location = New System.Drawing.Point(8, 2)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(232, 23)
        Me.btn5.TabIndex = 7
        '
        'PropertyControl
        '
        Me.Controls.Add(Me.PropertyGrid1)
        Me.Controls.Add(Me.pnl5)
        Me.Controls.Add(Me.pnl4)
        Me.Controls.Add(Me.pnl3)
        Me.Controls.Add(Me.pnl2)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.cbObject)
        Me.Name = "PropertyControl"
        Me.Size = New System.Drawing.Size(250, 464)
        Me.pnl1.ResumeLayout(False)
        Me.pnl2.ResumeLayout(False)
        Me.pnl3.ResumeLayout(False)
        Me.pnl4.ResumeLayout(False)
        Me.pnl5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
