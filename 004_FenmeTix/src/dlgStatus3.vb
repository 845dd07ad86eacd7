Public Class dlgStatus

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        GplDone = False

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public WriteOnly Property SetStatus() As String
        Set(ByVal Value As String)
            lblStatus.Text = Value
        End Set
    End Property
    Private GplDone As Boolean = False
    ''' <summary>
    ''' Only the Abort button sets the flag; any other way of closing leaves GplStatusDone False.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        GplDone = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' True only once Abort has been clicked.
    ''' </summary>
    Public ReadOnly Property GplStatusDone() As Boolean
        Get
            Return Me.GplDone
        End Get
    End Property
End Class
