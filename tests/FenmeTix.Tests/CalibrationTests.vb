Imports System.Drawing

' Calibration in the running program: the camera calibration wizard.
<Collection("Running program")>
Public Class CalibrationTests
    Private ReadOnly run As RunningProgram

    Public Sub New(ByVal program As RunningProgram)
        run = program
    End Sub

    <Fact>
    Public Sub CameraOnlyCalibrationFromATargetGivesItsScale()
        run.Click("FileBlankProjectMenuItem")
        ' Dark squares 20 pixels wide, 40 pixels apart: with squares 5 mm wide, 10 mm apart, 0.25 mm a pixel.
        Dim file As String = run.PicturePath("target.png")
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.White)
            For x As Integer = 150 To 470 Step 40
                For y As Integer = 110 To 350 Step 40
                    g.FillRectangle(Brushes.Black, x, y, 20, 20)
                Next
            Next
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.LoadPicture(file)
        run.CreateTool("Connectivity", "squares")
        Dim tools As New LocatingToolTests(run)
        tools.SetProperty("squares", "maxResults", 100)
        Dim dark As String = "dark_object"
        run.Main.Invoke(Sub() LocatingToolTests.Tool("squares").PropertyQuery(PVCOMM.VisionServer.PropertyAcess.SetValue, "objectcolor", dark))
        ' Tool > Calibrate Vision > Camera Only: the wizard's window over the target, its size and
        ' spacing on the target page, then Compute on the camera page (the threshold page between
        ' would take a new picture), which saves the calibration.
        run.Click("CameraOnlyMenuItem")
        ' The wizard's window is drawn on the picture: with the wizard moved off it, a point of its
        ' top edge is red on the screen.
        run.Main.Invoke(Sub() run.Get(Of Form)("calWizard").Location = New Point(0, Screen.PrimaryScreen.Bounds.Bottom - 50))
        Thread.Sleep(1000)
        Dim panel As Control = RunningProgram.Member(Of Control)(RunningProgram.GlobalValue(Of Object)("vsWindow1"), "vsPanel")
        Dim edge As Integer() = CType(run.Main.Invoke(
            Function()
                Dim cal As FenmeTix.ObmeRelInterface.IVisionTool = RunningProgram.GlobalValue(Of FenmeTix.ObmeRelInterface.IVisionTool)("vsCurrentTool")
                Dim outline As Rectangle = CType(GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("RectangleVis2PC").Invoke(Nothing, {CDbl(cal.xPos), CDbl(cal.yPos), CDbl(cal.width), CDbl(cal.height)}), Rectangle)
                Using shot As New Bitmap(1, 5), g As Graphics = Graphics.FromImage(shot)
                    g.CopyFromScreen(panel.PointToScreen(New Point(outline.X + outline.Width \ 4, outline.Y - 2)), Point.Empty, shot.Size)
                    Return Enumerable.Range(0, 5).Select(Function(y) shot.GetPixel(0, y).ToArgb()).ToArray()
                End Using
            End Function), Integer())
        Assert.Contains(Color.Red.ToArgb(), edge)
        Dim saved As String = Path.Combine(run.Dir, "cam1cal.dat")
        run.Answers.Enqueue(saved)
        run.Main.Invoke(
            Sub()
                Dim window As FenmeTix.ObmeRelInterface.IVisionTool = RunningProgram.GlobalValue(Of FenmeTix.ObmeRelInterface.IVisionTool)("vsCurrentTool")
                window.xPos = 320 : window.yPos = 240 : window.width = 400 : window.height = 320
                Dim wizard As Form = run.Get(Of FenmeTix.dlgCamCalUpward)("calWizard")
                ' Next to the calibration type, Next to the target page.
                Dim nextButton As Button = RunningProgram.Controls(wizard).OfType(Of Button).First(Function(b) b.Text.StartsWith("Next"))
                nextButton.PerformClick()
                nextButton.PerformClick()
                Dim target As Control = RunningProgram.Member(Of Control)(wizard, "WzCalTarget1")
                RunningProgram.Member(Of TextBox)(target, "txtSquareSize").Text = "5"
                RunningProgram.Member(Of TextBox)(target, "txtSquareSpacing").Text = "10"
                RunningProgram.Member(Of TextBox)(target, "txtArea").Text = "100"
                CallByName(RunningProgram.Member(Of Object)(wizard, "Wizard1"), "SelectedPage", CallType.Let, RunningProgram.Member(Of Object)(wizard, "pgCalCamera"))
                RunningProgram.Member(Of Button)(wizard, "btnCalMMtoPixel").PerformClick()
            End Sub)
        Dim pixel As Double() = {1, 1}, mm As Double() = {0, 0}
        Dim camera As ObmeRel.CamImage = RunningProgram.GlobalValue(Of ObmeRel.CamImage)("vsCamI")
        run.Main.Invoke(Sub() camera.MMPerPixel(pixel, mm))
        Assert.Equal({0.25, 0.25}, mm.Select(Function(v) Math.Round(v, 6)))
        ' The tools then work in mm, from the first square's centre: the blob tool, set over the
        ' target, finds its squares 10 mm apart.
        run.Main.Invoke(Sub() run.Get(Of FenmeTix.dlgCamCalUpward)("calWizard").Close())
        run.Main.Invoke(Sub()
                            Dim blob As FenmeTix.ObmeRelInterface.IVisionTool = LocatingToolTests.Tool("squares")
                            blob.xPos = 40 : blob.yPos = 30 : blob.width = 120 : blob.height = 100
                        End Sub)
        Dim squares As FenmeTix.Vs.VisionResult() = tools.RunTool("squares").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).OrderBy(Function(r) r.Xpos).ToArray()
        Assert.Equal(63, squares.Length)
        Assert.Equal(80.0, squares.Last().Xpos - squares.First().Xpos, 3)

        ' Reset, the camera counts pixels; the saved file, chosen in the calibration configuration,
        ' calibrates it again.
        Dim reset As MethodInfo = GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("VsResetCalibration")
        run.Main.Invoke(Sub() reset.Invoke(Nothing, {1}))
        run.Main.Invoke(Sub() camera.MMPerPixel(pixel, mm))
        Assert.Equal(1.0, mm(0), 6)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) f.BeginInvoke(New Action(AddressOf RunningProgram.Member(Of Button)(f, "btnSelect1").PerformClick))))
        run.Answers.Enqueue(saved)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) RunningProgram.Member(Of Button)(f, "btnDone").PerformClick()))
        run.Click("FileCalibrationConfigMenuItem")
        run.Main.Invoke(Sub() camera.MMPerPixel(pixel, mm))
        Assert.Equal(0.25, mm(0), 6)
        ' Exported with copies of its calibration files, the project still calibrates from the file
        ' chosen.
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgExport)(
            Sub(f)
                f.chkCalibration.Checked = True
                f.chkCalibrationLinks.Checked = True
                f.AcceptButton.PerformClick()
            End Sub))
        run.Answers.Enqueue(Path.Combine(run.Dir, "exported.pvp"))
        run.Click("FileExportVisionProjectMenuItem")
        Assert.Equal(saved, RunningProgram.GlobalValue(Of String())("vsCurrentCalFile")(1))
        run.Main.Invoke(Sub() reset.Invoke(Nothing, {1}))
        run.Click("ViewLoadEditMenuItem")
    End Sub

    ' The pictures of camera 3: a black one, then the disc on the robot's tooling at each picture a
    ' robot calibration takes from picture point 0,0 with a 400 x 320 window (80 mm each way, the
    ' second at each point after half a turn). The disc stands 10 mm from the tool's axis, and a
    ' robot mm is 1.5 pixels: pixel (320,240) at robot (0,0), robot Y upwards in the picture.
    Public Shared Sub DrawDiscPictures(ByVal folder As String)
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Black)
            b.Save(Path.Combine(folder, "0.png"), Imaging.ImageFormat.Png)
            For i As Integer = 0 To 7
                Dim x As Double = {-80, 80, -80, 80}(i \ 2) + If(i Mod 2 = 0, 10, -10), y As Double = {-80, -80, 80, 80}(i \ 2)
                g.Clear(Color.White)
                g.FillEllipse(Brushes.Black, CSng(320 + 1.5 * x - 11.5), CSng(240 - 1.5 * y - 11.5), 24, 24)
                b.Save(Path.Combine(folder, (i + 1) & ".png"), Imaging.ImageFormat.Png)
            Next
        End Using
    End Sub

    Private controller, ftp As Diagnostics.Process
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "controller" & Guid.NewGuid().ToString("N"))

    ' Starts the controller stand-in and Debian's FTP server for its files as the README does, opens
    ' the calibration wizard of the menu item at its robot setup page and connects it to 127.0.0.1.
    Private Function Connected(ByVal menuItem As String) As FenmeTix.dlgCamCalUpward
        controller = Diagnostics.Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GplController.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        controller.StandardOutput.ReadLine()
        Directory.CreateDirectory(Path.Combine(root, "GPL"))
        ' The program logs in as "Anonymous", a name the server's own anonymous user doesn't take.
        Dim serve As String = "from pyftpdlib import authorizers, handlers, servers; a = authorizers.DummyAuthorizer(); " &
            $"a.add_user('Anonymous', '', '{root}', perm='elradfmw'); handlers.FTPHandler.authorizer = a; " &
            "servers.FTPServer(('127.0.0.1', 21), handlers.FTPHandler).serve_forever()"
        ftp = Diagnostics.Process.Start("/usr/bin/python3", $"-c ""{serve}""")
        For i As Integer = 1 To 50
            Try
                Call New Net.Sockets.TcpClient("127.0.0.1", 21).Dispose()
                Exit For
            Catch ex As Net.Sockets.SocketException
                Thread.Sleep(200)
            End Try
        Next
        run.Click(menuItem)
        Dim wizard As FenmeTix.dlgCamCalUpward = run.Get(Of FenmeTix.dlgCamCalUpward)("calWizard")
        run.Main.Invoke(Sub()
                            CallByName(RunningProgram.Member(Of Object)(wizard, "Wizard1"), "SelectedPage", CallType.Let, RunningProgram.Member(Of Object)(wizard, "pgConnect"))
                            Dim setup As Control = RunningProgram.Member(Of Control)(wizard, "WzRobotCalSetup1")
                            RunningProgram.Member(Of TextBox)(setup, "txtIP").Text = "127.0.0.1"
                            RunningProgram.Member(Of Button)(setup, "btnConnect").PerformClick()
                        End Sub)
        Return wizard
    End Function

    ' Closes the wizard, which unloads the command server and disconnects, and ends both servers.
    Private Sub Disconnect(ByVal wizard As Form)
        run.Main.Invoke(Sub() wizard.Close())
        controller.Kill()
        ftp.Kill()
        controller.WaitForExit()
        ftp.WaitForExit()
    End Sub

    ' Clicks a button of the wizard's robot setup page and answers Yes to its question.
    Private Sub ClickYes(ByVal wizard As Form, ByVal button As String)
        run.Answers.Enqueue(New Action(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes))
        run.Main.Invoke(Sub() RunningProgram.Member(Of Button)(RunningProgram.Member(Of Control)(wizard, "WzRobotCalSetup1"), button).PerformClick())
    End Sub

    ' Jogs the robot in X as the jog window does while its + button is held for one heartbeat (its
    ' buttons' events are raised as the mouse raises them).
    Private Sub JogX()
        Dim jog As Control = run.Get(Of Control)("vsJog")
        Dim axes As ListBox = RunningProgram.Member(Of ListBox)(jog, "lbSelectAxis")
        Dim press As Action(Of String, String, EventArgs) = Sub(button, handler, e) GetType(Control).GetMethod(handler, RunningProgram.Flags).Invoke(RunningProgram.Member(Of Button)(jog, button), {e})
        run.Main.Invoke(Sub() press("btnWorld", "OnClick", EventArgs.Empty))
        For i As Integer = 1 To 50
            If CBool(run.Main.Invoke(Function() axes.Items.Contains("X motion"))) Then Exit For
            Thread.Sleep(100)
        Next
        run.Main.Invoke(Sub()
                            axes.SelectedIndex = 0
                            press("btnJogPlus", "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                            press("btnJogPlus", "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                        End Sub)
    End Sub

    <Fact>
    Public Sub RobotSetupConnectsThenRecordsAndMovesToThePicturePoint()
        Dim wizard As FenmeTix.dlgCamCalUpward = Connected("RobotAreaMountedMenuItem")
        Try
            ' Connect put the command server's project in the controller's GPL folder and started it.
            Dim files As String() = Directory.GetFiles(Path.Combine(run.Dir, "GPL", "Pv_cmd_server"))
            Assert.Equal(8, files.Length)
            Assert.All(files, Sub(f) Assert.Equal(File.ReadAllText(f), File.ReadAllText(Path.Combine(root, "GPL", "Pv_cmd_server", Path.GetFileName(f)))))
            Dim point As TextBox = RunningProgram.Member(Of TextBox)(RunningProgram.Member(Of Control)(wizard, "WzRobotCalSetup1"), "txtPicturePoint")
            Dim robotX As Func(Of Double) = Function() CType(run.Main.Invoke(Function() wizard.GetRobotLoc(1)), FenmeTix.GplLoc).X
            Assert.Equal("0,0,0,0,0,0", point.Text)
            JogX()
            Dim recorded As Double = robotX()
            Assert.True(recorded > 0)
            ClickYes(wizard, "btnRecord")
            Assert.Equal(recorded & ",0,0,0,0,0", point.Text)
            JogX()
            Assert.True(robotX() > recorded)
            ClickYes(wizard, "btnMove")
            Assert.Equal(recorded, robotX())
        Finally
            Disconnect(wizard)
        End Try
    End Sub

    <Fact>
    Public Sub RobotCalibrationOfTheDiscGivesTheVisionToRobotTransform()
        run.Click("SelectCamera3MenuItem")
        Dim wizard As FenmeTix.dlgCamCalUpward = Connected("RobotAreaMountedMenuItem")
        Dim reset As MethodInfo = GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("VsResetCalibration")
        Try
            Dim camera As ObmeRel.CamImage = RunningProgram.GlobalValue(Of ObmeRel.CamImage)("vsCamI")
            run.Main.Invoke(Sub()
                                Dim window As FenmeTix.ObmeRelInterface.IVisionTool = RunningProgram.GlobalValue(Of FenmeTix.ObmeRelInterface.IVisionTool)("vsCurrentTool")
                                window.xPos = 320 : window.yPos = 240 : window.width = 400 : window.height = 320
                                CallByName(RunningProgram.Member(Of Object)(wizard, "Wizard1"), "SelectedPage", CallType.Let, RunningProgram.Member(Of Object)(wizard, "pgVacuum3"))
                            End Sub)
            ' The camera reads its pictures in turn: the calibration's come after the black one.
            Do
                run.Click("FileAquireMenuItem")
            Loop Until CInt(run.Main.Invoke(Function() camera.ReadPoint(2, 2))) = 0
            run.Main.Invoke(Sub() RunningProgram.Member(Of Button)(wizard, "btnAutoCal").PerformClick())
            Assert.Contains("All four points are set", RunningProgram.Member(Of TextBox)(wizard, "txtAutoCalStatus").Text)
            ' Compute saves it; reset, the calibration configuration loads it again for camera 3.
            Dim saved As String = Path.Combine(run.Dir, "robotcal.dat")
            run.Answers.Enqueue(saved)
            run.Main.Invoke(Sub()
                                CallByName(RunningProgram.Member(Of Object)(wizard, "Wizard1"), "SelectedPage", CallType.Let, RunningProgram.Member(Of Object)(wizard, "pgComputeRob"))
                                RunningProgram.Member(Of Button)(wizard, "btnComputeRobCal").PerformClick()
                            End Sub)
            Assert.True(File.Exists(Path.ChangeExtension(saved, "tmx")))
            run.Main.Invoke(Sub() reset.Invoke(Nothing, {3}))
            run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) f.BeginInvoke(New Action(AddressOf RunningProgram.Member(Of Button)(f, "btnSelect3").PerformClick))))
            run.Answers.Enqueue(saved)
            run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) RunningProgram.Member(Of Button)(f, "btnDone").PerformClick()))
            run.Click("FileCalibrationConfigMenuItem")
            Assert.Equal(1, CInt(RunningProgram.GlobalValue(Of Array)("VsCalType").GetValue(3)))
            Dim calibration As ObmeRel.RobotVisionCalib = RunningProgram.GlobalValue(Of ObmeRel.RobotVisionCalib())("vsRobotCalibI")(3)
            Dim robot(2) As Double
            calibration.TransPt(calibration.VisionToRobotTrans, {400.0, 200.0, 0.0}, robot)
            Assert.Equal((400 - 320) / 1.5, robot(0), 0.1)
            Assert.Equal((240 - 200) / 1.5, robot(1), 0.1)
        Finally
            Disconnect(wizard)
            run.Main.Invoke(Sub() reset.Invoke(Nothing, {3}))
            run.Click("SelectCamera1MenuItem")
        End Try
    End Sub
End Class
