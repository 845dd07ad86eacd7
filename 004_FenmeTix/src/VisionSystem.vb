' Handles the vision project's file and calibration commands for the main form: loading templates,
' saving or exporting projects and templates, saving and restoring window layouts, opening the
' calibration dialogs, and mapping tool results into robot coordinates. Loading a template
' replaces the shared vsToolList and vsProcessList, initializes each tool against the camera and
' multiplies tool geometry by the camera's millimetre-per-pixel scale. Saving a template divides
' the same geometry by that scale, writes the file, then multiplies it back. Save and export write
' a ProjectDefinitionV2 built from those shared lists, the calibration file list and the last
' template description, steps and prefix, then save each tool beside it.
Option Strict Off
Option Explicit On 

Imports FenmeTix.VsGlobal
Imports ObmeRel
Imports System.IO
Imports vb = Microsoft.VisualBasic

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Activated alongside vsToolDef at the end of every template load so both lists refresh
    ''' against ilVisionTools.
    ''' </summary>
    Private vsProcessManager As Process
    ''' <summary>
    ''' Dereferenced without a null check in vsAreaCalibrate, so it must already hold a dialog
    ''' before that method runs.
    ''' </summary>
    Private calAreaForm As FenmeTix.dlgAreaCalibration
    ''' <summary>
    ''' Dereferenced without a null check in vsRobotCalibrate, so it must already hold a dialog
    ''' before that method runs.
    ''' </summary>
    Private calRobotForm As FenmeTix.dlgRobotCalibration2
    ''' <summary>
    ''' Recreated by vsCameraCalWizard for every calibration type except CameraUpward; its handlers
    ''' are detached before each replacement.
    ''' </summary>
    Private calWizard As dlgCamCalUpward
    ''' <summary>
    ''' Holds the CameraUpward instance of the same dialog type as calWizard, also recreated on each
    ''' wizard run.
    ''' </summary>
    Private calUpwardCamera As dlgCamCalUpward


    ' Sub-routine to load a specified template.
    ' Closes current project if needed.
    ' On exit, update GUI title.
    Private Sub vsLoadTemplate(ByVal projectFile As String)
        ' A modeless status window is shown for the whole load and disposed on every exit path
        ' below.
        Dim sStatus As dlgStatus

        ' The calibration check runs before anything is closed, so answering No leaves the current
        ' project untouched.
        If VsCalType(vsCamNum) = VsCalTypes.VsNone Then
            Dim Msg As String = "The camera is not calibrated.  " & vbCrLf
            Msg &= "It is recommended that you first calibrate the camera" & vbCrLf
            Msg &= "before creating a project or the vision tools position" & vbCrLf
            Msg &= "will be off after calibrating." & vbCrLf & vbCrLf
            Msg &= "Do you want to continue anyway?"

            If MessageBox.Show(Me, Msg, "Warning: Camera not calibrated!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        ' DoEvents lets the status window paint before the blocking load work begins.
        sStatus = New dlgStatus
        sStatus.SetStatus = "Initializing Template" & vbCrLf & "Please Stand By ..."
        sStatus.Owner = Me
        sStatus.Show()
        Application.DoEvents()

        Try


            Dim vsProjectFile As String
            Dim vsGraphics As Graphics
            Dim VsPixelsPerMM() As Double
            Dim vsMMPerPixel() As Double
            Dim vsTemplateData As TemplateDefinition
            Dim vsTool As FenmeTix.ObmeRelInterface.IVisionTool
            Dim vsXScale As Single
            Dim vsYScale As Single
            Dim loadAndCloseSuccess As Boolean

            ' An open or modified project is closed first; vsCloseProject(False) returning False
            ' aborts the load with the current project still in place.
            If VsCurrentProject.Length > 0 Or VsProjectModified Then
                loadAndCloseSuccess = vsCloseProject(False)
                If loadAndCloseSuccess = False Then
                    sStatus.Dispose()
                    Exit Sub
                End If


            End If

            vsTemplateData = New TemplateDefinition()

            ' A non-empty path is loaded directly and marked unmodified, while an empty path shows
            ' the template chooser and marks the result modified, because it becomes a new unsaved
            ' project.
            If projectFile.Length > 0 Then
                vsProjectFile = projectFile
                vsToolList.Clear()
                vsProcessList.Clear()
                VsProjectModified = False
                vsTemplateData = LoadTemplate(vsProjectFile)
                ' A failed load jumps to endLoad with both lists already cleared, so the form
                ' refreshes to an empty project.
                If vsTemplateData Is Nothing Then
                    MessageBox.Show(Me, "Template Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    GoTo endLoad

                End If
                
            Else


                Dim VsTemplateList As New dlgLoadTemplate
                VsTemplateList.Owner = ParentForm
                VsTemplateList.VsFolder = VsAppPath & VsTemplateProjects
                If VsTemplateList.ShowDialog() = DialogResult.OK Then
                    ' The folder and file name are joined with no separator added, so VsFolder
                    ' must end with one.
                    vsProjectFile = VsTemplateList.VsFolder & VsTemplateList.vsFile
                    vsToolList.Clear()
                    vsProcessList.Clear()
                    VsProjectModified = True

                    vsTemplateData = LoadTemplate(vsProjectFile)
                    ' The description, steps and prefix kept here are written back into
                    ' TemplateData by every later save or export.
                    vsLastTemplateDescription = vsTemplateData.Description
                    vsLastTemplateSteps = vsTemplateData.StepList
                    vsLastPrefix = VsTemplateList.vsGetPrefix

                    ' Make sure we were able to load the project file
                    If vsTemplateData Is Nothing Then
                        MessageBox.Show("Template Load Failure", "Error Loading Project File", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                        GoTo endLoad
                    End If
                    ' Here the prefix goes in the last argument, whereas vsRunFinderWizard passes
                    ' it in the first.
                    RunAppWizard("", vsTemplateData.Description, vsTemplateData.StepList, vsLastPrefix)
                Else
                    GoTo endLoad
                End If ' If VsTemplateList.ShowDialog() = DialogResult.OK Then

            End If

            ' From here on the project works on the template's own lists, so later edits to tools
            ' change the objects the template loaded.
            vsToolList = vsTemplateData.VisionToolList
            vsProcessList = vsTemplateData.ProcessList

            vsSelectCamera(1, True, False)

            ' Get the current tool picture box handle
            vsGraphics = vsWindow1.vsPanel.CreateGraphics

            ' The first pass initializes finder-template tools before any other tool and flags
            ' them as needing teaching and allowing training.
            For Each vsTool In vsToolList
                If vsTool.Type = ObmeRelInterface.ToolType.VsFinderTemplate Then
                    VsGlobal.SelectCamera(vsTool.camera)
                    vsTool.InitTool(VsGlobal.GetPathFromFile(vsProjectFile), vsCamI, vsGraphics)
                    Dim vsFinderTemp As Vs.FinderTemplate
                    vsFinderTemp = vsTool
                    vsFinderTemp.isTeachRequired = True
                    vsFinderTemp.IsTrainAllowed = True
                End If
                ' Finder tools get a run area from an image rectangle of three quarters of (frame
                ' size minus one), converted into tool coordinates, with the area centered on half
                ' its own width and height; e.g. a 641-pixel-wide frame gives an image width of
                ' 480 before conversion.
                If vsTool.Type = ObmeRelInterface.ToolType.VsFinder Then
                    Dim vsFinder As Vs.Finder = vsTool
                    Dim vsToolRect As New vbVsToolRect
                    ReDim vsToolRect.dCenter(1)

                    Dim VsImageRect As New vbVsImRect
                    With VsImageRect
                        .iX = 0
                        .iY = 0
                        .iHeight = (vsFrameHeight - 1) * 0.75
                        .iWidth = (vsFrameWidth - 1) * 0.75

                    End With
                    vsCamI.ConvertRect(CamImage.ConvType.iRectToRect, vsToolRect, VsImageRect)
                    vsFinder.VsSetRunAOI(vsToolRect.dWidth / 2, vsToolRect.dHeight / 2, vsToolRect.dWidth, vsToolRect.dHeight)
                End If
            Next


            ' The second pass initializes every remaining tool, so Finder tools receive the run
            ' area set above before InitTool.
            For Each vsTool In vsToolList
                If vsTool.Type <> ObmeRelInterface.ToolType.VsFinderTemplate Then
                    VsGlobal.SelectCamera(vsTool.camera)
                    vsTool.InitTool(VsGlobal.GetPathFromFile(vsProjectFile), vsCamI, vsGraphics)

                End If
            Next

            ReDim VsPixelsPerMM(1)
            ReDim vsMMPerPixel(1)
            ' Only vsMMPerPixel is read after this call, one entry for X and one for Y.
            vsCamI.MMPerPixel(VsPixelsPerMM, vsMMPerPixel)


            ' A zero scale is replaced by 1 so the geometry stays unchanged, and Abs drops any
            ' sign; e.g. values of -0.02 and 0.02 both give a scale of 0.02.
            If CDbl(vsMMPerPixel(0)) <> 0 Then
                vsXScale = Math.Abs(vsMMPerPixel(0))
            Else
                vsXScale = 1 ' avoid divide by zero
            End If

            If CDbl(vsMMPerPixel(1)) <> 0 Then
                vsYScale = Math.Abs(vsMMPerPixel(1))
            Else
                vsYScale = 1 ' avoid divide by zero
            End If


            ' The stored geometry is multiplied by the scale; e.g. a width of 500 at 0.02 becomes
            ' 10. This reverses the division done in vsSaveTemplate.
            For Each vsTool In vsToolList
                With vsTool
                    .width = .width * vsXScale
                    .height = .height * vsYScale
                    ' Tools with entries in RelateiveToolList are placed by their offsets, so only
                    ' relXpos and relYpos are scaled. All other tools scale xPos and yPos instead.
                    If .RelateiveToolList.Count > 0 Then
                        .relXpos = .relXpos * vsXScale
                        .relYpos = .relYpos * vsYScale
                    Else
                        .xPos = .xPos * vsXScale
                        .yPos = .yPos * vsYScale

                    End If

                End With
            Next

' Successful, failed and cancelled loads all pass through this label, so the camera, the tool and
' process lists, the title and the status are refreshed in each case.
endLoad:
            vsSelectCamera(1, True, True)

            vsToolDef.VsActivate(ilVisionTools, ilVisionTools)
            vsProcessManager.VsActivate(ilVisionTools, ilVisionTools)

            UpdateTitle()
            UpdateStatus(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Loading Project", MessageBoxButtons.OK, MessageBoxIcon.Hand)

        End Try

        sStatus.Hide()
        sStatus.Dispose()


    End Sub

#Region "Export Project"
    ' Restore layout configuration from file 
    Private Sub vsLoadLayout(ByVal LayoutName As String)
        ' The layout file is taken from the dialog, not from LayoutName.
        Dim vsFileName As String
        Dim vsStatus As DialogResult

        Try
            OpenFileDialog1.Title = "Load Layout:"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Layout (*.lyt)|*.lyt| All Files(*.*)|*.*"
            vsStatus = OpenFileDialog1.ShowDialog(Me)
            If vsStatus = DialogResult.OK Then
                vsFileName = OpenFileDialog1.FileName
                ' SetProtectionState runs only after a layout loads, and load errors go to the log
                ' file rather than to a message box.
                DWM.LoadLayoutFromFile(vsFileName)
                SetProtectionState()
            End If
        Catch ex As Exception
            Logging.LogFile.WriteLine("Error Loading Layout " & ex.Message)

        End Try


    End Sub


    ' Save layout configuration to file 
    Private Sub vsSaveLayout(ByVal LayoutName As String)
        ' The target file is chosen in the dialog, not taken from LayoutName; save errors are
        ' shown in a message box, unlike load errors.
        Dim Status As DialogResult
        Dim vsFileName As String

        Try
            SaveFileDialog1.Title = "Save Layout"
            SaveFileDialog1.Filter = "Layout (*.lyt)|*.lyt| All Files(*.*)|*.*"
            SaveFileDialog1.CheckPathExists = True

            Status = SaveFileDialog1.ShowDialog(Me)
            If Status = DialogResult.OK Then
                vsFileName = SaveFileDialog1.FileName
                DWM.SaveLayoutToFile(vsFileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Saving Layout", MessageBoxButtons.OK, MessageBoxIcon.Hand)


        End Try

    End Sub
    ''' <summary>
    ''' Writes a copy of the project to a new .pvp file, chosen in the export dialog or, with
    ''' noPrompt, from saveTools and saveCalibration, and then makes that file the current project.
    ''' </summary>
    Private Sub vsExportProject(ByVal projectName As String, ByVal noPrompt As Boolean, ByVal saveTools As Boolean, ByVal saveCalibration As Boolean)
        Dim saveVisionTools As Boolean
        Dim saveCalibrationData As Boolean
        Dim copyCalibrationData As Boolean

        ' A protected project cannot be exported; the title is not updated on this path.
        If VsProjectProtected Then Exit Sub

        ' Calibration files are copied only when the dialog asks for it, so copying never happens
        ' with noPrompt.
        copyCalibrationData = False
        If noPrompt = False Then
            Dim dlgExportProject As New dlgExport
            If dlgExportProject.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            saveVisionTools = dlgExportProject.chkVisionTools.Checked
            saveCalibrationData = dlgExportProject.chkCalibration.Checked
            copyCalibrationData = dlgExportProject.chkCalibrationLinks.Checked
        Else
            saveVisionTools = saveTools
            saveCalibrationData = saveCalibration
        End If


        SaveFileDialog1.Title = "Export vision project:"
        SaveFileDialog1.Filter = "ObmeRel Project (*.pvp)|*.pvp| All Files(*.*)|*.*"
        SaveFileDialog1.CheckPathExists = True
        If projectName.Length = 0 Then
            SaveFileDialog1.FileName = "Untitled"
        Else
            SaveFileDialog1.FileName = projectName
        End If

        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim newVsProjectName As String
            Dim newProject As ProjectDefinitionV2
            Dim visionTool As FenmeTix.ObmeRelInterface.IVisionTool

            newVsProjectName = SaveFileDialog1.FileName
            newProject = New ProjectDefinitionV2

            ' When tools are included, the export shares the live lists rather than copies of
            ' them. Otherwise a single empty ArrayList serves as both the process list and the
            ' tool list.
            If saveVisionTools = True Then
                newProject.ProcessList = vsProcessList
                newProject.VisionToolList = vsToolList

            Else
                'Use empty list
                Dim emptyList As New ArrayList
                newProject.ProcessList = emptyList
                newProject.VisionToolList = emptyList
            End If

            If saveCalibrationData Then
                ' The array is cloned, so rewriting entries to bare file names below leaves
                ' vsCurrentCalFile unchanged.
                newProject.CalFileNameList = CType(vsCurrentCalFile.Clone(), String())
                'Copy the calibration files in the export directory
                Dim projectDirectory As String = getFileNamePath(newVsProjectName)
                'Copy also the calibration files if requested, so the except project points directly to the base calibration data
                If copyCalibrationData Then
                    ' i tracks the position of fileName so the matching entry of the cloned list
                    ' can be overwritten during the loop.
                    Dim i As Integer = 0
                    For Each fileName As String In newProject.CalFileNameList
                        'First, fix the name of the calibration file in the export project
                        newProject.CalFileNameList(i) = getFileName(fileName)
                        ' Only the text before the first dot is kept; e.g. "C:\cal\cam1.cal"
                        ' becomes "cam1.cal" in the list, and cam1.dat and cam1.tmx are copied
                        ' from the calibration directory.
                        Dim splitArray As String()
                        If newProject.CalFileNameList(i) IsNot Nothing Then
                            splitArray = newProject.CalFileNameList(i).Split(".")
                            'Now the calibration file name is fixed, copy the file to the export directory
                            Dim calPath As String = getFileNamePath(fileName)
                            ' A calibration path that begins neither with a backslash nor with a
                            ' drive letter is replaced by the directory of projectName as the
                            ' copy source.
                            If InStr(calPath, "\") <> 1 And InStr(calPath, ":") <> 2 Then
                                calPath = getFileNamePath(projectName)
                            End If

                            Try
                                ' Each copy failure, including an existing target file, is
                                ' swallowed so that the remaining files and the export still
                                ' proceed.
                                File.Copy(calPath & splitArray(0) & ".dat", projectDirectory & splitArray(0) & ".dat")

                            Catch ex As Exception
                            End Try

                            Try
                                File.Copy(calPath & splitArray(0) & ".tmx", projectDirectory & splitArray(0) & ".tmx")
                            Catch ex As Exception
                            End Try
                        End If
                        i = i + 1
                    Next
                End If

            Else
                ' Create an empty list
                Dim emptyList(6) As String
                For i As Integer = 0 To 6
                    emptyList(i) = ""
                Next
                newProject.CalFileNameList = emptyList
            End If

            ' TemplateData always holds three entries: description, steps and prefix, in that
            ' order.
            newProject.TemplateData = New String(2) {}
            newProject.TemplateData(0) = vsLastTemplateDescription
            newProject.TemplateData(1) = vsLastTemplateSteps
            newProject.TemplateData(2) = vsLastPrefix
            ' After this save the export becomes the current project, so later plain saves go to
            ' the exported file.
            SaveProject(newProject, newVsProjectName)
            VsCurrentProject = newVsProjectName

            For Each visionTool In vsToolList
                ' Each tool file is written into the project's directory, named from the project
                ' prefix followed by an underscore.
                visionTool.SaveTool(VsGlobal.GetPathFromFile(newVsProjectName) & VsGlobal.GetProjectPrefixFromFile(newVsProjectName) & "_")


            Next
            VsProjectModified = False
            UpdateStatus(True)
        End If
        ' The title is refreshed even when the save dialog was cancelled.
        UpdateTitle()


    End Sub
    ''' <summary>
    ''' Returns the text after the last backslash or slash; e.g. "a/b\c.cal" gives "c.cal", and a
    ''' string with no separator comes back whole.
    ''' </summary>
    Function getFileName(ByVal inputStr As String) As String
        Try
            Dim returnString As String
            Dim fileNamesArray As String()
            Dim filePathSeparators(1) As Char
            filePathSeparators(0) = "\"
            filePathSeparators(1) = "/"

            fileNamesArray = inputStr.Split(filePathSeparators)
            returnString = fileNamesArray(fileNamesArray.Length - 1)
            Return returnString
        Catch ex As Exception
            Return inputStr
        End Try
    End Function

#End Region

#Region "Save Project"
    ' Write current project to file.
    '
    ' Returns:
    '   None

    Private Sub vsSaveProject(ByVal saveAs As Boolean)
        Dim TempPath As String
        Dim vsTool As FenmeTix.ObmeRelInterface.IVisionTool

        ' A protected project is neither saved nor retitled.
        If VsProjectProtected Then Exit Sub

        ' An unnamed project or Save As asks for a path. Otherwise the current path is overwritten
        ' with the same content.
        If VsCurrentProject.Length = 0 Or saveAs Then

            SaveFileDialog1.Title = "Save vision project:"
            SaveFileDialog1.Filter = "ObmeRel Project (*.pvp)|*.pvp| All Files(*.*)|*.*"
            SaveFileDialog1.CheckPathExists = True

            If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                TempPath = SaveFileDialog1.FileName()

                Dim vsNewProject As New VsGlobal.ProjectDefinitionV2
                vsNewProject.ProcessList = vsProcessList
                vsNewProject.VisionToolList = vsToolList
                ' Unlike the export, the current calibration array itself is stored, not a clone.
                vsNewProject.CalFileNameList = vsCurrentCalFile
                vsNewProject.TemplateData = New String(2) {}
                vsNewProject.TemplateData(0) = vsLastTemplateDescription
                vsNewProject.TemplateData(1) = vsLastTemplateSteps
                vsNewProject.TemplateData(2) = vsLastPrefix
                VsGlobal.SaveProject(vsNewProject, TempPath)
                VsCurrentProject = TempPath


                For Each vsTool In vsToolList
                    ' Tool files take the saved project's directory and prefix followed by "_",
                    ' the same naming the export uses.
                    vsTool.SaveTool(VsGlobal.GetPathFromFile(TempPath) & VsGlobal.GetProjectPrefixFromFile(TempPath) & "_")

                Next


                VsProjectModified = False
                UpdateStatus(True)
            End If

        Else
            ' Saving to the current project writes the same lists and template data as Save As.
            Dim vsNewProject As New VsGlobal.ProjectDefinitionV2
            vsNewProject.ProcessList = vsProcessList
            vsNewProject.VisionToolList = vsToolList
            vsNewProject.CalFileNameList = vsCurrentCalFile
            vsNewProject.TemplateData = New String(2) {}
            vsNewProject.TemplateData(0) = vsLastTemplateDescription
            vsNewProject.TemplateData(1) = vsLastTemplateSteps
            vsNewProject.TemplateData(2) = vsLastPrefix

            VsGlobal.SaveProject(vsNewProject, VsCurrentProject)
            ' The current project path is unchanged on this branch.
            VsCurrentProject = VsCurrentProject

            For Each vsTool In vsToolList
                vsTool.SaveTool(VsGlobal.GetPathFromFile(VsCurrentProject) & VsGlobal.GetProjectPrefixFromFile(VsCurrentProject) & "_")
            Next
            VsProjectModified = False
            UpdateStatus(True)
        End If
        UpdateTitle()


    End Sub

#End Region
#Region "Wizards"


    ' Start running the specified finder wizard
    Private Sub vsRunFinderWizard(ByVal ToolName As String)
        ' Only one finder wizard may run at a time, and VsIsFinderWizard is the guard.
        If VsIsFinderWizard Then
            MessageBox.Show("Wizard Already Active.  Please close wizard and try again.", "Wizard Active", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim vsTemplateSteps As String = Nothing
            Dim vsTemplateDescription As String = Nothing
            Dim vsPrefix As String = Nothing
            ' The prefix, description and steps are filled in by GetFinderWizardInfo for the named
            ' tool and passed on to RunAppWizard.
            VsFinderWizard.GetFinderWizardInfo(ToolName, vsPrefix, vsTemplateDescription, vsTemplateSteps)
            RunAppWizard(vsPrefix, vsTemplateDescription, vsTemplateSteps, "")

        End If

    End Sub

    ''' <summary>
    ''' Writes the current tools and processes as a template whose geometry is divided by the camera
    ''' scale, which vsLoadTemplate multiplies back when loading.
    ''' </summary>
    Private Sub vsSaveTemplate(ByVal saveAs As Boolean)
        Dim dlgSaveTemplateDef As dlgSaveTemplate
        Dim filePath As String
        Dim templateData As TemplateDefinition
        Dim VsPixelsPerMM() As Double
        Dim vsMMPerPixel() As Double
        Dim vsVisionTool As FenmeTix.ObmeRelInterface.IVisionTool
        Dim vsXScale As Single
        Dim vsYScale As Single

        ' Only an unnamed project or Save As can be saved as a template. Otherwise "Name Required"
        ' is shown and nothing is written.
        If VsCurrentProject.Length = 0 Or saveAs Then
            dlgSaveTemplateDef = New dlgSaveTemplate()
            dlgSaveTemplateDef.Owner = Me

            ' The dialog starts from the last file name used by SaveFileDialog1 and from the
            ' description and steps kept from the last template.
            dlgSaveTemplateDef.vsFilePath = SaveFileDialog1.FileName
            dlgSaveTemplateDef.vsTemplateDescription = vsLastTemplateDescription
            dlgSaveTemplateDef.vsTemplateSteps = vsLastTemplateSteps
            If dlgSaveTemplateDef.ShowDialog() = DialogResult.OK Then
                ' Confirming with an empty path returns without saving, and the title is not
                ' refreshed.
                If dlgSaveTemplateDef.vsFilePath = "" Then Exit Sub
                Try
                    filePath = dlgSaveTemplateDef.vsFilePath
                    templateData = New TemplateDefinition
                    templateData.ProcessList = vsProcessList
                    ' The template holds the same tool list as the project, so scaling it below
                    ' changes the live tools.
                    templateData.VisionToolList = vsToolList
                    templateData.Description = dlgSaveTemplateDef.vsTemplateDescription
                    templateData.StepList = dlgSaveTemplateDef.vsTemplateSteps

                    ReDim VsPixelsPerMM(1)
                    ReDim vsMMPerPixel(1)

                    ' Both pixel-per-mm entries are set to 1 before the call; only vsMMPerPixel is
                    ' used afterwards.
                    VsPixelsPerMM(0) = 1
                    VsPixelsPerMM(1) = 1

                    vsCamI.MMPerPixel(VsPixelsPerMM, vsMMPerPixel)

                    vsXScale = Math.Abs(vsMMPerPixel(0))
                    vsYScale = Math.Abs(vsMMPerPixel(1))

                    ' A zero scale falls back to 1, matching vsLoadTemplate, so a save and a later
                    ' load cancel out.
                    If vsXScale = 0 Then vsXScale = 1 ' avoid divide by zero
                    If vsYScale = 0 Then vsYScale = 1 ' avoid divide by zero

                    ' The geometry is divided by the scale before writing; e.g. a width of 10 at
                    ' 0.02 is saved as 500.
                    For Each vsVisionTool In templateData.VisionToolList
                        With vsVisionTool
                            .width = .width / vsXScale
                            .height = .height / vsYScale
                            If .RelateiveToolList.Count > 0 Then
                                .relXpos = .relXpos / vsXScale
                                .relYpos = .relYpos / vsYScale
                            Else
                                .xPos = .xPos / vsXScale
                                .yPos = .yPos / vsYScale
                            End If

                        End With

                    Next


                    VsGlobal.SaveTemplate(templateData, filePath)
                    vsLastTemplateDescription = dlgSaveTemplateDef.vsTemplateDescription
                    vsLastTemplateSteps = dlgSaveTemplateDef.vsTemplateSteps

                    ' The geometry is multiplied back straight after writing so that the live
                    ' tools keep their on-screen sizes and positions.
                    For Each vsVisionTool In templateData.VisionToolList
                        With vsVisionTool
                            .width = .width * vsXScale
                            .height = .height * vsYScale
                            If .RelateiveToolList.Count > 0 Then
                                .relXpos = .relXpos * vsXScale
                                .relYpos = .relYpos * vsYScale
                            Else
                                .xPos = .xPos * vsXScale
                                .yPos = .yPos * vsYScale
                            End If

                        End With

                    Next
                    ' A successful template save clears the modified flag even though the project
                    ' file itself was not written.
                    VsProjectModified = False
                    UpdateStatus(True)
                Catch ex As Exception
                    MessageBox.Show("Creating Application Template Failed." & ex.Message, "Save Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else
            MessageBox.Show("Name Required", "Not Supported", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        UpdateTitle()
    End Sub

#End Region


#Region "Calibratehack"
    ' Create tool and display area calibration form.
    ' Parameters:
    '   None
    '
    ' Returns
    '   None
    Private Sub vsAreaCalibrate()

        ' The calibrate layout is set before the tool is created.
        SetLayout(ModuleGlobal.PVOperationMode.Calibrate)

        ' VsCreateTool is expected to leave an area calibration tool in vsCurrentTool; the CType
        ' below throws if it holds any other kind.
        VsCreateTool("", ObmeRelInterface.ToolType.VsAreaCalibration, False)

        calAreaForm.Owner = Me
        ' The steps are reset only when the form is hidden, so calling this again while it is open
        ' keeps the current progress.
        If Not (calAreaForm.Visible) Then
            calAreaForm.vsResetSteps()
        End If
        calAreaForm.Show()

        Dim x As FenmeTix.ObmeRelInterface.IVisionTool
        x = CType(vsCurrentTool, Vs.AreaCalibration)
        calAreaForm.vsSetForm(x)

    End Sub


    ''' <summary>
    ''' Opens a fresh calibration dialog for the requested type, with CameraUpward going to
    ''' calUpwardCamera and every other type to calWizard, and attaches the robot calibration tool
    ''' to it.
    ''' </summary>
    Private Sub vsCameraCalWizard(ByVal calType As Vs.RobotCalibration.CalType)

        SetLayout(ModuleGlobal.PVOperationMode.Calibrate)


        ' Handlers are detached from the previous dialogs before new ones replace them, so the old
        ' instances no longer call VsCalClosingEvent or VsToolChangedEvent.
        If calWizard IsNot Nothing Then

            RemoveHandler calWizard.isClosing, AddressOf VsCalClosingEvent
            RemoveHandler calWizard.vsToolChanged, AddressOf VsToolChangedEvent
        End If

        If calUpwardCamera IsNot Nothing Then
            RemoveHandler calUpwardCamera.isClosing, AddressOf VsCalClosingEvent
            RemoveHandler calUpwardCamera.vsToolChanged, AddressOf VsToolChangedEvent
        End If
        If calType = Vs.RobotCalibration.CalType.CameraUpward Then
            calUpwardCamera = New dlgCamCalUpward
            AddHandler calUpwardCamera.isClosing, AddressOf VsCalClosingEvent
            AddHandler calUpwardCamera.vsToolChanged, AddressOf VsToolChangedEvent
        Else
            calWizard = New dlgCamCalUpward
            AddHandler calWizard.isClosing, AddressOf VsCalClosingEvent
            AddHandler calWizard.vsToolChanged, AddressOf VsToolChangedEvent
        End If

        ' The zoom lock is turned on and the menu check mark is synchronized before the
        ' calibration tool is created.
        vsZoomLock = True
        ZoomAutoMenuItem.Checked = vsZoomLock
        VsAutoZoomLock()

        VsCreateTool("", ObmeRelInterface.ToolType.VsRobotCalibration, False)

        Select Case calType
            Case Vs.RobotCalibration.CalType.CameraUpward
                calUpwardCamera.Owner = Me
            Case Else
                calWizard.Owner = Me
        End Select

        ' The jog window is activated and its communication initialized before the dialog is
        ' shown, so the robot can be jogged during calibration.
        twJog.Activate()
        vsJog.GplInitComm(GPLCOMM)
        vsJog.GplRefresh()
        Select Case calType
            Case Vs.RobotCalibration.CalType.CameraUpward
                calUpwardCamera.Show()
                ' The dialog is centered on the main form after Show, with its width used in both
                ' the X and Y offsets.
                calUpwardCamera.Location = New Point(Me.Location.X + Me.Width / 2 - calUpwardCamera.Width / 2, Me.Location.Y + Me.Height / 2 - calUpwardCamera.Width / 2)
            Case Else
                calWizard.Show()
                calWizard.Location = New Point(Me.Location.X + Me.Width / 2 - calWizard.Width / 2, Me.Location.Y + Me.Height / 2 - calWizard.Width / 2)
        End Select


        Dim x As FenmeTix.ObmeRelInterface.IVisionTool
        ' Only calWizard receives SetCalMode, so the CameraUpward dialog runs without a mode being
        ' set.
        x = CType(vsCurrentTool, Vs.RobotCalibration)
        Select Case calType
            Case Vs.RobotCalibration.CalType.CameraUpward
                calUpwardCamera.vsSetForm(x)
            Case Else
                calWizard.vsSetForm(x)
                calWizard.SetCalMode(calType)
        End Select

        UpdateStatus(False)

    End Sub

    ' Create tool and display robot calibration form.
    ' Parameters:
    '   None
    '
    ' Returns
    '   None

    Private Sub vsRobotCalibrate()

        ' The same robot calibration tool type is created as in vsCameraCalWizard, but it is shown
        ' in calRobotForm.
        SetLayout(ModuleGlobal.PVOperationMode.Calibrate)


        VsCreateTool("", ObmeRelInterface.ToolType.VsRobotCalibration, False)

        calRobotForm.Owner = Me
        ' As with area calibration, the steps are reset only when the form is not already visible.
        If Not (calRobotForm.Visible) Then
            calRobotForm.vsResetSteps()
        End If

        twJog.Activate()
        vsJog.GplInitComm(GPLCOMM)
        vsJog.GplRefresh()
        calRobotForm.Show()
        calRobotForm.Location = New Point(Me.Location.X + Me.Width / 2 - calRobotForm.Width / 2, Me.Location.Y + Me.Height / 2 - calRobotForm.Width / 2)

        Dim x As FenmeTix.ObmeRelInterface.IVisionTool
        x = CType(vsCurrentTool, Vs.RobotCalibration)
        calRobotForm.vsSetForm(x)

    End Sub

    ''' <summary>
    ''' Fills the robot position fields of each result of VsTool. For uncalibrated, camera-only and
    ''' manual cameras the vision position is copied with Z set to 0; for other calibration types
    ''' the position goes through the robot calibration transform.
    ''' </summary>
    Private Sub VsVisionToRobotCoord(ByRef VsTool As ObmeRelInterface.IVisionTool)
        Dim vsResult As New Vs.VisionResult

        Dim vsNewResult As Vs.VisionResult
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Theta As Double
        Dim cam As Integer
        Dim vsXY As Double()
        Dim vsTheta As Double()
        Dim vsRobXY As Double()
        Dim vsRobTheta As Double()

        ' A tool with no results object is left unchanged.
        If VsTool.Results Is Nothing Then Exit Sub
        cam = VsTool.camera

        For Each vsResult In VsTool.Results.Results
            Select Case VsCalType(cam)
                ' These calibration types have no vision-to-robot transform, so the robot position
                ' equals the vision position.
                Case VsCalTypes.VsCameraOnly, VsCalTypes.VsManual, VsCalTypes.VsNone

                    X = vsResult.Xpos
                    Y = vsResult.Ypos
                    Z = 0.0
                    Theta = vsResult.Theta
                Case Else
                    ' The transform takes three-element arrays for the position and for the
                    ' angles, with Z and the unused angle entries left at 0.
                    vsXY = New Double(2) {}
                    vsTheta = New Double(2) {}
                    vsRobXY = New Double(2) {}
                    vsRobTheta = New Double(2) {}

                    vsXY(0) = vsResult.Xpos ' xpos
                    vsXY(1) = vsResult.Ypos ' ypos
                    vsXY(2) = 0 ' zpos

                    vsTheta(0) = vsResult.Theta ' xtheta


                    ' VisionToRobotTrans of the tool's own camera calibration maps vsXY and
                    ' vsTheta into vsRobXY and vsRobTheta.
                    VsGlobal.vsRobotCalibI(cam).TransLoc(VsGlobal.vsRobotCalibI(cam).VisionToRobotTrans, vsXY, vsTheta, vsRobXY, vsRobTheta)

                    X = vsRobXY(0) ' xpos
                    Y = vsRobXY(1) ' ypos
                    Z = vsRobXY(2) ' zpos

                    ' The robot angle is read from index 2 of the output, even though the vision
                    ' angle went into index 0.
                    Theta = vsRobTheta(2) ' theta

            End Select
            vsNewResult = vsResult
            vsNewResult.RobXPos = X
            vsNewResult.RobYPos = Y
            vsNewResult.RobZPos = Z
            ' Yaw and pitch are always written as 0, and the angle is stored as roll.
            vsNewResult.RobYawPos = 0 ' not supported yet
            vsNewResult.RobPitchPos = 0 ' not supported yet
            vsNewResult.RobRollPos = Theta

        Next
    End Sub

#End Region


End Class
