' Runs a product activation dialog that shows the machine's system ID, any stored key, and whether
' that key activates the product. It then lets the user activate a key, enter a different key, or
' uninstall the license. Every handler builds a fresh LKey from app_code and opt_bits, so those
' two fields, set by the constructor, decide which product each operation targets. initDialog
' reads the stored state and passes the activation result to UpdateConditionals, which sets which
' controls can be used. An asterisk in the system ID locks key entry and makes the uninstall
' button show the previous uninstall code instead.
#Region "Namespaces"
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.IO
Imports System.Drawing.Printing
Imports System.Web
Imports System.Net.Sockets
Imports System
Imports GDSCommon
#End Region

Public Class dlgRegister

    ''' <summary>
    ''' Product code handed to LKey and OptInfo; stays 1 when the parameterless constructor is used.
    ''' </summary>
    Dim app_code As Integer = 1

    Dim opt_bits() As Integer = {1}

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        initDialog()

    End Sub

    ''' <summary>
    ''' The fields are assigned before initDialog runs because initDialog builds its LKey from them;
    ''' assigning them later would leave initDialog using the defaults.
    ''' </summary>
    Public Sub New(ByVal app_code_arg As Integer, ByVal opt_bits_arg() As Integer)
        MyBase.New()
        app_code = app_code_arg
        opt_bits = opt_bits_arg

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        initDialog()
    End Sub

    Public Sub initDialog()
        Dim key As LKey = New LKey(app_code, opt_bits)
        Dim isActivated As Boolean = False

        '-- Grab System ID
        lblSystemID.Text = key.GDS_GetSystemID()

        '-- Grab Previous Key if available
        Dim ck As String = key.GDS_GetUserKey()

        '-- Update Form Text
        Me.Text = "Product Activation"

        ' The title says Activated only when a stored key exists, is non-empty and
        ' OptInfo.GetOptBit returns 0 for it; a null or empty key, or any nonzero result, gives
        ' Not Activated. A stored key that fails the check is still put in the text box.
        If Not IsNothing(ck) Then
            If (ck.Length > 0) Then
                txtActivateKey.Text = ck

                If (OptInfo.GetOptBit(app_code, ck, False, 0, 0) = 0) Then
                    Me.Text = Me.Text & " *Activated* "
                    isActivated = True
                Else
                    Me.Text = Me.Text & " *Not Activated* "
                End If
            Else
                Me.Text = Me.Text & " *Not Activated* "
            End If
        Else
            Me.Text = Me.Text & " *Not Activated* "
        End If

        ' Control states depend on both the system ID text and the activation result set above, so
        ' this call must come after both.
        UpdateConditionals(isActivated)

    End Sub

    ''' <summary>
    ''' Checks run in priority order, so an asterisk in the system ID wins over activation: an
    ''' activated key with a starred ID still leaves Activate and Change disabled. Uninstall is
    ''' enabled in every case.
    ''' </summary>
    Private Sub UpdateConditionals(ByVal isactivated As Boolean)
        btnUninstall.Enabled = True

        If (lblSystemID.Text.IndexOf("*") >= 0) Then
            btnActivate.Enabled = False
            btnChange.Enabled = False
            txtActivateKey.Enabled = False
        ElseIf (isactivated) Then
            txtActivateKey.Enabled = False
            btnActivate.Enabled = False

            btnChange.Enabled = True
        Else
            txtActivateKey.Enabled = True
            btnActivate.Enabled = True

            btnChange.Enabled = False
        End If
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        ' A temporary TextBox that is never shown is used only so that its Copy method can put the
        ' label text on the clipboard.
        Dim a As TextBox = New TextBox

        a.Text = lblSystemID.Text

        a.SelectAll()

        a.Copy()

        MessageBox.Show("Information stored in clipboard." & Chr(13) & Chr(10) _
                        & "Please paste into e-mail and send to Sales@vendor.example.", _
                              "Copy to Clipboard", _
                              System.Windows.Forms.MessageBoxButtons.OK, _
                              System.Windows.Forms.MessageBoxIcon.Information)

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click

        Dim key As LKey = New LKey(app_code, opt_bits)
        Dim borlResult As Boolean = False
        Dim Result As Integer = 0

        If (txtActivateKey.Text.Length = 0) Then
            MessageBox.Show("No activation code entered")
            Exit Sub
        End If

        ' A match with ExtendPassWord skips key authentication entirely: it creates extend.bin
        ' under GPLAppPath and closes the dialog without touching the stored key.
        If (ExtendPassWord = txtActivateKey.Text) Then
            File.Create(GPLAppPath & "extend.bin")
            System.Windows.Forms.MessageBox.Show("The evaluation mode has been extended.  Restart required to take effect.", _
                                "120 day evaluation mode.", _
                                MessageBoxButtons.OK)
            Me.Close()
            Exit Sub
        End If

        Try
            ' The outcome is read back from borlResult rather than from a return value; an
            ' exception thrown here is shown by the Catch block instead of the failure message.
            key.GDS_AuthenticateKey(txtActivateKey.Text, borlResult)

            If (borlResult) Then
                '-- Remove Uninstall Key
                key.GDS_ClearUninstallKey()

                MessageBox.Show("Product has been succesfully activated.  Please re-start the application.", _
                                "Activation Success", _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxIcon.Warning)

                Me.Close()
            Else
                MessageBox.Show("Product activation has failed.  Please be sure you have entered the information exactly the way it was sent.", _
                                "Activation Failed", _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                            "Authentication Failed", _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim navigator As HelpNavigator = HelpNavigator.Topic
        ' Opens the help file at the topic named by docActivatingGDS.
        Help.ShowHelp(Me, GDSCommon.GDSCommon.GDSHelpFile(), navigator, docActivatingGDS)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    Private Sub btnUninstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUninstall.Click
        Dim key As LKey = New LKey(app_code, opt_bits)
        Dim uninstall As String
        Dim borlResult As Boolean = False
        Dim result As Integer = 0

        Try
            ' With an asterisk in the system ID or an empty key box, no uninstall is attempted:
            ' the stored uninstall code is copied to the clipboard with an "Uninstall Code: "
            ' prefix, shown to the user, and the handler exits.
            If (lblSystemID.Text.IndexOf("*") >= 0) OrElse (txtActivateKey.Text.Length = 0) Then
                Dim a As TextBox = New TextBox

                uninstall = key.GDS_GetUninstallKey

                a.Text = "Uninstall Code: " & uninstall

                a.SelectAll()

                a.Copy()

                MessageBox.Show("Previous uninstall key:         " & Chr(13) & Chr(10) & Chr(13) & Chr(10) _
                                & uninstall & Chr(13) & Chr(10) & Chr(13) & Chr(10) _
                                & "copied to clipboard.", _
                                "Uninstall Key", _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Otherwise the entered key is passed for uninstall, with the outcome again reported
            ' through borlResult; the dialog closes only on success.
            key.GDS_UninstallKey(txtActivateKey.Text, borlResult)

            If (borlResult) Then
                MessageBox.Show("Product license has been succesfully uninstalled.  Please close the application and uninstall from Windows control panel.", _
                                "Uninstall Success", _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxIcon.Warning)

                Me.Close()
            Else
                MessageBox.Show("Product uninstall aborted.", _
                                    "Uninstall aborted", _
                                    System.Windows.Forms.MessageBoxButtons.OK, _
                                    System.Windows.Forms.MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                            "Uninstall Failed", _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        ' Reopens key entry on an activated product so that a different key can be typed and
        ' activated; Change itself stays enabled.
        btnActivate.Enabled = True
        txtActivateKey.Enabled = True
    End Sub
End Class
