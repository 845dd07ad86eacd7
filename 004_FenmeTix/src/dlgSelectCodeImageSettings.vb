' A dialog for editing the settings of a Vs.BarcodeRead object through check boxes and text boxes,
' with each edit written to that object as soon as it is made. PV_InitForm stores the object and
' calls updateform, which copies its properties into the controls while noUpdate is True, so the
' change handlers fired by those assignments return without writing anything back. After that,
' each check box handler writes its own property. Each text box handler instead calls
' updateTextObject, which rewrites all ten numeric properties. A KeyPress filter keeps letters and
' most symbols out of the numeric boxes.
Imports System.Windows.Forms

Public Class dlgSelectCodeImageSettings
    ''' <summary>
    ''' Every handler writes here, so PV_InitForm must set this before any handler runs with
    ''' noUpdate False.
    ''' </summary>
    Public vsBarcode As Vs.BarcodeRead
    ''' <summary>
    ''' Starts True so change events raised while the designer sets up the controls return before
    ''' they touch vsBarcode, which is still Nothing at that point.
    ''' </summary>
    Public noUpdate As Boolean = True
#Region " PV_InitForm "
    Public Sub PV_InitForm(ByVal vsBarObj As Vs.BarcodeRead)
        vsBarcode = vsBarObj
        Me.updateform()
    End Sub
#End Region
#Region " Update Form and events "
    Public Sub updateform()
        ' Without this guard, each assignment below would trigger its handler mid-load. For
        ' example, setting txtMaxLength would call updateTextObject while txtMinLength still holds
        ' its old or empty text, and that text would be written into the object.
        noUpdate = True
        Try
            chkAllowDuplicates.Checked = vsBarcode.AllowDuplicates
            chkBottomToTop.Checked = vsBarcode.Bottom_To_Top
            chkConvertUPCtoEAN.Checked = vsBarcode.Convert_UPCE_TO_EAN13
            chkLeftToRight.Checked = vsBarcode.Left_To_Right
            chkMedianFilter.Checked = vsBarcode.MedianFilter
            chkNumericBarcode.Checked = vsBarcode.NumericBarcode
            chkRightToleft.Checked = vsBarcode.Right_To_Left
            chkShowCheckDigits.Checked = vsBarcode.ShowCheckDigits
            chkTopToBottom.Checked = vsBarcode.Top_To_Bottom
            chkUseOversampling.Checked = vsBarcode.UseOversampling

            ' The numeric properties become text through implicit conversion, which relies on
            ' Option Strict being off.
            txtProcessLevel.Text = vsBarcode.ProcessLevel
            txtGammaCorrection.Text = vsBarcode.GammaCorrection
            txtLineJump.Text = vsBarcode.LineJump
            txtMaxLength.Text = vsBarcode.MaxLength
            txtMinLength.Text = vsBarcode.MinLength
            txtMinSpaceWidth.Text = vsBarcode.MinSpaceWidth
            txtNoiseReduction.Text = vsBarcode.NoiseReduction
            txtQuitZone.Text = vsBarcode.QuiteZone
            txtSkewLineJump.Text = vsBarcode.SkewLineJump
            txtSkewTolerance.Text = vsBarcode.SkewTolerance
        Catch ex As Exception

        End Try
        ' This line sits after the Try, so it runs even if a property read throws partway through.
        ' The handlers are re-enabled either way, though controls after the failing line keep
        ' their old values.
        noUpdate = False
    End Sub
#End Region


#Region " Check boxes "
    Private Sub chkMedianFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMedianFilter.CheckedChanged
        ' Each check box handler writes only its own property.
        If noUpdate Then Return
        vsBarcode.MedianFilter = chkMedianFilter.Checked
    End Sub

    Private Sub chkUseOversampling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseOversampling.CheckedChanged
        If noUpdate Then Return
        vsBarcode.UseOversampling = chkUseOversampling.Checked
    End Sub

    Private Sub chkConvertUPCtoEAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConvertUPCtoEAN.CheckedChanged
        If noUpdate Then Return
        vsBarcode.Convert_UPCE_TO_EAN13 = chkConvertUPCtoEAN.Checked
    End Sub

    Private Sub chkNumericBarcode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumericBarcode.CheckedChanged
        If noUpdate Then Return
        vsBarcode.NumericBarcode = chkNumericBarcode.Checked
    End Sub

    Private Sub chkAllowDuplicates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowDuplicates.CheckedChanged
        If noUpdate Then Return
        vsBarcode.AllowDuplicates = chkAllowDuplicates.Checked
    End Sub

    Private Sub chkShowCheckDigits_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowCheckDigits.CheckedChanged
        If noUpdate Then Return
        vsBarcode.ShowCheckDigits = chkShowCheckDigits.Checked
    End Sub

    Private Sub chkLeftToRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeftToRight.CheckedChanged
        If noUpdate Then Return
        vsBarcode.Left_To_Right = chkLeftToRight.Checked
    End Sub

    Private Sub chkRightToleft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRightToleft.CheckedChanged
        If noUpdate Then Return
        vsBarcode.Right_To_Left = chkRightToleft.Checked
    End Sub

    Private Sub chkTopToBottom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTopToBottom.CheckedChanged
        If noUpdate Then Return
        vsBarcode.Top_To_Bottom = chkTopToBottom.Checked
    End Sub

    Private Sub chkBottomToTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBottomToTop.CheckedChanged
        If noUpdate Then Return
        vsBarcode.Bottom_To_Top = chkBottomToTop.Checked
    End Sub
