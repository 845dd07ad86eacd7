''' <summary>
''' Zoom dialog: the scroll bar sets the shared vsZoomFactor in tenths (a value of 15 gives 1.5). A
''' timer passes each change on to SetZoomFactor, so changes from any writer are picked up.
''' </summary>
Public Class dlgZoom
    Dim noUpdate As Boolean = False
    Dim cZoom As Single
    Dim tBusy As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        initForm()

    End Sub

    Private Sub initForm()
        ' noUpdate keeps the Scroll handler from acting while the bar is set in code.
        noUpdate = True
        HSZoom.Value = vsZoomFactor * 10
        lblZoom.Text = Format(vsZoomFactor, "0.00")
        noUpdate = False
        cZoom = vsZoomFactor
        ZoomTimer.Enabled = True
    End Sub


    Private Sub HSZoom_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HSZoom.Scroll
        If noUpdate Then Exit Sub
        vsZoomFactor = HSZoom.Value / 10
        lblZoom.Text = Format(vsZoomFactor, "0.00")
        vsZoomLock = False
    End Sub

    Private Sub ZoomTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomTimer.Tick
        ' tBusy skips overlapping ticks, and cZoom holds the last applied factor so that
        ' SetZoomFactor runs only on a change.
        If tBusy Then Exit Sub
        Try
            tBusy = True
            If cZoom <> vsZoomFactor Then
                cZoom = vsZoomFactor
                SetZoomFactor(vsZoomFactor)
            End If
            tBusy = False
        Catch ex As Exception
            tBusy = False
        End Try
    End Sub
End Class
