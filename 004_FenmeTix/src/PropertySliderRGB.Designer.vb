Partial Class PropertySliderRGB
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

    Friend WithEvents hsScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.hsScroll = New System.Windows.Forms.HScrollBar
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'hsScroll
        '
        Me.hsScroll.LargeChange = 1
        Me.hsScroll.Location = New System.Drawing.Point(128, 6)
        Me.hsScroll.Maximum = 120
        Me.hsScroll.Name = "hsScroll"
        Me.hsScroll.Size = New System.Drawing.Size(280, 17)
        Me.hsScroll.TabIndex = 0
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(416, 4)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.ReadOnly = True
        Me.txtValue.Size = New System.Drawing.Size(72, 20)
        Me.txtValue.TabIndex = 1
        Me.txtValue.Text = ""
        Me.txtValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(6, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(114, 34)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Name"
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(128, 24)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(64, 16)
        Me.lblMin.TabIndex = 3
        Me.lblMin.Text = "min"
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(336, 24)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(72, 16)
        Me.lblMax.TabIndex = 4
        Me.lblMax.Text = "max"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PropertySliderRGB
        '
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.hsScroll)
        Me.Name = "PropertySliderRGB"
        Me.Size = New System.Drawing.Size(496, 36)
        Me.ResumeLayout(False)

    End Sub

End Class
