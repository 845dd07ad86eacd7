' The program started as Startup.Main starts it, in a folder of its own, with the camera stand-in.
Public Class StartupTests
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Shared Function Member(ByVal target As Object, ByVal type As Type, ByVal name As String) As Object
        Dim p As PropertyInfo = type.GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(target)
        Return type.GetField(name, Flags).GetValue(target)
    End Function

    <Fact>
    Public Sub MainFormShowsItsDocumentToolWindowsAndTheCameraImage()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "fenmetix" & Guid.NewGuid().ToString("N"))
        Dim firstRun As Object = Registry.GetValue("HKEY_CLASSES_ROOT\System.Options", "bios2", Nothing)
        Directory.CreateDirectory(Path.Combine(dir, "layouts"))
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "layouts"))
            File.Copy(f, Path.Combine(dir, "layouts", Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(dir, "Preferences.vpr"), "*cameratype," & CInt(ObmeRel.VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW) & vbCrLf)
        Dim oldDir As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(dir)
        Dim program As New Thread(Sub() GetType(FenmeTix.a).Assembly.EntryPoint.Invoke(Nothing, Nothing))
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        Try
            ' Answers the start's messages (hardware map, evaluation) as a user would, until the main form shows.
            Dim main As Form = Nothing
            For i As Integer = 0 To 600
                Thread.Sleep(100)
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If TypeOf f Is FenmeTix.a AndAlso f.Visible Then main = f
                    If f.Modal AndAlso Not TypeOf f Is FenmeTix.a Then f.BeginInvoke(Sub() f.DialogResult = DialogResult.No)
                Next
                If main IsNot Nothing AndAlso Not CBool(main.Invoke(Function() Member(main, GetType(FenmeTix.a), "TimerSplash").Enabled)) Then Exit For
            Next
            Assert.NotNull(main)
            Dim dwm As ActiproSoftware.DockableWindow.DWManager = CType(Member(main, GetType(FenmeTix.a), "DWM"), ActiproSoftware.DockableWindow.DWManager)
            Dim keys As New List(Of String)
            main.Invoke(Sub()
                            For Each w As ActiproSoftware.DockableWindow.DWToolWindow In dwm.ToolWindows
                                keys.Add(w.Key)
                            Next
                        End Sub)
            Assert.Equal("vs1", CStr(main.Invoke(Function() dwm.ActiveDocument.Key)))
            For Each key As String In {"ToolDef", "ToolBox", "ResultsControl", "ProcessManager", "PropertyDisplay"}
                Assert.Contains(key, keys)
            Next

            main.Invoke(Sub() CType(Member(main, GetType(FenmeTix.a), "FileAquireMenuItem"), MenuItem).PerformClick())
            Dim cam As ObmeRel.CamImage = CType(Member(Nothing, GetType(FenmeTix.a).Assembly.GetType("FenmeTix.VsGlobal"), "vsCamI"), ObmeRel.CamImage)
            Using picture As New System.Drawing.Bitmap(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "camera", "cam1", "part1.png"))
                Assert.Equal(CInt(picture.GetPixel(320, 240).R), cam.ReadPoint(320, 240))
                Assert.Equal(CInt(picture.GetPixel(10, 10).R), cam.ReadPoint(10, 10))
            End Using
            main.Invoke(Sub() main.Close())
            Assert.True(program.Join(20000))
            Assert.Contains("Exiting", File.ReadAllText(Path.Combine(dir, "PVLog0.log")))
        Finally
            Directory.SetCurrentDirectory(oldDir)
            Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey("System.Options")
                If firstRun IsNot Nothing Then k.SetValue("bios2", firstRun) Else k.DeleteValue("bios2", False)
            End Using
        End Try
    End Sub
End Class
