' Lets the user pick the threshold level of a robot calibration object and previews it on the
' camera image. vsSetForm binds the calibration object and starts Timer1. From then on, the text
' box, the trackbar and the object's Threshold are kept in step: scrolling and auto-detection
' write into the object, and the timer copies the object's value back into the controls. Each
' threshold change acquires a new frame and runs ThresholdImage over the calibration rectangle.
' Mouse-up, mouse-leave and preview release acquire again to show the unthresholded frame.
Imports ObmeRel

Public Class wzThreshold
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set only by vsSetForm, and every handler reads the rectangle or Threshold through it, so
    ''' that call must come first.
    ''' </summary>
    Dim localCalObject As Vs.RobotCalibration

    Dim SkipEvent As Boolean = False

    Private isThreshEnable As Boolean = False
    Private isThreshBusy As Boolean = False
    Private robTarget As New Vs.CalTarget
    ''' <summary>
    ''' Set while a scroll is being handled so Timer1_Tick skips its sync. The message boxes in the
    ''' scroll handler pump messages, which lets the timer tick mid-scroll.
    ''' </summary>
    Private noUpdate As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '---------------------------------------
    ' Show threshold settings in form 
    '   param     ref CalObject  -  master calobject
    Public Sub vsSetForm(ByRef CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        txtLevel.Text = CalObject.Threshold.ToString
        Trackbar1.Value = CalObject.Threshold
        ' The timer starts only once the object is bound, so a tick never meets a Nothing
        ' localCalObject.
        Timer1.Enabled = True
    End Sub
    '---------------------------------------
    ' Tool access to threshold setting
    '   Returns Integer - current setting
    Public Function vsGetThresh() As Integer
        ' CInt throws if the text box holds non-numeric text.
        Return (CInt(txtLevel.Text))
    End Function
    '---------------------------------------
    ' Use automatic threshold detection to
    '   set threshold level
    Private Sub btnAutoThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoThreshold.Click

        Dim thr As New CamImage.AutoThreshold
        Dim tool As New vbVsToolRect
        Dim rc As Integer
        Dim x As Double
        Dim y As Double
        Dim height As Double
        Dim width As Double

        ' A two-element array, indexes 0 and 1, that receives the x and y of the rectangle centre
        ' below.
        tool.dCenter = New Double(1) {}
        ' A failed acquire is only logged, and detection then runs on whatever image is held.
        rc = vsCamI.Acquire(CamImage.Wait.WaitForNext)
        If rc < 0 Then
            ' Error Handling
            Console.WriteLine(vsCamI.ErrorString)
        End If

        x = localCalObject.xPos
        y = localCalObject.yPos
        width = localCalObject.width
        height = localCalObject.height

        tool.dCenter(0) = x
        tool.dCenter(1) = y
        tool.dWidth = width
        tool.dHeight = height

        thr.oCamImage = vsCamI.oCamImage
        thr.tToolRect = tool
        rc = thr.DoIt()

        ' Only the first detected level is used, and it becomes the upper bound over a lower bound
        ' of 0.
        If rc >= 0 Then
            txtLevel.Text = thr.iThresholds(0).ToString
            localCalObject.Threshold = thr.iThresholds(0)
            ThresholdImage(0, thr.iThresholds(0))
            MessageBox.Show("Automatic Threshold value = " & localCalObject.Threshold,
                                            "Auto-Thresh", MessageBoxButtons.OK)
            Trackbar1.Value = localCalObject.Threshold
            ' After the message box closes, a fresh plain frame replaces the thresholded preview.
            rc = vsCamI.Acquire(CamImage.Wait.WaitForNext)
            rc = vsEnv.Display(vsCamI.oCamImage, 0, -1)

        End If
    End Sub

    '------------------------------------------------------------------------------
    ' Event procedures for threshold level change
    '      - trackbar change
    '      - trackbar mouse up
    Private Sub TrackBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Trackbar1.MouseUp

        ' putting this in mouse up() temporarily 
        Dim rc As Integer
        rc = vsCamI.Acquire(CamImage.Wait.WaitForNext)
        rc = vsEnv.Display(vsCamI.oCamImage, 0, -1)
        noUpdate = False
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) _
                                                                    Handles Trackbar1.Scroll
        Dim rc As Integer
        ' Text box, trackbar and object all take the same new value before the preview is redrawn.
        Trackbar1.Value = e.NewValue
        noUpdate = True
        localCalObject.vsEnableThresholdTimer = False
        txtLevel.Text = CStr(Trackbar1.Value)
        localCalObject.Threshold = Trackbar1.Value
        rc = vsCamI.Acquire(CamImage.Wait.WaitForNext)
        If (rc < 0) Then
            MessageBox.Show(vsCamI.ErrorString, "Acquire Failed",
                  MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            rc = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            If (rc < 0) Then
                MessageBox.Show(vsEnv.ErrorString, "Display Failed",
                      MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Clears tool overlays so that only the thresholded image is drawn next.
            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
        End If

        ' For example, a trackbar at 120 calls ThresholdImage(0, 120).
        ThresholdImage(0, CInt(Trackbar1.Value))
        noUpdate = False
    End Sub

    '-----------------------------------------------------------------------------
    ' Event procedures for Preview button
    Private Sub btnPreview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseUp
        ' Releasing the button restores a plain live frame.
        PreviewImage(True)
    End Sub

    Private Sub btnPreview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPreview.MouseDown
        ' Holding the button down shows the image thresholded at the current object level.
        PreviewImage(False)
    End Sub


    Private Sub PreviewImage(ByVal reset As Boolean)
        Dim i As Integer

        If (reset) Then
            i = vsCamI.Acquire(CamImage.Wait.WaitForNext)
            i = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            Application.DoEvents()
        Else
            i = vsCamI.Acquire(CamImage.Wait.WaitForNext)
            If (i < 0) Then
                ' Error Handling
                Console.WriteLine(vsCamI.ErrorString)
            End If
            ThresholdImage(0, localCalObject.Threshold)
            Application.DoEvents()
        End If

        ' Both branches clear isLiveVideo.
        isLiveVideo = False
    End Sub

    ''' <summary>
    ''' Marks the calibration for dark squares and pushes the text-box level into the object and the
    ''' trackbar.
    ''' </summary>
    Private Sub UpdateTool()

        localCalObject.DarkSquares = True
        localCalObject.Threshold = CInt(txtLevel.Text)
        Trackbar1.Value = CInt(txtLevel.Text)

    End Sub

    Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
        Dim thr As ObmeRel.Threshold
        Dim toolRect As New ObmeRel.vbVsToolRect
        Dim height As Double
        Dim width As Double

        toolRect.dCenter = New Double(1) {}

        Dim x As Double = localCalObject.xPos
        Dim y As Double = localCalObject.yPos
        width = localCalObject.width
        height = localCalObject.height

        toolRect.dCenter(0) = x
        toolRect.dCenter(1) = y
        toolRect.dWidth = width
        toolRect.dHeight = height

        ' Source and destination are the same image, so the thresholded result overwrites the
        ' acquired frame until the next Acquire.
        thr = New ObmeRel.Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, toolRect, vsCamI.oCamImage, 7, 0)
        thr.DoIt()
        vsEnv.Display(vsCamI.oCamImage, 0, -1)

    End Sub

    Private Sub Trackbar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Trackbar1.MouseLeave
        Dim rc As Integer
        rc = vsCamI.Acquire(CamImage.Wait.WaitForNext)
        rc = vsEnv.Display(vsCamI.oCamImage, 0, -1)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Skipped while a scroll is running, so the handler's values are not overwritten.
        If noUpdate Then Exit Sub
        ' For example, if the object's Threshold becomes 90 while the text shows 120, both
        ' controls are set to 90.
        If (localCalObject.Threshold <> CInt(txtLevel.Text)) Then
            txtLevel.Text = CStr(localCalObject.Threshold)
            Trackbar1.Value = localCalObject.Threshold
        End If
    End Sub
End Class
