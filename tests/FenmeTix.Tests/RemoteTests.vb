Imports System.Net.Sockets

' The vision server (1410) and the remote server (1450) as the main form starts them, answered by
' the running program.
<Collection("Running program")>
Public Class RemoteTests
    Private ReadOnly run As RunningProgram

    Public Sub New(ByVal program As RunningProgram)
        run = program
    End Sub

    ' Sends each line to the server on the port and reads its one-line answer.
    Private Shared Function Ask(ByVal port As Integer, ByVal ParamArray lines() As String) As String()
        Using c As New TcpClient("127.0.0.1", port), reader As New StreamReader(c.GetStream)
            Return lines.Select(Function(l)
                                    Dim b As Byte() = Text.Encoding.ASCII.GetBytes(l & vbCrLf)
                                    c.GetStream.Write(b, 0, b.Length)
                                    Return reader.ReadLine()
                                End Function).ToArray()
        End Using
    End Function

    Private Sub OpenSample()
        run.Click("FileBlankProjectMenuItem")
        run.Answers.Enqueue(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExampleProjects", "sample.pvp"))
        run.Click("FileLoadVisionToolsMenuItem")
    End Sub

    ' The blob results the last run of the sample's process left.
    Private Shared Function Found() As FenmeTix.Vs.VisionResult()
        Return LocatingToolTests.Tool("parts").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).ToArray()
    End Function

    <Fact>
    Public Sub VisionServerRunsAProcessAndAnswersItsResultsAndAProperty()
        OpenSample()
        Dim r As String() = Ask(1410, "run inspect", "getresults inspect 1", "run nothere", "setproperty parts.xpos 300", "getproperty parts.xpos")
        Dim parts As FenmeTix.Vs.VisionResult() = Found()
        Assert.Equal($"<DATA>{parts.Length}</DATA><STATUS>0,NO_ERRORS</STATUS>", r(0))
        Assert.StartsWith($"<DATA>{CSng(parts(0).Xpos)} {CSng(parts(0).Ypos)} 0 ", r(1))
        Assert.Equal("<DATA>0</DATA><STATUS>-4012,UnknownProcessName</STATUS>", r(2))
        Assert.Equal("<DATA>300</DATA><STATUS>0,NO_ERRORS</STATUS>", r(4))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub RemoteServerRunsAProcessAndAnswersAllItsResultsAndAProperty()
        OpenSample()
        Dim height As Integer = CInt(run.Main.Invoke(Function() run.Main.Height))
        Dim r As String() = Ask(1450, "run inspect", "getallresults inspect", "property set parts.xpos 310", "property get parts.xpos", "jump")
        Dim parts As FenmeTix.Vs.VisionResult() = Found()
        Assert.Equal($"0 {parts.Length}", r(0))
        ' Each result: its index, then its position, separated by "|".
        Assert.Equal(parts.Length, r(1).Split("|"c).Length)
        Assert.StartsWith($"0 1 0 {CSng(parts(0).Xpos)} {CSng(parts(0).Ypos)} ", r(1))
        Assert.Equal("0 310", r(3))
        Assert.StartsWith("-4090", r(4))
        ' Each closed connection ends a full-screen display; the window keeps its size.
        Ask(1450, "help")
        Thread.Sleep(1000)
        Assert.Equal(height, CInt(run.Main.Invoke(Function() run.Main.Height)))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' The text of the log window the menu item opens.
    Private Function LogShown(ByVal menuItem As String) As String
        Dim shown As String = Nothing
        run.Answers.Enqueue(New Action(Of Form)(
            Sub(f)
                shown = RunningProgram.Member(Of TextBox)(f, "txtLog").Text
                f.Close()
            End Sub))
        run.Click(menuItem)
        Return shown
    End Function

    <Fact>
    Public Sub LogWindowsShowTheServersTracedMessages()
        ' File > Preferences: trace the servers' messages.
        Dim trace As Action(Of Boolean) = Sub(traced)
                                              run.Answers.Enqueue(New Action(Of FenmeTix.dlgPreferences)(
                                                  Sub(f)
                                                      RunningProgram.Member(Of CheckBox)(f, "chkTraceLog").Checked = traced
                                                      RunningProgram.Member(Of Button)(f, "btnApply").PerformClick()
                                                  End Sub))
                                              run.Click("FilePreferencesMenuItem")
                                          End Sub
        trace(True)
        Ask(1410, "run nothere")
        Ask(1450, "run elsewhere")
        Assert.Contains("run nothere", LogShown("DebugShowLogMenuItem"))
        Assert.Contains("run elsewhere", LogShown("DebugShowRemoteComandMenuItem"))
        trace(False)
    End Sub

    <Fact>
    Public Sub RemoteArmCalibrationFromFourPointPairsGivesRobotCoordinates()
        OpenSample()
        ' Four image points and the robot's positions there: 0.2 mm a pixel, pixel (100,100) at (10,20),
        ' the image turned a quarter turn.
        Dim r As String() = Ask(1450, "property set camcal.camera 1", "property set camcal.robcalvispos 100,100,500,100,500,400,100,400",
                                "property set camcal.robcalpos 10,20,0,10,100,0,-50,100,0,-50,20,0", "property get camcal.executearmcal", "run inspect", "getresults inspect 1")
        Assert.Equal("0 ", r(3))
        Dim part As FenmeTix.Vs.VisionResult = Found()(0)
        Dim robot As Single() = r(5).Split(" "c).Select(Function(v) CSng(Val(v))).ToArray()
        Assert.Equal(10 - (part.Ypos - 100) * 0.2, robot(1), 3)
        Assert.Equal(20 + (part.Xpos - 100) * 0.2, robot(2), 3)
        Assert.Equal(part.Theta + 90, robot(6), 3)
        Dim reset As MethodInfo = GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("VsResetCalibration")
        run.Main.Invoke(Sub() reset.Invoke(Nothing, {1}))
        run.Click("FileBlankProjectMenuItem")
    End Sub
End Class
