' Wraps a file in a 256-byte header and a keyed, CRC-chained byte scramble, and reverses it.
' ProtectGPL builds the header, computes a pass-1 CRC over header bytes 142 onward plus the data,
' and uses that CRC as the starting state for EncDec over the same bytes. DoUnprotectGPL reads the
' pass-1 CRC from the clear bytes 140-141 and decodes in place. It then checks the tag, header
' CRC, magic number, pass-1 CRC, version and password before writing the data, and UnprotectGPL
' wraps it for file paths.
Option Strict On
Imports System
Imports System.IO
Imports System.Text

Public Module ProtUtil

  'Protected file format (256-byte header followed by data):
  'ASCII file tag = head_tag, followed by text description, terminated with hex-1a,
  '   tag and description together up to 140 bytes long
  'followed by binary 16-bit CRC of pass-1 data (header and data)
  'followed by binary 16-bit CRC of the first 140 header bytes
  'followed by 16-bit binary pad seed
  'followed by 14 zero bytes
  'followed by binary 32-bit version number
  'followed by binary 32-bit data length (header excluded)
  'followed by binary 16-bit magic number
  'followed by 32 byte protection password, zero-padded
  '   password in clear text, i.e. file must be decoded before password is available
  '   there is no protection against stolen decoding program
  '   stolen decoding program can decode header and determine password
  'followed by 54 pad bytes
  'followed by data

  Private Const head_tag As String = "'#Protected|"
  ''' <summary>
  ''' The offsets these constants produce are: pass-1 CRC 140, header CRC 142, pad seed 144, version
  ''' 160, data length 164, magic 168, password 170-201 and pad 202-255, giving head_len 256.
  ''' </summary>
  Private Const desc_len As Integer = 140
  Private Const pass1_crc_inx As Integer = desc_len
  ''' <summary>
  ''' crc_data_inx equals head_crc_inx, so the encoded region starts at the header CRC and only
  ''' bytes 0-141 stay in clear text.
  ''' </summary>
  Private Const crc_data_inx As Integer = pass1_crc_inx + 2
  Private Const head_crc_inx As Integer = pass1_crc_inx + 2
  Private Const rand16_inx As Integer = pass1_crc_inx + 4
  Private Const version_inx As Integer = rand16_inx + 16
  Private Const data_len_inx As Integer = version_inx + 4
  Private Const magic_inx As Integer = data_len_inx + 4
  Private Const password_inx As Integer = magic_inx + 2
  Private Const password_len As Integer = 32
  Private Const pad_inx As Integer = password_inx + 32
  Private Const head_len As Integer = pad_inx + 54
  Private Const magic_number As Integer = &HF00D
  Private Const version As Integer = &H80208
  Private Const eof_tag As Integer = &H1A
  Private Const keyword As String = "ProjectData080213"

  Public Sub ProtectGPL(ByVal Infile As String, _
                        ByVal Outfile As String, _
                        ByVal Password As String, _
                        ByVal Description As String)
    Dim Data() As Byte
    Dim HeadData(head_len - 1) As Byte
    Dim FIS As FileStream
    Dim DataLen As Integer
    Dim BR As BinaryReader = Nothing
    Dim CRC As Integer
    Dim Rand16 As Integer
    Dim KeyDataBytes() As Byte
    Dim FOS As FileStream
    Dim BW As BinaryWriter = Nothing
    Dim str As String
    Dim now As Long

    Try
      KeyDataBytes = Text.Encoding.UTF8.GetBytes(keyword)

      Dim fi As New FileInfo(Infile)
      DataLen = CInt(fi.Length)
      ' An empty input returns without creating the output file.
      If DataLen = 0 Then Return

      FIS = New FileStream(Infile, FileMode.Open, FileAccess.Read)
      BR = New BinaryReader(FIS)

      str = head_tag + Description + Chr(eof_tag)
      ' The UTF-8 bytes of tag, description and 0x1A go into the zeroed header, and bytes the text
      ' does not reach stay zero.
      Text.Encoding.UTF8.GetBytes(str, 0, str.Length, HeadData, 0)
      ' Forces a terminator at byte 139 when the text reaches it: the 12-character tag, a
      ' 127-character ASCII description and 0x1A end exactly there, while a 130-character
      ' description leaves a description byte there that is replaced.
      If HeadData(desc_len - 1) <> 0 Then
        HeadData(desc_len - 1) = eof_tag
      End If

      CRC = crc_16_sub_array(HeadData, 0, desc_len - 1, 0)
      I16ToByte(CRC, HeadData, head_crc_inx)

      now = DateTime.Now.Ticks
      ' The low 16 bits of the clock ticks seed the pad, so repeated runs on the same input give
      ' different pad bytes and hence different encoded output.
      Rand16 = CInt(now And &HFFFF)
      I16ToByte(Rand16, HeadData, rand16_inx)

      I32ToByte(version, HeadData, version_inx)
      I32ToByte(DataLen, HeadData, data_len_inx)
      I16ToByte(magic_number, HeadData, magic_inx)
      ' At most the first 32 password characters are stored; a shorter password leaves trailing
      ' zeros, which DoUnprotectGPL trims.
      Text.Encoding.UTF8.GetBytes(Password, 0, Math.Min(Password.Length, password_len), HeadData, password_inx)

      For i As Integer = pad_inx To head_len - 1
        ' Each step multiplies the seed by 37 modulo 65536 and keeps the low byte: seed 1 gives
        ' 37, 1369 and 50653, so the bytes are 0x25, 0x59 and 0xDD.
        Rand16 = (Rand16 * 37) And &HFFFF
        HeadData(i) = CByte(Rand16 And &HFF)
      Next

      Data = BR.ReadBytes(DataLen)
      BR.Close()
      BR = Nothing

      ' The pass-1 CRC covers header bytes 142-255, including the header CRC, and then continues
      ' through the data. It must be computed before encoding, because it becomes EncDec's
      ' starting state.
      CRC = crc_16_sub_array(HeadData, crc_data_inx, head_len - 1, 0)
      CRC = crc_16_sub_array(Data, 0, Data.Length - 1, CRC)
      I16ToByte(CRC, HeadData, pass1_crc_inx)

      ' The accumulator returned for the header carries on into the data, so both regions form one
      ' chain and must be decoded in the same order.
      CRC = EncDec(CRC, False, HeadData, crc_data_inx, head_len - crc_data_inx, KeyDataBytes)
      CRC = EncDec(CRC, False, Data, 0, Data.Length, KeyDataBytes)

      ' CreateNew throws if Outfile already exists; the handler below closes any open reader or
      ' writer before rethrowing.
      FOS = New FileStream(Outfile, FileMode.CreateNew, FileAccess.Write)
      BW = New BinaryWriter(FOS)
      BW.Write(HeadData)
      BW.Write(Data)
      BW.Close()
      BW = Nothing

    Catch ex As Exception
      If BR IsNot Nothing Then BR.Close()
      If BW IsNot Nothing Then BW.Close()
      Throw ex
    End Try

  End Sub

  Public Sub DoUnprotectGPL(ByVal InStream As Stream, _
                            ByVal OutStream As Stream, _
                            ByVal bCheckPassword As Boolean, _
                            ByRef Password As String, _
                            ByRef Description As String)

    Dim DataCount As Integer
    Dim CRC As Integer
    Dim HeadData(head_len - 1) As Byte
    Dim DataLen As Integer
    Dim BR As BinaryReader = Nothing
    Dim Data() As Byte
    Dim KeyDataBytes() As Byte
    Dim BW As BinaryWriter = Nothing
    Dim str As String
    Dim desc As String

    desc = ""

    Try
      KeyDataBytes = Text.Encoding.UTF8.GetBytes(keyword)

      ' The whole stream length is used, so InStream must be positioned at the start of a
      ' protected file.
      DataLen = CInt(InStream.Length)
      DataLen = DataLen - head_len
      If DataLen <= 0 Then
        Throw New Exception("Input file too short")
      End If

      BR = New BinaryReader(InStream)
      HeadData = BR.ReadBytes(head_len)
      Data = BR.ReadBytes(DataLen)

      ' Bytes 140-141 are never encoded, so the stored pass-1 CRC can seed the decoding chain
      ' directly.
      CRC = ByteToI16(HeadData, pass1_crc_inx)
      CRC = EncDec(CRC, True, HeadData, crc_data_inx, head_len - crc_data_inx, KeyDataBytes)
      CRC = EncDec(CRC, True, Data, 0, DataLen, KeyDataBytes)

      str = System.Text.Encoding.UTF8.GetString(HeadData, 0, head_tag.Length)
      If Not str = head_tag Then
        Throw New Exception("Invalid protected file format")
      End If

      ' Walks back from byte 139 past zero and 0x1A bytes to the last description byte; if every
      ' byte is one of those, the loop ends at 11 and the description is empty.
      For DataCount = desc_len - 1 To head_tag.Length Step -1
        Dim b As Integer = HeadData(DataCount)
        If Not (b = 0 OrElse b = eof_tag) Then Exit For
      Next
      desc = Text.Encoding.UTF8.GetString(HeadData, head_tag.Length, DataCount - head_tag.Length + 1)

      ' The header CRC and magic number match only if the chain decoded correctly, so a mismatch
      ' means the input is not in this format or was altered.
      CRC = crc_16_sub_array(HeadData, 0, desc_len - 1, 0)
      If CRC <> ByteToI16(HeadData, head_crc_inx) OrElse _
        ByteToI16(HeadData, magic_inx) <> magic_number Then
        Threading.Thread.Sleep(5000) 'delay response on error
        Throw New Exception("Cannot decode file")
      End If

      ' This is recomputed over the decoded bytes in the same order as in ProtectGPL, so a changed
      ' byte anywhere from 142 onward shows up here.
      CRC = crc_16_sub_array(HeadData, crc_data_inx, head_len - 1, 0)
      CRC = crc_16_sub_array(Data, 0, Data.Length - 1, CRC)
      If CRC <> ByteToI16(HeadData, pass1_crc_inx) Then
        Throw New Exception("File corrupted")
      End If

      CRC = ByteToI32(HeadData, version_inx)
      If version <> CRC Then
        Throw New Exception("Unsupported version: " & Hex(CRC))
      End If

      ' This is the same trailing-zero trim as for the description; an all-zero field stops at 169
      ' and gives an empty password.
      For DataCount = password_inx + password_len - 1 To password_inx Step -1
        If HeadData(DataCount) <> 0 Then Exit For
      Next
      str = Text.Encoding.UTF8.GetString(HeadData, password_inx, DataCount - password_inx + 1)

      ' With bCheckPassword off, the stored password is returned through Password instead of being
      ' compared.
      If bCheckPassword Then
        If Not str = Password Then
          Threading.Thread.Sleep(3000)
          Throw New Exception("Password does not match")
        End If
      Else
        Password = str
      End If

      ' Data is written and Description is set only after every check passes, so a failed call
      ' leaves OutStream untouched.
      BW = New BinaryWriter(OutStream)
      BW.Write(Data)
      Description = desc
    Catch ex As Exception
      Throw ex
    End Try

  End Sub

  Public Sub UnprotectGPL(ByVal Infile As String, _
                          ByVal Outfile As String, _
                          ByVal Password As String, _
                          ByRef Description As String)

    Dim FI As FileInfo
    Dim sIS As FileStream = Nothing
    Dim DataLen As Integer
    Dim sOS As FileStream = Nothing

    Try
      FI = New FileInfo(Infile)
      DataLen = CInt(FI.Length - head_len)
      ' The length is checked before any file is opened, so a too-short input never creates
      ' Outfile.
      If DataLen <= 0 Then
        Throw New Exception("Input file too short")
      End If

      sIS = New FileStream(Infile, FileMode.Open, FileAccess.Read)
      sOS = New FileStream(Outfile, FileMode.CreateNew, FileAccess.Write)

      DoUnprotectGPL(sIS, sOS, True, Password, Description)

      sIS.Close()
      sIS = Nothing
      sOS.Close()
      sOS = Nothing

    Catch ex As Exception
      If sIS IsNot Nothing Then sIS.Close()
      If sOS IsNot Nothing Then
        ' A failure before DoUnprotectGPL writes leaves the new output empty; its length is read
        ' before Close, while the stream is still open.
        Dim len_os As Integer = CInt(sOS.Length)
        sOS.Close()
        If len_os = 0 Then File.Delete(Outfile) ' in case wrong password
      End If
      Throw ex
    End Try

  End Sub

  ''' <summary>
  ''' Processes one byte of a reflected CRC-16 with polynomial 0xA001, least significant bit first;
  ''' starting from 0, as the callers do, a run over a range gives the CRC-16/ARC value.
  ''' </summary>
  Private Function crc_16_1(ByVal c As Byte, _
                            ByVal accum As Integer) As Integer
    'this algorithm was copied from the web; lost url

    Dim val_tmp As Integer
    Dim rht_bit As Byte

    For val_tmp = 0 To 7
      rht_bit = CByte((c Xor accum) And 1)
      accum = accum >> 1
      If rht_bit <> 0 Then accum = accum Xor &HA001
      c = c >> 1
    Next
    crc_16_1 = accum And &HFFFF
  End Function

  Private Function crc_16_sub_array(ByVal Data() As Byte, _
                                    ByVal First As Integer, _
                                    ByVal Last As Integer, _
                                    ByVal Accum As Integer) As Integer
    'if First <= Last, bytes are not processed descending

    Dim d As Integer

    ' First and Last are both inclusive, and passing a previous result as Accum continues a chain,
    ' as the pass-1 CRC does from header into data.
    If First <= Last Then
      For d = First To Last
        Accum = crc_16_1(Data(d), Accum)
      Next
    Else
      For d = First To Last Step -1
        Accum = crc_16_1(Data(d), Accum)
      Next
    End If
    Return Accum
  End Function

  Private Function EncDec(ByVal accum As Integer, _
                          ByVal bDec As Boolean, _
                          ByVal Data() As Byte, _
                          ByVal DataIndex1 As Integer, _
                          ByVal Length As Integer, _
                          ByVal Key() As Byte) As Integer
    'Length = number of bytes in Data to be encoded/decoded

    Dim b As Byte
    Dim Direct As Integer
    Dim KeyIndex As Integer
    Dim Inx As Integer
    Dim KeyLen As Integer
    Dim Keybyte As Integer

    ' A negative Length walks backwards: DataIndex1 10 with Length -3 processes bytes 10, 9 and 8.
    Dim DataIndex2 As Integer = DataIndex1 + Length - 1
    Direct = 1
    KeyLen = Key.Length
    If Length < 0 Then
      DataIndex2 = DataIndex1 + Length + 1
      Direct = -1
    End If

    For Inx = DataIndex1 To DataIndex2 Step Direct

      b = Data(Inx)
      Keybyte = 0
      If KeyLen > 0 Then
        ' KeyIndex starts at 0 on every call, so the header and the data each restart the key, and
        ' decoding must split the regions the same way.
        Keybyte = Key(KeyIndex)
        KeyIndex = KeyIndex + 1
        If KeyIndex >= KeyLen Then KeyIndex = 0
        b = CByte(b Xor Keybyte)
      End If
      Data(Inx) = ToByte(b Xor accum)

      ' On decoding, b is turned back into the plaintext xor key byte, the same value the encoder
      ' fed to the CRC, which keeps both directions' accumulators equal.
      If bDec Then
        b = CByte(b Xor Keybyte)
        b = ToByte(b Xor accum)
      End If

      accum = crc_16_1(b, accum)
    Next

    Return accum And &HFFFF
  End Function

  Private Function ToByte(ByVal Num As Integer) As Byte
    ToByte = CByte(Num And &HFF)
  End Function

  Private Sub I16ToByte(ByVal Num As Integer, _
                        ByRef Data() As Byte, _
                        ByVal Index As Integer)
    ' Stores big-endian, so 0xF00D is written as F0 then 0D.
    Data(Index) = CByte((Num >> 8) And &HFF)
    Data(Index + 1) = CByte(Num And &HFF)
  End Sub

  Private Sub I32ToByte(ByVal Num As Integer, _
                        ByRef Data() As Byte, _
                        ByVal Index As Integer)
    Data(Index) = CByte((Num >> 24) And &HFF)
    Data(Index + 1) = CByte((Num >> 16) And &HFF)
    Data(Index + 2) = CByte((Num >> 8) And &HFF)
    Data(Index + 3) = CByte(Num And &HFF)
  End Sub

  Private Function ByteToI16(ByRef Data() As Byte, _
                             ByVal Index As Integer) As Integer
    ' Reads the big-endian pair back as 0-65535, so bytes F0 0D give 0xF00D.
    ByteToI16 = (CInt(Data(Index)) * &H100) + CInt(Data(Index + 1))
  End Function

  Private Function ByteToI32(ByRef Data() As Byte, _
                             ByVal Index As Integer) As Integer
    ' Reads big-endian, so bytes 00 08 02 08 give version 0x80208.
    ByteToI32 = (CInt(Data(Index)) * &H1000000) + _
                (CInt(Data(Index + 1)) * &H10000) + _
                (CInt(Data(Index + 2)) * &H100) + _
                CInt(Data(Index + 3))

  End Function

  ''' <summary>
  ''' Grows old and copies more onto its end; a Nothing more leaves old unchanged, and a Nothing old
  ''' counts as empty.
  ''' </summary>
  Private Sub ba_append(ByRef old As Byte(), ByVal more As Byte())
    Dim old_len, more_len As Integer
    Dim i As Integer

    If more Is Nothing Then Return
    If old IsNot Nothing Then old_len = old.Length
    more_len = more.Length

    ReDim Preserve old(0 To old_len + more_len - 1)
    For i = 0 To more_len - 1
      old(old_len + i) = more(i)
    Next

  End Sub

End Module
