' Stand-in for the licence library GDSCommon, which can't be had: only the members that
' 002_License calls. It refuses every key, and no password extends the evaluation.

' The help file and topic that the licence messages point at.
Public Class GDSCommon
    Public Shared Function GDSHelpFile() As String
        Return "GDS.chm"
    End Function
End Class

Public Module main
    Public docActivatingGDS As String = "ActivatingGDS.htm"
    ' No password: an empty key is refused before it is compared, so no input matches.
    Public ReadOnly ExtendPassWord As String = Nothing
    Public GPLAppPath As String = ""
End Module

Public Class OptInfo
    ' No key is valid: bits and the return value never say otherwise.
    Public Shared Function GetOptBit(ByVal app As Integer, ByVal key As String, ByVal show As Boolean, ByRef bits As Integer, ByRef err As Integer) As Integer
        err = -1
        Return -1
    End Function

    ' The system id: the MAC of this machine's first network adapter; err -1 when there is none.
    Public Shared Function Key(ByVal app As Integer, ByVal ask As Boolean, ByRef err As Integer) As String
        Dim mac() As Byte = Nothing
        GetMAC(1, mac, Nothing)
        err = If(mac(0) = 0, -1, 0)
        Key = ""
        For i As Integer = 1 To mac(0)
            Key &= mac(i).ToString("X2") & If(i Mod 2 = 0 And i < mac(0), "-", "")
        Next
    End Function

    ' Adapter i (from 1): bytes(0) is the MAC's length, then the MAC; {0} past the last.
    Public Shared Sub GetMAC(ByVal i As Integer, ByRef bytes() As Byte, ByRef name As String)
        Dim n As Integer = 0
        bytes = New Byte() {0}
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            Dim mac() As Byte = nic.GetPhysicalAddress().GetAddressBytes()
            If Array.Exists(mac, Function(b) b <> 0) Then n += 1
            If n = i Then
                bytes = New Byte(mac.Length) {}
                bytes(0) = mac.Length
                mac.CopyTo(bytes, 1)
                name = nic.Name
                Exit Sub
            End If
        Next
    End Sub

    ' No key is ever installed, so there is none to uninstall and no uninstall code.
    Public Shared Sub Unins(ByVal app As Integer)
    End Sub

    Public Shared Function GetUnins(ByVal app As Integer) As String
        Return ""
    End Function
End Class
