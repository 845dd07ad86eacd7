' Menu handlers and helper types for the main vision form. A timer polls shared tool flags to
' refresh the property grid or run the current tool. Calibration menu items leave color display
' mode and then pass an AppAction to ExecuteAppAction, and window moves are copied into module
' globals. RemoteCal holds calibration settings and results, and its cam property switches the
' active camera in VsGlobal. Small argument classes and a delegate carry remote command text and
' status, and the enums name form actions, load outcomes, tool windows and image load/store
' choices.
Option Strict Off
Option Explicit On

Imports REMOTESERVER

Imports pvCOMM
Imports vb = Microsoft.VisualBasic
Imports rs = REMOTESERVER

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Remote Variables "
    ''' <summary>
    ''' Declared WithEvents so the form can handle its events; the same instance is handed to the
    ''' remote log dialog.
    ''' </summary>
    Private WithEvents pvRemote As REMOTESERVER.VisionServer
#End Region 'region remote variables

#Region " Auto Change Tool Timer "
    ''' <summary>
    ''' Polls the shared flags vsCurrentToolUpdate, vsCurrentToolRefresh and vsCurrentToolExecute;
    ''' each branch clears its flag before doing the work, so a request is served at most once even
    ''' if the work throws.
    ''' </summary>
    Private Sub TimerAutoChangeTool_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoChangeTool.Tick
        Try
            ' Update sets vsCurrentToolBusy, so a refresh or execute pending in the same tick
            ' waits for the next tick.
            If vsCurrentToolUpdate And Not vsCurrentToolBusy Then
                vsCurrentToolUpdate = False
                vsCurrentToolBusy = True
                UpdatePropertyGrid()
            End If
            If vsCurrentToolRefresh And Not vsCurrentToolBusy Then
                vsCurrentToolRefresh = False
                vsCurrentToolBusy = True
                UpdatePropertyGrid()
                ' Refresh differs from update only in also running the tool-changed handling after
                ' the grid is rebuilt.
                VsToolChangedEvent()
            End If
            If vsCurrentToolExecute And Not vsCurrentToolBusy Then
                vsCurrentToolExecute = False
                UpdatePropertyGrid()
                ' A throwaway tree node carries the tool's type in Tag and its name in Text, which
                ' is the form VsToolRunEvent takes as its first argument.
                Dim tNode As New System.Windows.Forms.TreeNode
                tNode.Tag = vsCurrentTool.Type
                tNode.Text = vsCurrentTool.Name
                VsToolRunEvent(tNode, True, False, False)
                If vsCurrentTool.Type = ObmeRelInterface.ToolType.VsFinder Then
                    Dim ft As Vs.Finder = CType(vsCurrentTool, Vs.Finder)
                    ' Only the first template is checked; if it is selected it becomes the current
                    ' tool, and the update flag makes the next tick show its properties in the
                    ' grid.
                    Dim tt As Vs.FinderTemplate = CType(ft.Templates.Item(0), Vs.FinderTemplate)
                    If tt.IsSelected Then
                        vsCurrentTool = tt
                        vsCurrentToolUpdate = True
                    End If
                End If 'if finder
                vsCurrentToolBusy = True
            End If 'if execute
        Catch ex As Exception
            ' Any exception stops the timer, so no later tool requests are served until it is
            ' enabled again; the message goes to the log file.
            TimerAutoChangeTool.Enabled = False
            vsCurrentToolBusy = False
            Logging.LogFile.WriteLine(ex.Message)
        End Try
        ' Runs after both the normal path and the Catch, so busy never stays set from one tick to
        ' the next.
        vsCurrentToolBusy = False
    End Sub 'timer tick
#End Region 'region auto change tool timer

#Region " View Refresh "
    Private Sub ViewRefreshMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewRefreshMenuItem.Click
        ExecuteAppAction(AppAction.RefreshBuffer)
    End Sub 'view refresh
#End Region 'region view refresh

#Region " pv Remote Calibration Class "
    ''' <summary>
    ''' Parameters and results of one calibration run; the field defaults read VsGlobal frame sizes
    ''' when an instance is created, so later size changes do not reach existing instances.
    ''' </summary>
    Public Class RemoteCal
#Region " Member Variables "
        Public CamIdx As Integer = 1
        ''' <summary>
        ''' With Option Strict Off the Double quotient is rounded to Integer with banker's rounding:
        ''' a width of 640 gives 320, and 641 gives 320.5, which rounds to 320.
        ''' </summary>
        Public X As Integer = VsGlobal.vsFrameWidth / 2
        Public Y As Integer = VsGlobal.vsFrameHeight / 2
        Public Width As Integer = VsGlobal.vsFrameWidth
        Public Height As Integer = VsGlobal.vsFrameHeight
        Public Thresh As Integer = 128
        Public SquareSize As Double = 20
        Public SquarePitch As Double = 30
        Public SquareIsDark As Integer = 1
        Public SquareMinArea As Integer = 50
        Public DrawGraphics As Boolean = True
        Public FileName As String
        Public ResultRMS As Double = 0
        Public ResultMaxError As Double = 0
        Public ResultNumCornersFound As Double = 0
        Public ResultNumCornersUsed As Double = 0
        Public CalType As RemoteCalType = RemoteCalType.AreaSquareCal
        Public CalErrorNum As Integer
        Public CalErrorStr As String
        Public SaveStatus As Integer
        Public XpixPerMM As Double = 1.0#
        Public YpixPerMM As Double = 1.0#
        ''' <summary>
        ''' VB array bounds are inclusive, so this is 5 by 3 and robotLocations below is 5 by 4.
        ''' </summary>
        Public visionLocations(4, 2) As Double
        Public robotLocations(4, 3) As Double
        Enum RemoteCalType
            Manual
            AreaSquareCal
        End Enum
