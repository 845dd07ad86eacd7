<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgGenie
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbAccept1_6 = New System.Windows.Forms.TabPage
        Me.lblMAC = New System.Windows.Forms.Label
        Me.btnClear6 = New System.Windows.Forms.Button
        Me.txtMAC6 = New System.Windows.Forms.TextBox
        Me.txtMAC5 = New System.Windows.Forms.TextBox
        Me.txtMAC4 = New System.Windows.Forms.TextBox
        Me.txtMAC3 = New System.Windows.Forms.TextBox
        Me.txtMAC2 = New System.Windows.Forms.TextBox
        Me.txtMAC1 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnClear5 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnClear4 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnClear3 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnClear2 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnClear1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tpIgnore1_6 = New System.Windows.Forms.TabPage
        Me.btnRej6 = New System.Windows.Forms.Button
        Me.btnRej5 = New System.Windows.Forms.Button
        Me.btnRej4 = New System.Windows.Forms.Button
        Me.btnRej3 = New System.Windows.Forms.Button
        Me.btnRej2 = New System.Windows.Forms.Button
        Me.btnRej1 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtRej6 = New System.Windows.Forms.TextBox
        Me.txtRej5 = New System.Windows.Forms.TextBox
        Me.txtRej4 = New System.Windows.Forms.TextBox
        Me.txtRej3 = New System.Windows.Forms.TextBox
        Me.txtRej2 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtRej1 = New System.Windows.Forms.TextBox
        Me.tbIgnore7_12 = New System.Windows.Forms.TabPage
        Me.btnRej12 = New System.Windows.Forms.Button
        Me.btnRej11 = New System.Windows.Forms.Button
        Me.btnRej10 = New System.Windows.Forms.Button
        Me.btnRej9 = New System.Windows.Forms.Button
        Me.btnRej8 = New System.Windows.Forms.Button
        Me.btnRej7 = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtRej12 = New System.Windows.Forms.TextBox
        Me.txtRej11 = New System.Windows.Forms.TextBox
        Me.txtRej10 = New System.Windows.Forms.TextBox
        Me.txtRej9 = New System.Windows.Forms.TextBox
        Me.txtRej8 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtRej7 = New System.Windows.Forms.TextBox
        Me.lblBin = New System.Windows.Forms.Label
        Me.chkBin1 = New System.Windows.Forms.CheckBox
        Me.chkBin2 = New System.Windows.Forms.CheckBox
        Me.chkBin3 = New System.Windows.Forms.CheckBox
        Me.chkBin4 = New System.Windows.Forms.CheckBox
        Me.chkBin5 = New System.Windows.Forms.CheckBox
        Me.chkBin6 = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.tbAccept1_6.SuspendLayout()
        Me.tpIgnore1_6.SuspendLayout()
        Me.tbIgnore7_12.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(232, 232)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        '
        'btnUpdate
        '
        Me.btnUpdate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnUpdate.Location = New System.Drawing.Point(152, 232)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Update"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbAccept1_6)
        Me.TabControl1.Controls.Add(Me.tpIgnore1_6)
        Me.TabControl1.Controls.Add(Me.tbIgnore7_12)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(336, 216)
        Me.TabControl1.TabIndex = 40
        '
        'tbAccept1_6
        '
        Me.tbAccept1_6.Controls.Add(Me.chkBin6)
        Me.tbAccept1_6.Controls.Add(Me.chkBin5)
        Me.tbAccept1_6.Controls.Add(Me.chkBin4)
        Me.tbAccept1_6.Controls.Add(Me.chkBin3)
        Me.tbAccept1_6.Controls.Add(Me.chkBin2)
        Me.tbAccept1_6.Controls.Add(Me.chkBin1)
        Me.tbAccept1_6.Controls.Add(Me.lblBin)
        Me.tbAccept1_6.Controls.Add(Me.lblMAC)
        Me.tbAccept1_6.Controls.Add(Me.btnClear6)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC6)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC5)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC4)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC3)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC2)
        Me.tbAccept1_6.Controls.Add(Me.txtMAC1)
        Me.tbAccept1_6.Controls.Add(Me.Label6)
        Me.tbAccept1_6.Controls.Add(Me.btnClear5)
        Me.tbAccept1_6.Controls.Add(Me.Label5)
        Me.tbAccept1_6.Controls.Add(Me.btnClear4)
        Me.tbAccept1_6.Controls.Add(Me.Label4)
        Me.tbAccept1_6.Controls.Add(Me.btnClear3)
        Me.tbAccept1_6.Controls.Add(Me.Label3)
        Me.tbAccept1_6.Controls.Add(Me.btnClear2)
        Me.tbAccept1_6.Controls.Add(Me.Label2)
        Me.tbAccept1_6.Controls.Add(Me.btnClear1)
        Me.tbAccept1_6.Controls.Add(Me.Label1)
        Me.tbAccept1_6.Location = New System.Drawing.Point(4, 22)
        Me.tbAccept1_6.Name = "tbAccept1_6"
        Me.tbAccept1_6.Size = New System.Drawing.Size(328, 190)
        Me.tbAccept1_6.TabIndex = 2
        Me.tbAccept1_6.Text = "Accept 1-6"
        '
        'lblMAC
        '
        Me.lblMAC.Location = New System.Drawing.Point(39, 12)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(168, 23)
        Me.lblMAC.TabIndex = 39
        Me.lblMAC.Text = "Accept Camera MAC Address"
        Me.lblMAC.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnClear6
        '
        Me.btnClear6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear6.Location = New System.Drawing.Point(247, 156)
        Me.btnClear6.Name = "btnClear6"
        Me.btnClear6.TabIndex = 38
        Me.btnClear6.Text = "Clear"
        '
        'txtMAC6
        '
        Me.txtMAC6.Location = New System.Drawing.Point(39, 156)
        Me.txtMAC6.Name = "txtMAC6"
        Me.txtMAC6.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC6.TabIndex = 37
        Me.txtMAC6.Text = ""
        '
        'txtMAC5
        '
        Me.txtMAC5.Location = New System.Drawing.Point(39, 132)
        Me.txtMAC5.Name = "txtMAC5"
        Me.txtMAC5.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC5.TabIndex = 34
        Me.txtMAC5.Text = ""
        '
        'txtMAC4
        '
        Me.txtMAC4.Location = New System.Drawing.Point(39, 108)
        Me.txtMAC4.Name = "txtMAC4"
        Me.txtMAC4.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC4.TabIndex = 31
        Me.txtMAC4.Text = ""
        '
        'txtMAC3
        '
        Me.txtMAC3.Location = New System.Drawing.Point(39, 84)
        Me.txtMAC3.Name = "txtMAC3"
        Me.txtMAC3.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC3.TabIndex = 28
        Me.txtMAC3.Text = ""
        '
        'txtMAC2
        '
        Me.txtMAC2.Location = New System.Drawing.Point(39, 60)
        Me.txtMAC2.Name = "txtMAC2"
        Me.txtMAC2.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC2.TabIndex = 25
        Me.txtMAC2.Text = ""
        '
        'txtMAC1
        '
        Me.txtMAC1.Location = New System.Drawing.Point(39, 36)
        Me.txtMAC1.Name = "txtMAC1"
        Me.txtMAC1.Size = New System.Drawing.Size(168, 20)
        Me.txtMAC1.TabIndex = 22
        Me.txtMAC1.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(7, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "6."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClear5
        '
        Me.btnClear5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear5.Location = New System.Drawing.Point(247, 132)
        Me.btnClear5.Name = "btnClear5"
        Me.btnClear5.TabIndex = 35
        Me.btnClear5.Text = "Clear"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(7, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "5."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClear4
        '
        Me.btnClear4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear4.Location = New System.Drawing.Point(247, 108)
        Me.btnClear4.Name = "btnClear4"
        Me.btnClear4.TabIndex = 32
        Me.btnClear4.Text = "Clear"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "4."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClear3
        '
        Me.btnClear3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear3.Location = New System.Drawing.Point(247, 84)
        Me.btnClear3.Name = "btnClear3"
        Me.btnClear3.TabIndex = 29
        Me.btnClear3.Text = "Clear"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "3."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClear2
        '
        Me.btnClear2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear2.Location = New System.Drawing.Point(247, 60)
        Me.btnClear2.Name = "btnClear2"
        Me.btnClear2.TabIndex = 26
        Me.btnClear2.Text = "Clear"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "2."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClear1
        '
        Me.btnClear1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear1.Location = New System.Drawing.Point(247, 36)
        Me.btnClear1.Name = "btnClear1"
        Me.btnClear1.TabIndex = 23
        Me.btnClear1.Text = "Clear"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "1."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpIgnore1_6
        '
        Me.tpIgnore1_6.Controls.Add(Me.btnRej6)
        Me.tpIgnore1_6.Controls.Add(Me.btnRej5)
        Me.tpIgnore1_6.Controls.Add(Me.btnRej4)
        Me.tpIgnore1_6.Controls.Add(Me.btnRej3)
        Me.tpIgnore1_6.Controls.Add(Me.btnRej2)
        Me.tpIgnore1_6.Controls.Add(Me.btnRej1)
        Me.tpIgnore1_6.Controls.Add(Me.Label8)
        Me.tpIgnore1_6.Controls.Add(Me.Label9)
        Me.tpIgnore1_6.Controls.Add(Me.Label10)
        Me.tpIgnore1_6.Controls.Add(Me.Label11)
        Me.tpIgnore1_6.Controls.Add(Me.Label12)
        Me.tpIgnore1_6.Controls.Add(Me.Label13)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej6)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej5)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej4)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej3)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej2)
        Me.tpIgnore1_6.Controls.Add(Me.Label7)
        Me.tpIgnore1_6.Controls.Add(Me.txtRej1)
        Me.tpIgnore1_6.Location = New System.Drawing.Point(4, 22)
        Me.tpIgnore1_6.Name = "tpIgnore1_6"
        Me.tpIgnore1_6.Size = New System.Drawing.Size(296, 190)
        Me.tpIgnore1_6.TabIndex = 0
        Me.tpIgnore1_6.Text = "Ignore 1-6"
        '
        'btnRej6
        '
        Me.btnRej6.Location = New System.Drawing.Point(215, 156)
        Me.btnRej6.Name = "btnRej6"
        Me.btnRej6.TabIndex = 58
        Me.btnRej6.Text = "Clear"
        '
        'btnRej5
        '
        Me.btnRej5.Location = New System.Drawing.Point(215, 132)
        Me.btnRej5.Name = "btnRej5"
        Me.btnRej5.TabIndex = 57
        Me.btnRej5.Text = "Clear"
        '
        'btnRej4
        '
        Me.btnRej4.Location = New System.Drawing.Point(215, 108)
        Me.btnRej4.Name = "btnRej4"
        Me.btnRej4.TabIndex = 56
        Me.btnRej4.Text = "Clear"
        '
        'btnRej3
        '
        Me.btnRej3.Location = New System.Drawing.Point(215, 84)
        Me.btnRej3.Name = "btnRej3"
        Me.btnRej3.TabIndex = 55
        Me.btnRej3.Text = "Clear"
        '
        'btnRej2
        '
        Me.btnRej2.Location = New System.Drawing.Point(215, 60)
        Me.btnRej2.Name = "btnRej2"
        Me.btnRej2.TabIndex = 54
        Me.btnRej2.Text = "Clear"
        '
        'btnRej1
        '
        Me.btnRej1.Location = New System.Drawing.Point(215, 36)
        Me.btnRej1.Name = "btnRej1"
        Me.btnRej1.TabIndex = 53
        Me.btnRej1.Text = "Clear"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(7, 156)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 52
        Me.Label8.Text = "6."
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(7, 132)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.TabIndex = 51
        Me.Label9.Text = "5."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(7, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 50
        Me.Label10.Text = "4."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(7, 84)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 16)
        Me.Label11.TabIndex = 49
        Me.Label11.Text = "3."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(7, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 16)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "2."
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(7, 36)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(24, 16)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "1."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRej6
        '
        Me.txtRej6.Location = New System.Drawing.Point(39, 156)
        Me.txtRej6.Name = "txtRej6"
        Me.txtRej6.Size = New System.Drawing.Size(168, 20)
        Me.txtRej6.TabIndex = 46
        Me.txtRej6.Text = ""
        '
        'txtRej5
        '
        Me.txtRej5.Location = New System.Drawing.Point(39, 132)
        Me.txtRej5.Name = "txtRej5"
        Me.txtRej5.Size = New System.Drawing.Size(168, 20)
        Me.txtRej5.TabIndex = 45
        Me.txtRej5.Text = ""
        '
        'txtRej4
        '
        Me.txtRej4.Location = New System.Drawing.Point(39, 108)
        Me.txtRej4.Name = "txtRej4"
        Me.txtRej4.Size = New System.Drawing.Size(168, 20)
        Me.txtRej4.TabIndex = 44
        Me.txtRej4.Text = ""
        '
        'txtRej3
        '
        Me.txtRej3.Location = New System.Drawing.Point(39, 84)
        Me.txtRej3.Name = "txtRej3"
        Me.txtRej3.Size = New System.Drawing.Size(168, 20)
        Me.txtRej3.TabIndex = 43
        Me.txtRej3.Text = ""
        '
        'txtRej2
        '
        Me.txtRej2.Location = New System.Drawing.Point(39, 60)
        Me.txtRej2.Name = "txtRej2"
        Me.txtRej2.Size = New System.Drawing.Size(168, 20)
        Me.txtRej2.TabIndex = 42
        Me.txtRej2.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(39, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 23)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Ignore Camera MAC Address"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtRej1
        '
        Me.txtRej1.Location = New System.Drawing.Point(39, 36)
        Me.txtRej1.Name = "txtRej1"
        Me.txtRej1.Size = New System.Drawing.Size(168, 20)
        Me.txtRej1.TabIndex = 40
        Me.txtRej1.Text = ""
        '
        'tbIgnore7_12
        '
        Me.tbIgnore7_12.Controls.Add(Me.btnRej12)
        Me.tbIgnore7_12.Controls.Add(Me.btnRej11)
        Me.tbIgnore7_12.Controls.Add(Me.btnRej10)
        Me.tbIgnore7_12.Controls.Add(Me.btnRej9)
        Me.tbIgnore7_12.Controls.Add(Me.btnRej8)
        Me.tbIgnore7_12.Controls.Add(Me.btnRej7)
        Me.tbIgnore7_12.Controls.Add(Me.Label14)
        Me.tbIgnore7_12.Controls.Add(Me.Label15)
        Me.tbIgnore7_12.Controls.Add(Me.Label16)
        Me.tbIgnore7_12.Controls.Add(Me.Label17)
        Me.tbIgnore7_12.Controls.Add(Me.Label18)
        Me.tbIgnore7_12.Controls.Add(Me.Label19)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej12)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej11)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej10)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej9)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej8)
        Me.tbIgnore7_12.Controls.Add(Me.Label20)
        Me.tbIgnore7_12.Controls.Add(Me.txtRej7)
        Me.tbIgnore7_12.Location = New System.Drawing.Point(4, 22)
        Me.tbIgnore7_12.Name = "tbIgnore7_12"
        Me.tbIgnore7_12.Size = New System.Drawing.Size(296, 190)
        Me.tbIgnore7_12.TabIndex = 1
        Me.tbIgnore7_12.Text = "Ignore 7-12"
        '
        'btnRej12
        '
        Me.btnRej12.Location = New System.Drawing.Point(215, 156)
        Me.btnRej12.Name = "btnRej12"
        Me.btnRej12.TabIndex = 58
        Me.btnRej12.Text = "Clear"
        '
        'btnRej11
        '
        Me.btnRej11.Location = New System.Drawing.Point(215, 132)
        Me.btnRej11.Name = "btnRej11"
        Me.btnRej11.TabIndex = 57
        Me.btnRej11.Text = "Clear"
        '
        'btnRej10
        '
        Me.btnRej10.Location = New System.Drawing.Point(215, 108)
        Me.btnRej10.Name = "btnRej10"
        Me.btnRej10.TabIndex = 56
        Me.btnRej10.Text = "Clear"
        '
        'btnRej9
        '
        Me.btnRej9.Location = New System.Drawing.Point(215, 84)
        Me.btnRej9.Name = "btnRej9"
        Me.btnRej9.TabIndex = 55
        Me.btnRej9.Text = "Clear"
        '
        'btnRej8
        '
        Me.btnRej8.Location = New System.Drawing.Point(215, 60)
        Me.btnRej8.Name = "btnRej8"
        Me.btnRej8.TabIndex = 54
        Me.btnRej8.Text = "Clear"
        '
        'btnRej7
        '
        Me.btnRej7.Location = New System.Drawing.Point(215, 36)
        Me.btnRej7.Name = "btnRej7"
        Me.btnRej7.TabIndex = 53
        Me.btnRej7.Text = "Clear"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(7, 156)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 16)
        Me.Label14.TabIndex = 52
        Me.Label14.Text = "12."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(7, 132)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(24, 16)
        Me.Label15.TabIndex = 51
        Me.Label15.Text = "11."
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(7, 108)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 16)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "10."
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(7, 84)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 16)
        Me.Label17.TabIndex = 49
        Me.Label17.Text = "9."
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(7, 60)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(24, 16)
        Me.Label18.TabIndex = 48
        Me.Label18.Text = "8."
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(7, 36)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(24, 16)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = "7."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRej12
        '
        Me.txtRej12.Location = New System.Drawing.Point(39, 156)
        Me.txtRej12.Name = "txtRej12"
        Me.txtRej12.Size = New System.Drawing.Size(168, 20)
        Me.txtRej12.TabIndex = 46
        Me.txtRej12.Text = ""
        '
        'txtRej11
        '
        Me.txtRej11.Location = New System.Drawing.Point(39, 132)
        Me.txtRej11.Name = "txtRej11"
        Me.txtRej11.Size = New System.Drawing.Size(168, 20)
        Me.txtRej11.TabIndex = 45
        Me.txtRej11.Text = ""
        '
        'txtRej10
        '
        Me.txtRej10.Location = New System.Drawing.Point(39, 108)
        Me.txtRej10.Name = "txtRej10"
        Me.txtRej10.Size = New System.Drawing.Size(168, 20)
        Me.txtRej10.TabIndex = 44
        Me.txtRej10.Text = ""
        '
        'txtRej9
        '
        Me.txtRej9.Location = New System.Drawing.Point(39, 84)
        Me.txtRej9.Name = "txtRej9"
        Me.txtRej9.Size = New System.Drawing.Size(168, 20)
        Me.txtRej9.TabIndex = 43
        Me.txtRej9.Text = ""
        '
        'txtRej8
        '
        Me.txtRej8.Location = New System.Drawing.Point(39, 60)
        Me.txtRej8.Name = "txtRej8"
        Me.txtRej8.Size = New System.Drawing.Size(168, 20)
        Me.txtRej8.TabIndex = 42
        Me.txtRej8.Text = ""
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(39, 12)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(168, 23)
        Me.Label20.TabIndex = 41
        Me.Label20.Text = "Ignore Camera MAC Address"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtRej7
        '
        Me.txtRej7.Location = New System.Drawing.Point(39, 36)
        Me.txtRej7.Name = "txtRej7"
        Me.txtRej7.Size = New System.Drawing.Size(168, 20)
        Me.txtRej7.TabIndex = 40
        Me.txtRej7.Text = ""
        '
        'lblBin
        '
        Me.lblBin.Location = New System.Drawing.Point(200, 8)
        Me.lblBin.Name = "lblBin"
        Me.lblBin.Size = New System.Drawing.Size(64, 24)
        Me.lblBin.TabIndex = 40
        Me.lblBin.Text = "Enable Binning"
        Me.lblBin.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'chkBin1
        '
        Me.chkBin1.Location = New System.Drawing.Point(222, 35)
        Me.chkBin1.Name = "chkBin1"
        Me.chkBin1.Size = New System.Drawing.Size(16, 24)
        Me.chkBin1.TabIndex = 41
        '
        'chkBin2
        '
        Me.chkBin2.Location = New System.Drawing.Point(221, 59)
        Me.chkBin2.Name = "chkBin2"
        Me.chkBin2.Size = New System.Drawing.Size(16, 24)
        Me.chkBin2.TabIndex = 42
        '
        'chkBin3
        '
        Me.chkBin3.Location = New System.Drawing.Point(221, 83)
        Me.chkBin3.Name = "chkBin3"
        Me.chkBin3.Size = New System.Drawing.Size(16, 24)
        Me.chkBin3.TabIndex = 43
        '
        'chkBin4
        '
        Me.chkBin4.Location = New System.Drawing.Point(221, 107)
        Me.chkBin4.Name = "chkBin4"
        Me.chkBin4.Size = New System.Drawing.Size(16, 24)
        Me.chkBin4.TabIndex = 44
        '
        'chkBin5
        '
        Me.chkBin5.Location = New System.Drawing.Point(221, 131)
        Me.chkBin5.Name = "chkBin5"
        Me.chkBin5.Size = New System.Drawing.Size(16, 24)
        Me.chkBin5.TabIndex = 45
        '
        'chkBin6
        '
        Me.chkBin6.Location = New System.Drawing.Point(221, 155)
        Me.chkBin6.Name = "chkBin6"
        Me.chkBin6.Size = New System.Drawing.Size(16, 24)
        Me.chkBin6.TabIndex = 46
        '
        'dlgGenie
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(354, 264)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgGenie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Genie Camera Mapping"
        Me.TabControl1.ResumeLayout(False)
        Me.tbAccept1_6.ResumeLayout(False)
        Me.tpIgnore1_6.ResumeLayout(False)
        Me.tbIgnore7_12.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpIgnore1_6 As System.Windows.Forms.TabPage
    Friend WithEvents tbIgnore7_12 As System.Windows.Forms.TabPage
    Friend WithEvents tbAccept1_6 As System.Windows.Forms.TabPage
    Friend WithEvents lblMAC As System.Windows.Forms.Label
    Friend WithEvents btnClear6 As System.Windows.Forms.Button
    Friend WithEvents txtMAC6 As System.Windows.Forms.TextBox
    Friend WithEvents txtMAC5 As System.Windows.Forms.TextBox
    Friend WithEvents txtMAC4 As System.Windows.Forms.TextBox
    Friend WithEvents txtMAC3 As System.Windows.Forms.TextBox
    Friend WithEvents txtMAC2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMAC1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnClear5 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnClear4 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnClear3 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnClear2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnClear1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnRej6 As System.Windows.Forms.Button
    Friend WithEvents btnRej5 As System.Windows.Forms.Button
    Friend WithEvents btnRej4 As System.Windows.Forms.Button
    Friend WithEvents btnRej3 As System.Windows.Forms.Button
    Friend WithEvents btnRej2 As System.Windows.Forms.Button
    Friend WithEvents btnRej1 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtRej6 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej5 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej4 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej3 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRej1 As System.Windows.Forms.TextBox
    Friend WithEvents btnRej12 As System.Windows.Forms.Button
    Friend WithEvents btnRej11 As System.Windows.Forms.Button
    Friend WithEvents btnRej10 As System.Windows.Forms.Button
    Friend WithEvents btnRej9 As System.Windows.Forms.Button
    Friend WithEvents btnRej8 As System.Windows.Forms.Button
    Friend WithEvents btnRej7 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtRej12 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej11 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej10 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej9 As System.Windows.Forms.TextBox
    Friend WithEvents txtRej8 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtRej7 As System.Windows.Forms.TextBox
    Friend WithEvents lblBin As System.Windows.Forms.Label
    Friend WithEvents chkBin1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBin2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBin3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBin5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBin6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBin4 As System.Windows.Forms.CheckBox
End Class
