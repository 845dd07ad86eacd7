Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnDone As System.Windows.Forms.Button
    Public WithEvents PreciseLogo As System.Windows.Forms.PictureBox
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents lblAssemblies As System.Windows.Forms.Label
    Public WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblBuildDate As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblMultiInstance As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.PreciseLogo = New System.Windows.Forms.PictureBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.lblAssemblies = New System.Windows.Forms.Label
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblBuildDate = New System.Windows.Forms.Label
        Me.lblMultiInstance = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PreciseLogo
        '
        Me.PreciseLogo.BackColor = System.Drawing.Color.White
        Me.PreciseLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PreciseLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.PreciseLogo.Image = CType(resources.GetObject("PreciseLogo.Image"), System.Drawing.Image)
        Me.PreciseLogo.Location = New System.Drawing.Point(16, 8)
        Me.PreciseLogo.Name = "PreciseLogo"
        Me.PreciseLogo.Size = New System.Drawing.Size(168, 54)
        Me.PreciseLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PreciseLogo.TabIndex = 2
        Me.PreciseLogo.TabStop = False
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(312, 232)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.TabIndex = 3
        Me.btnDone.Text = "Close"
        '
        'txtInfo
        '
        Me.txtInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfo.BackColor = System.Drawing.SystemColors.Window
        Me.txtInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInfo.Location = New System.Drawing.Point(16, 88)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(376, 136)
        Me.txtInfo.TabIndex = 17
        Me.txtInfo.Text = ""
        Me.txtInfo.WordWrap = False
        '
        'lblAssemblies
        '
        Me.lblAssemblies.BackColor = System.Drawing.Color.Transparent
        Me.lblAssemblies.Location = New System.Drawing.Point(16, 72)
        Me.lblAssemblies.Name = "lblAssemblies"
        Me.lblAssemblies.Size = New System.Drawing.Size(128, 16)
        Me.lblAssemblies.TabIndex = 18
        Me.lblAssemblies.Text = "Supporting Assemblies"
        Me.lblAssemblies.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyRight.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyRight.Location = New System.Drawing.Point(16, 232)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyRight.Size = New System.Drawing.Size(272, 16)
        Me.lblCopyRight.TabIndex = 19
        Me.lblCopyRight.Text = "Copyright"
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo.Location = New System.Drawing.Point(192, 16)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(200, 32)
        Me.lblInfo.TabIndex = 20
        Me.lblInfo.Text = "Version:"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBuildDate
        '
        Me.lblBuildDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBuildDate.BackColor = System.Drawing.Color.Transparent
        Me.lblBuildDate.Location = New System.Drawing.Point(192, 48)
        Me.lblBuildDate.Name = "lblBuildDate"
        Me.lblBuildDate.Size = New System.Drawing.Size(200, 16)
        Me.lblBuildDate.TabIndex = 21
        Me.lblBuildDate.Text = "Build Date:"
        Me.lblBuildDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMultiInstance
        '
        Me.lblMultiInstance.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblMultiInstance.Location = New System.Drawing.Point(224, 72)
        Me.lblMultiInstance.Name = "lblMultiInstance"
        Me.lblMultiInstance.Size = New System.Drawing.Size(152, 16)
        Me.lblMultiInstance.TabIndex = 22
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(402, 264)
        Me.Controls.Add(Me.lblMultiInstance)
        Me.Controls.Add(Me.lblBuildDate)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.lblAssemblies)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.PreciseLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About ObmeRel"
        Me.ResumeLayout(False)

    End Sub

End Class
