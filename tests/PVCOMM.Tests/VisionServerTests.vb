Imports System.IO
Imports System.Net.Sockets
Imports PVCOMM
Imports Xunit

Public Class VisionServerTests
    ' Attached as the main program attaches them: a WithEvents field and Handles clauses.
    Private WithEvents pvComms As VisionServer

    Private Sub pvComms_ProcessRun(ByVal ProcessName As String, ByRef Results As VisionServer.PvResults) Handles pvComms.ProcessRun
        If ProcessName <> "locate" Then
            Results.Status = VisionServer.ErrorCodes.UnknownProcessName
        Else
            Results.Index = 2
        End If
    End Sub

    Private Sub pvComms_ProcessGetResults(ByVal ProcessName As String, ByVal ResultIndex As Integer, ByVal RobotLoc As VisionServer.PvLocation, ByRef Results As VisionServer.PvResults) Handles pvComms.ProcessGetResults
        Results.Xpos = ResultIndex + 0.5F
        Results.Ypos = RobotLoc.Ypos
        Results.Roll = RobotLoc.Roll
        Results.InsStatus = True
        Results.Info = New Single() {4, 7}
        Results.KeyNumber = ResultIndex
    End Sub

    Private unloaded As String

    Private Sub pvComms_ProcessUnload(ByVal ProcessName As String, ByRef Results As VisionServer.PvResults) Handles pvComms.ProcessUnload
        unloaded = ProcessName
    End Sub

    Friend Shared Function Ask(ByVal port As Integer, ByVal ParamArray lines() As String) As String()
        Using c As New TcpClient("127.0.0.1", port)
            Dim rd As New StreamReader(c.GetStream)
            Dim answers(lines.Length - 1) As String
            For i As Integer = 0 To lines.Length - 1
                Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(lines(i) & vbCrLf)
                c.GetStream.Write(b, 0, b.Length)
                answers(i) = rd.ReadLine
            Next
            Return answers
        End Using
    End Function

    <Fact>
    Public Sub AnswersRunGetresultsUnloadAndUnknownCommand()
        pvComms = New VisionServer(7)
        pvComms.pvComm.StartServer()
        Try
            Dim r As String() = Ask(1417, "run locate", "RUN nothere", "getresults locate 1 5 6 0 0 0 90", "jump", "unload locate")
            Assert.StartsWith("<DATA>2</DATA><STATUS>0,", r(0))
            Assert.Equal("<DATA>0</DATA><STATUS>-4012,UnknownProcessName</STATUS>", r(1))
            Assert.Equal("<DATA>1.5 6 0 0 0 90 0 -1 0 (4 7)</DATA><KEY>1</KEY><STATUS>0," & VisionServer.ErrorCodes.Success.ToString & "</STATUS>", r(2))
            Assert.Equal("<DATA></DATA><STATUS>-4090,UnknownCommand</STATUS>", r(3))
            Assert.Equal("<DATA></DATA><STATUS>0," & VisionServer.ErrorCodes.Success.ToString & "</STATUS>", r(4))
            Assert.Equal("locate", unloaded)
        Finally
            pvComms.Dispose(True)
        End Try
    End Sub

    <Fact>
    Public Sub MalformedCommandsAnswerMessageExceptionAndTheServerGoesOn()
        pvComms = New VisionServer(6)
        pvComms.pvComm.StartServer()
        Try
            Dim r As String() = Ask(1416, "getresults locate 1 5", "run", "getresults locate x", "run locate")
            Assert.EndsWith("<STATUS>-4011,MessageException</STATUS>", r(0))
            Assert.EndsWith("<STATUS>-4011,MessageException</STATUS>", r(1))
            Assert.EndsWith("<STATUS>-4011,MessageException</STATUS>", r(2))
            Assert.StartsWith("<DATA>2</DATA>", r(3))
        Finally
            pvComms.Dispose(True)
        End Try
    End Sub
End Class
