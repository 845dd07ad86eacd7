Imports System.IO

Imports System.Math
Imports FenmeTix.VsVariables
Imports Logging.LogFile
Imports ObmeRel.CalibrationData
Imports System.Threading
Imports FenmeTix.ModuleGlobal
Imports VsVariables
Imports System.Drawing.Image

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Private twPropertyDisplay As ActiproSoftware.DockableWindow.DWToolWindow
    Private twToolBox As ActiproSoftware.DockableWindow.DWToolWindow
    Private twResults As ActiproSoftware.DockableWindow.DWToolWindow

    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents StatusBarMain As System.Windows.Forms.StatusBar
    Friend WithEvents DWM As ActiproSoftware.DockableWindow.DWManager
    Friend WithEvents ViewLoadEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ViewLoadCalMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ZoomAutoMenuItem As System.Windows.Forms.MenuItem

    Private twUserTools As ActiproSoftware.DockableWindow.DWToolWindow

    Private twJog As ActiproSoftware.DockableWindow.DWToolWindow



    Private Sub CreateWebBrowserDocument(URL As String)
        If Me.lastURL.ToLower = URL.ToLower AndAlso (DateAndTime.Timer - lastURLTime + 86400) Mod 86400 < 10 Then
            Exit Sub
        End If
        Me.lastURL = URL
        Me.lastURLTime = DateAndTime.Timer

        Dim locDoc As ActiproSoftware.DockableWindow.DWDocumentWindow
        For Each locDoc In DWM.Documents

            If InStr(locDoc.Key.ToLower, URL.ToLower) > 0 Then
                IEDoc = locDoc
                Ecounter = 0

                Dim IEControl As WebBrowser = locDoc.Child

                IEControl.Navigate(IpAddress & "/" & URL)
                Exit Sub
            End If
        Next
        Dim browser = New GPL_WebBrowser
        AddHandler browser.TitleChange, AddressOf Me.webBrowser_TitleChange

        browser.Navigate(IpAddress & "/" & URL)

        locDoc = DWM.CreateDocumentWindow("w", "Controller Configuration", ActiproSoftware.DockableWindow.DWDocumentZone.Center, browser)

        locDoc.Activate()
        browser.Focus()
        Application.DoEvents()
    End Sub

    Private Sub webBrowser_TitleChange(sender As Object, e As WebBrowserEventArgs)
        For Each locDoc As ActiproSoftware.DockableWindow.DWDocumentWindow In DWM.Documents
            If locDoc.Child Is e.WebBrowser Then

                locDoc.Key = e.WebBrowser.LocationURL
                locDoc.Text = e.WebBrowser.LocationName

                Exit For

            End If

        Next

    End Sub
    Private Sub WindowWebMainLoginMenuItem_Click(sender As Object, e As EventArgs) Handles WindowWebMainLoginMenuItem.Click
        OpenWebBrowser(WebInterface.mainlogin)
    End Sub
    Private Sub WindowWebOperatorMenuItem_Click(sender As Object, e As EventArgs) Handles WindowWebOperatorMenuItem.Click
        OpenWebBrowser(WebInterface.[operator])
    End Sub

    Private Sub WindowWebPendantMenuItem_Click(sender As Object, e As EventArgs) Handles WindowWebPendantMenuItem.Click
        OpenWebBrowser(WebInterface.pendant)

    End Sub

    Private Sub WebI1MenuItem_Click(sender As Object, e As EventArgs) Handles WebI1MenuItem.Click
        ExecuteAppAction(AppAction.ViewWeb1)
    End Sub
    Private Sub WebI2MenuItem_Click(sender As Object, e As EventArgs) Handles WebI2MenuItem.Click
        ExecuteAppAction(AppAction.ViewWeb2)
    End Sub
    Private Sub WebI3MenuItem_Click(sender As Object, e As EventArgs) Handles WebI3MenuItem.Click
        ExecuteAppAction(AppAction.ViewWeb3)
    End Sub
    Private Sub ZoomSelectMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomSelectMenuItem.Click
        Dim zm As New dlgZoom
        zm.Owner = Me
        zm.ShowDialog()

        VsAutoZoomLock()
    End Sub

    Private Sub FinderEditTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinderEditTemplate.Click
        'if camera is color exit color display mode

        If IsCameraColor(vsCamI) Then
            vsIsColorDisplayMode = False
            vsSetColorDisplayMode()
            UpdateStatus(False)
        End If
        VsSetFinderMode(Vs.Finder.FOperationMode.EDIT_TEMPLATE)
    End Sub
    Private Sub ViewLoadRuntimeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLoadRuntimeMenuItem.Click
        LogFile.WriteLine("ViewLoadRuntimeMenuItem_Click.SetLayout " & PVOperationMode.RunTime.ToString)
        SetLayout(PVOperationMode.RunTime)
    End Sub

    Private Sub ViewLoadEditMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLoadEditMenuItem.Click
        LogFile.WriteLine("ViewLoadEditMenuItem.SetLayout " & PVOperationMode.Edit.ToString)
        SetLayout(PVOperationMode.Edit)
    End Sub

    Private Sub ViewLoadCalMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLoadCalMenuItem.Click
        LogFile.WriteLine("ViewLoadCalMenuItem.SetLayout " & PVOperationMode.Calibrate.ToString)
        SetLayout(PVOperationMode.Calibrate)
    End Sub
    Private Sub PVision_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        WinCurrentWidth = Me.Width
        WinCurrentHeight = Me.Height
        WinCurrentX = Me.Location.X
        WinCurrentY = Me.Location.Y
        VsAutoZoomLock()
    End Sub

    Private Sub VsAutoZoomLock()
        If vsZoomLock = True Then

            'SO we need to resize when changing layouts.
            If VsGlobal.vsFrameWidth <> 0 Then 'Possibly no image has loaded yet.
                Dim xSc As Single = vsWindow1.Width / VsGlobal.vsFrameWidth
                Dim ySc As Single = vsWindow1.Height / VsGlobal.vsFrameHeight
                If xSc > ySc Then
                    vsZoomFactor = ySc
                Else
                    vsZoomFactor = xSc
                End If

                vsWindow1.VsZoomFactor(vsZoomFactor)
                vsWindow1.vsPanel.AutoScroll = False
                vsWindow1.AutoScroll = False
            End If

        Else
            vsWindow1.vsPanel.AutoScroll = True
            vsWindow1.AutoScroll = True
        End If
        ZoomAutoMenuItem.Checked = vsZoomLock


    End Sub
    Private Sub SetLayout(ByVal oMode As PVOperationMode)
        'Set Layout to a specified Size and Zoom this is done when view is selected.
        'preset views.
        Dim pvLocation As System.Drawing.Point
        Dim WorkingArea As Rectangle
        Dim X As Integer
        Dim Y As Integer
        Select Case oMode
            Case PVOperationMode.Calibrate
                Me.Width = vsWidthCal
                Me.Height = vsHeightCal
                X = vsXcal
                Y = vsYCal
                LogFile.WriteLine("SetLayout.PvOperationMode.Calibrate.LoadLayout")
                If vsLayoutCal.Length = 0 Then LoadLayout(VsAppPath & VslayoutFolder & VslayoutDefaultCal) Else LoadLayout(vsLayoutCal)
                vsWindow1.VsZoomFactor(vsZoomCal)
                vsZoomFactor = vsZoomCal
            Case PVOperationMode.Edit
                Me.Width = vsWidthEdit
                Me.Height = vsHeightEdit
                X = vsXedit
                Y = vsYedit
                LogFile.WriteLine("SetLayout.PvOperationMode.Edit.LoadLayout")
                If vsLayoutEdit.Length = 0 Then LoadLayout(VsAppPath & VslayoutFolder & VsLayoutDefaultEdit) Else LoadLayout(vsLayoutEdit)
                vsWindow1.VsZoomFactor(vsZoomEdit)
                vsZoomFactor = vsZoomEdit
            Case PVOperationMode.RunTime
                Me.Width = vsWidthRun
                Me.Height = vsHeightRun
                X = vsXrun
                Y = vsYrun
                LogFile.WriteLine("SetLayout.PvOperationMode.Runtime.LoadLayout")
                If vsLayoutRun.Length = 0 Then LoadLayout(VsAppPath & VslayoutFolder & VsLayoutDefaultRun) Else LoadLayout(vsLayoutRun)
                vsWindow1.VsZoomFactor(vsZoomRun)
                vsZoomFactor = vsZoomRun
        End Select


        WorkingArea = Screen.GetWorkingArea(Me)
        pvLocation = New Point
        If X <> -1 Then
            pvLocation.X = X
        Else
            pvLocation.X = WorkingArea.Width / 2 - Me.Width / 2
        End If
        If Y <> -1 Then
            pvLocation.Y = Y
        Else
            pvLocation.Y = WorkingArea.Height / 2 - Me.Height / 2
        End If
        Me.Location = pvLocation
    End Sub
    Private Sub layoutEditMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles layoutEditMenuItem.Click
        LogFile.WriteLine("laoutEditMenuItem.SetLayout " & PVOperationMode.Edit.ToString)
        SetLayout(PVOperationMode.Edit)
        VsAutoZoomLock()

    End Sub
    Private Sub LayoutRunMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayoutRunMenuItem.Click

        LogFile.WriteLine("LayoutRunmenuItem.LoadLayout")
        SetLayout(PVOperationMode.RunTime)
        VsAutoZoomLock()

    End Sub

    Private Sub LayoutCalMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayoutCalMenuItem.Click
        SetLayout(PVOperationMode.Calibrate)
        VsAutoZoomLock()

    End Sub

    Private Sub pvRemote_RemoteCommand(ByVal Command As String, ByRef cmdData() As String, ByRef Status As Integer) Handles pvRemote.RemoteSetCommand
        Dim rca As pvRemoteCommandArgs
        Try
            rca = New pvRemoteCommandArgs
            rca.Command = Command
            rca.CmdData = cmdData
            'Any updates from the GUI are done via this routine.  As we are in a different thread an Invoke is required to
            'ensure that events are processed.
            If Me.InvokeRequired = True Then
                If Not Me.IsDisposed Then
                    Me.Invoke(New Do_RemoteCommandCallBack(AddressOf Do_RemoteCommand), rca)
                Else
                    Exit Try
                End If
            Else
                Do_RemoteCommand(rca)
            End If

            cmdData = rca.CmdData
            Status = rca.Status
            Exit Sub  'All comms are handled via do_remoteCommand

        Catch ex As ObjectDisposedException
            'No Action 
            'comm status is set below.
        End Try

        cmdData = New String() {""}
        Status = 0
    End Sub
    Private Sub Do_RemoteCommand(ByVal rc As pvRemoteCommandArgs)
        'This routine sets the app to a set location and a set look. 
        Dim locCommand As String = rc.Command
        Dim cmdData() As String = rc.CmdData
        Dim ReturnStatus As Integer
        Dim NewLoc As Point

        Select Case locCommand.ToLower
            Case "position"
                'Position Window.
                If cmdData.Length = 4 Or cmdData.Length = 2 Then
                    'Set Postion and if 4 Params, Set width and Height.
                    NewLoc = New Point(cmdData(0), cmdData(1))
                    Me.Location = NewLoc
                    If cmdData.Length = 4 Then
                        Me.Width = cmdData(2)
                        Me.Height() = cmdData(3)
                    End If
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    ReturnStatus = 0
                Else : ReDim cmdData(0)
                    cmdData(0) = ""
                    ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If
            Case "topmost"
                If cmdData.Length = 1 Then
                    'If Input is equal "1" then set to topmost
                    If cmdData(0) = "1" Then
                        Me.TopMost = True
                    Else
                        Me.TopMost = False
                    End If
                End If

            Case "displaymode"
                If cmdData.Length = 1 Then
                    Select Case cmdData(0)
                        Case "0", "closed"
                            'Showwindow Normal
                            If cmdData(0) = "0" Then
                                If Me.TopMost Then
                                    Me.NotifyIcon1_MouseDown(New Object, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
                                    Me.TopMost = True
                                Else
                                    Me.NotifyIcon1_MouseDown(New Object, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
                                End If
                            End If
                            If Me.FormBorderStyle <> FormBorderStyle.Sizable Then Me.FormBorderStyle = FormBorderStyle.Sizable
                            Me.tbMain.Visible = True
                            Me.StatusBarMain.Visible = True
                            Me.Menu = MainMenu1
                        Case "1"
                            'ShowWindow full Screen
                            Me.Show()
                            If Me.TopMost Then
                                Me.WindowState = FormWindowState.Normal
                                Me.TopMost = True
                            Else
                                Me.WindowState = FormWindowState.Normal
                            End If
                            Me.FormBorderStyle = FormBorderStyle.None
                            Me.tbMain.Visible = False
                            Me.StatusBarMain.Visible = False
                            Me.Menu = Nothing


                        Case "2"
                            'ShowWindow -FullScreen Mode 2.
                            Me.Show()
                            If Me.TopMost Then
                                Me.WindowState = FormWindowState.Normal
                                Me.TopMost = True
                            Else
                                Me.WindowState = FormWindowState.Normal
                            End If
                            Me.FormBorderStyle = FormBorderStyle.None
                            Me.tbMain.Visible = False
                            Me.StatusBarMain.Visible = False
                            Me.Menu = Nothing

                            Me.twResults.Hide()
                            Me.twProcessManager.Hide()
                            Me.twPropertyDisplay.Hide()
                            Me.twResults.Hide()
                            Me.twJog.Hide()
                            Me.twToolBox.Hide()
                            Me.twUserTools.Hide()

                        Case "3"
                            'Hide The Window
                            Me.WindowState = FormWindowState.Minimized
                            PVision_Deactivate(New Object, New EventArgs)
                        Case Else
                            ReDim cmdData(0)
                            cmdData(0) = ""
                            ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                    End Select
                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If
            Case "zoom"
                If cmdData.Length = 1 Then
                    'SetZoom
                    Dim zoom As Double
                    'ZoomFactor is not really necessary as we can determine this from the current and
                    'parent image sizes.
                    zoom = cmdData(0)
                    If zoom <= 0 Then
                        'set image to fullscreen and lock
                        vsZoomLock = True
                        VsAutoZoomLock()

                    Else
                        'If in auto set to manual
                        vsZoomLock = False

                        VsAutoZoomLock()
                        vsZoomFactor = cmdData(0)
                        vsWindow1.VsZoomFactor(vsZoomFactor)

                    End If

                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If

            Case "layout"
                LogFile.WriteLine("RemoteSetCommand.SetLayout " & cmdData(0))
                If cmdData.Length = 1 Then

                    Select Case cmdData(0).ToLower
                        Case "0", "edit"
                            SetLayout(PVOperationMode.Edit)
                        Case "1", "runtime"
                            SetLayout(PVOperationMode.RunTime)
                        Case "2", "calibrate"
                            SetLayout(PVOperationMode.Calibrate)
                        Case Else
                            ReDim cmdData(0)
                            cmdData(0) = ""
                            ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                    End Select

                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If
            Case Else
                ReturnStatus = PVCOMM.VisionServer.ErrorCodes.InvalidArguments 'Command Does not exist
        End Select
        rc.Status = ReturnStatus
        rc.CmdData = cmdData
    End Sub

    Private Sub pvRemote_RemoteLoadCommand(ByVal Command As String, ByRef cmdData() As String, ByRef Status As Integer) Handles pvRemote.RemoteLoadCommand
        Select Case Command.ToLower()
            Case "layout"
                'Load the layout,  Missing file will throw an exception.
                Dim projectFile As String
                If cmdData.Length > 0 Then
                    If cmdData.Length > 1 Then
                        projectFile = Join(cmdData, " ")
                    Else
                        projectFile = cmdData(0)
                    End If

                    Try
                        DWM.LoadLayoutFromFile(projectFile)
                        SetProtectionState()
                    Catch ex As Exception
                        ReDim cmdData(0)
                        cmdData(0) = ""
                        Status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                    End Try
                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    Status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments

                End If

            Case "project"
                Dim projectFile As String

                If cmdData.Length > 0 Then
                    If cmdData.Length > 1 Then
                        projectFile = Join(cmdData, " ")
                    Else
                        projectFile = cmdData(0)
                    End If
                    Try
                        Dim ReturnValue As LoadResults
                        vsLoadProject(projectFile, True, ReturnValue)
                        'return status of - values for load results are the same.
                        Select Case ReturnValue
                            Case LoadResults.CalFileNotFound
                                ReDim cmdData(0)
                                cmdData(0) = ""
                                Status = PVCOMM.VisionServer.ErrorCodes.LoadCalFileNotFound


                            Case LoadResults.Failed
                                ReDim cmdData(0)
                                cmdData(0) = ""
                                Status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName


                            Case LoadResults.ProjectNotSaved

                                ReDim cmdData(0)
                                cmdData(0) = ""
                                Status = PVCOMM.VisionServer.ErrorCodes.LoadProjectNotSaved

                            Case Else
                                'AllOK
                        End Select
                    Catch ex As Exception
                        ReDim cmdData(0)
                        cmdData(0) = ""
                        Status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName
                        Exit Try 'Changes status to pv_Load Failed.
                    End Try
                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    Status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If


            Case "importproject", "import"
                Dim projectFile As String

                If cmdData.Length > 0 Then
                    If cmdData.Length > 1 Then
                        projectFile = Join(cmdData, " ")
                    Else
                        projectFile = cmdData(0)
                    End If
                    Try
                        vsImportProject(projectFile, True)

                    Catch ex As Exception
                        ReDim cmdData(0)
                        cmdData(0) = ""
                        Status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName

                    End Try
                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    Status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If

            Case "image"
                Dim ImageFile As String
                If cmdData.Length > 0 Then
                    ImageFile = cmdData(0)
                    Dim fileLoad As New ObmeRel.LoadStoreImage
                    fileLoad.pcFileName = ImageFile
                    Dim retVal As Integer
                    retVal = fileLoad.LoadImageData(vsCamI.oCamImage)
                    If retVal <> 0 Then
                        Status = PVCOMM.VisionServer.ErrorCodes.Failed
                    Else
                        'Display Image
                        vsEnv.Display(vsCamI.oCamImage, 0, -1)
                        'Erase all graphics
                        vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                        Status = 0



                    End If
                Else
                    ReDim cmdData(0)
                    cmdData(0) = ""
                    Status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                End If
        End Select
    End Sub
End Class 'PVision
