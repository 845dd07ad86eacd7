' Handles locking and unlocking user access to the main window, loading and saving the camera
' image, and closing, loading and importing vision projects. The lock state lives in isLocked: the
' unlock paths re-enable the menus and show the toolbar buttons directly, and UpdateAccess hides
' them while isLocked is True. The project methods share vsToolList, vsProcessList,
' VsCurrentProject, VsProjectModified and VsProjectProtected. vsLoadProject first calls
' vsCloseProject, which disposes the tools and clears the lists, then takes the lists from the
' loaded definition and initializes template tools before all other tools. vsImportProject instead
' appends another project's tools and processes to the open one and renames any names that clash.
' Remote callers get no prompts and learn of failures through LoadResults or a rethrown exception.
Imports ObmeRel
Imports Logging
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region
    ''' <summary>
    ''' Toggles the lock. When locked, it asks for a password and unlocks only on an exact match
    ''' with vsUserPassword. When unlocked, it asks for confirmation and then locks.
    ''' </summary>
    Private Function LockUnlockApplication() As Boolean

        If isLocked = True Then

            Dim pdlgLock As New dlgPromptPassword
            pdlgLock.GplSetDetail = "Please enter access password."
            pdlgLock.GplSetTitle = "Access Password Required."

            If pdlgLock.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' A cancelled dialog or a wrong password leaves isLocked set and the controls
                ' unchanged.
                If pdlgLock.GplAskUser = vsUserPassword Then
                    isLocked = False

                    ' Image index 10 is the one RemoteUnlock also sets; UpdateAccess sets 11 while
                    ' locked.
                    tbLock.ImageIndex = 10
                    FileMenuItem.Enabled = True
                    ViewMenuItem.Enabled = True
                    ToolMenuItem.Enabled = True
                    helpMenuItem.Enabled = True
                    tbNewProject.Visible = True
                    tbSaveProject.Visible = True
                    tbOpenProject.Visible = True
                    tbLiveVideo.Visible = True
                    tbAcquire.Visible = True
                    tbZoomIn.Visible = True
                    tbLayouts.Visible = True
                    tbDisplayColor.Visible = True
                    tbRefresh.Visible = True
                    ToolBarButton1.Visible = True
                    ToolBarButton2.Visible = True
                    ToolBarButton3.Visible = True
                    ToolBarButton4.Visible = True

                    LogFile.WriteLine("LockUnlockApplication.SetLayout " & PVOperationMode.Edit.ToString)
                    SetLayout(PVOperationMode.Edit)
                    ' Runs after SetLayout, so the protection state of the current project is
                    ' applied to the Edit layout.
                    SetProtectionState()
                Else
                    MessageBox.Show("Invalid Password", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        Else
            ' Locking does not touch the menus here. It only sets the flag and switches to the
            ' RunTime layout; hiding the menus and buttons is done by UpdateAccess while isLocked
            ' is True.
            If MessageBox.Show("Lock All User Access?", "Lock Application", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                isLocked = True

                LogFile.WriteLine("LockUnlockApplication.SetLayout " & PVOperationMode.RunTime.ToString)
                SetLayout(PVOperationMode.RunTime)
            End If
        End If

        ' Reached on every path, including a cancelled password dialog and a declined lock.
        UpdateStatus(False)

    End Function

    ''' <summary>
    ''' Same as the confirmed lock branch of LockUnlockApplication, but without asking the user.
    ''' </summary>
    Private Function RemoteLock() As Boolean
        isLocked = True

        LogFile.WriteLine("RemoteLock.SetLayout " & PVOperationMode.RunTime.ToString)
        SetLayout(PVOperationMode.RunTime)

        UpdateStatus(False)

    End Function


    ''' <summary>
    ''' Same control changes as a successful password unlock, but with no password check and no
    ''' SetLayout call, so the current layout stays as it is.
    ''' </summary>
    Private Function RemoteUnlock() As Boolean
        isLocked = False

        tbLock.ImageIndex = 10
        FileMenuItem.Enabled = True
        ViewMenuItem.Enabled = True
        ToolMenuItem.Enabled = True
        helpMenuItem.Enabled = True
        tbNewProject.Visible = True
        tbSaveProject.Visible = True
        tbOpenProject.Visible = True
        tbLiveVideo.Visible = True
        tbAcquire.Visible = True
        tbZoomIn.Visible = True
        tbLayouts.Visible = True
        tbDisplayColor.Visible = True
        tbRefresh.Visible = True
        ToolBarButton1.Visible = True
        ToolBarButton2.Visible = True
        ToolBarButton3.Visible = True
        ToolBarButton4.Visible = True

        SetProtectionState()

        UpdateStatus(False)

    End Function

    ''' <summary>
    ''' Acts only while locked. It never restores anything; re-enabling the controls is left to the
    ''' unlock paths.
    ''' </summary>
    Private Function UpdateAccess() As Boolean
        If isLocked = True Then

            tbLock.ImageIndex = 11
            FileMenuItem.Enabled = False
            ViewMenuItem.Enabled = False
            ToolMenuItem.Enabled = False
            helpMenuItem.Enabled = False
            tbNewProject.Visible = False
            tbSaveProject.Visible = False
            tbOpenProject.Visible = False
            tbLiveVideo.Visible = False
            tbAcquire.Visible = False
            tbZoomIn.Visible = False
            tbLayouts.Visible = False
            tbDisplayColor.Visible = False
            tbRefresh.Visible = False
            ToolBarButton1.Visible = False
            ToolBarButton2.Visible = False
            ToolBarButton3.Visible = False
            ToolBarButton4.Visible = False
            ' The property window is hidden only if it exists and is currently active.
            If Not (twPropertyDisplay Is Nothing) Then
                If twPropertyDisplay.Active = True Then
                    twPropertyDisplay.Hide()
                End If
            End If
        End If
    End Function
#Region "Image Functions"
    ''' <summary>
    ''' Loads a file into vsCamI.oCamImage or saves it to a file, depending on mode. Any exception
    ''' is logged and shown. The image is redisplayed afterwards on every path, including a cancel
    ''' or an error.
    ''' </summary>
    Private Function vsImageLoadStore(ByVal mode As vsImage) As Boolean
        Try
            Dim oImage As New LoadStoreImage

            Select Case mode
                Case vsImage.Load
                    OpenFileDialog1.Title = "Load image from file:"
                    ' The load filter offers bmp, png and gif, while the save filter also offers
                    ' jpg.
                    OpenFileDialog1.Filter = "Image Files (*.bmp;*.png;*.gif)|*.bmp;*.png;*.gif| All Files(*.*)|*.*"
                    If OpenFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        oImage.pcFileName = OpenFileDialog1.FileName
                        ' LoadImageData writes into vsCamI.oCamImage; any return code other than
                        ' SUCCESS is reported to the user.
                        If oImage.LoadImageData(vsCamI.oCamImage) <> LoadStoreImage.RETURNCODES.SUCCESS Then
                            MessageBox.Show("Failed to load iamge file " & OpenFileDialog1.FileName, "Error Loading File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                    End If
                Case vsImage.Store
                    SaveFileDialog1.Title = "Save image to file:"
                    SaveFileDialog1.Filter = "Image Files (*.bmp;*.png;*.gif;*.jpg)|*.bmp;*.png;*.gif;*.jpg| All Files(*.*)|*.*"
                    If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                        oImage.pcFileName = SaveFileDialog1.FileName

                        Dim Path() As String
                        ' The text after the last dot is taken as the extension. For example,
                        ' "part.v2.PNG" splits into "part", "v2" and "PNG", and "png" selects
                        ' PV_PNG. A name with no dot splits into a single element and falls to
                        ' BMP. A dot only in a folder name, as in "C:\a.b\img", yields "b\img",
                        ' which matches no case, so eFileType keeps whatever LoadStoreImage holds
                        ' by default; the same happens for "jpeg".
                        Path = SaveFileDialog1.FileName.Split(".")

                        If Path.Length > 1 Then
                            Select Case Path(Path.Length - 1).ToLower
                                Case "bmp"
                                    oImage.eFileType = LoadStoreImage.FileType.PV_BMP

                                Case "png"
                                    oImage.eFileType = LoadStoreImage.FileType.PV_PNG

                                Case "gif"
                                    oImage.eFileType = LoadStoreImage.FileType.PV_GIF

                                Case "jpg"
                                    Dim quality As Integer = -1
                                    Dim quality_query As dlgAsk
                                    ' Keeps asking, starting from 90, until the value is between 0
                                    ' and 100 inclusive. Cancel leaves the outer Try, which skips
                                    ' the save but still reaches the redisplay at the end.
                                    Do
                                        quality_query = New dlgAsk
                                        quality_query.GplAskUser = 90
                                        quality_query.GplSetTitle = "Enter JPEG image quality"
                                        quality_query.GplSetDetail = "Numeric value from 0 to 100"
                                        If quality_query.ShowDialog <> Windows.Forms.DialogResult.OK Then
                                            'The entry is canceled. skip saving
                                            Exit Try
                                        End If

                                        Try
                                            ' If reading GplAskUser throws, quality keeps its
                                            ' previous out-of-range value (first -1), so the input
                                            ' is rejected and the prompt repeats.
                                            quality = quality_query.GplAskUser
                                        Catch ex As Exception

                                        End Try

                                        If quality >= 0 AndAlso quality <= 100 Then
                                            Exit Do
                                        Else
                                            MessageBox.Show("Invalid Input", "Enter numeric value from 0 to 100", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Loop While True

                                    oImage.quality = quality
                                    oImage.eFileType = LoadStoreImage.FileType.PV_JPEG

                            End Select
                        Else
                            oImage.eFileType = LoadStoreImage.FileType.PV_BMP
                        End If

                        ' SaveImageData uses the file name, the type chosen above and, for JPEG,
                        ' the quality; a non-SUCCESS code is reported.
                        If oImage.SaveImageData(vsCamI.oCamImage) <> LoadStoreImage.RETURNCODES.SUCCESS Then
                            MessageBox.Show("Failed to save image file " & SaveFileDialog1.FileName, "Error Saving File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If

                Case Else
                    Exit Select

            End Select
        Catch ex As Exception
            LogFile.WriteLine("vsImageLoadStore: " & ex.Message)
            MessageBox.Show(ex.Message, "File I/O Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Placed after the Try so it runs whether the load or save succeeded, failed or was
        ' cancelled.
        vsEnv.Display(vsCamI.oCamImage, 0, -1)

    End Function
#End Region

#Region "Project Functions"

    ''' <summary>
    ''' Returns True when the project counts as closed and False when closing was refused. A
    ''' protected project returns True at once without clearing anything, so vsLoadProject carries
    ''' on as if it had been closed.
    ''' </summary>
    Private Function vsCloseProject(Optional ByVal isRemote As Boolean = False) As Boolean

        If VsProjectProtected = True Then Return True

        If VsProjectModified = True Then
            ' Remote callers are never prompted, so unsaved changes make the close fail instead.
            If isRemote = True Then Return False
            Dim msg As String = "Current project is modified, would you like to save first?"
            Dim svdata As System.Windows.Forms.DialogResult = DialogResult.OK


            svdata = MessageBox.Show(msg, "Project Modified", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

            Select Case svdata
                Case Windows.Forms.DialogResult.No
                    ' No discards the changes. Yes calls vsSaveProject and then carries on closing
                    ' without looking at its result.
                    VsProjectModified = False
                Case Windows.Forms.DialogResult.Yes
                    vsSaveProject(False)
                Case Windows.Forms.DialogResult.Cancel
                    Return False
            End Select
        End If

        ' The current tool and the process list are dropped before the tools are disposed.
        vsProcessList.Clear()
        vsCurrentTool = Nothing
        ' Protection is cleared before SetProtectionState so that the controls reflect an
        ' unprotected, empty project.
        VsProjectProtected = False

        SetProtectionState()

        If Not vsToolList Is Nothing Then

            If vsToolList.Count > 0 Then
                ' The status dialog appears only when there are tools to dispose. DoEvents lets it
                ' paint before the dispose loop holds the UI thread.
                Dim status As New dlgStatus
                status.Owner = Me
                status.Show()
                status.SetStatus = "Clearing Objects " & vbCrLf & " Please Stand By ..."
                Application.DoEvents()

                ' Each tool is disposed before the list is cleared, so it releases its resources
                ' while it is still reachable.
                For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                    tool.Dispose()
                Next
                status.Hide()
                status.Dispose()
            End If
        End If

        vsToolList.Clear()

        ' Re-activates the tool definition and process manager views so they show the now empty
        ' lists.
        vsToolDef.VsActivate(ilVisionTools, ilVisionTools)
        vsProcessManager.VsActivate(ilVisionTools, ilVisionTools)

        ' An empty VsCurrentProject means no project is open; vsLoadProject tests its length to
        ' decide whether to close first.
        VsCurrentProject = ""
        UpdateTitle()

        'Cleanup all graphics buffer
        VsClearGraphics()

        Return True
    End Function


    ''' <summary>
    ''' Loads a project from projectFile, or from a file dialog when projectFile is empty and the
    ''' call is local. isRemoteResults stays Success unless a remote failure sets Failed,
    ''' ProjectNotSaved or CalFileNotFound.
    ''' </summary>
    Private Sub vsLoadProject(ByVal projectFile As String, ByVal isRemote As Boolean, Optional ByRef isRemoteResults As LoadResults = LoadResults.Success)

        Dim status As New dlgStatus
        status.SetStatus = "Initializing Project" & vbCrLf & "Please Stand By ..."
        status.Owner = Me

        ' The status dialog is shown only for local calls. The early Exit Sub returns below all
        ' happen on remote paths, where the dialog was never shown.
        If isRemote = False Then
            status.Show()
            Application.DoEvents()
        End If

        Try
            Dim p As Boolean = True
            ' Closing is attempted only when a project is open or has been modified.
            If VsCurrentProject.Length > 0 Or VsProjectModified = True Then
                p = vsCloseProject(isRemote)

                ' Locally, a refused close (Cancel) leaves p False, so nothing is loaded, but the
                ' refresh steps after this block still run.
                If p = False Then
                    If isRemote = True Then
                        isRemoteResults = LoadResults.ProjectNotSaved
                        Exit Sub
                    End If
                End If

            End If

            If p = True Then
                Dim oActiveProject As New ProjectDefinitionV2
                Dim activeProjectFile As String
                Dim g As Graphics
                If projectFile.Length > 0 Then
                    activeProjectFile = projectFile
                    ' The lists are emptied before LoadProject. A failed local load therefore
                    ' leaves an empty project, and the message is shown.
                    vsToolList.Clear()
                    vsProcessList.Clear()
                    VsProjectModified = False

                    oActiveProject = LoadProject(activeProjectFile, isRemote, True)

                    If oActiveProject Is Nothing Then

                        If isRemote = True Then
                            isRemoteResults = LoadResults.Failed
                            Exit Sub
                        Else
                            MessageBox.Show("Project Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If

                Else
                    If isRemote = True Then
                        isRemoteResults = LoadResults.Failed
                        ' The exception reaches the Catch below, which rethrows it for remote
                        ' callers; isRemoteResults is already Failed.
                        Throw New System.Exception
                    End If

                    OpenFileDialog1.Title = "Load Vision Project:"
                    OpenFileDialog1.FileName = VsCurrentProject
                    OpenFileDialog1.Filter = "ObmeRel Project (*.pvp;*.pvr)|*.pvp;*.pvr|All Files(*.*)|*.*"
                    If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        activeProjectFile = OpenFileDialog1.FileName

                        vsToolList.Clear()
                        vsProcessList.Clear()
                        VsProjectModified = False

                        oActiveProject = LoadProject(activeProjectFile, isRemote, True)
                        If oActiveProject Is Nothing Then
                            MessageBox.Show("Project Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        ' A cancelled dialog leaves oActiveProject Nothing, so the assignment
                        ' block is skipped.
                        oActiveProject = Nothing
                    End If
                End If

                If Not oActiveProject Is Nothing Then
                    ' The open project's lists are replaced by the loaded definition's lists, and
                    ' its protection flag and password are taken over.
                    vsToolList = oActiveProject.VisionToolList
                    vsProcessList = oActiveProject.ProcessList
                    VsProjectProtected = oActiveProject.bProtected
                    VsProjectPassword = oActiveProject.Password
                    SetProtectionState()
                    If Not oActiveProject.CalFileNameList Is Nothing Then
                        ' Cameras are indexed from 1, so element 0 of CalFileNameList is never
                        ' used. For example, a list of length 3 processes cameras 1 and 2.
                        For i As Integer = 1 To oActiveProject.CalFileNameList.Length - 1
                            'Load the imported calibration file
                            If vsCurrentCalFile(i).Length > 0 And oActiveProject.CalFileNameList(i).Length > 0 Then
                                ' A prompt appears only when both names are non-empty and differ
                                ' ignoring case. Choosing No skips only that camera. A remote call
                                ' aborts the whole load with CalFileNotFound instead.
                                If vsCurrentCalFile(i).ToLower <> oActiveProject.CalFileNameList(i).ToLower Then 'we are attempting to load a different calibration file than one that is currently loaded
                                    If isRemote = True Then
                                        isRemoteResults = LoadResults.CalFileNotFound
                                        Exit Sub
                                    Else
                                        Dim msg As String
                                        msg = "The current calibration for Camera (" & i.ToString & ")"
                                        msg &= " will be overwritten." & vbCrLf
                                        msg &= "Are you sure?"
                                        If MessageBox.Show(msg, "Calibration Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Continue For
                                    End If
                                End If
                            End If
                            ' Called for every camera that was not skipped, including when the
                            ' names match or either name is empty.
                            FileLoadRobotCalibration(Me, activeProjectFile, oActiveProject.CalFileNameList(i), i, False, True, isRemote)
                        Next

                    End If

                    ' Camera 1 is selected before the tools are initialized. The later call
                    ' differs only in its last argument.
                    vsSelectCamera(1, True, False)

                    VsCurrentProject = activeProjectFile

                    ' One Graphics object from the display panel is shared by all InitTool calls
                    ' below.
                    g = vsWindow1.vsPanel.CreateGraphics

                    'First look for and load templates
                    For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                        ' Switching to the tool's camera first means InitTool receives vsCamI for
                        ' that tool's camera.
                        If tool.Type = ObmeRelInterface.ToolType.VsFinderTemplate Then
                            SelectCamera(tool.camera)
                            Try
                                ' The prefix passed is the project file's path plus its project
                                ' prefix plus an underscore.
                                tool.InitTool(GetPathFromFile(activeProjectFile) & GetProjectPrefixFromFile(activeProjectFile) & "_", vsCamI, g)
                            Catch ex As Exception
                                ' Template failures are only shown to the user, while failures of
                                ' other tools are also logged.
                                MessageBox.Show("Template Initialization Failure: " & tool.Name & "(" & tool.Type.ToString & ")", "Tool Init Fail.", MessageBoxButtons.OK)
                            End Try
                        End If
                    Next

                    'now look for other tools to init
                    For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                        If tool.Type <> ObmeRelInterface.ToolType.VsFinderTemplate Then
                            SelectCamera(tool.camera)
                            Try
                                tool.InitTool(GetPathFromFile(activeProjectFile) & GetProjectPrefixFromFile(activeProjectFile) & "_", vsCamI, g)
                            Catch ex As Exception
                                LogFile.WriteLine("vsLoadProject.vsTool.InitTool: (" & tool.Type.ToString & " ) Tool Init Failed," & ex.Message)
                                MessageBox.Show("Tool Initialization Failure: " & tool.Name & "(" & tool.Type.ToString & ")", "Tool Init Fail.", MessageBoxButtons.OK)
                            End Try
                        End If
                    Next

                    ' Restores the last template description, steps and prefix from elements 0 to
                    ' 2 of TemplateData.
                    If Not oActiveProject.TemplateData Is Nothing Then
                        If oActiveProject.TemplateData.Length > 0 Then
                            vsLastTemplateDescription = oActiveProject.TemplateData(0)
                            vsLastTemplateSteps = oActiveProject.TemplateData(1)
                            vsLastPrefix = oActiveProject.TemplateData(2)
                        End If
                    End If
                End If
            End If

            ' A failure here is only logged, so the refresh steps that follow still run.
            Try
                vsSelectCamera(1, True, True)
            Catch ex As Exception
                LogFile.WriteLine("vsSelectCamera(1,True,True) Failed " & ex.Message)
            End Try

            ' Runs even when nothing was loaded, so the views and title match whatever state is
            ' left.
            SetProtectionState()
            vsToolDef.VsActivate(ilVisionTools, ilVisionTools)
            vsProcessManager.VsActivate(ilVisionTools, ilVisionTools)
            UpdateTitle()
            UpdateStatus(False)

        Catch ex As Exception
            ' Protection is reapplied before the error is reported or rethrown.
            SetProtectionState()
            If isRemote = True Then
                Throw ex
            Else
                MessageBox.Show(ex.Message, "Error Loading Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try

        ' Hidden and disposed whether or not it was shown.
        status.Hide()
        status.Dispose()


    End Sub

    ''' <summary>
    ''' Merges another project's tools and processes into the open project and does nothing while
    ''' the project is protected. Unlike vsLoadProject, it closes nothing, loads no calibration, and
    ''' takes no protection flag or password from the imported file.
    ''' </summary>
    Private Sub vsImportProject(ByVal projectFile As String, ByVal isRemote As Boolean)
        If VsProjectProtected = True Then Exit Sub

        Dim status As New dlgStatus
        status.SetStatus = "Initializing Project" & vbCrLf & "Please Stand By ..."
        status.Owner = Me
        If isRemote = False Then
            status.Show()
            Application.DoEvents()
        End If
        Try
            Dim oActiveProject As New ProjectDefinitionV2
            Dim activeProjectFile As String
            Dim g As Graphics
            If projectFile.Length > 0 Then
                activeProjectFile = projectFile

                oActiveProject = LoadProject(activeProjectFile, isRemote, False)
                If oActiveProject Is Nothing Then
                    MessageBox.Show("Project Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Else
                If isRemote = True Then
                    Throw New System.Exception
                End If

                OpenFileDialog1.Title = "Import Vision Project:"
                OpenFileDialog1.FileName = VsCurrentProject
                OpenFileDialog1.Filter = "ObmeRel Project (*.pvp)|*.pvp| All Files(*.*)|*.*"
                If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    activeProjectFile = OpenFileDialog1.FileName

                    oActiveProject = LoadProject(activeProjectFile, isRemote, False)
                    If oActiveProject Is Nothing Then
                        MessageBox.Show("Project Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    oActiveProject = Nothing
                End If
            End If

            If Not oActiveProject Is Nothing Then
                ' The merged tools and processes are unsaved changes of the open project.
                VsProjectModified = True
                g = vsWindow1.vsPanel.CreateGraphics

                For Each toolToImport As ObmeRelInterface.IVisionTool In oActiveProject.VisionToolList
                    Dim bAdded As Boolean = False

                    ' Appends "_r" until no existing tool name matches ignoring case; Continue Do
                    ' restarts the scan over the whole list. For example, with "Edge" and "edge_r"
                    ' present, "EDGE" becomes "EDGE_r" and then "EDGE_r_r".
                    Do Until bAdded = True

                        ' Tools added earlier in this import are already in vsToolList, so clashes
                        ' among the imported tools are renamed too.
                        For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                            If tool.Name.ToLower = toolToImport.Name.ToLower Then
                                toolToImport.Name = toolToImport.Name & "_r"
                                Continue Do
                            End If
                        Next

                        bAdded = True
                    Loop
                    ' Imported finder templates and finders are flagged and remember the prefix of
                    ' their source project, which the initialization below uses to build their
                    ' path.
                    If toolToImport.Type = ObmeRelInterface.ToolType.VsFinderTemplate Then
                        Dim tFind As Vs.FinderTemplate = toolToImport
                        tFind.IsImported = True
                        tFind.ImportProjectPrefix = VsGlobal.GetProjectPrefixFromFile(activeProjectFile)
                    End If
                    If toolToImport.Type = ObmeRelInterface.ToolType.VsFinder Then
                        Dim tFind As Vs.Finder = toolToImport
                        tFind.IsImported = True
                        tFind.ImportProjectPrefix = VsGlobal.GetProjectPrefixFromFile(activeProjectFile)
                    End If
                    vsToolList.Add(toolToImport)
                Next

                For Each processToImport As VsProcess In oActiveProject.ProcessList
                    Dim bAdded As Boolean = False

                    ' Processes are renamed with "_r" by the same case-insensitive rule as tools.
                    Do Until bAdded = True

                        For Each proc As VsProcess In vsProcessList
                            If proc.ProcessName.ToLower = processToImport.ProcessName.ToLower Then
                                processToImport.ProcessName = processToImport.ProcessName & "_r"
                                Continue Do
                            End If
                        Next

                        bAdded = True
                    Loop
                    vsProcessList.Add(processToImport)
                Next

                ' Camera 1 is selected before the tools are initialized, as in vsLoadProject.
                vsSelectCamera(1, True, False)

                'First look for and import templates
                For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                    If tool.Type = ObmeRelInterface.ToolType.VsFinderTemplate Then
                        SelectCamera(tool.camera)
                        Dim tFind As Vs.FinderTemplate = tool
                        If tFind.IsImported = True Then
                            ' Imported templates use their source project's prefix, while the open
                            ' project's own templates use the prefix of VsCurrentProject.
                            tool.InitTool(GetPathFromFile(activeProjectFile) & tFind.ImportProjectPrefix & "_", vsCamI, g)
                        Else
                            tool.InitTool(GetPathFromFile(activeProjectFile) & GetProjectPrefixFromFile(VsCurrentProject) & "_", vsCamI, g)
                        End If

                    End If
                Next

                'now look for other tools to import
                For Each tool As ObmeRelInterface.IVisionTool In vsToolList
                    If tool.Type <> ObmeRelInterface.ToolType.VsFinderTemplate Then
                        SelectCamera(tool.camera)
                        If tool.Type = ObmeRelInterface.ToolType.VsFinder Then
                            Dim tFind As Vs.Finder = tool
                            If tFind.IsImported = True Then
                                tool.InitTool(GetPathFromFile(activeProjectFile) & tFind.ImportProjectPrefix & "_", vsCamI, g)
                            Else
                                tool.InitTool(GetPathFromFile(activeProjectFile) & GetProjectPrefixFromFile(VsCurrentProject) & "_", vsCamI, g)
                            End If
                        Else
                            ' Tools other than finders and templates, whether old or new, get the
                            ' imported project's prefix.
                            tool.InitTool(GetPathFromFile(activeProjectFile) & GetProjectPrefixFromFile(activeProjectFile) & "_", vsCamI, g)
                        End If
                    End If
                Next

                ' Template data from the imported project replaces the last template values.
                If Not oActiveProject.TemplateData Is Nothing Then
                    If oActiveProject.TemplateData.Length > 0 Then
                        vsLastTemplateDescription = oActiveProject.TemplateData(0)
                        vsLastTemplateSteps = oActiveProject.TemplateData(1)
                        vsLastPrefix = oActiveProject.TemplateData(2)
                    End If
                End If
            End If

            ' Unlike in vsLoadProject, this call is not guarded, so a failure here goes to the
            ' Catch below.
            vsSelectCamera(1, True, True)
            vsToolDef.VsActivate(ilVisionTools, ilVisionTools)
            vsProcessManager.VsActivate(ilVisionTools, ilVisionTools)
            UpdateTitle()
            UpdateStatus(False)

        Catch ex As Exception
            ' Remote callers get the exception back; local callers see it in a message box.
            If isRemote = True Then
                Throw ex
            Else
                MessageBox.Show(ex.Message, "Error Loading Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try
        ' Hidden and disposed whether or not it was shown.
        status.Hide()
        status.Dispose()

    End Sub
#End Region

End Class
