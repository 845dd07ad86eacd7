Public Class uEyeCameraDiscovery


#Region "   constructors"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.initForm()
    End Sub

#End Region

#Region "   subs & functions"


    Private Sub initForm()
        ' See if camera hardware has changed.  The user must click 'update'.
        If VsGlobal.vsUsbHardwareChanged Then
            Dim msg As String = "*Warning* The camera hardware configuration has changed.  This is likely due to "
            msg += "a camera being removed or added to a USB port.  Please re-select the camera(s) "
            msg += "and click 'Update'."
            lblWarning.Text = msg
            lblWarning.Visible = True
        Else
            lblWarning.Visible = False
        End If

    End Sub
    
#End Region   'subs & Functions

    ''' <summary>
    ''' btnDone's DialogResult is OK, so the form closes after this handler; the map is saved only
    ''' once the restart message is dismissed.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As System.EventArgs) Handles btnDone.Click
        ' show a re-start msg

        MessageBox.Show("Changes to the mapping will require the application to be re-started.", "Restart Required", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' save the pv .map file
        Dim fname As String = VsAppPath & VsuEyeCameraMapFile
        ' Instance 0 keeps the plain file name; instance n appends n+1, so instance 1 saves to a
        ' name ending in "2".
        If vsMultiInstanceIndex > 0 Then
            fname &= vsMultiInstanceIndex + 1
        End If

        VsGlobal.SaveCameraMap(fname)

    End Sub
End Class
