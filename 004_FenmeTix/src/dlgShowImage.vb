' Shows camera frames in a dialog and lets the user tune colour gains, gain, offset and exposure
' with trackbars. Each refresh writes the trackbar values into the camera's image settings,
' acquires a frame, saves it to a BMP file, loads a copy into PictureBox1 and, if requested, plots
' histograms: the whole image on PGraph2 and, on colour cameras, the red, green and blue planes on
' PGraph1. Timer1 repeats the refresh for continuous mode. While the timer runs, a trackbar scroll
' only stores its value and the next tick applies it. Camera, frame size and paths come from
' shared globals such as vsCamI and vsFrameWidth.
Imports System.ComponentModel
Imports ObmeRel
Imports PreciseGraph

Partial Public Class dlgShowImage
    Inherits System.Windows.Forms.Form

    Public noUpdate As Boolean = False
    ''' <summary>
    ''' Set while Timer1_Tick runs so an overlapping tick returns at once.
    ''' </summary>
    Public timerBusy As Boolean = False
    Public isContinuous As Boolean = False
    ''' <summary>
    ''' ToolRect is set in the constructor to the full frame and is the region every histogram is
    ''' computed over.
    ''' </summary>
    Public ToolRect As New vbVsToolRect, Hist As Histogram
    Public fWidth As Single, fHeight As Single

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Vs_DisplayPicture()
        PGraph1.graphMode = Precise2dMultiGraph.GplDrawMode.Define_Line
        PGraph2.graphMode = Precise2dMultiGraph.GplDrawMode.Define_Line
        ' Allocates the two-element centre array (x, y) so ConvertRect has somewhere to write it.
        ToolRect.dCenter = New Double(1) {}
        Dim camRect As New vbVsImRect
        camRect.iX = 0
        camRect.iY = 0
        ' Sizes are last pixel indices, so a 640-wide frame gives iWidth 639.
        camRect.iHeight = vsFrameHeight - 1
        camRect.iWidth = vsFrameWidth - 1
        vsCamI.ConvertRect(CamImage.ConvType.PI_CONV_IR_TO_TR, ToolRect, camRect)
        ' PGraph1 plots the colour planes, so it is only useful on a colour camera.
        PGraph1.Enabled = IsCameraColor(vsCamI)
    End Sub

    Public Sub Vs_DisplayPicture()
        ' Any failure here is swallowed, so the form still opens with whatever values were set
        ' before the error.
        Try

            noUpdate = True         ' Force "dirty" flag during initialization.
            ' Converts the frame rate to a period in milliseconds: 30 frames per second gives
            ' 1/30*1000 = 33.3, stored as 33 in the Integer Interval.
            Timer1.Interval = 1 / vsLiveFrameRate * 1000
            btnStart.Text = "Continuous Start"

            LiveVideo(False)        ' Start up in graphics mode.
            gbColor.Enabled = IsCameraColor(vsCamI)

            ' Get current camera image information.
            Dim iInfo As New CamImage.CamImageInfo(vsCamI.oCamImage)
            iInfo.Inq()

            ' Color image gain adjustment.
            If IsCameraColor(vsCamI) Then
                ' Trackbars hold colour gains times 10, so a gain of 1.5 becomes 15. UpdateDisplay
                ' divides by 10 again.
                tbRed.Value = CInt(iInfo.dGainRed * 10)
                tbGreen.Value = CInt(iInfo.dGainGreen * 10)
                tbBlue.Value = CInt(iInfo.dGainBlue * 10)
            Else
                tbRed.Value = 0
                tbGreen.Value = 0
                tbBlue.Value = 0
            End If

            ' Gain is held times 100: 0.75 becomes 75.
            tbGain.Value = CInt(iInfo.dGain * 100)
            tbOffset.Value = CInt(iInfo.dOffset)

            ' An exposure beyond the trackbar range pins the bar at Maximum and disables it.
            ' UpdateDisplay then writes that Maximum back to the camera.
            If iInfo.dExposureTime <= tbExposure.Maximum Then
                tbExposure.Value = CInt(iInfo.dExposureTime)
            Else
                tbExposure.Value = tbExposure.Maximum
                tbExposure.Enabled = False
                lblExposure.Enabled = False
            End If

            noUpdate = False        ' Turn on automatic updating.

            UpdateDisplay()         ' Initialize picture.
        Catch ex As Exception

        End Try

    End Sub


    Private Sub UpdateDisplay()

        ' Labels show the unscaled values, for example 15 shows as 1.5.
        lblRedValue.Text = tbRed.Value / 10
        lblGreenValue.Text = tbGreen.Value / 10
        lblBlueValue.Text = tbBlue.Value / 10

        lblGainValue.Text = tbGain.Value / 100
        lblOffsetValue.Text = tbOffset.Value
        lblExposureValue.Text = tbExposure.Value

        ' Display current iamge information.
        Dim tmpstr As String
        Dim i, j, retc As Integer

        ' Get current camera image information.
        Dim iInfo As New CamImage.CamImageInfo(vsCamI.oCamImage)
        ' Reads the current settings first, so fields not changed below keep their values when Set
        ' writes the whole block back.
        iInfo.Inq()

        ' Color Image Gain Adjustment.
        If IsCameraColor(vsCamI) Then
            iInfo.dGainRed = tbRed.Value / 10
            iInfo.dGainBlue = tbBlue.Value / 10
            iInfo.dGainGreen = tbGreen.Value / 10
        End If

        ' Adjust Image Gain offset, and exposure time.
        iInfo.dGain = tbGain.Value / 100
        iInfo.dOffset = tbOffset.Value
        iInfo.dExposureTime = tbExposure.Value

        ' Settings must reach the camera before Acquire so the new frame reflects them.
        iInfo.Set()

        ' A nonzero return code leaves the previous picture in place.
        retc = vsCamI.Acquire(CamImage.Wait.NO_WAIT_TILL_DONE)
        If retc <> 0 Then Exit Sub

        j = 0
        tmpstr = "ti"

        ' Exceptions after this point are swallowed here, so Timer1_Tick only sees failures from
        ' the settings and acquire steps above.
        Try
            ' The frame goes through a file, VsAppPath plus "ti.bmp", which is overwritten on
            ' every refresh.
            Dim tmp As String = VsAppPath + tmpstr + ".bmp"
            tFileIO.pcFileName = tmp
            tFileIO.eFileType = LoadStoreImage.FileType.BMP
            If tFileIO.SaveImageData(vsCamI.oCamImage) = 0 Then
                ' A Bitmap loaded from a file keeps the file locked. Copying it and disposing the
                ' original frees the file for the next save.
                Dim bitmp As New Bitmap(tmp)
                ' Convert loaded image to a TRUE RGB image
                Dim newbit As New Bitmap(bitmp)
                Console.WriteLine(tFileIO.iResultFlags)
                ' The old picture is disposed after the swap so repeated ticks don't pile up
                ' undisposed bitmaps.
                Dim oldImg As Image = PictureBox1.Image
                PictureBox1.Image = newbit
                If oldImg IsNot Nothing Then oldImg.Dispose()
                bitmp.Dispose()

                If chkHistogram.Checked Then
                    ' Each array has four rows of 256 bins. Row 0 of GrphData holds the whole
                    ' image, and rows 1 to 3 of GrphData1 hold red, green and blue.
                    Dim GrphData(3, 255) As Single     ' Graphing data array for 3 images.
                    Dim GrphData1(3, 255) As Single
                    Dim PlotX(255) As Single
                    For i = 0 To 255
                        PlotX(i) = i
                    Next
                    ' Each Histogram is built over ToolRect, run, copied into its row, and
                    ' disposed before the next one is created.
                    Hist = New Histogram(vsCamI.oCamImage, 7, ToolRect)
                    Hist.eDisplayMode = 100
                    Hist.DoIt()
                    For i = 0 To 255
                        GrphData(0, i) = CType(Hist.plData(i), Single)
                    Next
                    Hist.Dispose()
                    ' Graph the average of all 3 images.
                    PGraph2.gplDrawGraph(PlotX, GrphData, 255)
                    If IsCameraColor(vsCamI) Then
                        Hist = New Histogram(vsCamI.oRedImage, 7, ToolRect)
                        Hist.eDisplayMode = 100
                        Hist.DoIt()
                        For i = 0 To 255
                            GrphData1(1, i) = CType(Hist.plData(i), Single)
                        Next
                        Hist.Dispose()
                        Hist = New Histogram(vsCamI.oGreenImage, 7, ToolRect)
                        Hist.eDisplayMode = 100
                        Hist.DoIt()
                        For i = 0 To 255
                            GrphData1(2, i) = CType(Hist.plData(i), Single)
                        Next
                        Hist.Dispose()
                        Hist = New Histogram(vsCamI.oBlueImage, 7, ToolRect)
                        Hist.eDisplayMode = 100
                        Hist.DoIt()
                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                        For i = 0 To 255
                            GrphData1(3, i) = CType(Hist.plData(i), Single)
                        Next
                        Hist.Dispose()
                        ' Graph the color seperations on a multigraph.
                        PGraph1.gplDrawGraph(PlotX, GrphData1, 255)
                    End If
                End If
            Else
                ' On a failed save the result flags go to the console and the picture is
                ' unchanged.
                Console.WriteLine(tFileIO.iResultFlags)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tbRed_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbRed.Scroll
        ' Storing NewValue makes UpdateDisplay read the position being dragged. While the timer
        ' runs, the next tick picks it up instead.
        tbRed.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub tbGreen_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbGreen.Scroll
        tbGreen.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub tbBlue_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbBlue.Scroll
        tbBlue.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub tbGain_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbGain.Scroll
        tbGain.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub tbOffset_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbOffset.Scroll
        tbOffset.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub tbExposure_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles tbExposure.Scroll
        tbExposure.Value = e.NewValue
        If Timer1.Enabled Then Exit Sub
        UpdateDisplay()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Skips this tick if the previous refresh has not finished.
        If timerBusy Then Exit Sub
        timerBusy = True
        Try
            UpdateDisplay()
        Catch ex As Exception
            ' Any exception that escapes ends continuous mode.
            Timer1.Enabled = False      ' Stop on error.
        End Try
        timerBusy = False
    End Sub

    Private Sub dlgShowImage_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stopping the timer keeps ticks from refreshing while the form closes.
        Timer1.Enabled = False
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' Toggles continuous mode. The button text names the action the next click will take.
        If Timer1.Enabled Then
            Timer1.Enabled = False
            btnStart.Text = "Continuous Start"
        Else
            Timer1.Enabled = True
            btnStart.Text = "Continuous Stop"
        End If
    End Sub

    Private Sub chkHistogram_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHistogram.CheckedChanged
        ' Graphs are enabled only while the histogram box is checked, and PGraph1 only on a colour
        ' camera.
        If chkHistogram.Checked Then
            If IsCameraColor(vsCamI) Then
                PGraph1.Enabled = True
            End If
            PGraph2.Enabled = True
        Else
            PGraph1.Enabled = False
            PGraph2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Converts the frame size from pixels to millimetres with the camera's PixelToMM and returns
    ''' both through the ByRef arguments.
    ''' </summary>
    Public Sub GetBufferArea(ByVal vsCam As CamImage, ByRef mmWidth As Single, ByRef mmHeight As Single)
        Dim fromData, toData As Double()
        fromData = New Double(1) {}
        toData = New Double(1) {}
        ' Index 0 carries the width and index 1 the height, matching how toData is read back.
        fromData(0) = CType(vsFrameWidth, Integer)
        fromData(1) = CType(vsFrameHeight, Integer)
        vsCam.PixelToMM(fromData, toData)
        mmWidth = CType(toData(0), Single)
        mmHeight = CType(toData(1), Single)

    End Sub

End Class
