' Runs the main form of the vision application: it finds registered vision tools, loads the
' docking layout and tool windows, keeps the title, status bar and toolbar in step with project
' and camera state, and routes menu, toolbar and remote requests to shared actions. On load,
' SetLayout restores the layout, and the docking manager's LayoutLoaded and GetToolWindowChild
' events bind each tool window key to its control. The same keys ("ProcessManager", "Web1", "Jog"
' and so on) tie together twInitialize, DWM_GetToolWindowChild and VsActivateControl, so a key
' renamed in one place must be renamed in all three. Most menu and toolbar handlers only forward
' an AppAction to ExecuteAppAction. Closing and exit both go through vsCloseProject, whose False
' result keeps the form open.
Imports System.IO
Imports FenmeTix.ObmeRelInterface

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Vision Object Access"

    'Supply list of all registered vision object/tools
    Private Sub vsGetObjectList(ByRef oList As ArrayList)
        ' Hands back the form's own vsToolList by reference rather than a copy, so changes the
        ' caller makes to the list change the registered tools.
        oList = vsToolList
    End Sub
    ''' <summary>
    ''' Returns the first tool in vsToolList whose type matches exactly and whose name matches
    ''' without regard to case, or Nothing when no tool matches. For example, "Locator1" matches a
    ''' tool named "LOCATOR1" of the same type.
    ''' </summary>
    Private Function vsGetObjectReference(ByVal VsToolName As String, ByVal VsToolType As ToolType) As IVisionTool
        'Return reference to specified vision tool

        For Each ivTool As IVisionTool In vsToolList
            If ivTool.Type = VsToolType Then
                ' Both names are lowered before comparing, so two tools whose names differ only in
                ' case cannot be told apart here.
                If ivTool.Name.ToLower = VsToolName.ToLower Then
                    Return ivTool
                End If
            End If
        Next

        Return Nothing
    End Function


#End Region

#Region "PVision GUI"

    ''' <summary>
    ''' Startup order matters here: the splash timer runs first, the layout loads before the status
    ''' update, and the auto-load project opens before zoom and tray handling.
    ''' </summary>
    Private Sub PVision_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Start splash timer and load last layout or defaults
        TimerSplash.Enabled = True

        Try
            'Load last saved layout
            Logging.LogFile.WriteLine("LoadEvent.SetLayout ")
            Call SetLayout(vsStartMode)
        Catch ex As Exception
            ' A failed SetLayout falls back to the default layout file. If that also fails, the
            ' message box shows the first exception, not the fallback's.
            Try
                Dim sLayoutFile As String
                ' The path is built by plain concatenation, so VsAppPath and VslayoutFolder must
                ' already end with a path separator.
                sLayoutFile = VsAppPath & VslayoutFolder & VslayoutDefault
                DWM.LoadLayoutFromFile(sLayoutFile)
                SetProtectionState()
            Catch ex1 As Exception
                MessageBox.Show(ex.Message, "Failed Loading Layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Try

        'Initialization
        UpdateStatus(False)

        'Open Last Project
        If vsAutoLoadProject And vsAutoProjectFile.Length > 0 Then
            vsLoadProject(vsAutoProjectFile, False, LoadResults.Success)
        End If

        'Set Zoom Default
        VsAutoZoomLock()

        'Hide if started in System Tray
        If vsMinToTray Then
            Hide()
            ' Keeps the tray icon text to 63 characters. A 70-character title shows only its first
            ' 63 characters in the tray.
            If Text.Length > 63 Then
                NotifyIcon1.Text = Text.Substring(0, 63)
            Else
                NotifyIcon1.Text = Text
            End If

            NotifyIcon1.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Fires once because the timer disables itself first. It closes the splash screen and then
    ''' checks the license.
    ''' </summary>
    Private Sub TimerSplash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSplash.Tick
        Dim Expired As Boolean

        Try
            TimerSplash.Enabled = False
            SplashScreen.SplashScreen.CloseForm()


            Dim k As New License.LKey(0, vsOption_bits)
            ' A True result opens the product activation handler with a placeholder sender and
            ' args, then refreshes the activation state. A False result with PV_Activated equal to
            ' 0 turns off multi-instance and redraws the title.
            Expired = k.GDS_RemainingTime(PV_Activated, True)

            If Expired Then
                Dim args As New EventArgs
                Dim obj As New Object

                helpProductActivationMenuItem_Click(obj, args)
                SetActivationState()
            ElseIf PV_Activated = 0 Then
                vsIsMultiInstance = False
                UpdateTitle()
            End If

        Catch ex As Exception
        End Try

        ' Runs even if the license check threw, because that exception is swallowed above. The
        ' start-up form appears only when no project is auto-loaded.
        If Not vsAutoLoadProject Then
            Startupform.Owner = Me
            Startupform.Show()
        End If
    End Sub
    Private Sub FileVisionWindowMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileNewVisionWindow)
    End Sub

    ''' <summary>
    ''' Called on tool window activation and deactivation with the window's key. Keys not listed
    ''' here, and listed cases with no body, do nothing.
    ''' </summary>
    Private Sub VsActivateControl(ByVal ControlName As String, ByVal doActivate As Boolean)
        'Activate/Deactivate Control
        If doActivate Then
            Select Case ControlName
                Case "ProcessManager"
                    vsProcessManager.VsActivate(ilVisionTools, ilVisionTools)
                Case "PropertyDisplay"
                Case "ToolDef"
                    vsToolDef.VsActivate(ilVisionTools, ilVisionTools)
                Case "ResultsControl"
                    vsResults.VsClearResults()
                Case "ToolBox"
                    vsToolbox.VsActivate(ilVisionTools, ilVisionTools)
                Case "Web1"
                    If vsWebURL(0).Length > 0 Then
                        vsWeb(0).Navigate(vsWebURL(0))
                    Else
                        vsWeb(0).Navigate("http://" & IpAddress)
                    End If
                Case "Web2"
                    If vsWebURL(1).Length > 0 Then
                        vsWeb(1).Navigate(vsWebURL(1))
                    Else
                        vsWeb(1).Navigate("http://" & IpAddress)
                    End If
                Case "Web3"
                    If vsWebURL(2).Length > 0 Then
                        vsWeb(2).Navigate(vsWebURL(2))
                    Else
                        vsWeb(2).Navigate("http://" & IpAddress)
                    End If
                Case "Jog"
            End Select
        Else
            Select Case ControlName
                Case "ProcessManager"
                Case "PropertyDisplay"
                Case "ToolDef"
                Case "ResultsControl"
                Case "Web1"
                    ' On deactivation, navigating to an empty address makes the browser leave its
                    ' current page.
                    vsWeb(0).Navigate("")
                Case "Web2"
                    vsWeb(1).Navigate("")
                Case "Web3"
                    vsWeb(2).Navigate("")
                Case "Jog"
                    vsJog.GplDeActivate()
            End Select
        End If

    End Sub


#End Region

#Region "Update User Interface"

    Private Sub UpdateTitle()
        Dim sTitle As String
        sTitle = "ObmeRel"

        If vsIsMultiInstance Then
            sTitle += " MI"
        End If

        ' Only an index above 0 puts a number in the title.
        If vsMultiInstanceIndex > 0 Then
            ' The + binds tighter than &, so the index is added first and shown 1-based. Index 2
            ' gives "ObmeRel MI(3): ". Index 0 shows no number.
            sTitle += "(" & vsMultiInstanceIndex + 1 & "): "
        Else
            sTitle += ": "
        End If

        ' The project name is appended exactly as held in VsCurrentProject, including any path it
        ' carries.
        If VsCurrentProject.Length > 0 Then
            sTitle += VsCurrentProject
        Else
            ' With no project the title reads "ObmeRel:  *Untitled*", with two spaces after
            ' the colon.
            sTitle += " *Untitled*"
        End If

        Text = sTitle
    End Sub
    ''' <summary>
    ''' vsCamInfo is read with indexes 1 to 6, so camera numbers here start at 1 and index 0 is not
    ''' used by this menu.
    ''' </summary>
    Private Sub UpdateCamMenu()
        SelectCamera1MenuItem.Enabled = vsCamInfo(1).IsEnabled
        SelectCamera2MenuItem.Enabled = vsCamInfo(2).IsEnabled
        SelectCamera3MenuItem.Enabled = vsCamInfo(3).IsEnabled
        SelectCamera4MenuItem.Enabled = vsCamInfo(4).IsEnabled
        SelectCamera5MenuItem.Enabled = vsCamInfo(5).IsEnabled
        SelectCamera6MenuItem.Enabled = vsCamInfo(6).IsEnabled
    End Sub
    ''' <summary>
    ''' The modified-state part always runs. When modifyOnly is True the method stops there and
    ''' skips the live, calibration, camera button, access and color updates.
    ''' </summary>
    Public Sub UpdateStatus(Optional ByVal modifyOnly As Boolean = False) Implements iVsm.UpdateStatus

        'Modified status
        If VsProjectModified Then
            sbModified.Text = "Modified: Yes"
            tbSaveProject.Enabled = True
            FileSaveVisionToolsMenuItem.Enabled = True
        Else
            sbModified.Text = "Modified: No"
            tbSaveProject.Enabled = False
            FileSaveVisionToolsMenuItem.Enabled = False
        End If

        If modifyOnly Then
            Exit Sub
        End If

        'Live
        If isLiveVideo Then
            sbLive.Text = "Live Video"
        Else
            sbLive.Text = "Still Image"
        End If

        'Calibration
        Dim sCalType As String
        Dim rFileStub As String = Nothing
        Dim rFile As String = Nothing
        Dim rExt As String = Nothing

        ' The calibration file for the current camera is split into parts, and only the file name
        ' and extension are shown. For example, camera 2 with file "cell.cal" reads "Camera: 2
        ' File: cell.cal".
        GetPathFileInfo(vsCurrentCalFile(VsCamNum), rFileStub, rFile, rExt)
        sbCamCal.Text = "Camera: " & VsCamNum.ToString & " File: " & rFile & "." & rExt
        sCalType = "Cal Type: "

        ' Most calibration types append to the "Cal Type: " prefix. Manual replaces the whole
        ' text, and an unlisted type leaves the panel blank.
        Select Case VsCalType(VsCamNum)
            Case VsCalTypes.VsArea
                sCalType += "Area Mounted"
            Case VsCalTypes.VsArm
                sCalType += "Arm Mounted"
            Case VsCalTypes.VsCameraOnly
                sCalType += "Camera Only"
            Case VsCalTypes.VsHorizontal
                sCalType += "Horizontal Mounted"
            Case VsCalTypes.VsNone
                sCalType += "Not Calibrated"
            Case VsCalTypes.VsUpStream
                sCalType += "Upstream"
            Case VsCalTypes.VsUpward
                sCalType += "Upward Mounted"
            Case VsCalTypes.VsManual
                sCalType = "Manual Calibration"
            Case Else
                sCalType = ""
        End Select
        sbCamType.Text = sCalType

        ' Live video and acquire are available only while the current camera is enabled, and the
        ' gain/offset menu item copies the acquire button's state.
        If vsCamInfo(VsCamNum).IsEnabled Then
            tbLiveVideo.Enabled = True
            tbAcquire.Enabled = True
        Else
            tbLiveVideo.Enabled = False
            tbAcquire.Enabled = False
        End If

        ViewCameraGainOffsetMenuItem.Enabled = tbAcquire.Enabled

        'User Access sensitivities
        UpdateAccess()


        ' The display-color button image reflects the current color display mode.
        If vsIsColorDisplayMode Then
            tbDisplayColor.ImageIndex = 12
        Else
            tbDisplayColor.ImageIndex = 13
        End If
    End Sub

#End Region

#Region "Toolwindow Interface"
    ''' <summary>
    ''' For each window type, this reuses the tool window already registered under its key, such as
    ''' one restored from a saved layout. Otherwise it creates the window around its control. The
    ''' window is activated only when asked, and any failure is shown in a message box.
    ''' </summary>
    Private Sub twInitialize(ByVal ToolType As twType, ByVal Activate As Boolean)

        Try
            Select Case ToolType
                Case twType.ProcessManager
                    If DWM.ToolWindows.IndexOf("ProcessManager") >= 0 Then
                        twProcessManager = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ProcessManager"))
                    Else
                        twProcessManager = DWM.CreateToolWindow("ProcessManager", "Process Manager", _
                                                                0, vsProcessManager)
                    End If

                    If Activate Then
                        twProcessManager.Activate()
                    End If
                Case twType.PropertyDisplay
                    If DWM.ToolWindows.IndexOf("PropertyDisplay") >= 0 Then
                        twPropertyDisplay = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("PropertyDisplay"))
                    Else
                        twPropertyDisplay = DWM.CreateToolWindow("PropertyDisplay", "Property Display", _
                                                                 0, _
                                                                 vsPropertyDisplay)
                    End If

                    If Activate Then
                        twPropertyDisplay.Activate()
                    End If

                Case twType.ToolDef
                    If DWM.ToolWindows.IndexOf("ToolDef") >= 0 Then
                        ' The ToolDef window is held in twToolBox, and the ToolBox window in
                        ' twUserTools.
                        twToolBox = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ToolDef"))
                    Else
                        twToolBox = DWM.CreateToolWindow("ToolDef", "Vision Tool Definition", _
                                                         0, vsToolDef)
                    End If

                    If Activate Then
                        twToolBox.Activate()
                    End If
                Case twType.ToolBox
                    If DWM.ToolWindows.IndexOf("ToolBox") >= 0 Then
                        twUserTools = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ToolBox"))
                    Else
                        twUserTools = DWM.CreateToolWindow("ToolBox", "Vision Toolbox", _
                                                           0, vsToolbox)
                    End If

                    If Activate Then
                        twUserTools.Activate()
                    End If

                Case twType.ResultsControl
                    If DWM.ToolWindows.IndexOf("ResultsControl") >= 0 Then
                        twResults = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ResultsControl"))
                    Else
                        twResults = DWM.CreateToolWindow("ResultsControl", "Vision Results", _
                                                         0, vsResults)
                    End If

                    If Activate Then
                        twResults.Activate()
                    End If

                Case twType.Web1
                    If DWM.ToolWindows.IndexOf("Web1") >= 0 Then
                        twWeb(0) = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("Web1"))
                    Else
                        ' Browsers are created only when first needed and kept in vsWeb, so
                        ' DWM_GetToolWindowChild can hand the same instance back later.
                        If vsWeb(0) Is Nothing Then
                            vsWeb(0) = New System.Windows.Forms.WebBrowser
                        End If

                        vsWeb(0).Navigate(vsWebURL(0))
                        twWeb(0) = DWM.CreateToolWindow("Web1", _
                                                        "Web Interface", _
                                                    8, vsWeb(0))
                    End If

                    If Activate Then
                        twWeb(0).Activate()
                    End If
                Case twType.Web2
                    If DWM.ToolWindows.IndexOf("Web2") >= 0 Then
                        twWeb(1) = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("Web2"))
                    Else
                        If vsWeb(1) Is Nothing Then
                            vsWeb(1) = New System.Windows.Forms.WebBrowser
                        End If

                        vsWeb(1).Navigate(vsWebURL(1))
                        twWeb(1) = DWM.CreateToolWindow("Web2", _
                                                        "Web Interface", _
                                                    8, vsWeb(1))
                    End If

                    If Activate Then
                        twWeb(1).Activate()
                    End If
                Case twType.Web3
                    If DWM.ToolWindows.IndexOf("Web3") >= 0 Then
                        twWeb(2) = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("Web3"))
                    Else
                        If vsWeb(2) Is Nothing Then
                            vsWeb(2) = New System.Windows.Forms.WebBrowser
                        End If

                        vsWeb(2).Navigate(vsWebURL(2))
                        twWeb(2) = DWM.CreateToolWindow("Web3", _
                                                        "Web Interface", _
                                                    8, vsWeb(2))
                    End If

                    If Activate Then
                        twWeb(2).Activate()
                    End If

                Case twType.Jog
                    If DWM.ToolWindows.IndexOf("Jog") >= 0 Then
                        twJog = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("Jog"))
                    Else
                        If vsJog Is Nothing Then
                            ' The jog control is created on demand as well.
                            vsJog = New JogControl
                        End If

                        twJog = DWM.CreateToolWindow("Jog", _
                                                         "Jog Control", _
                                                         0, _
                                                         vsJog)

                    End If

                    If Activate Then
                        twJog.Activate()
                    End If

            End Select


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ToolWindow Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' After a layout loads, rebinds the form's window fields to the restored windows without
    ''' activating them. The web windows are not part of this pass.
    ''' </summary>
    Private Sub DWM_LayoutLoaded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DWM.LayoutLoaded

        Try
            twInitialize(twType.ProcessManager, False)
            twInitialize(twType.PropertyDisplay, False)
            twInitialize(twType.ToolDef, False)
            twInitialize(twType.ToolBox, False)
            twInitialize(twType.ResultsControl, False)
            twInitialize(twType.Jog, False)
        Catch ex As Exception
            Logging.LogFile.WriteLine("Layout Loaded Error " & ex.Message)
        End Try
    End Sub


