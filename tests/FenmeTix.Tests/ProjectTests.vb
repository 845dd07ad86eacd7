Imports System.ComponentModel

' Project, preferences and layout jobs, through the menus of the running program.
<Collection("Running program")>
Public Class ProjectTests
    Private ReadOnly run As RunningProgram

    Public Sub New(ByVal program As RunningProgram)
        run = program
    End Sub

    Private Shared Function Tools() As ArrayList
        Return RunningProgram.GlobalValue(Of ArrayList)("vsToolList")
    End Function

    ' Each tool's name, type and the values its property grid shows.
    Private Function Described() As String()
        Return CType(run.Main.Invoke(Function() Tools().Cast(Of Object).SelectMany(
            Function(t) TypeDescriptor.GetProperties(t).Cast(Of PropertyDescriptor).Where(Function(p) p.IsBrowsable AndAlso Not p.IsReadOnly).Select(
                Function(p) t.GetType().Name & "." & p.Name & "=" & Convert.ToString(p.GetValue(t)))).ToArray()), String())
    End Function

    Private Sub Open(ByVal file As String)
        run.Answers.Enqueue(file)
        run.Click("FileLoadVisionToolsMenuItem")
    End Sub

    <Fact>
    Public Sub ProjectWithTwoToolsSavedAndOpenedHoldsTheSameTools()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Connectivity", "parts")
        run.CreateTool("Pixel Windows", "window")
        ' A value changed as the property grid changes it.
        run.Main.Invoke(Sub() TypeDescriptor.GetProperties(Tools()(0))("Threshold").SetValue(Tools()(0), 90))
        Dim saved As String() = Described()
        Assert.Contains("FindBlob.Threshold=90", saved)
        Dim file As String = Path.Combine(run.Dir, "two.pvp")
        run.Answers.Enqueue(file)
        run.Click("FileSaveAsMenuItem")
        run.Click("FileCloseProjectMenuItem")
        Assert.Empty(Tools())

        Open(file)
        Assert.Equal(2, Tools().Count)
        Assert.Equal(saved, Described())
        Assert.Equal(file, RunningProgram.GlobalValue(Of String)("VsCurrentProject"))
        ' Imported into the open project, its tools are changes that closing asks to save.
        Dim before As Integer = run.Messages.Count
        run.Answers.Enqueue(file)
        run.Click("FileImportVisionProjectMenuItem")
        Assert.Equal(4, Tools().Count)
        run.Click("FileCloseProjectMenuItem")
        Assert.Contains(run.Messages.Skip(before), Function(m) m.StartsWith("Project Modified"))

        IO.File.WriteAllText(Path.Combine(run.Dir, "damaged.pvp"), "<SOAP-ENV:Envelope>")
        Open(Path.Combine(run.Dir, "damaged.pvp"))
        Assert.Contains(run.Messages, Function(m) m.StartsWith("Error Loading Project File"))
    End Sub

    <Fact>
    Public Sub ToolRemovedFromItsMenuLeavesTheProjectAndTakesItsEmptyFolder()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Connectivity", "parts")
        run.CreateTool("Pixel Windows", "window")
        Dim toolDef As Control = run.Get(Of Control)("vsToolDef")
        Dim tree As TreeView = RunningProgram.Member(Of TreeView)(toolDef, "tvToolBox")
        run.Answers.Enqueue(New Action(Of Form)(Sub(f) f.DialogResult = DialogResult.Yes))
        run.Main.Invoke(Sub()
                            CallByName(toolDef, "VsSelectNode", CallType.Method, "window", LocatingToolTests.Tool("window").Type)
                            RunningProgram.Member(Of MenuItem)(toolDef, "FileRemoveToolMenuItem").PerformClick()
                        End Sub)
        Assert.Equal({"parts"}, Tools().Cast(Of FenmeTix.ObmeRelInterface.IVisionTool).Select(Function(t) t.Name))
        Assert.DoesNotContain("Pixel Windows", CType(run.Main.Invoke(Function() tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()), String()))
    End Sub

    <Fact>
    Public Sub ProtectedProjectOpensProtectedAndOnlyItsPasswordUnprotectsIt()
        run.Click("FileBlankProjectMenuItem")
        run.CreateTool("Connectivity", "parts")
        Dim file As String = Path.Combine(run.Dir, "guarded.pvp")
        run.Answers.Enqueue(file)
        run.Click("FileSaveAsMenuItem")
        run.Answers.Enqueue(file)
        run.Answers.Enqueue("secret")
        run.Click("FileProtectMenuItem")

        Open(Path.ChangeExtension(file, ".pvr"))
        Assert.True(RunningProgram.GlobalValue(Of Boolean)("VsProjectProtected"))
        Assert.Equal("parts", CType(Tools()(0), FenmeTix.ObmeRelInterface.IVisionTool).Name)
        run.Answers.Enqueue("wrong")
        run.Click("AdvUnprotectMenuItem")
        Assert.StartsWith("Access Denied", run.Messages.Last())
        Assert.True(RunningProgram.GlobalValue(Of Boolean)("VsProjectProtected"))
        run.Answers.Enqueue("secret")
        run.Click("AdvUnprotectMenuItem")
        Assert.False(RunningProgram.GlobalValue(Of Boolean)("VsProjectProtected"))
    End Sub

    ' Types the controller's address in File > Preferences and leaves by the named button.
    Private Sub EditPreferences(ByVal address As String, ByVal button As String)
        run.Answers.Enqueue(New Action(Of Form)(
            Sub(f)
                RunningProgram.Controls(f).First(Function(c) c.Name = "txtIpAddress").Text = address
                CType(RunningProgram.Controls(f).First(Function(c) c.Name = button), Button).PerformClick()
            End Sub))
        run.Click("FilePreferencesMenuItem")
    End Sub

    <Fact>
    Public Sub PreferencesAndLayoutSurviveASaveAndALoad()
        EditPreferences("127.0.0.1", "btnApply")
        Assert.Contains("*ipaddress,127.0.0.1", File.ReadAllLines(Path.Combine(run.Dir, "Preferences.vpr")))
        ' Cancel reads the saved preferences back over what the dialog changed.
        EditPreferences("10.0.0.9", "btnCancel")
        Assert.Equal("127.0.0.1", RunningProgram.GlobalValue(Of String)("IpAddress"))
        ' A timestamp pattern typed a letter at a time passes through ones that are no date format:
        ' their sample is blank. One of fractions of a second shows them.
        Dim sample As String = Nothing, fraction As String = Nothing
        run.Answers.Enqueue(New Action(Of Form)(
            Sub(f)
                Dim pattern As Control = RunningProgram.Controls(f).First(Function(c) c.Name = "txtTimestampFormat")
                Dim example As Control = RunningProgram.Controls(f).First(Function(c) c.Name = "txtTimestampExample")
                Dim typed As String = pattern.Text
                Try
                    pattern.Text = "b"
                    sample = example.Text
                Catch ex As FormatException
                End Try
                pattern.Text = "fffffff"
                fraction = example.Text
                pattern.Text = typed
                CType(RunningProgram.Controls(f).First(Function(c) c.Name = "btnCancel"), Button).PerformClick()
            End Sub))
        run.Click("FilePreferencesMenuItem")
        Assert.Equal("", sample)
        Assert.Matches("^[0-9]{7}$", fraction)

        Dim dwm As ActiproSoftware.DockableWindow.DWManager = run.Get(Of ActiproSoftware.DockableWindow.DWManager)("DWM")
        Dim shown As Func(Of String()) = Function() CType(run.Main.Invoke(Function() dwm.ToolWindows.Cast(Of ActiproSoftware.DockableWindow.DWToolWindow).Where(Function(w) w.Active).Select(Function(w) w.Key).OrderBy(Function(k) k).ToArray()), String())
        Dim edit As String() = shown()
        Dim layout As String = Path.Combine(run.Dir, "mine.lyt")
        run.Answers.Enqueue(layout)
        run.Click("FileSaveLayoutMenuItem")
        run.Click("ViewLoadRuntimeMenuItem")
        Assert.NotEqual(edit, shown())
        run.Answers.Enqueue(layout)
        run.Click("FileLoadLayoutMenuItem")
        Assert.Equal(edit, shown())
    End Sub
    <Fact>
    Public Sub SampleProjectFromQuickStartRunsItsProcess()
        run.Click("FileBlankProjectMenuItem")
        run.Click("ViewQuickStartMenuItem")
        run.Answers.Enqueue(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExampleProjects", "sample.pvp"))
        run.Main.Invoke(Sub() Application.OpenForms.OfType(Of FenmeTix.dlgStartup).Single().Controls.OfType(Of Button).Single(Function(b) b.Text = "Open a sample project").PerformClick())
        Assert.EndsWith("sample.pvp", RunningProgram.GlobalValue(Of String)("VsCurrentProject"))
        Dim grid As ListView = RunningProgram.Member(Of ListView)(run.Get(Of Control)("vsResults"), "lvResults")
        Dim rows As String() = CType(run.Main.Invoke(Function() grid.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()), String())
        Assert.NotEmpty(rows)
        Assert.All(rows, Sub(r) Assert.Equal("parts (Connectivity)", r))
        ' Run a number of times from the process's menu: Enter with no number leaves its box open.
        Dim manager As Control = run.Get(Of Control)("vsProcessManager")
        Dim openAfterEnter As Boolean
        run.Answers.Enqueue(New Action(Of FenmeTix.dlgAskValue)(
            Sub(f)
                Dim box As TextBox = RunningProgram.Member(Of TextBox)(f, "txtPrompt")
                box.Text = ""
                GetType(Control).GetMethod("OnKeyPress", RunningProgram.Flags).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                openAfterEnter = f.DialogResult = DialogResult.None
                f.DialogResult = DialogResult.Cancel
            End Sub))
        run.Main.Invoke(Sub()
                            Dim tree As TreeView = RunningProgram.Member(Of TreeView)(manager, "tvProcess")
                            tree.SelectedNode = tree.Nodes(0)
                            RunningProgram.Member(Of MenuItem)(manager, "FileRunFixedMenuItem").PerformClick()
                        End Sub)
        Assert.True(openAfterEnter)
        run.Click("FileBlankProjectMenuItem")
    End Sub
End Class
