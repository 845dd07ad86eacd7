' Code for a finder vision tool, exposed to a property grid. Its settings live in shared slot
' arrays (iOpr, iIns, sIns, sOpr, sSize), and its templates are kept twice: as FinderTemplate
' objects in Templates and as ObmeRel.FTemplate entries in pvTemplates, with iOpr(1) holding their
' count. Setting Plan rebuilds pvTemplates from Templates, replaces the finder in b and copies the
' planned minimum scores back into each template. VsAddTemplate and VsRemoveTemplate keep the two
' lists and iOpr(1) in step. Result properties read the shared Results object, and ResultSelect
' and InspectionTest write the inspection status and actual value into iIns(2) and sIns(2).
Imports ObmeRel
Imports System.IO
Imports System.IO.Ports
Imports TcpGplEdit
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Security.Permissions
Imports ActiproSoftware.UIStudio.Dock
Imports ActiproSoftware.Products.Docking
Imports ActiproSoftware.Products.Docking.Controls
Imports System.ComponentModel
Partial Public Class Vs


#Region "Finder"
    Partial Public Class Finder
        Implements FenmeTix.ObmeRelInterface.IVisionTool
#Region "Properties"


#Region "1. Task Operation"


        ''' <summary>
        ''' Setting True runs the planning sequence, and setting False does nothing. The getter has
        ''' no body, so it returns the Boolean default.
        ''' </summary>
        <Category("3. Operation"), Browsable(True), DefaultValue(False), Description("If set to true will Plan the current finder tool")> Public Property Plan() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)
                Try
                    ' Each template is processed in edit mode and its plan flag is cleared. Its
                    ' VisionTemplate goes into pvTemplates in the same order as Templates, so slot
                    ' ix matches list position ix. An empty Templates gives ReDim(-1), which is an
                    ' empty array.
                    If value Then

                        pvTemplates = Nothing
                        ReDim pvTemplates(Templates.Count - 1)
                        Dim ix As Integer = 0
                        For Each tmp As FinderTemplate In Templates
                            tmp.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)
                            tmp.isPlanRequired = False
                            pvTemplates(ix) = tmp.VisionTemplate
                            ix += 1
                        Next
                        ' The tool rectangle takes the tool's own centre, size and angle. The old
                        ' b is disposed before the new finder is built from the camera image, the
                        ' template count in iOpr(1) and the fresh pvTemplates array.
                        Dim ToolRect As ObmeRel.vbVsToolRect

                        ToolRect.dCenter = New Double(1) {}
                        ToolRect.dCenter(0) = xPos
                        ToolRect.dCenter(1) = yPos
                        ToolRect.dWidth = width
                        ToolRect.dHeight = height
                        ToolRect.dAngle = angle
                        b.Dispose()
                        b = New ObmeRel.Finder(obCamImage.oCamImage, ToolRect, iOpr(1), pvTemplates)
                        ix = 0

                        ' The minimum scores are read back only after the new finder has been
                        ' built from pvTemplates. The same index order as the first loop pairs
                        ' each FinderTemplate with its own entry.
                        For Each tmp As FinderTemplate In Templates
                            tmp.ScoreHiResMin = CSng(pvTemplates(ix).dHiResMinScore)
                            tmp.ScoreLoResMin = CSng(pvTemplates(ix).dLoResMinScore)
                            ix += 1
                        Next
                        b.tToolRect = ToolRect
                        b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_DETAILS

                    End If
                Catch ex As Exception
                    ' Any failure in the steps above lands here. b may already be disposed
                    ' or replaced at that point.
                    MessageBox.Show("A critical exception has occured during planning of this template." + vbCrLf + " You will need to retrain template '" + oStr(0) + "'", "Template Planning Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End Set
        End Property
        ''' <summary>
        ''' Reads and writes go straight to b, so b must exist before either accessor is used.
        ''' </summary>
        <Category("3. Operation"), Browsable(False), DefaultValue(0), Description("Number of items to attempt to locate.")> Public Property LocateNumberofMatches() As Integer
            Get
                Return b.iMatchesToFind
            End Get
            Set(ByVal value As Integer)
                b.iMatchesToFind = value
            End Set
        End Property
        ''' <summary>
        ''' iOpr(8) holds this value. The constructor sets it to 0.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(0), Description("Percentage the object is allowed to be clipped with respect to the Finders AOI.")> Public Property PercentageClipped() As Integer
            Get
                Return iOpr(8)
            End Get
            Set(ByVal value As Integer)
                iOpr(8) = value
            End Set
        End Property
        ''' <summary>
        ''' Setting the count also resizes pvTemplates with ReDim Preserve. Existing entries are
        ''' kept, and the upper bound becomes value, so the array length is value + 1.
        ''' </summary>
        <Browsable(False), [ReadOnly](True), DefaultValue(0), Category("3. Operation"), Description("Number of Object Locator Templates that the Finder tool can use")> Public Property NumberOfTemplates() As Integer
            Get
                Return iOpr(1)
            End Get
            Set(ByVal value As Integer)
                iOpr(1) = value
                ReDim Preserve pvTemplates(value)
            End Set
        End Property
        ''' <summary>
        ''' Out-of-range values are dropped silently and the previous index is kept. For example,
        ''' with two entries in pvTemplates, only 0 and 1 are stored. Both comparisons are evaluated
        ''' because And does not short-circuit, but both are always safe to evaluate.
        ''' </summary>
        <Category("3. Operation"), Browsable(False), DefaultValue(0), Description("Selected Template Index")> Public Property TemplateIndex() As Integer
            Get
                Return iOpr(2)
            End Get
            Set(ByVal value As Integer)
                If value <= pvTemplates.Length - 1 And value >= 0 Then
                    iOpr(2) = value
                End If
            End Set
        End Property
        <Category("3. Operation"), Browsable(False), DefaultValue(False), Description("Show Selected Template if True")> Public Property TemplateShow() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)
                ' Any set bit in the low 16 bits of the selected template's result flags blocks
                ' the display. For example, flags &H10000 pass this test and &H10002 do not.
                If value Then
                    If (CInt(pvTemplates(iOpr(2)).iResultFlags) And &HFFFF) <> 0 Then
                        MessageBox.Show("Finder Template is not defined or trained." + vbCrLf + pvTemplates(iOpr(2)).iResultFlags.ToString(), "Error Displaying Template", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' The backup buffer is created to match the camera image's colour mode. It
                        ' must exist before PerformImageBackRestore copies the live frame into it.
                        If IsCameraColor(vsCamI) Then
                            vsCamImageBackup = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0L, vsFrameWidth, vsFrameHeight, CType(3, ObmeRel.CamImage.ImageBufType), CType(65536, ObmeRel.CamImage.ImagePixelSize), -1)
                        Else
                            vsCamImageBackup = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0L, vsFrameWidth, vsFrameHeight, CType(1, ObmeRel.CamImage.ImageBufType), CType(65536, ObmeRel.CamImage.ImagePixelSize), -1)
                        End If
                        ' The live frame is saved first so it can be restored after the template
                        ' has been drawn and the dialog has closed.
                        PerformImageBackRestore(PVMode.BackupImage)
                        pvTemplates(iOpr(2)).ShowFTemplate()
                        vsEnv.Display(vsCamI.oCamImage, 0, -1)
                        Dim templateImage() As Byte
                        Dim templateMask(,) As Byte
                        Dim dlg As dlgShowTemplate
                        Dim points2, points1 As Integer
                        Dim templateRect As System.Drawing.Rectangle
                        Dim firstTemplate As FinderTemplate
                        ' The displayed image is written to ShowTemplate.bmp under AppDir. A
                        ' failed save only shows a warning, and the dialog still opens.
                        Dim imageStore As New ObmeRel.LoadStoreImage
                        imageStore.pcFileName = AppDir + "\ShowTemplate.bmp"
                        If imageStore.SaveImageData(vsCamI.oCamImage) <> 0 Then
                            MessageBox.Show("Failed to save iamge file ", "Error Saving File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        ' The three point counts are passed as last indices, which is why 1 is
                        ' subtracted from each.
                        Dim points0 As Integer = pvTemplates(iOpr(2)).iNPoints(0) - 1
                        points1 = pvTemplates(iOpr(2)).iNPoints(1) - 1
                        points2 = pvTemplates(iOpr(2)).iNPoints(2) - 1
                        templateMask = pvTemplates(iOpr(2)).pbMask
                        dlg = New dlgShowTemplate
                        templateRect = New System.Drawing.Rectangle
                        Dim readRect As ObmeRel.vbVsToolRect
                        readRect = New ObmeRel.vbVsToolRect
                        readRect.dCenter = New Double(1) {}
                        firstTemplate = Templates(0)
                        ' The read size comes from the shown template's pixel rectangle.
                        templateRect.Width = CInt(pvTemplates(iOpr(2)).tPixelRect.dWidth)
                        templateRect.Height = CInt(pvTemplates(iOpr(2)).tPixelRect.dHeight)
                        ' The centre is offset by half a pixel and the size reduced by one so the
                        ' read covers pixels 0 to W-1. For example, a width of 64 gives a centre
                        ' of 31.5 and a dWidth of 63.
                        readRect.dCenter(0) = templateRect.Width / 2 - 0.5
                        readRect.dCenter(1) = templateRect.Height / 2 - 0.5
                        readRect.dAngle = 0
                        readRect.dWidth = templateRect.Width - 1
                        readRect.dHeight = templateRect.Height - 1
                        ' A VB array bound is its upper index, so the buffer holds Width*Height+1
                        ' bytes.
                        templateImage = New Byte(templateRect.Width * templateRect.Height) {}
                        obCamImage.ReadRect(readRect, 1, templateImage)
                        dlg.GPLPlotData(pvTemplates(iOpr(2)).iUsedPoints, templateImage, templateMask, templateRect.Width - 1, templateRect.Height - 1, points0, points1, points2)
                        dlg.ShowDialog()
                        ' After the modal dialog closes, the saved frame is copied back and
                        ' redisplayed, which removes the template drawing.
                        PerformImageBackRestore(PVMode.RestoreImage)
                        vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    End If
                End If
            End Set
        End Property
        <Category("3. Operation"), Browsable(False), DefaultValue(False), Description("Edit Mask Template if True")> Public Property TemplateEdit() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)
                ' Only Templates(0) is edited here, whatever TemplateIndex selects.
                If value Then
                    vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    Dim templateImage() As Byte
                    Dim templateMask(,) As Byte = Nothing
                    Dim dlg As New dlgEditTemplate
                    Dim row, col As Integer
                    Dim templateRect As New System.Drawing.Rectangle
                    Dim firstTemplate As FinderTemplate
                    Dim readRect As New ObmeRel.vbVsToolRect
                    readRect.dCenter = New Double(1) {}
                    firstTemplate = Templates(0)
                    ' The first template's area is converted to image coordinates without scaling.
                    ' The read rectangle is centred on it; for example, X 10 and Width 40 give a
                    ' centre x of 30.
                    templateRect = RectangleVis2PCIgnoreScale(firstTemplate.xPos, firstTemplate.yPos, firstTemplate.width, firstTemplate.height)
                    readRect.dCenter(0) = templateRect.X + templateRect.Width / 2
                    readRect.dCenter(1) = templateRect.Y + templateRect.Height / 2
                    readRect.dAngle = 0
                    readRect.dWidth = templateRect.Width
                    readRect.dHeight = templateRect.Height
                    templateImage = New Byte(templateRect.Width * templateRect.Height) {}
                    obCamImage.ReadRect(readRect, 1, templateImage)
                    firstTemplate.GPLGetBMask(templateMask)
                    ' A missing or empty mask is replaced with a blank one. Because of VB bounds
                    ' it gets Height+1 rows and Width+1 columns.
                    If templateMask Is Nothing Then
                        ReDim templateMask(templateRect.Height, templateRect.Width)
                    End If
                    If templateMask.Length = 0 Then
                        ReDim templateMask(templateRect.Height, templateRect.Width)
                    End If
                    Dim maskValue As Integer
                    ' Every cell inside the rectangle is probed. The first out-of-range access
                    ' resizes the mask to Height by Width, and GoTo skips the remaining probes.
                    For row = 0 To templateRect.Height - 1
                        For col = 0 To templateRect.Width - 1
                            Try
                                maskValue = templateMask(row, col)
                            Catch ex As Exception
                                templateMask = ResizeByteArray(templateMask, templateRect.Height, templateRect.Width)
                                GoTo MaskChecked
                            End Try
                        Next
                    Next
