''' <summary>
''' Jog dialog that reads and writes controller data IDs through GplComm. TimerAutoUpdate polls
''' status every 500 ms, and TimerJog repeats the jog command every 200 ms while a jog button is
''' held.
''' </summary>
Public Class dlgJog

#Region "Variables"
    Private GplComm As TcpGplEdit.Communications

    ''' <summary>
    ''' Starts False, so the first tick with an active link counts as a change and rebuilds the
    ''' form.
    ''' </summary>
    Private gplLastState As Boolean = False

    'last jog mode set
    Private Enum jMode
        unknown = -1
        Idle = 0
        Joint = 1
        World = 2
        Tool = 3
        Free = 4
    End Enum

    Private gplLastJogMode As jMode = jMode.unknown
    'last jog mode fetched from the controller

    Private gplJogModeActive As Integer = -1
    'determines when the comp,tool,world,mode was re written by the controller
    'this is used to locate when to change that Jog Modes GUI Display

    Private gplRob As Integer = 1
    Private pState() As String
    Private pColor() As Color
    Private gplAutoJogSpeed As Integer = 0
#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateForm()
        ' Runs after UpdateForm. With GplComm still Nothing, UpdateForm only disables controls and
        ' never reads pState.
        initStates()
    End Sub

#Region "SharedTotal"
    ''' <summary>
    ''' Must run before GplRefresh or any timer tick, since those use GplComm without a Nothing
    ''' check.
    ''' </summary>
    Public Sub GplInitComm(ByVal CommObj As TcpGplEdit.Communications)
        GplComm = CommObj
        TimerAutoUpdate.Enabled = True
    End Sub

    Public Sub GplRefresh()
        UpdateForm()
        If (GplComm.IsActive) Then
            TimerAutoUpdate.Enabled = True
        Else
            TimerAutoUpdate.Enabled = False
        End If
    End Sub

    Private Sub UpdateForm()
        If (Not (GplComm Is Nothing) AndAlso GplComm.IsActive) Then
            Dim Ctl As Control
            For Each Ctl In Me.Controls
                Ctl.Enabled = True
            Next

            'Update Robot Select box
            Dim robCount As Integer
            Dim Stt As Integer
            cbRobotSelect.Items.Clear()
            ' A failed read returns "0", which leaves the robot list empty.
            robCount = CInt(ReadDataId(111, 0, 0, 0, Stt))
            Dim z As Integer
            For z = 1 To robCount
                cbRobotSelect.Items.Add("Robot " & z)
            Next
            If cbRobotSelect.Items.Count > 0 Then
                cbRobotSelect.SelectedIndex = 0
            End If
            ' Set explicitly because an empty list raises no SelectedIndexChanged event.
            gplRob = 1
        Else
            Dim Ctl As Control
            For Each Ctl In Me.Controls
                Ctl.Enabled = False
            Next
            cbRobotSelect.Items.Clear()
            cbRobotSelect.Text = "N/A"
        End If
        UpdateJogInfo()
        'Update Current Jog Speed
        lblJogSpeed.Text = "Jog Speed: " & tbSpeed.Value
    End Sub

    'the timers are frequency pulses that get kill signals
    'right here, if the link breaks then we pass in here
    'and turn off the timers.

    Private Sub UpdateJogInfo()
        If (GplComm Is Nothing) Then Return
        Dim Stt As Integer
        Dim robCount As Integer
        If (GplComm.IsActive) Then
            'Update GPL Robot name to display here
            Dim robName As String
            robName = ReadDataId(2002, Me.gplRob, 0, 0, Stt)
            lblName.Text = robName

            robCount = CInt(ReadDataId(2000, Me.gplRob, 0, 0, Stt))
            'determines if the GPL program is to be updating the GUI based
            'loosely on the state machine of the controller
            If (Me.gplJogModeActive = 0) Then
                btnComp.FlatStyle = FlatStyle.Standard
                btnWorld.FlatStyle = FlatStyle.Standard
                btnTool.FlatStyle = FlatStyle.Standard
                btnFree.FlatStyle = FlatStyle.Standard
                btnJoint.FlatStyle = FlatStyle.Standard
                btnComp.BackColor = Color.RoyalBlue
                btnWorld.BackColor = Color.RoyalBlue
                btnTool.BackColor = Color.RoyalBlue
                btnFree.BackColor = Color.RoyalBlue
                btnJoint.BackColor = Color.RoyalBlue
                lbSelectAxis.Items.Clear()
                lbSelectAxis.Items.Add("Select Jog Mode")
            Else
                ' The active mode's button is drawn flat, and blue except for Idle, which is shown
                ' on the Computer button by flat style only.
                Select Case gplLastJogMode
                    Case jMode.Free
                        btnComp.FlatStyle = FlatStyle.Standard
                        btnWorld.FlatStyle = FlatStyle.Standard
                        btnTool.FlatStyle = FlatStyle.Standard
                        btnFree.FlatStyle = FlatStyle.Flat
                        btnJoint.FlatStyle = FlatStyle.Standard

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.RoyalBlue
                        btnTool.BackColor = Color.RoyalBlue
                        btnFree.BackColor = Color.Blue
                        btnJoint.BackColor = Color.RoyalBlue
                    Case jMode.Idle
                        btnComp.FlatStyle = FlatStyle.Flat
                        btnWorld.FlatStyle = FlatStyle.Standard
                        btnTool.FlatStyle = FlatStyle.Standard
                        btnFree.FlatStyle = FlatStyle.Standard
                        btnJoint.FlatStyle = FlatStyle.Standard

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.RoyalBlue
                        btnTool.BackColor = Color.RoyalBlue
                        btnFree.BackColor = Color.RoyalBlue
                        btnJoint.BackColor = Color.RoyalBlue
                    Case jMode.Joint
                        btnComp.FlatStyle = FlatStyle.Standard
                        btnWorld.FlatStyle = FlatStyle.Standard
                        btnTool.FlatStyle = FlatStyle.Standard
                        btnFree.FlatStyle = FlatStyle.Standard
                        btnJoint.FlatStyle = FlatStyle.Flat

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.RoyalBlue
                        btnTool.BackColor = Color.RoyalBlue
                        btnFree.BackColor = Color.RoyalBlue
                        btnJoint.BackColor = Color.Blue
                    Case jMode.Tool
                        btnComp.FlatStyle = FlatStyle.Standard
                        btnWorld.FlatStyle = FlatStyle.Standard
                        btnTool.FlatStyle = FlatStyle.Flat
                        btnFree.FlatStyle = FlatStyle.Standard
                        btnJoint.FlatStyle = FlatStyle.Standard

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.RoyalBlue
                        btnTool.BackColor = Color.Blue
                        btnFree.BackColor = Color.RoyalBlue
                        btnJoint.BackColor = Color.RoyalBlue
                    Case jMode.unknown
                        btnComp.FlatStyle = FlatStyle.Standard
                        btnWorld.FlatStyle = FlatStyle.Standard
                        btnTool.FlatStyle = FlatStyle.Standard
                        btnFree.FlatStyle = FlatStyle.Standard
                        btnJoint.FlatStyle = FlatStyle.Standard

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.RoyalBlue
                        btnTool.BackColor = Color.RoyalBlue
                        btnFree.BackColor = Color.RoyalBlue
                        btnJoint.BackColor = Color.RoyalBlue
                    Case jMode.World
                        btnComp.FlatStyle = FlatStyle.Standard
                        btnWorld.FlatStyle = FlatStyle.Flat
                        btnTool.FlatStyle = FlatStyle.Standard
                        btnFree.FlatStyle = FlatStyle.Standard
                        btnJoint.FlatStyle = FlatStyle.Standard

                        btnComp.BackColor = Color.RoyalBlue
                        btnWorld.BackColor = Color.Blue
                        btnTool.BackColor = Color.RoyalBlue
                        btnFree.BackColor = Color.RoyalBlue
                        btnJoint.BackColor = Color.RoyalBlue
                End Select

                Select Case gplLastJogMode 'last jog mode fetched from the controller
                    Case jMode.Idle
                        lbSelectAxis.Items.Clear()
                        lbSelectAxis.Items.Add("Select Jog Mode")
                    ' Joints are listed 1 to robCount, where robCount is the value of ID 2000 for
                    ' the selected robot.
                    Case jMode.Free, jMode.Joint	'if it is free or joint mode - we populate the listbox with joints
                        lbSelectAxis.Items.Clear()
                        Dim i As Integer
                        For i = 0 To robCount - 1
                            lbSelectAxis.Items.Add("Joint " & i + 1)
                        Next i
                    ' This order maps list indexes 0 to 5 onto axis values 1 to 6 written to ID
                    ' 622.
                    Case jMode.World, jMode.Tool 'if it is world or tool frame jog - populate axix or rotational move        
                        lbSelectAxis.Items.Clear()
                        lbSelectAxis.Items.Add("X motion")
                        lbSelectAxis.Items.Add("Y motion")
                        lbSelectAxis.Items.Add("Z motion")
                        lbSelectAxis.Items.Add("X rotation")
                        lbSelectAxis.Items.Add("Y rotation")
                        lbSelectAxis.Items.Add("Z rotation")
                    Case jMode.unknown
                        lbSelectAxis.Items.Clear()
                        lbSelectAxis.Items.Add("N/A")
                End Select
            End If
        Else
            lblName.Text = "N/A"
        End If
    End Sub

    Private Sub UpdateStatus()
        ' Any exception here quietly abandons the rest of the update, so later labels keep their
        ' previous values.
        Try
            If GplComm.IsActive Then
                Dim Stt As Integer
                Dim Value As String
                ' ID 3506 must return at least six comma separated values because Values(5) is
                ' read. On a failed read the value is "0", so Values(1) throws and the rest of
                ' this update is skipped.
                Value = ReadDataId(3506, Me.gplRob, 0, 0, Stt)
                Dim Values() As String
                Values = Value.Split(","c)
                Dim i As Integer
                For i = 0 To Values.Length - 1
                    Dim f As Single
                    f = CSng(Values(i))
                    ' For example 123.45678 shows as "123.457" and 5 shows as "5". CSng and Format
                    ' follow the current culture.
                    Values(i) = Format(f, "0.###")
                Next
                lblXpos.Text = "X:" & Values(0) & " "
                lblYpos.Text = "Y:" & Values(1) & " "
                lblZpos.Text = "Z:" & Values(2) & " "
                lblRollPos.Text = "Roll:" & Values(5)

                ' Bit mask: bit 0 is X, bit 1 is Y, bit 2 is Z and bit 3 is Roll. For example, 5
                ' highlights X and Z.
                Dim moved As Integer = ReadDataIdInt(3525, Me.gplRob, 0, 0, Stt)

                If (moved And &H1) = 1 Then
                    lblXpos.BackColor = Color.LightYellow
                Else
                    lblXpos.BackColor = Color.LightGray
                End If
                If (moved And &H2) = 2 Then
                    lblYpos.BackColor = Color.LightYellow
                Else
                    lblYpos.BackColor = Color.LightGray
                End If
                If (moved And &H4) = 4 Then
                    lblZpos.BackColor = Color.LightYellow
                Else
                    lblZpos.BackColor = Color.LightGray
                End If
                If (moved And &H8) = 8 Then
                    lblRollPos.BackColor = Color.LightYellow
                Else
                    lblRollPos.BackColor = Color.LightGray
                End If

                'Update state machine status
                Dim gplState As Integer
                ' The state code indexes pState and pColor, which only cover 0 to 60. A code
                ' outside that range throws, and the Catch then skips the jog mode checks below. A
                ' code with no entry gives Nothing text and an empty color.
                gplState = ReadDataIdInt(234, Me.gplRob, 0, 0, Stt)
                If Stt = 0 Then
                    lblPowerStt.Text = pState(gplState)
                    lblPowerStt.BackColor = pColor(gplState)
                Else
                    lblPowerStt.Text = ""
                    lblPowerStt.BackColor = Color.LightGray
                End If
                'see if the jog mode has been changed by the controller
                Dim tempIdx As Integer
                ' A change in ID 215 rereads the frame from ID 621 and redraws. The separate 621
                ' check below catches frame changes made while 215 stays the same.
                tempIdx = ReadDataIdInt(215, 0, 0, 0, Stt)
                If (tempIdx <> Me.gplJogModeActive) Then
                    Me.gplJogModeActive = tempIdx
                    gplLastJogMode = CType(ReadDataIdInt(621, 0, 0, 0, Stt), jMode)
                    UpdateJogInfo()
                End If
                'see if we have to update because the frame has changed
                tempIdx = ReadDataIdInt(621, 0, 0, 0, Stt)
                'changed
                If (tempIdx <> gplLastJogMode) Then
                    gplLastJogMode = CType(tempIdx, jMode)
                    UpdateJogInfo()
                End If
            Else
                lblXpos.Text = "N/A"
                lblYpos.Text = "N/A"
                lblZpos.Text = "N/A"
                lblRollPos.Text = "N/A"

                lblXpos.BackColor = Color.LightGray
                lblYpos.BackColor = Color.LightGray
                lblZpos.BackColor = Color.LightGray
                lblRollPos.BackColor = Color.LightGray

                lblPowerStt.Text = "N/A"
                lblPowerStt.BackColor = Color.LightGray

            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' UpdateForm clears and refills the robot list, which resets the chosen robot. It therefore
    ''' runs only when the link state changes, while the status poll runs on every 500 ms tick.
    ''' </summary>
    Private Sub TimerAutoUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoUpdate.Tick
        If GplComm.IsActive <> gplLastState Then
            gplLastState = GplComm.IsActive
            UpdateForm()
        End If
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Indexes are the state codes read from ID 234. Codes with no entry, such as 13, 14, 16 to 19
    ''' and 32 to 60, stay Nothing.
    ''' </summary>
    Private Sub initStates()
        ReDim pState(60)
        ReDim pColor(60)
        pState(0) = "System initializing" : pColor(0) = Color.White
        pState(1) = "Fatal error" : pColor(1) = Color.Red
        pState(2) = "Restarting" : pColor(2) = Color.White
        pState(3) = "Turning off power" : pColor(3) = Color.Yellow
        pState(4) = "Turning off power" : pColor(4) = Color.Yellow
        pState(5) = "Off: fault occurred" : pColor(5) = Color.Red
        pState(6) = "Off: switch off wait" : pColor(6) = Color.White
        pState(7) = "Off: switch on wait" : pColor(7) = Color.White
        pState(8) = "Enabling power #1" : pColor(8) = Color.Yellow
        pState(9) = "Commutating motors" : pColor(9) = Color.Yellow
        pState(10) = "Enabling power #2" : pColor(10) = Color.Yellow
        pState(11) = "On: auto mode wait" : pColor(11) = Color.Aqua
        pState(12) = "On: auto mode run" : pColor(12) = Color.LightGreen
        pState(15) = "E-stop asserted" : pColor(15) = Color.Red
        pState(20) = "GPL ready" : pColor(20) = Color.Aqua
        pState(21) = "GPL executing" : pColor(21) = Color.LightGreen
        pState(22) = "MotionBlocks exec" : pColor(22) = Color.LightGreen
        pState(23) = "AIO velocity exec " : pColor(23) = Color.LightGreen
        pState(24) = "AIO torque exec   " : pColor(24) = Color.LightGreen
        pState(25) = "Master/slave exec" : pColor(25) = Color.LightGreen
        pState(26) = "CAN net executing" : pColor(26) = Color.LightGreen
        pState(27) = "CAN serial exec" : pColor(27) = Color.LightGreen
        pState(28) = "Robot Homing" : pColor(28) = Color.Yellow
        pState(29) = "Jog Mode Active" : pColor(29) = Color.Yellow
        pState(30) = "Ext traj exec" : pColor(30) = Color.LightGreen
        pState(31) = "MCP Active" : pColor(31) = Color.White
    End Sub

#End Region

#Region "GPL Read/Write"
    ''' <summary>
    ''' When the link is down this returns 0 and leaves Stt as the caller passed it. UpdateStatus
    ''' calls it only while the link is active.
    ''' </summary>
    Public Function ReadDataIdInt(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Integer
        If (GplComm.IsActive = False) Then

        Else
            Try
                Dim DataObj As New TcpGplEdit.Communications.DataIDObj
                DataObj.objDataID = DataID
                DataObj.objDataUnit1 = Unit1
                DataObj.objDataUnit2 = Unit2
                DataObj.objArrayIdx = ArrayIdx
                GplComm.DataIdGet(DataObj)
                Stt = 0
                ' A value that CInt cannot convert is reported like a failed read, with Stt set to
                ' -999 and a result of 0.
                Return CInt(DataObj.objDataValue)
            Catch ex As Exception
                Stt = -999
                Return 0
            End Try
        End If
    End Function

    Public Function ReadDataIdSng(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Single
        If (GplComm.IsActive = False) Then

        Else
            Try
                Dim DataObj As New TcpGplEdit.Communications.DataIDObj
                DataObj.objDataID = DataID
                DataObj.objDataUnit1 = Unit1
                DataObj.objDataUnit2 = Unit2
                DataObj.objArrayIdx = ArrayIdx
                GplComm.DataIdGet(DataObj)
                Stt = 0
                Return CSng(DataObj.objDataValue)
            Catch ex As Exception
                Stt = -999
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Never returns Nothing. A down link or any failure gives "0" with Stt set to -999.
    ''' </summary>
    Public Function ReadDataId(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As String
        If (GplComm.IsActive = False) Then
            Stt = -999
            Return "0"
        End If
        Try
            Dim DataObj As New TcpGplEdit.Communications.DataIDObj
            DataObj.objDataID = DataID
            DataObj.objDataUnit1 = Unit1
            DataObj.objDataUnit2 = Unit2
            DataObj.objArrayIdx = ArrayIdx
            GplComm.DataIdGet(DataObj)
            Stt = 0
            Return DataObj.objDataValue
        Catch ex As Exception
            Stt = -999
            Return "0"
        End Try
    End Function

    '***************************************************************************
    'Purpose:   Writes a numeric value to a GPL data ID.  GPL dependent IDs
    '           will take the active robot for the GPL process into thought.
    'Inputs:    ByVal DataID As Integer - A valid and registered PV data ID.
    '           ByVal Unit1 As Integer - A valid and registered unit number for Data ID.
    '           ByVal Unit2 As Integer - A valid and registered unit number for Data ID.
    '           ByVal ArrayIdx As Integer - A valid and registered array index for Data ID.
    '           ByVal Value As String - A string representation of the value to write
    'Outputs:   None
    'Return:    None
    'Date:      January 7, 2004
    'Revision:  January 7, 2004
    '***************************************************************************

    Public Sub WriteDataID(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        'check if controller is active
        If GplComm.IsActive = False Then Return
        ' Failures are swallowed, so callers cannot tell whether a write reached the controller.
        Try
            Dim DataObj As New TcpGplEdit.Communications.DataIDObj
            DataObj.objDataID = DataID
            DataObj.objDataUnit1 = Unit1
            DataObj.objDataUnit2 = Unit2
            DataObj.objArrayIdx = ArrayIdx
            DataObj.objDataValue = Value
            GplComm.DataIdPut(DataObj)
        Catch ex As Exception
        End Try
    End Sub

    '***************************************************************************
    'Purpose:   Writes a string into the a GPL string data ID.  GPL dependent IDs
    '           will take the active robot for the GPL process into thought.
    'Inputs:    ByVal DataID As Integer - A valid and registered PV data ID.
    '           ByVal Unit1 As Integer - A valid and registered unit number for Data ID.
    '           ByVal Unit2 As Integer - A valid and registered unit number for Data ID.
    '           ByVal ArrayIdx As Integer - A valid and registered array index for Data ID.
    '           ByVal Value As String - A string representation of the value to write
    'Outputs:   None
    'Return:    None
    'Date:      January 7, 2004
    'Revision:  January 7, 2004
    '***************************************************************************
    Public Sub WriteDataIDStr(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        'check if controller is active
        If GplComm.IsActive = False Then Return
        Try
            Dim DataObj As New TcpGplEdit.Communications.DataIDObj
            DataObj.objDataID = DataID
            DataObj.objDataUnit1 = Unit1
            DataObj.objDataUnit2 = Unit2
            DataObj.objArrayIdx = ArrayIdx
            ' The value is wrapped in double quotes before it is sent.
            DataObj.objDataValue = Chr(34) & Value & Chr(34)
            GplComm.DataIdPut(DataObj)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Power Enable/Disable"
    Private Sub btnEnablePower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnablePower.Click
        ' ID 241 is written 1 to enable power and 0 to disable it.
        WriteDataID(241, 0, 0, 0, "1")
    End Sub

    Private Sub btnDisablePower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisablePower.Click
        WriteDataID(241, 0, 0, 0, "0")
    End Sub
#End Region

#Region "Change Jog Mode"
    '* Write the DataIds 215 and 621
    Private Sub btnComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComp.Click
        'force the mode accordingly
        WriteDataID(215, 0, 0, 0, 0)
        ' Computer writes 0 to both IDs. The other buttons write 1 to ID 215 and their jMode value
        ' to ID 621. The display changes only when the next status poll reads these IDs back.
        WriteDataID(621, 0, 0, 0, 0)
    End Sub

    Private Sub btnWorld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWorld.Click
        'force the mode accordingly
        WriteDataID(215, 0, 0, 0, 1)
        ' 2 matches jMode.World.
        WriteDataID(621, 0, 0, 0, 2)
    End Sub

    Private Sub btnTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTool.Click
        'force the mode accordingly
        WriteDataID(215, 0, 0, 0, 1)
        ' 3 matches jMode.Tool.
        WriteDataID(621, 0, 0, 0, 3)
    End Sub

    Private Sub btnJoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJoint.Click
        'force the mode accordingly
        WriteDataID(215, 0, 0, 0, 1)
        ' 1 matches jMode.Joint.
        WriteDataID(621, 0, 0, 0, 1)
    End Sub

    Private Sub btnFree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFree.Click
        'force the mode accordingly
        WriteDataID(215, 0, 0, 0, 1)
        ' 4 matches jMode.Free.
        WriteDataID(621, 0, 0, 0, 4)
    End Sub
#End Region

#Region "Jog Routines"
    '***************************************************************************
    'Purpose:   Write speed and enable Jog Mode until mouse released from Jog button.

    Private Sub btnJogPlus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogPlus.MouseDown
        Jog(1)
    End Sub

    Private Sub btnJog_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJogPlus.MouseLeave, btnJogNegative.MouseLeave
        ' The timer is stopped before 0 is written so that no later tick sends the speed again
        ' after the stop. Both MouseLeave and MouseUp stop the jog, so dragging off a held button
        ' also halts motion.
        TimerJog.Enabled = False
        'If 623 is not set to 0 when mouse is released then, robot completes jog move.
        WriteDataID(623, 0, 0, 0, 0)
    End Sub

    Private Sub btnJog_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogPlus.MouseUp, btnJogNegative.MouseUp
        TimerJog.Enabled = False
        'If 623 is not set to 0 when mouse is released then, robot completes jog move.
        WriteDataID(623, 0, 0, 0, 0)
    End Sub

    Private Sub btnJogNegative_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogNegative.MouseDown
        Jog(-1)
    End Sub

    Private Sub Jog(ByVal Dir As Integer)
        If lbSelectAxis.SelectedIndex >= 0 Then
            ' Signed speed sent to ID 623, for example a slider value of 30 with minus gives -30.
            ' The slider range of 6 to 100 means a held jog never sends 0, which is the stop value
            ' written on release.
            gplAutoJogSpeed = tbSpeed.Value * Dir
            jogHeartBeat()
            TimerJog.Enabled = True
        Else
            TimerJog.Enabled = False
        End If
    End Sub

    Private Sub TimerJog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerJog.Tick
        jogHeartBeat()
    End Sub

    ''' <summary>
    ''' Each call writes the signed speed to 623 and then 1 to 624. TimerJog repeats this every 200
    ''' ms for as long as the button is held.
    ''' </summary>
    Private Sub jogHeartBeat()
        If (GplComm.IsActive) Then
            'create a pulse to update the PV Jog variables
            'these veriables are monitored in the GPL IB
            WriteDataID(623, 0, 0, 0, Me.gplAutoJogSpeed)
            WriteDataID(624, 0, 0, 0, 1)
        Else
            ' Losing the link only stops the timer. 623 is not reset here because WriteDataID does
            ' nothing while the link is down.
            TimerJog.Enabled = False
        End If
    End Sub


    Private Sub lbSelectAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbSelectAxis.SelectedIndexChanged
        If (lbSelectAxis.SelectedIndex >= 0) Then
            ' ID 622 takes a 1-based index, for example "Z motion" at index 2 sends 3. The list
            ' item order therefore defines the axis numbers.
            WriteDataID(622, 0, 0, 0, 1 + lbSelectAxis.SelectedIndex)
        End If
    End Sub

#End Region

    Private Sub tbSpeed_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSpeed.Scroll
        'Update Current Jog Speed
        lblJogSpeed.Text = "Jog Speed: " & tbSpeed.Value
    End Sub

    Private Sub cbRobotSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRobotSelect.SelectedIndexChanged
        If (cbRobotSelect.SelectedIndex >= 0) Then
            ' Robot numbers are 1-based and serve as the unit for the per-robot reads.
            gplRob = cbRobotSelect.SelectedIndex + 1
        Else
            gplRob = 1
        End If
    End Sub

End Class
