' Provides the setup page of a robot calibration wizard: it connects to a controller, loads and
' starts a command server there, and records or revisits the robot's picture location.
' btnConnect_Click toggles the shared GPLCOMM link. Every button handler ends with Updateform,
' which reads GPLCOMM.IsActive to set captions and enable the robot buttons and, when connected,
' fetches the stored picture point for the current camera. VsSetForm must supply the calibration
' object before connecting or recording, since both read it.
Imports TcpGplEdit.Communications
Imports TcpGplEdit.EasyCom
Imports System.String

Public Class wzRobotCalSetup
    Inherits System.Windows.Forms.UserControl

    Public Event GplGetDialogResults(ByVal Res As DialogResult)
    ''' <summary>
    ''' Set True only while Updateform rewrites the controls, and reset to False when it returns
    ''' normally.
    ''' </summary>
    Private noUpdate As Boolean = False

    Private localCalObject As Vs.RobotCalibration

    Public Sub VsSetForm(ByVal CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
    End Sub
    ''' <summary>
    ''' Unloads the command server before dropping the link, and does nothing when no connection is
    ''' active.
    ''' </summary>
    Public Sub GplClearConnection()
        If (GPLCOMM.IsActive) Then
            PvUnloadServer()
            GPLCOMM.DisConnect()
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Runs after InitializeComponent because it writes to txtIP and other controls that must
        ' already exist.
        initForm()
    End Sub

    Private Sub initForm()
        txtIP.Text = IpAddress
        Updateform()
    End Sub

    Private Sub Updateform()
        noUpdate = True

        If (GPLCOMM.IsActive) Then
            btnConnect.Text = "Disconnect"
            lblInfo2.Enabled = True
            btnRecord.Enabled = True
            btnMove.Enabled = True

            ' Asks the controller for the picture point stored for camera vsCamNum. A null
            ' response is ignored here, while a negative reply code is reported through
            ' HandleError.
            Dim Response As PvResponse
            Dim PVCMD As New PvCommand
            PVCMD.CmdOut = "getpicture"
            PVCMD.argOut1 = vsCamNum
            Response = PVCmdSend(PVCMD)
            If (Not (Response Is Nothing)) Then
                If (Response.CmdReply < 0) Then
                    HandleError(Response)
                Else
                    Dim s1 As String = Response.ReplyData1
                    Dim PicPt As String
                    ' Only the part before the first '|' is used, split on commas, and fields 2
                    ' through 7 are joined back together. For '1,0,10,20,30,0,0,90|...' the text
                    ' box shows '10,20,30,0,0,90'. The first part must hold at least eight fields,
                    ' or the loop indexes past the array.
                    Dim s3() As String = s1.Split(CChar("|"))
                    Dim sub1() As String = s3(0).Split(CChar(","))
                    Dim sub2 As Integer
                    PicPt = ""
                    For sub2 = 0 To 5
                        PicPt = PicPt + sub1(sub2 + 2) + ","
                    Next
                    PicPt = PicPt.TrimEnd(CChar(","))
                    txtPicturePoint.Text = PicPt

                End If
            End If
        Else
            btnConnect.Text = "Connect"
            lblInfo2.Enabled = False
            btnRecord.Enabled = False
            btnMove.Enabled = False
        End If

        noUpdate = False
    End Sub

    ''' <summary>
    ''' Shows the code and first reply field for a negative reply, a communications error for a null
    ''' reply, and nothing for a zero or positive code.
    ''' </summary>
    Private Sub HandleError(ByVal PVReply As PvResponse)
        If (Not (PVReply Is Nothing)) Then
            If (PVReply.CmdReply < 0) Then
                Dim errstring As String
                errstring = PVReply.CmdReply.ToString() + ", " + PVReply.ReplyData1
                MessageBox.Show(errstring, "GPL Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Critical Communications Error", "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Try
            If Not GPLCOMM.IsActive Then
                ' DoEvents lets the 'Stand By ...' caption repaint before Connect blocks the UI
                ' thread.
                btnConnect.Text = "Stand By ..."
                Application.DoEvents()

                GPLCOMM.Connect(txtIP.Text, "1402")

                PvCmdClear()
                FTPInitialize(txtIP.Text)
                If (isConnected) Then
                    Dim gstatus As CmdStatus
                    If (localCalObject.vsCalType = Vs.RobotCalibration.CalType.CameraUpstream) Then
                        'check for belt tracking license
                        Dim memvar As Integer = 0
                        Dim errcode As Integer = ReadDataIdInt(112, 1, 1, 1, memvar)
                        ' Only the 4 bit of the returned code is tested. When it is clear, a
                        ' warning appears, but the server is still transferred and started.
                        If ((errcode And 4) <> 4) Then
                            Dim bigstr As String
                            bigstr = "The connected controller requires the 'Conveyor belt tracking license'." & Chr(13) & Chr(10)
                            bigstr = bigstr + "Please select a different calibration or install the proper license."
                            MessageBox.Show(bigstr, "Belt Tracking Not Installed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                    ' Transfer, compile and run each report their own failure, yet the next step
                    ' still runs, so a single connect can produce several messages.
                    If (PvCopyCmdServer(ParentForm.Owner) < 0) Then
                        MessageBox.Show("Robot command server transfer failed.", "Transfer Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    gstatus = GPLCOMM.CompileProject("Pv_cmd_server")
                    If (gstatus.objStatusCode < 0) Then
                        MessageBox.Show(gstatus.objStatusCode.ToString + ", " + gstatus.objStatusDesc, "Server Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    gstatus = GPLCOMM.RunProject("Pv_cmd_server", False)
                    If (gstatus.objStatusCode < 0) Then
                        MessageBox.Show(gstatus.objStatusCode.ToString + ", " + gstatus.objStatusDesc, "Server Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show("Robot command server not transfered!", "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            Else
                PvUnloadServer()
                GPLCOMM.DisConnect()
            End If

        Catch ex As Exception
            ' Any exception while connecting or starting the server drops the link, so Updateform
            ' then shows the disconnected state.
            MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GPLCOMM.DisConnect()
        End Try

        ' Runs after either branch, so the caption and enabled buttons follow GPLCOMM.IsActive
        ' after both connect and disconnect.
        Updateform()
    End Sub

    Private Sub btnRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecord.Click
        If MessageBox.Show( _
                 "Record the current location of the robot as the picture" + vbNewLine + _
                 "point?  This is the location the robot will move back to" + vbNewLine + _
                 "during the calibration process." + vbNewLine + _
                 "Okay to record this point?", _
                 "Okay to Continue?", _
                 MessageBoxButtons.YesNo, _
                 MessageBoxIcon.Asterisk) = Windows. _
                 Forms.DialogResult.Yes Then

            If (GPLCOMM.IsActive) Then
                Dim PVCMD As New PvCommand
                PVCMD.CmdOut = "recordpicture"

                ' Sends camera, robot, calibration type (as its integer value) and link as one
                ' comma list, for example '1,1,2,0'.
                PVCMD.argOut1 = vsCamNum.ToString + "," + localCalObject.vsRobot.ToString + "," + _
                    CInt(localCalObject.vsCalType).ToString + "," + localCalObject.vsCalLink.ToString

                Dim Response As PvResponse = PVCmdSend(PVCMD)
                HandleError(Response)
            Else
                MessageBox.Show("Not connected to controller", "Connection Required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        ' Refreshes even when the user answers No. After a recording, it reloads txtPicturePoint
        ' from the controller.
        Updateform()

    End Sub

    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMove.Click
        If MessageBox.Show( _
             "Move the robot back to the picture location." + vbNewLine + _
             "Okay to move to this point?", _
             "Okay to Continue?", _
             MessageBoxButtons.YesNo, _
             MessageBoxIcon.Asterisk) = Windows. _
             Forms.DialogResult.Yes Then

            If (GPLCOMM.IsActive) Then
                Dim PVCMD As New PvCommand
                PVCMD.CmdOut = "movepicture"
                ' Unlike recordpicture, only the camera number goes with this command; robot, type
                ' and link are not sent.
                PVCMD.argOut1 = vsCamNum
                Dim Response As PvResponse = PVCmdSend(PVCMD)
                HandleError(Response)
            Else
                MessageBox.Show("Not connected to controller", "Connection Required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        Updateform()
    End Sub
End Class
