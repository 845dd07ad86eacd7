''' <summary>
''' Shows a graph of a tool's gray level data.
''' </summary>
Public Class dlgHistogram
    Inherits System.Windows.Forms.Form

    Public Precise2dGraph1 As New PreciseGraph.Precise2dGraph

    Public Sub New()
        MyBase.New()
        Me.ClientSize = New Size(420, 300)
        Precise2dGraph1.Dock = DockStyle.Fill
        Me.Controls.Add(Precise2dGraph1)
    End Sub

    Public Property GplTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
End Class
