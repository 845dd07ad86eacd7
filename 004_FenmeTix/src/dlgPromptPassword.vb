' Collects one line of text from the user: the caller sets the title, detail text, image and
' starting value through the properties, shows the form as a dialog, then reads GplAskUser back
' once it returns OK. Unlike dlgPrompt, typed characters are not filtered and OK stays enabled
' even when the text is empty.
Imports System.Windows.Forms
Public Class dlgPromptPassword
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Property GplAskUser() As String
        Get
            Return txtPrompt.Text
        End Get
        Set(ByVal Value As String)
            txtPrompt.Text = Value
            ' The whole starting value is selected, so the first keystroke replaces it.
            txtPrompt.SelectionStart = 0
            txtPrompt.SelectionLength = txtPrompt.Text.Length
        End Set
    End Property

    WriteOnly Property GplSetTitle() As String
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    WriteOnly Property GplSetDetail() As String
        Set(ByVal Value As String)
            lblDetail.Text = Value
        End Set
    End Property

    Sub SetImage(ByVal ImageList As ImageList, ByVal Index As Integer)
        btnImage.ImageList = ImageList
        btnImage.ImageIndex = Index
    End Sub


    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult before closing is what makes ShowDialog return OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged

    End Sub

    Private Sub txtPrompt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPrompt.KeyDown
        ' Enter is caught on KeyDown and runs the same path as clicking OK.
        If e.KeyCode = Keys.Enter Then
            btnOK_Click(sender, e)
        End If
    End Sub

End Class
