''' <summary>
''' Chooses the address of a web page for a web window: typed, or a local file picked with Browse.
''' </summary>
Public Class dlgSelectWeb
    Inherits System.Windows.Forms.Form

    Private txtURL As New TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Select Web Page"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(420, 80)
        txtURL.SetBounds(10, 12, 320, 22)
        Dim btnBrowse As New Button
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(335, 11, 75, 24)
        AddHandler btnBrowse.Click, AddressOf btnBrowse_Click
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(250, 45, 75, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(335, 45, 75, 24)
        Me.Controls.AddRange(New Control() {txtURL, btnBrowse, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Public Property GPLWebURLValue() As String
        Get
            Return txtURL.Text
        End Get
        Set(ByVal Value As String)
            txtURL.Text = Value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Web pages (*.htm; *.html)|*.htm;*.html|All Files(*.*)|*.*"
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            txtURL.Text = New Uri(dlg.FileName).AbsoluteUri
        End If
    End Sub
End Class