MaskChecked:
                    dlg.GPLInitData(templateImage, templateMask, templateRect.Width, templateRect.Height)
                    ' The edited mask is written back only when the dialog returns OK. Cancelling
                    ' leaves the template's mask unchanged.
                    If dlg.ShowDialog() = DialogResult.OK Then
                        Dim editedMask(,) As Byte = Nothing
                        dlg.GplGetMask(editedMask)
                        firstTemplate.GPLSetBMask(editedMask)
                    End If
                End If
            End Set
        End Property
        <Category("3A. Advanced Operation"), Browsable(True), DefaultValue(0), Description("Max time to allow finder to locate in msec")> Public Property MaxRecognitionTime() As Single
            Get
                Return sOpr(1)
            End Get
            Set(ByVal value As Single)
                ' Zero and negative values are not stored, so sOpr(1) keeps its previous value.
                If value > 0 Then
                    sOpr(1) = value
                Else
                    value = 10000
                End If
            End Set
        End Property
        <Category("3A. Advanced Operation"), Browsable(True), DefaultValue(-1), Description("Max Finds per finder.  Used for repeat finders.")> Public Property MaxFinds() As Integer
            Get
                Return iOpr(11)
            End Get
            Set(ByVal value As Integer)
                ' A value of 0 is stored as -1, the same value the constructor uses.
                If value = 0 Then value = -1
                iOpr(11) = value
            End Set
        End Property
        <Category("3A. Advanced Operation"), Browsable(False), DefaultValue(False), Description("Debug Display To Console")> Public Property OutputToConsole() As Boolean
            Get
                Return DebugConsole
            End Get
            Set(ByVal value As Boolean)
                DebugConsole = value
            End Set
        End Property
        <Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0), Description("Finder Operation Mode")> Public Property FinderMode() As FOperationMode
            Get
                ' Reading the mode has side effects. If any template still needs teaching, the
                ' mode is forced to 1 and the results are cleared.
                For Each tmp As FinderTemplate In obTemplates
                    If tmp.isTeachRequired Then
                        oOperationMode = 1
                        Results.Results.Clear()
                        Exit For
                    End If
                Next
                Return oOperationMode
            End Get
            Set(ByVal value As FOperationMode)
                oOperationMode = value
                ' FIND blocks training on every template. TRAIN allows it and clears the results.
                ' Any other value stores 0.
                Select Case value
                    Case FOperationMode.FIND
                        For Each fTmp As FinderTemplate In obTemplates
                            fTmp.IsTrainAllowed = False
                        Next
                    Case FOperationMode.TRAIN
                        For Each fTmp As FinderTemplate In obTemplates
                            fTmp.IsTrainAllowed = True
                        Next
                        Results.Results.Clear()
                    Case Else
                        oOperationMode = 0
                End Select
            End Set
        End Property
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Type")> Public Property InspectType() As FInspectType
            Get
                Return iIns(0)
            End Get
            Set(ByVal value As FInspectType)
                iIns(0) = value
            End Set
        End Property
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Label")> Public Property InspectLabel() As FenmeTix.ObmeRelInterface.InspectLabelType
            Get
                Return iIns(1)
            End Get
            Set(ByVal value As FenmeTix.ObmeRelInterface.InspectLabelType)
                iIns(1) = value
            End Set
        End Property
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Status")> Public ReadOnly Property InspectPassed() As String
            Get
                ' An inspect type of 0 means no inspection. Otherwise a status of 0 is a pass and
                ' anything else is a fail; InspectionTest writes -1.
                If iIns(0) = 0 Then Return "N/A"
                If iIns(2) = 0 Then Return "Pass"
                Return "Fail"
            End Get
        End Property
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Actual Result")> Public ReadOnly Property InspectActual() As String
            Get
                Return sIns(2)
            End Get
        End Property
        <Category("5. Results Settings"), Browsable(True), DefaultValue(False), Description("Display template detailed graphics overlay")> Public Property ShowResultTemplateGraphics() As Boolean
            Get
                Return iOpr(3) <> 0
            End Get
            Set(ByVal Value As Boolean)
                ' VB converts True to -1, and the getter treats any non-zero value as True.
                iOpr(3) = Value
            End Set
        End Property
        <Category("5. Results Settings"), Browsable(True), DefaultValue(False), Description("Display template score if possible.  Inspection details will override the display of the score.")> Public Property ShowResultTemplateScore() As Boolean
            Get
                Return iOpr(4) <> 0
            End Get
            Set(ByVal Value As Boolean)
                iOpr(4) = Value
            End Set
        End Property

