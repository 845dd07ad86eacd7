' Lets the operator connect to a robot controller, start a command server on it, and record or
' revisit a per-camera picture location used during calibration. Updateform is the one place that
' matches the controls to GPLCOMM.IsActive and the vsAutoMoveRobot and vsAutoFreeRobot globals,
' and the connect, record and move handlers all end by calling it. Connecting runs a fixed
' sequence: open the GPL link, PvCmdClear, FTPInitialize, copy the server, then compile and run
' "Pv_cmd_server". After that, commands go through PVCmdSend. The dialog is never disposed:
' closing, OK and Cancel hide it and raise GplGetDialogResults.
Imports TcpGplEdit

Public Class dlgRobotCalSetup

#Region " Dialog Start "

    ''' <summary>
    ''' Stays True while Updateform sets the checkboxes from code, so their CheckedChanged handlers
    ''' exit early. Without it, each refresh would write the globals back and call Updateform again.
    ''' </summary>
    Private noUpdate As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Call initForm()

    End Sub

    Private Sub initForm()

        ' The IP box is filled from ModuleGlobal.IpAddress only at construction. The connect
        ' handler reads txtIP.Text, so edits here are used for connecting but are not written back
        ' to the global.
        txtIP.Text = ModuleGlobal.IpAddress
        Updateform()

    End Sub

    Private Sub Updateform()

        ' Must be set before assigning Checked below and cleared at the end, or the CheckedChanged
        ' handlers would run during the refresh.
        noUpdate = True

        chkAutoMove.Checked = vsAutoMoveRobot
        chkAutoFree.Checked = vsAutoFreeRobot

        If GPLCOMM.IsActive Then

            btnConnect.Text = "Disconnect"
            btnOk.Enabled = True
            chkAutoMove.Enabled = True
            chkAutoFree.Enabled = True

            'Je suis connecte'
            If chkAutoMove.Checked Then
                ' Record and Move are offered only when connected and auto-move is checked.
                lblInfo2.Enabled = True
                btnRecord.Enabled = True
                btnMove.Enabled = True
            Else
                lblInfo2.Enabled = False
                btnRecord.Enabled = False
                btnMove.Enabled = False
            End If

            'Get Picture points'
            Dim CmdPgl As New ModulePvCmdServer.PvCommand
            ' Reads the stored picture point for the camera in vsCamNum. On a negative CmdReply
            ' the error is shown and the text box keeps its previous value. A Nothing reply is
            ' ignored here, unlike in HandleError.
            CmdPgl.CmdOut = "getpicture"
            CmdPgl.argOut1 = CStr(vsCamNum)
            Dim RepPgl As ModulePvCmdServer.PvResponse = ModulePvCmdServer.PVCmdSend(CmdPgl)
            If Not RepPgl Is Nothing Then
                If RepPgl.CmdReply < 0 Then
                    HandleError(RepPgl)
                Else
                    txtPicturePoint.Text = RepPgl.ReplyData1
                End If
            End If

        Else

            ' When disconnected, every robot action and OK are disabled, leaving Connect and
            ' Cancel.
            chkAutoFree.Enabled = False
            btnConnect.Text = "Connect"
            chkAutoMove.Enabled = False
            lblInfo2.Enabled = False
            btnRecord.Enabled = False
            btnOk.Enabled = False
            btnMove.Enabled = False
        End If

        noUpdate = False

    End Sub

    ''' <summary>
    ''' Shows the code and ReplyData1 for a negative CmdReply, or a generic error for Nothing. A
    ''' reply of zero or more shows nothing, so callers can pass every reply through it.
    ''' </summary>
    Private Sub HandleError(ByVal PVReply As ModulePvCmdServer.PvResponse)

        If Not PVReply Is Nothing Then
            If PVReply.CmdReply < 0 Then
                Dim message As String = CStr(PVReply.CmdReply) & ", " & PVReply.ReplyData1
                MessageBox.Show(message, "GPL Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Critical Communications Error", "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

#End Region

#Region " Buttons "

    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click

        Try

            If GPLCOMM.IsActive = False Then

                'Start the connection'
                btnConnect.Text = "Stand By ..."
                ' Lets the "Stand By ..." caption repaint before Connect blocks the UI thread.
                Application.DoEvents()
                ' The port is fixed at "1402" and the address comes from the text box.
                Call GPLCOMM.Connect(txtIP.Text, "1402")

                'Clear language files'
                PvCmdClear()

                'Setup connection'
                FTPInitialize(txtIP.Text)

                'Setup server'
                If isConnected Then

                    'Copy command server to GPLFILES folder'
                    If PvCopyCmdServer(Me) < 0 Then MessageBox.Show("Robot command server transfer failed.", "Transfer Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    'Start command server'
                    Dim GplResult As Communications.CmdStatus

                    ' Each failure is reported but the sequence goes on, so RunProject is still
                    ' attempted after a failed compile.
                    GplResult = GPLCOMM.CompileProject("Pv_cmd_server")
                    If GplResult.objStatusCode < 0 Then
                        MessageBox.Show(CStr(GplResult.objStatusCode) & ", " & GplResult.objStatusDesc, "Server Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    GplResult = GPLCOMM.RunProject("Pv_cmd_server", False)
                    If GplResult.objStatusCode < 0 Then
                        MessageBox.Show(CStr(GplResult.objStatusCode) & ", " & GplResult.objStatusDesc, "Server Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Else
                    MessageBox.Show("Robot command server not transfered!", "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Else
                ' The command server is unloaded while the link is still open, and then the link
                ' is closed.
                PvUnloadServer()
                GPLCOMM.DisConnect()
            End If

        Catch ex As Exception
            ' Any exception during connect or disconnect is shown and the link is forced closed,
            ' so the refresh below shows the disconnected state.
            MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call GPLCOMM.DisConnect()
        End Try

        ' Runs whether or not the connection succeeded, so the buttons follow the real
        ' GPLCOMM.IsActive.
        Call Updateform()

    End Sub

    Private Sub btnRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecord.Click

        'Get confirmation'
        Dim sMsg As String = "Record the current location of the robot as the picture" & vbCrLf
        sMsg = sMsg & "point?  This is the location the robot will move back to" & vbCrLf
        sMsg = sMsg & "during the calibration process." & vbCrLf
        sMsg = sMsg & "Okay to record this point?"
        ' Nothing is sent unless the user answers Yes. The command acts on the camera number in
        ' vsCamNum.
        If MessageBox.Show(sMsg, "Okay to Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

            'Record the point
            If GPLCOMM.IsActive Then
                Dim CmdPgl As New ModulePvCmdServer.PvCommand
                CmdPgl.CmdOut = "recordpicture"
                CmdPgl.argOut1 = CStr(vsCamNum)
                Dim RepPgl As ModulePvCmdServer.PvResponse = ModulePvCmdServer.PVCmdSend(CmdPgl)
                Call HandleError(RepPgl)
            Else
                MessageBox.Show("Not connected to controller", "Connection Required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        ' Updateform also re-reads the picture point, so the text box shows the value just
        ' recorded.
        Call Updateform()

    End Sub

    Private Sub chkAutoMove_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoMove.CheckedChanged

        If noUpdate Then Exit Sub

        ' Stores the choice in the global, then refreshes so Record and Move follow it.
        vsAutoMoveRobot = chkAutoMove.Checked
        Call Updateform()

    End Sub

    Private Sub chkAutoFree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoFree.CheckedChanged

        If noUpdate Then Exit Sub

        ' Stores the choice in the global. The refresh keeps the controls in step.
        vsAutoFreeRobot = chkAutoFree.Checked
        Call Updateform()

    End Sub

    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMove.Click

        'Get confirmation'
        Dim sMsg As String = "Move the robot back to the picture location." & vbCrLf
        sMsg = sMsg & "Okay to move to this point?"
        If MessageBox.Show(sMsg, "Okay to Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

            'Move to the point'
            If GPLCOMM.IsActive Then
                Dim CmdPgl As New ModulePvCmdServer.PvCommand
                CmdPgl.CmdOut = "movepicture"
                CmdPgl.argOut1 = CStr(vsCamNum)
                Dim RepPgl As ModulePvCmdServer.PvResponse = ModulePvCmdServer.PVCmdSend(CmdPgl)
                Call HandleError(RepPgl)
            Else
                MessageBox.Show("Not connected to controller", "Connection Required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        ' Refreshes the controls and the displayed picture point after the move attempt.
        Call Updateform()

    End Sub

#End Region

#Region " Dialog Handler "

    Private Sub dlgRobotCalSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub dlgRobotCalSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        '*** INFO: Cancel the actual closing, just hide the dialog
        e.Cancel = True
        ' Because the close is cancelled, the same instance can be shown again. Listeners treat
        ' closing the window as Cancel.
        Me.Hide()

        RaiseEvent GplGetDialogResults(DialogResult.Cancel)

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        '*** INFO: Don't let it close, just hide the dialog
        DialogResult = DialogResult.OK
        ' The dialog is hidden rather than closed, so the result is also passed on through
        ' GplGetDialogResults.
        Me.Hide()

        RaiseEvent GplGetDialogResults(DialogResult.OK)

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        '*** INFO: Don't let it close, just hide the dialog
        DialogResult = DialogResult.Cancel
        Me.Hide()

        RaiseEvent GplGetDialogResults(DialogResult.Cancel)

    End Sub

    ''' <summary>
    ''' Raised on each hide path (OK, Cancel or window close) with the outcome, so the owner can
    ''' learn the result even when the dialog was shown modeless.
    ''' </summary>
    Public Event GplGetDialogResults(ByVal Res As DialogResult)

#End Region

End Class
