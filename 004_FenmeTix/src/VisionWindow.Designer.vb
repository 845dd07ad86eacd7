Partial Class VisionWindow
    Inherits System.Windows.Forms.UserControl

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
    Friend WithEvents vsPanel As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.vsPanel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'vsPanel
        '
        Me.vsPanel.AllowDrop = True
        Me.vsPanel.AutoScroll = True
        Me.vsPanel.AutoScrollMargin = New System.Drawing.Size(5, 5)
        Me.vsPanel.BackColor = System.Drawing.Color.LightCyan
        Me.vsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.vsPanel.Location = New System.Drawing.Point(5, 5)
        Me.vsPanel.Name = "vsPanel"
        Me.vsPanel.Size = New System.Drawing.Size(8192, 8192)
        Me.vsPanel.TabIndex = 4
        '
        'VisionWindow
        '
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(5, 5)
        Me.Controls.Add(Me.vsPanel)
        Me.Name = "VisionWindow"
        Me.Size = New System.Drawing.Size(8192, 8192)
        Me.ResumeLayout(False)

    End Sub

End Class
