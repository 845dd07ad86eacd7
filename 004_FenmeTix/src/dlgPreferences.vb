' Preferences dialog code that loads shared global settings into its controls and writes each
' control change straight back to those globals. InitializeSettings fills every control while the
' noUpdate flag is True, so change handlers that test the flag skip writing back during the fill,
' and it clears the flag at the end. After that, each CheckedChanged, TextChanged,
' SelectedIndexChanged or Scroll handler updates its setting as soon as the control changes.
' Browse buttons share OpenFileDialog1 and FolderBrowserDialog1 and put the chosen path into a
' text box, whose own handler then stores it. Several buttons open other dialogs, and only the
' camera-details one reloads this form afterward by calling InitializeSettings again.
#Region "Imports"

Imports ObmeRel
Imports ObmeRel.DlgBase
Imports ObmeRel.FunEnviron
Imports ObmeRel.VisionEnviron
Imports ActiproSoftware.DockableWindow.Net11
Imports System.Windows.Forms

#End Region


Partial Public Class dlgPreferences
    Inherits System.Windows.Forms.Form

#Region "Initialize Form"
    ''' <summary>
    ''' Loads every control from the current global settings. Call it again whenever those globals
    ''' change outside this dialog, as btnDetails_Click does, so the form shows the new values.
    ''' </summary>
    Private Sub InitializeSettings()
        Dim myEnv As VisionEnviron.EnvironInfo
        Dim ret As Integer
        Dim zoomFactor As Single

        ' Set first because clearing the zoom lists and setting every control below fire change
        ' events. With the flag set, those handlers return at once instead of overwriting the
        ' globals with values from a half-filled form.
        noUpdate = True
        cbZoomRun.Items.Clear()
        cbZoomEdit.Items.Clear()
        cbZoomCal.Items.Clear()
        ' Fills all three zoom lists with the same 99 factors, from 0.2 to 10.0 in steps of 0.1: x
        ' = 2 gives 2 / 10 = 0.2 and x = 100 gives 10. The lists are cleared first so repeat calls
        ' add no duplicates.
        For x As Integer = 2 To 100
            zoomFactor = x / 10
            cbZoomRun.Items.Add(zoomFactor)
            cbZoomEdit.Items.Add(zoomFactor)
            cbZoomCal.Items.Add(zoomFactor)
        Next

        cbStartMode.SelectedIndex = vsStartMode
        ' Each camera option is enabled only when its check routine, called with an empty string,
        ' returns True. The Genie button follows the Genie radio button here, but it is set again
        ' below from the environment query, and that later assignment decides.
        rbDirectShow.Enabled = CheckDS("")
        rbCameraGenie.Enabled = CheckDalsa("")
        rbuEye.Enabled = CheckuEye("")
        btnGenie.Enabled = rbCameraGenie.Enabled
        chkShowTool.Checked = showToolBar
        chkShowStatus.Checked = showStatusBar

        chkAutoLoadProject.Checked = vsAutoLoadProject
        txtProject.Text = vsAutoProjectFile

        chkTraceLog.Checked = vsTraceLog

        ' Maps the stored overlay mode to one radio button; a value outside the three cases checks
        ' none of them.
        Select Case vsGraphicOverlay
            Case VsGlobal.GraphicMode.GraphicAutomatic
                rbGOverlayAutomatic.Checked = True

            Case VsGlobal.GraphicMode.GraphicOff
                rbGOverlayOff.Checked = True

            Case VsGlobal.GraphicMode.GraphicOn
                rbGOverlayOn.Checked = True

        End Select

        Select Case vsToolOverlay
            Case VsGlobal.GraphicMode.GraphicAutomatic
                rbVsAutomatic.Checked = True

            Case VsGlobal.GraphicMode.GraphicOff
                rbVsOff.Checked = True

            Case VsGlobal.GraphicMode.GraphicOn
                rbVsOn.Checked = True

        End Select

        chkLogResults.Checked = vsLogResults
        txtLogFile.Text = vsLogFileName

        txtIpAddress.Text = ModuleGlobal.IpAddress

        txtAcquirePath.Text = vsAcquirePath
        txtAcquirePrefix.Text = vsAcquirePrefix

        txtTimestampFormat.Text = vsTimeStampFormat
        ' The example box shows the current time in the stored format, so the user can see how
        ' that format renders.
        txtTimestampExample.Text = Now.ToString(vsTimeStampFormat)

        txtProcessDelay.Text = vsProcessDelay.ToString

        ' Selects the radio button for the stored camera type. DALSA4X and any value not listed
        ' leave the camera radio buttons as they were, since no button here matches them.
        Select Case vsCameraType
            Case AcquireHardware.NONE
                rbCameraNone.Checked = True

            Case AcquireHardware.DALSA4X

            Case AcquireHardware.DIRECTSHOW
                rbDirectShow.Checked = True

            Case AcquireHardware.UEYE
                rbuEye.Checked = True

            Case AcquireHardware.DALSA8X
                rbCameraGenie.Checked = True

        End Select

        ' Queries the vision environment. A nonzero return disables the Genie button and zero
        ' enables it, overriding the earlier assignment from the Genie radio button.
        myEnv = New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
        ret = myEnv.Inq
        If ret <> 0 Then
            btnGenie.Enabled = False
        Else
            btnGenie.Enabled = True
        End If

        chkPromptSelect.Checked = vsPromptType
        chkScanAllCameras.Checked = vsScanAllCameras

        ' TrackBar.Value throws ArgumentOutOfRangeException when the value lies outside the bar's
        ' Minimum to Maximum, so the stored rate must fit that range.
        tbFrameRate.Value = vsLiveFrameRate

        lblFrameRate.Text = vsLiveFrameRate & " fps"

        ' vsWebURL must hold at least three entries, indexes 0 to 2, one for each web text box.
        txtWebI1.Text = vsWebURL(0)
        txtWebI2.Text = vsWebURL(1)
        txtWebI3.Text = vsWebURL(2)

        ' Set while noUpdate is still True, so any SelectedIndexChanged these assignments raise
        ' does not copy the three boxes back in the middle of the fill.
        cbZoomRun.Text = vsZoomRun
        cbZoomEdit.Text = vsZoomEdit
        cbZoomCal.Text = vsZoomCal


        txtFrmWidth.Text = vsDefaultFrameWidth
        txtFrmHeight.Text = vsDefaultFrameHeight

        txtLayoutRun.Text = vsLayoutRun
        txtLayoutEdit.Text = vsLayoutEdit
        txtLayoutCal.Text = vsLayoutCal

        txtWidthRun.Text = vsWidthRun
        txtWidthEdit.Text = vsWidthEdit
        txtWidthCal.Text = vsWidthCal

        txtHeightRun.Text = vsHeightRun
        txtHeightEdit.Text = vsHeightEdit
        txtHeightCal.Text = vsHeightCal

        txtXposRun.Text = vsXrun
        txtXposEdit.Text = vsXedit
        txtXposCal.Text = vsXcal

        txtYposRun.Text = vsYrun
        txtYposEdit.Text = vsYedit
        txtYposCal.Text = vsYCal

        chkStartupMinimized.Checked = WinStartMinimized
        chkForceColor.Checked = vsForceColor

        txtWaitTime.Text = vsWaitTime

        txtCustomConfig.Text = vsDalsaConfig

        ' The stored password is shown here, and btnChangePassword_Click later takes the new
        ' password from this same box.
        txtPassword.Text = vsUserPassword
        chkStartupLocked.Checked = vsStartLocked

        chkDisableResultFrame.Checked = vsDisableResultFrame

        txtWaitStart.Text = vsWaitStartTime

        chkAutoZoom.Checked = vsZoomLock
        chkCloseLocked.Checked = vsCloseLocked

        chkMinimizeToTray.Checked = vsMinToTray

        chkResultOnNotFound.Checked = vsResultOnNotFound

        ' Clearing the flag here turns the guarded write-back handlers on for all later user
        ' edits.
        noUpdate = False

        ' The frame-rate slider is disabled for DirectShow and uEye cameras and enabled for every
        ' other camera type, including none.
        If vsCameraType = AcquireHardware.DIRECTSHOW Then
            tbFrameRate.Enabled = False
        ElseIf vsCameraType = AcquireHardware.UEYE Then
            tbFrameRate.Enabled = False
        Else
            tbFrameRate.Enabled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Picks a project file for auto-load. Writing the name into txtProject raises its TextChanged
    ''' handler, which stores it in vsAutoProjectFile; Cancel leaves both unchanged.
    ''' </summary>
    Private Sub btnSelectProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectProject.Click
        Dim fileName As String

        OpenFileDialog1.Title = "Select project file to load:"
        OpenFileDialog1.Filter = "Precise Project File (*.pvp;*.pvr)|*.pvp;*.pvr| All Files(*.*)|*.*"

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fileName = OpenFileDialog1.FileName
            txtProject.Text = fileName
        End If

    End Sub

    ''' <summary>
    ''' Like the other guarded text handlers, this copies the box into its setting on every
    ''' keystroke, so a partly typed path is stored until editing finishes.
    ''' </summary>
    Private Sub txtProject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.TextChanged
        If noUpdate Then Exit Sub
        vsAutoProjectFile = txtProject.Text
    End Sub

    Private Sub chkAutoLoadProject_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoLoadProject.CheckedChanged
        If noUpdate Then Exit Sub
        vsAutoLoadProject = chkAutoLoadProject.Checked
    End Sub

    Private Sub chkTraceLog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTraceLog.CheckedChanged
        If noUpdate Then Exit Sub
        vsTraceLog = chkTraceLog.Checked
    End Sub

    ''' <summary>
    ''' One handler serves both radio groups, graphic overlay and tool overlay. It recomputes both
    ''' settings from whichever button is checked in each group, so it need not know which button
    ''' raised the event. Switching a choice fires it twice, once for the button being unchecked and
    ''' once for the new one, and both runs give the same result.
    ''' </summary>
    Private Sub rbGraphics_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles rbGOverlayOn.CheckedChanged, rbGOverlayOff.CheckedChanged, rbGOverlayAutomatic.CheckedChanged, rbVsAutomatic.CheckedChanged, rbVsOff.CheckedChanged, rbVsOn.CheckedChanged
        If noUpdate Then Exit Sub

        If rbGOverlayOff.Checked Then
            vsGraphicOverlay = GraphicMode.GraphicOff
        ElseIf rbGOverlayOn.Checked Then
            vsGraphicOverlay = GraphicMode.GraphicOn
        ElseIf rbGOverlayAutomatic.Checked Then
            vsGraphicOverlay = GraphicMode.GraphicAutomatic
        End If

        If rbVsOff.Checked Then
            vsToolOverlay = GraphicMode.GraphicOff
        ElseIf rbVsOn.Checked Then
            vsToolOverlay = GraphicMode.GraphicOn
        ElseIf rbVsAutomatic.Checked Then
            vsToolOverlay = GraphicMode.GraphicAutomatic
        End If

    End Sub

    Private Sub chkLogResults_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogResults.CheckedChanged

        If noUpdate Then Exit Sub
        vsLogResults = chkLogResults.Checked

    End Sub

    Private Sub txtLogFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogFile.TextChanged

        If noUpdate Then Exit Sub
        vsLogFileName = txtLogFile.Text

    End Sub

    ''' <summary>
    ''' CheckFileExists is turned off so a log file that does not yet exist can be named. Nothing in
    ''' these handlers turns it back on, so later picks through the same OpenFileDialog1 on this
    ''' form also accept missing files.
    ''' </summary>
    Private Sub btnLogFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogFile.Click

        Dim fileName As String

        OpenFileDialog1.Title = "Select log file to append:"
        OpenFileDialog1.Filter = "ObmeRel Log File (*.csv)|*.csv| All Files(*.*)|*.*"
        OpenFileDialog1.CheckFileExists = False

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then

            fileName = OpenFileDialog1.FileName
            txtLogFile.Text = fileName
        End If

    End Sub

    ''' <summary>
    ''' Stores the IP text exactly as typed; no format check happens here.
    ''' </summary>
    Private Sub txtIpAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIpAddress.TextChanged

        If noUpdate Then Exit Sub
        ModuleGlobal.IpAddress = txtIpAddress.Text

    End Sub

    ''' <summary>
    ''' Shows the calibration-file picker preset to FileName and returns the chosen path. FileName
    ''' is ByRef, so on OK the caller's variable is replaced too; on Cancel both the variable and
    ''' the return value stay as passed in. Camera appears only in the dialog title.
    ''' </summary>
    Private Function SelectCameraCalFile(ByVal Camera As Integer, ByRef FileName As String) As String
        OpenFileDialog1.Title = "Select Camera #" & Camera & " calibration file to load:"
        OpenFileDialog1.Filter = "Precise Project File (*.dat)|*.dat| All Files(*.*)|*.*"
        OpenFileDialog1.FileName = FileName

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then

            FileName = OpenFileDialog1.FileName

        End If

        Return FileName
    End Function


    Private Sub txtAcquirePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcquirePath.TextChanged
        If noUpdate Then Exit Sub
        vsAcquirePath = txtAcquirePath.Text
    End Sub

    ''' <summary>
    ''' This handler has no noUpdate check, so it also runs when InitializeSettings fills the box,
    ''' writing back the value it has just read.
    ''' </summary>
    Private Sub txtAcquirePrefix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcquirePrefix.TextChanged
        vsAcquirePrefix = txtAcquirePrefix.Text
    End Sub

    ''' <summary>
    ''' Opens the folder picker at the current path text. Setting the text box already raises
    ''' txtAcquirePath_TextChanged, which stores the path, and the direct assignment after it stores
    ''' the same value again.
    ''' </summary>
    Private Sub btnAcquireSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcquireSelect.Click

        FolderBrowserDialog1.Description = "Select a path to record or play images from:"

        FolderBrowserDialog1.SelectedPath = txtAcquirePath.Text
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtAcquirePath.Text = FolderBrowserDialog1.SelectedPath
            vsAcquirePath = txtAcquirePath.Text
        End If

    End Sub

    ''' <summary>
    ''' Empty text is skipped, so clearing the box before typing a new number keeps the old delay.
    ''' If storing the text into vsProcessDelay throws, the user is warned and both the setting and
    ''' the box are reset to 0. Setting the box to "0" raises this handler again, which then stores
    ''' 0.
    ''' </summary>
    Private Sub txtProcessDelay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProcessDelay.TextChanged
        If noUpdate Then Exit Sub

        Try
            If Not txtProcessDelay.Text.Length = 0 Then
                vsProcessDelay = txtProcessDelay.Text
            End If
        Catch ex As Exception
            MessageBox.Show("Must be numeric integer greater then zero.", "Validation Error", MessageBoxButtons.OK)
            vsProcessDelay = 0
            txtProcessDelay.Text = "0"
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all four camera radio buttons; the first checked button in the order None, Genie,
    ''' DirectShow, uEye decides vsCameraType, and Genie maps to DALSA8X. The frame-rate slider's
    ''' enabled state is set only in InitializeSettings, not here.
    ''' </summary>
    Private Sub rbCamera_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles rbCameraNone.CheckedChanged, rbCameraGenie.CheckedChanged, rbDirectShow.CheckedChanged, _
                rbuEye.CheckedChanged

        If noUpdate Then Exit Sub

        If rbCameraNone.Checked Then
            vsCameraType = AcquireHardware.NONE
        ElseIf rbCameraGenie.Checked Then
            vsCameraType = AcquireHardware.DALSA8X
        ElseIf rbDirectShow.Checked Then
            vsCameraType = AcquireHardware.DIRECTSHOW
        ElseIf rbuEye.Checked Then
            vsCameraType = AcquireHardware.UEYE
        End If

    End Sub

    ''' <summary>
    ''' After the camera-selection dialog is confirmed, the whole form is reloaded from the globals
    ''' so it shows whatever that dialog changed; Cancel leaves the form as it is.
    ''' </summary>
    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetails.Click

        Dim frm As New dlgSelectCamera

        If (frm.ShowDialog() = DialogResult.OK) Then
            InitializeSettings()
        End If

    End Sub

    ''' <summary>
    ''' Opens the Genie dialog modally; this form takes no further action for either result.
    ''' </summary>
    Private Sub btnGenie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenie.Click
        Dim frm As New dlgGenie
        If (frm.ShowDialog() = DialogResult.OK) Then

        End If

    End Sub

    Private Sub chkPromptSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPromptSelect.CheckedChanged
        If noUpdate Then Exit Sub
        vsPromptType = chkPromptSelect.Checked
    End Sub

    Private Sub chkScanAllCameras_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScanAllCameras.CheckedChanged
        If noUpdate Then Exit Sub
        vsScanAllCameras = chkScanAllCameras.Checked
    End Sub

    ''' <summary>
    ''' Scroll is raised when the user moves the slider, not when InitializeSettings sets Value, so
    ''' no noUpdate check is needed. The label shows the raw value, for example 15 becomes "15 fps".
    ''' </summary>
    Private Sub tbFrameRate_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFrameRate.Scroll

        vsLiveFrameRate = tbFrameRate.Value
        lblFrameRate.Text = vsLiveFrameRate & " fps"

    End Sub

    ''' <summary>
    ''' The three web URL handlers have no noUpdate check, so each also runs during
    ''' InitializeSettings and writes back the URL it was just loaded with.
    ''' </summary>
    Private Sub txtWebI1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebI1.TextChanged
        vsWebURL(0) = txtWebI1.Text
    End Sub

    Private Sub txtWebI2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebI2.TextChanged
        vsWebURL(1) = txtWebI2.Text
    End Sub

    Private Sub txtWebI3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebI3.TextChanged
        vsWebURL(2) = txtWebI3.Text
    End Sub

    ''' <summary>
    ''' The selected index itself is stored, so the item order in cbStartMode must match the meaning
    ''' of vsStartMode; -1 would be stored if the selection were cleared.
    ''' </summary>
    Private Sub cbStartMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbStartMode.SelectedIndexChanged
        If noUpdate Then Exit Sub
        vsStartMode = cbStartMode.SelectedIndex
    End Sub

    ''' <summary>
    ''' A change in any one of the three zoom lists stores the text of all three.
    ''' </summary>
    Private Sub cbZoomLayout_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbZoomRun.SelectedIndexChanged, cbZoomEdit.SelectedIndexChanged, cbZoomCal.SelectedIndexChanged

        If noUpdate Then Exit Sub
        vsZoomRun = cbZoomRun.Text
        vsZoomEdit = cbZoomEdit.Text
        vsZoomCal = cbZoomCal.Text
    End Sub

    ''' <summary>
    ''' Width and height share one handler. If storing the width throws, the height is not stored on
    ''' that event, and the error is dropped, leaving the setting with its previous value.
    ''' </summary>
    Private Sub txtFrm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtFrmWidth.TextChanged, txtFrmHeight.TextChanged
        If noUpdate Then Exit Sub

        Try
            vsDefaultFrameWidth = txtFrmWidth.Text
            vsDefaultFrameHeight = txtFrmHeight.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies all fifteen layout boxes into their settings in one pass: size, position and layout
    ''' file for the run, edit and calibration views. Every layout and position text box calls this,
    ''' so editing any one box stores all of them again. If an assignment throws, those already done
    ''' stay stored, the rest are skipped, and the error is dropped.
    ''' </summary>
    Private Sub UpdateLayouts()
        If noUpdate Then Exit Sub

        Try
            vsWidthRun = txtWidthRun.Text
            vsHeightRun = txtHeightRun.Text

            vsWidthEdit = txtWidthEdit.Text
            vsHeightEdit = txtHeightEdit.Text

            vsWidthCal = txtWidthCal.Text
            vsHeightCal = txtHeightCal.Text

            vsXrun = txtXposRun.Text
            vsYrun = txtYposRun.Text

            vsXedit = txtXposEdit.Text
            vsYedit = txtYposEdit.Text

            vsXcal = txtXposCal.Text
            vsYCal = txtYposCal.Text

            vsLayoutRun = txtLayoutRun.Text
            vsLayoutEdit = txtLayoutEdit.Text
            vsLayoutCal = txtLayoutCal.Text

        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtWidthRun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidthRun.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtHeightRun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeightRun.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtLayoutRun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLayoutRun.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtWidthEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidthEdit.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtHeightEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeightEdit.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtLayoutEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLayoutEdit.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtWidthCal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidthCal.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtHeightCal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeightCal.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtLayoutCal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLayoutCal.TextChanged
        UpdateLayouts()
    End Sub

    ''' <summary>
    ''' The three layout pickers differ only in which box and setting they fill. The text assignment
    ''' already raises the box's TextChanged and so UpdateLayouts, and the direct write stores the
    ''' file name again.
    ''' </summary>
    Private Sub btnSelRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelRun.Click
        Dim fileName As String


        OpenFileDialog1.Title = "Select layout file to load:"
        OpenFileDialog1.Filter = "Precise layout File (*.lyt)|*.lyt| All Files(*.*)|*.*"

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fileName = OpenFileDialog1.FileName
            txtLayoutRun.Text = fileName
            vsLayoutRun = fileName
        End If

    End Sub

    Private Sub btnSelEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelEdit.Click
        Dim fileName As String

        OpenFileDialog1.Title = "Select layout file to load:"
        OpenFileDialog1.Filter = "Precise layout File (*.lyt)|*.lyt| All Files(*.*)|*.*"

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fileName = OpenFileDialog1.FileName
            txtLayoutEdit.Text = fileName
            vsLayoutEdit = fileName
        End If

    End Sub

    Private Sub btnSelCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelCal.Click
        Dim fileName As String

        OpenFileDialog1.Title = "Select layout file to load:"
        OpenFileDialog1.Filter = "Precise layout File (*.lyt)|*.lyt| All Files(*.*)|*.*"

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fileName = OpenFileDialog1.FileName
            txtLayoutCal.Text = fileName
            vsLayoutCal = fileName
        End If

    End Sub

    ''' <summary>
    ''' Copies the current window size and position into the run-view boxes. Each Text assignment
    ''' raises its TextChanged and so UpdateLayouts, which stores in-between states such as the new
    ''' width with the old height. The final call stores the complete set once all four boxes are
    ''' filled. The edit and calibration buttons below do the same for their views.
    ''' </summary>
    Private Sub btnCurrentRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCurrentRun.Click
        txtWidthRun.Text = WinCurrentWidth
        txtHeightRun.Text = WinCurrentHeight

        txtXposRun.Text = WinCurrentX
        txtYposRun.Text = WinCurrentY

        UpdateLayouts()
    End Sub

    Private Sub btnCurrentEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCurrentEdit.Click
        txtWidthEdit.Text = WinCurrentWidth
        txtHeightEdit.Text = WinCurrentHeight

        txtXposEdit.Text = WinCurrentX
        txtYposEdit.Text = WinCurrentY

        UpdateLayouts()
    End Sub

    Private Sub btnCurrentCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCurrentCal.Click
        txtWidthCal.Text = WinCurrentWidth
        txtHeightCal.Text = WinCurrentHeight

        txtXposCal.Text = WinCurrentX
        txtYposCal.Text = WinCurrentY

        UpdateLayouts()
    End Sub

    ''' <summary>
    ''' On OK the chosen URL goes into the first box and slot 0; the box's own handler stores it
    ''' too. The second and third buttons do the same for slots 1 and 2.
    ''' </summary>
    Private Sub btnSelect1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect1.Click

        Dim frm As New dlgSelectWeb
        If (frm.ShowDialog() = DialogResult.OK) Then
            txtWebI1.Text = frm.GPLWebURLValue
            vsWebURL(0) = txtWebI1.Text
        End If

    End Sub

    Private Sub btnSelect2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect2.Click

        Dim frm As New dlgSelectWeb
        If (frm.ShowDialog() = DialogResult.OK) Then
            txtWebI2.Text = frm.GPLWebURLValue
            vsWebURL(1) = txtWebI2.Text
        End If

    End Sub

    Private Sub btnSelect3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect3.Click

        Dim frm As New dlgSelectWeb
        If (frm.ShowDialog() = DialogResult.OK) Then
            txtWebI3.Text = frm.GPLWebURLValue
            vsWebURL(2) = txtWebI3.Text
        End If

    End Sub

    Private Sub chkStartupMinimized_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStartupMinimized.CheckedChanged
        If noUpdate Then Exit Sub
        WinStartMinimized = chkStartupMinimized.Checked
    End Sub

    Private Sub chkForceColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkForceColor.CheckedChanged
        If noUpdate Then Exit Sub
        vsForceColor = chkForceColor.Checked
    End Sub

    ''' <summary>
    ''' If storing the text throws, the error is dropped and vsWaitTime keeps its previous value.
    ''' </summary>
    Private Sub txtWaitTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaitTime.TextChanged
        If noUpdate Then Exit Sub

        Try
            vsWaitTime = txtWaitTime.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The chosen Dalsa config path goes into the text box, whose handler stores it, and it is also
    ''' written directly to vsDalsaConfig.
    ''' </summary>
    Private Sub btnSelectConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectConfig.Click
        Dim fileName As String


        OpenFileDialog1.Title = "Select camera configuration file to load during startup:"
        OpenFileDialog1.Filter = "Dalsa Config File (*.ccf)|*.ccf| All Files(*.*)|*.*"

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fileName = OpenFileDialog1.FileName
            txtCustomConfig.Text = fileName
            vsDalsaConfig = txtCustomConfig.Text
        End If

    End Sub

    Private Sub txtCustomConfig_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomConfig.TextChanged

        If noUpdate Then Exit Sub
        vsDalsaConfig = txtCustomConfig.Text

    End Sub

    ''' <summary>
    ''' Opens the password prompt. Only when its answer matches the current vsUserPassword is the
    ''' password replaced, using the text in txtPassword. A mismatch shows a failure message, and
    ''' Cancel on the prompt changes nothing.
    ''' </summary>
    Private Sub btnChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangePassword.Click
        Dim frm As dlgPromptPassword

        frm = New dlgPromptPassword()
        If (frm.ShowDialog() = DialogResult.OK) Then
            If ((frm.GplAskUser = ModuleGlobal.vsUserPassword)) Then
                ModuleGlobal.vsUserPassword = txtPassword.Text
                MessageBox.Show("Password Changed", "Success", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("Password not change", "Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub

    Private Sub chkStartupLocked_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStartupLocked.CheckedChanged
        If noUpdate Then Exit Sub
        vsStartLocked = chkStartupLocked.Checked
    End Sub

    Private Sub chkDisableResultFrame_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisableResultFrame.CheckedChanged
        If noUpdate Then Exit Sub
        vsDisableResultFrame = chkDisableResultFrame.Checked
    End Sub

    ''' <summary>
    ''' Unlike txtWaitTime, a failed store here resets vsWaitStartTime to 0, while the box keeps the
    ''' typed text.
    ''' </summary>
    Private Sub txtWaitStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaitStart.TextChanged
        If noUpdate Then Exit Sub
        Try
            vsWaitStartTime = txtWaitStart.Text
        Catch ex As Exception
            vsWaitStartTime = 0
        End Try
    End Sub

    ''' <summary>
    ''' Opens USB camera discovery modally; this form takes no action on its result.
    ''' </summary>
    Private Sub btnDSMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDSMapping.Click

        Dim frm As New UsbCameraDiscovery
        If (frm.ShowDialog() = DialogResult.OK) Then
        End If

    End Sub

    ''' <summary>
    ''' The auto-zoom check box drives vsZoomLock, reached through VsGlobal.
    ''' </summary>
    Private Sub chkAutoZoom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoZoom.CheckedChanged
        If noUpdate Then Exit Sub
        VsGlobal.vsZoomLock = chkAutoZoom.Checked
    End Sub

    Private Sub chkCloseLocked_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCloseLocked.CheckedChanged
        If noUpdate Then Exit Sub
        vsCloseLocked = chkCloseLocked.Checked
    End Sub

    Private Sub chkMinimizeToTray_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMinimizeToTray.CheckedChanged
        If noUpdate Then Exit Sub
        vsMinToTray = chkMinimizeToTray.Checked
    End Sub

    Private Sub chkResultOnNotFound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkResultOnNotFound.CheckedChanged
        If noUpdate Then Exit Sub
        vsResultOnNotFound = chkResultOnNotFound.Checked
    End Sub

    ''' <summary>
    ''' The position boxes for all three views feed the same UpdateLayouts pass as the size and
    ''' layout boxes.
    ''' </summary>
    Private Sub txtXposRun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXposRun.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtYposRun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYposRun.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtXposEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXposEdit.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtYposEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYposEdit.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtXposCal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXposCal.TextChanged
        UpdateLayouts()
    End Sub

    Private Sub txtYposCal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYposCal.TextChanged
        UpdateLayouts()
    End Sub

    ''' <summary>
    ''' Opens uEye camera discovery modally; its result is not acted on here.
    ''' </summary>
    Private Sub btnuEyeMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnuEyeMapping.Click
        Dim frm As New uEyeCameraDiscovery
        If (frm.ShowDialog() = DialogResult.OK) Then
        End If
    End Sub
End Class
