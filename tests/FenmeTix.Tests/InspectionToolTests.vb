Imports System.Drawing

' The inspection tools and the application templates, in the running program, on synthetic
' images loaded as the locating tools' tests load them.
<Collection("Running program")>
Public Class InspectionToolTests
    Private ReadOnly run As RunningProgram
    Private ReadOnly steps As LocatingToolTests

    Public Sub New(ByVal program As RunningProgram)
        run = program
        steps = New LocatingToolTests(program)
    End Sub

    <Fact>
    Public Sub PixelWindowCountsTheWhitePixelsAndAveragesTheGrays()
        run.Click("FileBlankProjectMenuItem")
        ' A 60 x 60 white square in the middle of the 107 x 107 pixel window.
        steps.LoadImage("square.png", 60, New Point(320, 240))
        run.CreateTool("Pixel Windows", "window")
        Assert.Equal(3600.0F, CType(steps.RunTool("window"), FenmeTix.Vs.PixelWindow).ResultPixelCount)
        steps.SetProperty("window", "PixelMode", FenmeTix.Vs.PixelWindow.iPixelMode.GRAY_STATS)
        Assert.Equal(3600 * 255 / (107 * 107), CType(steps.RunTool("window"), FenmeTix.Vs.PixelWindow).ResultMean, 2)
        ' Placed on a part, with no part in the image, the window run as a process reports a failure.
        run.CreateTool("Connectivity", "part")
        steps.SetProperty("window", "RelativeToolName", LocatingToolTests.PropertyName("part"))
        steps.LoadImage("empty.png", 0)
        Assert.NotEqual(0, steps.RunAsProcess("window"))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub BarcodeReaderReadsTheCodeInItsWindow()
        run.Click("FileBlankProjectMenuItem")
        Dim file As String = run.PicturePath("code.png")
        Dim writer As New ZXing.BarcodeWriter With {.Format = ZXing.BarcodeFormat.CODE_128, .Options = New ZXing.Common.EncodingOptions With {.Width = 300, .Height = 120}}
        Using code As Bitmap = writer.Write("PART-4711"), b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.White)
            g.DrawImage(code, 170, 180)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.LoadPicture(file)
        run.CreateTool("Barcode Reader", "code")
        steps.SetProperty("code", "width", 400.0F)
        steps.SetProperty("code", "height", 200.0F)
        Assert.Equal("PART-4711", steps.RunTool("code").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().vsStringData)
        ' A window that runs past the picture's bottom edge, where the camera reads no pixels, reads no code.
        steps.SetProperty("code", "height", 400.0F)
        steps.SetProperty("code", "yPos", 340.0F)
        Assert.Empty(steps.RunTool("code").Results.Results)
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' Sets up the inspect list's last row in its setup dialog: the source and the limits of its X.
    Private Sub SetUpList(ByVal list As String, ByVal source As String, ByVal min As String, ByVal max As String)
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgVsInspectListSetup)(
            Sub(f)
                Dim row As Control = RunningProgram.Member(Of Control)(f, "VsInspectListItem12")
                Dim dropDown As MethodInfo = GetType(ComboBox).GetMethod("OnDropDown", RunningProgram.Flags)
                Dim toolName As ComboBox = RunningProgram.Member(Of ComboBox)(row, "cbToolName")
                dropDown.Invoke(toolName, {EventArgs.Empty})
                toolName.SelectedItem = source
                Dim kind As ComboBox = RunningProgram.Member(Of ComboBox)(row, "cbInspectType")
                dropDown.Invoke(kind, {EventArgs.Empty})
                kind.SelectedItem = "ResultXPos"
                RunningProgram.Member(Of TextBox)(row, "txtMinValue").Text = min
                RunningProgram.Member(Of TextBox)(row, "txtMaxValue").Text = max
                RunningProgram.Member(Of Button)(f, "btnDone").PerformClick()
            End Sub))
        run.Main.Invoke(Sub() LocatingToolTests.Tool(list).SetToolButton(run.Main, 0))
    End Sub

    <Fact>
    Public Sub InspectListPassesOnlyWhileItsSourceIsWithinTheLimits()
        run.Click("FileBlankProjectMenuItem")
        steps.LoadImage("part.png", 60, New Point(320, 240))
        run.CreateTool("Connectivity", "part")
        steps.SetProperty("part", "maxResults", 1)
        run.CreateTool("Inspect List", "check")
        steps.SetProperty("check", "FrameSource", LocatingToolTests.PropertyName("part"))
        SetUpList("check", LocatingToolTests.PropertyName("part"), "300", "340")
        Dim status As Func(Of Integer) = Function() steps.RunTool("check").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().InspectStatus
        Assert.Equal(0, status())
        ' Saved with 21 flags, as older projects hold them, the list runs as before once opened.
        ReDim Preserve CType(LocatingToolTests.Tool("check"), FenmeTix.Vs.InspectList).ilResultEnable(20)
        Dim file As String = Path.Combine(run.Dir, "list.pvp")
        run.Answers.Enqueue(file)
        run.Click("FileSaveAsMenuItem")
        run.Answers.Enqueue(file)
        run.Click("FileLoadVisionToolsMenuItem")
        Assert.Equal(0, status())
        steps.LoadImage("part.png", 60, New Point(420, 240))
        steps.RunTool("part")
        Assert.Equal(-1, status())
        ' Two parts, with the list checking only the first: the part's two results are still one for
        ' each of its objects.
        steps.SetProperty("part", "maxResults", 2)
        steps.SetProperty("check", "maxResults", 1)
        steps.LoadImage("part.png", 60, New Point(320, 120), New Point(320, 360))
        steps.RunTool("part")
        Assert.Equal(0, status())
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub TemplateSavedFromAProjectBuildsItsToolsAndLeadsThroughThemInTheWizard()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Connectivity", "parts")
        steps.SetProperty("parts", "maxResults", 3)
        Dim folder As String = Directory.CreateDirectory(Path.Combine(run.Dir, "ExampleTemplates")).FullName
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgSaveTemplate)(
            Sub(save)
                save.vsFilePath = Path.Combine(folder, "parts.pvt")
                save.vsTemplateDescription = "Finds the parts."
                save.vsTemplateSteps = "Find the parts|0|parts|Place the window over the parts."
                save.AcceptButton = save.Controls.OfType(Of Button).First(Function(b) b.Text = "OK")
                save.AcceptButton.PerformClick()
            End Sub))
        run.Click("SaveTemplateMenuItem")
        run.Click("FileBlankProjectMenuItem")
        Assert.Empty(RunningProgram.GlobalValue(Of ArrayList)("vsToolList"))

        ' Yes to the warning that the camera isn't calibrated; the template is the only one in
        ' the folder, so the list has it chosen.
        run.Answers.Enqueue(New Action(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes))
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgLoadTemplate)(Sub(f) f.AcceptButton.PerformClick()))
        run.Click("OpenTemplateMenuItem")
        Assert.Equal(3, LocatingToolTests.Tool("parts").maxResults)
        run.Main.Invoke(
            Sub()
                Dim wizard As FenmeTix.dlgAppWizard = Application.OpenForms.OfType(Of FenmeTix.dlgAppWizard).Single()
                Assert.Equal("Finds the parts.", RunningProgram.Member(Of TextBox)(wizard, "txtDescription").Text)
                RunningProgram.Member(Of Button)(wizard, "btnNext").PerformClick()
                Dim toolButton As Button = RunningProgram.Member(Of Button)(wizard, "btnSelect")
                Assert.True(toolButton.Enabled)
                toolButton.PerformClick()
                Assert.Same(LocatingToolTests.Tool("parts"), RunningProgram.GlobalValue(Of Object)("vsCurrentTool"))
                wizard.Close()
            End Sub)
        ' Saved under a name and then saved again, the project keeps the template's description.
        Dim project As String = Path.Combine(run.Dir, "parts.pvp")
        run.Answers.Enqueue(project)
        run.Click("FileSaveAsMenuItem")
        run.Click("FileSaveVisionToolsMenuItem")
        Assert.Contains("Finds the parts.", File.ReadAllText(project))
        ' File > New Vision Project > Edit tool in last application wizard opens it again.
        run.Click("RunAppWizardMenuItem")
        run.Main.Invoke(Sub() Application.OpenForms.OfType(Of FenmeTix.dlgAppWizard).Single().Close())
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' A white part 200 x 120 in the middle, with a dark flaw in it or not.
    Private Sub LoadPart(ByVal flaw As Boolean)
        Dim file As String = run.PicturePath("part.png")
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Black)
            g.FillRectangle(Brushes.White, 220, 180, 200, 120)
            If flaw Then g.FillEllipse(Brushes.Black, 350, 220, 16, 16)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.LoadPicture(file)
    End Sub

    <Fact>
    Public Sub InspectRegionFailsAPartWithAFlawInsideItsSides()
        run.Click("FileBlankProjectMenuItem")
        LoadPart(False)
        run.CreateTool("Connectivity", "part")
        steps.SetProperty("part", "maxResults", 1)
        steps.RunTool("part")
        run.CreateTool("Inspect Region", "region")
        steps.SetProperty("region", "FrameSource", LocatingToolTests.PropertyName("part"))
        ' A line fitter on each side of the part.
        Dim sides As New Dictionary(Of String, Single()) From {{"left", {220, 240, 90}}, {"right", {420, 240, 90}}, {"top", {320, 180, 0}}, {"bottom", {320, 300, 0}}}
        Dim n As Integer = 1
        For Each side As KeyValuePair(Of String, Single()) In sides
            run.CreateTool("Line Fitter", side.Key)
            steps.SetProperty(side.Key, "xPos", side.Value(0))
            steps.SetProperty(side.Key, "yPos", side.Value(1))
            steps.SetProperty(side.Key, "angle", side.Value(2))
            steps.SetProperty(side.Key, "height", 40.0F)
            steps.SetProperty("region", "PerimeterTool0" & n, LocatingToolTests.PropertyName(side.Key))
            n += 1
        Next
        ' The flaw is the one blob in the region, and fails the part.
        Dim inspect As Func(Of FenmeTix.Vs.VisionResult) = Function() steps.RunTool("region").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.Equal({0, 0}, {inspect().InspectStatus, CInt(inspect().InspectActual)})
        LoadPart(True)
        Assert.Equal({-1, 1}, {inspect().InspectStatus, CInt(inspect().InspectActual)})
        ' With no part in the image, the region run as a process runs it reports a failure.
        steps.LoadImage("empty.png", 0)
        Assert.NotEqual(0, steps.RunAsProcess("region"))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub InspectFramePassesOnlyARatioOfItsSourcesAnglesWithinTheLimits()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Fixed Frame", "a")
        run.CreateTool("Fixed Frame", "b")
        run.CreateTool("Inspect Frame", "ratio")
        steps.SetProperty("ratio", "FrameSource", LocatingToolTests.PropertyName("a"))
        steps.SetProperty("ratio", "InspectTool1", LocatingToolTests.PropertyName("a"))
        steps.SetProperty("ratio", "InspectTool2", LocatingToolTests.PropertyName("b"))
        steps.SetProperty("ratio", "InspectType", FenmeTix.Vs.InspectFrame.FInspectType.INSPECT_ANG1_DIV_ANG2)
        steps.SetProperty("ratio", "InspectMin", 1.0F)
        steps.SetProperty("ratio", "InspectMax", 2.0F)
        Dim status As Func(Of Integer) = Function() steps.RunTool("ratio").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().InspectStatus
        steps.SetProperty("a", "angle", 30.0F)
        steps.SetProperty("b", "angle", 20.0F)
        Assert.Equal(0, status())
        steps.SetProperty("b", "angle", 10.0F)
        Assert.Equal(-1, status())
        ' Both at 0 degrees give no ratio, which fails.
        steps.SetProperty("a", "angle", 0.0F)
        steps.SetProperty("b", "angle", 0.0F)
        Assert.Equal(-1, status())
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub EdgeLocatorInspectsTheAverageGrayAlongItsPath()
        run.Click("FileBlankProjectMenuItem")
        ' Black left of x = 320, white from there; the path crosses it halfway along.
        steps.LoadImage("half.png", 480, New Point(560, 240))
        run.CreateTool("Edge Locator", "edge")
        steps.SetProperty("edge", "xPos", 320.0F)
        steps.SetProperty("edge", "yPos", 240.0F)
        steps.SetProperty("edge", "angle", 0.0F)
        steps.SetProperty("edge", "width", 100.0F)
        steps.SetProperty("edge", "InspectType", FenmeTix.Vs.EdgeFinder.EFInspectType.GRAY_AVERAGE)
        Assert.InRange(steps.RunTool("edge").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).First().InspectActual, 110.0F, 145.0F)
        ' A bar from x = 310 to 330 has its middle 50 along the path, which starts at x = 270.
        steps.LoadImage("bar.png", 20, New Point(320, 240))
        steps.SetProperty("edge", "InspectType", FenmeTix.Vs.EdgeFinder.EFInspectType.DISTANCE_TO_MID_POINT)
        Assert.InRange(steps.RunTool("edge").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).First().InspectActual, 48.0F, 52.0F)
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' Run as the process runs it, a light recorder, a sensor window, a point finder or an image
    ' process on a part that is not found fails.
    <Fact>
    Public Sub ToolsOnAPartThatIsNotFoundFail()
        run.Click("FileBlankProjectMenuItem")
        steps.LoadImage("empty.png", 0)
        run.CreateTool("Connectivity", "part")
        steps.SetProperty("part", "maxResults", 1)
        run.CreateTool("Light Recorder", "light")
        run.CreateTool("Sensor Windows", "sensor")
        run.CreateTool("Find Point", "point")
        run.CreateTool("Image Process", "process")
        For Each name As String In {"light", "sensor", "point", "process"}
            steps.SetProperty(name, "RelativeToolName", LocatingToolTests.PropertyName("part"))
        Next
        Assert.Equal(-4015, steps.RunAsProcess("light"))
        Assert.Equal(-4015, steps.RunAsProcess("sensor"))
        Assert.Equal(-1, steps.RunAsProcess("point"))
        Assert.Equal(-4015, steps.RunAsProcess("process"))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' An acquisition that saves each image numbers it after the highest number saved; another file
    ' under its prefix is passed over. An area of interest's save fails where there is no folder.
    <Fact>
    Public Sub AcquisitionSavesEachImageUnderTheNextNumber()
        run.Click("FileBlankProjectMenuItem")
        Dim folder As String = Directory.CreateDirectory(Path.Combine(run.Dir, "saved")).FullName
        File.WriteAllText(Path.Combine(folder, "img_old.bmp"), "")
        run.CreateTool("Acquisition", "grab")
        steps.SetProperty("grab", "AcquirePath", "saved")
        steps.SetProperty("grab", "AcquirePrefix", "img")
        steps.SetProperty("grab", "AcquireMaxSaveImages", -1)
        steps.SetProperty("grab", "AcquireMode", FenmeTix.Vs.Acquire.AcquireModeEnum.ACQUIRE_AND_SAVE)
        steps.RunTool("grab")
        steps.RunTool("grab")
        Assert.True(File.Exists(Path.Combine(folder, "img_00002.bmp")))
        ' An area of interest that saves into a folder that isn't there fails.
        run.CreateTool("Area Of Interest", "area")
        steps.SetProperty("area", "Operation", FenmeTix.Vs.AreaOfInterest.oprMode.SAVE_TO_DISK)
        steps.SetProperty("area", "FilePath", "missing")
        Assert.Equal(-1, steps.RunAsProcess("area"))
        run.Click("FileBlankProjectMenuItem")
    End Sub

    ' Copied with the tool definition's Copy Tool, a tool keeps what was set in its grid.
    <Fact>
    Public Sub CopiedToolKeepsItsSettings()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Pixel Color Windows", "color")
        steps.SetProperty("color", "PixelMode", FenmeTix.Vs.PixelWindowColor.iPixelMode.BINARY_STATS)
        steps.SetProperty("color", "Threshold", 77)
        run.CreateTool("Image Process", "turned")
        steps.SetProperty("turned", "angle", 30.0F)
        run.CreateTool("Sensor Windows", "sensor")
        steps.SetProperty("sensor", "PixelChangeAmount", 33)
        steps.SetProperty("sensor", "VideoGain", 1.5F)
        run.CreateTool("Arc Fitter", "arc")
        steps.SetProperty("arc", "SearchRadiusRange", 7.0F)
        run.CreateTool("Light Recorder", "light")
        steps.SetProperty("light", "RecordTime", 5.0F)
        run.CreateTool("Inspect Region", "region")
        steps.SetProperty("region", "SetThreshold", 99)
        Dim toolDef As Object = run.Get(Of Control)("vsToolDef")
        For Each name As String In {"color", "turned", "sensor", "arc", "light", "region"}
            run.Answers.Enqueue(name & "2")
            run.Main.Invoke(Sub()
                                CallByName(toolDef, "VsSelectNode", CallType.Method, name, LocatingToolTests.Tool(name).Type)
                                RunningProgram.Member(Of MenuItem)(toolDef, "FileCopyToolMenuItem").PerformClick()
                            End Sub)
        Next
        Assert.Equal(77, CType(LocatingToolTests.Tool("color2"), FenmeTix.Vs.PixelWindowColor).Threshold)
        Assert.Equal(30.0F, LocatingToolTests.Tool("turned2").angle)
        Dim sensor As FenmeTix.Vs.SensorWindow = CType(LocatingToolTests.Tool("sensor2"), FenmeTix.Vs.SensorWindow)
        Assert.Equal({33.0F, 1.5F}, {CSng(sensor.PixelChangeAmount), sensor.VideoGain})
        Assert.Equal(7.0F, CType(LocatingToolTests.Tool("arc2"), FenmeTix.Vs.ArcFitter).SearchRadiusRange)
        Assert.Equal(5.0F, CType(LocatingToolTests.Tool("light2"), FenmeTix.Vs.LightRecorder).RecordTime)
        Assert.Equal(99, CType(LocatingToolTests.Tool("region2"), FenmeTix.Vs.InspectRegion).SetThreshold)
        run.Click("FileBlankProjectMenuItem")
    End Sub
End Class
