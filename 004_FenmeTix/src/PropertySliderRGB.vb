''' <summary>
''' A user control that shows one colour gain of the current camera (red, green or blue) on a scroll
''' bar holding tenths of the gain. GplInitForm must run first: it stores the index that chooses the
''' channel, which GplUpdateValue and UpdateValue use later. Scrolling writes the new gain back to
''' the camera, refreshes the image and raises GplScrollBarRelease.
''' </summary>
Public Class PropertySliderRGB : Inherits System.Windows.Forms.UserControl

    Public Event GplScrollBarRelease()

    Dim noUpdate As Boolean = False
    Dim iRtn As Integer
    Dim propertyIndex As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' pIndex 1, 2 or 3 picks red, green or blue; any other value leaves the label and scroll
    ''' position unchanged. A gain of 1.5 becomes scroll value 15.
    ''' </summary>
    Public Sub GplInitForm(ByVal pIndex As Integer)
        Try
            propertyIndex = pIndex
            Dim ci As New ObmeRel.CamImage.CamImageInfo(VsGlobal.vsCamI.oCamImage)
            ci.Inq()

            Select Case propertyIndex
                Case 1
                    lblName.Text = "Gain Red"
                    hsScroll.Value = ci.dGainRed * 10
                Case 2
                    lblName.Text = "Gain Green"
                    hsScroll.Value = ci.dGainGreen * 10
                Case 3
                    lblName.Text = "Gain Blue"
                    hsScroll.Value = ci.dGainBlue * 10
            End Select
            txtValue.Text = hsScroll.Value / 10
            'We should only show the this control if the camera type is color.
            Me.Visible = VsGlobal.IsCameraColor(VsGlobal.vsCamI)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns whether the camera is colour, the same test GplInitForm uses for visibility.
    ''' </summary>
    Public Function GplHeight() As Boolean
        Return VsGlobal.IsCameraColor(VsGlobal.vsCamI)
    End Function


    Public Sub GplUpdateValue()
        Try
            Dim ci As New ObmeRel.CamImage.CamImageInfo(VsGlobal.vsCamI.oCamImage)
            ci.Inq()
            Select Case propertyIndex
                Case 1
                    hsScroll.Value = ci.dGainRed * 10
                Case 2
                    hsScroll.Value = ci.dGainGreen * 10
                Case 3
                    hsScroll.Value = ci.dGainBlue * 10
            End Select
            txtValue.Text = hsScroll.Value / 10
        Catch ex As Exception

        End Try
        txtValue.Text = hsScroll.Value / 10
    End Sub

    Private Sub UpdateValue()
        Dim iRtn As Integer
        Try
            Dim ci As New ObmeRel.CamImage.CamImageInfo(VsGlobal.vsCamI.oCamImage)
            ' Reading all settings first means Set writes back the other values unchanged, with
            ' only the chosen gain altered.
            ci.Inq()
            Select Case propertyIndex
                Case 1
                    ' Integer divided by 10 gives a Double, so scroll value 23 sets gain 2.3.
                    ci.dGainRed = hsScroll.Value / 10
                    ci.Set()
                Case 2
                    ci.dGainGreen = hsScroll.Value / 10
                    ci.Set()
                Case 3
                    ci.dGainBlue = hsScroll.Value / 10
                    ci.Set()
            End Select
            txtValue.Text = hsScroll.Value / 10

            'Live video control.
            If ModuleGlobal.isLiveVideo = False Then
                ' Without live video, one waited acquire and display shows the new gain; otherwise
                ' live acquisition restarts.
                iRtn = VsGlobal.vsCamI.Acquire(ObmeRel.CamImage.Wait.TRUE)
                iRtn = VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            Else
                iRtn = VsGlobal.vsCamI.LiveAcquire(-1)
            End If
        Catch ex As Exception

        End Try

        ' Raised even when the update failed, because it sits outside the Try.
        RaiseEvent GplScrollBarRelease()
    End Sub

    Private Sub hsScroll_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsScroll.Scroll
        ' Assigning NewValue first makes UpdateValue read the position being scrolled to.
        hsScroll.Value = e.NewValue
        UpdateValue()
    End Sub
End Class
