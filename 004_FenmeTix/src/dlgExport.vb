''' <summary>
''' Asks what a vision project export holds: the vision tools, the calibration, and copies of the
''' calibration files it links to.
''' </summary>
Public Class dlgExport
    Inherits System.Windows.Forms.Form

    Public chkVisionTools As New CheckBox
    Public chkCalibration As New CheckBox
    Public chkCalibrationLinks As New CheckBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Export Vision Project"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(280, 140)
        chkVisionTools.Text = "Vision tools"
        chkVisionTools.Checked = True
        chkCalibration.Text = "Calibration"
        chkCalibrationLinks.Text = "Copy the calibration files"
        Dim y As Integer = 10
        For Each c As CheckBox In New CheckBox() {chkVisionTools, chkCalibration, chkCalibrationLinks}
            c.SetBounds(15, y, 250, 22)
            Me.Controls.Add(c)
            y += 28
        Next
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(110, 106, 75, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(195, 106, 75, 24)
        Me.Controls.AddRange(New Control() {btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub
End Class
