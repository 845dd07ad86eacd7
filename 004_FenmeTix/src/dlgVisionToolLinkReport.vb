''' <summary>
''' Lists each vision tool of the project with the tools it is linked to.
''' </summary>
Public Class dlgVisionToolLinkReport
    Inherits System.Windows.Forms.Form

    Private txtReport As New TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Vision Tool Links"
        Me.ClientSize = New Size(420, 320)
        txtReport.Multiline = True
        txtReport.ReadOnly = True
        txtReport.ScrollBars = ScrollBars.Both
        txtReport.Dock = DockStyle.Fill
        Me.Controls.Add(txtReport)
    End Sub

    Private Sub dlgVisionToolLinkReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim report As New System.Text.StringBuilder
        For Each tool As ObmeRelInterface.IVisionTool In vsToolList
            report.Append(tool.Name & " (" & tool.Type.ToString & ")")
            If tool.RelateiveToolList IsNot Nothing AndAlso tool.RelateiveToolList.Count > 0 Then
                report.Append(" <- ")
                Dim names As New List(Of String)
                For Each linked As ObmeRelInterface.IVisionTool In tool.RelateiveToolList
                    If linked IsNot Nothing Then names.Add(linked.Name)
                Next
                report.Append(String.Join(", ", names))
            End If
            report.Append(vbCrLf)
        Next
        txtReport.Text = report.ToString
    End Sub
End Class
