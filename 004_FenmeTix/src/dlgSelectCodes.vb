' Shows a barcode reader object's symbology switches as checkboxes and writes each change the user
' makes straight back to that object. PV_InitForm stores the object and calls updateform to copy
' its flags into the boxes. The CheckedChanged handlers then copy each box back to the matching
' property. The shared noUpdate flag mutes every handler while the boxes are being loaded, so
' filling the form writes nothing back. The EAN-13 and UPC-A boxes are linked so that UPC-A can
' only stay on while EAN-13 is on.
Option Strict Off
Option Explicit On

Imports FenmeTix.Vs


Partial Public Class dlgSelectCodes
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every handler and updateform read or write this without a check, so PV_InitForm must assign
    ''' it before the form is filled or any box is changed.
    ''' </summary>
    Public vsBarcode As Vs.BarcodeRead
    ''' <summary>
    ''' While True, each CheckedChanged handler exits at once. The object is not written, and the
    ''' EAN-13/UPC-A linkage does not run.
    ''' </summary>
    Public noUpdate As Boolean

       Public Sub New()
           MyBase.New()
           noUpdate = False
           InitializeComponent()
       End Sub

	''' <summary>
	''' Handlers write to this object as each box changes, with no separate apply step in this
	''' class.
	''' </summary>
	Public Sub PV_InitForm(ByVal vsBarObj As BarcodeRead)
           vsBarcode = vsBarObj
           updateform()
       End Sub

	' Updates the user interface object on the form
       Public Sub updateform()

           ' Setting Checked raises CheckedChanged whenever the value changes, so the flag keeps
           ' loading from echoing values back. For example, loading UPC_A True with EAN_13 False
           ' leaves EAN-13 unchecked, exactly as the object has it, instead of forcing it on.
           noUpdate = True
           chkCodabar.Checked = vsBarcode.Codabar
           chkCode128.Checked = vsBarcode.Code128
           chkCode128_Short.Checked = vsBarcode.Code128Short
           chkCode25_checksum.Checked = vsBarcode.Code25Checksum
           chkCode25_Interleaved.Checked = vsBarcode.Code25Interleaved
           chkCode25_nonInterleaved.Checked = vsBarcode.Code25NonInterleaved
           chkCode39.Checked = vsBarcode.Code39
           chkCode39_checksum.Checked = vsBarcode.Code39Checksum
           chkCode39_extended.Checked = vsBarcode.Code39Extended
           chkCode39_startstop.Checked = vsBarcode.Code39StartStop
           chkDataBar.Checked = vsBarcode.Databar
           chkDataMatrix.Checked = vsBarcode.DataMatrix
           chkEAN_13.Checked = vsBarcode.EAN_13
           chkEAN_8.Checked = vsBarcode.EAN_8
           chkPatchCodes.Checked = vsBarcode.PatchCodes
           chkPDF_417.Checked = vsBarcode.PDF_417
           chkPDF_417_Micro.Checked = vsBarcode.PDF_417_Micro
           chkUPC_a.Checked = vsBarcode.UPC_A
           chkUPC_E.Checked = vsBarcode.UPC_E
           chkCode93.Checked = vsBarcode.Code93
           ' Cleared only after every box is set, so from here on user clicks are written to the
           ' object.
           noUpdate = False

	End Sub

       ''' <summary>
       ''' Each handler below follows one pattern: do nothing while the form is loading, otherwise
       ''' copy the box's state to the property of the same symbology.
       ''' </summary>
       Private Sub chkCode39_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode39.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code39 = chkCode39.Checked
       End Sub

       Private Sub chkCode39_checksum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode39_checksum.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code39Checksum = chkCode39_checksum.Checked
       End Sub

       Private Sub chkCode39_startstop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode39_startstop.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code39StartStop = chkCode39_startstop.Checked
       End Sub

       Private Sub chkCode39_extended_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode39_extended.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code39Extended = chkCode39_extended.Checked
       End Sub

       Private Sub chkCode128_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode128.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code128 = chkCode128.Checked
       End Sub

       Private Sub chkCode128_Short_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode128_Short.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code128Short = chkCode128_Short.Checked
       End Sub

       Private Sub chkCode25_Interleaved_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode25_Interleaved.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code25Interleaved = chkCode25_Interleaved.Checked
       End Sub

       Private Sub chkCode25_nonInterleaved_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode25_nonInterleaved.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code25NonInterleaved = chkCode25_nonInterleaved.Checked
       End Sub

       Private Sub chkCode25_checksum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode25_checksum.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code25Checksum = chkCode25_checksum.Checked
       End Sub

       Private Sub chkCodabar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCodabar.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Codabar = chkCodabar.Checked
       End Sub

       Private Sub chkEAN_8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEAN_8.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.EAN_8 = chkEAN_8.Checked
       End Sub

       Private Sub chkEAN_13_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEAN_13.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.EAN_13 = chkEAN_13.Checked
           ' Unchecking EAN-13 also unchecks UPC-A. If UPC-A was checked, that raises its handler,
           ' which writes UPC_A False. Because the UPC-A box is now unchecked, that handler leaves
           ' EAN-13 alone, so the two handlers do not loop.
           If chkEAN_13.Checked = False Then chkUPC_a.Checked = False
       End Sub

       Private Sub chkUPC_a_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUPC_a.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.UPC_A = chkUPC_a.Checked
           ' Checking UPC-A forces EAN-13 on. Trace: with EAN-13 off, the user checks UPC-A, UPC_A
           ' becomes True, and the EAN-13 box turns checked. Its handler then writes EAN_13 True
           ' and, seeing the box checked, does not touch UPC-A.
           If chkUPC_a.Checked = True Then chkEAN_13.Checked = True
       End Sub

       Private Sub chkUPC_E_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUPC_E.CheckedChanged
           If noUpdate Then Exit Sub
           ' UPC-E has no link to EAN-13 here, unlike UPC-A.
           vsBarcode.UPC_E = chkUPC_E.Checked
       End Sub

       Private Sub chkPDF_417_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPDF_417.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.PDF_417 = chkPDF_417.Checked
       End Sub

       Private Sub chkPDF_417_Micro_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPDF_417_Micro.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.PDF_417_Micro = chkPDF_417_Micro.Checked
       End Sub

       Private Sub chkDataMatrix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDataMatrix.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.DataMatrix = chkDataMatrix.Checked
       End Sub

       Private Sub chkDataBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDataBar.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Databar = chkDataBar.Checked
       End Sub

       Private Sub chkPatchCodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPatchCodes.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.PatchCodes = chkPatchCodes.Checked
       End Sub

       ''' <summary>
       ''' Code93 is also the last flag updateform loads.
       ''' </summary>
       Private Sub chkCode93_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCode93.CheckedChanged
           If noUpdate Then Exit Sub
           vsBarcode.Code93 = chkCode93.Checked
       End Sub
   End Class
