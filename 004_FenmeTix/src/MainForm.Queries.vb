Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Threading

Imports Microsoft.Win32
Imports System.Math

Imports ObmeRel
Imports PreciseGraph
Imports FenmeTix.ObmeRelInterface

Imports Logging
Imports Logging.LogFile
Imports TCPGPLEDIT

Imports PVCOMM
Imports REMOTESERVER

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon

#Region "PVComm Server"

    Private Function pvComm_SystemQuery(ByVal access As PVCOMM.VisionServer.PropertyAcess, ByVal SystemObject As String, _
                               ByRef value As String, ByRef status As Integer) As Integer

        Dim retval As Integer
        Dim ret As Integer
        Dim result As LoadResults
        Dim cmd As LoadStoreImage
        Dim envinfo As VisionEnviron.EnvironInfo
        Dim camtype As Integer
        Dim i As Integer
        Dim icam As Integer
        Dim lsi As LoadStoreImage

        Dim directories() As String
        Select Case True
            Case InStr(SystemObject.ToLower, "help") = 1
                value = "help" & vbCrLf
                value = value & "info                      - returns {version},{camtype},{bufferactive1}..{bufferactive6}" & vbCrLf
                value = value & "closeproject              - closes current project" & vbCrLf
                value = value & "clearcalibration {camnum} - clears the current calibration for given camera number (1-6)" & vbCrLf
                value = value & "clearlog                  - clears the server log" & vbCrLf
                value = value & "importproject {filename}  - import specified project into current proejct" & vbCrLf
                value = value & "lastprocesstime           - returns last process execution time in seconds" & vbCrLf
                value = value & "loadproject {filename}    - load project based on filename including path on PC" & vbCrLf
                value = value & "loadimage {filename}      - load image into buffer based on filename" & vbCrLf
                value = value & "loadcal{n} {filename}     - load calibration file for given camera {n}" & vbCrLf
                value = value & "lock {true/false}         - lock or unlock PV remotely" & vbCrLf
                value = value & "mmtopixeltrans{n}         - return mm to pixel matrix for given camera {n}" & vbCrLf
                value = value & "pixeltommtrans{n}         - return pixel to mm matrix for given camera {n}" & vbCrLf
                value = value & "projectname               - return the name of the current project (no path)" & vbCrLf
                value = value & "projectpath               - return the full name of the project including the path" & vbCrLf
                value = value & "projectversion            - return the version number , version information" & vbCrLf
                value = value & "projectmodified {true/false} - read/write property of current project state" & vbCrLf
                value = value & "refreshgraphics           - same as pushing refresh button" & vbCrLf
                value = value & "saveimage{n} {filename}   - save image in buffer {n} to file" & vbCrLf
                value = value & "saveproject               - save current project back to disk" & vbCrLf
                status = 0
            Case InStr(SystemObject.ToLower, "clearlog") = 1
                pvComms.TraceClear()
                pvRemote.TraceClear()

            Case InStr(SystemObject.ToLower, "lock") = 1
                Select Case value.ToLower
                    Case "true", "-1"
                        RemoteLock()
                    Case "false", "0"
                        RemoteUnlock()
                End Select
                status = 0
                value = ""
            Case InStr(SystemObject.ToLower, "projectmodified") = 1
                If value = "" Then
                    value = VsProjectModified.ToString
                Else
                    Select Case value.ToLower
                        Case "true", "-1"
                            VsProjectModified = True
                        Case "false", "0"
                            VsProjectModified = False
                    End Select
                End If

            Case InStr(SystemObject.ToLower, "saveimage") = 1
                camtype = CInt(SystemObject.Substring(9, 1))
                If camtype >= 0 Then
                    vsSelectCamera(camtype, False, True)
                End If
                cmd = New LoadStoreImage
                cmd.pcFileName = value
                If InStr(value.ToLower, ".png") <> 0 Then
                    cmd.eFileType = LoadStoreImage.FileType.Png
                ElseIf InStr(value.ToLower, ".jpg") <> 0 Then
                    cmd.eFileType = LoadStoreImage.FileType.Jpeg
                Else
                    cmd.eFileType = LoadStoreImage.FileType.Bmp
                End If
                retval = cmd.SaveImageData(vsCamI.oCamImage)
                If retval <> 0 Then
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                Else
                    vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                    status = 0
                End If
            Case InStr(SystemObject.ToLower, "save") = 1
                ExecuteAppAction(AppAction.FileSaveProject)

                status = 0
                value = ""

            Case InStr(SystemObject.ToLower, "info") = 1
                envinfo = New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                ret = envinfo.Inq()
                If ret <> 0 Then
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                    value = "Vision Environment Information not available"
                Else
                    value = "Version:" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion & ","
                    value = value & CType(vsCameraType, VisionEnviron.AcquireHardware).ToString
                    Select Case vsCameraType
                        Case VisionEnviron.AcquireHardware.VnPWpp1e, _
                             VisionEnviron.AcquireHardware.FullBuffer

                        Case VisionEnviron.AcquireHardware.VnMWlrdrwd, _
                            VisionEnviron.AcquireHardware.VnPWlrdrwd, _
                            VisionEnviron.AcquireHardware.VnIWlrdrwd

                            For i = 1 To 6
                                value = value & "," & vsCamInfo(i).IsEnabled
                            Next
                    End Select
                End If

            Case InStr(SystemObject.ToLower, "refreshgraphic") = 1
                vsRefreshGraphics()
                status = 0

            Case InStr(SystemObject.ToLower, "loadproject") = 1
                Try
                    vsLoadProject(value, True, result)
                    Select Case result
                        Case LoadResults.Success

                        Case LoadResults.CalFileNotFound
                            status = PVCOMM.VisionServer.ErrorCodes.LoadCalFileNotFound
                        Case LoadResults.Failed
                            status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName

                        Case LoadResults.ProjectNotSaved
                            status = PVCOMM.VisionServer.ErrorCodes.LoadProjectNotSaved
                    End Select

                Catch ex As Exception
                    status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName
                End Try

            Case InStr(SystemObject.ToLower, "closeproject") = 1
                Try
                    vsCloseProject(True)
                    status = 0
                Catch ex3 As Exception
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                End Try
            Case InStr(SystemObject.ToLower, "clearcal") = 1
                Try
                    VsResetCalibration(CInt(value))
                    status = 0
                Catch ex2 As Exception
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                End Try

            Case InStr(SystemObject.ToLower, "importproject") = 1
                Try
                    vsImportProject(value, True)

                Catch ex4 As Exception
                    status = PVCOMM.VisionServer.ErrorCodes.InvalidProjectName
                End Try

            Case InStr(SystemObject.ToLower, "loadimage") = 1
                lsi = New LoadStoreImage
                lsi.pcFileName = value
                retval = lsi.LoadImageData(vsCamI.oCamImage)
                If retval <> 0 Then
                    status = PVCOMM.VisionServer.ErrorCodes.Failed
                Else
                    vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                    status = 0
                End If

            Case InStr(SystemObject.ToLower, "loadcal") = 1
                icam = CInt(SystemObject.Substring(7, 1))
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    value = vsCurrentCalFile(icam)
                Else
                    vsCurrentCalFile(icam) = value
                    retval = VsGlobal.FileLoadRobotCalibration(Me, "", vsCurrentCalFile(icam), icam, False, True, True)
                    If retval <> 0 Then
                        status = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                    End If
                End If

            Case InStr(SystemObject.ToLower, "mmtopixeltrans") = 1
                icam = CInt(SystemObject.Substring(14, 1))
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    value = GetCamCalTrans(1, icam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case InStr(SystemObject.ToLower, "pixeltommtrans") = 1
                icam = CInt(SystemObject.Substring(14, 1))
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    value = GetCamCalTrans(0, icam)
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case InStr(SystemObject.ToLower, "mmtopixel") = 1
                icam = CInt(SystemObject.Substring(9, 1))

            Case InStr(SystemObject.ToLower, "pixeltomm") = 1
                icam = CInt(SystemObject.Substring(9, 1))

            Case InStr(SystemObject.ToLower, "projectpath") = 1
                If access = PVCOMM.VisionServer.PropertyAcess.read Then

                    value = vsCurrentProject
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case InStr(SystemObject.ToLower, "projectversion") = 1
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    value = vsVersion & "," & vsVersionInfo & "," & vsVersionLastUpdated
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If
            Case InStr(SystemObject.ToLower, "lastprocesstime") = 1
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    value = Format(vsLastProcessTime, "0.0000")
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                    value = ""
                End If
            Case InStr(SystemObject.ToLower, "project") = 1
                If access = PVCOMM.VisionServer.PropertyAcess.read Then
                    If vsCurrentProject.Length <> 0 Then
                        directories = vsCurrentProject.Split("\"c, "/"c)
                        value = directories((directories.Length - 1))
                    Else
                        value = "*Untitled*"
                    End If
                Else
                    status = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                End If

            Case Else
                Dim args As String() = value.Split(","c)
                pvRemote_RemoteCommand(SystemObject.ToLower, args, retval)
                status = retval

        End Select
        UpdateStatus(False)
        Return retval
    End Function

    Private Function GetCamCalTrans(ByVal mode As Integer, ByVal CamIdx As Integer) As String
        Dim i As Integer
        Dim camImg As CamImage
        Dim CamId As Integer
        Dim transText As String
        Dim camib As CamImage.CamImageInfo

        'Save Image information
        camib = New CamImage.CamImageInfo(vsCamI.oCamImage)

        CamId = CamIdx
        transText = ""
        camImg = vsCamBuffer(CamId)
        camib = New CamImage.CamImageInfo(camImg.oCamImage)
        camib.Inq()
        Select Case mode
            'camera pixel to mm
            Case 0
                For i = 0 To 2
                    transText = transText & CSng(camib.dPixelToMM(i, 0)).ToString & ", " & CSng(camib.dPixelToMM(i, 1)).ToString & ", " & CSng(camib.dPixelToMM(i, 2)).ToString & ", "
                Next
                transText = transText.TrimEnd(","c, " "c)

            Case 1
                For i = 0 To 2
                    transText = transText & CSng(camib.dMMToPixel(i, 0)).ToString & ", " & CSng(camib.dMMToPixel(i, 1)).ToString & ", " & CSng(camib.dMMToPixel(i, 2)).ToString & ", "
                Next
                transText = transText.TrimEnd(","c, " "c)
        End Select
        Return transText
    End Function
    Private Function GetRobCalTrans(ByVal mode As Integer, ByVal CamIdx As Integer) As String
        Dim i As Integer
        Dim transText As String = ""
        Select Case mode
            'robot pixel to mm
            Case 0
                For i = 0 To 3
                    transText = transText _
                        & CSng(vsRobotCalibI(CamIdx).VisionToRobotTrans(i, 0)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).VisionToRobotTrans(i, 1)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).VisionToRobotTrans(i, 2)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).VisionToRobotTrans(i, 3)) & ", "
                Next
                transText = transText.TrimEnd(","c, " "c)

            Case 1
                For i = 0 To 3
                    transText = transText _
                        & CSng(vsRobotCalibI(CamIdx).RobotToVisionTrans(i, 0)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).RobotToVisionTrans(i, 1)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).RobotToVisionTrans(i, 2)) & ", " _
                        & CSng(vsRobotCalibI(CamIdx).RobotToVisionTrans(i, 3)) & ", "
                Next
                transText = transText.TrimEnd(","c, " "c)
        End Select
        Return transText
    End Function


    Private Sub pvComm_PropertyQuery(ByVal Access As PVCOMM.VisionServer.PropertyAcess, ByVal ToolName As String, ByRef Value As String, ByRef Status As Integer) Handles pvComms.PropertyQuery, pvRemote.PropertyQuery
        Dim cmd As String
        Dim tool As String
        Dim istool As Boolean

        Dim StringSeparators() As Char = {"."c}
        Dim name_words As String() = ToolName.Split(StringSeparators)
        Dim pvtool As IVisionTool

        istool = False
        tool = name_words(0)
        cmd = name_words(1)
        Select Case tool.ToLower
            Case "system"
                pvComm_SystemQuery(Access, cmd.ToLower, Value, Status)
            Case "camcal"
                pvComm_CamCalQuery(Access, cmd.ToLower, Value, Status)

            Case Else
                For Each pvtool In vsToolList
                    If pvtool.Name.ToLower = tool.ToLower Then
                        istool = True
                        Exit For
                    End If

                Next
                If istool Then
                    Select Case cmd.ToLower
                        Case "xpos"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.xPos
                            Else
                                pvtool.xPos = Value
                            End If

                        Case "ypos"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.yPos
                            Else
                                pvtool.yPos = Value
                            End If

                        Case "width"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.width
                            Else
                                pvtool.width = Value
                            End If

                        Case "height"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.height
                            Else
                                pvtool.height = Value
                            End If

                        Case "angle"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.angle
                            Else
                                pvtool.angle = Value
                            End If

                        Case "angleoffset", "offsetangle"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.AngleOffset
                            Else
                                pvtool.AngleOffset = Value
                            End If
                        Case "relangle"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.relAngle
                            Else
                                pvtool.relAngle = Value
                            End If


                        Case "relxpos"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.relXpos
                            Else
                                pvtool.relXpos = Value
                            End If

                        Case "relypos"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.relYpos

                            Else
                                pvtool.relYpos = Value
                            End If

                        Case "xoffset", "offsetx"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.xOffset
                            Else
                                pvtool.xOffset = Value
                            End If

                        Case "yoffset", "offsety"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.yOffset

                            Else
                                pvtool.yOffset = Value
                            End If

                        Case "showresults"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.ShowResults
                            Else
                                pvtool.ShowResults = CInt(Value)
                            End If

                        Case "inspectmax"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.InspectMax
                            Else
                                pvtool.InspectMax = CSng(Value)
                            End If

                        Case "inspectmin"
                            If Access = PVCOMM.VisionServer.PropertyAcess.read Then
                                Value = pvtool.InspectMin

                            Else
                                pvtool.InspectMin = CSng(Value)
                            End If

                        Case Else
                            Status = pvtool.PropertyQuery(Access, cmd.ToLower(), Value)

                    End Select

                Else
                    Status = PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
                End If
        End Select
    End Sub

