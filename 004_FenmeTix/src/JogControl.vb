' Implements a user control that jogs a robot over a GPL communications link: it polls device
' values by data ID, shows position, power state, jog mode and error text, and writes jog commands
' back. GplInitComm must be called first, because it supplies the Communications object and starts
' TimerAutoUpdate. Each tick rebuilds the whole form through UpdateForm when the link state flips,
' then refreshes the status labels through UpdateStatus. Shared fields hold the selected robot,
' the last seen jog-mode values that decide when UpdateJogInfo redraws, and the signed jog speed.
' Pressing a jog button sends that speed, and TimerJog keeps resending it until the button is
' released or left, which writes a zero speed.
Imports TcpGplEdit

Partial Public Class JogControl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Set only by GplInitComm; the tick handlers and read/write helpers all dereference it, so
    ''' neither timer may run before it is assigned.
    ''' </summary>
    Private GplComm As Communications
    ''' <summary>
    ''' Last IsActive value seen by the timer; starting at False means the first tick on a live link
    ''' counts as a change and rebuilds the form.
    ''' </summary>
    Private gplLastState As Boolean = False
    ''' <summary>
    ''' Last value read from ID 621, kept as a jMode so UpdateJogInfo can pick which button to
    ''' highlight and which axis list to show.
    ''' </summary>
    Private gplLastJogMode As jMode = jMode.unknown
    ''' <summary>
    ''' Last value read from ID 215; starting at -1 means the first poll that returns 0 or 1 differs
    ''' from it and forces a jog-info redraw.
    ''' </summary>
    Private gplJogModeActive As Integer = -1
    ''' <summary>
    ''' 1-based robot number taken from cbRobotSelect and passed as Unit1 on the robot-specific
    ''' reads.
    ''' </summary>
    Private gplRob As Integer = 1
    ''' <summary>
    ''' pState and pColor are parallel tables indexed by the value read from ID 234, giving the
    ''' power label's text and back colour.
    ''' </summary>
    Private pState() As String
    Private pColor() As Color
    ''' <summary>
    ''' Signed jog speed captured when a jog button is pressed: the speed slider value times +1 or
    ''' -1.
    ''' </summary>
    Private gplAutoJogSpeed As Integer = 0



    ''' <summary>
    ''' The numeric values match what the mode buttons write to ID 621 and what UpdateStatus reads
    ''' back from it; unknown is the start value before any read.
    ''' </summary>
    Private Enum jMode
        unknown = -1
        Idle = 0
        Joint = 1
        World = 2
        Tool = 3
        Free = 4
    End Enum

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' UpdateForm runs here before GplComm exists, so the control starts with every child disabled
    ''' and empty lists; initStates must fill the power tables before any tick reaches UpdateStatus.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        UpdateForm()

        initStates()
    End Sub

#End Region

    Public Sub GplInitComm(ByVal CommObj As Communications)
        ' The link is assigned before the timer is enabled because TimerAutoUpdate_Tick reads
        ' GplComm.IsActive on its first tick.
        GplComm = CommObj
        TimerAutoUpdate.Enabled = True
    End Sub

    Public Sub GplRefresh()
        UpdateForm()
    End Sub

    ''' <summary>
    ''' Stops polling, then rebuilds the form from the link's current state, so the controls stay
    ''' enabled if the link is still active.
    ''' </summary>
    Public Sub GplDeActivate()
        TimerAutoUpdate.Enabled = False
        UpdateForm()
    End Sub

#Region "Form Update"

    ''' <summary>
    ''' Rebuilds the parts of the form that depend on the link: it enables or disables every child
    ''' control, refills the robot list and run-speed slider, then redraws jog info and labels. It
    ''' runs from the constructor, GplRefresh and GplDeActivate, and whenever the timer sees
    ''' IsActive change.
    ''' </summary>
    Private Sub UpdateForm()
        If Not GplComm Is Nothing AndAlso GplComm.IsActive Then
            For Each ctl As Control In Me.Controls
                ctl.Enabled = True
            Next
            ' The value read with ID 111 sets how many robot entries are listed; a failed read
            ' returns "0", so the list stays empty and gplRob stays at 1.
            Dim i As Integer, Stt As Integer
            cbRobotSelect.Items.Clear()
            i = CInt(ReadDataId(111, 0, 0, 0, Stt))
            For ctr As Integer = 1 To i
                cbRobotSelect.Items.Add("Robot " & ctr)
            Next
            If cbRobotSelect.Items.Count > 0 Then
                ' Selecting the first entry raises cbRobotSelect_SelectedIndexChanged, which also
                ' sets gplRob to 1; the assignment below covers the empty-list case.
                cbRobotSelect.SelectedIndex = 0
            End If
            gplRob = 1

            ' The system speed slider is loaded from the device each time the form is rebuilt. A
            ' failed read gives 0, which shows as the slider's minimum.
            tbRunSpeed.Value = Math.Max(tbRunSpeed.Minimum, CInt(ReadDataId(601, 0, 0, 0, Stt)))

        Else
            ' Without a live link every child control is disabled, and the robot list and run
            ' speed are reset.
            For Each ctl As Control In Me.Controls
                ctl.Enabled = False
            Next
            cbRobotSelect.Items.Clear()
            cbRobotSelect.Text = ""
            tbRunSpeed.Value = 1
        End If
        ' UpdateJogInfo returns at once while GplComm is Nothing, as it is during construction.
        UpdateJogInfo()
        lblJogSpeed.Text = "Jog Speed: " & tbSpeed.Value
        UpdateSystemSpeed()
    End Sub
    Private Sub UpdateSystemSpeed()
        lblRunSpeed.Text = "System Speed: " & tbRunSpeed.Value
    End Sub


    ''' <summary>
    ''' Redraws the robot name, the five mode buttons and the axis list from gplJogModeActive and
    ''' gplLastJogMode. It re-reads the robot's data each time, so UpdateStatus calls it only when
    ''' one of those two fields changes.
    ''' </summary>
    Private Sub UpdateJogInfo()
        Dim Stt As Integer, jIdx As Integer
        If GplComm Is Nothing Then
            Exit Sub
        End If

        If GplComm.IsActive Then
            Dim n As Integer
            Dim result As String
            ' The name read with ID 2002 and the count read with ID 2000 both use gplRob as Unit1;
            ' the count becomes n, the number of joint entries listed in Joint and Free modes, and
            ' a failed read makes it 0.
            result = ReadDataId(2002, gplRob, 0, 0, Stt)
            lblName.Text = result

            ' Robot Current Jog Mode Available
            n = CInt(ReadDataId(2000, gplRob, 0, 0, Stt))

            'Evaluates if the jog mode is on or off
            'Active jog mode is not robot dependant

            ' Jog Mode Active
            If gplJogModeActive = 0 Then

                ' When ID 215 last read 0, no button is highlighted and the axis list holds only a
                ' prompt, whatever mode ID 621 reports.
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

                ' The active mode's button gets a flat style and the darker Blue. Idle marks
                ' btnComp by its flat style alone, and unknown marks none.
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

                ' The list order matters: lbSelectAxis_SelectedIndexChanged writes SelectedIndex +
                ' 1 to ID 622, so Joint 1 or X motion sends 1, and Z rotation sends 6.
                If gplLastJogMode = jMode.Idle Then
                    lbSelectAxis.Items.Clear()
                    lbSelectAxis.Items.Add("Select Jog Mode")
                ElseIf gplLastJogMode = jMode.Joint OrElse gplLastJogMode = jMode.Free Then
                    lbSelectAxis.Items.Clear()
                    ' For example, n = 6 gives Joint 1 through Joint 6, and n = 0 leaves the list
                    ' empty.
                    For jIdx = 0 To n - 1
                        lbSelectAxis.Items.Add("Joint " & (jIdx + 1))
                    Next
                ElseIf gplLastJogMode = jMode.World OrElse gplLastJogMode = jMode.Tool Then
                    lbSelectAxis.Items.Clear()
                    lbSelectAxis.Items.Add("X motion")
                    lbSelectAxis.Items.Add("Y motion")
                    lbSelectAxis.Items.Add("Z motion")
                    lbSelectAxis.Items.Add("X rotation")
                    lbSelectAxis.Items.Add("Y rotation")
                    lbSelectAxis.Items.Add("Z rotation")
                ElseIf gplLastJogMode = jMode.unknown Then
                    ' An unknown mode leaves a single blank entry.
                    lbSelectAxis.Items.Clear()
                    lbSelectAxis.Items.Add("")
                End If
            End If
            UpdateSystemSpeed()
        Else
            lblName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Polls position, axis highlights, power state, jog mode and error text on each timer tick.
    ''' Any exception, such as a malformed value or an index past the power tables, is swallowed, so
    ''' the labels not yet reached keep their old contents until the next tick.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim Stt As Integer
        Try
            If GplComm.IsActive = True Then
                Dim bits() As String
                Dim bit As String
                Dim i As Integer
                Dim Value As Integer
                Dim FormattedValue As Single
                bit = ReadDataId(3506, gplRob, 0, 0, Stt)
                ' ID 3506 returns a comma-separated list. Each element is parsed and reformatted
                ' to at most three decimals, so "12.34567" becomes "12.346" and "5.0" becomes "5".
                ' Only elements 0, 1, 2 and 5 are shown, so a list with fewer than six elements
                ' raises an exception.
                bits = bit.Split(","c)   'Break-down
                For i = 0 To bits.Length - 1
                    FormattedValue = CSng(bits(i))
                    bits(i) = Format(FormattedValue, "0.###")
                Next i
                lblXpos.Text = "X:" & bits(0) & " "
                lblYpos.Text = "Y:" & bits(1) & " "
                lblZpos.Text = "Z:" & bits(2) & " "
                lblRollPos.Text = "Roll:" & bits(5)
                ' ID 3525 is read as a bit mask whose bit k lines up with list element k: 1, 2 and
                ' 4 mark X, Y and Z, and 32 (bit 5) marks Roll. For example, 37 = 32 + 4 + 1 turns
                ' X, Z and Roll yellow and leaves Y grey.
                Value = ReadDataIdInt(3525, gplRob, 0, 0, Stt)
                If (Value And 1) = 1 Then
                    lblXpos.BackColor = Color.Yellow
                Else
                    lblXpos.BackColor = Color.LightGray
                End If
                If (Value And 2) = 2 Then
                    lblYpos.BackColor = Color.Yellow
                Else
                    lblYpos.BackColor = Color.LightGray
                End If
                If (Value And 4) = 4 Then
                    lblZpos.BackColor = Color.Yellow
                Else
                    lblZpos.BackColor = Color.LightGray
                End If
                If (Value And 32) = 32 Then
                    lblRollPos.BackColor = Color.Yellow
                Else
                    lblRollPos.BackColor = Color.LightGray
                End If

                Value = ReadDataIdInt(234, gplRob, 0, 0, Stt)
                ' Stt is 0 only when the read succeeded. The value indexes the tables directly,
                ' and an index with no entry gives Nothing text and Color.Empty.
                If Stt = 0 Then
                    lblPowerStt.Text = pState(Value)
                    lblPowerStt.BackColor = pColor(Value)
                Else
                    lblPowerStt.Text = ""
                    lblPowerStt.BackColor = Color.LightGray
                End If

                ' When ID 215 changes, ID 621 is read first so that UpdateJogInfo redraws with the
                ' matching mode; the Integer result is converted to jMode on assignment.
                Value = ReadDataIdInt(215, 0, 0, 0, Stt)
                If Value <> gplJogModeActive Then
                    gplJogModeActive = Value
                    'changement de jog mode
                    gplLastJogMode = ReadDataIdInt(621, 0, 0, 0, Stt)
                    UpdateJogInfo()
                End If

                ' This catches a mode change that comes without a change in ID 215; after the
                ' block above has run, this read normally matches and causes no second redraw.
                Value = ReadDataIdInt(621, 0, 0, 0, Stt)
                If Value <> gplLastJogMode Then
                    gplLastJogMode = Value
                    UpdateJogInfo()
                End If


                Dim rtn As String
                ' A non-empty text from ID 626 is shown on yellow, and an empty one restores the
                ' control's own colour. A failed read returns "0", which is non-empty and so is
                ' shown.
                rtn = ReadDataId(626, 0, 0, 0, Stt)
                If rtn.Length > 0 Then
                    lblError.Text = rtn
                    lblError.BackColor = Color.Yellow
                Else
                    lblError.Text = ""
                    lblError.BackColor = Me.BackColor
                End If
                UpdateSystemSpeed()
            Else
                ' With the link down no reads are made and the labels show placeholders.
                lblXpos.Text = "N/A"
                lblYpos.Text = "N/A"
                lblZpos.Text = "N/A"
                lblRollPos.Text = "N/A"
                lblXpos.BackColor = Color.LightGray
                lblYpos.BackColor = Color.LightGray
                lblZpos.BackColor = Color.LightGray
                lblRollPos.BackColor = Color.LightGray
                lblPowerStt.Text = "Not Connected"
                lblPowerStt.BackColor = Color.LightGray
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A change in IsActive in either direction triggers a full UpdateForm before the status poll,
    ''' so a reconnect rebuilds the robot list and re-enables the controls.
    ''' </summary>
    Private Sub TimerAutoUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoUpdate.Tick
        If GplComm.IsActive <> gplLastState Then
            gplLastState = GplComm.IsActive
            UpdateForm()                       ' communication state changed, reparse form
        End If
        UpdateStatus()                         ' Check for error status
    End Sub

