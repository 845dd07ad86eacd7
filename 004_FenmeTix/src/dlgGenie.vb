' Shows the MacAddress values held in the shared vsCamInfo array and the flags in vsCamBin, lets
' the user edit them, and writes them back when Update is clicked. Slots 1 to 6 map to txtMAC1 to
' txtMAC6, and slots 7 to 18 map to txtRej1 to txtRej12. The constructor builds the controls, then
' initForm fills them from the shared arrays. A single change handler raises GenieModified, and
' btnUpdate copies values back only when that flag is set, then calls SaveCameraMap. Each clear
' button empties exactly one box.
Imports ObmeRel
Public Class dlgGenie
    ''' <summary>
    ''' The field is public, so code that opens the dialog can read it afterwards. The change
    ''' handler sets it, btnUpdate reads it, and nothing in this class resets it after an update.
    ''' </summary>
    Public GenieModified As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' This must follow InitializeComponent, because initForm writes into controls that only
        ' exist once the designer code has created them.
        initForm()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub initForm()
        GenieModified = False
        ' Slots 1 to 6 sit outside any Try, so a failure reading them propagates out of the
        ' constructor.
        txtMAC1.Text = vsCamInfo(1).MacAddress
        txtMAC2.Text = vsCamInfo(2).MacAddress
        txtMAC3.Text = vsCamInfo(3).MacAddress
        txtMAC4.Text = vsCamInfo(4).MacAddress
        txtMAC5.Text = vsCamInfo(5).MacAddress
        txtMAC6.Text = vsCamInfo(6).MacAddress

        ' If slot 10 throws, for example, boxes txtRej4 to txtRej12 keep their designer text while
        ' txtRej1 to txtRej3 are already filled. The exception is discarded.
        Try
            txtRej1.Text = vsCamInfo(7).MacAddress
            txtRej2.Text = vsCamInfo(8).MacAddress
            txtRej3.Text = vsCamInfo(9).MacAddress
            txtRej4.Text = vsCamInfo(10).MacAddress
            txtRej5.Text = vsCamInfo(11).MacAddress
            txtRej6.Text = vsCamInfo(12).MacAddress
            txtRej7.Text = vsCamInfo(13).MacAddress
            txtRej8.Text = vsCamInfo(14).MacAddress
            txtRej9.Text = vsCamInfo(15).MacAddress
            txtRej10.Text = vsCamInfo(16).MacAddress
            txtRej11.Text = vsCamInfo(17).MacAddress
            txtRej12.Text = vsCamInfo(18).MacAddress
        Catch ex As Exception
        End Try

        ' Each vsCamBin value is converted to Boolean for Checked. A failure partway leaves the
        ' later check boxes untouched, in the same way as the block above.
        Try
            chkBin1.Checked = vsCamBin(1)
            chkBin2.Checked = vsCamBin(2)
            chkBin3.Checked = vsCamBin(3)
            chkBin4.Checked = vsCamBin(4)
            chkBin5.Checked = vsCamBin(5)
            chkBin6.Checked = vsCamBin(6)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all eighteen address boxes and the six binning check boxes. Clear also
    ''' raises TextChanged, so the clear buttons set the flag too.
    ''' </summary>
    Private Sub txtMAC1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMAC1.TextChanged, txtMAC2.TextChanged, txtMAC3.TextChanged, txtMAC4.TextChanged, txtMAC5.TextChanged, txtMAC6.TextChanged, txtRej1.TextChanged, txtRej2.TextChanged, txtRej3.TextChanged, txtRej4.TextChanged, txtRej5.TextChanged, txtRej6.TextChanged, txtRej7.TextChanged, txtRej8.TextChanged, txtRej9.TextChanged, txtRej10.TextChanged, txtRej11.TextChanged, txtRej12.TextChanged, chkBin1.CheckedChanged, chkBin2.CheckedChanged, chkBin3.CheckedChanged, chkBin4.CheckedChanged, chkBin5.CheckedChanged, chkBin6.CheckedChanged
        GenieModified = True
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim fPath As String
        ' Without a prior edit, a click does nothing: no values are copied back, no message
        ' appears and no save happens.
        If GenieModified Then
            vsCamInfo(1).MacAddress = txtMAC1.Text
            vsCamInfo(2).MacAddress = txtMAC2.Text
            vsCamInfo(3).MacAddress = txtMAC3.Text
            vsCamInfo(4).MacAddress = txtMAC4.Text
            vsCamInfo(5).MacAddress = txtMAC5.Text
            vsCamInfo(6).MacAddress = txtMAC6.Text


            ' These writes are not wrapped in Try, so a missing slot between 7 and 18 raises an
            ' exception out of the click handler.
            vsCamInfo(7).MacAddress = txtRej1.Text
            vsCamInfo(8).MacAddress = txtRej2.Text
            vsCamInfo(9).MacAddress = txtRej3.Text
            vsCamInfo(10).MacAddress = txtRej4.Text
            vsCamInfo(11).MacAddress = txtRej5.Text
            vsCamInfo(12).MacAddress = txtRej6.Text
            vsCamInfo(13).MacAddress = txtRej7.Text
            vsCamInfo(14).MacAddress = txtRej8.Text
            vsCamInfo(15).MacAddress = txtRej9.Text
            vsCamInfo(16).MacAddress = txtRej10.Text
            vsCamInfo(17).MacAddress = txtRej11.Text
            vsCamInfo(18).MacAddress = txtRej12.Text

            ' The message appears before the save, so the user sees it even if SaveCameraMap later
            ' fails.
            MessageBox.Show("Changes to the mapping will require the application to be re-started.", "Restart Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            fPath = VsAppPath & VsCameraMapFile
            ' Instance index 0 uses the base file name unchanged. Index 1 appends "2" and index 2
            ' appends "3", so the suffix is one more than the index.
            If vsMultiInstanceIndex > 0 Then
                fPath &= CStr(vsMultiInstanceIndex + 1)
            End If
            SaveCameraMap(fPath)
            ' The check box states are copied into vsCamBin only after SaveCameraMap has returned.
            vsCamBin(1) = chkBin1.Checked
            vsCamBin(2) = chkBin2.Checked
            vsCamBin(3) = chkBin3.Checked
            vsCamBin(4) = chkBin4.Checked
            vsCamBin(5) = chkBin5.Checked
            vsCamBin(6) = chkBin6.Checked
        End If
    End Sub

    ''' <summary>
    ''' Each btnClearN empties txtMACN. The resulting empty string is stored as that slot's
    ''' MacAddress on the next Update.
    ''' </summary>
    Private Sub btnClear1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear1.Click
        txtMAC1.Clear()
    End Sub

    Private Sub btnClear2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear2.Click
        txtMAC2.Clear()
    End Sub

    Private Sub btnClear3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear3.Click
        txtMAC3.Clear()
    End Sub

    Private Sub btnClear4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear4.Click
        txtMAC4.Clear()
    End Sub

    Private Sub btnClear5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear5.Click
        txtMAC5.Clear()
    End Sub

    Private Sub btnClear6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear6.Click
        txtMAC6.Clear()
    End Sub

    ''' <summary>
    ''' Each btnRejN empties txtRejN, which corresponds to vsCamInfo slot N + 6. For example,
    ''' btnRej1 clears the value saved to slot 7.
    ''' </summary>
    Private Sub btnRej1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej1.Click
        txtRej1.Clear()
    End Sub

    Private Sub btnRej2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej2.Click
        txtRej2.Clear()
    End Sub

    Private Sub btnRej3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej3.Click
        txtRej3.Clear()
    End Sub

    Private Sub btnRej4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej4.Click
        txtRej4.Clear()
    End Sub

    Private Sub btnRej5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej5.Click
        txtRej5.Clear()
    End Sub

    Private Sub btnRej6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej6.Click
        txtRej6.Clear()
    End Sub

    Private Sub btnRej7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej7.Click
        txtRej7.Clear()
    End Sub

    Private Sub btnRej8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej8.Click
        txtRej8.Clear()
    End Sub

    Private Sub btnRej9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej9.Click
        txtRej9.Clear()
    End Sub

    Private Sub btnRej10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej10.Click
        txtRej10.Clear()
    End Sub

    Private Sub btnRej11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej11.Click
        txtRej11.Clear()
    End Sub

    ''' <summary>
    ''' Clearing txtRej12 blanks vsCamInfo(18) on the next Update, since that is the last slot this
    ''' dialog handles.
    ''' </summary>
    Private Sub btnRej12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRej12.Click
        txtRej12.Clear()
    End Sub
End Class
