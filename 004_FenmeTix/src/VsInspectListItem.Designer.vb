Partial Class VsInspectListItem
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.cbToolName = New System.Windows.Forms.ComboBox()
        Me.cbInspectType = New System.Windows.Forms.ComboBox()
        Me.txtMinValue = New System.Windows.Forms.TextBox()
        Me.txtMaxValue = New System.Windows.Forms.TextBox()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblToolName = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.lblMinValue = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblEnable = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbFailOnWarning = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'chkEnabled
        '
        Me.chkEnabled.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkEnabled.Location = New System.Drawing.Point(8, 16)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(16, 24)
        Me.chkEnabled.TabIndex = 0
        '
        'cbToolName
        '
        Me.cbToolName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbToolName.Location = New System.Drawing.Point(32, 16)
        Me.cbToolName.Name = "cbToolName"
        Me.cbToolName.Size = New System.Drawing.Size(168, 21)
        Me.cbToolName.TabIndex = 1
        '
        'cbInspectType
        '
        Me.cbInspectType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbInspectType.Location = New System.Drawing.Point(296, 16)
        Me.cbInspectType.Name = "cbInspectType"
        Me.cbInspectType.Size = New System.Drawing.Size(121, 21)
        Me.cbInspectType.TabIndex = 2
        '
        'txtMinValue
        '
        Me.txtMinValue.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtMinValue.Location = New System.Drawing.Point(424, 16)
        Me.txtMinValue.Name = "txtMinValue"
        Me.txtMinValue.Size = New System.Drawing.Size(64, 20)
        Me.txtMinValue.TabIndex = 3
        Me.txtMinValue.Text = ""
        '
        'txtMaxValue
        '
        Me.txtMaxValue.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtMaxValue.Location = New System.Drawing.Point(496, 16)
        Me.txtMaxValue.Name = "txtMaxValue"
        Me.txtMaxValue.Size = New System.Drawing.Size(64, 20)
        Me.txtMaxValue.TabIndex = 4
        Me.txtMaxValue.Text = ""
        '
        'lblValue
        '
        Me.lblValue.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValue.Location = New System.Drawing.Point(568, 16)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(80, 20)
        Me.lblValue.TabIndex = 5
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblToolName
        '
        Me.lblToolName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblToolName.Location = New System.Drawing.Point(37, 0)
        Me.lblToolName.Name = "lblToolName"
        Me.lblToolName.Size = New System.Drawing.Size(156, 16)
        Me.lblToolName.TabIndex = 6
        Me.lblToolName.Text = "Inspect Tool"
        Me.lblToolName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblType
        '
        Me.lblType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblType.Location = New System.Drawing.Point(296, 0)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(112, 16)
        Me.lblType.TabIndex = 7
        Me.lblType.Text = "Inspect Type"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblMinValue
        '
        Me.lblMinValue.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMinValue.Location = New System.Drawing.Point(424, 0)
        Me.lblMinValue.Name = "lblMinValue"
        Me.lblMinValue.Size = New System.Drawing.Size(56, 16)
        Me.lblMinValue.TabIndex = 8
        Me.lblMinValue.Text = "Min"
        Me.lblMinValue.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblMax
        '
        Me.lblMax.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMax.Location = New System.Drawing.Point(496, 0)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(56, 16)
        Me.lblMax.TabIndex = 9
        Me.lblMax.Text = "Max"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStatus.Location = New System.Drawing.Point(568, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(80, 16)
        Me.lblStatus.TabIndex = 10
        Me.lblStatus.Text = "Actual"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblEnable
        '
        Me.lblEnable.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEnable.Location = New System.Drawing.Point(0, 0)
        Me.lblEnable.Name = "lblEnable"
        Me.lblEnable.Size = New System.Drawing.Size(64, 16)
        Me.lblEnable.TabIndex = 11
        Me.lblEnable.Text = "Enable"
        Me.lblEnable.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.Location = New System.Drawing.Point(208, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Tool Warnings"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cbFailOnWarning
        '
        Me.cbFailOnWarning.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbFailOnWarning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFailOnWarning.Items.AddRange(New Object() {"IGNORE", "FAIL"})
        Me.cbFailOnWarning.Location = New System.Drawing.Point(208, 16)
        Me.cbFailOnWarning.Name = "cbFailOnWarning"
        Me.cbFailOnWarning.Size = New System.Drawing.Size(80, 21)
        Me.cbFailOnWarning.TabIndex = 14
        '
        'VsInspectListItem
        '
        Me.Controls.Add(Me.cbFailOnWarning)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblEnable)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblMinValue)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.lblToolName)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.txtMaxValue)
        Me.Controls.Add(Me.txtMinValue)
        Me.Controls.Add(Me.cbInspectType)
        Me.Controls.Add(Me.cbToolName)
        Me.Controls.Add(Me.chkEnabled)
        Me.Name = "VsInspectListItem"
        Me.Size = New System.Drawing.Size(656, 40)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents cbToolName As System.Windows.Forms.ComboBox
    Friend WithEvents cbInspectType As System.Windows.Forms.ComboBox
    Friend WithEvents txtMinValue As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxValue As System.Windows.Forms.TextBox
    Friend WithEvents lblToolName As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblMinValue As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblEnable As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbFailOnWarning As System.Windows.Forms.ComboBox

End Class
