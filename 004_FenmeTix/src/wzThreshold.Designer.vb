Partial Class wzThreshold
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbThreshold As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnAutoThreshold As System.Windows.Forms.Button
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents Trackbar1 As System.Windows.Forms.HScrollBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.gbThreshold = New System.Windows.Forms.GroupBox
        Me.Trackbar1 = New System.Windows.Forms.HScrollBar
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnAutoThreshold = New System.Windows.Forms.Button
        Me.lblLevel = New System.Windows.Forms.Label
        Me.txtLevel = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.gbThreshold.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbThreshold
        '
        Me.gbThreshold.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbThreshold.Controls.Add(Me.Trackbar1)
        Me.gbThreshold.Controls.Add(Me.btnPreview)
        Me.gbThreshold.Controls.Add(Me.btnAutoThreshold)
        Me.gbThreshold.Controls.Add(Me.lblLevel)
        Me.gbThreshold.Controls.Add(Me.txtLevel)
        Me.gbThreshold.Location = New System.Drawing.Point(5, 0)
        Me.gbThreshold.Name = "gbThreshold"
        Me.gbThreshold.Size = New System.Drawing.Size(351, 76)
        Me.gbThreshold.TabIndex = 2
        Me.gbThreshold.TabStop = False
        Me.gbThreshold.Text = " Threshhold"
        '
        'Trackbar1
        '
        Me.Trackbar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Trackbar1.LargeChange = 1
        Me.Trackbar1.Location = New System.Drawing.Point(8, 48)
        Me.Trackbar1.Maximum = 255
        Me.Trackbar1.Minimum = 1
        Me.Trackbar1.Name = "Trackbar1"
        Me.Trackbar1.Size = New System.Drawing.Size(335, 21)
        Me.Trackbar1.TabIndex = 8
        Me.Trackbar1.Value = 1
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.Location = New System.Drawing.Point(287, 16)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(56, 23)
        Me.btnPreview.TabIndex = 2
        Me.btnPreview.Text = "Preview"
        '
        'btnAutoThreshold
        '
        Me.btnAutoThreshold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAutoThreshold.Location = New System.Drawing.Point(223, 16)
        Me.btnAutoThreshold.Name = "btnAutoThreshold"
        Me.btnAutoThreshold.Size = New System.Drawing.Size(56, 23)
        Me.btnAutoThreshold.TabIndex = 1
        Me.btnAutoThreshold.Text = "Auto"
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(10, 16)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(40, 23)
        Me.lblLevel.TabIndex = 7
        Me.lblLevel.Text = "Level:"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(58, 17)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.ReadOnly = True
        Me.txtLevel.Size = New System.Drawing.Size(40, 20)
        Me.txtLevel.TabIndex = 0
        Me.txtLevel.Text = ""
        Me.txtLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'wzThreshold
        '
        Me.Controls.Add(Me.gbThreshold)
        Me.Name = "wzThreshold"
        Me.Size = New System.Drawing.Size(360, 80)
        Me.gbThreshold.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
