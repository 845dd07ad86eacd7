' A user control that calibrates one quadrant by pairing a vision point with a robot point. The
' locate button acquires a triggered image and FindBlob picks the largest blob inside the
' calibration object's rectangle. That blob's centre is stored in VisionLocations and converted
' into PcCoordinates through SetCalPoints. The record button stores the robot's current position
' in RobotLocations, using the same row, QuadIndex - 1. SetVsCalObject must run first, because
' every handler dereferences localCalObject.
Imports ObmeRel
Imports System.Runtime.InteropServices
Imports PVCOMM.vb
Imports FenmeTix.ObmeRelInterface

Public Class wzRecordUpstreamLocate
    Inherits System.Windows.Forms.UserControl

    Private localCalObject As Vs.RobotCalibration
    ''' <summary>
    ''' Holds four rows of X,Y; SetVsCalObject replaces it with the caller's array, so SetCalPoints
    ''' writes into that caller's array.
    ''' </summary>
    Private PcCoordinates(3, 1) As Single

    Public CamCalInfo As New Vs.VisionSetupObject

    ''' <summary>
    ''' One-based quadrant number; rows are QuadIndex - 1, so quadrant 1 uses row 0 and quadrant 4
    ''' uses row 3.
    ''' </summary>
    Public QuadIndex As Integer
    Public isDarkObject As Boolean = False

    Public Event VsToolChanged()
    Public Event VsFoundTarget()

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' btnRecord_Click has no Handles clause, so this is its only hookup.
        AddHandler btnRecord.Click, AddressOf btnRecord_Click
    End Sub

    Public Sub SetVsCalObject(ByVal Quad As Integer, ByVal PcCoord(,) As Single, ByVal CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        QuadIndex = Quad
        ' Copied once here and read later by FindBlob to choose the threshold direction.
        isDarkObject = CalObject.vsIsDarkTarget

        PcCoordinates = PcCoord
        localCalObject.vsEnableThresholdTimer = True

        ' When Z is unused the Z box is emptied and disabled, and SetCalPoints then accepts an
        ' empty Z.
        If Not localCalObject.vsUseZ Then
            txtZ.Enabled = False
            txtZ.Text = ""
            lblZ.Enabled = False
        Else
            txtZ.Enabled = True
            lblZ.Enabled = False
        End If

    End Sub

    Private Sub btnVisLocate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVisLocate.Click
        Dim vcmd As New ModulePvCmdServer.PvCommand
        Dim vresp As New ModulePvCmdServer.PvResponse
        Dim retval As Integer
        ' The threshold timer stays off after a locate; only SetVsCalObject sets it true.
        localCalObject.vsEnableThresholdTimer = False
        retval = vsCamI.Acquire(CamImage.Wait.vsCamAcqWaitForExtTrig)
        isLiveVideo = False
        ' A negative acquire result skips FindBlob, so retval stays negative and VsFoundTarget is
        ' not raised.
        If retval < 0 Then
            MessageBox.Show(vsCamI.ErrorString, "Acquire Failed", _
                MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Else
            retval = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            If retval < 0 Then
                MessageBox.Show(vsEnv.ErrorString, "Display Failed", _
                    MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
            ' The blob is looked for only in a newly acquired image.
            retval = FindBlob()
        End If

        ' The belt-start command is sent whether or not the blob was found, and its response is
        ' not checked.
        vcmd.CmdOut = "recbeltstart"
        vcmd.argOut1 = CStr(localCalObject.vsBelt)
        vresp = PVCmdSend(vcmd)

        If retval = 0 Then
            RaiseEvent VsFoundTarget()
        End If
    End Sub

    ''' <summary>
    ''' Stores the robot's current position (data id 3506: X, Y, Z, ...) as the robot location of
    ''' this quadrant. Z is kept only when Z is used, otherwise 0 is stored.
    ''' </summary>
    Private Sub btnRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim stt As Integer
        Dim robPos() As String
        ' The reply is split on commas into X, Y, Z in that order; a nonzero status stores
        ' nothing.
        robPos = ReadDataId(3506, localCalObject.vsRobot, 1, 0, stt).Split(","c)
        If stt <> 0 Then
            MessageBox.Show("Not connected to controller", "Connection Required", _
                MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If
        ' A bad number or a short reply throws and is ignored, so any boxes or array cells written
        ' before the failure keep their new values.
        Try
            txtX.Text = robPos(0)
            txtY.Text = robPos(1)
            localCalObject.RobotLocations(QuadIndex - 1, 0) = CDbl(robPos(0))
            localCalObject.RobotLocations(QuadIndex - 1, 1) = CDbl(robPos(1))
            localCalObject.RobotLocations(QuadIndex - 1, 2) = 0.0
            If localCalObject.vsUseZ Then
                txtZ.Text = robPos(2)
                localCalObject.RobotLocations(QuadIndex - 1, 2) = CDbl(robPos(2))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes a one-based position, e.g. 3 maps to row 2. It converts that row's vision X,Y into PC
    ''' coordinates; with setRobot True it changes nothing.
    ''' </summary>
    Private Sub SetCalPoints(ByVal position As Integer, ByVal setRobot As Boolean)
        Dim pt As PointF
        If localCalObject Is Nothing Then Exit Sub
        Try
            position -= 1

            If position > -1 And position < 4 Then
                ' Conversion needs X and Y text, and Z text too unless Z is unused.
                If txtX.Text.Length > 0 And txtY.Text.Length > 0 And (txtZ.Text.Length > 0 Or Not localCalObject.vsUseZ) Then
                    If Not setRobot Then
                        pt = New PointF
                        pt = VsGlobal.VisionToPC(localCalObject.VisionLocations(position, 0), localCalObject.VisionLocations(position, 1), 0.0, 0.0)
                        PcCoordinates(position, 0) = pt.X
                        PcCoordinates(position, 1) = pt.Y
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Data entry error for position " & position.ToString, "Entry error", _
                    MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when a blob was found and stored, otherwise -1.
    ''' </summary>
    Private Function FindBlob() As Integer

        Dim retIndex As Integer = -1
        Dim blobId As Integer = 0
        Dim targetIndex As Integer = -1
        Dim objArea As Double
        Dim vsConnect As Connectivity
        Dim vsToolRect As vbVsToolRect
        Dim vsCurrentRobot As Vs.RobotCalibration
        Dim ImageBuff() As Byte
        Dim vbRetVal As Integer
        Dim ObjList(4) As Double
        Dim maxArea As Double
        Dim sortTable(3) As Double
        Try
            vsCurrentRobot = vsCurrentTool

            targetIndex = 1

            targetIndex = QuadIndex

            ' Turning live video off also raises VsToolChanged.
            SetLiveVideo(False)

            vsToolRect = New vbVsToolRect
            ReDim vsToolRect.dCenter(1)

            vsToolRect.dCenter(0) = localCalObject.xPos
            vsToolRect.dCenter(1) = localCalObject.yPos
            vsToolRect.dWidth = localCalObject.width
            vsToolRect.dHeight = localCalObject.height

            vsConnect = New Connectivity(vsCamI.oCamImage, vsToolRect, 1, 1000, 5000, 10000)
            vsConnect.eDisplayMode = DisplayMode.vsDisplayWithImage
            vsConnect.yGrayscaleInput = -1
            ' lBlackToWhite is zeroed first, so for a dark target it remains 0 while lWhiteToBlack
            ' carries the threshold.
            vsConnect.lBlackToWhite = 0
            If isDarkObject Then
                vsConnect.lWhiteToBlack = localCalObject.Threshold
            Else
                vsConnect.lBlackToWhite = localCalObject.Threshold
            End If
            vbRetVal = vsConnect.DoIt

            ' Any nonzero result counts as failure and jumps to cleanup with retIndex still -1.
            If vbRetVal Then
                Console.WriteLine("Connectivity failed " + vbCrLf + vsConnect.ErrorString)
                GoTo Cd
            End If

            ReDim ImageBuff((CInt(vsFrameWidth))), ObjList(3)
            ReDim ImageBuff(20000), sortTable(2)

            vbRetVal = vsConnect.FindConnectivityBlob(Connectivity.Relation.vsFirst)
            If vbRetVal <> 0 Then
                Console.WriteLine("No blobs found")
                GoTo Cd
            End If

            maxArea = 0
            ' Walks the blobs from vsFirst through vsChildOf, keeping the one with the strictly
            ' largest area, so on ties the first one wins. If every area is 0, ObjList keeps the
            ' zeros from the ReDim.
            Do
                objArea = vsConnect.GetConnectivityDoubleFeature(Connectivity.Feature.vsConnectivityArea)
                If objArea > maxArea Then
                    maxArea = objArea
                    blobId = vsConnect.GetConnectivityLongFeature(Connectivity.Feature.vsConnectivityBlobId)
                    ObjList(0) = vsConnect.GetConnectivityDoubleFeature(Connectivity.Feature.vsConnectivityMeanX)
                    ObjList(1) = vsConnect.GetConnectivityDoubleFeature(Connectivity.Feature.vsConnectivityMeanY)
                    ObjList(2) = vsConnect.GetConnectivityDoubleFeature(Connectivity.Feature.vsConnectivityRadius)
                End If
            Loop While (vsConnect.FindConnectivityBlob(Connectivity.Relation.vsChildOf) = 0)

            ' The radius is passed for both width and height.
            DrawTarget(ObjList(0), ObjList(1), ObjList(2), ObjList(2))
            Try
                ' Clears the previous marker at the coordinates shown in the text boxes; CInt
                ' rounds "12.5000" to 12, and empty boxes throw and are ignored.
                vsCurrentRobot.TargetRemoveDisplay(CInt(txtVisX.Text), CInt(txtVisY.Text))
            Catch
            End Try
            vsCurrentRobot.TargetAddDisplay(ObjList(0), ObjList(1), ObjList(2))

            'fill the current uprobot calibration object with the newly acquired data
            txtVisX.Text = Format(ObjList(0), "##00.0000")
            ' The format gives at least two integer digits and four decimals, e.g. 5.2 becomes
            ' "05.2000".
            txtVisY.Text = Format(ObjList(1), "##00.0000")
            localCalObject.VisionLocations(QuadIndex - 1, 0) = ObjList(0)
            localCalObject.VisionLocations(QuadIndex - 1, 1) = ObjList(1)
            localCalObject.VisionLocations(QuadIndex - 1, 2) = 0.0

            ' Passes the one-based QuadIndex, so the vision point just stored is converted at
            ' once.
            SetCalPoints(targetIndex, False)
            retIndex = 0
' Both the success and failure paths reach this label, so the connectivity tool is disposed either
' way.
Cd:
            vsConnect.Dispose()
            Return retIndex

        Catch exc As System.Exception
            retIndex = -1
            ' The exception source is the message text and its message is the caption.
            MessageBox.Show(exc.Source, exc.Message, MessageBoxButtons.OK, _
                        MessageBoxIcon.Stop)
        End Try
        Return retIndex
    End Function

    ''' <summary>
    ''' Repaints the panel, redraws the calibration object in edit mode, then draws a yellow cross
    ''' at x,y.
    ''' </summary>
    Private Sub DrawTarget(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        Dim g As Graphics = vsWindow1.vsPanel.CreateGraphics
        Dim drawer As VsDraw

        vsWindow1.vsPanel.Refresh()
        localCalObject.Draw(OperationMode.VsEditMode, False)
        drawer = New VsDraw
        drawer.Cross(g, x, y, 0, Color.Yellow)
    End Sub

    Private Sub SetLiveVideo(ByVal isLive As Boolean)
        VsGlobal.LiveVideo(isLive)
        If Not isLive Then
            RaiseEvent VsToolChanged()
        End If
    End Sub


    Private Sub btnFree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFree.Click
        Dim FreeStr As String
        Dim vcmd As New ModulePvCmdServer.PvCommand
        Dim vresp As New ModulePvCmdServer.PvResponse

        ' Nothing is sent unless auto-free is enabled and the controller link is active.
        If Not localCalObject.vsAutoFreeRobot Then Exit Sub
        If GPLCOMM.IsActive Then
            FreeStr = ""
            If localCalObject.vsAutoFreeJt1 = True Then
                FreeStr &= "1|"
            End If

            If localCalObject.vsAutoFreeJt2 = True Then
                FreeStr &= "2|"
            End If

            If localCalObject.vsAutoFreeJt3 = True Then
                FreeStr &= "3|"
            End If

            If localCalObject.vsAutoFreeJt4 = True Then
                FreeStr &= "4|"
            End If

            If localCalObject.vsAutoFreeJt5 = True Then
                FreeStr &= "5|"
            End If

            If localCalObject.vsAutoFreeJt6 = True Then
                FreeStr &= "6|"
            End If
            ' Joints 1, 2 and 4 give "1|2|4"; with no joints selected an empty list is sent.
            FreeStr = FreeStr.TrimEnd("|"c)

            vcmd.CmdOut = "free"
            vcmd.argOut1 = FreeStr

            vresp = PVCmdSend(vcmd)
        End If


    End Sub
End Class
