''' <summary>
''' Asks where to save an application template and for its description and wizard steps.
''' </summary>
Public Class dlgSaveTemplate
    Inherits System.Windows.Forms.Form

    Private txtFile As New TextBox
    Private txtDescription As New TextBox
    Private txtSteps As New TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Save Application Template"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(440, 320)
        Dim y As Integer = 8
        For Each pair As Object() In New Object()() {New Object() {"File:", txtFile, 22}, New Object() {"Description:", txtDescription, 60}, New Object() {"Wizard steps, one a line (title|type|tool|description):", txtSteps, 120}}
            Dim lbl As New Label
            lbl.Text = CStr(pair(0))
            lbl.SetBounds(10, y, 420, 16)
            Dim box As TextBox = CType(pair(1), TextBox)
            box.Multiline = CInt(pair(2)) > 22
            box.ScrollBars = If(box.Multiline, ScrollBars.Vertical, ScrollBars.None)
            box.SetBounds(10, y + 18, If(box Is txtFile, 335, 420), CInt(pair(2)))
            Me.Controls.Add(lbl)
            Me.Controls.Add(box)
            y += CInt(pair(2)) + 26
        Next
        Dim btnBrowse As New Button
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(350, 25, 80, 24)
        AddHandler btnBrowse.Click, AddressOf btnBrowse_Click
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(270, 288, 75, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(355, 288, 75, 24)
        Me.Controls.AddRange(New Control() {btnBrowse, btnOK, btnCancel})
        Me.CancelButton = btnCancel
    End Sub

    Public Property vsFilePath() As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal Value As String)
            txtFile.Text = Value
        End Set
    End Property

    Public Property vsTemplateDescription() As String
        Get
            Return txtDescription.Text
        End Get
        Set(ByVal Value As String)
            txtDescription.Text = Value
        End Set
    End Property

    ' The wizard reads the steps separated by "~"; here each stands on a line of its own.
    Public Property vsTemplateSteps() As String
        Get
            Return String.Join("~", txtSteps.Lines.Where(Function(l) l.Trim.Length > 0).ToArray)
        End Get
        Set(ByVal Value As String)
            txtSteps.Lines = If(Value, "").Split("~"c)
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Application Template (*.pvt)|*.pvt|All Files(*.*)|*.*"
        dlg.InitialDirectory = VsAppPath & VsTemplateProjects
        dlg.FileName = txtFile.Text
        If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
    End Sub
End Class
