Public Class dlgAskValue

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Property GplAskUser() As String
        Get
            Return txtPrompt.Text
        End Get
        Set(ByVal Value As String)
            txtPrompt.Text = Value
            txtPrompt.SelectionStart = 0
            txtPrompt.SelectionLength = txtPrompt.Text.Length
        End Set
    End Property
    Public WriteOnly Property GplSetTitle() As String
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property
    Public WriteOnly Property GplSetDetail() As String
        Set(ByVal Value As String)
            lblDetail.Text = Value
        End Set
    End Property
    Public Sub SetImage(ByVal ImageList As ImageList, ByVal Index As Integer)
        ' The list is assigned before the index because the index picks an image from that list.
        btnImage.ImageList = ImageList
        btnImage.ImageIndex = Index
    End Sub

    Private Sub txtPrompt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrompt.KeyPress
        ' Enter takes the same path as clicking OK, and only while OK is enabled.
        If e.KeyChar = Chr(13) AndAlso btnOK.Enabled Then btnOK_Click(sender, e)
        ' Space and dot become an underscore at the caret, in place of any selected text. Dot must
        ' stay ahead of the list check, or it would be dropped instead.
        If e.KeyChar = Chr(32) Then
            txtPrompt.SelectedText = "_"
            e.Handled = True
        ElseIf e.KeyChar = Chr(46) Then
            txtPrompt.SelectedText = "_"
            e.Handled = True
        ElseIf (InStr("!@#$%^&*():;'|\=+-~`,.<>*-+{}[]/?", e.KeyChar.ToString) > 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' Empty text keeps OK disabled, as the designer sets it at start.
        If txtPrompt.Text.Length = 0 Then
            btnOK.Enabled = False
        Else : btnOK.Enabled = True
        End If
    End Sub

End Class
