' The licence jobs as 004 reaches them, with the licence library's stand-in refusing every key.
' Each test puts back the first-run date it overwrites (HKCR\System.Options\bios2).
Public Class LicenseTests
    Implements IDisposable

    Private ReadOnly bits() As Integer = {2, 3, 0}
    Private ReadOnly firstRun As Object = Registry.GetValue("HKEY_CLASSES_ROOT\System.Options", "bios2", Nothing)

    Public Sub Dispose() Implements IDisposable.Dispose
        Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey("System.Options")
            If firstRun IsNot Nothing Then k.SetValue("bios2", firstRun) Else k.DeleteValue("bios2", False)
            If k.ValueCount + k.SubKeyCount > 0 Then Return
        End Using
        Registry.ClassesRoot.DeleteSubKey("System.Options", False)
    End Sub

    ' Stores a first-run date in the form LKey keeps it.
    Private Sub SetFirstRun(ByVal d As Date)
        Dim s As String = ""
        For Each c As Char In CStr(d)
            s &= Chr(Asc(c) + 2)
        Next
        Registry.ClassesRoot.CreateSubKey("System.Options").SetValue("bios2", s)
    End Sub

    ' Runs act and closes each modal window it opens, giving back each one's title, text and controls' text.
    Private Function Modals(ByVal act As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not f.Modal OrElse f.DialogResult <> DialogResult.None Then Continue For
                                   Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                   seen.Add(f.Text & ": " & If(text Is Nothing, "", text.GetValue(f)) & " " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                   f.DialogResult = DialogResult.Cancel
                                   Exit For
                               Next
                           End Sub
        t.Start()
        act()
        t.Dispose()
        Return seen
    End Function

    Private Function Adapters() As List(Of NetworkInterface)
        Return NetworkInterface.GetAllNetworkInterfaces().Where(Function(n) n.GetPhysicalAddress().GetAddressBytes().Any(Function(b) b <> 0)).ToList()
    End Function

    <Fact>
    Sub ActivationDialogShowsSystemId()
        Using dlg As New License.dlgRegister(0, bits)
            Dim id As String = dlg.Controls.Find("lblSystemID", True)(0).Text.Replace("-", "")
            Assert.Contains(Adapters(), Function(n) n.GetPhysicalAddress().ToString() = id)
            Assert.Equal("Product Activation *Not Activated* ", dlg.Text)
        End Using
    End Sub

    <Fact>
    Sub ActivationDialogRefusesKeys()
        Using dlg As New License.dlgRegister(0, bits)
            dlg.Show()
            Dim key As Control = dlg.Controls.Find("txtActivateKey", True)(0)
            Dim activate As Button = dlg.Controls.Find("btnActivate", True)(0)
            key.Text = "2603-0005-40BB-A73D"
            Assert.StartsWith("Activation Failed: Product activation has failed.", Modals(AddressOf activate.PerformClick).Single())
            key.Text = ""
            Assert.StartsWith(": No activation code entered ", Modals(AddressOf activate.PerformClick).Single())
            Assert.True(dlg.Visible)
        End Using
        Assert.True(String.IsNullOrEmpty(New License.LKey(0, bits).GDS_GetUserKey()))
    End Sub

    <Fact>
    Sub SelectMacIdListsAdapters()
        Using dlg As New License.dlgSelectMACID()
            Dim items = CType(dlg.Controls.Find("cbMACID", True)(0), ComboBox).Items.Cast(Of String)()
            Assert.Equal(Adapters().Select(Function(n) "MACID: " & BitConverter.ToString(n.GetPhysicalAddress().GetAddressBytes()) & ", " & n.Name), items)
        End Using
    End Sub

    <Fact>
    Sub UninstallShowsTheKey()
        Dim okay As Boolean = True
        Dim shown = Modals(Sub() Call New License.LKey(0, bits).GDS_UninstallKey("2603-0005-40BB-A73D", okay))
        Assert.StartsWith("Uninstall License: ", shown.Single())
        Assert.Contains(" 2603-0005-40BB-A73D ", shown.Single())
        Assert.False(okay)
    End Sub

    <Fact>
    Sub DaysLeftCountFromFirstRun()
        Dim days As Integer
        SetFirstRun(Now.AddDays(-10))
        Dim shown = Modals(Sub() Assert.False(New License.LKey(0, bits).GDS_RemainingTime(days, True)))
        Assert.Equal(20, days)
        Assert.Contains("There are only 20 days", shown.Single())
    End Sub

    <Fact>
    Sub NoDaysLeftAfterExpiry()
        Dim days As Integer = -1
        SetFirstRun(Now.AddDays(-31))
        Call New License.LKey(0, bits).GDS_RemainingTime(days, False)
        Assert.Equal(0, days)
    End Sub

    <Fact>
    Sub NoDaysLeftWithClockSetBack()
        Dim days As Integer = -1
        SetFirstRun(Now.AddDays(1))
        Call New License.LKey(0, bits).GDS_RemainingTime(days, False)
        Assert.Equal(0, days)
    End Sub
End Class
