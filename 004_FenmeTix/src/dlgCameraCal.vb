''' <summary>
''' Lets the user view, load and clear the calibration assigned to each of six cameras, using camera
''' numbers 1 to 6 as indexes into arrays shared through VsGlobal. Each camera has a text box
''' showing its entry in VsGlobal.vsCurrentCalFile, a Select button and a Reset button. Select hands
''' loading to VsGlobal.FileLoadRobotCalibration and Reset hands clearing to
''' VsGlobal.VsResetCalibration. Both then call UpdateFormData so the text boxes show the new global
''' state. Each text box's TextChanged handler writes its text straight back into the same global
''' entry, so typing in a box renames that camera's calibration with no file being loaded.
''' </summary>
Public Class dlgCameraCal

    Public Sub New()

        InitializeComponent()

        InitForm()

    End Sub
    ''' <summary>
    ''' Fills the text boxes once at construction, after InitializeComponent has created them.
    ''' </summary>
    Private Sub InitForm()
        UpdateFormData()
    End Sub
    ''' <summary>
    ''' Assigning Text here fires the TextChanged handlers below, which copy the same value back
    ''' into vsCurrentCalFile, so the round trip leaves the globals unchanged.
    ''' </summary>
    Private Sub UpdateFormData()
        txtCam1Cal.Text = VsGlobal.vsCurrentCalFile(1)
        txtCam2Cal.Text = VsGlobal.vsCurrentCalFile(2)
        txtCam3Cal.Text = VsGlobal.vsCurrentCalFile(3)
        txtCam4Cal.Text = VsGlobal.vsCurrentCalFile(4)
        txtCam5Cal.Text = VsGlobal.vsCurrentCalFile(5)
        txtCam6Cal.Text = VsGlobal.vsCurrentCalFile(6)
    End Sub
    ''' <summary>
    ''' The globals are cleared only when the user answers Yes; answering No leaves both the
    ''' calibration and the text box as they were.
    ''' </summary>
    Private Sub ResetCalibration(ByVal cameraNum As Integer)
        Dim Msg As String

        Msg = "This operation will clear the selected camera calibration and any" & ControlChars.NewLine
        Msg &= " vision to robot translation information." & ControlChars.NewLine & ControlChars.NewLine
        Msg &= "Are you sure?"

        If MessageBox.Show(Msg, "Clear Calibration For Camera " & cameraNum.ToString, _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            ' The text box is refreshed afterwards so it shows whatever name VsResetCalibration
            ' leaves in vsCurrentCalFile for this camera.
            VsGlobal.VsResetCalibration(cameraNum)

            UpdateFormData()
        End If
    End Sub
    ''' <summary>
    ''' Loads a camera calibration plus its matching robot translation, either from a given path or
    ''' from a file picked in OpenFileDialog1, and raises VsCalType step by step: VsNone before
    ''' loading, VsCameraOnly once the camera part loads, and VsArea only if the robot data also
    ''' loads. Any exception shows a Load Failed box instead of propagating, and VsCalType keeps the
    ''' last level it reached.
    ''' </summary>
    Private Sub xxxxFileLoadRobotCalibration(ByVal CalFile As String, _
            ByVal Camera As Integer, ByVal AutoPrompt As Boolean, _
            ByVal NoRobDataOK As Boolean)
        Dim fPath As String
        Dim fName As String
        Dim fExt As String
        'Loads the name of the calibration file into the appropriate string
        'based on camera number.

        Try
            ' A non-empty CalFile is loaded without a prompt; an empty one falls through to the
            ' dialog branch, which does something only when AutoPrompt is True.
            If CalFile.Length > 0 Then
                Dim LearnCal As New ObmeRel.CalibLoadStore

                GetPathFileInfo(CalFile, fPath, fName, fExt)

                'OEM BUG 5224 - The calibration must be cleared
                'when the transformation matrix is.
                '------------------------------------------------------------
                VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsNone

                ' Guards the vsCamBuffer index; outside that range nothing is loaded, but
                ' VsCalType has already been set to VsNone above.
                If Camera >= 0 And Camera <= VsGlobal.vsCamBuffer.Length - 1 Then
                    LearnCal.LoadCalib(VsGlobal.vsCamBuffer(Camera).oCamImage, CalFile)
                    VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsCameraOnly
                    Dim bCalLoad As Boolean
                    ' The robot data is read from the file with the same folder and base name as
                    ' CalFile but the extension .tmx. bCalLoad reports whether it loaded, and
                    ' NoRobDataOK is passed on to decide how a missing file is treated.
                    VsGlobal.vsRobTransI(Camera) = VsGlobal.LoadRobotCalibration(fPath & fName & ".tmx", NoRobDataOK, bCalLoad)

                    If bCalLoad = True Then
                        VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsArea
                    End If
                    ' The translation matrix is rebuilt from vsRobTransI whether or not bCalLoad
                    ' is True.
                    VsGlobal.vsRobotCalibI(Camera) = VsGlobal.SetRobotTranslationMatrix(VsGlobal.vsRobTransI(Camera))
                    ' This branch stores only the base name, without folder or extension.
                    VsGlobal.vsCurrentCalFile(Camera) = fName
                End If

            Else
                'User Selected Open from list
                If AutoPrompt = True Then
                    OpenFileDialog1.Title = "Load robot camera calibration file:"
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Filter = "Robot Calibration File (*.dat)|*.dat|All Files (*.*)|*.*"
                    ' Cancelling the dialog skips the whole load and leaves every global
                    ' untouched.
                    If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                        Dim bCalLoad As Boolean

                        CalFile = OpenFileDialog1.FileName
                        GetPathFileInfo(CalFile, fPath, fName, fExt)

                        If VsGlobal.vsCurrentCalFile(Camera).Length > 0 Then
                            'Need to check if this is the same file or not
                            If VsGlobal.vsCurrentCalFile(Camera).ToLower <> CalFile.ToLower Then
                                'This is a new calibration file
                                Dim Msg As String = "The current camera calibration will be overwritten." & ControlChars.NewLine & ControlChars.NewLine
                                Msg &= "Are you sure?"
                                If MessageBox.Show(Msg, "Overwrite Calibration?", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    ' Declining here returns before any global changes, so the old
                                    ' calibration stays in place.
                                    Exit Sub
                                End If
                            End If
                        End If

                        Dim LearnCal As New ObmeRel.CalibLoadStore
                        ' Unlike the path branch, this one stores the full path chosen in the
                        ' dialog rather than the bare name.
                        VsGlobal.vsCurrentCalFile(Camera) = CalFile

                        'OEM BUG 5224 - The calibration must be cleared
                        'when the transformation matrix is.
                        '------------------------------------------------------------
                        VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsNone

                        LearnCal.LoadCalib(VsGlobal.vsCamI.oCamImage, CalFile)
                        VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsCameraOnly

                        ' Same .tmx lookup as the path branch: same folder and base name as the
                        ' chosen file.
                        VsGlobal.vsRobTransI(Camera) = VsGlobal.LoadRobotCalibration(fPath & fName & ".tmx", NoRobDataOK, bCalLoad)
                        If bCalLoad = True Then
                            VsGlobal.VsCalType(Camera) = VsGlobal.VsCalTypes.VsArea
                        End If
                        VsGlobal.vsRobotCalibI(Camera) = VsGlobal.SetRobotTranslationMatrix(VsGlobal.vsRobTransI(Camera))
                    End If
                End If
            End If
        Catch ex As Exception
            ' The message is the exception's own text, so the user sees the underlying cause of
            ' the failure.
            MessageBox.Show(ex.Message, "Load Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub btnSelect1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect1.Click
        ' The camera number passed here chooses which vsCurrentCalFile entry UpdateFormData will
        ' show afterwards; the other arguments are fixed for all six Select buttons.
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 1, True, True, False)
        UpdateFormData()
    End Sub

    Private Sub btnSelect2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect2.Click
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 2, True, True, False)
        UpdateFormData()
    End Sub

    Private Sub btnSelect3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect3.Click
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 3, True, True, False)
        UpdateFormData()
    End Sub

    Private Sub btnSelect4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect4.Click
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 4, True, True, False)
        UpdateFormData()
    End Sub

    Private Sub btnSelect5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect5.Click
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 5, True, True, False)
        UpdateFormData()
    End Sub

    Private Sub btnSelect6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect6.Click
        Call VsGlobal.FileLoadRobotCalibration(Me, "", "", 6, True, True, False)
        UpdateFormData()
    End Sub

    ''' <summary>
    ''' Each Reset button maps to its camera number in the same way, through brnReset6 for camera 6.
    ''' </summary>
    Private Sub btnReset1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset1.Click
        ResetCalibration(1)
    End Sub

    Private Sub btnReset2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset2.Click
        ResetCalibration(2)
    End Sub

    Private Sub btnReset3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset3.Click
        ResetCalibration(3)
    End Sub

    Private Sub btnReset4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset4.Click
        ResetCalibration(4)
    End Sub

    Private Sub btnReset5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset5.Click
        ResetCalibration(5)
    End Sub

    Private Sub brnReset6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brnReset6.Click
        ResetCalibration(6)
    End Sub

    ''' <summary>
    ''' Closing adds no save step, because the globals already hold every change made while the
    ''' dialog was open.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every keystroke as well as on the programmatic updates from UpdateFormData, so
    ''' vsCurrentCalFile always mirrors the box.
    ''' </summary>
    Private Sub txtCam1Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam1Cal.TextChanged
        VsGlobal.vsCurrentCalFile(1) = txtCam1Cal.Text
    End Sub

    Private Sub txtCam2Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam2Cal.TextChanged
        VsGlobal.vsCurrentCalFile(2) = txtCam2Cal.Text
    End Sub

    Private Sub txtCam3Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam3Cal.TextChanged
        VsGlobal.vsCurrentCalFile(3) = txtCam3Cal.Text
    End Sub

    Private Sub txtCam4Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam4Cal.TextChanged
        VsGlobal.vsCurrentCalFile(4) = txtCam4Cal.Text
    End Sub

    Private Sub txtCam5Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam5Cal.TextChanged
        VsGlobal.vsCurrentCalFile(5) = txtCam5Cal.Text
    End Sub

    Private Sub txtCam6Cal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCam6Cal.TextChanged
        VsGlobal.vsCurrentCalFile(6) = txtCam6Cal.Text
    End Sub

End Class
