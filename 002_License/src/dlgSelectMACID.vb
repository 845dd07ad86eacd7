' Lists the MAC addresses of up to 16 network adapters reported by OptInfo.GetMAC in a combo box,
' and exposes the one the user selects. The constructor calls InitMACID after InitializeComponent,
' so cbMACID already exists when it is filled. Each address is held as a length-prefixed byte
' array, with element 0 holding the byte count and the address bytes following it. Slots are
' numbered from 1, so a combo index maps to a slot by adding one.
Imports GDSCommon.main
Public Class dlgSelectMACID
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        InitMACID()
    End Sub

#End Region

    Private Const macMax As Integer = 16
    Private macNumber As Integer
    Private macName(macMax) As String
    Private macData(macMax, macMax) As Byte
    Private macDataStr(macMax) As String

    ''' <summary>
    ''' Stops at the first adapter whose length byte is 0, so macNumber counts the slots filled
    ''' before that one. The selection is set to the first item, or to -1 when the list is empty
    ''' (Min(0,1)-1 = -1).
    ''' </summary>
    Private Sub InitMACID()
        Dim x, y As Integer
        Dim tName As String
        Dim LocalData() As Byte = Nothing

        macNumber = 0
        For x = 1 To macMax
            OptInfo.GetMAC(x, LocalData, macName(x))
            If LocalData(0) = 0 Then Exit For
            macNumber = x
            For y = 0 To LocalData(0)
                macData(x, y) = LocalData(y)
            Next
            macDataStr(x) = FormatMACID(LocalData)
        Next
        cbMACID.Items.Clear()
        For x = 1 To macNumber
            tName = "MACID: " & macDataStr(x) & ", " & macName(x)
            cbMACID.Items.Add(tName)
        Next
        cbMACID.SelectedIndex = Math.Min(cbMACID.Items.Count, 1) - 1
    End Sub
    ''' <summary>
    ''' Pads each byte to two hex digits and joins them with dashes. Example: {3, &amp;HA, &amp;H1B,
    ''' &amp;H2} gives "0A-1B-02". A length byte of 0 gives "".
    ''' </summary>
    Public Shared Function FormatMACID(ByVal mac() As Byte) As String
        Dim x, y As Integer
        Dim tName As String
        FormatMACID = ""
        y = 0
        If mac(0) > 0 Then
            FormatMACID = Hex(mac(1))
            If FormatMACID.Length < 2 Then FormatMACID = "0" & FormatMACID
            For x = 2 To mac(0)
                tName = Hex(mac(x))
                If tName.Length < 2 Then tName = "0" & tName
                FormatMACID = FormatMACID & "-" & tName
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns the selected slot including its length prefix, or the single-element array {0} when
    ''' nothing is selected.
    ''' </summary>
    Public ReadOnly Property SelectedMACID() As Byte()
        Get
            Dim x, y As Integer
            Dim tData() As Byte
            ReDim tData(0)
            y = cbMACID.SelectedIndex + 1
            tData(0) = 0
            If y > 0 Then
                If macData(y, 0) > 0 Then
                    ReDim tData(macData(y, 0))
                    For x = 0 To macData(y, 0)
                        tData(x) = macData(y, x)
                    Next
                End If
            End If
            SelectedMACID = tData
        End Get
    End Property
    ''' <summary>
    ''' Returns "" when no item is selected.
    ''' </summary>
    Public ReadOnly Property SelectedMACIDName() As String
        Get
            Dim y As Integer
            y = cbMACID.SelectedIndex + 1
            SelectedMACIDName = ""
            If y > 0 Then SelectedMACIDName = macName(y)
        End Get
    End Property
    Public ReadOnly Property Number() As Integer
        Get
            Number = macNumber
        End Get
    End Property

    Private Sub lblInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo.Click

    End Sub
End Class
