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
        Dim saved As String = Path.Combine(run.Dir, "cam1cal.dat")
        run.Answers.Enqueue(saved)
        run.Main.Invoke(
            Sub()
                Dim window As FenmeTix.ObmeRelInterface.IVisionTool = RunningProgram.GlobalValue(Of FenmeTix.ObmeRelInterface.IVisionTool)("vsCurrentTool")
                window.xPos = 320 : window.yPos = 240 : window.width = 400 : window.height = 320
                Dim wizard As Form = Application.OpenForms.OfType(Of FenmeTix.dlgCamCalUpward).Single()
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
        run.Main.Invoke(Sub() Application.OpenForms.OfType(Of FenmeTix.dlgCamCalUpward).Single().Close())
        run.Main.Invoke(Sub()
                            Dim blob As FenmeTix.ObmeRelInterface.IVisionTool = LocatingToolTests.Tool("squares")
                            blob.xPos = 40 : blob.yPos = 30 : blob.width = 120 : blob.height = 100
                        End Sub)
        Dim squares As FenmeTix.Vs.VisionResult() = tools.RunTool("squares").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).OrderBy(Function(r) r.Xpos).ToArray()
        Assert.Equal(63, squares.Length)
        Assert.Equal(80.0, squares.Last().Xpos - squares.First().Xpos, 3)

        ' Reset, the camera counts pixels; the saved file, chosen in the calibration configuration,
        ' calibrates it again.
        Dim reset As MethodInfo = GetType(FenmeTix.a).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("VsResetCalibration")
        run.Main.Invoke(Sub() reset.Invoke(Nothing, {1}))
        run.Main.Invoke(Sub() camera.MMPerPixel(pixel, mm))
        Assert.Equal(1.0, mm(0), 6)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) f.BeginInvoke(New Action(AddressOf RunningProgram.Member(Of Button)(f, "btnSelect1").PerformClick))))
        run.Answers.Enqueue(saved)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgCameraCal)(Sub(f) RunningProgram.Member(Of Button)(f, "btnDone").PerformClick()))
        run.Click("FileCalibrationConfigMenuItem")
        run.Main.Invoke(Sub() camera.MMPerPixel(pixel, mm))
        Assert.Equal(0.25, mm(0), 6)
        run.Main.Invoke(Sub() reset.Invoke(Nothing, {1}))
        run.Click("ViewLoadEditMenuItem")
    End Sub

    <Fact>
    Public Sub RobotSetupUploadsTheControllersCommandServerByFtp()
        ' The controller's command-server project (GPL\Pv_cmd_server beside the program, not in the
        ' repository) stands here as files of its names; Debian's FTP server stands for the controller's.
        Dim names As String() = {"Functions.gpl", "Iofunctions.gpl", "Moduleglobal.gpl", "Webcmd.gpl", "Gplcmd.gpl", "Main.gpl", "Lib_camcal.gpl", "Project.gpr"}
        Dim source As String = Path.Combine(run.Dir, "GPL", "Pv_cmd_server"), root As String = Path.Combine(run.Dir, "controller")
        Directory.CreateDirectory(source)
        Directory.CreateDirectory(Path.Combine(root, "GPL"))
        For Each name As String In names
            File.WriteAllText(Path.Combine(source, name), name)
        Next
        ' The program logs in as "Anonymous", a name the server's own anonymous user doesn't take.
        Dim serve As String = "from pyftpdlib import authorizers, handlers, servers; a = authorizers.DummyAuthorizer(); " &
            $"a.add_user('Anonymous', '', '{root}', perm='elradfmw'); handlers.FTPHandler.authorizer = a; " &
            "servers.FTPServer(('127.0.0.1', 21), handlers.FTPHandler).serve_forever()"
        Using server As Diagnostics.Process = Diagnostics.Process.Start("/usr/bin/python3", $"-c ""{serve}""")
            Try
                Dim ftp As Type = GetType(FenmeTix.a).Assembly.GetType("FenmeTix.ModuleFTP")
                Dim started As Integer = -1
                For i As Integer = 1 To 50
                    started = CInt(run.Main.Invoke(Function() ftp.GetMethod("FTPInitialize").Invoke(Nothing, {"127.0.0.1"})))
                    If started = 0 Then Exit For
                    Thread.Sleep(200)
                Next
                Assert.Equal(0, started)
                ' As the robot setup's Connect does once the controller answers.
                Dim copy As MethodInfo = GetType(FenmeTix.a).Assembly.GetType("FenmeTix.ModulePvCmdServer").GetMethod("PvCopyCmdServer")
                Assert.Equal(0, CInt(run.Main.Invoke(Function() copy.Invoke(Nothing, {run.Main}))))
                Assert.Equal(names, names.Where(Function(n) File.ReadAllText(Path.Combine(root, "GPL", "Pv_cmd_server", n)) = n))
            Finally
                server.Kill()
            End Try
        End Using
    End Sub
End Class
