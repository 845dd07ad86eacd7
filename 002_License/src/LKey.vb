' Stores and checks a per-application license key in the registry under HKEY_CLASSES_ROOT, and
' runs a 30-day evaluation clock when no key is stored. Three tables of registry value names are
' indexed by app_code, which the two-argument constructor sets along with the list of accepted
' option values. GDS_RemainingTime is the main entry: it reads the stored key and either re-checks
' it through GDS_AuthenticateKey or works out the days left from a stored install timestamp, then
' may open the activation help topic. GDS_UninstallKey blanks the stored key once the user
' confirms through dlsUninstall, and all registry reads and writes go through PutStringInfo and
' GetStringInfo.
Imports Microsoft.Win32
Imports GDSCommon.main
Public Class LKey
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills the three name tables with four entries each, so app_code must be 0 to 3 or every
    ''' lookup throws IndexOutOfRangeException.
    ''' </summary>
    Sub New()
        MyBase.New()
        license_key(0) = "PVOption"
        license_key(1) = "Options"
        license_key(2) = "Options2"
        license_key(3) = "Options3"
        time_key(0) = "bios2"
        time_key(1) = "bios"
        time_key(2) = "bios2x"
        time_key(3) = "bios3"
        uninstall_key(0) = "Uninstall"
        uninstall_key(1) = "Uninstall1"
        uninstall_key(2) = "Uninstall2"
        uninstall_key(3) = "Uninstall3"

    End Sub
    Sub New(ByVal app_code_arg As Integer, ByVal opt_bits_arg() As Integer)
        ' MyClass.New fills the name tables first, and then the arguments replace the field
        ' defaults of app_code 1 and opt_bits {1}.
        MyClass.New()
        app_code = app_code_arg
        opt_bits = opt_bits_arg
    End Sub

    ''' <summary>
    ''' Returns whatever OptInfo.Key produced even when errorCode is nonzero; the code only picks
    ''' the warning text: -4 for a changed MAC ID, -5 for cancellation, any other value for the
    ''' generic text. An exception returns a marker string beginning with '*' instead of an ID.
    ''' </summary>
    Function GDS_GetSystemID() As String
        Dim tMACID As String
        Dim errorCode As Integer
        Try
            GDS_GetSystemID = OptInfo.Key(app_code, True, errorCode)
            If errorCode <> 0 Then
                Select Case errorCode
                    Case -4
                        tMACID = "The network interface hardware MAC ID on this computer has changed." & vbCrLf
                        tMACID &= "The product licensing depends on this information as well as a number" & vbCrLf
                        tMACID &= "of other attributes of your computer.  You must re-enable the network" & vbCrLf
                        tMACID &= "interface device that was selected when this software was first installed." & vbCrLf
                        tMACID &= "If you need to use the licensed software with a different network " & vbCrLf
                        tMACID &= "interface, you must uninstall the software and obtain a new license key."
                    Case -5
                        tMACID = "The computer ID generation was cancelled."
                    Case Else
                        tMACID = "The computer ID cannot be determined for this system.  If you have just" & vbCrLf
                        tMACID &= "*****"
                        tMACID &= "installed the software, you should remove it and re-install after" & vbCrLf
                        tMACID &= "disabling any antivirus software that prevents scripts from running." & vbCrLf
                        tMACID &= "Be sure to grant administrator privileges to the installer." & vbCrLf
                        tMACID &= "If the software was working previously, your registry may be corrupted."
                End Select
                MessageBox.Show(tMACID, "License Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            GDS_GetSystemID = "*Unexpected exception reading computer ID*"
        End Try
    End Function
    ''' <summary>
    ''' Okay ends False on Cancel in the dialog, on No at the final prompt, or on any exception. The
    ''' uninstall code is fetched only after OptInfo.Unins, and the stored key is blanked only after
    ''' that.
    ''' </summary>
    Sub GDS_UninstallKey(ByVal Key As String, ByRef Okay As Boolean)
        Try

            Dim Unins_data1 As String = ""
            Dim rtb1 As TextBox
            Dim msg As String = ""
            Dim test As New dlsUninstall

            test.GPLKey = Key

            If test.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Okay = False
                Exit Sub
            End If

            If (MessageBox.Show("Are You Sure?", "Last Warning For Uninstall License", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No) Then
                Okay = False
                Exit Sub
            Else
                'Uninstall the key and provide the code for the real key.
                OptInfo.Unins(app_code)
                Unins_data1 = OptInfo.GetUnins(app_code)

                ' The TextBox is never shown; it exists only so SelectAll and Copy can place both
                ' codes on the clipboard.
                rtb1 = New System.Windows.Forms.TextBox
                rtb1.Text = "Original License Code: " & Key & vbCrLf & "Uninstall Code: " & Unins_data1
                rtb1.SelectAll()
                rtb1.Copy()

                ' The value is set to an empty string rather than deleted, which GDS_RemainingTime
                ' treats as "no key" and so returns to evaluation timing.
                PutStringInfo("MelviNex", license_key(app_code), "")
                msg = "Uninstall Code: " & Unins_data1 & " stored in clipboard." & vbCrLf & vbCrLf & "Please paste into e-mail and send to sales@vendor.example."
                MessageBox.Show(msg, "Uninstall information stored in clipboard.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Okay = True
            End If
        Catch ex As Exception
            Okay = False
        End Try

    End Sub
    ''' <summary>
    ''' Writes only when the uninstall value holds text; when the subkey is missing, inforet stays
    ''' Nothing and nothing is written.
    ''' </summary>
    Sub GDS_ClearUninstallKey()
        Dim ret As Integer
        Dim inforet As String
        inforet = Nothing
        ret = GetStringInfo("MelviNex", uninstall_key(app_code), inforet)
        If Not inforet Is Nothing AndAlso inforet.Length > 0 Then
            PutStringInfo("MelviNex", uninstall_key(app_code), "")
        End If
    End Sub
    Function GDS_GetUninstallKey() As String
        Dim ret As Integer
        GDS_GetUninstallKey = ""
        Try
            ret = GetStringInfo("MelviNex", uninstall_key(app_code), GDS_GetUninstallKey)
        Catch ex As Exception
            GDS_GetUninstallKey = ""
        End Try
    End Function
    ''' <summary>
    ''' GetOptBit returns 0 on success and fills opt_bits_valid, which is raised by one before being
    ''' compared with opt_bits. Example: a result of 0 becomes 1, which matches the default opt_bits
    ''' {1}. A valid key is written to the registry only when it differs from the value already
    ''' stored.
    ''' </summary>
    Sub GDS_AuthenticateKey(ByVal Key As String, ByRef Okay As Boolean)
        Try
            Dim errorCode As Integer
            Dim opt_bits_valid As Integer = -1
            Dim x As Integer
            Dim retCode As Integer
            'issue 15 indicated failing code, added exception handling
            Dim unins_code As String

            retCode = OptInfo.GetOptBit(app_code, Key, False, opt_bits_valid, errorCode)
            Okay = False
            If retCode = 0 Then
                opt_bits_valid += 1
                For x = 0 To opt_bits.Length - 1
                    If opt_bits_valid = opt_bits(x) Then
                        Okay = True
                        Exit For
                    End If
                Next
            End If

            unins_code = Nothing
            GetStringInfo("MelviNex", license_key(app_code), unins_code)
            If Okay Then
                If unins_code Is Nothing Then
                    PutStringInfo("MelviNex", license_key(app_code), Key)
                Else
                    Select Case unins_code
                        ' An empty branch: a matching stored key is left as it is, so repeated
                        ' checks from GDS_RemainingTime don't rewrite it.
                        Case Is = Key
                        Case Else
                            PutStringInfo("MelviNex", license_key(app_code), Key)
                    End Select
                End If
            End If
        Catch ex As Exception
            Okay = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the user was sent to the activation help or an exception occurred. On
    ''' return, DaysLeft is -1 for a valid key, 0 for an invalid key, an expired evaluation or a
    ''' clock set back, and otherwise the evaluation days left.
    ''' </summary>
    Function GDS_RemainingTime(ByRef DaysLeft As Integer, ByVal Nag As Boolean) As Boolean
        Dim tSpan As TimeSpan
        Dim TimeBomb As Boolean = False
        Dim tTime As Boolean = False
        Dim tTimeOut As Date
        Dim retcode As String
        Dim tTimeStr2 As String
        Dim tTimeStr As String
        Dim x As Integer
        Dim tstring As String
        Dim msg1 As String
        Dim tvalue As Integer
        Dim i As Integer
        Dim v As String
        Dim tmp As String = Nothing
        Dim tBool As Boolean
        Dim msg As String
        Dim helpnav As System.Windows.Forms.HelpNavigator

        Try

            'Check evaluation time
            retcode = Nothing
            tmp = Nothing
            GetStringInfo("MelviNex", license_key(app_code), tmp)
            If tmp Is Nothing OrElse tmp.Length = 0 Then    'Added 01/15/2013, No key = evaluation
                GetStringInfo("System.Options", time_key(app_code), retcode)
                ' First run: the current time is stored with each character code raised by 2, and
                ' tTime marks the first run so the install prompt appears below.
                If retcode Is Nothing Then
                    tTimeStr2 = Now
                    tTimeStr = ""
                    For x = 0 To tTimeStr2.Length() - 1
                        tTimeStr = tTimeStr & Chr(Asc(tTimeStr2.Substring(x, 1)) + 2)
                    Next x
                    PutStringInfo("System.Options", time_key(app_code), tTimeStr)
                    tTimeOut = Now
                    tTime = True
                Else
                    tstring = retcode
                    tTimeStr = ""
                    ' Lowers each character code by 2 to undo the stored shift, then converts the
                    ' text back to a Date with VB's implicit String-to-Date conversion.
                    For i = 0 To tstring.Length() - 1
                        tTimeStr = tTimeStr & Chr(Asc(tstring.Substring(i, 1)) - 2)
                    Next i
                    tTimeOut = tTimeStr
                End If
                tSpan = Now.Subtract(tTimeOut)
                ' Assigning TotalDays to an Integer rounds to the nearest whole day. Example: 10.4
                ' days after install, x is 10 and DaysLeft is 20, or 110 when extend.bin exists in
                ' the working directory. At 40 days the result -10 is clamped to 0.
                x = tSpan.TotalDays
                ' A negative span means the clock now reads earlier than the stored install time.
                If x < 0 Then
                    DaysLeft = 0
                    Logging.LogFile.WriteLine("License: Clock set back to " & Now())
                Else
                    DaysLeft = 30 - x
                    If System.IO.File.Exists("extend.bin") Then DaysLeft += 90
                    If DaysLeft < 0 Then DaysLeft = 0
                End If
                Logging.LogFile.WriteLine("License: Evaluation mode, " & DaysLeft & " days remaining.")
            Else
                tBool = False
                GDS_AuthenticateKey(tmp, tBool)
                If tBool Then DaysLeft = -1 Else DaysLeft = 0
            End If

            ' The first-run prompt appears whatever the value of Nag.
            If tTime Then
                msg1 = "This product requires that you activate it within 30 days of installation." & vbCrLf & vbCrLf
                msg1 &= "Would you like to activate the product now?" & vbCrLf
                tvalue = MessageBox.Show(msg1, "Please Activate GDS", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If tvalue = MsgBoxResult.Yes Then
                    TimeBomb = True
                    helpnav = HelpNavigator.Topic
                    Help.ShowHelp(Me, GDSCommon.GDSCommon.GDSHelpFile, helpnav, main.docActivatingGDS)
                End If
            Else
                ' A licensed key leaves DaysLeft at -1, which fails both this test and the next,
                ' so no prompt is shown.
                If (DaysLeft > 0 And Nag) Then
                    msg = "You have not yet activated the Guidance Development Suite." & vbCrLf & vbCrLf
                    msg = msg & "There are only " & CStr(DaysLeft) & " days until this product will become disabled." & vbCrLf & vbCrLf
                    msg = msg & "Would you like to activate the product now?" & vbCrLf
                    tvalue = MessageBox.Show(msg, "Please Activate GDS", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                    If tvalue = MsgBoxResult.Yes Then
                        TimeBomb = True
                        helpnav = HelpNavigator.Topic
                        Help.ShowHelp(Me, GDSCommon.GDSCommon.GDSHelpFile, helpnav, main.docActivatingGDS)
                    End If
                End If
                ' Unlike the reminder above, the expiry notice always opens the activation help
                ' topic and sets TimeBomb.
                If DaysLeft = 0 And Nag Then
                    v = "This product has not been activated within 30 days of installation." & vbCrLf & vbCrLf
                    v = v & "You must activate the product to continue using it." & vbCrLf
                    v = v & "Re-directing to activation menu." & vbCrLf
                    MessageBox.Show(v, "Please Activate GDS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    TimeBomb = True
                    helpnav = HelpNavigator.Topic
                    Help.ShowHelp(Me, GDSCommon.GDSCommon.GDSHelpFile, helpnav, main.docActivatingGDS)
                End If
            End If
            GDS_RemainingTime = TimeBomb
        Catch ex As Exception
            ' Any failure is reported as an expired evaluation.
            DaysLeft = 0
            TimeBomb = True
            GDS_RemainingTime = TimeBomb
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored key, Nothing when the subkey or value is absent, or "" when the read
    ''' throws.
    ''' </summary>
    Function GDS_GetUserKey() As String
        Dim retcode As Integer
        Dim tstring As String = Nothing
        Try
            retcode = GetStringInfo("MelviNex", license_key(app_code), tstring)
        Catch ex As Exception
            tstring = ""
        End Try
        Return tstring
    End Function

    ''' <summary>
    ''' CreateSubKey opens the subkey or creates it. No exception is caught here, so any failure
    ''' reaches the caller.
    ''' </summary>
    Private Sub PutStringInfo(ByVal Key1 As String, ByVal Key2 As String, ByVal Info As String)
        Dim regkey As RegistryKey
        regkey = Registry.ClassesRoot.CreateSubKey(Key1)
        regkey.SetValue(Key2, Info)
        regkey.Close()
    End Sub
    ''' <summary>
    ''' Returns -1 when the subkey exists and 0 otherwise, leaving Info unchanged; this is why
    ''' callers set Info to Nothing or "" before calling.
    ''' </summary>
    Private Function GetStringInfo(ByVal Key1 As String, ByVal Key2 As String, ByRef Info As String) As Integer
        Dim regkey As RegistryKey
        regkey = Registry.ClassesRoot.OpenSubKey(Key1, False)
        If Not regkey Is Nothing Then
            Info = regkey.GetValue(Key2)
            regkey.Close()
            GetStringInfo = -1
        End If
    End Function


    ''' <summary>
    ''' The three name tables are filled by the constructor and indexed by app_code.
    ''' </summary>
    Private license_key(3) As String
    Private time_key(3) As String
    Private uninstall_key(3) As String
    Private app_code As Integer = 1
    Private opt_bits() As Integer = {1}
End Class
