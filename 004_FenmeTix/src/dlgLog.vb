' Shows a VisionServer's trace log in a text box and lets the user reload or clear it; vsActivate
' must set the server before the dialog loads.
Imports PVCOMM


Public Class dlgLog
    Dim pComm As VisionServer

    Sub vsActivate(ByVal commObject As VisionServer)
        pComm = commObject
    End Sub

    Private Sub dlgLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub
    Private Sub RefreshData()
        txtLog.Clear()
        Try
            ' A failure stops the loop and appends its message after the lines already shown.
            For Each line As String In pComm.TraceLogRetieve
                txtLog.AppendText(line)
            Next
        Catch ex As Exception
            txtLog.AppendText(ex.Message)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            ' The log is reloaded only if clearing succeeds.
            pComm.TraceClear()
            RefreshData()
        Catch ex As Exception
            txtLog.AppendText(ex.Message)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshData()
    End Sub


End Class
