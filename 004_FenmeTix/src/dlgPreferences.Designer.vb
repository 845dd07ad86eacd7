Partial Public Class dlgPreferences
    Inherits System.Windows.Forms.Form

    Private noUpdate As Integer = 0

    Public Sub New()
        InitializeComponent()
        InitializeSettings()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkShowStatus As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTool As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkAutoLoadProject As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelectProject As System.Windows.Forms.Button
    Friend WithEvents lblProjectFile As System.Windows.Forms.Label
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents chkTraceLog As System.Windows.Forms.CheckBox
    Friend WithEvents rbGOverlayOn As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbGOverlayOff As System.Windows.Forms.RadioButton
    Friend WithEvents rbGOverlayAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbVsAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents rbVsOff As System.Windows.Forms.RadioButton
    Friend WithEvents rbVsOn As System.Windows.Forms.RadioButton
    Friend WithEvents lblGraphics As System.Windows.Forms.Label
    Friend WithEvents chkLogResults As System.Windows.Forms.CheckBox
    Friend WithEvents btnLogFile As System.Windows.Forms.Button
    Friend WithEvents lblLogResults As System.Windows.Forms.Label
    Friend WithEvents txtLogFile As System.Windows.Forms.TextBox
    Friend WithEvents lblIpAddress As System.Windows.Forms.Label
    Friend WithEvents txtIpAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblIpDescription As System.Windows.Forms.Label
    Friend WithEvents AcquireSe As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAcquireSelect As System.Windows.Forms.Button
    Friend WithEvents txtAcquirePath As System.Windows.Forms.TextBox
    Friend WithEvents lblAcquirePath As System.Windows.Forms.Label
    Friend WithEvents txtAcquirePrefix As System.Windows.Forms.TextBox
    Friend WithEvents lblAcquirePrefix As System.Windows.Forms.Label
    Friend WithEvents lblAcquireExt As System.Windows.Forms.Label
    Friend WithEvents lblAcquireExample As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtProcessDelay As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProcessDelay As System.Windows.Forms.Label
    Friend WithEvents lblProcessTime As System.Windows.Forms.Label
    Friend WithEvents lblProcessMsec As System.Windows.Forms.Label
    Friend WithEvents gbSwitches As System.Windows.Forms.GroupBox
    Friend WithEvents lblCameraSelect As System.Windows.Forms.Label
    Friend WithEvents rbCameraNone As System.Windows.Forms.RadioButton
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents chkPromptSelect As System.Windows.Forms.CheckBox
    Friend WithEvents rbCameraGenie As System.Windows.Forms.RadioButton
    Friend WithEvents btnGenie As System.Windows.Forms.Button
    Friend WithEvents lblLiveVideo As System.Windows.Forms.Label
    Friend WithEvents tbFrameRate As System.Windows.Forms.TrackBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblFrameRate As System.Windows.Forms.Label
    Friend WithEvents WebInterface As System.Windows.Forms.TabPage
    Friend WithEvents lblWebInterface As System.Windows.Forms.Label
    Friend WithEvents lblWebSetup As System.Windows.Forms.Label
    Friend WithEvents WebI1 As System.Windows.Forms.Label
    Friend WithEvents txtWebI1 As System.Windows.Forms.TextBox
    Friend WithEvents txtWebI2 As System.Windows.Forms.TextBox
    Friend WithEvents txtWebI3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbWebInterface As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelect1 As System.Windows.Forms.Button
    Friend WithEvents btnSelect2 As System.Windows.Forms.Button
    Friend WithEvents btnSelect3 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblFrameZoom As System.Windows.Forms.Label
    Friend WithEvents lblFrameSize As System.Windows.Forms.Label
    Friend WithEvents txtFrmWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtFrmHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents Layouts As System.Windows.Forms.TabPage
    Friend WithEvents gbRun As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeightRun As System.Windows.Forms.TextBox
    Friend WithEvents cbZoomRun As System.Windows.Forms.ComboBox
    Friend WithEvents txtLayoutRun As System.Windows.Forms.TextBox
    Friend WithEvents btnSelRun As System.Windows.Forms.Button
    Friend WithEvents lblWinRun As System.Windows.Forms.Label
    Friend WithEvents lblZoomRun As System.Windows.Forms.Label
    Friend WithEvents lblLayoutRun As System.Windows.Forms.Label
    Friend WithEvents gbEdit As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtWidthRun As System.Windows.Forms.TextBox
    Friend WithEvents txtLayoutEdit As System.Windows.Forms.TextBox
    Friend WithEvents cbZoomEdit As System.Windows.Forms.ComboBox
    Friend WithEvents txtHeightEdit As System.Windows.Forms.TextBox
    Friend WithEvents txtWidthEdit As System.Windows.Forms.TextBox
    Friend WithEvents gbCal As System.Windows.Forms.GroupBox
    Friend WithEvents txtLayoutCal As System.Windows.Forms.TextBox
    Friend WithEvents cbZoomCal As System.Windows.Forms.ComboBox
    Friend WithEvents txtHeightCal As System.Windows.Forms.TextBox
    Friend WithEvents txtWidthCal As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnSelCal As System.Windows.Forms.Button
    Friend WithEvents btnSelEdit As System.Windows.Forms.Button
    Friend WithEvents btnCurrentRun As System.Windows.Forms.Button
    Friend WithEvents btnCurrentEdit As System.Windows.Forms.Button
    Friend WithEvents btnCurrentCal As System.Windows.Forms.Button
    Friend WithEvents cbStartMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkStartupMinimized As System.Windows.Forms.CheckBox
    Friend WithEvents chkForceColor As System.Windows.Forms.CheckBox
    Friend WithEvents txtWaitTime As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtCustomConfig As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnSelectConfig As System.Windows.Forms.Button
    Friend WithEvents AutoStart As System.Windows.Forms.TabPage
    Friend WithEvents CameraHardware As System.Windows.Forms.TabPage
    Friend WithEvents ClientSettings As System.Windows.Forms.TabPage
    Friend WithEvents VisionGraphics As System.Windows.Forms.TabPage
    Friend WithEvents Environment As System.Windows.Forms.TabPage
    Friend WithEvents ResultSettings As System.Windows.Forms.TabPage
    Friend WithEvents LiveVideo As System.Windows.Forms.TabPage
    Friend WithEvents UserAccess As System.Windows.Forms.TabPage
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnChangePassword As System.Windows.Forms.Button
    Friend WithEvents chkStartupLocked As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDisableResultFrame As System.Windows.Forms.CheckBox
    Friend WithEvents txtWaitStart As System.Windows.Forms.TextBox
    Friend WithEvents lblWaitStart As System.Windows.Forms.Label
    Friend WithEvents btnDSMapping As System.Windows.Forms.Button
    Friend WithEvents rbDirectShow As System.Windows.Forms.RadioButton
    Friend WithEvents chkAutoZoom As System.Windows.Forms.CheckBox
    Friend WithEvents chkCloseLocked As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinimizeToTray As System.Windows.Forms.CheckBox
    Friend WithEvents ToolOperation As System.Windows.Forms.TabPage
    Friend WithEvents chkResultOnNotFound As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtYposRun As System.Windows.Forms.TextBox
    Friend WithEvents txtXposRun As System.Windows.Forms.TextBox
    Friend WithEvents txtYposEdit As System.Windows.Forms.TextBox
    Friend WithEvents txtXposEdit As System.Windows.Forms.TextBox
    Friend WithEvents txtYposCal As System.Windows.Forms.TextBox
    Friend WithEvents txtXposCal As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents rbuEye As System.Windows.Forms.RadioButton
    Friend WithEvents lblTimestampFormat As System.Windows.Forms.Label
    Friend WithEvents txtTimestampFormat As System.Windows.Forms.TextBox
    Friend WithEvents txtTimestampExample As System.Windows.Forms.TextBox
    Friend WithEvents lblTimestampExample As System.Windows.Forms.Label
    Friend WithEvents chkScanAllCameras As System.Windows.Forms.CheckBox
    Friend WithEvents btnuEyeMapping As System.Windows.Forms.Button
End Class
