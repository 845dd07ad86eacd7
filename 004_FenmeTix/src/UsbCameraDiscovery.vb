''' <summary>
''' Warns when the USB camera hardware has changed, and on Done tells the user a restart is needed,
''' then saves the camera map to a file under the application path.
''' </summary>
Public Class UsbCameraDiscovery

    Public Sub New()

        InitializeComponent()
        ' Must follow InitializeComponent, since initForm sets properties on lblWarning.
        initForm()

    End Sub

    Private Sub initForm()

        If vsUsbHardwareChanged Then
            Dim msg As String
            msg = "*Warning* The camera hardware configuration has changed.  This is likely due to "
            msg &= "a camera being removed or added to a USB port.  Please re-select the camera(s) "
            msg &= "and click 'Update'."
            lblWarning.Text = msg
            lblWarning.Visible = True
        Else
            lblWarning.Visible = False
        End If

    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click

        MessageBox.Show("Changes to the mapping will require the application to be re-started.", "Restart Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Dim filePath As String
        filePath = VsAppPath & VsDsCameraMapFile
        ' The first instance (index 0) keeps the base name, while index 1 appends "2", index 2
        ' appends "3", and so on.
        If vsMultiInstanceIndex > 0 Then filePath &= (vsMultiInstanceIndex + 1)   ' If a multi instance is detected adjust the global file name for each instance
        SaveCameraMap(filePath)

    End Sub

End Class
