' Provides a settings window for a USB camera: eighteen property sliders bound to indices 0 to 17,
' a live video toggle, and optional intensity and colour histograms of the current frame. The
' constructor builds a full-frame tool rectangle, sizes the form to the sliders, and sets the
' button text and timer to match the current live state. While live, Timer1 redraws the histograms
' on every tick. When not live, they are redrawn after a slider is released or when the histogram
' box is checked. Each histogram is built through the shared Hist field, copied into a graph
' buffer and disposed before the next one is created.
Option Strict Off
Option Explicit On
Imports ObmeRel

Public Class UeyeUsbCameraSettings
    Inherits System.Windows.Forms.Form
    Public noUpdate As Boolean = False
    '- is used to know when to update the Histogram because we are getting data from the live thread
    Public timerBusy As Boolean = False
    Public isContinuous As Boolean = False
    ''' <summary>
    ''' Region that every histogram covers; the constructor sets it to the whole camera frame.
    ''' </summary>
    Public ToolRect As New vbVsToolRect
    ''' <summary>
    ''' Reused in turn for the intensity, red, green and blue histograms, so only one instance
    ''' exists at a time.
    ''' </summary>
    Public Hist As Histogram


    'For drawing the histogram:
    Public fWidth, fHeight As Single

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        pGraph1.graphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.dmLines
        pGraph2.graphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.dmLines
        ' Gives dCenter two elements (indices 0 and 1) before ConvertRect receives ToolRect.
        ReDim ToolRect.dCenter(1)
        Dim imRect As vbVsImRect
        imRect = New vbVsImRect
        imRect.iX = 0
        imRect.iY = 0
        ' Uses inclusive far edges: for a 640 by 480 frame, iWidth is 639 and iHeight is 479, so
        ' the rectangle covers every pixel.
        imRect.iHeight = VsGlobal.vsFrameHeight - 1
        imRect.iWidth = VsGlobal.vsFrameWidth - 1
        VsGlobal.vsCamI.ConvertRect(CamImage.ConvType.ImRectToToolRect, ToolRect, imRect)
        ' The colour graph is only usable for colour cameras, which matches UpdateDisplay filling
        ' it only in that case.
        pGraph1.Enabled = VsGlobal.IsCameraColor(VsGlobal.vsCamI)
        SetFields()
        ' Starts the button text and timer in step with the live state at the moment the form
        ' opens; Button1_Click keeps them in step afterwards.
        If Not isLiveVideo Then
            Button1.Text = "Start Live"
            Timer1.Enabled = False
        Else
            Button1.Text = "Stop Live"
            Timer1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes and draws histograms only while chkHistogram is checked. Any exception is
    ''' swallowed here, so a failed histogram leaves the graphs showing their previous data.
    ''' </summary>
    Private Sub UpdateDisplay()
        Try
            If chkHistogram.Checked Then
                Dim i As Integer
                ' Mono holds the x values 0 to 255. Row 0 of FrameBuffer holds the intensity
                ' counts. Rows 1 to 3 of Distribution hold red, green and blue, and row 0 stays
                ' zero.
                Dim FrameBuffer(3, 255), Mono() As Single, Distribution(,) As Single
                ReDim Distribution(3, 255), Mono(255)
                For i = 0 To 255
                    Mono(i) = i
                Next i
                'get the histogram
                Hist = New ObmeRel.Histogram(VsGlobal.vsCamI.oCamImage, 7, ToolRect)  '' USE NEW STYLE METHOD
                ' Data mode is set before DoIt so that plData is filled with one count per grey
                ' level, 0 to 255.
                Hist.eDisplayMode = ObmeRel.DisplayMode.Data
                Hist.DoIt()

                'graph the values
                For i = 0 To 255
                    FrameBuffer(0, i) = Hist.plData(i)
                Next i
                ' Disposed only after plData has been copied out, because the buffer belongs to
                ' the Hist instance.
                Hist.Dispose()
                pGraph2.gplDrawGraph(Mono, FrameBuffer, 255)


                'Color Histogram
                If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                    ' The three colour planes go through the same sequence as the intensity
                    ' histogram: build, run, copy into their own Distribution row, then dispose.
                    Hist = New Histogram(VsGlobal.vsCamI.oRedImage, 7, ToolRect)
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Data
                    Hist.DoIt()
                    'Put Red into frame buffer
                    For i = 0 To 255
                        Distribution(1, i) = Hist.plData(i)
                    Next
                    Hist.Dispose()

                    Hist = New Histogram(VsGlobal.vsCamI.oGreenImage, 7, ToolRect)
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Data
                    Hist.DoIt()
                    'Put green into frame buffer
                    For i = 0 To 255
                        Distribution(2, i) = Hist.plData(i)
                    Next
                    Hist.Dispose()

                    Hist = New Histogram(VsGlobal.vsCamI.oBlueImage, 7, ToolRect)
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Data
                    Hist.DoIt()
                    'Put blue into frame buffer
                    For i = 0 To 255
                        Distribution(3, i) = Hist.plData(i)
                    Next
                    Hist.Dispose()
                    'Draw the Color Graph
                    pGraph1.gplDrawGraph(Mono, Distribution, 255)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Titles the form with the camera ID, initialises the sliders for property indices 0 to 17,
    ''' and then sizes the form. Any failure is written to the console, and the form keeps whatever
    ''' title and height it had when the failure occurred.
    ''' </summary>
    Private Sub SetFields()
        Try
            '- try and set the edits and arrows
            Dim strCameraName As String
            Dim height As Integer
            Dim tmpEnv As New VisionEnviron.EnvironInfo(VsGlobal.vsEnv.oVisionEnv)
            Dim counts As Integer
            ' Inq runs before the camera list is indexed.
            counts = tmpEnv.Inq()
            ' The current camera number maps through DirectShowCameraIndex to its entry in
            ' UEyeCameras.
            strCameraName = tmpEnv.UEyeCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).cameraID
            Me.Text = "Camera Settings for '" + strCameraName + "'"
            UeyePropertySlider1.GplInitForm(0)
            UeyePropertySlider2.GplInitForm(1)
            UeyePropertySlider3.GplInitForm(2)
            UeyePropertySlider4.GplInitForm(3)
            UeyePropertySlider5.GplInitForm(4)
            UeyePropertySlider6.GplInitForm(5)
            UeyePropertySlider7.GplInitForm(6)
            UeyePropertySlider8.GplInitForm(7)
            UeyePropertySlider9.GplInitForm(8)
            UeyePropertySlider10.GplInitForm(9)
            UeyePropertySlider11.GplInitForm(10)
            UeyePropertySlider12.GplInitForm(11)
            UeyePropertySlider13.GplInitForm(12)
            UeyePropertySlider14.GplInitForm(13)
            UeyePropertySlider15.GplInitForm(14)
            UeyePropertySlider16.GplInitForm(15)
            UeyePropertySlider17.GplInitForm(16)
            UeyePropertySlider18.GplInitForm(17)


            '-set specific height if necessary
            If UeyePropertySlider1.GplHeight() Then height = height + UeyePropertySlider1.Height
            If UeyePropertySlider2.GplHeight() Then height = height + UeyePropertySlider2.Height
            If UeyePropertySlider3.GplHeight() Then height = height + UeyePropertySlider3.Height
            If UeyePropertySlider4.GplHeight() Then height = height + UeyePropertySlider4.Height
            If UeyePropertySlider5.GplHeight() Then height = height + UeyePropertySlider5.Height
            If UeyePropertySlider6.GplHeight() Then height = height + UeyePropertySlider6.Height
            If UeyePropertySlider7.GplHeight() Then height = height + UeyePropertySlider7.Height
            If UeyePropertySlider8.GplHeight() Then height = height + UeyePropertySlider8.Height
            If UeyePropertySlider9.GplHeight() Then height = height + UeyePropertySlider9.Height
            If UeyePropertySlider10.GplHeight() Then height = height + UeyePropertySlider10.Height
            If UeyePropertySlider11.GplHeight() Then height = height + UeyePropertySlider1.Height
            If UeyePropertySlider12.GplHeight() Then height = height + UeyePropertySlider12.Height
            If UeyePropertySlider13.GplHeight() Then height = height + UeyePropertySlider13.Height
            If UeyePropertySlider14.GplHeight() Then height = height + UeyePropertySlider14.Height
            If UeyePropertySlider15.GplHeight() Then height = height + UeyePropertySlider15.Height
            If UeyePropertySlider16.GplHeight() Then height = height + UeyePropertySlider16.Height
            If UeyePropertySlider17.GplHeight() Then height = height + UeyePropertySlider17.Height
            If UeyePropertySlider18.GplHeight() Then height = height + UeyePropertySlider18.Height

            height = height + Panel1.Height
            ' Example: three sliders of height 40 reporting true plus a panel of 100 give 120 +
            ' 100 + 75 = 295.
            Me.Height = height + 75
        Catch ex As Exception
            Console.WriteLine("UEyeCameraSettings:SetFields " + ex.Message)
        End Try
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Stops the timer so that no further histogram refreshes run after Done is pressed.
        Timer1.Enabled = False
    End Sub


    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GplScrollBarRelease()
    End Sub

    ''' <summary>
    ''' A release on any slider makes each listed slider call GplUpdateValue. When video is not
    ''' live, the histograms are then redrawn once, because no timer tick will redraw them.
    ''' </summary>
    Private Sub GplScrollBarRelease() Handles UeyePropertySlider1.GplScrollBarRelease, UeyePropertySlider2.GplScrollBarRelease, UeyePropertySlider3.GplScrollBarRelease, UeyePropertySlider4.GplScrollBarRelease, UeyePropertySlider5.GplScrollBarRelease, UeyePropertySlider6.GplScrollBarRelease, UeyePropertySlider7.GplScrollBarRelease, UeyePropertySlider8.GplScrollBarRelease, UeyePropertySlider9.GplScrollBarRelease, UeyePropertySlider10.GplScrollBarRelease, UeyePropertySlider11.GplScrollBarRelease, UeyePropertySlider12.GplScrollBarRelease, UeyePropertySlider13.GplScrollBarRelease, UeyePropertySlider14.GplScrollBarRelease, UeyePropertySlider15.GplScrollBarRelease, UeyePropertySlider16.GplScrollBarRelease, UeyePropertySlider17.GplScrollBarRelease, UeyePropertySlider18.GplScrollBarRelease
        UeyePropertySlider1.GplUpdateValue()
        UeyePropertySlider2.GplUpdateValue()
        UeyePropertySlider3.GplUpdateValue()
        UeyePropertySlider4.GplUpdateValue()
        UeyePropertySlider5.GplUpdateValue()
        UeyePropertySlider6.GplUpdateValue()
        UeyePropertySlider7.GplUpdateValue()
        UeyePropertySlider8.GplUpdateValue()
        UeyePropertySlider9.GplUpdateValue()
        UeyePropertySlider11.GplUpdateValue()
        UeyePropertySlider12.GplUpdateValue()
        UeyePropertySlider13.GplUpdateValue()
        UeyePropertySlider14.GplUpdateValue()
        UeyePropertySlider15.GplUpdateValue()
        UeyePropertySlider16.GplUpdateValue()
        UeyePropertySlider17.GplUpdateValue()
        UeyePropertySlider18.GplUpdateValue()

        If Not isLiveVideo Then UpdateDisplay()
    End Sub

    Private Sub pRGB_GplScrollBarRelease()
        If Not isLiveVideo Then UpdateDisplay()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        '-startstop live video
        If isLiveVideo Then
            ' Switching live video off also stops the timer, so the histograms stay as they were
            ' on the last frame drawn.
            VsGlobal.LiveVideo(False)
            Button1.Text = "Start Live"
            Timer1.Enabled = False
        Else
            VsGlobal.LiveVideo(True)
            Button1.Text = "Stop Live"
            Timer1.Enabled = True
        End If

    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Skips a tick that arrives while the previous update is still running. The flag is
        ' cleared afterwards so the next tick can run.
        If timerBusy Then Return
        timerBusy = True
        Try
            UpdateDisplay()
        Catch ex As Exception
            ' An exception reaching this point stops further ticks instead of repeating the
            ' failure on every tick.
            Timer1.Enabled = False
        End Try
        timerBusy = False
    End Sub
    Private Sub chkHistogram_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHistogram.CheckedChanged
        ' Checking the box draws at once without waiting for a tick or a slider release.
        ' Unchecking leaves the last graphs on screen.
        If chkHistogram.Checked Then
            UpdateDisplay()
        End If
    End Sub
End Class
