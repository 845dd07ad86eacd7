<Assembly: TestCaseOrderer("FenmeTix.Tests.EndingTestsLast", "FenmeTix.Tests")>

' Orders each class's tests as xunit does, with those that end the program's use (trait "Ends") last.
Public Class EndingTestsLast
    Implements Xunit.Sdk.ITestCaseOrderer

    Public Function OrderTestCases(Of T As Xunit.Abstractions.ITestCase)(ByVal testCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(c) c.Traits.ContainsKey("Ends")).ThenBy(Function(c) c.UniqueID, StringComparer.Ordinal)
    End Function
End Class

' The program started as Startup.Main starts it, in a folder of its own, with the camera stand-in;
' the tests of this collection share it and its close is checked when they are done.
Public Class RunningProgram
    Implements IDisposable
    Public Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    ' A dot in the folder's name, as in a temporary folder's, which the program's path splits pass.
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "fenmetix." & Guid.NewGuid().ToString("N"))
    Public Main As Form
    ' What the user gives the next dialogs that ask for text, in turn: a string typed into their
    ' text boxes before OK (Open, Save, Protect), or an action done on a dialog of its type. Others are answered No.
    Public Answers As New Concurrent.ConcurrentQueue(Of Object)
    Public Messages As New List(Of String)
    Private ReadOnly program As Thread
    Private ReadOnly watcher As Thread
    Private ReadOnly oldDir As String = Directory.GetCurrentDirectory()
    Private ReadOnly firstRun As Object = Registry.GetValue("HKEY_CLASSES_ROOT\System.Options", "bios2", Nothing)
    Private stopping As Boolean
    Private ReadOnly shown As New Dictionary(Of Form, DateTime)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Dir, "layouts"))
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "layouts"))
            File.Copy(f, Path.Combine(Dir, "layouts", Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(Dir, "Preferences.vpr"), "*cameratype," & CInt(ObmeRel.VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW) & vbCrLf)
        ' Beside the program: the controller's command-server project, and the camera stand-in's
        ' pictures with a third camera that shows a robot calibration's disc.
        FileIO.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GPL"), Path.Combine(Dir, "GPL"))
        FileIO.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "camera"), Path.Combine(Dir, "camera"))
        CalibrationTests.DrawDiscPictures(Directory.CreateDirectory(Path.Combine(Dir, "camera", "cam3")).FullName)
        Environment.SetEnvironmentVariable("OBMEREL_CAMERA_FOLDER", Path.Combine(Dir, "camera"))
        Directory.SetCurrentDirectory(Dir)
        program = New Thread(Sub() GetType(FenmeTix.MainForm).Assembly.EntryPoint.Invoke(Nothing, Nothing))
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        watcher = New Thread(AddressOf Answer) With {.IsBackground = True}
        watcher.Start()
        For i As Integer = 0 To 600
            Thread.Sleep(100)
            If Main IsNot Nothing AndAlso Not CBool(Main.Invoke(Function() [Get](Of System.Windows.Forms.Timer)("TimerSplash").Enabled)) AndAlso
                Messages.Any(Function(m) m.StartsWith("Please Activate")) Then Exit For
        Next
    End Sub

    ' Answers the program's dialogs as a user would: the start's messages, and file dialogs.
    Private Sub Answer()
        Do Until stopping
            Thread.Sleep(100)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If TypeOf f Is FenmeTix.MainForm AndAlso f.Visible Then Main = f
                If Not f.Modal OrElse TypeOf f Is FenmeTix.MainForm Then Continue For
                If Not f.Visible Then Continue For
                Dim answer As Object = Nothing
                Dim boxes As Control() = Controls(f).Where(Function(c) c.Visible AndAlso TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList).Take(1).ToArray()
                ' Mono's file dialog makes thumbnails of the folder's pictures on a thread of its
                ' own, and closing it before they are done locks the dialog: give it time.
                If Not shown.ContainsKey(f) Then shown(f) = DateTime.Now
                If boxes.Length > 0 AndAlso DateTime.Now - shown(f) < TimeSpan.FromSeconds(1.5) Then Continue For
                If boxes.Length = 0 Then boxes = Controls(f).Where(Function(c) c.Visible AndAlso TypeOf c Is TextBox AndAlso Not CType(c, TextBox).ReadOnly).ToArray()
                Dim ok As Button = Controls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Visible AndAlso {"Open", "Save", "OK", "Protect"}.Contains(b.Text.Replace("&", "")))
                ' An action takes the dialog of its parameter's type; others before it are answered No.
                Dim action As [Delegate] = Nothing
                If Answers.TryPeek(answer) AndAlso TypeOf answer Is [Delegate] Then action = CType(answer, [Delegate])
                If action IsNot Nothing AndAlso Not action.GetType().GetMethod("Invoke").GetParameters()(0).ParameterType.IsInstanceOfType(f) Then answer = Nothing
                If answer IsNot Nothing AndAlso (action IsNot Nothing OrElse (ok IsNot Nothing AndAlso boxes.Length > 0)) Then
                    Answers.TryDequeue(answer)
                    Dim thumbnails As Object = Nothing
                    f.Invoke(Sub()
                                 If action IsNot Nothing Then
                                     action.DynamicInvoke(f)
                                     Return
                                 End If
                                 For Each box As Control In boxes
                                     box.Text = CStr(answer)
                                 Next
                                 ' The dialog's thumbnail thread hands each thumbnail over holding
                                 ' the lock with which the dialog's close stops it, and one handed
                                 ' over after the close ends the process: taken from the dialog, its
                                 ' lock is held from here for good before the close, so no thumbnail
                                 ' follows.
                                 For Each view As Control In Controls(f).Where(Function(c) c.GetType().Name = "MWFFileView")
                                     thumbnails = view.GetType().GetField("thumbCreator", Flags).GetValue(view)
                                     view.GetType().GetField("thumbCreator", Flags).SetValue(view, Nothing)
                                 Next
                             End Sub)
                    If thumbnails IsNot Nothing Then Monitor.Enter(thumbnails.GetType().GetField("lockobject", Flags).GetValue(thumbnails))
                    If action Is Nothing Then f.Invoke(Sub() ok.PerformClick())
                ElseIf answer Is Nothing OrElse boxes.Length = 0 Then
                    f.BeginInvoke(Sub()
                                      Messages.Add(f.Text & ": " & String.Join(" ", Controls(f).Select(Function(c) c.Text)))
                                      f.DialogResult = DialogResult.No
                                  End Sub)
                End If
            Next
        Loop
    End Sub

    Public Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    Public Function [Get](Of T)(ByVal name As String) As T
        Return Member(Of T)(Main, name)
    End Function

    ' A field or property of the form or control, WithEvents fields included.
    Public Shared Function Member(Of T)(ByVal target As Object, ByVal name As String) As T
        Dim p As PropertyInfo = target.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return CType(p.GetValue(target), T)
        Return CType(target.GetType().GetField(name, Flags).GetValue(target), T)
    End Function

    ' A field of the program's modules VsGlobal or ModuleGlobal.
    Public Shared Function GlobalValue(Of T)(ByVal name As String) As T
        Dim field As FieldInfo = GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetField(name, Flags)
        If field Is Nothing Then field = GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.ModuleGlobal").GetField(name, Flags)
        Return CType(field.GetValue(Nothing), T)
    End Function

    ' A folder of its own for one picture: Mono's file dialog opens where the last file was and
    ' makes thumbnails of the pictures there, so it has at most two to make.
    Public Function PicturePath(ByVal name As String) As String
        Return Path.Combine(Directory.CreateDirectory(Path.Combine(Dir, Guid.NewGuid().ToString("N"))).FullName, name)
    End Function

    ' Loads a picture through File > Image > Load, then deletes it: the next file dialog opens in
    ' its folder, and Mono's dialog locks if it is closed while it makes thumbnails of pictures there.
    Public Sub LoadPicture(ByVal file As String)
        Answers.Enqueue(file)
        Click("ImageLoadMenuItem")
        IO.File.Delete(file)
    End Sub

    ' Creates a tool as the toolbox's Create menu does; dlgPrompt gets its name (Nothing: the test
    ' has queued its own answer).
    Public Sub CreateTool(ByVal kind As String, ByVal name As String)
        Click("ViewUserToolsMenuItem")
        Dim box As Control = [Get](Of Control)("vsToolbox")
        Dim tree As TreeView = Member(Of TreeView)(box, "tvToolBox")
        If name IsNot Nothing Then Answers.Enqueue(name)
        Main.Invoke(Sub()
                        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = kind)
                        Member(Of MenuItem)(box, "createMenuItem").PerformClick()
                    End Sub)
    End Sub

    ' Clicks a menu item on the program's thread, as the user does; it returns when the click is handled.
    Public Sub Click(ByVal menuItem As String)
        Main.Invoke(Sub() [Get](Of MenuItem)(menuItem).PerformClick())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Main.Invoke(Sub() Main.Close())
            Assert.True(program.Join(20000))
            Assert.Contains("Exiting", File.ReadAllText(Path.Combine(Dir, "PVLog0.log")))
        Finally
            stopping = True
            watcher.Join()
            Directory.SetCurrentDirectory(oldDir)
            Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey("System.Options")
                If firstRun IsNot Nothing Then k.SetValue("bios2", firstRun) Else k.DeleteValue("bios2", False)
            End Using
        End Try
    End Sub
