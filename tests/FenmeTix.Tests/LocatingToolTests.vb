Imports System.Drawing

' The locating tools, created from the toolbox and run as the tool definition runs them, on a
' synthetic image loaded through File > Image > Load.
<Collection("Running program")>
Public Class LocatingToolTests
    Private ReadOnly run As RunningProgram

    Public Sub New(ByVal program As RunningProgram)
        run = program
    End Sub

    ' A black image with white squares of the given size centred at the points.
    Friend Sub LoadImage(ByVal name As String, ByVal size As Integer, ByVal ParamArray centres As Point())
        Dim file As String = run.PicturePath(name)
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Black)
            For Each c As Point In centres
                g.FillRectangle(Brushes.White, c.X - size \ 2, c.Y - size \ 2, size, size)
            Next
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.Click("SelectCamera1MenuItem")
        run.LoadPicture(file)
    End Sub

    Friend Shared Function Tool(ByVal name As String) As FenmeTix.ObmeRelInterface.IVisionTool
        Return RunningProgram.GlobalValue(Of ArrayList)("vsToolList").Cast(Of FenmeTix.ObmeRelInterface.IVisionTool).First(Function(t) t.Name = name)
    End Function

    ' Selects the tool in the tool definition and runs it from its menu.
    Friend Function RunTool(ByVal name As String) As FenmeTix.ObmeRelInterface.IVisionTool
        Dim toolDef As Object = run.Get(Of Control)("vsToolDef")
        run.Main.Invoke(Sub()
                            CallByName(toolDef, "VsSelectNode", CallType.Method, name, Tool(name).Type)
                            RunningProgram.Member(Of MenuItem)(toolDef, "FileRunToolMenuItem").PerformClick()
                        End Sub)
        Return Tool(name)
    End Function

    ' Runs the tool as a process runs it (its links cleared first) and returns what it returns.
    Friend Function RunAsProcess(ByVal name As String) As Integer
        Dim vt As FenmeTix.ObmeRelInterface.IVisionTool = Tool(name)
        Return CInt(run.Main.Invoke(Function()
                                        vt.ClearLinks(FenmeTix.ObmeRelInterface.OperationMode.VsRunMode)
                                        Return vt.Doit(FenmeTix.ObmeRelInterface.OperationMode.VsRunMode, FenmeTix.ObmeRelInterface.ReturnMode.VsReturnAll, False)
                                    End Function))
    End Function

    ' The name the property grid lists a tool under, as in "part (Connectivity)".
    Friend Shared Function PropertyName(ByVal name As String) As String
        Return CStr(GetType(FenmeTix.MainForm).Assembly.GetType("FenmeTix.VsGlobal").GetMethod("vsGetPropertyName").Invoke(Nothing, {Tool(name)}))
    End Function

    ' Sets a property as the property grid does.
    Friend Sub SetProperty(ByVal name As String, ByVal member As String, ByVal value As Object)
        run.Main.Invoke(Sub() ComponentModel.TypeDescriptor.GetProperties(Tool(name))(member).SetValue(Tool(name), value))
    End Sub

    <Fact>
    Public Sub BlobToolFindsEachSpotAndListsItInTheResults()
        run.Click("FileBlankProjectMenuItem")
        LoadImage("spots.png", 40, New Point(120, 120), New Point(320, 220), New Point(520, 370))
        ' Enter in the name box while it is empty leaves the prompt open; the name typed is taken,
        ' with a space typed at the caret made an underscore there.
        Dim openAfterEnter As Boolean
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgPrompt)(
            Sub(f)
                Dim box As TextBox = RunningProgram.Member(Of TextBox)(f, "txtPrompt")
                Dim press As Action(Of Char) = Sub(c) GetType(Control).GetMethod("OnKeyPress", RunningProgram.Flags).Invoke(box, {New KeyPressEventArgs(c)})
                press(ChrW(13))
                openAfterEnter = f.DialogResult = DialogResult.None
                box.Text = "myspots"
                box.Select(2, 0)
                press(" "c)
                RunningProgram.Member(Of Button)(f, "btnOK").PerformClick()
            End Sub))
        run.CreateTool("Connectivity", Nothing)
        Assert.True(openAfterEnter)
        ' A new blob tool asks for no results until its maximum is set in the property grid.
        SetProperty("my_spots", "maxResults", 10)
        Dim found As FenmeTix.ObmeRelInterface.IVisionTool = RunTool("my_spots")
        Dim centres As String() = found.Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Select(Function(r) $"{Math.Round(r.Xpos)},{Math.Round(r.Ypos)}").OrderBy(Function(c) c).ToArray()
        Assert.Equal({"120,120", "320,220", "520,370"}, centres)
        Dim grid As ListView = RunningProgram.Member(Of ListView)(run.Get(Of Control)("vsResults"), "lvResults")
        Assert.Equal(3, CInt(run.Main.Invoke(Function() grid.Items.Count)))
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub LineFitterFindsTheEdgeItsBoxCrossesAndNothingWithoutOne()
        run.Click("FileBlankProjectMenuItem")
        LoadImage("edge.png", 0)
        run.CreateTool("Line Fitter", "edge")
        Assert.Equal(FenmeTix.ObmeRelInterface.ToolType.VsLineFitter, Tool("edge").Type)
        ' The box's width runs along the line it fits: at 90 degrees it fits an upright edge.
        SetProperty("edge", "angle", 90.0F)
        Assert.Empty(RunTool("edge").Results.Results)

        ' The right part of the image white: one edge, upright, at x = 300.
        LoadImage("edge.png", 480, New Point(540, 240))
        Dim line As FenmeTix.Vs.VisionResult = RunTool("edge").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.InRange(line.Xpos, 299.0, 300.0)
        Assert.Equal(90.0, line.Theta, 1)
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub ArcFitterFindsTheCircleAroundItsNominalArc()
        run.Click("FileBlankProjectMenuItem")
        Dim file As String = run.PicturePath("hole.png")
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.White)
            g.FillEllipse(Brushes.Black, 330 - 55, 250 - 55, 110, 110)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.LoadPicture(file)
        run.CreateTool("Arc Fitter", "hole")
        SetProperty("hole", "SearchRadiusRange", 20.0F)
        Dim circle As FenmeTix.Vs.VisionResult = RunTool("hole").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.InRange(circle.Xpos, 329.0, 331.0)
        Assert.InRange(circle.Ypos, 249.0, 251.0)
        Assert.InRange(circle.sData(3), 54.0F, 56.0F)
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub ToolRelativeToAPartFollowsItWhenThePartMoves()
        run.Click("FileBlankProjectMenuItem")
        LoadImage("part.png", 200, New Point(300, 240))
        run.CreateTool("Connectivity", "part")
        SetProperty("part", "maxResults", 1)
        Assert.Equal(300.0, RunTool("part").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().Xpos, 0)
        run.CreateTool("Line Fitter", "side")
        SetProperty("side", "xPos", 200.0F)
        SetProperty("side", "angle", 90.0F)
        SetProperty("side", "RelativeToolName", PropertyName("part"))
        ' Placed again once linked, it stands where it was put.
        SetProperty("side", "xPos", 200.0F)
        Assert.Equal(200.0F, Tool("side").xPos, 1)
        Assert.InRange(RunTool("side").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().Xpos, 199.0, 200.0)

        LoadImage("part.png", 200, New Point(360, 240))
        RunTool("part")
        Assert.InRange(RunTool("side").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().Xpos, 259.0, 260.0)
        run.Click("FileBlankProjectMenuItem")
    End Sub
    ' An L of two bars, its corner at the point.
    Private Sub LoadL(ByVal corner As Point)
        Dim file As String = run.PicturePath("l.png")
        Using b As New Bitmap(640, 480), g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Black)
            g.FillRectangle(Brushes.White, corner.X, corner.Y - 60, 20, 60)
            g.FillRectangle(Brushes.White, corner.X, corner.Y - 20, 60, 20)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        run.LoadPicture(file)
    End Sub

    <Fact>
    Public Sub FinderTrainedOnAPartFindsItWhereItMoved()
        run.Click("FileBlankProjectMenuItem")
        LoadL(New Point(290, 270))
        run.CreateTool("Finder", "loc")
        ' The finder's training wizard opens beside the program; its first run trains it.
        run.Main.Invoke(Sub() Application.OpenForms.OfType(Of FenmeTix.dlgAppWizard).Single().Close())
        Dim at As FenmeTix.Vs.VisionResult = RunTool("loc").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        LoadL(New Point(370, 310))
        Dim moved As FenmeTix.Vs.VisionResult = RunTool("loc").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.Equal(80.0, moved.Xpos - at.Xpos, 0)
        Assert.Equal(40.0, moved.Ypos - at.Ypos, 0)
        Assert.Equal(0.0, moved.Theta, 0)
        ' Saved with its project and opened again, the trained finder finds the part as before.
        Dim file As String = Path.Combine(run.Dir, "finder.pvp")
        run.Answers.Enqueue(file)
        run.Click("FileSaveAsMenuItem")
        ' The finder's template and its picture stand beside the project.
        Assert.True(IO.File.Exists(Path.Combine(run.Dir, "finder_loc_1.tp")))
        Assert.True(IO.File.Exists(Path.Combine(run.Dir, "finder_loc_1.bmp")))
        run.Click("FileBlankProjectMenuItem")
        run.Answers.Enqueue(file)
        run.Click("FileLoadVisionToolsMenuItem")
        Dim again As FenmeTix.Vs.VisionResult = RunTool("loc").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.Equal(moved.Xpos, again.Xpos, 1)
        Assert.Equal(moved.Ypos, again.Ypos, 1)
        ' Taught again on the moved part (its accuracy set in the grid), the template keeps that
        ' picture as its original, which its Original button loads.
        Dim template As FenmeTix.Vs.FinderTemplate = CType(Tool("loc"), FenmeTix.Vs.Finder).Templates(0)
        run.Main.Invoke(Sub() ComponentModel.TypeDescriptor.GetProperties(template)("Accuracy").SetValue(template, template.Accuracy))
        RunTool("loc")
        LoadL(New Point(290, 270))
        run.Main.Invoke(Sub() template.SetToolButton(run.Main, 1))
        Assert.InRange(CInt(run.Main.Invoke(Function() RunningProgram.GlobalValue(Of ObmeRel.CamImage)("vsCamI").ReadPoint(375, 280))), 200, 255)
        ' Run with its template turned, a click in the finder's corner, away from the template, picks the finder.
        Dim finder As FenmeTix.ObmeRelInterface.IVisionTool = Tool("loc")
        Dim window As Object = RunningProgram.GlobalValue(Of Object)("vsWindow1")
        run.Main.Invoke(Sub() ComponentModel.TypeDescriptor.GetProperties(template)("angle").SetValue(template, 30.0F))
        RunTool("loc")
        run.Main.Invoke(Sub()
                            Dim click As New MouseEventArgs(MouseButtons.Left, 1, CInt(finder.xPos + finder.width * 0.45), CInt(finder.yPos - finder.height * 0.45), 0)
                            window.GetType().GetMethod("vsPanel_MouseDown", RunningProgram.Flags).Invoke(window, {Nothing, click})
                        End Sub)
        Assert.Same(finder, RunningProgram.GlobalValue(Of Object)("vsCurrentTool"))
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub LineLineFrameStandsWhereItsTwoLinesCross()
        run.Click("FileBlankProjectMenuItem")
        ' White from x = 200 and y = 150 on: the corner of a part.
        LoadImage("corner.png", 660, New Point(530, 480))
        run.CreateTool("Line Fitter", "upright")
        SetProperty("upright", "xPos", 200.0F)
        SetProperty("upright", "yPos", 300.0F)
        SetProperty("upright", "angle", 90.0F)
        run.CreateTool("Line Fitter", "level")
        SetProperty("level", "xPos", 400.0F)
        SetProperty("level", "yPos", 150.0F)
        RunTool("upright")
        RunTool("level")
        ' Made from the image's Add Vision Tool menu, then chosen in the tool definition, which
        ' stands in front of the properties: the grid shows the frame, with no buttons of its own.
        run.Answers.Enqueue("corner")
        run.Click("subPointFromTwoLinesMenuItem")
        Dim toolDef As Object = run.Get(Of Control)("vsToolDef")
        Dim grid As PropertyGrid = RunningProgram.Member(Of PropertyGrid)(run.Get(Of Control)("vsPropertyDisplay"), "PropertyGrid1")
        run.Main.Invoke(Sub()
                            run.Get(Of ActiproSoftware.DockableWindow.DWToolWindow)("twToolBox").Activate()
                            CallByName(toolDef, "VsSelectNode", CallType.Method, "level", Tool("level").Type)
                            CallByName(toolDef, "VsSelectNode", CallType.Method, "corner", Tool("corner").Type)
                        End Sub)
        Assert.Same(Tool("corner"), run.Main.Invoke(Function() grid.SelectedObject))
        run.Main.Invoke(Sub()
                            Dim lines As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)
                            lines("SourceLine1Name").SetValue(grid.SelectedObject, PropertyName("upright"))
                            lines("SourceLine2Name").SetValue(grid.SelectedObject, PropertyName("level"))
                        End Sub)
        Dim corner As FenmeTix.Vs.VisionResult = RunTool("corner").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.InRange(corner.Xpos, 199.0, 200.0)
        Assert.InRange(corner.Ypos, 149.0, 150.0)
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub PointLineFrameAndPointPointLineStandOnTheirSources()
        run.Click("FileBlankProjectMenuItem")
        LoadImage("corner.png", 660, New Point(530, 480))
        run.CreateTool("Line Fitter", "upright")
        SetProperty("upright", "xPos", 200.0F)
        SetProperty("upright", "yPos", 300.0F)
        SetProperty("upright", "angle", 90.0F)
        For Each p As Point In {New Point(300, 200), New Point(400, 300)}
            run.CreateTool("Fixed Frame", "at" & p.X)
            SetProperty("at" & p.X, "xPos", CSng(p.X))
            SetProperty("at" & p.X, "yPos", CSng(p.Y))
            RunTool("at" & p.X)
        Next
        RunTool("upright")
        run.CreateTool("Point-Line Frame", "foot")
        SetProperty("foot", "SourceLineName", PropertyName("upright"))
        SetProperty("foot", "SourcePointName", PropertyName("at300"))
        run.CreateTool("Point-Point Line", "diagonal")
        SetProperty("diagonal", "SourcePoint1Name", PropertyName("at300"))
        SetProperty("diagonal", "SourcePoint2Name", PropertyName("at400"))

        ' The point dropped square onto the upright edge, and the line from one point to the other.
        Dim foot As FenmeTix.Vs.VisionResult = RunTool("foot").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.InRange(foot.Xpos, 199.0, 200.0)
        Assert.Equal(200.0, foot.Ypos, 0)
        Dim diagonal As FenmeTix.Vs.VisionResult = RunTool("diagonal").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single()
        Assert.Equal({300.0, 200.0, 45.0}, {diagonal.Xpos, diagonal.Ypos, diagonal.Theta})
        Assert.Equal("OK", CStr(CallByName(Tool("diagonal"), "ResultErrorCode", CallType.Get)))
        run.Click("FileBlankProjectMenuItem")
    End Sub
    <Fact>
    Public Sub PointFinderAndCenterLineFindABarsEdgeAndItsMiddle()
        run.Click("FileBlankProjectMenuItem")
        ' An upright white bar from x = 280 to 360.
        LoadImage("bar.png", 80, New Point(320, 80), New Point(320, 160), New Point(320, 240), New Point(320, 320), New Point(320, 400))
        run.CreateTool("Find Point", "edge")
        Assert.InRange(RunTool("edge").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().Xpos, 279.0, 280.0)
        run.CreateTool("Find CenterLine", "middle")
        Assert.InRange(RunTool("middle").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Single().Xpos, 319.0, 320.0)
        run.Click("FileBlankProjectMenuItem")
    End Sub

    <Fact>
    Public Sub ToolFilterSortsTheSourcesResultsFromTheRight()
        run.Click("FileBlankProjectMenuItem")
        LoadImage("spots.png", 40, New Point(120, 120), New Point(320, 220), New Point(520, 370))
        run.CreateTool("Connectivity", "spots")
        SetProperty("spots", "maxResults", 10)
        RunTool("spots")
        run.CreateTool("Tool Filter", "pick")
        SetProperty("pick", "SourceToolName", PropertyName("spots"))
        SetProperty("pick", "SortResults", FenmeTix.Vs.ResultFilter.oSortOperation.SORTFORMRIGHT)
        Assert.Equal({520, 320, 120}, RunTool("pick").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Select(Function(r) CInt(Math.Ceiling(r.Xpos))))
        ' Moved left by the filter's own offset, below zero, they keep that order.
        SetProperty("pick", "ZeroAngle", True)
        SetProperty("pick", "xOffset", -600.0F)
        Assert.Equal({-80, -280, -480}, RunTool("pick").Results.Results.Cast(Of FenmeTix.Vs.VisionResult).Select(Function(r) CInt(Math.Ceiling(r.Xpos))))
        run.Click("FileBlankProjectMenuItem")
    End Sub
End Class