#End Region
#Region "2. Results"
        <Category("5. Results Settings"), Description("Select Result"), DefaultValue(0)> Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                ' After the selection changes, the stored status and actual value are refreshed
                ' from the newly selected result. Inspect types not listed leave sIns(2)
                ' unchanged.
                Results.ResultSelect = Value
                iIns(2) = Results.ResultInspectStatus

                Select Case InspectType
                    Case FInspectType.RESULT_ANGLE
                        sIns(2) = ResultAngle
                    Case FInspectType.RESULT_ID
                        sIns(2) = Results.ObjectID
                    Case FInspectType.RESULT_SCORE
                        sIns(2) = ResultScore
                End Select
            End Set
        End Property
        <Category("6. Results"), Description("Amount of time the last execution took."), DefaultValue(0)> Public ReadOnly Property ResultRecognitionTime() As Single
            Get
                Return Results.ResultsData(3)
            End Get
        End Property
        <Category("6. Results"), Description("For repeat Finders this is the finder index that was used to locate the object."), DefaultValue(0)> Public ReadOnly Property ResultObjectID() As Integer
            Get
                Return Results.ResultsData(4)
            End Get
        End Property
        <Category("6. Results"), Description("X position of selected result"), DefaultValue(0)> Public ReadOnly Property ResultXPos() As Single
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <Category("6. Results"), Description("Y position of selected result"), DefaultValue(0)> Public ReadOnly Property ResultYPos() As Single
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <Category("6. Results"), Description("Angle of selected result"), DefaultValue(0)> Public ReadOnly Property ResultAngle() As Single
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <Category("6. Results"), Description("Number of results available"), DefaultValue(0)> Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property
        <Category("6. Results"), [ReadOnly](True), Browsable(False), DefaultValue(0), Description("Result Status")> Public ReadOnly Property ResultSelectStatus() As Integer
            Get
                Return Results.ResultErrorCode
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Object Error Code")> Public ReadOnly Property ResultErrorCode() As String
            Get
                If Results.ResultCount <> 0 Then
                    ' When results exist, the error code is shown as an ErrorCodes name or as a
                    ' ResultFlags name. With no results, the low 16 bits of b's flags are returned
                    ' as a number; for example, &H10004 gives "4".
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                    Dim ft As ObmeRel.Finder.ResultFlags = Results.ResultErrorCode
                    Return ft.ToString
                Else
                    Return (CInt(b.iResultFlags) And &HFFFF)
                End If
            End Get
        End Property
        <Category("6. Results"), Description("Result Score"), DefaultValue(0)> Public ReadOnly Property ResultScore() As Single
            Get
                Return Results.ResultsData(0)
            End Get
        End Property
        <Category("6. Results"), Description("Result Scale X"), DefaultValue(0)> Public ReadOnly Property ResultScaleX() As Single
            Get
                Return Results.ResultsData(1)
            End Get
        End Property
        <Category("6. Results"), Description("Result Scale Y"), DefaultValue(0)> Public ReadOnly Property ResultScaleY() As Single
            Get
                Return Results.ResultsData(2)
            End Get
        End Property

