' Handles the main window's menu, toolbar, context-menu, status-bar and timer events, and answers
' result requests that arrive through the two vision-server objects pvComms and pvRemote. A
' request names a tool as "Tool" or "Tool.Type". The handlers split that name, ask
' VsToolGetResults or VsToolGetNumResults for the data, hand it back through the ByRef Results
' argument, and call PVCommTransaction only when the request succeeds. Most menu handlers pass
' their work to ExecuteAppAction or VsCreateTool, and the editing handlers first check isLocked.
' Two pieces of shared state control the interface: the license activation value checked in
' SetActivationState, and VsProjectProtected, which SetProtectionState applies and which must be
' applied again after each protection change or layout load.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports ActiproSoftware.DockableWindow
Imports ObmeRel.VisionEnviron
Imports ObmeRel.BarcodeConstants
Imports PVCOMM.VisionServer.ErrorCodes
Imports ObmeRel
Imports System.Threading

'******************************************************************************
' FILE: MainForm.frm
'
' DESCRIPTION: Main application display window.
'
' NOTES: VB.Net Version
'******************************************************************************
#Region "External PvCommunication Events"


#End Region
'Sends results for Visionserver
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one result of a tool to a vision-server client, for both pvComms and pvRemote. The
    ''' tool name comes from ProcessName: "Finder1.Locate" gives Tool "Finder1" and tool_type
    ''' "Locate", "Finder1" gives an empty type, and any text after a second dot is ignored. If
    ''' anything throws, Results is overwritten with an UnknownError status, Index -1 and all
    ''' position and angle fields set to zero, so the client still gets a reply.
    ''' </summary>
    Private Sub pvComm_ProcessGetResults(ByVal ProcessName As String, ByVal ResultIndex As Integer, ByVal RobotLoc As PVCOMM.VisionServer.PvLocation, ByRef Results As PVCOMM.VisionServer.PvResults) Handles pvComms.ProcessGetResults, pvRemote.ProcessGetResults

        Dim Tool As String
        Dim tool_type As String
        Dim temp_results As PVCOMM.VisionServer.PvResults
        Dim ToolInfo() As String
        Try
            ToolInfo = Split(ProcessName, ".")
            Tool = ToolInfo(0)
            If ToolInfo.Length > 1 Then
                tool_type = ToolInfo(1)
            Else : tool_type = ""
            End If

            ' This instance is replaced on the next line by the value VsToolGetResults returns.
            temp_results = New PVCOMM.VisionServer.PvResults()

            temp_results = VsToolGetResults(Tool, tool_type, ResultIndex)
            Results = temp_results
            ' Runs only after Results has been filled; a failed request skips it and falls through
            ' to the error reply.
            PVCommTransaction()
        Catch ex As Exception
            Results.Status = PVCOMM.VisionServer.ErrorCodes.UnknownError
            Results.Index = -1
            Results.Xpos = 0
            Results.Ypos = 0
            Results.Roll = 0
            Results.Zpos = 0
            Results.Yaw = 0
            Results.Pitch = 0

        End Try
    End Sub

    ''' <summary>
    ''' Returns every result of a tool in one array, and is wired only to pvRemote. The count is
    ''' read from the Index field of the PvResults that VsToolGetNumResults returns. On any
    ''' exception the array is set to Nothing and PVCommTransaction is not called.
    ''' </summary>
    Private Sub pvComm_ProcessGetAllResults(ByVal ProcessName As String, ByRef Results() As PVCOMM.VisionServer.PvResults) Handles pvRemote.ProcessGetAllResults
        Dim Tool As String
        Dim tool_type As String
        Dim i As Integer
        Dim ToolInfo() As String
        Dim NumberResults As Integer
        Dim Numresults As PVCOMM.VisionServer.PvResults
        Try
            ToolInfo = Split(ProcessName, ".")
            Tool = ToolInfo(0)
            If ToolInfo.Length > 1 Then
                tool_type = ToolInfo(1)
            Else : tool_type = ""
            End If
            Numresults = New PVCOMM.VisionServer.PvResults()
            Numresults = VsToolGetNumResults(Tool, tool_type)
            NumberResults = Numresults.Index
            ' ReDim with the upper bound NumberResults creates NumberResults + 1 slots. Slot 0
            ' keeps its default value, and results fill slots 1 to N. For example, a count of 3
            ' gives four elements, with indexes 1, 2 and 3 filled. A count of 0 gives one default
            ' element and the loop does not run.
            ReDim Results(NumberResults)
            For i = 1 To NumberResults
                ' Result indexes passed to VsToolGetResults start at 1 here, matching the array
                ' slots.
                Results(i) = VsToolGetResults(Tool, tool_type, i)
            Next

            PVCommTransaction()
        Catch ex As Exception
            Results = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Reports how many results a tool has, carrying the count in the Index field of the returned
    ''' PvResults. ProcessName is split the same way as in the single-result handler. On failure the
    ''' status becomes UnknownError and Index is set to 0, so a client reads a count of zero.
    ''' </summary>
    Private Sub pvComm_ProcessGetNumResults(ByVal ProcessName As String, ByRef Results As PVCOMM.VisionServer.PvResults) Handles pvComms.ProcessGetNumResults, pvRemote.ProcessGetNumResults

        Dim Tool As String
        Dim tool_type As String
        Dim ResultSent As PVCOMM.VisionServer.PvResults
        Dim temp_results As PVCOMM.VisionServer.PvResults
        Dim ToolInfo() As String

        Try

            ' ResultSent is created here but not used again in this method.
            ResultSent = New PVCOMM.VisionServer.PvResults()

            ToolInfo = Split(ProcessName, ".")
            Tool = ToolInfo(0)
            If ToolInfo.Length > 1 Then
                tool_type = ToolInfo(1)
            Else : tool_type = ""
            End If

            temp_results = New PVCOMM.VisionServer.PvResults()

            ' Copies VsToolGetNumResults straight into Results; the count is in its Index field,
            ' which pvComm_ProcessGetAllResults also reads.
            temp_results = VsToolGetNumResults(Tool, tool_type)
            Results = temp_results
            PVCommTransaction()
        Catch ex As Exception
            Results.Status = PVCOMM.VisionServer.ErrorCodes.UnknownError
            Results.Index = 0
            Results.Xpos = 0
            Results.Ypos = 0
            Results.Roll = 0

        End Try
    End Sub

#Region "FileMenu"
    Private Sub FilePreferencesMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FilePreferencesMenuItem.Click
        ExecuteAppAction(AppAction.FilePreferences)
    End Sub
#End Region
#Region "Debug Menu"
    Private Sub DebugShowLogMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DebugShowLogMenuItem.Click
        ' Before the modal log dialog opens, it is given the pvComms object through vsActivate.
        Dim dialog As New dlgLog
        dialog.Owner = Me
        dialog.vsActivate(pvComms)
        dialog.ShowDialog()


    End Sub
    Private Sub DebugShowCameraMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DebugShowCameraMenuItem.Click

        Dim dialog As New dlgCameraInfo
        dialog.Owner = Me
        dialog.ShowDialog()
    End Sub
#End Region
#Region "Image Menu"
    Private Sub ImageLoadMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImageLoadMenuItem.Click
        ExecuteAppAction(AppAction.FileLoadImage)
    End Sub

    Private Sub ImageStoreMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImageStoreMenuItem.Click
        ExecuteAppAction(AppAction.FileStoreImage)
    End Sub
    ''' <summary>
    ''' Each camera menu item selects its camera number and then acquires a fresh image from it.
    ''' Cameras 2 to 6 below follow the same two-step order.
    ''' </summary>
    Private Sub SelectCamera1MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera1MenuItem.Click
        vsSelectCamera(1, False, True)
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub

    Private Sub SelectCamera2MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera2MenuItem.Click
        vsSelectCamera(2, False, True)
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub

#End Region
#Region "View Menu"
    Private Sub ViewUserToolsMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewUserToolsMenuItem.Click
        ExecuteAppAction(AppAction.ViewToolBoxControl)
    End Sub

    Private Sub ViewResultDisplayMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewResultDisplayMenuItem.Click
        ExecuteAppAction(AppAction.ViewResultsControl)
    End Sub
    Private Sub DWM_ToolWindowDocumentAreaStateChange(ByVal sender As System.Object, ByVal e As ActiproSoftware.DockableWindow.DWToolWindowEventArgs) Handles DWM.ToolWindowDocumentAreaStateChange
        'stop the process if a tool box window is only closing
        If twProcessManager.Active Then
            ' Stops the running process whenever the process manager window is active when a tool
            ' window changes its document-area state.
            vsProcessManager.VsStopExecution()
        End If
    End Sub

    Private Sub ZoomInMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ZoomInMenuItem.Click
        ExecuteAppAction(AppAction.ViewZoomIn)
    End Sub

    Private Sub ZoomOutMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ZoomOutMenuItem.Click
        ExecuteAppAction(AppAction.ViewZoomOut)
    End Sub

    Private Sub ZoomResetMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ZoomResetMenuItem.Click
        ExecuteAppAction(AppAction.ViewZoomDefault)
    End Sub
#End Region
#Region "AddTool Menu"
    ''' <summary>
    ''' Adds a line fitter tool. This handler, and the other VsCreateTool handlers below, pass an
    ''' empty string and False with the tool type.
    ''' </summary>
    Private Sub subEdgeFinderMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles subEdgeFinderMenuItem.Click

        VsCreateTool("", ToolType.VsLineFitter, False)

    End Sub
#End Region
#Region "Camera Select Menu"
    Private Sub SelectCamera3MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera3MenuItem.Click
        vsSelectCamera(3, False, True)
        ExecuteAppAction(AppAction.FileAcquireImage)

    End Sub

    Private Sub SelectCamera4MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera4MenuItem.Click
        vsSelectCamera(4, False, True)
        ExecuteAppAction(AppAction.FileAcquireImage)

    End Sub
#End Region
    Private Sub subClineFromTwoPointsMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles subClineFromTwoPointsMenuItem.Click

        VsCreateTool("", ToolType.VsComputedLine, False)

    End Sub

    Private Sub subPointFromTwoLinesMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles subPointFromTwoLinesMenuItem.Click

        VsCreateTool("", ToolType.VsLineLineFrame, False)

    End Sub

    Private Sub subPointOnLineMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles subPointOnLineMenuItem.Click

        VsCreateTool("", ToolType.VsPointLineFrame, False)

    End Sub

#Region "Help"
    Private Sub HelpAboutMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HelpAboutMenuItem.Click
        Dim vAbout As frmAbout
        vAbout = New frmAbout
        vAbout.Owner = Me
        ' Tells the About box about multi-instance mode only when the flag is set; otherwise the
        ' dialog's own default applies.
        If vsIsMultiInstance = True Then
            vAbout.PvMultiInstance(True)
        End If
        vAbout.ShowDialog()

    End Sub

    Private Sub helpProductActivationMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles helpProductActivationMenuItem.Click

        ' The registration dialog and the license key below both take 0 and vsOption_bits. Once
        ' the modal dialog closes, SetActivationState checks the state again.
        Dim dialog As New License.dlgRegister(0, vsOption_bits)
        dialog.Owner = Me
        dialog.ShowDialog()
        SetActivationState()
    End Sub
    ''' <summary>
    ''' Reads the activation value into PV_Activated and acts only when it is 0. In that case it
    ''' disables every top-level menu and the main toolbar, hides every dockable tool window and
    ''' stops both vision servers. It then enables Help and Product Activation again so the product
    ''' can still be activated. Any other value changes nothing, so this method never enables items
    ''' it disabled earlier.
    ''' </summary>
    Private Sub SetActivationState()
        Dim objLicenseActivation As New License.LKey(0, vsOption_bits)
        objLicenseActivation.GDS_RemainingTime(PV_Activated, False)
        Select Case PV_Activated
            Case 0
                For Each m As MenuItem In MainMenu1.MenuItems
                    m.Enabled = False
                Next
                tbMain.Enabled = False
                For Each windows As ActiproSoftware.DockableWindow.DWToolWindow In DWM.ToolWindows
                    windows.Hide()
                Next
                ' These run after the loop that disabled every top-level menu, so Help and Product
                ' Activation end up enabled.
                helpMenuItem.Enabled = True
                helpProductActivationMenuItem.Enabled = True
                pvComms.StopServer()
                pvRemote.StopServer()
        End Select
    End Sub
    ''' <summary>
    ''' Shows or enables the editing windows, the project-changing menu items and the save button
    ''' only when VsProjectProtected is False. Unprotect is the one item with the reverse rule,
    ''' enabled only while the project is protected, so at any time exactly one of Unprotect and
    ''' Reprotect is enabled. Call it after every change to VsProjectProtected and after every
    ''' layout load.
    ''' </summary>
    Private Sub SetProtectionState()
        vsProcessManager.Visible = Not VsProjectProtected
        vsPropertyDisplay.Visible = Not VsProjectProtected
        vsToolDef.Visible = Not VsProjectProtected
        vsToolbox.Visible = Not VsProjectProtected
        OpenTemplateMenuItem.Enabled = Not VsProjectProtected
        RunAppWizardMenuItem.Enabled = Not VsProjectProtected
        FileImportVisionProjectMenuItem.Enabled = Not VsProjectProtected
        FileExportVisionProjectMenuItem.Enabled = Not VsProjectProtected
        FileSaveVisionToolsMenuItem.Enabled = Not VsProjectProtected
        FileSaveAsMenuItem.Enabled = Not VsProjectProtected
        ViewDebugMenuItem.Enabled = Not VsProjectProtected
        ViewProcessManagerMenuItem.Enabled = Not VsProjectProtected
        ViewToolDefMenuItem.Enabled = Not VsProjectProtected
        ViewUserToolsMenuItem.Enabled = Not VsProjectProtected
        ViewPropertyDisplayMenuItem.Enabled = Not VsProjectProtected
        DebugShowVisionToolLinkMenuItem.Enabled = Not VsProjectProtected
        EditMenuItem.Enabled = Not VsProjectProtected
        SaveTemplateMenuItem.Enabled = Not VsProjectProtected
        AdvUnprotectMenuItem.Enabled = VsProjectProtected
        AdvReprotectMenuItem.Enabled = Not VsProjectProtected
        tbSaveProject.Enabled = Not VsProjectProtected
        AddToolMenuItem.Enabled = Not VsProjectProtected
        vsToolDef.Enabled = Not VsProjectProtected

    End Sub

    Private Sub SelectCamera5MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera5MenuItem.Click
        vsSelectCamera(5, False, True)

        ExecuteAppAction(AppAction.FileAcquireImage)

    End Sub

    Private Sub SelectCamera6MenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelectCamera6MenuItem.Click
        vsSelectCamera(6, False, True)
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub

    Private Sub ViewQuickStartMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewQuickStartMenuItem.Click
        Startupform.Owner = Me
        Startupform.Show()

    End Sub

    ''' <summary>
    ''' Drives the heartbeat icon. DateAndTime.Timer gives seconds since midnight. While the last
    ''' heartbeat is less than 2 seconds old, each tick moves PVtoggle forward before showing it, so
    ''' the icon shows images 1 to 7 in turn and then starts again at 1, and the communication
    ''' counter is refreshed. Once 2 seconds pass with no heartbeat, the icon goes back to image 0
    ''' and the timer turns itself off.
    ''' </summary>
    Private Sub TimerHeartBeat_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerHeartBeat.Tick


        Dim TimeNow As Double
        TimeNow = DateAndTime.Timer
        If TimeNow - PVheartbeatTime < 2 Then
            PVtoggle += 1
            Me.lblHeartbeat.ImageIndex = PVtoggle
            ' Resetting after image 7 is shown means image 0 appears only in the stalled state.
            If PVtoggle = 7 Then
                PVtoggle = 0
            End If
            sbCounter.Text = CStr(vsCommCounter)

        Else
            Me.lblHeartbeat.ImageIndex = 0
            PVtoggle = 0
            TimerHeartBeat.Enabled = False

        End If
    End Sub
