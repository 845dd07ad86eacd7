''' <summary>
''' Lists the application templates of a folder; the chosen file is read after OK. The wizard's
''' tools keep the template's names, so the prefix is empty.
''' </summary>
Public Class dlgLoadTemplate
    Inherits System.Windows.Forms.Form

    Private lstFiles As New ListBox
    Public VsFolder As String = ""

    Public Sub New()
        MyBase.New()
        Me.Text = "Build Application Using Wizard"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(360, 300)
        lstFiles.SetBounds(10, 10, 340, 245)
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(190, 266, 75, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(275, 266, 75, 24)
        Me.Controls.AddRange(New Control() {lstFiles, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub dlgLoadTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lstFiles.Items.Clear()
        If System.IO.Directory.Exists(VsFolder) Then
            For Each f As String In System.IO.Directory.GetFiles(VsFolder, "*.pvt")
                lstFiles.Items.Add(System.IO.Path.GetFileName(f))
            Next
        End If
        If lstFiles.Items.Count > 0 Then lstFiles.SelectedIndex = 0
    End Sub

    ''' <summary>The chosen template's file name, in VsFolder.</summary>
    Public ReadOnly Property vsFile() As String
        Get
            Return CStr(lstFiles.SelectedItem)
        End Get
    End Property

    Public ReadOnly Property vsGetPrefix() As String
        Get
            Return ""
        End Get
    End Property
End Class