#End Region 'region member variables

#Region " Properties "
#Region " Camera Remote Calibration "
        ''' <summary>
        ''' The getter returns the last index accepted, even after an out-of-range set has cleared
        ''' the global camera.
        ''' </summary>
        Public Property cam() As Integer
            Get
                Return CamIdx
            End Get
            Set(ByVal Value As Integer)
                ' Accepts 0 through the last index of vsCamBuffer; with two buffers, 0 and 1
                ' select a camera, while 2 or -1 take the Else branch.
                If Value >= 0 And Value <= VsGlobal.vsCamBuffer.Length - 1 Then
                    VsGlobal.SelectCamera(Value)
                    VsGlobal.vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
                    VsGlobal.vsEnv.Display(VsGlobal.vsCamBuffer(Value).oCamImage, -1, -1)
                    CamIdx = Value
                    VsGlobal.vsCamNum = Value
                Else
                    VsGlobal.vsCamI = Nothing
                    ' The guard keeps vsCurrentCalFile from being indexed with -1 when no camera
                    ' was selected; otherwise the previous camera's calibration file is marked
                    ' none.
                    If VsGlobal.vsCamNum >= 0 Then
                        VsGlobal.vsCurrentCalFile(VsGlobal.vsCamNum) = "none"
                    End If
                    VsGlobal.vsCamNum = -1
                    ModuleGlobal.vsWindow1.Text = "none"
                End If
            End Set
        End Property
#End Region 'camera

#End Region 'region properties

