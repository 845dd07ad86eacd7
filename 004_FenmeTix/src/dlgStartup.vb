''' <summary>
''' The quick start window: it asks whether to start a new project from a template, open an
''' existing project or open a sample project, and raises StartupOperation with the choice.
''' </summary>
Public Class dlgStartup
    Inherits System.Windows.Forms.Form

    Public Enum Mode
        NewProject
        OpenExisting
        SampleProjects
    End Enum

    Public Event StartupOperation(ByVal Operation As Mode)

    Public Sub New()
        MyBase.New()
        Me.Text = "Quick Start"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(260, 150)
        Me.ShowInTaskbar = False
        Dim captions() As String = {"New project from a template", "Open an existing project", "Open a sample project"}
        For i As Integer = 0 To 2
            Dim b As New Button
            b.Text = captions(i)
            b.Tag = CType(i, Mode)
            b.SetBounds(20, 15 + i * 42, 220, 32)
            AddHandler b.Click, AddressOf Choice_Click
            Me.Controls.Add(b)
        Next
    End Sub

    Private Sub Choice_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent StartupOperation(CType(CType(sender, Button).Tag, Mode))
    End Sub

    ' Closed by the user, the window is kept for the next use, as its owner expects.
    Private Sub dlgStartup_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
