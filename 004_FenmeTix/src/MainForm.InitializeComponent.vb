#Region "Imports"

Imports System.Threading
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports Microsoft.Win32
Imports System.io
Imports System.Drawing

#End Region

Partial Public Class MainForm

#Region " Windows Form Designer generated code "

    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TimerSplash = New System.Windows.Forms.Timer(Me.components)
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbNewProject = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbSaveProject = New System.Windows.Forms.ToolBarButton
        Me.tbOpenProject = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbLiveVideo = New System.Windows.Forms.ToolBarButton
        Me.tbAcquire = New System.Windows.Forms.ToolBarButton
        Me.tbDisplayColor = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.tbZoomIn = New System.Windows.Forms.ToolBarButton
        Me.cmZoom = New System.Windows.Forms.ContextMenu
        Me.ZoomInMenuItem = New System.Windows.Forms.MenuItem
        Me.ZoomOutMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.ZoomSelectMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem42 = New System.Windows.Forms.MenuItem
        Me.ZoomResetMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem47 = New System.Windows.Forms.MenuItem
        Me.ZoomAutoMenuItem = New System.Windows.Forms.MenuItem
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.tbLayouts = New System.Windows.Forms.ToolBarButton
        Me.cmLayouts = New System.Windows.Forms.ContextMenu
        Me.layoutEditMenuItem = New System.Windows.Forms.MenuItem
        Me.LayoutRunMenuItem = New System.Windows.Forms.MenuItem
        Me.LayoutCalMenuItem = New System.Windows.Forms.MenuItem
        Me.tbLock = New System.Windows.Forms.ToolBarButton
        Me.ilControls = New System.Windows.Forms.ImageList(Me.components)
        Me.cmGainOffset = New System.Windows.Forms.ContextMenu
        Me.CameraGainOffsetMenuItem = New System.Windows.Forms.MenuItem
        Me.RefreshBufferMenuItem = New System.Windows.Forms.MenuItem
        Me.ilMain = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.FileMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewQuickStartMenuItem = New System.Windows.Forms.MenuItem
        Me.FileNewProjectMenuItem = New System.Windows.Forms.MenuItem
        Me.OpenTemplateMenuItem = New System.Windows.Forms.MenuItem
        Me.RunAppWizardMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.FileBlankProjectMenuItem = New System.Windows.Forms.MenuItem
        Me.FileLoadVisionToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.FileImportVisionProjectMenuItem = New System.Windows.Forms.MenuItem
        Me.FileExportVisionProjectMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem46 = New System.Windows.Forms.MenuItem
        Me.FileSaveVisionToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.FileSaveAsMenuItem = New System.Windows.Forms.MenuItem
        Me.FileCloseProjectMenuItem = New System.Windows.Forms.MenuItem
        Me.FileLayoutDivMenuItem = New System.Windows.Forms.MenuItem
        Me.FilePreferencesMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.FileAquireMenuItem = New System.Windows.Forms.MenuItem
        Me.FileInitCameraConnect = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.FileImageMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageLoadMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageStoreMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.FileLockMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem45 = New System.Windows.Forms.MenuItem
        Me.MenuItem51 = New System.Windows.Forms.MenuItem
        Me.FileProtectMenuItem = New System.Windows.Forms.MenuItem
        Me.FileUnprotectMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem53 = New System.Windows.Forms.MenuItem
        Me.FileExitMenuItem = New System.Windows.Forms.MenuItem
        Me.EditMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.ViewMenuItem = New System.Windows.Forms.MenuItem
        Me.FileLayoutsMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewLoadDefaultMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.FileLoadLayoutMenuItem = New System.Windows.Forms.MenuItem
        Me.FileSaveLayoutMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem43 = New System.Windows.Forms.MenuItem
        Me.ViewLoadRuntimeMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewLoadEditMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewLoadCalMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.EditSelectCameraMenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera1MenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera2MenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera3MenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera4MenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera5MenuItem = New System.Windows.Forms.MenuItem
        Me.SelectCamera6MenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.ViewDebugMenuItem = New System.Windows.Forms.MenuItem
        Me.DebugShowLogMenuItem = New System.Windows.Forms.MenuItem
        Me.DebugShowRemoteComandMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.ViewProcessManagerMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.ViewToolDefMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewUserToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.ViewPropertyDisplayMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.ViewResultDisplayMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.WebI1MenuItem = New System.Windows.Forms.MenuItem
        Me.WebI2MenuItem = New System.Windows.Forms.MenuItem
        Me.WebI3MenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem49 = New System.Windows.Forms.MenuItem
        Me.viewProjectVersionMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem44 = New System.Windows.Forms.MenuItem
        Me.ViewRefreshMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.CalWizardMenuItem = New System.Windows.Forms.MenuItem
        Me.CameraOnlyMenuItem = New System.Windows.Forms.MenuItem
        Me.RobotAreaMountedMenuItem = New System.Windows.Forms.MenuItem
        Me.RobotArmMountedMenuItem = New System.Windows.Forms.MenuItem
        Me.CameraUpstreamMenuItem = New System.Windows.Forms.MenuItem
        Me.UpwardCameraMenuItem = New System.Windows.Forms.MenuItem
        Me.ManualCameraMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.FileCalibrationConfigMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.DebugShowCameraMenuItem = New System.Windows.Forms.MenuItem
        Me.ViewCameraGainOffsetMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem48 = New System.Windows.Forms.MenuItem
        Me.DebugShowVisionToolLinkMenuItem = New System.Windows.Forms.MenuItem
        Me.AdvancedMenuItem = New System.Windows.Forms.MenuItem
        Me.SaveTemplateMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.AdvUnprotectMenuItem = New System.Windows.Forms.MenuItem
        Me.AdvReprotectMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.WindowWebMainLoginMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.WindowWebOperatorMenuItem = New System.Windows.Forms.MenuItem
        Me.WindowWebPendantMenuItem = New System.Windows.Forms.MenuItem
        Me.helpMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpContentsMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpGUIMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpVisionToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpGPLMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.helpProductActivationMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.helpCameraDriverMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.HelpAboutMenuItem = New System.Windows.Forms.MenuItem
        Me.DWM = New ActiproSoftware.DockableWindow.DWManager
        Me.cmMain = New System.Windows.Forms.ContextMenu
        Me.LiveVideoMenuItem = New System.Windows.Forms.MenuItem
        Me.AquireImageMenuItem = New System.Windows.Forms.MenuItem
        Me.AddToolMenuItem = New System.Windows.Forms.MenuItem
        Me.subAquireMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.subLocatorMenuItem = New System.Windows.Forms.MenuItem
        Me.subLocatorTemplateMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.subEdgeFitterMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.subEdgeFinderMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.subClineFromTwoPointsMenuItem = New System.Windows.Forms.MenuItem
        Me.subPointFromTwoLinesMenuItem = New System.Windows.Forms.MenuItem
        Me.subPointOnLineMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.subToolFilterMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.cmSnapMaxMenuItem = New System.Windows.Forms.MenuItem
        Me.cmSnapFullMenuItem = New System.Windows.Forms.MenuItem
        Me.cmSnapHalfMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.FinderSelectModeMenuItem = New System.Windows.Forms.MenuItem
        Me.FinderTrainingModeMenuItem = New System.Windows.Forms.MenuItem
        Me.FinderFindModeMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.FinderWizardMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.FinderShowTemplate = New System.Windows.Forms.MenuItem
        Me.FinderEditTemplate = New System.Windows.Forms.MenuItem
        Me.TrainToolMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.cmHelpOnMenuItem = New System.Windows.Forms.MenuItem
        Me.StatusBarMain = New System.Windows.Forms.StatusBar
        Me.sbHeartbeat = New System.Windows.Forms.StatusBarPanel
        Me.sbCounter = New System.Windows.Forms.StatusBarPanel
        Me.sbLive = New System.Windows.Forms.StatusBarPanel
        Me.sbCamCal = New System.Windows.Forms.StatusBarPanel
        Me.sbCamType = New System.Windows.Forms.StatusBarPanel
        Me.sbProcessTime = New System.Windows.Forms.StatusBarPanel
        Me.sbStatus = New System.Windows.Forms.StatusBarPanel
        Me.sbGrayValue = New System.Windows.Forms.StatusBarPanel
        Me.sbModified = New System.Windows.Forms.StatusBarPanel
        Me.ilVisionTools = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ilGplComm = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerHeartBeat = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerActivate = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TimerAutoChangeTool = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbHeartbeat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbCounter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbLive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbCamCal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbCamType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbProcessTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbGrayValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbModified, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TimerSplash
        '
        Me.TimerSplash.Interval = 2000
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewProject, Me.ToolBarButton1, Me.tbSaveProject, Me.tbOpenProject, Me.ToolBarButton2, Me.tbLiveVideo, Me.tbAcquire, Me.tbDisplayColor, Me.ToolBarButton3, Me.tbZoomIn, Me.tbRefresh, Me.ToolBarButton4, Me.tbLayouts, Me.tbLock})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilControls
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(1016, 28)
        Me.tbMain.TabIndex = 0
        '
        'tbNewProject
        '
        Me.tbNewProject.ImageIndex = 0
        Me.tbNewProject.Name = "tbNewProject"
        Me.tbNewProject.Tag = "FileNewProject"
        Me.tbNewProject.ToolTipText = "Create a new Vision Project"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbSaveProject
        '
        Me.tbSaveProject.ImageIndex = 3
        Me.tbSaveProject.Name = "tbSaveProject"
        Me.tbSaveProject.Tag = "FileSaveProject"
        Me.tbSaveProject.ToolTipText = "Update the current project to disk"
        '
        'tbOpenProject
        '
        Me.tbOpenProject.ImageIndex = 2
        Me.tbOpenProject.Name = "tbOpenProject"
        Me.tbOpenProject.Tag = "FileLoadProject"
        Me.tbOpenProject.ToolTipText = "Open a Vision project from disk"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbLiveVideo
        '
        Me.tbLiveVideo.ImageIndex = 4
        Me.tbLiveVideo.Name = "tbLiveVideo"
        Me.tbLiveVideo.Tag = "ViewLiveVideo"
        Me.tbLiveVideo.ToolTipText = "Live Video Toggle"
        '
        'tbAcquire
        '
        Me.tbAcquire.DropDownMenu = Me.cmGainOffset
        Me.tbAcquire.ImageIndex = 5
        Me.tbAcquire.Name = "tbAcquire"
        Me.tbAcquire.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbAcquire.Tag = "FileAcquireImage"
        Me.tbAcquire.ToolTipText = "Take a new picture with currently selected camera"
        '
        'tbDisplayColor
        '
        Me.tbDisplayColor.ImageIndex = 12
        Me.tbDisplayColor.Name = "tbDisplayColor"
        Me.tbDisplayColor.Tag = "FileDisplayColor"
        Me.tbDisplayColor.ToolTipText = "Toggle Color Display Mode (for color camera support only)"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbZoomIn
        '
        Me.tbZoomIn.DropDownMenu = Me.cmZoom
        Me.tbZoomIn.ImageIndex = 7
        Me.tbZoomIn.Name = "tbZoomIn"
        Me.tbZoomIn.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbZoomIn.Tag = "ViewZoomIn"
        Me.tbZoomIn.ToolTipText = "Zoom Image In"
        '
        'cmZoom
        '
        Me.cmZoom.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ZoomInMenuItem, Me.ZoomOutMenuItem, Me.MenuItem41, Me.ZoomSelectMenuItem, Me.MenuItem42, Me.ZoomResetMenuItem, Me.MenuItem47, Me.ZoomAutoMenuItem})
        '
        'ZoomInMenuItem
        '
        Me.ZoomInMenuItem.Index = 0
        Me.ZoomInMenuItem.Text = "Zoom &In"
        '
        'ZoomOutMenuItem
        '
        Me.ZoomOutMenuItem.Index = 1
        Me.ZoomOutMenuItem.Text = "Zoom &Out"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 2
        Me.MenuItem41.Text = "-"
        '
        'ZoomSelectMenuItem
        '
        Me.ZoomSelectMenuItem.Index = 3
        Me.ZoomSelectMenuItem.Text = "Zoom Se&lect"
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 4
        Me.MenuItem42.Text = "-"
        '
        'ZoomResetMenuItem
        '
        Me.ZoomResetMenuItem.Index = 5
        Me.ZoomResetMenuItem.Text = "Zoom R&eset"
        '
        'MenuItem47
        '
        Me.MenuItem47.Index = 6
        Me.MenuItem47.Text = "-"
        '
        'ZoomAutoMenuItem
        '
        Me.ZoomAutoMenuItem.Index = 7
        Me.ZoomAutoMenuItem.Text = "Zoom Auto"
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 14
        Me.tbRefresh.Name = "tbRefresh"
        Me.tbRefresh.Tag = "RefreshBuffer"
        Me.tbRefresh.ToolTipText = "Refresh vision window graphics"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbLayouts
        '
        Me.tbLayouts.DropDownMenu = Me.cmLayouts
        Me.tbLayouts.ImageIndex = 9
        Me.tbLayouts.Name = "tbLayouts"
        Me.tbLayouts.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbLayouts.Tag = "ViewLayouts"
        Me.tbLayouts.ToolTipText = "Change Layout"
        '
        'cmLayouts
        '
        Me.cmLayouts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.layoutEditMenuItem, Me.LayoutRunMenuItem, Me.LayoutCalMenuItem})
        '
        'layoutEditMenuItem
        '
        Me.layoutEditMenuItem.Index = 0
        Me.layoutEditMenuItem.Text = "Edit Layout"
        '
        'LayoutRunMenuItem
        '
        Me.LayoutRunMenuItem.Index = 1
        Me.LayoutRunMenuItem.Text = "Run Layout"
        '
        'LayoutCalMenuItem
        '
        Me.LayoutCalMenuItem.Index = 2
        Me.LayoutCalMenuItem.Text = "Cal Layout"
        '
        'tbLock
        '
        Me.tbLock.ImageIndex = 10
        Me.tbLock.Name = "tbLock"
        Me.tbLock.Tag = "FileLock"
        Me.tbLock.ToolTipText = "Lock or Unlock application"
        '
        'ilControls
        '
        Me.ilControls.ImageStream = CType(resources.GetObject("ilControls.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilControls.TransparentColor = System.Drawing.Color.Transparent
        Me.ilControls.Images.SetKeyName(0, "")
        Me.ilControls.Images.SetKeyName(1, "")
        Me.ilControls.Images.SetKeyName(2, "")
        Me.ilControls.Images.SetKeyName(3, "")
        Me.ilControls.Images.SetKeyName(4, "")
        Me.ilControls.Images.SetKeyName(5, "")
        Me.ilControls.Images.SetKeyName(6, "")
        Me.ilControls.Images.SetKeyName(7, "")
        Me.ilControls.Images.SetKeyName(8, "")
        Me.ilControls.Images.SetKeyName(9, "")
        Me.ilControls.Images.SetKeyName(10, "")
        Me.ilControls.Images.SetKeyName(11, "")
        Me.ilControls.Images.SetKeyName(12, "")
        Me.ilControls.Images.SetKeyName(13, "")
        Me.ilControls.Images.SetKeyName(14, "")
        '
        'cmGainOffset
        '
        Me.cmGainOffset.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CameraGainOffsetMenuItem, Me.RefreshBufferMenuItem})
        '
        'CameraGainOffsetMenuItem
        '
        Me.CameraGainOffsetMenuItem.Index = 0
        Me.CameraGainOffsetMenuItem.Text = "Camera Gain and Offset"
        Me.CameraGainOffsetMenuItem.Visible = False
        '
        'RefreshBufferMenuItem
        '
        Me.RefreshBufferMenuItem.Index = 1
        Me.RefreshBufferMenuItem.Text = "Refresh Camera Buffer"
        '
        'ilMain
        '
        Me.ilMain.ImageStream = CType(resources.GetObject("ilMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilMain.TransparentColor = System.Drawing.Color.Transparent
        Me.ilMain.Images.SetKeyName(0, "")
        Me.ilMain.Images.SetKeyName(1, "")
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileMenuItem, Me.EditMenuItem, Me.ViewMenuItem, Me.ToolMenuItem, Me.AdvancedMenuItem, Me.MenuItem3, Me.helpMenuItem})
        '
        'FileMenuItem
        '
        Me.FileMenuItem.Index = 0
        Me.FileMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ViewQuickStartMenuItem, Me.FileNewProjectMenuItem, Me.FileLoadVisionToolsMenuItem, Me.MenuItem5, Me.FileImportVisionProjectMenuItem, Me.FileExportVisionProjectMenuItem, Me.MenuItem46, Me.FileSaveVisionToolsMenuItem, Me.FileSaveAsMenuItem, Me.FileCloseProjectMenuItem, Me.FileLayoutDivMenuItem, Me.FilePreferencesMenuItem, Me.MenuItem23, Me.FileAquireMenuItem, Me.FileInitCameraConnect, Me.MenuItem2, Me.FileImageMenuItem, Me.MenuItem4, Me.FileLockMenuItem, Me.MenuItem45, Me.MenuItem51, Me.MenuItem53, Me.FileExitMenuItem})
        Me.FileMenuItem.Text = "&File"
        '
        'ViewQuickStartMenuItem
        '
        Me.ViewQuickStartMenuItem.Index = 0
        Me.ViewQuickStartMenuItem.Text = "Quick Start"
        '
        'FileNewProjectMenuItem
        '
        Me.FileNewProjectMenuItem.Index = 1
        Me.FileNewProjectMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.OpenTemplateMenuItem, Me.RunAppWizardMenuItem, Me.MenuItem29, Me.FileBlankProjectMenuItem})
        Me.FileNewProjectMenuItem.Text = "N&ew Vision Project"
        '
        'OpenTemplateMenuItem
        '
        Me.OpenTemplateMenuItem.Index = 0
        Me.OpenTemplateMenuItem.Text = "Build application using wizard"
        '
        'RunAppWizardMenuItem
        '
        Me.RunAppWizardMenuItem.Index = 1
        Me.RunAppWizardMenuItem.Text = "Edit tool in last application wizard"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 2
        Me.MenuItem29.Text = "-"
        '
        'FileBlankProjectMenuItem
        '
        Me.FileBlankProjectMenuItem.Index = 3
        Me.FileBlankProjectMenuItem.Text = "Blank Vision Project"
        '
        'FileLoadVisionToolsMenuItem
        '
        Me.FileLoadVisionToolsMenuItem.Index = 2
        Me.FileLoadVisionToolsMenuItem.Text = "O&pen Vision Project"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'FileImportVisionProjectMenuItem
        '
        Me.FileImportVisionProjectMenuItem.Index = 4
        Me.FileImportVisionProjectMenuItem.Text = "Import Vision Project"
        '
        'FileExportVisionProjectMenuItem
        '
        Me.FileExportVisionProjectMenuItem.Index = 5
        Me.FileExportVisionProjectMenuItem.Text = "Export Vision Project"
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 6
        Me.MenuItem46.Text = "-"
        '
        'FileSaveVisionToolsMenuItem
        '
        Me.FileSaveVisionToolsMenuItem.Index = 7
        Me.FileSaveVisionToolsMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.FileSaveVisionToolsMenuItem.Text = "&Save Vision Project"
        '
        'FileSaveAsMenuItem
        '
        Me.FileSaveAsMenuItem.Index = 8
        Me.FileSaveAsMenuItem.Text = "Sa&ve Vision Project As ..."
        '
        'FileCloseProjectMenuItem
        '
        Me.FileCloseProjectMenuItem.Index = 9
        Me.FileCloseProjectMenuItem.Text = "&Close Project"
        '
        'FileLayoutDivMenuItem
        '
        Me.FileLayoutDivMenuItem.Index = 10
        Me.FileLayoutDivMenuItem.Text = "-"
        '
        'FilePreferencesMenuItem
        '
        Me.FilePreferencesMenuItem.Index = 11
        Me.FilePreferencesMenuItem.Text = "Preferences"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 12
        Me.MenuItem23.Text = "-"
        '
        'FileAquireMenuItem
        '
        Me.FileAquireMenuItem.Index = 13
        Me.FileAquireMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.FileAquireMenuItem.Text = "&Acquire New Image"
        '
        'FileInitCameraConnect
        '
        Me.FileInitCameraConnect.Index = 14
        Me.FileInitCameraConnect.Text = "&Reinitialize Camera Connections"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 15
        Me.MenuItem2.Text = "-"
        '
        'FileImageMenuItem
        '
        Me.FileImageMenuItem.Index = 16
        Me.FileImageMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ImageLoadMenuItem, Me.ImageStoreMenuItem})
        Me.FileImageMenuItem.Text = "Image Load/Save"
        '
        'ImageLoadMenuItem
        '
        Me.ImageLoadMenuItem.Index = 0
        Me.ImageLoadMenuItem.Text = "L&oad from Disk"
        '
        'ImageStoreMenuItem
        '
        Me.ImageStoreMenuItem.Index = 1
        Me.ImageStoreMenuItem.Text = "&Save to Disk"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 17
        Me.MenuItem4.Text = "-"
        '
        'FileLockMenuItem
        '
        Me.FileLockMenuItem.Index = 18
        Me.FileLockMenuItem.Text = "Lock/Unlock Application"
        '
        'MenuItem45
        '
        Me.MenuItem45.Index = 19
        Me.MenuItem45.Text = "-"
        '
        'MenuItem51
        '
        Me.MenuItem51.Index = 20
        Me.MenuItem51.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileProtectMenuItem, Me.FileUnprotectMenuItem})
        Me.MenuItem51.Text = "Protect/Unprotect"
        '
        'FileProtectMenuItem
        '
        Me.FileProtectMenuItem.Index = 0
        Me.FileProtectMenuItem.Text = "Protect Project File"
        '
        'FileUnprotectMenuItem
        '
        Me.FileUnprotectMenuItem.Index = 1
        Me.FileUnprotectMenuItem.Text = "Unprotect Project File"
        '
        'MenuItem53
        '
        Me.MenuItem53.Index = 21
        Me.MenuItem53.Text = "-"
        '
        'FileExitMenuItem
        '
        Me.FileExitMenuItem.Index = 22
        Me.FileExitMenuItem.Text = "E&xit"
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Index = 1
        Me.EditMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9})
        Me.EditMenuItem.Text = "&Edit"
        Me.EditMenuItem.Visible = False
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "-"
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Index = 2
        Me.ViewMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileLayoutsMenuItem, Me.MenuItem36, Me.EditSelectCameraMenuItem, Me.MenuItem27, Me.ViewDebugMenuItem, Me.MenuItem10, Me.ViewProcessManagerMenuItem, Me.MenuItem7, Me.ViewToolDefMenuItem, Me.ViewUserToolsMenuItem, Me.MenuItem8, Me.ViewPropertyDisplayMenuItem, Me.MenuItem1, Me.ViewResultDisplayMenuItem, Me.MenuItem37, Me.MenuItem40, Me.MenuItem49, Me.viewProjectVersionMenuItem, Me.MenuItem44, Me.ViewRefreshMenuItem})
        Me.ViewMenuItem.Text = "&View"
        '
        'FileLayoutsMenuItem
        '
        Me.FileLayoutsMenuItem.Index = 0
        Me.FileLayoutsMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ViewLoadDefaultMenuItem, Me.MenuItem38, Me.FileLoadLayoutMenuItem, Me.FileSaveLayoutMenuItem, Me.MenuItem43, Me.ViewLoadRuntimeMenuItem, Me.ViewLoadEditMenuItem, Me.ViewLoadCalMenuItem})
        Me.FileLayoutsMenuItem.Text = "Layouts"
        '
        'ViewLoadDefaultMenuItem
        '
        Me.ViewLoadDefaultMenuItem.Index = 0
        Me.ViewLoadDefaultMenuItem.Text = "Load Default"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 1
        Me.MenuItem38.Text = "-"
        '
        'FileLoadLayoutMenuItem
        '
        Me.FileLoadLayoutMenuItem.Index = 2
        Me.FileLoadLayoutMenuItem.Text = "Load Layout"
        '
        'FileSaveLayoutMenuItem
        '
        Me.FileSaveLayoutMenuItem.Index = 3
        Me.FileSaveLayoutMenuItem.Text = "Save Layout"
        '
        'MenuItem43
        '
        Me.MenuItem43.Index = 4
        Me.MenuItem43.Text = "-"
        '
        'ViewLoadRuntimeMenuItem
        '
        Me.ViewLoadRuntimeMenuItem.Index = 5
        Me.ViewLoadRuntimeMenuItem.Text = "Load Runtime Layout"
        '
        'ViewLoadEditMenuItem
        '
        Me.ViewLoadEditMenuItem.Index = 6
        Me.ViewLoadEditMenuItem.Text = "Load Edit Layout"
        '
        'ViewLoadCalMenuItem
        '
        Me.ViewLoadCalMenuItem.Index = 7
        Me.ViewLoadCalMenuItem.Text = "Load Calibration Layout"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 1
        Me.MenuItem36.Text = "-"
        '
        'EditSelectCameraMenuItem
        '
        Me.EditSelectCameraMenuItem.Index = 2
        Me.EditSelectCameraMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SelectCamera1MenuItem, Me.SelectCamera2MenuItem, Me.SelectCamera3MenuItem, Me.SelectCamera4MenuItem, Me.SelectCamera5MenuItem, Me.SelectCamera6MenuItem})
        Me.EditSelectCameraMenuItem.Text = "Select Camera"
        '
        'SelectCamera1MenuItem
        '
        Me.SelectCamera1MenuItem.Index = 0
        Me.SelectCamera1MenuItem.Text = "Camera &1"
        '
        'SelectCamera2MenuItem
        '
        Me.SelectCamera2MenuItem.Index = 1
        Me.SelectCamera2MenuItem.Text = "Camera &2"
        '
        'SelectCamera3MenuItem
        '
        Me.SelectCamera3MenuItem.Index = 2
        Me.SelectCamera3MenuItem.Text = "Camera &3"
        '
        'SelectCamera4MenuItem
        '
        Me.SelectCamera4MenuItem.Index = 3
        Me.SelectCamera4MenuItem.Text = "Camera &4"
        '
        'SelectCamera5MenuItem
        '
        Me.SelectCamera5MenuItem.Index = 4
        Me.SelectCamera5MenuItem.Text = "Camera &5"
        '
        'SelectCamera6MenuItem
        '
        Me.SelectCamera6MenuItem.Index = 5
        Me.SelectCamera6MenuItem.Text = "Camera &6"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 3
        Me.MenuItem27.Text = "-"
        '
        'ViewDebugMenuItem
        '
        Me.ViewDebugMenuItem.Index = 4
        Me.ViewDebugMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DebugShowLogMenuItem, Me.DebugShowRemoteComandMenuItem})
        Me.ViewDebugMenuItem.Text = "Debug"
        '
        'DebugShowLogMenuItem
        '
        Me.DebugShowLogMenuItem.Index = 0
        Me.DebugShowLogMenuItem.Text = "Show Message Log (GPL Server)"
        '
        'DebugShowRemoteComandMenuItem
        '
        Me.DebugShowRemoteComandMenuItem.Index = 1
        Me.DebugShowRemoteComandMenuItem.Text = "Show Message Log (Remote Server)"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 5
        Me.MenuItem10.Text = "-"
        '
        'ViewProcessManagerMenuItem
        '
        Me.ViewProcessManagerMenuItem.Index = 6
        Me.ViewProcessManagerMenuItem.Text = "Process Manager"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 7
        Me.MenuItem7.Text = "-"
        '
        'ViewToolDefMenuItem
        '
        Me.ViewToolDefMenuItem.Index = 8
        Me.ViewToolDefMenuItem.Text = "Vision Tool Definition"
        '
        'ViewUserToolsMenuItem
        '
        Me.ViewUserToolsMenuItem.Index = 9
        Me.ViewUserToolsMenuItem.Text = "Vision Toolbox"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 10
        Me.MenuItem8.Text = "-"
        '
        'ViewPropertyDisplayMenuItem
        '
        Me.ViewPropertyDisplayMenuItem.Index = 11
        Me.ViewPropertyDisplayMenuItem.Text = "Property Display"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 12
        Me.MenuItem1.Text = "-"
        '
        'ViewResultDisplayMenuItem
        '
        Me.ViewResultDisplayMenuItem.Index = 13
        Me.ViewResultDisplayMenuItem.Text = "Results Display"
        '
        'MenuItem37
        '
        Me.MenuItem37.Index = 14
        Me.MenuItem37.Text = "-"
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 15
        Me.MenuItem40.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WebI1MenuItem, Me.WebI2MenuItem, Me.WebI3MenuItem})
        Me.MenuItem40.Text = "Guidance Web Panels"
        '
        'WebI1MenuItem
        '
        Me.WebI1MenuItem.Index = 0
        Me.WebI1MenuItem.Text = "Web Panel 1"
        '
        'WebI2MenuItem
        '
        Me.WebI2MenuItem.Index = 1
        Me.WebI2MenuItem.Text = "Web Panel 2"
        '
        'WebI3MenuItem
        '
        Me.WebI3MenuItem.Index = 2
        Me.WebI3MenuItem.Text = "Web Panel 3"
        '
        'MenuItem49
        '
        Me.MenuItem49.Index = 16
        Me.MenuItem49.Text = "-"
        '
        'viewProjectVersionMenuItem
        '
        Me.viewProjectVersionMenuItem.Index = 17
        Me.viewProjectVersionMenuItem.Text = "Project Version"
        '
        'MenuItem44
        '
        Me.MenuItem44.Index = 18
        Me.MenuItem44.Text = "-"
        '
        'ViewRefreshMenuItem
        '
        Me.ViewRefreshMenuItem.Index = 19
        Me.ViewRefreshMenuItem.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.ViewRefreshMenuItem.Text = "Refresh"
        '
        'ToolMenuItem
        '
        Me.ToolMenuItem.Index = 3
        Me.ToolMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem33, Me.FileCalibrationConfigMenuItem, Me.MenuItem34, Me.DebugShowCameraMenuItem, Me.ViewCameraGainOffsetMenuItem, Me.MenuItem48, Me.DebugShowVisionToolLinkMenuItem})
        Me.ToolMenuItem.Text = "Tool"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CalWizardMenuItem, Me.CameraOnlyMenuItem, Me.RobotAreaMountedMenuItem, Me.RobotArmMountedMenuItem, Me.CameraUpstreamMenuItem, Me.UpwardCameraMenuItem, Me.ManualCameraMenuItem})
        Me.MenuItem6.Text = "&Calibrate Vision"
        '
        'CalWizardMenuItem
        '
        Me.CalWizardMenuItem.Index = 0
        Me.CalWizardMenuItem.Text = "Camera Calibration Wizard"
        Me.CalWizardMenuItem.Visible = False
        '
        'CameraOnlyMenuItem
        '
        Me.CameraOnlyMenuItem.Index = 1
        Me.CameraOnlyMenuItem.Text = "Camera Only"
        '
        'RobotAreaMountedMenuItem
        '
        Me.RobotAreaMountedMenuItem.Index = 2
        Me.RobotAreaMountedMenuItem.Text = "Robot Area Mounted (above robot)"
        '
        'RobotArmMountedMenuItem
        '
        Me.RobotArmMountedMenuItem.Index = 3
        Me.RobotArmMountedMenuItem.Text = "Robot Arm Mounted (Cartesian)"
        '
        'CameraUpstreamMenuItem
        '
        Me.CameraUpstreamMenuItem.Index = 4
        Me.CameraUpstreamMenuItem.Text = "Camera upstream on belt (conveyor tracking)"
        '
        'UpwardCameraMenuItem
        '
        Me.UpwardCameraMenuItem.Index = 5
        Me.UpwardCameraMenuItem.Text = "Upward Camera (looking at tool)"
        '
        'ManualCameraMenuItem
        '
        Me.ManualCameraMenuItem.Index = 6
        Me.ManualCameraMenuItem.Text = "Manual Camera (enter pixel scale)"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 1
        Me.MenuItem33.Text = "-"
        '
        'FileCalibrationConfigMenuItem
        '
        Me.FileCalibrationConfigMenuItem.Index = 2
        Me.FileCalibrationConfigMenuItem.Text = "Camera Calibration Configuration"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 3
        Me.MenuItem34.Text = "-"
        '
        'DebugShowCameraMenuItem
        '
        Me.DebugShowCameraMenuItem.Index = 4
        Me.DebugShowCameraMenuItem.Text = "Show Camera Information"
        '
        'ViewCameraGainOffsetMenuItem
        '
        Me.ViewCameraGainOffsetMenuItem.Index = 5
        Me.ViewCameraGainOffsetMenuItem.Text = "Camera Video Properties"
        '
        'MenuItem48
        '
        Me.MenuItem48.Index = 6
        Me.MenuItem48.Text = "-"
        '
        'DebugShowVisionToolLinkMenuItem
        '
        Me.DebugShowVisionToolLinkMenuItem.Index = 7
        Me.DebugShowVisionToolLinkMenuItem.Text = "Show Vision Tool Cross Reference Information"
        '
        'AdvancedMenuItem
        '
        Me.AdvancedMenuItem.Index = 4
        Me.AdvancedMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SaveTemplateMenuItem, Me.MenuItem24, Me.AdvUnprotectMenuItem, Me.AdvReprotectMenuItem})
        Me.AdvancedMenuItem.Text = "Ad&vanced"
        Me.AdvancedMenuItem.Visible = False
        '
        'SaveTemplateMenuItem
        '
        Me.SaveTemplateMenuItem.Index = 0
        Me.SaveTemplateMenuItem.Text = "Save Application Template from Project"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 1
        Me.MenuItem24.Text = "-"
        '
        'AdvUnprotectMenuItem
        '
        Me.AdvUnprotectMenuItem.Index = 2
        Me.AdvUnprotectMenuItem.Text = "Unprotect project"
        '
        'AdvReprotectMenuItem
        '
        Me.AdvReprotectMenuItem.Index = 3
        Me.AdvReprotectMenuItem.Text = "Reprotect project"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WindowWebMainLoginMenuItem, Me.MenuItem39, Me.WindowWebOperatorMenuItem, Me.WindowWebPendantMenuItem})
        Me.MenuItem3.Text = "Web Interface"
        Me.MenuItem3.Visible = False
        '
        'WindowWebMainLoginMenuItem
        '
        Me.WindowWebMainLoginMenuItem.Index = 0
        Me.WindowWebMainLoginMenuItem.Text = "Main Login"
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 1
        Me.MenuItem39.Text = "-"
        '
        'WindowWebOperatorMenuItem
        '
        Me.WindowWebOperatorMenuItem.Index = 2
        Me.WindowWebOperatorMenuItem.Text = "Operator"
        '
        'WindowWebPendantMenuItem
        '
        Me.WindowWebPendantMenuItem.Index = 3
        Me.WindowWebPendantMenuItem.Text = "Virtual Pendant"
        '
        'helpMenuItem
        '
        Me.helpMenuItem.Index = 6
        Me.helpMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpContentsMenuItem, Me.HelpGUIMenuItem, Me.HelpVisionToolsMenuItem, Me.HelpGPLMenuItem, Me.MenuItem32, Me.helpProductActivationMenuItem, Me.MenuItem13, Me.helpCameraDriverMenuItem, Me.MenuItem35, Me.HelpAboutMenuItem})
        Me.helpMenuItem.Text = "H&elp"
        '
        'HelpContentsMenuItem
        '
        Me.HelpContentsMenuItem.Index = 0
        Me.HelpContentsMenuItem.Text = "Contents"
        '
        'HelpGUIMenuItem
        '
        Me.HelpGUIMenuItem.Index = 1
        Me.HelpGUIMenuItem.Text = "ObmeRel GUI"
        '
        'HelpVisionToolsMenuItem
        '
        Me.HelpVisionToolsMenuItem.Index = 2
        Me.HelpVisionToolsMenuItem.Text = "Vision Tools Overview"
        '
        'HelpGPLMenuItem
        '
        Me.HelpGPLMenuItem.Index = 3
        Me.HelpGPLMenuItem.Text = "GPL Programming"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 4
        Me.MenuItem32.Text = "-"
        '
        'helpProductActivationMenuItem
        '
        Me.helpProductActivationMenuItem.Index = 5
        Me.helpProductActivationMenuItem.Text = "Product Activation"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 6
        Me.MenuItem13.Text = "-"
        '
        'helpCameraDriverMenuItem
        '
        Me.helpCameraDriverMenuItem.Index = 7
        Me.helpCameraDriverMenuItem.Text = "Camera Driver Info"
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 8
        Me.MenuItem35.Text = "-"
        '
        'HelpAboutMenuItem
        '
        Me.HelpAboutMenuItem.Index = 9
        Me.HelpAboutMenuItem.Text = "&About ObmeRel"
        '
        'DWM
        '
        Me.DWM.ContextMenu = Me.cmMain
        Me.DWM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DWM.ImageList = Me.ilControls
        Me.DWM.Location = New System.Drawing.Point(0, 28)
        Me.DWM.Name = "DWM"
        Me.DWM.Size = New System.Drawing.Size(1016, 695)
        Me.DWM.TabIndex = 1
        Me.DWM.Text = "DwManager1"
        '
        'cmMain
        '
        Me.cmMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LiveVideoMenuItem, Me.AquireImageMenuItem, Me.AddToolMenuItem, Me.MenuItem31, Me.cmSnapMaxMenuItem, Me.MenuItem25, Me.FinderSelectModeMenuItem, Me.TrainToolMenuItem, Me.MenuItem28, Me.cmHelpOnMenuItem})
        '
        'LiveVideoMenuItem
        '
        Me.LiveVideoMenuItem.Index = 0
        Me.LiveVideoMenuItem.Text = "Live Video"
        '
        'AquireImageMenuItem
        '
        Me.AquireImageMenuItem.Index = 1
        Me.AquireImageMenuItem.Text = "Acquire Image"
        '
        'AddToolMenuItem
        '
        Me.AddToolMenuItem.Index = 2
        Me.AddToolMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.subAquireMenuItem, Me.MenuItem18, Me.subLocatorMenuItem, Me.subLocatorTemplateMenuItem, Me.MenuItem19, Me.MenuItem20, Me.MenuItem21, Me.MenuItem22, Me.subEdgeFitterMenuItem, Me.MenuItem12, Me.subEdgeFinderMenuItem, Me.MenuItem15, Me.MenuItem16, Me.MenuItem17, Me.MenuItem11, Me.subClineFromTwoPointsMenuItem, Me.subPointFromTwoLinesMenuItem, Me.subPointOnLineMenuItem, Me.MenuItem14, Me.subToolFilterMenuItem})
        Me.AddToolMenuItem.Text = "Add Vision Tool"
        '
        'subAquireMenuItem
        '
        Me.subAquireMenuItem.Index = 0
        Me.subAquireMenuItem.Text = "Acquisition"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 1
        Me.MenuItem18.Text = "-"
        '
        'subLocatorMenuItem
        '
        Me.subLocatorMenuItem.Index = 2
        Me.subLocatorMenuItem.Text = "Finder"
        '
        'subLocatorTemplateMenuItem
        '
        Me.subLocatorTemplateMenuItem.Index = 3
        Me.subLocatorTemplateMenuItem.Text = "Finder Template"
        Me.subLocatorTemplateMenuItem.Visible = False
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 4
        Me.MenuItem19.Text = "-"
        '
        'MenuItem20
        '
        Me.MenuItem20.Enabled = False
        Me.MenuItem20.Index = 5
        Me.MenuItem20.Text = "Correlation"
        Me.MenuItem20.Visible = False
        '
        'MenuItem21
        '
        Me.MenuItem21.Enabled = False
        Me.MenuItem21.Index = 6
        Me.MenuItem21.Text = "Correlation Template"
        Me.MenuItem21.Visible = False
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 7
        Me.MenuItem22.Text = "-"
        Me.MenuItem22.Visible = False
        '
        'subEdgeFitterMenuItem
        '
        Me.subEdgeFitterMenuItem.Index = 8
        Me.subEdgeFitterMenuItem.Text = "Line Fitter"
        '
        'MenuItem12
        '
        Me.MenuItem12.Enabled = False
        Me.MenuItem12.Index = 9
        Me.MenuItem12.Text = "Connectivity (Blob)"
        Me.MenuItem12.Visible = False
        '
        'subEdgeFinderMenuItem
        '
        Me.subEdgeFinderMenuItem.Index = 10
        Me.subEdgeFinderMenuItem.Text = "Edge Locator"
        '
        'MenuItem15
        '
        Me.MenuItem15.Enabled = False
        Me.MenuItem15.Index = 11
        Me.MenuItem15.Text = "Arc Fitter"
        '
        'MenuItem16
        '
        Me.MenuItem16.Enabled = False
        Me.MenuItem16.Index = 12
        Me.MenuItem16.Text = "Pixel Window"
        '
        'MenuItem17
        '
        Me.MenuItem17.Enabled = False
        Me.MenuItem17.Index = 13
        Me.MenuItem17.Text = "Image Processing"
        Me.MenuItem17.Visible = False
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 14
        Me.MenuItem11.Text = "-"
        '
        'subClineFromTwoPointsMenuItem
        '
        Me.subClineFromTwoPointsMenuItem.Index = 15
        Me.subClineFromTwoPointsMenuItem.Text = "Point-Point Line"
        '
        'subPointFromTwoLinesMenuItem
        '
        Me.subPointFromTwoLinesMenuItem.Index = 16
        Me.subPointFromTwoLinesMenuItem.Text = "Line-Line Frame"
        '
        'subPointOnLineMenuItem
        '
        Me.subPointOnLineMenuItem.Index = 17
        Me.subPointOnLineMenuItem.Text = "Line-Point Frame"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 18
        Me.MenuItem14.Text = "-"
        '
        'subToolFilterMenuItem
        '
        Me.subToolFilterMenuItem.Index = 19
        Me.subToolFilterMenuItem.Text = "Tool Filter"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 3
        Me.MenuItem31.Text = "-"
        '
        'cmSnapMaxMenuItem
        '
        Me.cmSnapMaxMenuItem.Index = 4
        Me.cmSnapMaxMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmSnapFullMenuItem, Me.cmSnapHalfMenuItem})
        Me.cmSnapMaxMenuItem.Text = "Snap Tool"
        '
        'cmSnapFullMenuItem
        '
        Me.cmSnapFullMenuItem.Index = 0
        Me.cmSnapFullMenuItem.Text = "Full AOI"
        '
        'cmSnapHalfMenuItem
        '
        Me.cmSnapHalfMenuItem.Index = 1
        Me.cmSnapHalfMenuItem.Text = "Half AOI"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 5
        Me.MenuItem25.Text = "-"
        '
        'FinderSelectModeMenuItem
        '
        Me.FinderSelectModeMenuItem.Index = 6
        Me.FinderSelectModeMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FinderTrainingModeMenuItem, Me.FinderFindModeMenuItem, Me.MenuItem26, Me.FinderWizardMenuItem, Me.MenuItem30, Me.FinderShowTemplate, Me.FinderEditTemplate})
        Me.FinderSelectModeMenuItem.Text = "Finder"
        '
        'FinderTrainingModeMenuItem
        '
        Me.FinderTrainingModeMenuItem.Index = 0
        Me.FinderTrainingModeMenuItem.Text = "Train Mode"
        '
        'FinderFindModeMenuItem
        '
        Me.FinderFindModeMenuItem.Index = 1
        Me.FinderFindModeMenuItem.Text = "Find Mode"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 2
        Me.MenuItem26.Text = "-"
        '
        'FinderWizardMenuItem
        '
        Me.FinderWizardMenuItem.Index = 3
        Me.FinderWizardMenuItem.Text = "Train Wizard"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 4
        Me.MenuItem30.Text = "-"
        '
        'FinderShowTemplate
        '
        Me.FinderShowTemplate.Index = 5
        Me.FinderShowTemplate.Text = "Show Template"
        '
        'FinderEditTemplate
        '
        Me.FinderEditTemplate.Index = 6
        Me.FinderEditTemplate.Text = "Edit Template"
        '
        'TrainToolMenuItem
        '
        Me.TrainToolMenuItem.Index = 7
        Me.TrainToolMenuItem.Text = "Train Finder"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 8
        Me.MenuItem28.Text = "-"
        '
        'cmHelpOnMenuItem
        '
        Me.cmHelpOnMenuItem.Index = 9
        Me.cmHelpOnMenuItem.Text = "Help On ?"
        '
        'StatusBarMain
        '
        Me.StatusBarMain.Location = New System.Drawing.Point(0, 723)
        Me.StatusBarMain.Name = "StatusBarMain"
        Me.StatusBarMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbHeartbeat, Me.sbCounter, Me.sbLive, Me.sbCamCal, Me.sbCamType, Me.sbProcessTime, Me.sbStatus, Me.sbGrayValue, Me.sbModified})
        Me.StatusBarMain.ShowPanels = True
        Me.StatusBarMain.Size = New System.Drawing.Size(1016, 22)
        Me.StatusBarMain.TabIndex = 2
        Me.StatusBarMain.Text = "StatusBar1"
        '
        'sbHeartbeat
        '
        Me.sbHeartbeat.Name = "sbHeartbeat"
        Me.sbHeartbeat.ToolTipText = "Communication Indicator"
        Me.sbHeartbeat.Width = 30
        '
        'sbCounter
        '
        Me.sbCounter.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbCounter.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbCounter.Name = "sbCounter"
        Me.sbCounter.ToolTipText = "Communication Counter"
        Me.sbCounter.Width = 10
        '
        'sbLive
        '
        Me.sbLive.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbLive.Icon = CType(resources.GetObject("sbLive.Icon"), System.Drawing.Icon)
        Me.sbLive.Name = "sbLive"
        Me.sbLive.Width = 169
        '
        'sbCamCal
        '
        Me.sbCamCal.Name = "sbCamCal"
        Me.sbCamCal.Text = "Cam Cal:"
        Me.sbCamCal.Width = 250
        '
        'sbCamType
        '
        Me.sbCamType.Name = "sbCamType"
        Me.sbCamType.Text = "Cam Type:"
        Me.sbCamType.ToolTipText = "Camera Calibration Type"
        Me.sbCamType.Width = 150
        '
        'sbProcessTime
        '
        Me.sbProcessTime.Name = "sbProcessTime"
        Me.sbProcessTime.Text = "Process Time:"
        Me.sbProcessTime.ToolTipText = "Execution Time of last Process"
        Me.sbProcessTime.Width = 150
        '
        'sbStatus
        '
        Me.sbStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.ToolTipText = "Current Status"
        Me.sbStatus.Width = 169
        '
        'sbGrayValue
        '
        Me.sbGrayValue.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbGrayValue.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbGrayValue.Name = "sbGrayValue"
        Me.sbGrayValue.Width = 10
        '
        'sbModified
        '
        Me.sbModified.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbModified.Name = "sbModified"
        Me.sbModified.Text = "Modified:"
        Me.sbModified.Width = 60
        '
        'ilVisionTools
        '
        Me.ilVisionTools.ImageStream = CType(resources.GetObject("ilVisionTools.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilVisionTools.TransparentColor = System.Drawing.Color.Transparent
        Me.ilVisionTools.Images.SetKeyName(0, "")
        Me.ilVisionTools.Images.SetKeyName(1, "")
        Me.ilVisionTools.Images.SetKeyName(2, "")
        Me.ilVisionTools.Images.SetKeyName(3, "")
        Me.ilVisionTools.Images.SetKeyName(4, "")
        Me.ilVisionTools.Images.SetKeyName(5, "")
        Me.ilVisionTools.Images.SetKeyName(6, "")
        Me.ilVisionTools.Images.SetKeyName(7, "")
        Me.ilVisionTools.Images.SetKeyName(8, "")
        Me.ilVisionTools.Images.SetKeyName(9, "")
        Me.ilVisionTools.Images.SetKeyName(10, "")
        Me.ilVisionTools.Images.SetKeyName(11, "")
        Me.ilVisionTools.Images.SetKeyName(12, "")
        Me.ilVisionTools.Images.SetKeyName(13, "")
        Me.ilVisionTools.Images.SetKeyName(14, "")
        Me.ilVisionTools.Images.SetKeyName(15, "")
        Me.ilVisionTools.Images.SetKeyName(16, "")
        Me.ilVisionTools.Images.SetKeyName(17, "")
        Me.ilVisionTools.Images.SetKeyName(18, "")
        Me.ilVisionTools.Images.SetKeyName(19, "")
        Me.ilVisionTools.Images.SetKeyName(20, "")
        Me.ilVisionTools.Images.SetKeyName(21, "")
        Me.ilVisionTools.Images.SetKeyName(22, "")
        Me.ilVisionTools.Images.SetKeyName(23, "")
        Me.ilVisionTools.Images.SetKeyName(24, "")
        Me.ilVisionTools.Images.SetKeyName(25, "")
        Me.ilVisionTools.Images.SetKeyName(26, "")
        Me.ilVisionTools.Images.SetKeyName(27, "")
        Me.ilVisionTools.Images.SetKeyName(28, "")
        Me.ilVisionTools.Images.SetKeyName(29, "")
        Me.ilVisionTools.Images.SetKeyName(30, "")
        Me.ilVisionTools.Images.SetKeyName(31, "")
        Me.ilVisionTools.Images.SetKeyName(32, "")
        Me.ilVisionTools.Images.SetKeyName(33, "")
        Me.ilVisionTools.Images.SetKeyName(34, "")
        Me.ilVisionTools.Images.SetKeyName(35, "")
        Me.ilVisionTools.Images.SetKeyName(36, "")
        Me.ilVisionTools.Images.SetKeyName(37, "")
        Me.ilVisionTools.Images.SetKeyName(38, "")
        Me.ilVisionTools.Images.SetKeyName(39, "")
        Me.ilVisionTools.Images.SetKeyName(40, "")
        Me.ilVisionTools.Images.SetKeyName(41, "")
        Me.ilVisionTools.Images.SetKeyName(42, "")
        Me.ilVisionTools.Images.SetKeyName(43, "")
        Me.ilVisionTools.Images.SetKeyName(44, "")
        Me.ilVisionTools.Images.SetKeyName(45, "")
        Me.ilVisionTools.Images.SetKeyName(46, "")
        Me.ilVisionTools.Images.SetKeyName(47, "")
        Me.ilVisionTools.Images.SetKeyName(48, "")
        Me.ilVisionTools.Images.SetKeyName(49, "")
        Me.ilVisionTools.Images.SetKeyName(50, "")
        Me.ilVisionTools.Images.SetKeyName(51, "")
        Me.ilVisionTools.Images.SetKeyName(52, "")
        Me.ilVisionTools.Images.SetKeyName(53, "")
        '
        'ilGplComm
        '
        Me.ilGplComm.ImageStream = CType(resources.GetObject("ilGplComm.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilGplComm.TransparentColor = System.Drawing.Color.Transparent
        Me.ilGplComm.Images.SetKeyName(0, "")
        Me.ilGplComm.Images.SetKeyName(1, "")
        Me.ilGplComm.Images.SetKeyName(2, "")
        Me.ilGplComm.Images.SetKeyName(3, "")
        Me.ilGplComm.Images.SetKeyName(4, "")
        Me.ilGplComm.Images.SetKeyName(5, "")
        Me.ilGplComm.Images.SetKeyName(6, "")
        Me.ilGplComm.Images.SetKeyName(7, "")
        '
        'TimerHeartBeat
        '
        Me.TimerHeartBeat.Interval = 200
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'PVision
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1016, 745)
        Me.Controls.Add(Me.DWM)
        Me.Controls.Add(Me.tbMain)
        Me.Controls.Add(Me.StatusBarMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "PVision"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ObmeRel"
        CType(Me.sbHeartbeat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbCounter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbLive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbCamCal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbCamType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbProcessTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbGrayValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbModified, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
