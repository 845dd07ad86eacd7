' Shows and edits the settings of one USB camera slot, chosen by GplID, and keeps them in the
' shared vsUsbCamera arrays. The slot may use either a DirectShow or a uEye device. The Select
' button opens UsbCameraSelect, using the DirectShow or uEye list according to GplIsUeyeType. It
' stores the chosen index, mode, frame size and device name, then calls updateDetails. Each
' checkbox handler writes its flag back to vsUsbCamera and also calls updateDetails. updateDetails
' rebuilds every control from vsUsbCamera and vsEnvInfo. GplID must be set before Load or any
' click, because every array access is indexed by it.
Imports PvTypes
Imports PvEnvApi
Imports PvGplApi
Imports PvUsbApi
Imports PVCOMM.general
Imports PVCOMM.Gpl

Public Class UsbCameraDetails
    Inherits System.Windows.Forms.UserControl
#Region " Component Declarations "

    Dim iRtn As Integer
    Dim cName As String
    ''' <summary>
    ''' Chooses which branch btnSelect_Click takes; the default False uses the DirectShow device
    ''' list.
    ''' </summary>
    Dim isUeye As Boolean = False


#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Property GplIsUeyeType() As Boolean
        Get
            Return isUeye
        End Get
        Set(ByVal Value As Boolean)
            isUeye = Value
        End Set
    End Property

    ''' <summary>
    ''' The slot number is kept only in lblNum's text and converted implicitly both ways, so every
    ''' vsUsbCamera lookup here depends on that label holding a number.
    ''' </summary>
    Public Property GplID() As Integer
        Get
            Return lblNum.Text
        End Get
        Set(ByVal Value As Integer)
            lblNum.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' updateDetails writes the stored index into this box and empties it when the slot is
    ''' disabled, so it holds a number only while the camera is enabled.
    ''' </summary>
    Public Property GplCameraIndex() As Integer
        Get
            Return txtIndex.Text
        End Get
        Set(ByVal Value As Integer)
            txtIndex.Text = Value
        End Set
    End Property

    Public Property GplCameraMode() As Integer
        Get
            Return txtMode.Text
        End Get
        Set(ByVal Value As Integer)
            txtMode.Text = Value
        End Set
    End Property

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        ' display the dialog box for the user to select the device type
        Dim dlg As New UsbCameraSelect
        Dim sString As String
        Dim iIdx As Integer, iMode As Integer
        Dim tempStr As String
        Dim iIdy As Integer, iMody As Integer

        dlg.Location = New Point(Me.Location.X, Me.Location.Y)

        If isUeye = False Then
            ' With no detected devices only a warning is shown, and the stored settings stay as
            ' they were.
            If vsEnvInfo.iNumDSCamsDetected = 0 Then

                sString = "No DirectShow imaging devices available, all devices are busy, or not detected." & vbCrLf
                sString = sString & "Verify imaging device or driver installation."
                MessageBox.Show(sString, "No DirectShow Devices Available", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Preloads the dialog with the current choice so it opens on it; False tells the
                ' dialog to use the DirectShow list.
                iIdx = vsUsbCamera.DirectShowCameraIndex(GplID)
                iMode = vsUsbCamera.DirectShowCameraMode(GplID)
                dlg.GplSetCameraMode(iIdx, iMode, False)
                If dlg.ShowDialog = DialogResult.OK Then
                    vsUsbCamera.DirectShowCameraIndex(GplID) = dlg.GplCameraIdx
                    vsUsbCamera.DirectShowCameraMode(GplID) = dlg.GplCameraRes
                    iIdx = vsUsbCamera.DirectShowCameraIndex(GplID)
                    iMode = vsUsbCamera.DirectShowCameraMode(GplID)
                    ' Frame size comes from the chosen resolution's maximum size, e.g. index 1 and
                    ' mode 2 give DirectShowCameras(1).tResolutions(2).iMaxSizeX by iMaxSizeY.
                    vsUsbCamera.FrameWidth(GplID) = vsEnvInfo.DirectShowCameras(iIdx).tResolutions(iMode).iMaxSizeX
                    vsUsbCamera.FrameHeight(GplID) = vsEnvInfo.DirectShowCameras(iIdx).tResolutions(iMode).iMaxSizeY
                    vsUsbCamera.UserStrData(GplID) = vsEnvInfo.DirectShowCameras(iIdx).DeviceName
                    tempStr = vsEnvInfo.DirectShowCameras(iIdx).tResolutions(iMode).SubType
                    ' Color is inferred from the lower-cased subtype by substring, and the first
                    ' match wins: "YUY2" contains "yu" and is color, while "GRAY8" matches "gra"
                    ' and is not. A subtype that matches none of these is also treated as mono.
                    If InStr(tempStr.ToLower, "yu") <> 0 Then
                        vsUsbCamera.CameraIsColor(GplID) = True
                    ElseIf InStr(tempStr.ToLower, "co") <> 0 Then
                        vsUsbCamera.CameraIsColor(GplID) = True
                    ElseIf InStr(tempStr.ToLower, "rgb") <> 0 Then
                        vsUsbCamera.CameraIsColor(GplID) = True
                    ElseIf InStr(tempStr.ToLower, "gra") <> 0 Then
                        vsUsbCamera.CameraIsColor(GplID) = False
                    Else
                        vsUsbCamera.CameraIsColor(GplID) = False
                    End If

                    updateDetails()
                End If
            End If
        Else
            If vsEnvInfo.iNumUEyeCamsDetected = 0 Then

                sString = "No uEye (IDS) devices available, all devices are busy or not detected." & vbCrLf
                sString = sString & "Check box ""Scan unmapped cameras at startup"" and restart." & vbCrLf
                sString = sString & "Verify imaging device or driver installation."
                MessageBox.Show(sString, "No uEye (IDS) Devices Available", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' The uEye choice is stored in the same DirectShowCameraIndex/Mode arrays. A
                ' negative index is raised to 0 so the dialog starts on a real entry, but the mode
                ' is passed as stored.
                iIdy = vsUsbCamera.DirectShowCameraIndex(GplID)
                iMody = vsUsbCamera.DirectShowCameraMode(GplID)
                If iIdy < 0 Then
                    iIdy = 0
                End If
                dlg.GplSetCameraMode(iIdy, iMody, True)
                If dlg.ShowDialog = DialogResult.OK Then
                    vsUsbCamera.DirectShowCameraIndex(GplID) = dlg.GplCameraIdx
                    vsUsbCamera.DirectShowCameraMode(GplID) = dlg.GplCameraRes
                    iIdy = vsUsbCamera.DirectShowCameraIndex(GplID)
                    iMody = vsUsbCamera.DirectShowCameraMode(GplID)
                    ' uEye sizes use iWidth/iHeight, and the stored name is the camera's cameraID
                    ' rather than a device name.
                    vsUsbCamera.FrameWidth(GplID) = vsEnvInfo.UEyeCameras(iIdy).tResolutions(dlg.GplCameraRes).iWidth
                    vsUsbCamera.FrameHeight(GplID) = vsEnvInfo.UEyeCameras(iIdy).tResolutions(dlg.GplCameraRes).iHeight
                    vsUsbCamera.UserStrData(GplID) = vsEnvInfo.UEyeCameras(iIdy).cameraID

                    updateDetails()
                End If
            End If
        End If
        ' Runs on every path, including the no-device warnings, so the dialog is always released.
        dlg.Dispose()

    End Sub

    Private Sub updateDetails()
        Dim iIdx As Integer, iMode As Integer

        Try

            ' This function updates all of the items
            ' in the details area of the window.
            iRtn = vsEnvInfo.Inq()
            ' Setting Checked raises the CheckedChanged handlers, which write the same value back
            ' and call updateDetails again. The recursion ends because CheckedChanged fires only
            ' when the state actually changes.
            chkName.Checked = vsUsbCamera.CameraIsEnabled(GplID)
            chkColor.Checked = vsUsbCamera.CameraIsColor(GplID)
            ' Bit 0 of UserIntData is the reverse flag; the other bits are not read here.
            If (vsUsbCamera.UserIntData(GplID) And &H1) = &H1 Then
                chkReverse.Checked = True
            Else
                chkReverse.Checked = False
            End If


            ' Clears any red left from an earlier pass, before the uEye check below can set it
            ' again.
            chkName.ResetForeColor()
            If chkName.Checked Then
                iIdx = vsUsbCamera.DirectShowCameraIndex(GplID)
                iMode = vsUsbCamera.DirectShowCameraMode(GplID)
                txtIndex.Text = iIdx
                txtMode.Text = iMode
                ' The raw index, such as -1, is already shown in txtIndex; it is raised to 0 only
                ' for the list lookups.
                If iIdx < 0 Then
                    iIdx = 0
                End If
                ' The name source follows the global vsCameraType, not this control's isUeye
                ' setting.
                If vsCameraType = DfGenImageFileType.DfImageDirectShow Then
                    chkName.Text = vsEnvInfo.DirectShowCameras(iIdx).DeviceName
                    vsUsbCamera.UserStrData(GplID) = vsEnvInfo.DirectShowCameras(iIdx).DeviceName
                Else
                    ' If the uEye entry has no cameraID, the last saved name is shown in red and
                    ' UserStrData is left unchanged.
                    If vsEnvInfo.UEyeCameras(iIdx).cameraID Is Nothing Then
                        chkName.Text = vsUsbCamera.UserStrData(GplID)
                        chkName.ForeColor = System.Drawing.Color.Red
                    Else
                        chkName.Text = vsEnvInfo.UEyeCameras(iIdx).cameraID
                        vsUsbCamera.UserStrData(GplID) = vsEnvInfo.UEyeCameras(iIdx).cameraID
                    End If

                End If

                txtResolution.Text = vsUsbCamera.FrameWidth(GplID) & "x" & vsUsbCamera.FrameHeight(GplID)
                txtIndex.Enabled = True
                txtMode.Enabled = True
                txtResolution.Enabled = True
                btnSelect.Enabled = True
                chkColor.Enabled = True
                chkReverse.Enabled = True
            Else
                ' A disabled slot shows "Unassigned", disables the editors and erases its stored
                ' name.
                txtIndex.Text = ""
                txtMode.Text = ""
                chkName.Text = "Unassigned"
                txtResolution.Text = ""
                txtIndex.Enabled = False
                txtMode.Enabled = False
                txtResolution.Enabled = False
                btnSelect.Enabled = False
                chkColor.Enabled = False
                chkReverse.Enabled = False
                vsUsbCamera.UserStrData(GplID) = ""
            End If

        Catch Ex As Exception

        End Try
    End Sub

    Private Sub chkName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkName.CheckedChanged

        ' The refresh that follows enables or disables the other controls to match this new flag.
        vsUsbCamera.CameraIsEnabled(GplID) = chkName.Checked
        updateDetails()

    End Sub

    Private Sub chkColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColor.CheckedChanged

        vsUsbCamera.CameraIsColor(GplID) = chkColor.Checked
        updateDetails()

    End Sub

    Private Sub chkReverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReverse.CheckedChanged

        If chkReverse.Checked Then
            ' Or sets bit 0 and And &HFE clears it, e.g. &H3 becomes &H2, leaving bit 1 as it was.
            vsUsbCamera.UserIntData(GplID) = vsUsbCamera.UserIntData(GplID) Or &H1
        Else
            vsUsbCamera.UserIntData(GplID) = vsUsbCamera.UserIntData(GplID) And &HFE
        End If
        updateDetails()

    End Sub

    Private Sub UsbCameraDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skips the refresh unless Startup.ApplicationIsRunning is set, so the control can load
        ' without reading vsUsbCamera or vsEnvInfo.
        If Startup.ApplicationIsRunning Then updateDetails()
    End Sub
End Class
