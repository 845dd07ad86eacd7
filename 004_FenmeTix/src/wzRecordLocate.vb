' Records one calibration point of a robot-vision calibration, for the quadrant chosen by the
' host. SetVsCalObject must run first: it binds the calibration object, the 1-based quadrant and
' the caller's pixel-coordinate array that the other methods read and write. btnVisLocate_Click
' grabs an image and runs FindBlob, which stores the largest blob's centre in row QuadIndex-1 of
' VisionLocations and converts it through SetCalPoints. btnRecord_Click fills the same row of
' RobotLocations from the robot's position, and btnFree_Click can release selected joints.
' VsFoundTarget and VsToolChanged tell the host when a target was found or the tool display
' changed.
Imports System.Globalization.NumberFormatInfo
Imports System.Math
Imports System.Threading


Imports ObmeRel

Public Class wzRecordLocate
    Inherits System.Windows.Forms.UserControl

    Private localCalObject As Vs.RobotCalibration
    ''' <summary>
    ''' Four rows (positions 1 to 4) of X and Y values. SetVsCalObject swaps in the caller's array,
    ''' so SetCalPoints writes straight into the caller's data.
    ''' </summary>
    Private PcCoordinates(3, 1) As Single

    Public CamCalInfo As New Vs.VisionSetupObject
    ''' <summary>
    ''' 1-based quadrant; every array row index used here is QuadIndex - 1, so quadrant 1 maps to
    ''' row 0.
    ''' </summary>
    Public QuadIndex As Integer
    ''' <summary>
    ''' Chooses which threshold property FindBlob sets: dark objects use the white-to-black edge,
    ''' light objects the black-to-white edge.
    ''' </summary>
    Public isDarkObject As Boolean = False

    Public Event VsToolChanged()
    Public Event VsFoundTarget()

    Public Sub New()
        InitializeComponent()
        ' btnRecord_Click has no Handles clause, so this is its only wiring; adding a Handles
        ' clause as well would make it run twice per click.
        AddHandler btnRecord.Click, AddressOf btnRecord_Click
    End Sub

    Public Sub SetVsCalObject(ByVal Quad As Integer, ByVal PcCoord(,) As Single, ByVal CalObject As Vs.RobotCalibration)
        ' Just need to set the calibration points and create a Dot Finder target
        ' The user will then be walked through the steps of finding the first point

        localCalObject = CalObject
        QuadIndex = Quad
        isDarkObject = CalObject.vsIsDarkTarget
        ' Arrays are reference types, so this keeps a reference to the caller's array rather than
        ' a copy.
        PcCoordinates = PcCoord


        ' Enable the threshold timer
        localCalObject.vsEnableThresholdTimer = True

        'Disable Z if necessary
        If localCalObject.vsUseZ = False Then
            txtZ.Enabled = False
            txtZ.Text = ""
            lblZ.Enabled = False
        Else
            txtZ.Enabled = True
            lblZ.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The threshold timer enabled in SetVsCalObject is switched off before the still image is
    ''' taken. A failed acquire stops here with no blob search, while a failed display is only
    ''' reported and the search still runs.
    ''' </summary>
    Private Sub btnVisLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisLocate.Click
        ' Prepare the camera for an acquisition and connectivity

        ' Disable the threshold timer
        localCalObject.vsEnableThresholdTimer = False

        ' Acquire and display
        Dim lRestult As Integer
        lRestult = VsCamI.Acquire(CamImage.Wait.vsWaitBusy)
        isLiveVideo = False
        If lRestult < 0 Then
            MessageBox.Show(VsCamI.ErrorString, "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            lRestult = vsEnv.Display(VsCamI.oCamImage, 0, -1)

            If lRestult < 0 Then MessageBox.Show(vsEnv.ErrorString, "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VsCamI.EraseToolGraphics(VsCamI.oCamImage)

        End If

        ' find the Blob
        Dim iResult As Integer
        iResult = FindBlob()

        ' FindBlob returns 0 only after it has stored the new vision location, so the host is told
        ' only about a stored point.
        If iResult = 0 Then
            ' Succesfully found the target, it has been added to the calibration object
            RaiseEvent VsFoundTarget()
        End If

    End Sub
    Private Sub btnRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Stores the robot's current position (data id 3506: X, Y, Z, ...) as the robot location
        ' of this quadrant. Z is kept only when Z is used, otherwise 0 is stored.
        Dim Stt As Integer
        Dim RobPos() As String = ReadDataId(3506, localCalObject.vsRobot, 1, 0, Stt).Split(","c)
        If Stt <> 0 Then
            MessageBox.Show("Not connected to controller", "Connection Required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The X and Y boxes are filled before conversion. If a CDbl fails, or Z is needed but the
        ' reply has fewer than three fields, the exception is ignored and the row stays partly
        ' updated.
        Try
            txtX.Text = RobPos(0)
            txtY.Text = RobPos(1)
            localCalObject.RobotLocations(QuadIndex - 1, 0) = CDbl(RobPos(0))
            localCalObject.RobotLocations(QuadIndex - 1, 1) = CDbl(RobPos(1))
            localCalObject.RobotLocations(QuadIndex - 1, 2) = 0.0#
            If localCalObject.vsUseZ Then
                txtZ.Text = RobPos(2)
                localCalObject.RobotLocations(QuadIndex - 1, 2) = CDbl(RobPos(2))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetCalPoints(ByVal position As Integer, ByVal setRobot As Boolean)
        ' Sets the pixel location of the calibration points, 
        ' if this is the first time the points are entered.
        If localCalObject Is Nothing Then Exit Sub
        Dim i As Integer = position - 1
        Try
            ' Conversion runs only for positions 1 to 4, and only when the X and Y boxes hold text
            ' (and Z too when Z is used). Until btnRecord_Click fills those boxes, a found blob is
            ' stored in VisionLocations but not converted.
            If (i >= 0 And i <= 3) And (txtX.Text.Length > 0 And _
                txtY.Text.Length > 0 And (txtZ.Text.Length > 0 Or Not localCalObject.vsUseZ)) Then
                If setRobot = False Then
                    Dim pv As PointF = New Point
                    pv = VisionToPC(localCalObject.VisionLocations(i, 0), _
                        localCalObject.VisionLocations(i, 1), _
                        0, 0)  ' hardcode Z for now
                    PcCoordinates(i, 0) = pv.X
                    PcCoordinates(i, 1) = pv.Y
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Data entry error for position " & position.ToString, "Entry error", _
            System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 otherwise. Both GoTo exits land on Errexit, so the connectivity
    ''' object is disposed and the result stays -1.
    ''' </summary>
    Private Function FindBlob() As Integer
        ' For now, just obey the user's request and find a blob of the
        ' requested size in the quadrent that the user put the calibration
        ' disc in.

        FindBlob = -1
        Try

            Dim rTool As Vs.RobotCalibration = CType(vsCurrentTool, Vs.RobotCalibration)

            Dim iQuad As Integer = 1
            iQuad = QuadIndex


            ' Leaving live video here also raises VsToolChanged on every search.
            SetLiveVideo(False)

            ' Create a Connectivity Tool

            Dim rec As vbVsToolRect
            rec = New vbVsToolRect()
            ReDim rec.dCenter(1)

            ' The search window is the rectangle kept in the calibration object, not the whole
            ' frame.
            rec.dCenter(0) = localCalObject.xPos
            rec.dCenter(1) = localCalObject.yPos
            rec.dWidth = localCalObject.width
            rec.dHeight = localCalObject.height

            Dim conn As New Connectivity(vsCamI.oCamImage, rec, _
                                         1, 1000, 5000, 10000)

            conn.eDisplayMode = DisplayMode.vsDisplayNone
            ' Look at binary
            conn.yGrayscaleInput = -1

            ' Black-to-white is cleared first so a dark target gets only the white-to-black
            ' threshold. A light target overwrites it with the threshold.
            conn.lBlackToWhite = 0
            If isDarkObject Then
                conn.lWhiteToBlack = localCalObject.Threshold
            Else
                conn.lBlackToWhite = localCalObject.Threshold
            End If


            Dim iResult As Integer
            iResult = conn.DoIt()

            If iResult <> 0 Then
                Console.WriteLine("Connectivity failed " & vbCrLf & _
                    conn.ErrorString)
                FindBlob = -1
                GoTo Errexit

            End If

            iResult = conn.FindConnectivityBlob(Connectivity.Relation.vsRelationFirst)
            If iResult <> 0 Then
                Console.WriteLine("No blobs found")
                GoTo Errexit
            End If

            ' First, find the largest blob

            Dim dArea As Double
            Dim dCenter(3) As Double
            Dim MyBlob As Integer

            Dim dMaxArea As Double

            Dim inGolay(1) As Byte
            Dim inRLE(1) As Byte
            Dim inCentroid(1) As Byte
            Dim iBlobChain((2 * vsFrameWidth) + 1) As Byte
            Dim iFound(2) As Integer
            Dim iChainSize As Integer
            Dim dBlobChain((3 * ((2 * vsFrameWidth) + 1)) - 1) As Double
            Dim iConnectivity(vsFrameWidth - 1) As Integer
            ReDim inGolay(20000)
            ReDim inRLE(20000)
            ReDim inCentroid(20000)
            Dim dRefAxisCoordinates(2) As Double


            dMaxArea = 0
            Dim iBlob As Integer = 0
            ' Walks every blob from First through Next until the call fails, keeping the one with
            ' the largest area. The test is strictly greater, so with areas 120, 340, 340 the
            ' second blob wins. If no area is above 0, the centre and radius stay 0.
            Do
                dArea = conn.GetConnectivityDoubleFeature(Connectivity.Feature.vsBlobArea)
                If dArea > dMaxArea Then
                    dMaxArea = dArea
                    iBlob = conn.GetConnectivityLongFeature(Connectivity.Feature.vsBlobId)
                    dCenter(0) = conn.GetConnectivityDoubleFeature(Connectivity.Feature.vsBlobCenterXPos)
                    dCenter(1) = conn.GetConnectivityDoubleFeature(Connectivity.Feature.vsBlobCenterYPos)
                    dCenter(2) = conn.GetConnectivityDoubleFeature(Connectivity.Feature.vsBlobRadius)
                End If

                iResult = conn.FindConnectivityBlob(Connectivity.Relation.vsRelationNext)

            Loop Until iResult <> 0

            Dim centX As Double
            Dim centY As Double
            Dim boxSize As Double
            centX = dCenter(0)
            centY = dCenter(1)
            boxSize = dCenter(2)

            ' The radius is passed as both width and height of the target.
            DrawTarget(centX, centY, boxSize, boxSize)
            ' Save this in the object
            Try
                ' Uses the box values from the previous search to take down the old target before
                ' adding the new one; any failure here is ignored so the add still happens.
                rTool.TargetRemoveDisplay(txtVisX.Text, txtVisY.Text)
            Catch
            End Try
            rTool.TargetAddDisplay(centX, centY, boxSize)

            ' Display and save this information
            txtVisX.Text = Format(centX, "##00.0000")
            ' The format keeps at least two integer digits and four decimals: 5.3 shows as
            ' "05.3000", 123.45678 as "123.4568".
            txtVisY.Text = Format(centY, "##00.0000")

            localCalObject.VisionLocations(QuadIndex - 1, 0) = centX
            localCalObject.VisionLocations(QuadIndex - 1, 1) = centY
            localCalObject.VisionLocations(QuadIndex - 1, 2) = 0.0#

            SetCalPoints(iQuad, False)

            FindBlob = 0

Errexit:

            ' Clean up and release the connectivity object
            conn.Dispose()

        Catch ex As Exception
            FindBlob = -1
            MessageBox.Show(ex.Source, ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


    Private Sub DrawTarget(ByVal x As Double, ByVal y As Double,
                           ByVal width As Double, ByVal height As Double)
        ' Refresh clears the panel before the existing tools are redrawn. The yellow cross is
        ' drawn last so it sits on top of them.
        Dim graph As Graphics = vsWindow1.vsPanel.CreateGraphics
        vsWindow1.vsPanel.Refresh()

        ' Just draw existing tools. 
        localCalObject.Draw(ObmeRelInterface.OperationMode.VsEditMode, False)

        Dim draw As VsDraw = New VsDraw
        draw.Cross(graph, x, y, 0.0, Color.Yellow)
    End Sub


    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        ' Send a Live command to ObmeRel

        VsGlobal.LiveVideo(isLive)


        ' When leaving live video, notify that the tool display changed.
        If isLive = False Then
            RaiseEvent VsToolChanged()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless auto-free is on and the GPL link is active. Enabled joints are joined
    ''' with '|', so joints 1, 3 and 4 give "1|3|4" once the trailing '|' is trimmed.
    ''' </summary>
    Private Sub btnFree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFree.Click

        Dim PvC As New PvCommand
        Dim PvR As New PvResponse

        If localCalObject.vsAutoFreeRobot Then

            'send a free command
            If GPLCOMM.IsActive Then
                Dim axisList As String = ""
                'The axes to free must be separated by '|'.
                If localCalObject.vsAutoFreeJt1 Then axisList = axisList & "1|"
                If localCalObject.vsAutoFreeJt2 Then axisList = axisList & "2|"
                If localCalObject.vsAutoFreeJt3 Then axisList = axisList & "3|"
                If localCalObject.vsAutoFreeJt4 Then axisList = axisList & "4|"
                If localCalObject.vsAutoFreeJt5 Then axisList = axisList & "5|"
                If localCalObject.vsAutoFreeJt6 Then axisList = axisList & "6|"

                ' Remove the trailing '|'
                axisList = axisList.TrimEnd(New Char() {"|"c})

                PvC.CmdOut = "free"
                PvC.argOut1 = axisList

                PvR = PVCmdSend(PvC)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The four handlers below are empty, so these events have no behaviour.
    ''' </summary>
    Private Sub lblVisY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVisY.Click

    End Sub

    Private Sub txtVisY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVisY.TextChanged

    End Sub

    Private Sub txtVisX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVisX.TextChanged

    End Sub

    Private Sub lblVisX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVisX.Click

    End Sub
End Class