#End Region

#Region " Text Boxes - events "
    ''' <summary>
    ''' Every text box handler calls updateTextObject, which writes all ten boxes to the object, not
    ''' just the one that changed.
    ''' </summary>
    Private Sub txtNoiseReduction_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoiseReduction.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtLineJump_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLineJump.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtSkewTolerance_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSkewTolerance.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtSkewLineJump_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSkewLineJump.TextChanged
        If noUpdate Then Return
        ' Empty text leaves SkewLineJump unchanged and skips the write entirely.
        If txtSkewLineJump.Text.Length = 0 Then Exit Sub

        Try
            ' A typed 0 becomes 1. Setting Text raises TextChanged again, so this handler
            ' re-enters with "1" and calls updateTextObject. The outer call then calls it a second
            ' time, writing the same values. Text that is not numeric makes CInt throw; the
            ' exception is swallowed, and updateTextObject then skips that box.
            If CInt(Me.txtSkewLineJump.Text) = 0 Then
                Me.txtSkewLineJump.Text = 1
            End If

        Catch ex As Exception

        End Try
        updateTextObject()
    End Sub

    Private Sub txtMinLength_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLength.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtQuiteZone_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuitZone.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtProcLevel_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProcessLevel.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtMinSpaceWidth_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinSpaceWidth.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtGammaCorrection_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGammaCorrection.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    Private Sub txtMaxLength_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLength.TextChanged
        If noUpdate Then Return
        updateTextObject()
    End Sub

    ''' <summary>
    ''' The keys listed in ValidText are the blocked ones, despite the name. Digits, spaces and
    ''' control keys such as Backspace get through. "-" and "." are blocked, so negative and decimal
    ''' values cannot be typed. Pasted text never passes through KeyPress, which is why
    ''' updateTextObject still checks IsNumeric.
    ''' </summary>
    Private Sub txtNoiseReduction_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtNoiseReduction.KeyPress, txtNoiseReduction.KeyPress, txtProcessLevel.KeyPress, txtSkewTolerance.KeyPress, _
            txtSkewLineJump.KeyPress, txtMinLength.KeyPress, txtQuitZone.KeyPress, txtLineJump.KeyPress, _
            txtMinSpaceWidth.KeyPress, txtMaxLength.KeyPress, txtGammaCorrection.KeyPress


        Const ValidText As String = _
            "!@#$%^&*():;'|\=+-~`,.<>*-+{}[]/?" & _
            "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' InStr is 1-based and returns 0 when the character is absent, so any match means the key
        ' is swallowed.
        If InStr(ValidText, e.KeyChar.ToString) > 0 Then e.Handled = True
    End Sub
#End Region

    ''' <summary>
    ''' Fields are written in this fixed order; a box that holds no number is skipped and the
    ''' others are still written.
    ''' </summary>
    Private Sub updateTextObject()
        ' A throw here stops the remaining assignments, while the earlier ones stay written. For
        ' example, pasting 3000000000 into txtMinLength passes IsNumeric but overflows CInt.
        ' MaxLength through ProcessLevel are then written, but MinLength and QuiteZone through
        ' LineJump are not updated on this call.
        Try
            If IsNumeric(Me.txtMaxLength.Text) Then vsBarcode.MaxLength = CInt(Me.txtMaxLength.Text)
            If IsNumeric(Me.txtGammaCorrection.Text) Then vsBarcode.GammaCorrection = CInt(Me.txtGammaCorrection.Text)
            If IsNumeric(Me.txtMinSpaceWidth.Text) Then vsBarcode.MinSpaceWidth = CInt(Me.txtMinSpaceWidth.Text)
            If IsNumeric(Me.txtProcessLevel.Text) Then vsBarcode.ProcessLevel = CInt(Me.txtProcessLevel.Text)
            If IsNumeric(Me.txtMinLength.Text) Then vsBarcode.MinLength = CInt(Me.txtMinLength.Text)
            If IsNumeric(Me.txtQuitZone.Text) Then vsBarcode.QuiteZone = CInt(Me.txtQuitZone.Text)
            If IsNumeric(Me.txtSkewLineJump.Text) Then vsBarcode.SkewLineJump = CInt(Me.txtSkewLineJump.Text)
            If IsNumeric(Me.txtSkewTolerance.Text) Then vsBarcode.SkewTolerance = CInt(Me.txtSkewTolerance.Text)
            If IsNumeric(Me.txtNoiseReduction.Text) Then vsBarcode.NoiseReduction = CInt(Me.txtNoiseReduction.Text)
            If IsNumeric(Me.txtLineJump.Text) Then vsBarcode.LineJump = CInt(Me.txtLineJump.Text)
        Catch ex As Exception

        End Try
    End Sub
End Class
