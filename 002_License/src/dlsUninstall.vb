''' <summary>
''' Confirmation dialog shown before a license is uninstalled: initForm fills the warning text, and
''' setting GPLKey shows the current key in lblKey. The Uninstall button closes the form with OK
''' only when the typed text matches the shown key exactly, or equals "ClearMyLicense" in any letter
''' case. Otherwise it shows a mismatch message and stays open. GDS_UninstallKey treats a Cancel
''' result as abandoning the uninstall.
''' </summary>
Public Class dlsUninstall
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        initForm()
    End Sub

#End Region
    Public Property GPLKey() As String
        Get
            GPLKey = ""
        End Get
        Set(ByVal Value As String)
            lblKey.Text = Value
        End Set
    End Property

    Public Sub initForm()
        Dim tString As String = ""
        tString = "*Warning* This operation will uninstall the license "
        tString = tString & "required to run the application.  Once completed, a new "
        tString = tString & "license will be required to activate the product." & vbCrLf & vbCrLf
        tString = tString & "If you are transfering the license to another machine "
        tString = tString & "enter the key displayed and press 'Uninstall' to retrieve the Uninstall code.  You must "
        tString = tString & "E-Mail this code along with the new Computer ID to transfer "
        tString = tString & "the license." & vbCrLf & vbCrLf
        lblWarning.Text = tString
    End Sub

    Private Sub btnUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUninstall.Click
        Dim msg As String
        If lblKey.Text <> txtKey.Text And txtKey.Text.ToLower <> "ClearMyLicense".ToLower Then
            msg = "Key entered does not match key displayed."
            MessageBox.Show(msg, "Key entry match error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