#End Region

    Private Sub FileInitCameraConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileInitCameraConnect.Click
        ExecuteAppAction(AppAction.FileReInitCamera)
    End Sub

    Private Sub FileLockMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileLockMenuItem.Click
        ExecuteAppAction(AppAction.FileLock)
    End Sub

    Private Sub PVision_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If vsMinToTray Then
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Hide()
                If Me.Text.Length > 63 Then
                    NotifyIcon1.Text = Me.Text.Substring(0, 63)
                Else
                    NotifyIcon1.Text = Me.Text
                End If
                NotifyIcon1.Visible = True

            End If
        End If
    End Sub

    Private Sub PVision_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Try

            vsEnv.Dispose()
            VisionEnviron.mterminate()
        Catch ex As Exception
            LogFile.WriteLine(ex.Message)
        End Try


    End Sub

    Private Sub FileImportVisionProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileImportVisionProjectMenuItem.Click
        ExecuteAppAction(AppAction.FileImportProject)
    End Sub

    Private Sub ZoomAutoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomAutoMenuItem.Click
        If vsZoomLock = False Then
            vsZoomLock = True
        Else
            vsZoomLock = False
        End If
        ZoomAutoMenuItem.Checked = vsZoomLock
        VsAutoZoomLock()
    End Sub


    Private Sub RefreshBufferMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshBufferMenuItem.Click
        vsEnv.Display(vsCamI.oCamImage, 0, -1)
        Me.Invalidate()
    End Sub

    Private Sub NotifyIcon1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDown

        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.TopMost = True
        Me.TopMost = False
        If isFirstMaximize = True Then
            isFirstMaximize = False
            CenterForm()
        End If
        ExecuteAppAction(AppAction.RefreshBuffer)
    End Sub

    Private Sub CenterForm()
        Dim workArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(Me)

        Dim temp As Point
        temp.X = CInt(workArea.X + (workArea.Width / 2) - ((Me.Width / 2)))
        temp.Y = CInt(workArea.Y + (workArea.Height / 2) - ((Me.Height / 2)))
        Me.Location = temp
    End Sub

    Private Sub DebugShowVisionToolLinkMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DebugShowVisionToolLinkMenuItem.Click
        Dim rep As New dlgVisionToolLinkReport
        rep.Owner = Me
        rep.Show()
    End Sub
End Class
