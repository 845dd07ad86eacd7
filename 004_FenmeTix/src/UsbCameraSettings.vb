' Shows a camera's settings as a column of property controls and draws brightness histograms of
' the camera image, with an extra red, green and blue histogram for a color camera. The
' constructor builds a tool rectangle covering the whole frame, sets up the controls and the
' window height in SetFields, then starts Timer1 only if live video is already on. Button1
' switches live video and Timer1 on and off together. Each timer tick redraws the histograms
' through UpdateDisplay, and releasing a slider redraws them only while live video is off.
Option Strict Off
Option Explicit On 
Partial Public Class UsbCameraSettings

	Public Sub New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()

        SetStyle(ControlStyles.DoubleBuffer, True)
		'Add any initialization after the InitComponent() call
        pGraph1.graphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.RED_BAR
        pGraph2.graphMode = PreciseGraph.Precise2dMultiGraph.GplDrawMode.RED_BAR

        ' ReDim with an upper bound of 1 gives dCenter two elements before ToolRect is handed to
        ' ConvertRect.
        ReDim ToolRect.dCenter(1)
        Dim iRect As ObmeRel.vbVsImRect
        With iRect
            .iX = 0
            .iY = 0
            ' The far edge is the last pixel index, so a 640 by 480 frame gives a width of 639 and
            ' a height of 479.
            .iHeight = (vsFrameHeight - 1)
            .iWidth = (vsFrameWidth - 1)
        End With
        ' ToolRect receives the converted rectangle, and UpdateDisplay passes it to every
        ' histogram, so each histogram covers the full frame.
        vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CT_CamImage, ToolRect, iRect)

        'Check if camera is color
        pGraph1.Enabled = IsCameraColor(vsCamI)

        Call SetFields()
        ' The live state at open sets the button caption and the timer in the same pairing that
        ' Button1_Click uses.
        If Not isLiveVideo Then
            Button1.Text = "Start Live"
            Timer1.Enabled = False
        Else
            Button1.Text = "Stop Live"
            Timer1.Enabled = True
        End If
	
	End Sub

    Public noUpdate As Boolean = False
    ''' <summary>
    ''' Set while a tick runs so that a tick arriving meanwhile returns at once instead of running
    ''' UpdateDisplay again.
    ''' </summary>
    Public timerBusy As Boolean = False
    Public isContinuous As Boolean = False
    Public ToolRect As New ObmeRel.vbVsToolRect
    ''' <summary>
    ''' Reassigned for each channel in UpdateDisplay.
    ''' </summary>
    Public Hist As ObmeRel.Histogram
    Public fWidth As Single
    Public fHeight As Single

    Private Sub UpdateDisplay()

        ' Any exception in here is swallowed, so a failed histogram just leaves the graphs as they
        ' were.
        Try
            If chkHistogram.Checked Then
                Dim i As Integer
                ' Only row 0 of plY is filled (brightness), and only rows 1 to 3 of plData (red,
                ' green, blue); the other rows stay zero.
                Dim plY(3, 255) As Single
                Dim plData(3, 255) As Single
                Dim plX(255) As Single

                ' The x axis is the bin index 0 to 255.
                For i = 0 To 255
                    plX(i) = i
                Next i
                Hist = New ObmeRel.Histogram(vsCamI.oCamImage, 7, ToolRect)
                Hist.eDisplayMode = ObmeRel.DisplayMode.Processing
                Hist.DoIt()
                For i = 0 To 255
                    plY(0, i) = Hist.plData(i)
                Next i
                Hist.Dispose()
                pGraph2.gplDrawGraph(plX, plY, 255)

                'Red
                If IsCameraColor(vsCamI) Then
                    Hist = New ObmeRel.Histogram(vsCamI.oRedImage, 7, ToolRect)  'Red
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Processing
                    Hist.DoIt()
                    For i = 0 To 255
                        plData(1, i) = Hist.plData(i)
                    Next i
                    Hist.Dispose()

                    'Green
                    Hist = New ObmeRel.Histogram(vsCamI.oGreenImage, 7, ToolRect)
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Processing
                    Hist.DoIt()
                    For i = 0 To 255
                        plData(2, i) = Hist.plData(i)
                    Next i
                    Hist.Dispose()

                    'Blue
                    Hist = New ObmeRel.Histogram(vsCamI.oBlueImage, 7, ToolRect)
                    Hist.eDisplayMode = ObmeRel.DisplayMode.Processing
                    Hist.DoIt()
                    For i = 0 To 255
                        plData(3, i) = Hist.plData(i)
                    Next i
                    pGraph1.gplDrawGraph(plX, plData, 255)
                End If 'IsColor
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each property control is initialized with its own index 0 to 11, while the three RGB gain
    ''' controls reuse indexes 1 to 3. The window height is the sum of the heights of the controls
    ''' whose GplHeight is True, plus Panel1 and 75 pixels. For example, three visible 30 pixel
    ''' controls and a 100 pixel panel give 90 + 100 + 75 = 265.
    ''' </summary>
    Private Sub SetFields()
        Dim height As Integer
        Dim cameraName As String

        Try
            Dim oEnvironInfo As New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
            Dim valid As Integer = oEnvironInfo.Inq()
            ' The device name is found by mapping vsCamNum to a DirectShow camera index. On any
            ' error the title and the height are left unchanged.
            cameraName = oEnvironInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).DeviceName
            Me.Text = "Camera Settings for '" + cameraName + "'"
            pBrightness.GplInitForm(0)
            pContrast.GplInitForm(1)
            pHue.GplInitForm(2)
            pSaturation.GplInitForm(3)
            pSharpness.GplInitForm(4)
            pGamma.GplInitForm(5)
            pColorEnable.GplInitForm(6)
            pWhiteBalance.GplInitForm(7)
            pBacklight.GplInitForm(8)
            pGain.GplInitForm(9)
            pExposure.GplInitForm(10)
            pPixelClock.GplInitForm(11)

            pGainRed.GplInitForm(1)
            pGainGreen.GplInitForm(2)
            pGainBlue.GplInitForm(3)

            If pBrightness.GplHeight = True Then height = height + pBrightness.Height
            If pContrast.GplHeight = True Then height = height + pContrast.Height
            If pHue.GplHeight = True Then height = height + pHue.Height
            If pSaturation.GplHeight = True Then height = height + pSaturation.Height
            If pSharpness.GplHeight = True Then height = height + pSharpness.Height
            If pGamma.GplHeight = True Then height = height + pGamma.Height
            If pColorEnable.GplHeight = True Then height = height + pColorEnable.Height
            If pWhiteBalance.GplHeight = True Then height = height + pWhiteBalance.Height
            If pBacklight.GplHeight = True Then height = height + pBacklight.Height
            If pGain.GplHeight = True Then height = height + pGain.Height
            If pExposure.GplHeight = True Then height = height + pExposure.Height
            If pPixelClock.GplHeight = True Then height = height + pPixelClock.Height
            ' The three RGB gain controls count together, based only on pGainRed.
            If pGainRed.GplHeight = True Then
                height = height + pGainRed.Height
                height = height + pGainGreen.Height
                height = height + pGainBlue.Height
            End If
            height = height + Panel1.Height
            Me.Height = height + 75
        Catch
        End Try
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Timer1.Enabled = False
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        pBacklight_GplScrollBarRelease()
    End Sub

    ''' <summary>
    ''' A release on any of the twelve sliders pushes all twelve values, not just the one that
    ''' moved. While live video is on, Timer1 redraws instead.
    ''' </summary>
    Private Sub pBacklight_GplScrollBarRelease() Handles pContrast.GplScrollBarRelease, _
    pHue.GplScrollBarRelease, pSaturation.GplScrollBarRelease, pSharpness.GplScrollBarRelease, pGamma.GplScrollBarRelease, _
    pColorEnable.GplScrollBarRelease, pWhiteBalance.GplScrollBarRelease, pBacklight.GplScrollBarRelease, pBrightness.GplScrollBarRelease, _
    pGain.GplScrollBarRelease, pExposure.GplScrollBarRelease, pPixelClock.GplScrollBarRelease
        pBrightness.GplUpdateValue()
        pContrast.GplUpdateValue()
        pHue.GplUpdateValue()
        pSaturation.GplUpdateValue()
        pSharpness.GplUpdateValue()
        pGamma.GplUpdateValue()
        pColorEnable.GplUpdateValue()
        pWhiteBalance.GplUpdateValue()
        pBacklight.GplUpdateValue()
        pGain.GplUpdateValue()
        pExposure.GplUpdateValue()
        pPixelClock.GplUpdateValue()
        If Not isLiveVideo Then
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The RGB gain sliders only trigger a redraw here and push no values.
    ''' </summary>
    Private Sub pRGB_GplScrollBarRelease() Handles pGainRed.GplScrollBarRelease, pGainGreen.GplScrollBarRelease, _
    pGainBlue.GplScrollBarRelease
        If Not isLiveVideo Then
            UpdateDisplay()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' LiveVideo and Button1.Text follow the global isLiveVideo state, and the timer runs only
        ' while live video is on.
        If isLiveVideo Then
            LiveVideo(False)
            Button1.Text = "Start Live"
            Timer1.Enabled = False
        Else
            LiveVideo(True)
            Button1.Text = "Stop Live"
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If timerBusy Then
            Exit Sub
        End If
        timerBusy = True
        Try
            UpdateDisplay()
        Catch ex As Exception
            ' An error stops the timer, so redraws end until Button1 enables it again.
            Timer1.Enabled = False
        End Try
        timerBusy = False
    End Sub

    Private Sub btnContinous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Only checking the box redraws; unchecking leaves the last graphs drawn.
    ''' </summary>
    Private Sub chkHistogram_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHistogram.CheckedChanged
        If chkHistogram.Checked Then
            UpdateDisplay()
        End If
    End Sub
End Class
