<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectMACID
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbMACID As System.Windows.Forms.ComboBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cbMACID = New System.Windows.Forms.ComboBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblDevice = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(248, 184)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "Select"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(336, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'cbMACID
        '
        Me.cbMACID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMACID.Location = New System.Drawing.Point(16, 144)
        Me.cbMACID.Name = "cbMACID"
        Me.cbMACID.Size = New System.Drawing.Size(400, 21)
        Me.cbMACID.TabIndex = 6
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(24, 16)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(400, 96)
        Me.lblInfo.TabIndex = 7
        Me.lblInfo.Text = "The license security software uses the MAC ID from a network interface device to " & _
            "identify this computer.  Please select the network interface to be used from the" & _
            " box below.  If this interface is not found in the future, the license validatio" & _
            "n will fail, so be sure to select one that will remain with this computer.  Norm" & _
            "ally the ""Local Area Connection"" interface should be selected."
        '
        'lblDevice
        '
        Me.lblDevice.Location = New System.Drawing.Point(16, 128)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.Size = New System.Drawing.Size(144, 16)
        Me.lblDevice.TabIndex = 8
        Me.lblDevice.Text = "Select a network interface"
        '
        'dlgSelectMACID
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(440, 218)
        Me.Controls.Add(Me.lblDevice)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cbMACID)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Name = "dlgSelectMACID"
        Me.Text = "Select Network Interface"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDevice As System.Windows.Forms.Label
End Class