#End Region
#Region "Camera Calibration Menu"

    ''' <summary>
    ''' This handler and the next have no Handles clause, so they run only if they are wired up
    ''' somewhere else.
    ''' </summary>
    Private Sub RobotAreaMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ExecuteAppAction(AppAction.FileRobotCalibrate)
    End Sub

    Private Sub CameraOnlyMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ExecuteAppAction(AppAction.FileAreaCalibrate)
    End Sub

    Private Sub CameraCalWizardMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CalWizardMenuItem.Click

        ' Turns off colour display mode, and refreshes the status bar, before the camera
        ' calibration wizard starts; when the mode is already off, the wizard starts at once.
        If vsIsColorDisplayMode = True Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        ExecuteAppAction(AppAction.FileCameraCalWizard)


    End Sub
#End Region
#Region "Edit Menu"

    Private Sub subToolFilterMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles subToolFilterMenuItem.Click

        VsCreateTool("", ToolType.VsToolFilter, False)


    End Sub

#End Region
#Region "ContextMenu Popups"

    ''' <summary>
    ''' Sets up the tool context menu just before it opens. For Finder and Finder-template tools, it
    ''' reads the first entry of vsCurrentDisplayList as a Finder. In FIND mode it checks Find and
    ''' disables Train and Edit Template. In every other mode, including SHOW_TEMPLATE, it checks
    ''' Training and enables both. The help item is labelled with the tool type's description. If
    ''' there is no current tool, or if any step throws (for example when the display list's first
    ''' entry is not a Finder), the Finder and Train items are disabled.
    ''' </summary>
    Private Sub cmMain_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmMain.Popup
        Dim pvFinder As Vs.Finder
        Try
            If vsCurrentTool Is Nothing = False Then
                Select Case vsCurrentTool.Type
                    Case ToolType.VsFinder, ToolType.VsFinderTemplate

                        FinderSelectModeMenuItem.Enabled = True
                        pvFinder = CType(vsCurrentDisplayList(0), Vs.Finder)
                        If pvFinder.FinderMode = Vs.Finder.FOperationMode.FIND Then
                            FinderTrainingModeMenuItem.Checked = False
                            FinderFindModeMenuItem.Checked = True
                            TrainToolMenuItem.Enabled = False
                            FinderEditTemplate.Enabled = False
                        Else
                            FinderTrainingModeMenuItem.Checked = True
                            FinderFindModeMenuItem.Checked = False
                            TrainToolMenuItem.Enabled = True
                            FinderEditTemplate.Enabled = True


                        End If

                    Case Else
                        FinderSelectModeMenuItem.Enabled = False

                End Select

                ' Whatever the tool type, a current tool always enables the help item and gives it
                ' that tool's type description.
                cmHelpOnMenuItem.Enabled = True
                cmHelpOnMenuItem.Text = "Help On '" + VsToolTypeDescription(vsCurrentTool.Type) + "'"
            Else
                FinderSelectModeMenuItem.Enabled = False
                TrainToolMenuItem.Enabled = False
                cmHelpOnMenuItem.Enabled = False
                cmHelpOnMenuItem.Text = "Help On ?"

            End If
        Catch ex As Exception
            FinderSelectModeMenuItem.Enabled = False
            TrainToolMenuItem.Enabled = False

        End Try
    End Sub
#End Region
#Region "Advanced Menu"
    Private Sub OpenTemplateMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpenTemplateMenuItem.Click
        ExecuteAppAction(AppAction.FileLoadTemplate)

    End Sub
    Private Sub SaveTemplateMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveTemplateMenuItem.Click

        ExecuteAppAction(AppAction.FileSaveTemplate)

    End Sub

    ''' <summary>
    ''' Unprotects the project only if the password typed in matches VsProjectPassword, and then
    ''' applies the new state to the interface. When the password does not match, the UI thread
    ''' pauses for one second before the Access Denied message appears. Cancelling the dialog
    ''' changes nothing.
    ''' </summary>
    Private Sub AdvUnprotectMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AdvUnprotectMenuItem.Click
        Dim PassWordDialog As New dlgPromptPassword
        PassWordDialog.GplSetTitle = "Project Password Required"
        PassWordDialog.GplSetDetail = "Enter project password"
        If PassWordDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If PassWordDialog.GplAskUser = VsProjectPassword Then
                VsProjectProtected = False
                SetProtectionState()
            Else
                Thread.Sleep(1000)
                MessageBox.Show("Invalid Password", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-protecting needs no password; it sets the flag and applies it at once.
    ''' </summary>
    Private Sub AdvReprotectMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AdvReprotectMenuItem.Click
        VsProjectProtected = True
        SetProtectionState()
    End Sub
#End Region
#Region "Setup"
    Private Sub RunAppWizardMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RunAppWizardMenuItem.Click
        RunAppWizard("", vsLastTemplateDescription, vsLastTemplateSteps, vsLastPrefix)
    End Sub

    ''' <summary>
    ''' Opens the application wizard as a modeless window. It does nothing when Description or
    ''' StepList is Nothing, or when vsIsFinderWizard shows a wizard is already open. The flag is
    ''' set after Show, so later calls return early while it stays True. Tools picked in the wizard
    ''' reach VsWizSelectToolEvent through the VsSelectTool handler.
    ''' </summary>
    Private Sub RunAppWizard(ByVal Title As String, ByVal Description As String, ByVal StepList As String, ByVal Prefix As String)
        If (Description Is Nothing) Then
            Exit Sub
        End If

        If (StepList Is Nothing) Then
            Exit Sub
        End If

        If vsIsFinderWizard = True Then Exit Sub
        Dim dlgApp As New dlgAppWizard

        dlgApp.vsSetImageList(ilVisionTools)
        dlgApp.VsTemplateInfo(Title, Description, StepList, Prefix)
        dlgApp.Owner = Me
        AddHandler dlgApp.VsSelectTool, AddressOf VsWizSelectToolEvent
        dlgApp.Show()
        vsIsFinderWizard = True
    End Sub

    Private Sub FileBlankProjectMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileBlankProjectMenuItem.Click
        ExecuteAppAction(AppAction.FileNewProject)
    End Sub
#End Region
#Region "Toolbar Attached Menu Items"

    ''' <summary>
    ''' Every handler guarded by isLocked calls VsCheckLocked and returns without doing its action.
    ''' Here training also needs the tool box window to be active, and uses index 0.
    ''' </summary>
    Private Sub trainToolMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TrainToolMenuItem.Click
        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If

        If twToolBox.Active = True Then
            vsToolDef.VsTrainTool(0)

        End If


    End Sub
    Private Sub FinderTrainingModeMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FinderTrainingModeMenuItem.Click
        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        VsSetFinderMode(Vs.Finder.FOperationMode.TRAIN)
        ' Refreshes the property grid so it shows the Finder mode that was just set.
        UpdatePropertyGrid()
    End Sub

    Private Sub FinderFindModeMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FinderFindModeMenuItem.Click

        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        VsSetFinderMode(Vs.Finder.FOperationMode.FIND)
        UpdatePropertyGrid()

    End Sub
    Private Sub FinderWizardMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FinderWizardMenuItem.Click

        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If

        ' Activates the tool box window before the Finder wizard starts, so the wizard always runs
        ' with it in front.
        If Not twToolBox.Active Then twToolBox.Activate()
        ExecuteAppAction(AppAction.FileFinderWizard)


    End Sub


    Private Sub FinderShowTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FinderShowTemplate.Click

        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        ' Only a colour camera forces colour display off before the template is shown. For a
        ' monochrome camera the display mode is left as it is.
        If IsCameraColor(vsCamI) = True Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        VsSetFinderMode(Vs.Finder.FOperationMode.SHOW_TEMPLATE)


    End Sub
#End Region

#Region "Statusbar double-click to drop into advanced menu"
    ''' <summary>
    ''' The third double-click on the status bar, with no mouse-leave in between, makes the Advanced
    ''' menu visible and sets vsAdvanced. Nothing here hides it again.
    ''' </summary>
    Private Sub StatusBarMain_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StatusBarMain.DoubleClick
        AdvCounter += 1
        If AdvCounter > 2 Then
            AdvancedMenuItem.Visible = True
            vsAdvanced = True
        End If
    End Sub

    Private Sub StatusBarMain_MouseLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StatusBarMain.MouseLeave
        ' Moving the pointer off the status bar starts the double-click count again, so the clicks
        ' must be made while the pointer stays on it.
        AdvCounter = 0
    End Sub
#Region "Gain/Offset"

    Private Sub cmGainOffset_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmGainOffset.Popup

    End Sub
    Private Sub CameraGainOffsetMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CameraGainOffsetMenuItem.Click
        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        Dim dlg As New dlgGainOffset
        dlg.Owner = Me
        ' Places the dialog just under the acquire toolbar button: X is the form's X plus the
        ' button's X, and Y is the form's Y plus the button's Y and height.
        dlg.Location = New System.Drawing.Point((Me.Location.X + tbAcquire.Rectangle.X), ((Me.Location.Y + tbAcquire.Rectangle.Y) + tbAcquire.Rectangle.Height))
        dlg.ShowDialog(Me)
    End Sub

    Private Sub ViewCameraGainOffsetMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewCameraGainOffsetMenuItem.Click
        ' Picks a camera settings dialog from vsCameraType, each placed under the acquire button.
        ' A camera type that matches none of the three cases gets no dialog. In every case a new
        ' image is then acquired, so the picture shows any changed settings.
        Select Case vsCameraType
            Case CType(3008, AcquireHardware)
                Dim dlg As New UsbCameraSettings
                dlg.Owner = Me
                dlg.Location = New System.Drawing.Point((Me.Location.X + tbAcquire.Rectangle.X), ((Me.Location.Y + tbAcquire.Rectangle.Y) + tbAcquire.Rectangle.Height))
                dlg.ShowDialog(Me)
            Case CType(3009, AcquireHardware)
                Dim dlg As New UeyeUsbCameraSettings
                dlg.Owner = Me
                dlg.Location = New System.Drawing.Point((Me.Location.X + tbAcquire.Rectangle.X), ((Me.Location.Y + tbAcquire.Rectangle.Y) + tbAcquire.Rectangle.Height))
                dlg.ShowDialog(Me)
            Case CType(3007, AcquireHardware)
                Dim dlg As New dlgShowImage
                ' For this camera type the picture is loaded into the dialog before it is shown.
                dlg.Vs_DisplayPicture()
                dlg.Owner = Me
                dlg.Location = New System.Drawing.Point((Me.Location.X + tbAcquire.Rectangle.X), ((Me.Location.Y + tbAcquire.Rectangle.Y) + tbAcquire.Rectangle.Height))
                dlg.ShowDialog(Me)


        End Select
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub
#End Region
    Private Sub cmSnapMaxMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmSnapMaxMenuItem.Click

    End Sub

    Private Sub cmSnapFullMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmSnapFullMenuItem.Click
        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        ' A scale of 1 stretches the tool over the whole frame, leaving a one-pixel border.
        VsSetToolSize(1)
    End Sub

    Private Sub cmSnapHalfMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmSnapHalfMenuItem.Click
        If isLocked = True Then
            VsCheckLocked()
            Exit Sub
        End If
        VsSetToolSize(0.5)
    End Sub
    ''' <summary>
    ''' Resizes the current tool to a rectangle centred in the camera frame and scaled by Scale. For
    ''' a 640x480 frame with Scale 0.5, the image rectangle starts at x = 1 + 640*0.5/2 = 161 and y
    ''' = 1 + 480*0.5/2 = 121, and is (640-2)*0.5 = 319 wide and (480-2)*0.5 = 239 high. With Scale
    ''' 1 it starts at (1, 1) and is 638 by 478. With no current tool it does nothing.
    ''' </summary>
    Private Sub VsSetToolSize(ByVal Scale As Single)
        If vsCurrentTool Is Nothing = True Then Exit Sub
        Dim mVsToolRect As vbVsToolRect
        mVsToolRect = New vbVsToolRect
        Dim mVsImRect As vbVsImRect
        mVsImRect = New vbVsImRect
        ' dCenter gets two elements, filled by ConvertRect as the x and y centre.
        ReDim mVsToolRect.dCenter(1)
        mVsImRect.iX = (1 + vsFrameWidth * (1 - Scale) / 2)
        mVsImRect.iY = (1 + vsFrameHeight * (1 - Scale) / 2)
        mVsImRect.iHeight = (vsFrameHeight - 2) * Scale
        mVsImRect.iWidth = (vsFrameWidth - 2) * Scale
        ' Turns the image-pixel rectangle into tool coordinates, using conversion type 2 of the
        ' camera image.
        vsCamI.ConvertRect(CType(2, CamImage.ConvType), mVsToolRect, mVsImRect)
        Select Case vsCurrentTool.Type
            ' Only these five rectangle-based tool types take the new size and centre. They then
            ' refresh the property grid, raise the tool-changed event, mark the project as
            ' modified and update the status bar. Any other type gets an information message and
            ' stays unchanged.
            Case ToolType.VsFinder, ToolType.VsBlobFinder, ToolType.VsLineFitter, ToolType.VsArcFitter, ToolType.VsClearGrip
                vsCurrentTool.width = mVsToolRect.dWidth
                vsCurrentTool.height = mVsToolRect.dHeight
                vsCurrentTool.xPos = mVsToolRect.dCenter(0)
                vsCurrentTool.yPos = mVsToolRect.dCenter(1)
                UpdatePropertyGrid()
                VsToolChangedEvent()
                VsProjectModified = True
                UpdateStatus(True)
            Case Else
                MessageBox.Show("This tool cannot be resized in this way", "Not compatible", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select

    End Sub
#End Region
#Region "Help"

    Private Sub FileLoadLayoutMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileLoadLayoutMenuItem.Click
        ExecuteAppAction(AppAction.ViewLoadLayout)
    End Sub

    Private Sub FileSaveLayoutMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileSaveLayoutMenuItem.Click
        ExecuteAppAction(AppAction.ViewSaveLayout)
    End Sub

#Region "Help"

    Private Sub HelpContentsMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HelpContentsMenuItem.Click
        ExecuteAppAction(AppAction.HelpContents)
    End Sub

    Private Sub cmHelpOnMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmHelpOnMenuItem.Click
        Dim helpstr As String
        ' Does nothing when no tool is selected. Otherwise it opens the help topic linked to the
        ' current tool's type.
        If vsCurrentTool Is Nothing = True Then Exit Sub
        helpstr = VsToolHelpLink(vsCurrentTool.Type)
        PvOpenHelpTopic(helpstr)

    End Sub

    Private Sub HelpVisionToolsMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HelpVisionToolsMenuItem.Click
        PvOpenHelpTopic("ObmeRel/Vision_Toolkit/vistool_intro.htm")
    End Sub

    Private Sub HelpGPLMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HelpGPLMenuItem.Click
        PvOpenHelpTopic("Controller_Software/Introduction_To_The_Software/Guidance_Programming_Language/Vision_Guidance/vision_intro.htm")
    End Sub

    Private Sub HelpGUIMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HelpGUIMenuItem.Click
        PvOpenHelpTopic("ObmeRel/PV_User_Interface/pv_gui_intro.htm")
    End Sub
    ''' <summary>
    ''' Checks each camera driver in turn and adds a line for each one found. The same version
    ''' variable is reused for every check, but a version is printed only when its check returns
    ''' True. When none are found, a single message says so.
    ''' </summary>
    Private Sub helpCameraDriverMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles helpCameraDriverMenuItem.Click
        Dim version As String = Nothing
        Dim result As Boolean
        Dim msg As String = ""
        result = CheckDalsa(version)
        If result Then
            msg = msg & "Dalsa Genie Version = " & version & ControlChars.NewLine
        End If
        result = CheckIPORT(version)
        If result Then
            msg = msg & "Pleora iPort = " & version & ControlChars.NewLine
        End If
        result = CheckuEye(version)
        If result Then
            msg = msg & "IDS uEye = " & version & ControlChars.NewLine
        End If
        If msg = "" Then msg = "No camera drivers found"
        MessageBox.Show(msg, "Camera Driver Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

    Private Sub ViewLoadDefaultMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewLoadDefaultMenuItem.Click
        ' Puts the window back to its default size before loading the default layout. A failure is
        ' logged together with the full path that was tried.
        Me.Width = WinDefWidth
        Me.Height = WinDefHeight
        Try
            Logging.LogFile.WriteLine("ViewLoadDefaultMenuItem.LoadLayout")
            LoadLayout(VsAppPath & VslayoutFolder & VslayoutDefault)
        Catch ex As Exception
            Logging.LogFile.WriteLine("ViewLoadDefaultMenuItem_Click, Path:" + VsAppPath + VslayoutFolder + VslayoutDefault + ", " + ex.Message())
        End Try

    End Sub
    ''' <summary>
    ''' Loads a dockable-window layout file, and uses the default layout when PathFile is empty.
    ''' SetProtectionState runs both after a successful load and after an exception, so windows the
    ''' layout brings back are shown or hidden to match the protection flag. An exception is logged
    ''' with the path, message, stack trace and source rather than passed on.
    ''' </summary>
    Private Sub LoadLayout(ByVal PathFile As String)
        Try

            If PathFile.Length() <> 0 Then
                DWM.LoadLayoutFromFile(PathFile)
            Else
                DWM.LoadLayoutFromFile(VsAppPath & VslayoutFolder & VslayoutDefault)
            End If
            SetProtectionState()
        Catch ex As Exception
            SetProtectionState()
            Logging.LogFile.WriteLine("LoadLayout, Path: " & PathFile & "," & ex.Message() & " :" & ex.StackTrace.ToString() & " :" & ex.Source.ToString())
        End Try

    End Sub
    'this routine Opens the url in the pv_url 
    Private Sub OpenWebBrowser(ByVal UrlEnum As WebInterface)
        ' Looks up the address for UrlEnum in GPLWebURLIndex and opens it as a web browser
        ' document.
        CreateWebBrowserDocument(GPLWebURLIndex(UrlEnum))
    End Sub
#End Region
End Class
