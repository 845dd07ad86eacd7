''' <summary>
''' Lists the cameras of one family (uEye or DirectShow, chosen by a shared flag) together with the
''' modes of the chosen camera, and hands the picked camera index and mode index back to the caller.
''' A caller can preset the family and selection with GplSetCameraMode. After the dialog closes with
''' OK, it reads GplCameraIdx and GplCameraRes. Picking a camera refreshes the mode list through
''' UpdateList, which queries the vision environment again. Picking a mode enables the select
''' button. The isUeyeType flag decides which camera array both listCameras and UpdateList read, so
''' it must be set before the cameras are listed.
''' </summary>
Public Class UsbCameraSelect
    Private isUeyeType As Boolean = False

    Public Property GplisUeye() As Boolean
        Get
            Return isUeyeType
        End Get
        Set(ByVal Value As Boolean)
            isUeyeType = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters here. The flag is set first so listCameras reads the right array. Setting
    ''' SelectedIndex already fires UpdateList through the list box handler, and UpdateList is then
    ''' called again explicitly. The mode is selected last, after the mode list exists. An
    ''' out-of-range camera or mode index throws, and the exception is caught and ignored, so the
    ''' dialog opens with whatever was filled in before the failure.
    ''' </summary>
    Public Sub GplSetCameraMode(ByVal CameraIdx As Integer, ByVal CameraMode As Integer, ByVal isUEye As Boolean)
        Try
            isUeyeType = isUEye
            listCameras()
            ListBox1.SelectedIndex = CameraIdx
            UpdateList(isUEye)
            ListView1.Items(CameraMode).Selected = True
        Catch ex As Exception
        End Try
    End Sub

    Public Property GplCameraIdx() As Integer
        Get
            Return ListBox1.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ListBox1.SelectedIndex = Value
        End Set
    End Property

    Public Property GplCameraRes() As String
        Get
            ' The item text is the mode's row index, written by CStr(idx) in UpdateList, not its
            ' resolution. With no mode selected, "0" is returned.
            If ListView1.SelectedItems.Count > 0 Then
                Return ListView1.SelectedItems(0).Text
            End If
            Return "0"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Each entry's list position equals its array index, so ListBox1.SelectedIndex can index the
    ''' camera arrays directly. This method reuses the existing vsEnvInfo rather than creating a new
    ''' one.
    ''' </summary>
    Private Sub listCameras()
        ListBox1.Items.Clear()
        Dim cameraName As String = ""
        Dim idx As Integer
        Dim err As Integer
        '************************************************************************
        ' Retrieve Environment Information
        '************************************************************************
        'get the latest information about cameras
        err = vsEnvInfo.Inq()
        If isUeyeType Then
            For idx = 0 To vsEnvInfo.iNumUEyeCamsDetected - 1
                cameraName = CStr(idx) + "- " + vsEnvInfo.UEyeCameras(idx).cameraID
                If vsEnvInfo.UEyeCameras(idx).yEnabled <> 0 Then
                    ' Enabled cameras get "* " and the others get two spaces, so the names line
                    ' up. For example, an enabled camera 2 with ID "A1" shows as "* 2- A1".
                    cameraName = "* " + cameraName
                Else
                    cameraName = "  " + cameraName
                End If
                ListBox1.Items.Add(cameraName)
            Next
        Else ' is direct show camera
            For idx = 0 To vsEnvInfo.iNumDSCamsDetected - 1
                cameraName = CStr(idx) + "- " + vsEnvInfo.DirectShowCameras(idx).DeviceName
                If vsEnvInfo.DirectShowCameras(idx).yEnabled <> 0 Then
                    cameraName = "* " + cameraName
                Else
                    cameraName = "  " + cameraName
                End If
                ListBox1.Items.Add(cameraName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' This fires on programmatic changes too, including the one in GplSetCameraMode.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        UpdateList(isUeyeType)
    End Sub

    Private Sub UpdateList(ByVal isUeye As Boolean)
        isUeyeType = isUeye
        ' The environment info is rebuilt from vsEnv.oVisionEnv on each refresh, so the mode list
        ' reflects cameras as they are now.
        vsEnvInfo = New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
        Dim idx As Integer
        Dim err As Integer
        Dim selectedcamera As Integer
        '************************************************************************
        ' Retrieve Environment Information
        '************************************************************************
        'get the latest information about cameras
        err = vsEnvInfo.Inq()
        ' The camera index goes straight into the camera arrays, so with no camera selected the
        ' mode list is left empty.
        selectedcamera = ListBox1.SelectedIndex
        ListView1.Items.Clear()
        If selectedcamera < 0 Then Exit Sub
        If isUeye = False Then
            ' variables for populating listview list of resolutions
            Dim TheListviewItem As System.Windows.Forms.ListViewItem
            Dim tempstr As String
            ' DirectShow rows hold the index, "width x height", maximum frame rate, bit count and
            ' subtype. For example, 640 and 480 give "640 x 480".
            For idx = 0 To vsEnvInfo.DirectShowCameras(selectedcamera).iNumResolutions - 1
                TheListviewItem = New System.Windows.Forms.ListViewItem()
                TheListviewItem.Text = CStr(idx)
                ListView1.Items.Add(TheListviewItem)
                tempstr = vsEnvInfo.DirectShowCameras(selectedcamera).tResolutions(idx).iMaxSizeX.ToString + " x "
                tempstr += vsEnvInfo.DirectShowCameras(selectedcamera).tResolutions(idx).iMaxSizeY.ToString
                TheListviewItem.SubItems.Add(tempstr)
                tempstr = vsEnvInfo.DirectShowCameras(selectedcamera).tResolutions(idx).iMaxFrameRate.ToString
                TheListviewItem.SubItems.Add(tempstr)
                tempstr = vsEnvInfo.DirectShowCameras(selectedcamera).tResolutions(idx).iBitCount.ToString
                TheListviewItem.SubItems.Add(tempstr)
                tempstr = vsEnvInfo.DirectShowCameras(selectedcamera).tResolutions(idx).SubType
                TheListviewItem.SubItems.Add(tempstr)
            Next
        Else
            ' variables for populating listview list of resolutions
            Dim TheListviewItem As System.Windows.Forms.ListViewItem
            Dim tempstr As String
            ' uEye reuses the bit count and subtype column headers for binning and subsampling.
            BitCount.Text = "Binning"
            SubType.Text = "Sub Sample"
            For idx = 0 To vsEnvInfo.UEyeCameras(selectedcamera).iNumResolutions - 1
                TheListviewItem = New System.Windows.Forms.ListViewItem()
                TheListviewItem.Text = CStr(idx)
                ListView1.Items.Add(TheListviewItem)
                tempstr = vsEnvInfo.UEyeCameras(selectedcamera).tResolutions(idx).iWidth.ToString + " x "
                tempstr += vsEnvInfo.UEyeCameras(selectedcamera).tResolutions(idx).iHeight.ToString
                TheListviewItem.SubItems.Add(tempstr)
                ' The frame-rate column gets an empty string so the binning and subsampling values
                ' land in the correct later columns.
                tempstr = ""
                TheListviewItem.SubItems.Add(tempstr)
                tempstr = "no"
                ' Any nonzero binning or subsampling mode shows as "yes", and zero shows as "no".
                If vsEnvInfo.UEyeCameras(selectedcamera).tResolutions(idx).iBinningMode <> 0 Then
                    tempstr = "yes"
                End If
                TheListviewItem.SubItems.Add(tempstr)
                tempstr = "no"
                If vsEnvInfo.UEyeCameras(selectedcamera).tResolutions(idx).iSubsamplingMode <> 0 Then
                    tempstr = "yes"
                End If
                TheListviewItem.SubItems.Add(tempstr)
            Next
        End If
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Setting DialogResult lets a caller using ShowDialog tell acceptance apart from other
        ' ways the dialog was closed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' The select button stays usable only while a mode row is selected.
        If ListView1.SelectedItems.Count > 0 Then
            btnSelect.Enabled = True
        Else
            btnSelect.Enabled = False
        End If
    End Sub
End Class