#End Region

#Region "Menu Control Handlers"
    Private Sub ViewProcessManagerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewProcessManagerMenuItem.Click
        ExecuteAppAction(AppAction.ViewProcessManager)
    End Sub
    Private Sub ViewPropertyDisplayMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPropertyDisplayMenuItem.Click
        ExecuteAppAction(AppAction.ViewPropertyControl)
    End Sub
    Private Sub ViewToolDefMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewToolDefMenuItem.Click
        ExecuteAppAction(AppAction.ViewToolDefControl)
    End Sub
    ''' <summary>
    ''' Live video is stopped first and pending messages are processed before the close checks run.
    ''' </summary>
    Private Sub PVision_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim cancelCloseProject As Boolean
        Try

            If isLiveVideo Then
                Call LiveVideo(False)
                Application.DoEvents()
            End If

            ' While locked, closing is refused unless vsCloseLocked is set, and VsCheckLocked
            ' handles the refusal.
            If isLocked And Not vsCloseLocked Then
                e.Cancel = True
                VsCheckLocked()
                Exit Sub
            End If

            'Send any web browsers to a blank page
            Try
                Dim i As Integer
                ' Only browsers with a configured URL are blanked, and any error doing so is
                ' ignored so closing can continue.
                For i = 0 To vsWebMax - 1
                    If vsWebURL(i).Length > 0 Then
                        vsWeb(i).Navigate("")
                    End If
                Next i
            Catch ex As Exception
            End Try

            Application.DoEvents()


            ' A False result from vsCloseProject cancels the close and keeps the form open.
            cancelCloseProject = vsCloseProject(False)

            If cancelCloseProject = False Then
                e.Cancel = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each toolbar button's Tag must hold the exact name of an AppAction member. A missing or
    ''' unknown tag throws, and the error is shown in a message box.
    ''' </summary>
    Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        'Toolbar Menu Buttons
        Try
            Dim vsAction As AppAction

            vsAction = [Enum].Parse(GetType(AppAction), e.Button.Tag.ToString)
            ExecuteAppAction(vsAction)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FileAquireMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAquireMenuItem.Click
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub
    Private Sub FileLoadVisionToolsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileLoadVisionToolsMenuItem.Click
        ExecuteAppAction(AppAction.FileLoadProject)
    End Sub
    Private Sub FileSaveVisionToolsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveVisionToolsMenuItem.Click
        ExecuteAppAction(AppAction.FileSaveProject)
    End Sub
    Private Sub FileMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileMenuItem.Click
    End Sub
    Private Sub FileCloseProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCloseProjectMenuItem.Click
        ExecuteAppAction(AppAction.FileCloseProject)
    End Sub
    Private Sub FileSaveAsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveAsMenuItem.Click
        ExecuteAppAction(AppAction.FileSaveAsProject)
    End Sub
    ''' <summary>
    ''' The status bar is refreshed after the calibration dialog closes, so a changed calibration
    ''' file or type shows up at once.
    ''' </summary>
    Private Sub FileCalibrationConfigMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCalibrationConfigMenuItem.Click
        Dim dlg As New dlgCameraCal

        dlg.Owner = Me
        dlg.ShowDialog()
        UpdateStatus(False)

    End Sub

    Private Sub FileNewProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNewProjectMenuItem.Click
    End Sub

    ''' <summary>
    ''' Protects a chosen project file by writing a protected copy beside it with the same name and
    ''' a .pvr extension. Picking "cell.pvp" writes "cell.pvr", with the description "cell.pvp;"
    ''' followed by the text entered in the dialog.
    ''' </summary>
    Private Sub FileProtectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileProtectMenuItem.Click

        Try
            Dim sProtectedFile As String

            OpenFileDialog1.Title = "Select file to be protected"
            OpenFileDialog1.FileName = VsCurrentProject
            OpenFileDialog1.Filter = "ObmeRel Project (*.pvp)|*.pvp|All Files(*.*)|*.*"

            If OpenFileDialog1.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            Dim sFile As String = OpenFileDialog1.FileName

            'Test for already locked file
            If Path.GetExtension(sFile).ToLower = ".pvr" Then
                MessageBox.Show("The selected file is already protected.", "Already Protected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim mygpdlg As New dlgProtect
            Dim sDescription As String

            mygpdlg.Owner = Me
            mygpdlg.GplSetDialog(dlgProtect.mode.Protect, Path.GetFileNameWithoutExtension(sFile), Path.GetFileName(sFile), "")
            If mygpdlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub


            sDescription = Path.GetFileName(sFile) & ";" & mygpdlg.GplGetDescription
            sProtectedFile = Path.ChangeExtension(sFile, ".pvr")

            ProtUtil.ProtectGPL(sFile, sProtectedFile, mygpdlg.GplGetPassword, sDescription)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Protect Operation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
    ''' <summary>
    ''' Writes an unprotected copy with a .pvp extension next to the chosen file, using the password
    ''' from the prompt. Only a .pvp extension is rejected, so files with other extensions are
    ''' passed on to the unprotect step.
    ''' </summary>
    Private Sub FileUnprotectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileUnprotectMenuItem.Click
        Try
            Dim sUnprotectedFile As String

            OpenFileDialog1.Title = "Select file to be unprotected"
            OpenFileDialog1.FileName = VsCurrentProject
            OpenFileDialog1.Filter = "Protected ObmeRel Project (*.pvr)|*.pvr|All Files(*.*)|*.*"

            If OpenFileDialog1.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            Dim sFile As String = OpenFileDialog1.FileName

            'Test for unprotected file
            If Path.GetExtension(sFile).ToLower = ".pvp" Then
                MessageBox.Show("The selected file is not protected.", "Not Protected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim mygpdlg As New dlgPromptPassword
            Dim sWarning As String = ""

            mygpdlg.GplSetTitle = "File Password Required"
            mygpdlg.GplSetDetail = "Enter file password"
            If mygpdlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub


            sUnprotectedFile = Path.ChangeExtension(sFile, ".pvp")
            ProtUtil.UnprotectGPL(sFile, sUnprotectedFile, mygpdlg.GplAskUser, sWarning)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Unprotect Operation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' The form is disposed only when vsCloseProject returns True; otherwise it stays open.
    ''' </summary>
    Private Sub FileExitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitMenuItem.Click
        Dim cancelCloseProject As Boolean

        cancelCloseProject = vsCloseProject(False)
        If cancelCloseProject Then
            Me.Dispose()
        End If

    End Sub
    'Camera Menu
    Private Sub LiveVideoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LiveVideoMenuItem.Click
        ExecuteAppAction(AppAction.FileLiveVideo)
    End Sub
    Private Sub AquireImageMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AquireImageMenuItem.Click
        ExecuteAppAction(AppAction.FileAcquireImage)
    End Sub
    'Tool Menu
    Private Sub subAquireMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subAquireMenuItem.Click
        ' Each tool menu item creates a tool with an empty name and its own fixed type number.
        VsCreateTool("", 0, False)
    End Sub
    Private Sub subLocatorMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subLocatorMenuItem.Click
        VsCreateTool("", 1, False)
    End Sub
    Private Sub subLocatorTemplateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subLocatorTemplateMenuItem.Click
        VsCreateTool("", 2, False)
    End Sub
    Private Sub subEdgeFitterMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subEdgeFitterMenuItem.Click
        VsCreateTool("", 4, False)
    End Sub
#End Region

#Region "Docking Window Manager Handlers"
    'Provide controls to toolwindows
    Private Sub DWM_GetToolWindowChild(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWGetChildEventArgs) Handles DWM.GetToolWindowChild
        'Set control for toolwindow
        Select Case e.Key
            Case "ProcessManager"
                e.Control = vsProcessManager
            Case "PropertyDisplay"
                e.Control = vsPropertyDisplay
            Case "ToolDef"
                e.Control = vsToolDef
            Case "ToolBox"
                e.Control = vsToolbox
            Case "ResultsControl"
                e.Control = vsResults
            Case "Web1"
                e.Control = vsWeb(0)
            Case "Web2"
                e.Control = vsWeb(1)
            Case "Web3"
                e.Control = vsWeb(2)
            Case "Jog"
                e.Control = vsJog
            Case Else
                ' Unknown keys get a placeholder label that quotes the key in single quotes, so
                ' the window still has content.
                Dim clabel As New Label
                ' Didn't find a control matching our key, so just add a Label instead
                clabel.BackColor = SystemColors.Window
                clabel.ForeColor = SystemColors.WindowText
                clabel.Text = "No child control found for selected toolwindow " & Chr(39) & e.Key & Chr(39) & "."
                e.Control = clabel
        End Select

    End Sub
    Private Sub DWM_DocumentWindowClosing(ByVal sender As System.Object, ByVal e As ActiproSoftware.DockableWindow.DWDocumentWindowEventArgs) Handles DWM.DocumentWindowClosing
        Dim sKey As String

        ' Only the first three characters of the active document's key are checked, so the key
        ' must be at least three characters long.
        sKey = DWM.ActiveDocument.Key.Substring(0, 3)
        Select Case sKey
            Case "vs1"
        End Select
    End Sub
    Private Sub DWM_DocumentContainerCloseButtonClicked(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DWM.DocumentContainerCloseButtonClicked
        Dim sKey As String

        sKey = DWM.ActiveDocument.Key.Substring(0, 3)
        Select Case sKey
            Case "vs1"
                ' Documents whose key starts with "vs1" cannot be closed with the container's
                ' close button.
                e.Cancel = True
        End Select
    End Sub
    Private Sub DWM_ToolWindowActivated(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWToolWindowEventArgs) Handles DWM.ToolWindowActivated
        VsActivateControl(e.ToolWindow.Key, True)
    End Sub
    Private Sub DWM_ToolWindowDeactivated(ByVal sender As Object, ByVal e As _
                                                ActiproSoftware.DockableWindow.DWToolWindowEventArgs) Handles DWM.ToolWindowDeactivated
        VsActivateControl(e.ToolWindow.Key, False)
    End Sub
#End Region

#Region "Remote Comms Server"

    'Run a process on remote request
    Private Sub pvComm_ProcessRun(ByVal ProcessName As String, ByRef Results As PVCOMM.VisionServer.PvResults) Handles pvComms.ProcessRun, pvRemote.ProcessRun
        Try
            'Runs and loads results
            Dim vsResults As New PVCOMM.VisionServer.PvResults

            ' Runs the named process, then collects its numeric results into the caller's Results
            ' before PVCommTransaction is called.
            VsToolRunProcess(ProcessName, 0, True, False, True)
            vsResults = VsToolGetNumResults(ProcessName, "")
            Results = vsResults
            PVCommTransaction()

        Catch ex As Exception
            ' If the run or the result collection throws, Results keeps the value the caller
            ' passed in and the error is shown locally.
            MessageBox.Show(ex.Message, "Process Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

#End Region

End Class
