Namespace SplashScreen
    ''' <summary>
    ''' A small modeless splash window with one status line, shown while the program starts.
    ''' </summary>
    Public Class SplashScreen
        Inherits System.Windows.Forms.Form

        Private Shared splash As SplashScreen
        Private lblStatus As New Label

        Public Sub New()
            MyBase.New()
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(360, 110)
            Me.Text = Application.ProductName
            Dim lblTitle As New Label
            lblTitle.Text = Application.ProductName & " " & Application.ProductVersion
            lblTitle.Font = New Font(Me.Font.FontFamily, 14)
            lblTitle.SetBounds(10, 15, 340, 30)
            lblStatus.SetBounds(10, 70, 340, 20)
            Me.Controls.Add(lblTitle)
            Me.Controls.Add(lblStatus)
        End Sub

        Public Shared Sub ShowSplashScreen()
            If splash IsNot Nothing Then Exit Sub
            splash = New SplashScreen
            splash.Show()
            Application.DoEvents()
        End Sub

        Public Shared Sub SetStatus(ByVal Status As String)
            If splash Is Nothing Then Exit Sub
            splash.lblStatus.Text = Status
            splash.Refresh()
        End Sub

        Public Shared Sub CloseForm()
            If splash Is Nothing Then Exit Sub
            splash.Close()
            splash.Dispose()
            splash = Nothing
        End Sub
    End Class
End Namespace
