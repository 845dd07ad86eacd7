Imports System.Windows.Forms
Public Class dlgPrompt
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Setting the text selects all of it, so the first keystroke replaces the suggested value.
    ''' </summary>
    Property GplAskUser() As String
        Get
            Return txtPrompt.Text
        End Get
        Set(ByVal Value As String)
            txtPrompt.Text = Value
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

    Private Sub txtPrompt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrompt.KeyPress
        ' The dialog sets no AcceptButton, so Enter is routed to the OK handler here while OK is
        ' enabled.
        If e.KeyChar = vbCr AndAlso btnOK.Enabled Then
            btnOK_Click(sender, e)
        End If

        ' Replace space characters with an underscore.
        If e.KeyChar = " " Then
            ' The underscore goes in at the caret, in place of any selected text.
            txtPrompt.SelectedText = "_"
            e.Handled = True
            Exit Sub
        End If

        ' Replace periods with an underscore.
        If e.KeyChar = "." Then
            txtPrompt.SelectedText = "_"
            e.Handled = True
            Exit Sub
        End If

        ' Don't allow these punctuation characters.
        If (InStr("!@#$%^&*():;'|\=+-~`,.<>*-+{}[]/?", e.KeyChar.ToString)) > 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' OK stays disabled while the box is empty, matching its disabled start in the designer.
        If txtPrompt.Text.Length = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub
End Class
