' Declares the shared state of the main form: the menus, toolbar, status bar panels, timers and
' image lists, the docking manager with its tool windows and the controls they host, the
' calibration dialogs, and the heartbeat and web-view bookkeeping. Event handlers and setup code
' in other partial files of Form1 read and assign these fields. Every reference field here starts
' as Nothing, so it must be created and assigned before any member is read. Option Strict Off
' applies to this file only and permits late binding and implicit narrowing conversions here; each
' other partial file sets its own options.
Option Strict Off
Option Explicit On

Imports TcpGplEdit.GplEdit

Imports PVCOMM
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports System.Threading
Imports REMOTESERVER

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    '''''''added for imagecrop token expired 12/02/08
    Friend WithEvents PVision As System.Windows.Forms.Form
    ''' <summary>
    ''' Public, so any code holding this form can change the port; it reads 0 until something
    ''' assigns it.
    ''' </summary>
    Public usrPort As Integer
    ''' <summary>
    ''' Until assigned this holds Color.Empty, whose IsEmpty is True and which compares unequal to
    ''' every named color, Color.Black included.
    ''' </summary>
    Public FormColor As System.Drawing.Color
    ''' <summary>
    ''' A WithEvents field lets Handles clauses in any partial file of Form1 bind to its events.
    ''' Assigning a new object moves those handlers to it, and assigning Nothing detaches them, so a
    ''' menu item replaced at run time keeps its click handler.
    ''' </summary>
    Friend WithEvents viewProjectVersionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents AdvUnprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AdvReprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem51 As System.Windows.Forms.MenuItem
    Friend WithEvents FileProtectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileUnprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.MenuItem
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Public and not WithEvents, so outside code may replace it and no Handles clause can bind to
    ''' its events; it stays Nothing until something assigns it.
    ''' </summary>
    Public Elapsed As ElapsedTime
    ''' <summary>
    ''' Components added to this container can be released together through its Dispose, so a
    ''' component registered here needs no separate cleanup.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' A Windows Forms timer raises nothing until Enabled is True or Start is called, and it keeps
    ''' firing at its Interval until it is stopped.
    ''' </summary>
    Friend WithEvents TimerSplash As System.Windows.Forms.Timer
    ''' <summary>
    ''' ToolBarButton has no Click event of its own, so clicks on the tb buttons below all arrive
    ''' through this toolbar's ButtonClick event. The handler has to tell them apart by the button
    ''' passed in its event arguments.
    ''' </summary>
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Controls that pick pictures by ImageIndex from this list show a different image if its
    ''' entries are reordered or removed.
    ''' </summary>
    Friend WithEvents ilMain As System.Windows.Forms.ImageList
    ''' <summary>
    ''' A MenuItem can belong to only one menu at a time, so an item added to a second menu or
    ''' context menu is removed from the first.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents FileMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileExitMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The StatusBarPanel fields below are shown only while ShowPanels is True; otherwise the bar
    ''' shows its own Text and the panels are hidden.
    ''' </summary>
    Friend WithEvents StatusBarMain As System.Windows.Forms.StatusBar
    Friend WithEvents sbStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ilControls As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The DWToolWindow fields declared further down come from this same docking library, and each
    ''' one hosts one of the user controls held in the vs fields.
    ''' </summary>
    Friend WithEvents DWM As ActiproSoftware.DockableWindow.DWManager
    Friend WithEvents EditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewProcessManagerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewPropertyDisplayMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ilVisionTools As System.Windows.Forms.ImageList
    Friend WithEvents FileAquireMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbLiveVideo As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' FileName is meaningful only when ShowDialog returns DialogResult.OK; after a cancel it keeps
    ''' its previous value.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileLoadVisionToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveVisionToolsMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' With OverwritePrompt left at its default of True, the user confirms before an existing file
    ''' is chosen; the dialog only returns a path and writes nothing.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FileSaveAsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents HelpAboutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbNewProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSaveProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbOpenProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileCloseProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents sbModified As System.Windows.Forms.StatusBarPanel
    Friend WithEvents FileNewProjectMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu appears only when it is assigned to a control's ContextMenu property or shown
    ''' with its Show method at a given point.
    ''' </summary>
    Friend WithEvents cmMain As System.Windows.Forms.ContextMenu
    Friend WithEvents AquireImageMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subAquireMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subLocatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subLocatorTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents subEdgeFitterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents LiveVideoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents sbLive As System.Windows.Forms.StatusBarPanel
    Friend WithEvents FilePreferencesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewDebugMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DebugShowLogMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents sbCamCal As System.Windows.Forms.StatusBarPanel
    Friend WithEvents DebugShowCameraMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileImageMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ImageLoadMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ImageStoreMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditSelectCameraMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The SelectCamera1 through SelectCamera6 items declared in this block each need their own
    ''' Handles entry or AddHandler call, or one handler listing all six.
    ''' </summary>
    Friend WithEvents SelectCamera1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectCamera2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewUserToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents sbProcessTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ViewToolDefMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewResultDisplayMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Like cmMain, this menu's items such as ZoomIn, ZoomOut and ZoomReset fire their own Click
    ''' events; the ContextMenu itself only raises Popup before it opens.
    ''' </summary>
    Friend WithEvents cmZoom As System.Windows.Forms.ContextMenu
    Friend WithEvents ZoomInMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomOutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomResetMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subEdgeFinderMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectCamera3MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectCamera4MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents subClineFromTwoPointsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subPointFromTwoLinesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subPointOnLineMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents helpProductActivationMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents helpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectCamera5MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectCamera6MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileCalibrationConfigMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewQuickStartMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ilGplComm As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so Tick handlers may touch controls
    ''' directly, but a slow handler freezes the whole window until it returns.
    ''' </summary>
    Friend WithEvents TimerHeartBeat As System.Windows.Forms.Timer
    ''' <summary>
    ''' A ToolTip component keeps the hint text for each control through SetToolTip, so one instance
    ''' serves every control on the form.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents sbCamType As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tbAcquire As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents subToolFilterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TrainToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SaveTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RunAppWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileBlankProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderSelectModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderTrainingModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderFindModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderShowTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents AdvancedMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The context menus cmGainOffset, cmZoom and cmLayouts follow the same rule as cmMain: they
    ''' show only when attached to a control or shown explicitly.
    ''' </summary>
    Friend WithEvents cmGainOffset As System.Windows.Forms.ContextMenu
    Friend WithEvents CameraGainOffsetMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewCameraGainOffsetMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapMaxMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapFullMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmSnapHalfMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLayoutsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLoadLayoutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveLayoutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileLayoutDivMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpContentsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents cmHelpOnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpVisionToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpGPLMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpGUIMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents helpCameraDriverMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadDefaultMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebMainLoginMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebOperatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WindowWebPendantMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents WebI1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents WebI2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WebI3MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomSelectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderEditTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents sbGrayValue As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadRuntimeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadCalMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents layoutEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LayoutRunMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LayoutCalMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmLayouts As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbLayouts As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileInitCameraConnect As System.Windows.Forms.MenuItem
    Friend WithEvents CalWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbLock As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileLockMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem
    Friend WithEvents tbDisplayColor As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileImportVisionProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem47 As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomAutoMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Together with PVheartbeatTime and PVtoggle further down, this panel gives the form a place
    ''' to show how recently updates arrived.
    ''' </summary>
    Friend WithEvents sbHeartbeat As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbCounter As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' This timer is separate from TimerHeartBeat and TimerSplash, and each runs on its own
    ''' Interval; stopping one does not stop the others.
    ''' </summary>
    Friend WithEvents TimerActivate As System.Windows.Forms.Timer
    Friend WithEvents RefreshBufferMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A NotifyIcon stays in the notification area until Visible is set False or it is disposed; if
    ''' it is still shown at exit, a stale tray icon remains until the pointer passes over it.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents MenuItem48 As System.Windows.Forms.MenuItem
    Friend WithEvents DebugShowVisionToolLinkMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A Tick handler that runs longer than this timer's Interval does not cause overlapping Ticks,
    ''' because Windows Forms timer messages are handled one at a time on the UI thread.
    ''' </summary>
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

    'members added from partial class
    Dim vsProcessManager As Process               'Process manager form.

    ''' <summary>
    ''' Dim at class level means Private: every partial file of Form1 can reach these fields, but
    ''' nothing outside the form can. They are not WithEvents, so their events reach this form only
    ''' through AddHandler. Those subscriptions stay on the old object when the field is reassigned
    ''' unless RemoveHandler is called on it first.
    ''' </summary>
    Dim vsPropertyDisplay As PropertyControl      'Property control form
    ''' <summary>
    ''' Holds a control type that is not in the Windows Forms library; like the other vs fields, it
    ''' stays Nothing until a partial file creates it.
    ''' </summary>
    Dim vsToolDef As ToolDefinitionControl
    ''' <summary>
    ''' Each vs control is paired by name with a tw tool window below, such as vsToolbox with
    ''' twToolBox; a window shown before its control is created has nothing to host.
    ''' </summary>
    Dim vsToolbox As VisionToolBox                'Vision tool user control

    ''' <summary>
    ''' vsResults and twResults form one of these pairs.
    ''' </summary>
    Dim vsResults As VisionResultsControl         'Results control

    Dim vsJog As JogControl                       'JogControl user control

    ''' <summary>
    ''' A DWToolWindow held in a field keeps its object alive after it is closed, so reopening it
    ''' means either reusing this reference or assigning a new window.
    ''' </summary>
    Dim twProcessManager As ActiproSoftware.DockableWindow.DWToolWindow
    Dim twPropertyDisplay As ActiproSoftware.DockableWindow.DWToolWindow
    Dim twToolBox As ActiproSoftware.DockableWindow.DWToolWindow
    Dim twUserTools As ActiproSoftware.DockableWindow.DWToolWindow
    ''' <summary>
    ''' The web tool windows are held in the twWeb array rather than in single fields like these, so
    ''' their count can change at run time.
    ''' </summary>
    Dim twResults As ActiproSoftware.DockableWindow.DWToolWindow
    ''' <summary>
    ''' Declared with no bounds, so the array is Nothing until a ReDim or an assignment gives it
    ''' one; reading Length or any element before then throws NullReferenceException.
    ''' </summary>
    Dim twWeb() As ActiproSoftware.DockableWindow.DWToolWindow
    ''' <summary>
    ''' Hosts vsJog and follows the same pairing as the other tool windows.
    ''' </summary>
    Dim twJog As ActiproSoftware.DockableWindow.DWToolWindow

    ''' <summary>
    ''' Not declared WithEvents, so no Handles clause can bind to this label; any event on it needs
    ''' AddHandler.
    ''' </summary>
    Dim lblHeartbeat As Label
    ''' <summary>
    ''' A Double counter of seconds starts at 0, so until the first update arrives a freshly started
    ''' form shows no elapsed time rather than a large one.
    ''' </summary>
    Public PVheartbeatTime As Double    'Time (in seconds) since last update from vision filters.
    ''' <summary>
    ''' An Integer rather than a Boolean, so code can toggle it by arithmetic, for example 1 -
    ''' PVtoggle turns 0 into 1 and 1 into 0.
    ''' </summary>
    Public PVtoggle As Integer
    ''' <summary>
    ''' Closing a modeless form disposes it, so a dialog shown with Show must be recreated before it
    ''' is shown again; one shown with ShowDialog is only hidden and can be shown again.
    ''' </summary>
    Dim calAreaForm As dlgAreaCalibration
    ''' <summary>
    ''' Has the same lifetime rule as calAreaForm, and the same holds for the wizard, upward-camera
    ''' and startup dialogs below.
    ''' </summary>
    Dim calRobotForm As dlgRobotCalibration2
    Dim calWizard As dlgCamCalWizard
    Dim calUpwardCamera As dlgCamCalUpward
    Dim Startupform As dlgStartup
    ''' <summary>
    ''' Starts at 0. Integer arithmetic in Visual Basic is overflow-checked by default, so
    ''' incrementing past Integer.MaxValue (2147483647) throws OverflowException instead of wrapping
    ''' to a negative number.
    ''' </summary>
    Dim AdvCounter As Integer

#End Region

    ''' <summary>
    ''' Public, so other classes can read or replace it; it is Nothing until assigned.
    ''' </summary>
    Public rCal As RemoteCal
    ''' <summary>
    ''' Typed from the Vs namespace, which none of this file's Imports lists, so the name must
    ''' resolve from the project's own root namespace or its project-level imports.
    ''' </summary>
    Public robCal As Vs.RobotCalibration

    ''' <summary>
    ''' Starts as Nothing. Together with lastURLTime, it lets code remember which address was last
    ''' requested and when.
    ''' </summary>
    Private lastURL As String
    ''' <summary>
    ''' Its unit is not fixed by this declaration, so it has to match whatever clock value is stored
    ''' in it when lastURL is set.
    ''' </summary>
    Private lastURLTime As Double
    ''' <summary>
    ''' Holds only a True/False state, not a thread object, and reads False until something sets it.
    ''' </summary>
    Public tActive As Boolean 'Thread to run filter or template wizards

End Class
