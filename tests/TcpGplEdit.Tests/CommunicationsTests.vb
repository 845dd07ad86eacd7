Imports TcpGplEdit
Imports Xunit

Public Class CommunicationsTests
    ' Starts the controller stand-in on its own ports, as the README starts it.
    Private Shared Function StartController(ByVal port As Integer) As Process
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GplController.exe")
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " " & (port + 1)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine()
        Return p
    End Function

    <Fact>
    Public Sub ReadsAndWritesDataIdsAndReportsAFailingCommand()
        Dim ctl As Process = StartController(15412)
        Dim comm As New Communications
        Try
            Assert.True(comm.Connect("127.0.0.1", 15412))
            Dim d As New Communications.DataIDObj With {.objDataID = 601}
            d.objDataValue = "35"
            comm.DataIdPut(d)
            Assert.Equal(0, d.objStatusCode)
            d = New Communications.DataIDObj With {.objDataID = 601}
            comm.DataIdGet(d)
            Assert.True(d.objIsValid)
            Assert.Equal("35", d.objDataValue)
            Assert.Equal("System speed", d.objDataIDdescription)

            Dim run As Communications.CmdStatus = comm.RunProject("Pv_cmd_server", False)
            Assert.True(run.objStatusCode < 0)
            Assert.True(comm.CompileProject("Pv_cmd_server").objStatusCode >= 0)
            Assert.Equal(0, comm.RunProject("Pv_cmd_server", False).objStatusCode)

            d = New Communications.DataIDObj With {.objDataID = 9}
            comm.DataIdGet(d)
            Assert.True(d.objStatusCode < 0)
            Assert.True(comm.IsActive)
        Finally
            comm.DisConnect()
            ctl.Kill()
        End Try
    End Sub

    ' The controller closing its connections: a command waiting for its reply ends as a
    ' communication error, and the event client connects again.
    <Fact>
    Public Sub ClosedConnectionEndsTheWaitForAReplyAndTheEventsConnectAgain()
        Dim commands As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 15414)
        commands.Start()
        Dim comm As New Communications
        Try
            Assert.True(comm.Connect("127.0.0.1", 15414))
            Dim d As New Communications.DataIDObj With {.objDataID = 601}
            Dim asked As Task = Task.Run(Sub() comm.DataIdGet(d))
            Using controller As Net.Sockets.TcpClient = commands.AcceptTcpClient()
                Call New IO.StreamReader(controller.GetStream()).ReadLine()
                controller.Client.Shutdown(Net.Sockets.SocketShutdown.Send)
                Assert.True(asked.Wait(10000))
            End Using
            Assert.Equal(-999, d.objStatusCode)
        Finally
            comm.DisConnect()
            commands.Stop()
        End Try

        Dim events As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 1403)
        events.Start()
        Dim client As New EventClientClass("127.0.0.1", Nothing)
        client.StartClientThread()
        Try
            events.AcceptTcpClient().Close()
            Dim again As Task(Of Net.Sockets.TcpClient) = events.AcceptTcpClientAsync()
            Assert.True(again.Wait(5000))
            again.Result.Close()
        Finally
            client.StopClientThread()
            events.Stop()
        End Try
    End Sub
End Class
