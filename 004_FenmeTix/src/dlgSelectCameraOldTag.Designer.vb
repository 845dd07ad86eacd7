<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectCameraOldTag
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
    Friend WithEvents rtInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents PreciseLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnNone As System.Windows.Forms.Button
    Friend WithEvents btnIPORT As System.Windows.Forms.Button
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents btnMore As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgSelectCamera))
        Me.btnNone = New System.Windows.Forms.Button()
        Me.btnIPORT = New System.Windows.Forms.Button()
        Me.rtInfo = New System.Windows.Forms.RichTextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PreciseLogo = New System.Windows.Forms.PictureBox()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnNone
        '
        Me.btnNone.Location = New System.Drawing.Point(16, 104)
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(160, 72)
        Me.btnNone.TabIndex = 0
        Me.btnNone.Text = "Demo Mode"
        '
        'btnIPORT
        '
        Me.btnIPORT.BackColor = System.Drawing.Color.White
        Me.btnIPORT.Image = CType(resources.GetObject("btnIPORT.Image"), System.Drawing.Image)
        Me.btnIPORT.Location = New System.Drawing.Point(16, 200)
        Me.btnIPORT.Name = "btnIPORT"
        Me.btnIPORT.Size = New System.Drawing.Size(160, 72)
        Me.btnIPORT.TabIndex = 2
        '
        'rtInfo
        '
        Me.rtInfo.Location = New System.Drawing.Point(192, 80)
        Me.rtInfo.Name = "rtInfo"
        Me.rtInfo.Size = New System.Drawing.Size(384, 208)
        Me.rtInfo.TabIndex = 3
        Me.rtInfo.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(496, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'PreciseLogo
        '
        Me.PreciseLogo.BackColor = System.Drawing.Color.White
        Me.PreciseLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PreciseLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.PreciseLogo.Image = CType(resources.GetObject("PreciseLogo.Image"), System.Drawing.Image)
        Me.PreciseLogo.Location = New System.Drawing.Point(16, 8)
        Me.PreciseLogo.Name = "PreciseLogo"
        Me.PreciseLogo.Size = New System.Drawing.Size(160, 64)
        Me.PreciseLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PreciseLogo.TabIndex = 6
        Me.PreciseLogo.TabStop = False
        '
        'lblWelcome
        '
        Me.lblWelcome.BackColor = System.Drawing.Color.AliceBlue
        Me.lblWelcome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(192, 8)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(384, 64)
        Me.lblWelcome.TabIndex = 7
        Me.lblWelcome.Text = "Camera Hardware Selection"
        Me.lblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList2
        '
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList3
        '
        Me.ImageList3.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList3.ImageSize = New System.Drawing.Size(56, 56)
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblSelect
        '
        Me.lblSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSelect.ImageIndex = 0
        Me.lblSelect.ImageList = Me.ImageList3
        Me.lblSelect.Location = New System.Drawing.Point(196, 12)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(56, 56)
        Me.lblSelect.TabIndex = 8
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnMore
        '
        Me.btnMore.Image = CType(resources.GetObject("btnMore.Image"), System.Drawing.Image)
        Me.btnMore.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMore.Location = New System.Drawing.Point(200, 304)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(128, 23)
        Me.btnMore.TabIndex = 9
        Me.btnMore.Text = "Hardware Setup"
        Me.ToolTip1.SetToolTip(Me.btnMore, "Click to open up integrated help system")
        '
        'dlgSelectCamera
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 336)
        Me.Controls.Add(Me.btnMore)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.PreciseLogo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.rtInfo)
        Me.Controls.Add(Me.btnIPORT)
        Me.Controls.Add(Me.btnNone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectCamera"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ObmeRel Camera Selection"
        Me.ResumeLayout(False)

    End Sub
End Class