End Class

<CollectionDefinition("Running program")>
Public Class RunningProgramCollection
    Implements ICollectionFixture(Of RunningProgram)
End Class

<Collection("Running program")>
Public Class StartupTests
    Private ReadOnly run As RunningProgram

    Public Sub New(ByVal program As RunningProgram)
        run = program
    End Sub

    Private Shared Function Camera() As ObmeRel.CamImage
        Return RunningProgram.GlobalValue(Of ObmeRel.CamImage)("vsCamI")
    End Function

    ' Whether the camera image holds the picture's gray values at a few points.
    Private Shared Function Shows(ByVal picture As String) As Boolean
        Using b As New System.Drawing.Bitmap(picture)
            Return {New System.Drawing.Point(320, 240), New System.Drawing.Point(10, 10), New System.Drawing.Point(500, 100)}.All(
                Function(p) b.GetPixel(p.X, p.Y).R = Camera().ReadPoint(p.X, p.Y))
        End Using
    End Function

    Private Shared Function CameraFiles(ByVal folder As String) As String()
        Return Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "camera", folder))
    End Function

    <Fact>
    Public Sub MainFormShowsItsDocumentToolWindowsAndTheCameraImage()
        Assert.NotNull(run.Main)
        Dim dwm As ActiproSoftware.DockableWindow.DWManager = run.Get(Of ActiproSoftware.DockableWindow.DWManager)("DWM")
        Dim keys As New List(Of String)
        run.Main.Invoke(Sub()
                            For Each w As ActiproSoftware.DockableWindow.DWToolWindow In dwm.ToolWindows
                                keys.Add(w.Key)
                            Next
                        End Sub)
        Assert.Equal("vs1", CStr(run.Main.Invoke(Function() dwm.ActiveDocument.Key)))
        For Each key As String In {"ToolDef", "ToolBox", "ResultsControl", "ProcessManager", "PropertyDisplay"}
            Assert.Contains(key, keys)
        Next
        run.Click("FileAquireMenuItem")
        Assert.Contains(CameraFiles("cam1"), AddressOf Shows)
    End Sub

    <Fact>
    Public Sub ImageStoredAndLoadedBackHoldsItsPixels()
        run.Click("SelectCamera1MenuItem")
        Dim stored As String = run.PicturePath("stored.png")
        run.Answers.Enqueue(stored)
        run.Click("ImageStoreMenuItem")
        Assert.True(Shows(stored))
        run.Main.Invoke(Sub() Camera().Fill(0))
        run.Answers.Enqueue(stored)
        run.Click("ImageLoadMenuItem")
        Assert.True(Shows(stored))

        Dim notes As String = run.PicturePath("notes.png")
        File.WriteAllText(notes, "not an image")
        run.LoadPicture(notes)
        Assert.Contains(run.Messages, Function(m) m.StartsWith("Error Loading File"))
        File.Delete(stored)
    End Sub

    ' The camera buffer as the image window paints it, at the middle of the picture.
    Private Function Painted() As Integer
        Dim panel As Control = RunningProgram.Member(Of Control)(RunningProgram.GlobalValue(Of Object)("vsWindow1"), "vsPanel")
        Return CInt(run.Main.Invoke(Function()
                                        Using b As New System.Drawing.Bitmap(panel.Width, panel.Height)
                                            panel.DrawToBitmap(b, New System.Drawing.Rectangle(0, 0, b.Width, b.Height))
                                            Return b.GetPixel(b.Width \ 2, b.Height \ 2).R
                                        End Using
                                    End Function))
    End Function

    <Fact>
    Public Sub AcquireButtonsMenuShowsTheCameraBufferAgain()
        run.Click("SelectCamera1MenuItem")
        Dim other As ObmeRel.CamImage = RunningProgram.GlobalValue(Of ObmeRel.CamImage())("vsCamBuffer")(2)
        run.Main.Invoke(Sub()
                            Camera().Fill(255)
                            other.Fill(0)
                            RunningProgram.GlobalValue(Of ObmeRel.VisionEnviron)("vsEnv").Display(other.oCamImage, 0, -1)
                        End Sub)
        Assert.Equal(0, Painted())
        Dim menu As Menu = run.Get(Of ToolBarButton)("tbAcquire").DropDownMenu
        run.Main.Invoke(Sub() menu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = "Refresh Camera Buffer").PerformClick())
        Assert.Equal(255, Painted())
    End Sub

    <Fact>
    Public Sub SelectedCameraAcquiresItsOwnImage()
        run.Click("SelectCamera2MenuItem")
        Assert.Equal(2, RunningProgram.GlobalValue(Of Integer)("vsCamNum"))
        Assert.Contains(CameraFiles("cam2"), AddressOf Shows)
        Dim dwm As ActiproSoftware.DockableWindow.DWManager = run.Get(Of ActiproSoftware.DockableWindow.DWManager)("DWM")
        Assert.Equal("Camera 2", CStr(run.Main.Invoke(Function() dwm.ActiveDocument.Text)))
        run.Click("SelectCamera1MenuItem")
        Assert.Contains(CameraFiles("cam1"), AddressOf Shows)
    End Sub

    <Fact>
    Public Sub ZoomStaysWithinItsBoundsAndResets()
        For i As Integer = 1 To 40
            run.Click("ZoomInMenuItem")
        Next
        Assert.InRange(RunningProgram.GlobalValue(Of Single)("vsZoomFactor"), 4.0F, 4.1F)
        For i As Integer = 1 To 40
            run.Click("ZoomOutMenuItem")
        Next
        Assert.InRange(RunningProgram.GlobalValue(Of Single)("vsZoomFactor"), 0.2F, 0.3F)
        run.Click("ZoomResetMenuItem")
        Assert.Equal(1.0F, RunningProgram.GlobalValue(Of Single)("vsZoomFactor"))
        run.Click("ZoomAutoMenuItem")
        Assert.True(RunningProgram.GlobalValue(Of Boolean)("vsZoomLock"))
        run.Click("ZoomAutoMenuItem")
        Assert.False(RunningProgram.GlobalValue(Of Boolean)("vsZoomLock"))
    End Sub

    <Fact>
    Public Sub ShowCameraInformationListsTheCameraAndItsCalibration()
        run.Click("SelectCamera1MenuItem")
        run.Click("DebugShowCameraMenuItem")
        Dim shown As String = run.Messages.Last()
        Assert.StartsWith("Selected Camera Information", shown)
        Assert.Contains("Selected Camera = 1", shown)
        Assert.Contains("Robot-to-vision Calibration:", shown)
    End Sub

    ' Moves the brightness slider of Tool > Camera Video Properties as the user drags it, then Done;
    ' returns the dialog's histogram, updated automatically, before and after the move.
    Private Function SetBrightness(ByVal value As Integer) As Single()()
        Dim histograms As New List(Of Single())
        run.Answers.Enqueue(New Action(Of FenmeTix.UsbCameraSettings)(
            Sub(f)
                Dim graph As Control = RunningProgram.Member(Of Control)(f, "pGraph2")
                Dim shown As Func(Of Single()) = Function() CType(GetType(PreciseGraph.GraphBase).GetField("rows", RunningProgram.Flags).GetValue(graph), Single()())(0)
                RunningProgram.Member(Of CheckBox)(f, "chkHistogram").Checked = True
                histograms.Add(shown())
                Dim bar As HScrollBar = RunningProgram.Member(Of HScrollBar)(RunningProgram.Member(Of Control)(f, "pBrightness"), "hsScroll")
                bar.Value = value
                GetType(ScrollBar).GetMethod("OnScroll", RunningProgram.Flags).Invoke(bar, {New ScrollEventArgs(ScrollEventType.EndScroll, value)})
                histograms.Add(shown())
                RunningProgram.Member(Of Button)(f, "btnDone").PerformClick()
            End Sub))
        run.Click("ViewCameraGainOffsetMenuItem")
        Return histograms.ToArray()
    End Function

    <Fact>
    Public Sub CameraBrightnessSetInItsSettingsReachesTheImage()
        run.Click("SelectCamera1MenuItem")
        ' The background's corner is 35 or 40 in camera 1's pictures.
        Dim corner As Func(Of Integer) = Function() CInt(run.Main.Invoke(Function() Camera().ReadPoint(2, 2)))
        Dim histograms As Single()() = SetBrightness(80)
        Assert.True(corner() > 40, corner().ToString())
        SetBrightness(50)
        Assert.InRange(corner(), 35, 40)
        ' The dialog's histogram followed the first move.
        Assert.NotEqual(histograms(0), histograms(1))
    End Sub

    ' Tool > Camera Gain/Offset: a gain typed and entered reaches the image, with the live video
    ' running on.
    Private Sub SetGain(ByVal gain As String)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgGainOffset)(
            Sub(f)
                Dim box As TextBox = RunningProgram.Member(Of TextBox)(f, "txtGain")
                box.Text = gain
                GetType(Control).GetMethod("OnKeyPress", RunningProgram.Flags).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                f.Close()
            End Sub))
        run.Click("CameraGainOffsetMenuItem")
    End Sub

    <Fact>
    Public Sub CameraGainSetWhileLiveReachesTheImageAndTheVideoRunsOn()
        run.Click("SelectCamera1MenuItem")
        Dim live As ToolBarButton = run.Get(Of ToolBarButton)("tbLiveVideo")
        Dim toggleLive As Action = Sub() run.Main.Invoke(Sub() GetType(ToolBar).GetMethod("OnButtonClick", RunningProgram.Flags).Invoke(live.Parent, {New ToolBarButtonClickEventArgs(live)}))
        Dim corner As Func(Of Integer) = Function() CInt(run.Main.Invoke(Function() Camera().ReadPoint(2, 2)))
        Dim before As Integer = corner()
        toggleLive()
        SetGain("2")
        ' The image is read with the video stopped, as each live frame is copied in before its gain.
        Dim liveAfter As Boolean = RunningProgram.GlobalValue(Of Boolean)("isLiveVideo")
        If liveAfter Then toggleLive()
        Try
            Assert.True(liveAfter)
            Assert.True(corner() > before, before & " " & corner())
        Finally
            SetGain("1")
        End Try
    End Sub

    ' Ends the program's use, so it runs last (StartupTests is the last class of the collection).
    <Fact, Trait("Ends", "the evaluation")>
    Public Sub ExpiredEvaluationRefusesTheKeyAndLeavesOnlyActivation()
        ' The first run 31 days ago, kept as the licence keeps it (the fixture puts the old one back).
        Dim firstRun As String = ""
        For Each c As Char In CStr(Now.AddDays(-31))
            firstRun &= Chr(Asc(c) + 2)
        Next
        Registry.ClassesRoot.CreateSubKey("System.Options").SetValue("bios2", firstRun)
        ' Help > Product Activation: a key typed and refused, then the dialog closed.
        run.Answers.Enqueue(New Action(Of License.dlgRegister)(
            Sub(f)
                RunningProgram.Member(Of TextBox)(f, "txtActivateKey").Text = "2603-0005-40BB-A73D"
                f.BeginInvoke(New Action(AddressOf RunningProgram.Member(Of Button)(f, "btnActivate").PerformClick))
            End Sub))
        run.Answers.Enqueue(New Action(Of License.dlgRegister)(Sub(f) f.Close()))
        run.Click("helpProductActivationMenuItem")
        Assert.Contains(run.Messages, Function(m) m.StartsWith("Activation Failed"))

        Dim menus As Menu.MenuItemCollection = run.Get(Of MainMenu)("MainMenu1").MenuItems
        Assert.Equal({run.Get(Of MenuItem)("helpMenuItem").Text}, CType(run.Main.Invoke(Function() menus.Cast(Of MenuItem).Where(Function(m) m.Enabled).Select(Function(m) m.Text).ToArray()), String()))
        Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", 1410).Dispose())
        Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", 1450).Dispose())
    End Sub
End Class