#End Region

#Region "Communication Read/Write"
    ''' <summary>
    ''' Creates tables with upper bound 60, so indices 0 to 60 exist. Only the codes assigned below
    ''' have text, and the rest stay Nothing and Color.Empty. A value above 60 from ID 234 raises an
    ''' exception inside UpdateStatus.
    ''' </summary>
    Private Sub initStates()
        Const maxState As Integer = 60
        ReDim pState(maxState)
        ReDim pColor(maxState)

        pState(0) = "System initializing"
        pColor(0) = Color.White
        pState(1) = "Fatal error"
        pColor(1) = Color.Red
        pState(2) = "Restarting"
        pColor(2) = Color.White
        pState(3) = "Turning off power"
        pColor(3) = Color.Yellow
        pState(4) = "Turning off power"
        pColor(4) = Color.Yellow
        pState(5) = "Off: fault occurred"
        pColor(5) = Color.Red
        pState(6) = "Off: switch off wait"
        pColor(6) = Color.White
        pState(7) = "Off: switch on wait"
        pColor(7) = Color.White
        pState(8) = "Enabling power #1"
        pColor(8) = Color.Yellow
        pState(9) = "Commutating motors"
        pColor(9) = Color.Yellow
        pState(10) = "Enabling power #2"
        pColor(10) = Color.Yellow
        pState(11) = "On: auto mode wait"
        pColor(11) = Color.Aqua
        pState(12) = "On: auto mode run"
        pColor(12) = Color.LightGreen
        pState(15) = "E-stop asserted"
        pColor(15) = Color.Red
        pState(20) = "GPL ready"
        pColor(20) = Color.Aqua
        pState(21) = "GPL executing"
        pColor(21) = Color.LightGreen
        pState(22) = "MotionBlocks exec"
        pColor(22) = Color.LightGreen
        pState(23) = "AIO velocity exec "
        pColor(23) = Color.LightGreen
        pState(24) = "AIO torque exec   "
        pColor(24) = Color.LightGreen
        pState(25) = "Master/slave exec"
        pColor(25) = Color.LightGreen
        pState(26) = "CAN net executing"
        pColor(26) = Color.LightGreen
        pState(27) = "CAN serial exec"
        pColor(27) = Color.LightGreen
        pState(28) = "Robot Homing"
        pColor(28) = Color.Yellow
        pState(29) = "Jog Mode Active"
        pColor(29) = Color.Yellow
        pState(30) = "Ext traj exec"
        pColor(30) = Color.LightGreen
        pState(31) = "MCP Active"
        pColor(31) = Color.White
    End Sub

    ''' <summary>
    ''' Reads one data ID as an Integer. With the link down it returns the Integer default 0 without
    ''' touching Stt; on an exception it sets Stt to -999 and returns 0, so only Stt tells a real 0
    ''' from a failure.
    ''' </summary>
    Public Function ReadDataIdInt(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Integer
        If GplComm.IsActive = False Then

        Else
            Try
                Dim objDataID As New Communications.DataIDObj
                objDataID.objDataID = DataID
                objDataID.objDataUnit1 = Unit1
                objDataID.objDataUnit2 = Unit2
                objDataID.objArrayIdx = ArrayIdx
                GplComm.DataIdGet(objDataID)
                Stt = 0
                Return CInt(objDataID.objDataValue)
            Catch ex As Exception
                Stt = -999
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same as ReadDataIdInt but converts with CSng; it also returns 0 on a dropped link or an
    ''' exception.
    ''' </summary>
    Public Function ReadDataIdSng(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Single
        If GplComm.IsActive = False Then

        Else
            Try
                Dim objDataID As New Communications.DataIDObj
                objDataID.objDataID = DataID
                objDataID.objDataUnit1 = Unit1
                objDataID.objDataUnit2 = Unit2
                objDataID.objArrayIdx = ArrayIdx
                GplComm.DataIdGet(objDataID)
                Stt = 0
                Return CSng(objDataID.objDataValue)
            Catch ex As Exception
                Stt = -999
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' The string reader reports a dropped link through Stt (-999) as well as exceptions. Both
    ''' cases return "0", so callers that apply CInt get 0 rather than an error.
    ''' </summary>
    Public Function ReadDataId(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As String
        If GplComm.IsActive = False Then
            Stt = -999
            Return "0"
        Else
            Try
                Dim objDataID As New Communications.DataIDObj
                objDataID.objDataID = CInt(DataID)
                objDataID.objDataUnit1 = CInt(Unit1)
                objDataID.objDataUnit2 = CInt(Unit2)
                objDataID.objArrayIdx = CInt(ArrayIdx)
                GplComm.DataIdGet(objDataID)
                Stt = 0
                Return objDataID.objDataValue
            Catch ex As Exception
                Stt = -999
                Return "0"
            End Try
        End If
    End Function

    ''' <summary>
    ''' Exceptions are discarded, so a write gives no feedback, and only the next poll shows whether
    ''' it took effect. Callers pass Integers, which implicit conversion turns into decimal text, so
    ''' 2 becomes "2".
    ''' </summary>
    Public Sub WriteDataID(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        If GplComm.IsActive = False Then

        Else
            Try
                Dim objDataID As New Communications.DataIDObj
                objDataID.objDataID = DataID
                objDataID.objDataUnit1 = Unit1
                objDataID.objDataUnit2 = Unit2
                objDataID.objArrayIdx = ArrayIdx
                objDataID.objDataValue = Value
                GplComm.DataIdPut(objDataID)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Wraps the value in double quotes before sending, so abc is sent as "abc" with the quote
    ''' marks included.
    ''' </summary>
    Public Sub WriteDataIDStr(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        If GplComm.IsActive = False Then

        Else
            Try
                Dim objDataID As New Communications.DataIDObj
                objDataID.objDataID = DataID
                objDataID.objDataUnit1 = Unit1
                objDataID.objDataUnit2 = Unit2
                objDataID.objArrayIdx = ArrayIdx
                objDataID.objDataValue = """" & Value & """"
                GplComm.DataIdPut(objDataID)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "Button Action handler"

    ''' <summary>
    ''' Enable writes "1" and Disable writes "0" to the same ID 241.
    ''' </summary>
    Private Sub btnEnablePower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnablePower.Click
        WriteDataID(241, 0, 0, 0, "1")
    End Sub

    Private Sub btnDisablePower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisablePower.Click
        WriteDataID(241, 0, 0, 0, "0")
    End Sub

    ''' <summary>
    ''' btnComp writes 0 to both IDs. The other mode buttons write 1 to ID 215 and their jMode value
    ''' to ID 621 (Joint 1, World 2, Tool 3, Free 4). Nothing is redrawn here; UpdateStatus picks up
    ''' the new values on its next tick.
    ''' </summary>
    Private Sub btnComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComp.Click
        WriteDataID(215, 0, 0, 0, 0)
        WriteDataID(621, 0, 0, 0, 0)
    End Sub

    Private Sub btnWorld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWorld.Click
        WriteDataID(215, 0, 0, 0, 1)
        WriteDataID(621, 0, 0, 0, 2)
    End Sub

    Private Sub btnTool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTool.Click
        WriteDataID(215, 0, 0, 0, 1)
        WriteDataID(621, 0, 0, 0, 3)
    End Sub

    Private Sub btnJoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJoint.Click
        WriteDataID(215, 0, 0, 0, 1)
        WriteDataID(621, 0, 0, 0, 1)
    End Sub

    Private Sub btnFree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFree.Click
        WriteDataID(215, 0, 0, 0, 1)
        WriteDataID(621, 0, 0, 0, 4)
    End Sub

    '****Traitement des touche de Jog
    Private Sub btnJogPlus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogPlus.MouseDown
        Jog(1)
    End Sub

    ''' <summary>
    ''' Leaving the button counts as releasing it, so the jog stops even if the mouse is released
    ''' elsewhere. The timer is disabled before the zero speed is written, so no later tick resends
    ''' the old speed.
    ''' </summary>
    Private Sub btnJog_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJogNegative.MouseLeave, btnJogPlus.MouseLeave
        TimerJog.Enabled = False
        WriteDataID(623, 0, 0, 0, 0)
    End Sub

    Private Sub btnJog_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogNegative.MouseUp, btnJogPlus.MouseUp
        TimerJog.Enabled = False
        WriteDataID(623, 0, 0, 0, 0)
    End Sub

    Private Sub btnJogNegative_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnJogNegative.MouseDown
        Jog(-1)
    End Sub

    ''' <summary>
    ''' A jog starts only when an axis entry is selected; for example, a slider value of 40 with Dir
    ''' -1 gives -40. The first heartbeat is sent at once instead of waiting for the first TimerJog
    ''' tick.
    ''' </summary>
    Private Sub Jog(ByVal Dir As Integer)
        If lbSelectAxis.SelectedIndex >= 0 Then
            gplAutoJogSpeed = tbSpeed.Value * Dir
            jogHeartBeat()
            TimerJog.Enabled = True
        Else
            TimerJog.Enabled = False

        End If
    End Sub

    Private Sub TimerJog_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerJog.Tick
        jogHeartBeat()
    End Sub

    ''' <summary>
    ''' Each call writes the stored speed to ID 623 and 1 to ID 624; if the link has dropped, it
    ''' stops TimerJog so no further writes are tried.
    ''' </summary>
    Private Sub jogHeartBeat()
        If GplComm.IsActive Then
            WriteDataID(623, 0, 0, 0, gplAutoJogSpeed)
            WriteDataID(624, 0, 0, 0, 1)
        Else
            TimerJog.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the 1-based axis number; clearing the list gives -1, which the guard skips.
    ''' </summary>
    Private Sub lbSelectAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbSelectAxis.SelectedIndexChanged
        If lbSelectAxis.SelectedIndex >= 0 Then
            WriteDataID(622, 0, 0, 0, lbSelectAxis.SelectedIndex + 1)
        End If
    End Sub
    ''' <summary>
    ''' Only the label changes here. The slider value is copied into gplAutoJogSpeed when a jog
    ''' button is pressed, so moving it mid-jog takes effect on the next press.
    ''' </summary>
    Private Sub tbSpeed_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSpeed.Scroll
        lblJogSpeed.Text = "Jog Speed: " & tbSpeed.Value
    End Sub

    ''' <summary>
    ''' Maps the combo index to the 1-based robot number and falls back to robot 1 when nothing is
    ''' selected. The jog and mode writes use Unit1 0 and do not depend on it.
    ''' </summary>
    Private Sub cbRobotSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRobotSelect.SelectedIndexChanged
        If cbRobotSelect.SelectedIndex >= 0 Then
            gplRob = cbRobotSelect.SelectedIndex + 1
        Else
            gplRob = 1
        End If
    End Sub

    ''' <summary>
    ''' Each scroll step writes the slider value to ID 601, the same ID UpdateForm reads to position
    ''' this slider.
    ''' </summary>
    Private Sub tbRunSpeed_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRunSpeed.Scroll
        WriteDataID(601, 0, 0, 0, tbRunSpeed.Value)
    End Sub


#End Region

End Class