#End Region
#End Region
#Region "Properties"

#End Region
#Region "Methods Not Displayed"

        ''' <summary>
        ''' This replaces one pvTemplates slot only. Templates and iOpr(1) are left unchanged, and
        ''' an index outside the array throws.
        ''' </summary>
        Public Function SetTemplate(ByVal TemplateObject As ObmeRel.FTemplate, ByVal TemplateIndex As Integer) As Integer
            pvTemplates(TemplateIndex) = TemplateObject
        End Function
        ''' <summary>
        ''' The three arrays are parallel, one entry per button for indices 0 to 3. All four buttons
        ''' start enabled with the default control colour.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(3)
            ReDim oButtonEnabled(3)
            ReDim oButtonColor(3)

            oButtonNames(0) = "Training Required"
            oButtonEnabled(0) = True
            oButtonColor(0) = System.Drawing.SystemColors.Control

            oButtonNames(1) = "Show Template"
            oButtonEnabled(1) = True
            oButtonColor(1) = System.Drawing.SystemColors.Control

            oButtonNames(2) = "Load Original Image"
            oButtonEnabled(2) = True
            oButtonColor(2) = System.Drawing.SystemColors.Control

            oButtonNames(3) = "Switch To Template Settings"
            oButtonEnabled(3) = True
            oButtonColor(3) = System.Drawing.SystemColors.Control


        End Sub



#End Region
#Region "G. Template Training Functions"


#End Region
#Region "H. Results"

#End Region
#Region "Members"
        ''' <summary>
        ''' The list is exposed as the same object, not a copy. Setting it leaves pvTemplates and
        ''' iOpr(1) unchanged.
        ''' </summary>
        <Browsable(False)> Public Property Templates() As ArrayList
            Get
                Return obTemplates
            End Get
            Set(ByVal value As ArrayList)
                obTemplates = value
            End Set
        End Property

        Dim obRec As New vbVsToolRect
#End Region
#Region "Init Constructor"
        ''' <summary>
        ''' The tool starts with exactly one template, so iOpr(1) is set to 1 to match pvTemplates.
        ''' </summary>
        Public Sub New(ByRef camImage As CamImage, ByRef GraphicObj As Graphics, ByRef FTemplate As FinderTemplate)

            iOpr(0) = vsCamNum

            obCamImage = camImage
            ' The current time string becomes the initial name.
            Name = CStr(Now)

            ShowResults = ObmeRelInterface.VsResultType.FRAME
            maxResults = -1
            obTemplates.Add(FTemplate)
            Dim obTemplate() As ObmeRel.FTemplate = Nothing
            ReDim obTemplate(0)
            obTemplate(0) = FTemplate.VisionTemplate


            pvTemplates = obTemplate

            ' The search area is centred in the frame. For example, a 640x480 frame gives a centre
            ' of (320, 240), a width of about 426.7 and a height of 400.
            Dim locateRect As ObmeRel.vbVsToolRect
            locateRect.dCenter = New Double(1) {}
            locateRect.dCenter(0) = vsFrameWidth / 2
            locateRect.dCenter(1) = vsFrameHeight / 2
            locateRect.dWidth = vsFrameWidth / 1.5
            locateRect.dHeight = vsFrameHeight / 1.2
            locateRect.dAngle = 0

            ShowResultTemplateScore = True
            ' Creating the finder and setting its defaults sit in a Try. A failure only shows the
            ' message, and construction continues.
            Try
                b = New ObmeRel.Finder
                b.iPercentClipped = 0
                PercentageClipped = 0
                MaxRecognitionTime = 10000
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            b.tToolRect = locateRect
            b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_DETAILS

            camImage.EraseToolGraphics(camImage.oCamImage)

            iOpr(1) = 1
            MaxFinds = -1

            eGraphic = GraphicObj
            InitButtons()

        End Sub
