' Declares the fields of the partial MainForm window: an array of Actipro dockable tool windows,
' two public calibration references, and the designer's menu items, toolbar buttons, status bar
' panels and timers, all declared WithEvents so Handles clauses elsewhere in the partial class can
' bind to their events.
Imports ObmeRel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements iVsm
    ''' <summary>
    ''' Declared with no bounds, so the array is Nothing until it is ReDim'd or assigned, and
    ''' indexing it before then throws.
    ''' </summary>
    Dim twWeb() As ActiproSoftware.DockableWindow.DWToolWindow
    ''' <summary>
    ''' Public, so code outside the form can read or replace it; like robCal, it stays Nothing until
    ''' assigned.
    ''' </summary>
    Public rCal As RemoteCal
    Public robCal As Vs.RobotCalibration

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Reassigning a WithEvents field detaches its Handles methods from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents tbDisplayColor As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileImportVisionProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem47 As System.Windows.Forms.MenuItem
    Friend WithEvents sbHeartbeat As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbCounter As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents TimerActivate As System.Windows.Forms.Timer
    Friend WithEvents RefreshBufferMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem48 As System.Windows.Forms.MenuItem
    Friend WithEvents DebugShowVisionToolLinkMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TimerAutoChangeTool As System.Windows.Forms.Timer
    Friend WithEvents MenuItem49 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewRefreshMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CameraOnlyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RobotAreaMountedMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RobotArmMountedMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CameraUpstreamMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ManualCameraMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents UpwardCameraMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DebugShowRemoteComandMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileExportVisionProjectMenuItem As System.Windows.Forms.MenuItem
#End Region

End Class
