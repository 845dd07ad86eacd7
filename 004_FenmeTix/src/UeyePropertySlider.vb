' A Windows Forms user control that shows one camera property as a horizontal slider, bound to
' that property's entry for the currently selected camera in the shared vsEnvInfo table.
' GplInitForm must run first: it stores the property index, copies the name, range and current
' value into the controls, and hides the control when GplHeight rejects the property. Scrolling
' writes the new value back into the table, applies it, acquires a fresh image and raises
' GplScrollBarRelease. GplUpdateValue works the other way: it re-reads the camera settings and
' refreshes the slider.
Imports FenmeTix.ModuleGlobal
Imports ObmeRel.CamImage
Imports Logging

Public Class UeyePropertySlider

    Inherits System.Windows.Forms.UserControl

    Private noUpdate As Boolean = False


    Dim isExposure As Boolean = False
    Public Property PvIsExposure() As Boolean
        Get
            Return isExposure
        End Get
        Set(ByVal Value As Boolean)
            isExposure = Value
        End Set
    End Property

    Public Event GplScrollBarRelease()


    Dim iRtn As Integer

    ''' <summary>
    ''' Index into tProperties. It stays 0 until GplInitForm sets it, so GplHeight, GplUpdateValue
    ''' and UpdateValue read property 0 if they are called earlier.
    ''' </summary>
    Dim propertyIndex As Integer = 0

    Public Sub GplInitForm(ByVal pIndex As Integer)
        Try
            propertyIndex = pIndex

            lblName.Text = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(pIndex).PropertyName
            hsScroll.Minimum = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(pIndex).lMin
            hsScroll.Maximum = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(pIndex).lMax
            Dim curValue As Integer = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(pIndex).lCurrentValue
            ' Clamped so that a stored value outside the range cannot make setting hsScroll.Value
            ' throw. For example, a range of 0..100 with a stored value of 130 shows 100.
            If (curValue > hsScroll.Maximum) Then
                curValue = hsScroll.Maximum
            End If
            If (curValue < hsScroll.Minimum) Then
                curValue = hsScroll.Minimum
            End If
            hsScroll.Value = curValue
            lblMin.Text = hsScroll.Minimum
            lblMax.Text = hsScroll.Maximum
            txtValue.Text = hsScroll.Value


            Try
                If (isExposure) Then
                    ' Exposure is shown as 1/2^|value| seconds, converted to milliseconds. A value
                    ' of -3 gives 1/8 * 1000 = "125.00 msec". The inner Catch blanks the label if
                    ' the text cannot convert.
                    lblTime.Text = Format(((1 / (2 ^ (Math.Abs(CInt(txtValue.Text))))) * 1000.0), "0.00") & " msec"
                Else
                    lblTime.Text = ""
                End If
            Catch ex As Exception
                lblTime.Text = ""
            End Try


            ' The control is visible only when GplHeight approves the property. Any exception
            ' during setup hides the control and logs the message.
            Me.Visible = GplHeight()
        Catch ex As Exception
            Me.Visible = False
            LogFile.WriteLine("UeyePropertySlider: " & ex.Message)
        End Try
    End Sub

    Public Function GplHeight() As Boolean
        Try
            ' Returns False for an unsupported property, for a range where minimum equals maximum
            ' (such as 5..5), or when the lookup throws.
            If (vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(propertyIndex).ySupported = 0) Then
                Return False
            End If
            Dim vmin, vmax As Double
            vmin = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(propertyIndex).lMin
            vmax = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(propertyIndex).lMax
            If (vmin = vmax) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub GplUpdateValue()
        ' Inq refreshes the shared property table before lCurrentValue is read. Its status code is
        ' kept in iRtn.
        iRtn = vsEnvInfo.Inq()
        ' Clamped first, because setting hsScroll.Value outside Minimum..Maximum throws.
        Dim curValue As Integer = vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(vsCamNum)).tProperties(propertyIndex).lCurrentValue
        hsScroll.Value = Math.Min(Math.Max(curValue, hsScroll.Minimum), hsScroll.Maximum)
        txtValue.Text = hsScroll.Value
        Try
            If (isExposure) Then
                ' Uses the same formula as GplInitForm, but with the suffix "ms".
                lblTime.Text = Format(((1 / (2 ^ (Math.Abs(CInt(txtValue.Text))))) * 1000.0), "0.00") & "ms"
            Else
                lblTime.Text = ""
            End If
        Catch ex As Exception
            lblTime.Text = ""
        End Try
    End Sub

    Private Sub UpdateValue()
        txtValue.Text = hsScroll.Value
        Dim ret As Integer = 0
        Try

            Dim idx As Integer = vsUsbCamera.DirectShowCameraIndex(vsCamNum)
            ' Set takes no arguments, so the table entry must be updated before it runs.
            vsEnvInfo.UEyeCameras(idx).tProperties(propertyIndex).lCurrentValue = hsScroll.Value
            ret = vsEnvInfo.Set()
            ' Without live video, one frame is acquired and displayed so the change is visible. In
            ' live mode, LiveAcquire(-1) is called instead.
            If Not isLiveVideo Then
                ret = vsCamI.Acquire(ObmeRel.CamImage.Wait.DIO_WAIT)
                ret = vsEnv.Display(vsCamI.oCamImage, 0, -1)
            Else
                ret = vsCamI.LiveAcquire(-1)
            End If

            ' Raised after every successful scroll step, not only on release; if any step above
            ' throws, no event is raised and the error is logged.
            RaiseEvent GplScrollBarRelease()
        Catch ex As Exception
            LogFile.WriteLine("UeyePropertySlider: " & ex.Message)
        End Try
    End Sub

    Private Sub hsScroll_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsScroll.Scroll
        ' Copied from e.NewValue because WinForms raises Scroll before it updates Value, and
        ' UpdateValue reads hsScroll.Value.
        hsScroll.Value = e.NewValue
        UpdateValue()
    End Sub
End Class
