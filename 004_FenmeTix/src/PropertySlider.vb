' A user control that binds a scroll bar to one DirectShow property of the current camera.
' GplInitForm picks the property and copies its name, range and value, hiding the control when the
' property is unusable. Scrolling writes the value back, applies it, re-acquires an image and
' raises GplScrollBarRelease. GplUpdateValue re-reads the value after Inq.
Imports pvCOMM
Imports vb = Microsoft.VisualBasic

Public Class PropertySlider
    Inherits System.Windows.Forms.UserControl
    'event declarations
    Public Event GplScrollBarRelease()
    Private noUpdate As Boolean = False
    'exposure flag
    Private isExposure As Boolean = False
    Dim iRtn As Integer
    ''' <summary>
    ''' Index into the camera's tProperties array; set by GplInitForm and used by every later read
    ''' and write.
    ''' </summary>
    Dim propertyIndex As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property PvIsExposure() As Boolean
        Get
            Return isExposure
        End Get
        Set(ByVal Value As Boolean)
            isExposure = Value
        End Set
    End Property
#Region "PV_ALL"

    Private Sub UpdateValue()
        Dim PvCamIdx As Integer
        Dim propIdx As Integer
        Dim rtn As Integer
        Dim ex As Exception

        'update control
        txtValue.Text = CStr(hsScroll.Value)
        ' An exposure value v is shown as 1000/2^|v| ms: -5 gives 1000/32 = 31.25ms.
        If isExposure Then lblTime.Text = CStr(Format((1000.0# * (1.0# / (2.0# ^ Math.Abs(hsScroll.Value)))), "0.00") & "ms")

        rtn = 0
        ' Any exception is swallowed, and because the event is raised last, a failure before it
        ' means GplScrollBarRelease is not raised.
        Try
            PvCamIdx = VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)
            vsEnvInfo.DirectShowCameras(PvCamIdx).tProperties(Me.propertyIndex).lCurrentValue = hsScroll.Value()
            rtn = vsEnvInfo.[Set]()

            ' Without live video one frame is acquired and displayed so the new setting shows; in
            ' live mode LiveAcquire forces a fresh frame instead.
            If Not ModuleGlobal.isLiveVideo Then
                propIdx = VsGlobal.vsCamI.Acquire(0)
                'add in a display 0 causes main link to close all other image windows
                propIdx = VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            Else
                propIdx = VsGlobal.vsCamI.LiveAcquire(-1) 'force to acquire image

            End If
            'tell control to update main memory content
            RaiseEvent GplScrollBarRelease()

        Catch ex
        End Try
    End Sub
    ''' <summary>
    ''' Call this first, since it sets propertyIndex.
    ''' </summary>
    Public Sub GplInitForm(ByVal pIndex As Integer)
        Try
            Me.propertyIndex = pIndex
            lblName.Text = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(pIndex).PropertyName
            hsScroll.Minimum = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(pIndex).lMin
            hsScroll.Maximum = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(pIndex).lMax
            hsScroll.Value = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(pIndex).lCurrentValue

            lblMin.Text = CStr(hsScroll.Minimum)
            lblMax.Text = CStr(hsScroll.Maximum)
            txtValue.Text = CStr(hsScroll.Value)

            Try
                If isExposure Then
                    ' Same exposure formula, read back from txtValue; a parse failure clears the
                    ' label.
                    lblTime.Text = CStr(Format((1000.0# * (1.0# / (2.0# ^ Math.Abs(CInt(Me.txtValue.Text))))), "0.00") & " msec")
                Else
                    lblTime.Text = ""
                End If
            Catch ex As Exception
                lblTime.Text = ""
            End Try 'checking for exposure change and updating time text
            Me.Visible = GplHeight()
        Catch ex As Exception
            'It some how fails over static variables
        End Try
    End Sub
    ''' <summary>
    ''' Returns False when ySupported is 0 or lMin equals lMax, for example a range of 0 to 0.
    ''' </summary>
    Public Function GplHeight() As Boolean

        If vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(propertyIndex).ySupported = 0 Then Return False

        Dim min As Double = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(propertyIndex).lMin
        Dim max As Double = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(propertyIndex).lMax

        If min = max Then
            Return (False)
        Else
            Return (True)
        End If
    End Function
    Public Sub GplUpdateValue()
        iRtn = vsEnvInfo.Inq()
        hsScroll.Value = vsEnvInfo.DirectShowCameras(VsGlobal.vsUsbCamera.DirectShowCameraIndex(VsGlobal.vsCamNum)).tProperties(Me.propertyIndex).lCurrentValue
        txtValue.Text = CStr(Me.hsScroll.Value)
        Try
            If isExposure Then

                lblTime.Text = CStr(Format((1000.0# * (1.0# / (2.0# ^ Math.Abs(CInt(Me.txtValue.Text))))), "0.00") & "ms")
            Else
                lblTime.Text = ""
            End If

        Catch ex As Exception
            lblTime.Text = ""
        End Try
    End Sub
    Private Sub hsScroll_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsScroll.Scroll
        ' The new position is stored before UpdateValue reads hsScroll.Value, so the value written
        ' matches this scroll event.
        hsScroll.Value = e.NewValue
        UpdateValue()
    End Sub
#End Region


End Class
