''' <summary>
''' The status dialog with a second line for the sensing information of a running tool.
''' </summary>
Public Class dlgStatus2
    Inherits dlgStatus

    Private lblSense As New Label

    Public Sub New()
        MyBase.New()
        lblSense.Dock = DockStyle.Bottom
        lblSense.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(lblSense)
        Me.Text = "dlgStatus2"
    End Sub

    Public WriteOnly Property GplSenseInfo() As String
        Set(ByVal Value As String)
            lblSense.Text = Value
        End Set
    End Property
End Class
