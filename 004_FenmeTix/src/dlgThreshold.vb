' A dialog that previews a binary or grayscale-edge threshold on the live camera image without
' losing the original picture. On construction it copies the full frame into a private backup and
' switches to mono display. Each scroll of the threshold bar first restores that backup and then
' thresholds and redisplays, so the effects never stack. PvDoit applies the current setting once,
' without restoring first. Closing restores the original, returns to colour display and frees the
' backup.
Option Strict Off
Option Explicit On 



Public Class dlgThreshold

    Public Enum PVMode
        BackupImage
        ThreshBinary
        ThreshEdge
        RestoreImage
    End Enum
    Public Enum PvtMode
        Binary
        Edge
    End Enum
    ''' <summary>
    ''' Full-frame copy of the camera image, taken in initForm and read back by every RestoreImage;
    ''' it is disposed only on Closing.
    ''' </summary>
    Private vsCamImageBackup As ObmeRel.CamImage

    Private vsThreshMode As PvtMode
    Private vsCountWhite As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Call initForm()
    End Sub

    ''' <summary>
    ''' Setting the mode also retitles the dialog, so set it before showing the form.
    ''' </summary>
    Public Property PvThreshOpr() As PvtMode
        Get
            Return vsThreshMode
        End Get
        Set(ByVal Value As PvtMode)
            vsThreshMode = Value
            Select Case vsThreshMode
                Case PvtMode.Binary
                    Me.Text = "Binary Threshold"
                Case PvtMode.Edge
                    Me.Text = "Grayscale Edge Threshold"
            End Select
        End Set
    End Property
    Public Property PvCountWhite() As Boolean
        Get
            Return vsCountWhite
        End Get
        Set(ByVal value As Boolean)
            vsCountWhite = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this moves the bar and text box together but does not reapply the threshold.
    ''' </summary>
    Public Property PvThreshValue() As Integer
        Get
            Return Me.HSthreshold.Value
        End Get
        Set(ByVal Value As Integer)
            Me.HSthreshold.Value = Value
            Me.txtThreshold.Text = CStr(Value)
        End Set
    End Property
    Public Sub PvDoit()
        Select Case PvThreshOpr
            Case PvtMode.Binary
                PerformOperation(PVMode.ThreshBinary, PvThreshValue, PvCountWhite)

            Case PvtMode.Edge
                PerformOperation(PVMode.ThreshEdge, PvThreshValue, PvCountWhite)
        End Select

    End Sub

    Private Sub initForm()

        ' The backup buffer uses the camera's pixel format (RGB24 or 8-bit mono), so the copy and
        ' restore in PerformOperation match the source layout.
        If IsCameraColor(vsCamI) Then
            vsCamImageBackup = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.ImgBufColorRGB24, ObmeRel.CamImage.ImagePixelSize.ImgPixDefault, -1)

        Else
            vsCamImageBackup = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.ImgBufMONOCHROME8, ObmeRel.CamImage.ImagePixelSize.ImgPixDefault, -1)
        End If

        Call VsSetMonoDisplay()
        ' Must run after the backup image exists; otherwise the copy has no target.
        PerformOperation(PVMode.BackupImage, 0, 0)
    End Sub
    Private Sub HSGain_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HSthreshold.Scroll
        HSthreshold.Value = e.NewValue
        Me.txtThreshold.Text = CStr(Me.HSthreshold.Value)
        ' Restoring before thresholding makes each preview start from the original frame rather
        ' than from the previous result.
        Select Case vsThreshMode
            Case PvtMode.Binary
                PerformOperation(PVMode.RestoreImage, PvThreshValue, PvCountWhite)
                PerformOperation(PVMode.ThreshBinary, PvThreshValue, PvCountWhite)
            Case PvtMode.Edge
                PerformOperation(PVMode.RestoreImage, PvThreshValue, PvCountWhite)
                PerformOperation(PVMode.ThreshEdge, PvThreshValue, PvCountWhite)
        End Select
    End Sub

    Private Sub txtGain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtThreshold.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            Me.HSthreshold.Value = CInt(Me.txtThreshold.Text)
        End If
        ' Letters and most punctuation, including '-', are swallowed, so the text box mostly
        ' receives digits and control keys.
        If InStr("abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ!@#$%^&*():;'|\=+~`,<>*-+{}[]/?", e.KeyChar.ToString) > 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 in every case. The Boolean PvCountWhite arrives as an Integer here: True becomes
    ''' -1 and False becomes 0.
    ''' </summary>
    Private Function PerformOperation(ByVal mode As PVMode, ByVal threshold As Integer, ByVal countwhitepixels As Integer) As Integer
        PerformOperation = 0
        Dim tR As ObmeRel.vbVsImRect = New ObmeRel.vbVsImRect()
        Dim tR1 As ObmeRel.vbVsToolRect
        tR1.dCenter = New Double(1) {}
        tR.iX = 0 : tR.iY = 0 : tR.iHeight = vsFrameHeight : tR.iWidth = vsFrameWidth
        ' The whole frame, from (0,0) at the frame width and height, is converted into the tool
        ' rectangle that every operation below works on.
        vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CPV_RECTTOVBRECT, tR1, tR)

        Select Case mode

            Case PVMode.BackupImage
                Dim tempBool As Integer
                With New ObmeRel.Copy(vsCamI.oCamImage, -1, tR1, 0, vsCamImageBackup.oCamImage)
                    .DoIt()
                    tempBool = CInt(.iResultFlags)
                    ' Error Checking
                    If tempBool <> 0 Then
                        MessageBox.Show(.ErrorString(), "Copy Error", MessageBoxButtons.OK)
                        .Dispose()
                    Else
                        .Dispose()
                    End If
                End With

            Case PVMode.RestoreImage
                With New ObmeRel.Copy(vsCamImageBackup.oCamImage, -1, tR1, 0, vsCamI.oCamImage)
                    .DoIt()
                    .Dispose()
                End With

            Case PVMode.ThreshBinary
                ' When white pixels are counted, threshold 100 keeps the range 100..255; otherwise
                ' it keeps the range 0..100.
                If countwhitepixels <> 0 Then
                    ThresholdImage(tR1, threshold, 255)
                Else
                    ThresholdImage(tR1, 0, threshold)
                End If
                vsEnv.Display(vsCamI.oCamImage, 0, -1)

            Case PVMode.ThreshEdge
                EdgeThresholdImage(tR1, threshold)
                vsEnv.Display(vsCamI.oCamImage, 0, -1)
        End Select
    End Function

    Private Sub ThresholdImage(ByVal tRec As ObmeRel.vbVsToolRect, ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)

        ' Thresholds the camera image in place, since the source and destination are the same
        ' image.
        With New ObmeRel.Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, tRec, vsCamI.oCamImage, 7, 0)
            .DoIt()
            .Dispose()
        End With
    End Sub
    Private Sub EdgeThresholdImage(ByVal tRec As ObmeRel.vbVsToolRect, ByVal Thresh As Integer)

        ' Mean-absolute-deviation edge filter, also in place, using Thresh as its cutoff.
        With New ObmeRel.EdgeFilter(vsCamI.oCamImage, 7, tRec, ObmeRel.EdgeFilter.Method.CPV_EDGEFILTER_MEANABSDEV, Thresh, vsCamI.oCamImage, 7, 0)
            .iThreshold = Thresh
            .DoIt()
            .Dispose()
        End With
    End Sub

    Private Sub dlgThreshold_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The restore has to come before the backup is disposed below, because it reads from that
        ' backup.
        PerformOperation(PVMode.RestoreImage, 0, 0)
        vsSetColorDisplayMode()
        vsEnv.Display(vsCamI.oCamImage, 0, -1)
        vsCamImageBackup.Dispose()
    End Sub

End Class
