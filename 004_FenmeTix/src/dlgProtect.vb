''' <summary>
''' Collects a password and a project description for protecting or unprotecting a project, and
''' closes with DialogResult.OK so the caller can read the entries. The caller picks the mode and
''' fills the project fields through GplSetDialog. It then reads the results through GplGetPassword
''' and GplGetDescription. The mode decides which fields can be edited. In Protect mode, the
''' confirmation must equal the password before the dialog will close.
''' </summary>
Public Class dlgProtect
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The dlgMode field initializer has already run after MyBase.New, so this lays out the
        ' form for Protect until GplSetDialog changes it.
        UpdateForm(dlgMode)
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Enum mode
        Protect
        UnProtect
    End Enum

    Public dlgMode As mode = mode.Protect

    ''' <summary>
    ''' Setting this changes only the stored mode and leaves the controls as they are; GplSetDialog
    ''' updates both.
    ''' </summary>
    Public Property GplMode() As mode
        Get
            Return dlgMode
        End Get
        Set(ByVal Value As mode)
            dlgMode = Value
        End Set
    End Property

    Public Sub GplSetDialog(ByVal oprMode As mode, ByVal ProjectName As String, ByVal ProjectFile As String, ByVal ProjectDetails As String)
        dlgMode = oprMode
        UpdateForm(oprMode)
        Me.txtProject.Text = ProjectName
        Me.txtFile.Text = ProjectFile
        Me.txtDescription.Text = ProjectDetails
    End Sub

    Public Property GplGetPassword() As String
        Get
            Return Me.txtPassword.Text
        End Get
        Set(ByVal Value As String)
            Me.txtPassword.Text = Value
        End Set
    End Property

    Public Property GplGetDescription() As String
        Get
            Return Me.txtDescription.Text
        End Get
        Set(ByVal Value As String)
            Me.txtDescription.Text = Value
        End Set
    End Property

    Private Sub UpdateForm(ByVal OprMode As mode)
        ' Both project fields stay enabled in every mode.
        Me.txtFile.Enabled = True
        Me.txtProject.Enabled = True

        Select Case OprMode
            Case mode.Protect
                Me.txtConfirm.Enabled = True
                Me.btnPerform.Text = "Protect"
                Me.txtDescription.Enabled = True

            Case mode.UnProtect
                ' Unprotect needs only the password, so the confirmation and description boxes are
                ' locked.
                Me.txtConfirm.Enabled = False
                Me.txtDescription.Enabled = False
                Me.btnPerform.Text = "Unprotect"

        End Select
    End Sub

    Private Sub btnPerform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPerform.Click
        If dlgMode = mode.Protect Then
            If Me.txtPassword.Text = Me.txtConfirm.Text Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                ' On a mismatch the dialog stays open so the user can retype.
                MessageBox.Show("Passwords do not match.", "Protect Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Else
            ' Unprotect closes with OK without comparing anything, so the caller has to check the
            ' returned password itself.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The perform button's enabled state is recomputed only when the password text changes, and an
    ''' empty password disables it in both modes.
    ''' </summary>
    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        If dlgMode = mode.Protect Then
            If Me.txtPassword.Text.Length > 0 And Me.txtPassword.Text.Length > 0 Then
                Me.btnPerform.Enabled = True
            Else
                Me.btnPerform.Enabled = False
            End If
        Else
            If Me.txtPassword.Text.Length > 0 Then
                Me.btnPerform.Enabled = True
            Else
                Me.btnPerform.Enabled = False
            End If
        End If
    End Sub

#End Region

End Class
