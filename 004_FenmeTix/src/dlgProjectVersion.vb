''' <summary>
''' Shows and edits the project's version and its note; OK writes them to the project's version file.
''' </summary>
Public Class dlgProjectVersion
    Inherits System.Windows.Forms.Form

    Private txtVersion As New TextBox
    Private txtInfo As New TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Project Version"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(330, 150)
        Dim lblVersion As New Label
        lblVersion.Text = "Version:"
        lblVersion.SetBounds(10, 14, 80, 16)
        txtVersion.SetBounds(95, 11, 225, 22)
        Dim lblInfo As New Label
        lblInfo.Text = "Information:"
        lblInfo.SetBounds(10, 44, 80, 16)
        txtInfo.SetBounds(95, 41, 225, 22)
        Dim lblUpdated As New Label
        lblUpdated.Text = "Last updated: " & vsVersionLastUpdated
        lblUpdated.SetBounds(10, 76, 310, 16)
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(160, 115, 75, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(245, 115, 75, 24)
        Me.Controls.AddRange(New Control() {lblVersion, txtVersion, lblInfo, txtInfo, lblUpdated, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        txtVersion.Text = vsVersion
        txtInfo.Text = vsVersionInfo
    End Sub

    Private Sub dlgProjectVersion_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If Me.DialogResult = DialogResult.OK AndAlso (vsVersion <> txtVersion.Text OrElse vsVersionInfo <> txtInfo.Text) Then
            vsVersion = txtVersion.Text
            vsVersionInfo = txtInfo.Text
            If VsCurrentProject.Length > 0 Then SaveProjectVersion(VsCurrentProject)
        End If
    End Sub
End Class
