' Sends commands to a GPL project through numbered data IDs and manages that project. PVCmdSend
' writes the argument strings, then the command string, and polls until the command ID reads back
' empty and the reply ID stops reading 1.0. It then collects the reply code and text. cmdBusy
' keeps a second caller out while the polling loops pump messages, WaitFor supplies the pauses,
' PvCopyCmdServer uploads the project files over FTP, and PvUnloadServer stops and unloads the
' project named Pv_cmd_server.
Imports System.Math
Imports FenmeTix.ModuleFTP

Module ModulePvCmdServer
  Public Class PvCommand
    Public CmdOut As String
    Public argOut1 As String
    Public argOut2 As String
    Public argOut3 As String
    Public argOut4 As String
  End Class

  Public Class PvResponse
    Public CmdReply As Integer
    Public ReplyData1 As String
    Public ReplyData2 As String
    Public replyStt As Integer
  End Class

  Dim cmdId As Integer = 1810
  Dim arg1Id As Integer = 1811
  Dim arg2Id As Integer = 1812
  Dim arg3Id As Integer = 1813
  Dim arg4Id As Integer = 1814
  Dim replyId As Integer = 1869
  Dim replyStr1 As Integer = 1815
  Dim replyStr2 As Integer = 1816

  ''' <summary>
  ''' Stays set for the whole exchange, because DoEvents lets UI events run during polling; a
  ''' reentrant call sees it set and gets an empty response instead of interleaving its writes.
  ''' </summary>
  Dim cmdBusy As Boolean = False

  Public Sub PvCmdClear()
  End Sub
  Public Function PVCmdSend(ByVal Cmd As PvCommand) As PvResponse
    Dim retResponse As New PvResponse
    Dim tmpState As Integer
    ' When the link is inactive or a command is already in flight, the returned response keeps its
    ' defaults: CmdReply 0, replyStt 0 and no reply text.
    If GPLCOMM.IsActive = False Then
      Return retResponse
    Else
      If cmdBusy Then
        Return retResponse
      End If
      cmdBusy = True
    End If
    Try
      WriteDataIDStr(arg1Id, 0, 0, 0, Cmd.argOut1)
      WriteDataIDStr(arg2Id, 0, 0, 0, Cmd.argOut2)
      ' The command is written after its arguments, so the arguments are already in place before
      ' the command ID changes.
      WriteDataIDStr(cmdId, 0, 0, 0, Cmd.CmdOut)
      While (ReadDataId(cmdId, 0, 0, 0, tmpState).Length > 0)
        WaitFor(0.2)
        Application.DoEvents()
      End While
      While ReadDataIdSng(replyId, 0, 0, 0, tmpState) = 1.0
        WaitFor(0.2)
        Application.DoEvents()
      End While
      retResponse.CmdReply = CInt(ReadDataIdSng(replyId, 0, 0, 0, tmpState))
      retResponse.ReplyData1 = ReadDataId(replyStr1, 0, 0, 0, tmpState)
      retResponse.replyStt = tmpState

      cmdBusy = False

    Catch ex As Exception
      retResponse.replyStt = -1
    End Try
    cmdBusy = False
    Return retResponse
  End Function
  Public Sub WaitFor(ByVal timeSec As Double)
    Dim tmpTime As Double
    tmpTime = DateAndTime.Timer
    ' Timer counts seconds since midnight, so the +86400 and Mod keep elapsed time right across
    ' midnight: a start of 86399.9 and a reading of 0.05 give 0.15 elapsed.
    While (DateAndTime.Timer - tmpTime + 86400) Mod 86400 < timeSec
      Application.DoEvents()
    End While
  End Sub
  Public Sub PvUnloadServer()
    If GPLCOMM.IsActive = True Then
      Try
        GPLCOMM.ThreadStop("Pv_cmd_server")
        GPLCOMM.UnloadProject("Pv_cmd_server")
      Catch ex As Exception
        MessageBox.Show(ex.Message, "Server Unload Error", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

    End If
  End Sub
  Public Function PvCopyCmdServer(ByVal owner As IWin32Window) As Integer
    Dim folder As String
    Dim srcFolder As String

    srcFolder = VsAppPath & "GPL\Pv_cmd_server"
    folder = "GPL/Pv_cmd_server"
    dlgStt.Owner = owner
    dlgStt.Show()
    Try

      FtpAddFolder(folder)
      FtpPutDirect(srcFolder & "\", folder & "\", "Functions.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Iofunctions.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Moduleglobal.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Webcmd.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Gplcmd.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Main.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Lib_camcal.gpl")
      FtpPutDirect(srcFolder & "\", folder & "\", "Project.gpr")

    Catch ex As Exception
      dlgStt.Hide()
      Return -1
    End Try
    dlgStt.Hide()
    Return 0
  End Function
End Module
