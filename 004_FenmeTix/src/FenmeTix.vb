' Main window setup and teardown. The constructor logs the camera type, builds the designer
' controls and then an array of WebBrowser controls with their URLs, loads preferences, and can
' block for a set startup wait behind a status dialog. It then runs the vision, control, heartbeat
' and zoom setup and starts two vision servers. Any exception while the servers start ends
' construction early and sets isStartError. Dispose releases the designer components and whichever
' servers were created.
Imports Microsoft.VisualBasic.Compatibility
Imports ActiproSoftware.Shared.Imaging.Imaging
Imports ActiproSoftware.Shared.Imaging.Win32
Imports ActiproSoftware.DockableWindow
Imports Logging

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    Private WithEvents PVision As System.Windows.Forms.Form
    Private usrPort As Integer = 0

    Friend WithEvents ilMain As System.Windows.Forms.ImageList
    Friend WithEvents FileMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileExitMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents sbStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ilControls As System.Windows.Forms.ImageList
    Friend WithEvents EditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewProcessManagerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewPropertyDisplayMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ilVisionTools As System.Windows.Forms.ImageList
    Friend WithEvents FileAquireMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbLiveVideo As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileLoadVisionToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveVisionToolsMenuItem As System.Windows.Forms.MenuItem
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
    Friend WithEvents cmMain As System.Windows.Forms.ContextMenu
    Friend WithEvents AquireImageMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subAquireMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subLocatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents subLocatorTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents subEdgeFitterMenuItem As System.Windows.Forms.MenuItem

#End Region
    Friend WithEvents viewProjectVersionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents AdvUnprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AdvReprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem51 As System.Windows.Forms.MenuItem
    Friend WithEvents FileProtectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileUnprotectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' VB runs field initializers before the constructor body, so this captures BackColor before
    ''' InitializeComponent sets anything.
    ''' </summary>
    Private FormColor As Color = BackColor


    Dim Elapsed As New ElapsedTime

    Public lblHeartbeat As New Label
    ''' <summary>
    ''' Timer counts seconds since midnight, so this starting value can only be compared modulo
    ''' 86400.
    ''' </summary>
    Dim PVheartbeatTime As Double = Microsoft.VisualBasic.DateAndTime.Timer
    Dim PVtoggle As Integer = 0
    Dim AdvCounter As Integer = 0
    Dim lastURL As String = ""
    Dim lastURLTime As Double = 0
    Dim tActive As Boolean = False


    Public Sub New()
        MyBase.New()
        LogFile.WriteLine("Camera Type = " & vsCameraType.ToString)
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        InitWebInterfaceURL()

        ' ReDim takes upper bounds, so each array has vsWebMax + 1 slots (0 through vsWebMax);
        ' with vsWebMax = 3 there are four browsers.
        ReDim vsWeb(vsWebMax), vsWebURL(vsWebMax)
        ReDim twWeb(vsWebMax)
        Dim I As Integer
        For I = 0 To vsWebMax
            vsWeb(I) = New System.Windows.Forms.WebBrowser
            vsWeb(I).Name = "WebBrowser" & I
            vsWebURL(I) = ""
        Next
        ' Only slot 0 gets a starting page; every other slot keeps the empty URL set in the loop.
        vsWebURL(0) = "ROMDISK/web/Opr/master/masterfs.html"
        ' Runs before the startup-wait check and the Init calls below.
        Call LoadPreferences(FilePreferences)
        ' A positive wait closes the splash screen first, so the status dialog is not covered
        ' while the constructor blocks.
        If vsWaitStartTime > 0 Then
            Call SplashScreen.SplashScreen.CloseForm()
            Dim dStatus As New dlgStatus
            dStatus.Owner = Me
            dStatus.TopMost = True
            dStatus.Focus()
            dStatus.Show()
            dStatus.SetStatus = "Startup Wait For " & vsWaitStartTime & " seconds." & vbCrLf & " Please Stand By ..."
            dStatus.Focus()
            Application.DoEvents()
            Dim Elapsed As Double
            Dim start As Double
            start = Microsoft.VisualBasic.DateAndTime.Timer
            ' Adding 86400 before Mod handles Timer resetting at midnight: start 86399.5 and now
            ' 0.5 give (0.5 - 86399.5 + 86400) Mod 86400 = 1 second.
            Elapsed = (Microsoft.VisualBasic.DateAndTime.Timer - start + 86400) Mod 86400
            ' This is a busy wait that ends when the wait time passes or the dialog reports
            ' GplStatusDone; DoEvents keeps the UI responsive meanwhile.
            Do While Elapsed < vsWaitStartTime And Not dStatus.GplStatusDone
                Application.DoEvents()
                Elapsed = (Microsoft.VisualBasic.DateAndTime.Timer - start + 86400) Mod 86400
            Loop
            dStatus.Hide()
        End If
        ' From here the setup steps run in a fixed order, with vision set up before the controls,
        ' heartbeat and zoom.
        InitMenuItems()
        LogFile.WriteLine("Initializing Vision")
        InitVision()
        InitControls(False)
        InitHeartBeat()
        InitVsZoom()
        ' isLocked is set only after the controls exist, and UpdateStatus(False) then applies the
        ' locked state.
        If vsStartLocked Then
            isLocked = True
            UpdateStatus(False)
        End If
        ' Initialize The Default Remote Calibration 
        rCal = New RemoteCal
        ' Both servers get vsMultiInstanceIndex, their trace setting and this form before
        ' StartServer is called.
        Try
            pvComms = New PVCOMM.VisionServer(vsMultiInstanceIndex)
            pvRemote = New REMOTESERVER.VisionServer(vsMultiInstanceIndex)
            pvComms.TraceLog = vsTraceLog
            pvRemote.TraceLog = vsTraceLog
            pvComms.SetMainForm(Me)
            pvRemote.SetMainForm(Me)
            pvComms.pvComm.StartServer()
            pvRemote.pvComm.StartServer()
        Catch ex As System.Exception
            MessageBox.Show("Another application using the same port is active.  Please ensure no other server application is active and try again.", "Application Startup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isStartError = True
            Return
        End Try
        ' isFirstMaximize is set only on a minimized start.
        If WinStartMinimized Then
            Me.WindowState = FormWindowState.Minimized
            isFirstMaximize = True
            CenterForm()
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only when disposing is True; the server checks allow for a
        ' constructor that failed before both servers were assigned.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not pvComms Is Nothing Then
                ' Dispose(True) is called on each server only if it was created.
                pvComms.Dispose(True)
            End If
            If Not pvRemote Is Nothing Then
                pvRemote.Dispose(True)
            End If
        End If
        ' The base Form's Dispose always runs, whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TimerSplash As System.Windows.Forms.Timer

End Class
