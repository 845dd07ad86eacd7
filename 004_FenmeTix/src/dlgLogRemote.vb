''' <summary>
''' Shows the trace log held by a remote VisionServer in a text box, and lets the user clear it or
''' reload it. The server object comes in through vsActivate. That call must come before the form
''' loads, because Load calls RefreshData, which reads the log through that object.
''' </summary>
Public Class dlgLogRemote
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private pComm As REMOTESERVER.VisionServer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Sub vsActivate(ByVal commObject As REMOTESERVER.VisionServer)
        pComm = commObject
    End Sub

    Private Sub dlgLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub

    Private Sub RefreshData()
        Dim Item As String
        txtLog.Clear()
        Try
            ' Each returned entry is appended as is, with no separator added between entries.
            For Each Item In pComm.TraceLogRetieve()
                txtLog.AppendText(Item)
            Next
        Catch err As Exception
            ' Errors are shown as text in the log box instead of being raised, including the null
            ' reference that occurs when vsActivate was never called.
            txtLog.AppendText(err.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            pComm.TraceClear()
            RefreshData()
        Catch ex As Exception
            txtLog.AppendText(ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshData()
    End Sub

End Class