#Region " Subs/Functions "
        ''' <summary>
        ''' Only records the name in FileName; nothing is written to disk here.
        ''' </summary>
        Public Sub SaveCalibration(ByVal fName As String)
            FileName = fName
        End Sub
        Public Function AutoThresh() As Integer
        End Function
#End Region 'region subs/functions

    End Class 'remote calibration class
#End Region 'region remote calibration class

#Region " RS Args Class "
    Public Class rsargs
        Public instr As String
        Public outstr As String
    End Class
#End Region 'region rs args class

#Region " PVRemote Command Class "
    ''' <summary>
    ''' Argument type of Do_RemoteCommandCallBack, carrying a command name, its data fields and a
    ''' status code.
    ''' </summary>
    Public Class pvRemoteCommandArgs
        Public Command As String
        Public CmdData As String()
        Public Status As Integer
    End Class
#End Region 'region pv remote command class

    'user interface events
#Region " Camera Only "
    Private Sub CameraOnlyMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CameraOnlyMenuItem.Click
        ' Color display mode is switched off, applied and reflected in the status before the
        ' calibration action runs; the other calibration menu items below follow the same
        ' sequence.
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalCameraOnly)
    End Sub 'camera only
#End Region 'region Camera Only

#Region " Robot Area Mounted "
    Private Sub RobotAreaMountedMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RobotAreaMountedMenuItem.Click
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalRobotAreaMounted)
    End Sub 'robot area mounted
#End Region 'region robot area mounted

#Region " Robot Arm Mounted "
    Private Sub RobotArmMountedMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RobotArmMountedMenuItem.Click
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalRobotArmMounted)
    End Sub 'robot arm mounted
#End Region 'region robot arm mounted

#Region " Camera Upstream "
    Private Sub CameraUpstreamMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CameraUpstreamMenuItem.Click
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalCameraUpstream)
    End Sub 'camera upstream
#End Region 'region camera upstream

#Region " Manual Camera "
    Private Sub ManualCameraMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualCameraMenuItem.Click
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalManual)
    End Sub 'manual calibration
#End Region 'region manual camera

#Region " Upward Facing Camera "
    Private Sub UpwardCameraMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpwardCameraMenuItem.Click
        If vsIsColorDisplayMode Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.CamCalUpward)
    End Sub 'upward calibration
#End Region 'region upward camera

#Region " Debug Show Remote Command "
    Private Sub DebugShowRemoteComandMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugShowRemoteComandMenuItem.Click
        Dim f As New dlgLogRemote
        f.Owner = Me
        ' The form's remote server is passed in before the dialog is shown modally, owned by the
        ' main form.
        f.vsActivate(pvRemote)
        f.ShowDialog()
    End Sub 'debug show remote command
#End Region 'region debug show remote command

#Region " Export Vision Project "
    Private Sub FileExportVisionProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExportVisionProjectMenuItem.Click
        ExecuteAppAction(AppAction.FileExportProject)
    End Sub 'export vision project
#End Region 'region export vision project

#Region " Window Move "
    ''' <summary>
    ''' Every move copies the form's size and position into module globals, then calls
    ''' VsAutoZoomLock.
    ''' </summary>
    Private Sub PVision_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ModuleGlobal.WinCurrentWidth = Me.Width
        ModuleGlobal.WinCurrentHeight = Me.Height
        ModuleGlobal.WinCurrentX = Me.Location.X
        ModuleGlobal.WinCurrentY = Me.Location.Y
        VsAutoZoomLock()
    End Sub 'window move
#End Region 'region window move

#Region " View Project Version "
    Private Sub viewProjectVersionMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewProjectVersionMenuItem.Click
        Dim f As New dlgProjectVersion
        f.Owner = Me
        f.ShowDialog()
    End Sub 'view project version
#End Region 'region view project version

    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so inserting one shifts the values of all
    ''' later members.
    ''' </summary>
    Private Enum AppAction
        FileNewVisionWindow
        ViewProcessManager
        ViewPropertyControl
        ViewToolDefControl
        ViewToolBoxControl
        ViewResultsControl
        ViewZoomIn
        ViewZoomOut
        ViewZoomDefault
        ViewLiveVideo
        ViewLoadLayout
        ViewSaveLayout
        ViewLayouts
        FileAcquireImage
        FileLiveVideo
        FileReInitCamera
        FileAreaCalibrate
        FileRobotCalibrate
        FileCameraCalWizard
        CamCalCameraOnly
        CamCalRobotAreaMounted
        CamCalRobotArmMounted
        CamCalCameraUpstream
        CamCalManual
        CamCalUpward
        FileCalibrateLoad
        FileCalibrateStore
        FileLoadProject
        FileSaveProject
        FileSaveAsProject
        FileCloseProject
        FileNewProject
        FileExportProject
        FileImportProject
        FileLoadTemplate
        FileSaveTemplate
        FileFinderWizard
        FilePreferences
        FileLoadImage
        FileStoreImage
        FileDisplayColor
        HelpContents
        ViewWeb1
        ViewWeb2
        ViewWeb3
        FileLock
        RefreshBuffer
    End Enum

    Public Delegate Sub Do_RemoteCommandCallBack(ByVal arg1 As pvRemoteCommandArgs)

    Public Enum LoadResults
        Success
        Failed
        ProjectNotSaved
        CalFileNotFound
    End Enum

    Private Enum twType
        ProcessManager
        PropertyDisplay
        ToolDef
        ToolBox
        ResultsControl
        Web1
        Web2
        Web3
        Jog
    End Enum

    Private Enum vsImage
        Load
        Store
    End Enum
End Class