#End Region
#Region "Methods"
        ''' <summary>
        ''' Copies the whole camera image into vsCamImageBackup, or back from it.
        ''' </summary>
        Private Sub PerformImageBackRestore(ByVal Mode As PVMode)
            ' The rectangle covers the whole frame and is converted into a tool rectangle for the
            ' copy. Each Copy object is disposed straight after DoIt.
            Dim tR As New ObmeRel.vbVsImRect
            Dim tR1 As ObmeRel.vbVsToolRect
            tR1.dCenter = New Double(1) {}
            tR.iWidth = vsFrameWidth : tR.iHeight = vsFrameHeight
            vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CPV_RECTTOVBRECT, tR1, tR)
            Select Case Mode
                Case PVMode.BackupImage
                    With New ObmeRel.Copy(vsCamI.oCamImage, -1, tR1, 0, vsCamImageBackup.oCamImage)
                        .DoIt()
                        .Dispose()
                    End With
                Case PVMode.RestoreImage
                    With New ObmeRel.Copy(vsCamImageBackup.oCamImage, -1, tR1, 0, vsCamI.oCamImage)
                        .DoIt()
                        .Dispose()
                    End With
            End Select
        End Sub
        Private Sub InspectionTest(ByRef vsResult As VisionResult)
            Try
                ' The actual value is reset before the selected inspect type fills it in.
                sIns(2) = 0  'default value

                Select Case iIns(0)
                    Case FInspectType.RESULT_ANGLE
                        Dim indexTheta As Single = vsResult.Theta
                        sIns(2) = indexTheta
                        ' Values outside InspectMin..InspectMax set the status to -1, and in-range
                        ' values leave the status as it was. For example, a score of 0.6 with
                        ' InspectMin 0.7 fails.
                        If indexTheta > InspectMax Or indexTheta < InspectMin Then vsResult.InspectStatus = -1
                    Case FInspectType.RESULT_ID
                        Dim Index As Single = vsResult.ObjectID
                        sIns(2) = Index
                        If Index > InspectMax Or Index < InspectMin Then vsResult.InspectStatus = -1

                    Case FInspectType.RESULT_SCORE
                        Dim score As Single = vsResult.sData(0)
                        sIns(2) = score
                        If score > InspectMax Or score < InspectMin Then vsResult.InspectStatus = -1
                End Select
                ' The status and actual value are mirrored into iIns(2), sIns(2) and the result so
                ' that InspectPassed and InspectActual show them.
                iIns(2) = vsResult.InspectStatus

                vsResult.InspectActual = sIns(2)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        Public Sub VsAddTemplate(ByRef FTemplate As FinderTemplate)
            obTemplates.Add(FTemplate)
            ' The array grows by one and the new template is appended. For example, length 2
            ' becomes 3 and the new entry goes at index 2. iOpr(1) then equals the array length.
            ReDim Preserve pvTemplates(pvTemplates.Length)
            pvTemplates(pvTemplates.Length - 1) = FTemplate.VisionTemplate
            iOpr(1) = pvTemplates.Length
        End Sub
        ''' <summary>
        ''' The run area goes into sSize slots 0 to 3, and the training area uses slots 11 to 14.
        ''' </summary>
        Public Sub VsSetRunAOI(ByVal X As Single, ByVal Y As Single, ByVal Dx As Single, ByVal Dy As Single)
            sSize(0) = X
            sSize(1) = Y
            sSize(2) = Dx
            sSize(3) = Dy
        End Sub
        Public Sub VsSetTrainingAOI(ByVal X As Single, ByVal Y As Single, ByVal Dx As Single, ByVal Dy As Single)
            sSize(11) = X
            sSize(12) = Y
            sSize(13) = Dx
            sSize(14) = Dy
        End Sub

        Public Sub VsRemoveTemplate(ByRef Template As FinderTemplate)
            For Each tmp As FinderTemplate In Templates
                ' Templates are matched by Name, and only the first match is handled. Exit For is
                ' needed because removing from an ArrayList invalidates the For Each enumerator.
                If tmp.Name = Template.Name Then

                    ' The last remaining template cannot be removed.
                    If iOpr(1) > 1 Then
                        Dim idx As Integer = Templates.IndexOf(tmp)
                        Templates.Remove(tmp)
                        iOpr(1) -= 1
                        If iOpr(1) > 0 Then
                            ' The entries after the removed one move down a slot, then ReDim
                            ' Preserve keeps the first iOpr(1) entries of pvTemplates.
                            Array.Copy(pvTemplates, idx + 1, pvTemplates, idx, iOpr(1) - idx)
                            ReDim Preserve pvTemplates(iOpr(1) - 1)
                        Else
                            Dim tmp1(0) As ObmeRel.FTemplate
                        End If
                    Else
                        MessageBox.Show("At least one template must remain in a Finder object.", "Operation Aborted", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns True as soon as any template still needs teaching. Plan flags do not affect the
        ''' result.
        ''' </summary>
        Private Function vsIsTraining() As Boolean
            For Each tmp As FinderTemplate In Templates
                If tmp.isTeachRequired Then
                    Return True
                ElseIf tmp.isPlanRequired Then

                End If
            Next
            Return False
        End Function
        Private Sub setToolHandles()
            ' Handles sit on the edge midpoints, and the angle handle sits at one corner. For
            ' example, a centre of (100, 50) with size 40x20 gives top (100, 60), bottom (100,
            ' 40), left (80, 50), right (120, 50) and angle (80, 40).
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + height / 2
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - height / 2
            oLeftHandle.XPos = xPos - width / 2
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + width / 2
            oRightHandle.Ypos = yPos

            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2

        End Sub
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            ' In run mode the overlay setting decides the display. GraphicOn changes the display
            ' mode only for a non-zero Index, and GraphicOff hides template points.
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                Select Case vsToolOverlay
                    Case GraphicMode.GraphicAutomatic
                        b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_DETAILS
                        If Index > 0 Then b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_FIRST_CAND_DETAILS

                        b.yDisplayTemplatePts = ShowResultTemplateGraphics
                    Case GraphicMode.GraphicOff
                        b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_NONE
                        b.yDisplayTemplatePts = 0
                    Case GraphicMode.GraphicOn
                        b.yDisplayTemplatePts = ShowResultTemplateGraphics
                        If Index > 0 Then b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_FIRST_CAND_DETAILS
                    Case Else
                End Select

            Else
                ' Outside run mode the first-candidate display starts at Index 2, while in run
                ' mode it starts at Index 1.
                b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_DETAILS
                b.yDisplayTemplatePts = ShowResultTemplateGraphics
                If Index > 1 Then b.eDisplayMode = ObmeRel.DisplayMode.VS_DISPLAY_IMAGE_INFO_FIRST_CAND_DETAILS
            End If
        End Sub
#End Region
    End Class
#End Region
End Class
