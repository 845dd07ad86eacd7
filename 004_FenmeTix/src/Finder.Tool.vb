' Implements the Finder's side of the vision-tool interface: drawing the search window and its
' results, building the underlying ObmeRel.Finder, answering property queries and button presses,
' and training the templates. InitTool must run first, because it stores the graphics target, the
' handles, the camera image and the first Finder instance `b` that Draw, Dispose and Train rely
' on. The window can be placed relative to another tool held in oVt(0); its result supplies the
' drawn angle and its failure replaces the drawing with a label. Training runs as a chain of
' property setters: setting ReTrain flags the first template and sets Train, and Train rebuilds
' `b`, plans it against `pvTemplates` and copies the planned parameters back into the matching
' templates. The last step of a successful Train switches FinderMode to FIND.
Option Strict Off
Option Explicit On

Imports PVCOMM.VisionServer
Partial Public Class Vs

    Partial Public Class Finder
        Implements ObmeRelInterface.IVisionTool

        ' Draw this tool
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            ' When a relative tool is linked and its last run gave no results, only a centred
            ' failure label is drawn and the function returns its default 0 without drawing the
            ' window.
            If Not oVt(0) Is Nothing Then
                If oVt(0).Results.ResultCount = 0 Then
                    Dim gd As New VsDraw
                    Dim w, h As Single
                    gd.GetBufferArea(VsGlobal.vsCamI, w, h)
                    ' The two positions are half the buffer width and 0.4 of it; a 640-pixel-wide
                    ' buffer gives 320 and 256.
                    Call gd.Label(eGraphic, "Relative Tool Failed", w / 2, w * 0.8 / 2, 0, True, Color.Red, Color.White)
                    Exit Function
                End If
            End If

            ' The handles are refreshed from the current position before any handle geometry is
            ' read below.
            setToolHandles()
            Dim ptHandle As New PointF
            Dim rHandle As New Rectangle
            rHandle = VsGlobal.RectangleVis2PC(xPos, yPos, width, height)
            Dim pnToolColor As Pen
            Dim toolColor As Color

            ' The colour shows the mode: light green once training has switched FinderMode to
            ' FIND, yellow otherwise.
            If FinderMode = FOperationMode.FIND Then
                toolColor = Color.LightGreen
            Else
                toolColor = Color.Yellow
            End If
            pnToolColor = New Pen(toolColor)

            ptHandle = VsGlobal.VisionToPC(oTopHandle.XPos, oTopHandle.Ypos, oTopHandle.Width, oTopHandle.Width)

            Dim dalpha As Single
            If Not oVt(0) Is Nothing Then
                ' While anything is training, or this tool is in TRAIN mode, the window keeps its
                ' own angle. Otherwise it is drawn at the total angle that vsGetTotalAngle derives
                ' from the relative tool and the FAngle slot of sSize.
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    dalpha = angle
                Else
                    dalpha = VsGlobal.vsGetTotalAngle(oVt(0), sSize(VsToolBoxSize.FAngle))
                End If
            Else
                dalpha = angle
            End If

            Call vsIsTraining()
            Dim gdTool As New VsDraw
            ' The rectangle is drawn rotated by the angle chosen above, so it follows the relative
            ' tool's orientation.
            Call gdTool.Rectangle(eGraphic, xPos, yPos, width, height, dalpha, toolColor, toolColor)
            Call DrawResults(oMode)
            pnToolColor.Dispose()

            ' In handle mode the grab handles are drawn at the window origin with semi-transparent
            ' grey fill and blue stroke. Otherwise the relative tool is run again in edit mode,
            ' returning one result, and result 1 is selected.
            If HandlesOnly Then
                Dim ptFT As New PointF(xPos, yPos)
                Dim sfill As Color
                Dim stroke As Color
                sfill = Color.FromArgb(200, 200, 200, 255)
                stroke = Color.FromArgb(128, 0, 0, 255)
                VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, ptFT, dalpha, width, height, stroke, sfill, True)
            Else
                If Not oVt(0) Is Nothing Then
                    oVt(0).Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    oVt(0).Results.ResultSelect = 1
                End If
            End If
        End Function

        ''' <summary>
        ''' Nothing is drawn again once oIsDrawComplete is set. The flag is passed into every
        ''' vsDrawResults call below.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            If oIsDrawComplete Then
                Exit Function

            Else
                ' With no inspect label and template scores turned on, the label type passed is
                ' the value -999 cast to the enum. In every other case, results of type POINT are
                ' not drawn at all.
                If InspectLabel = ObmeRelInterface.InspectLabelType.NONE Then
                    If ShowResultTemplateScore Then
                        Call VsGlobal.vsDrawResults(eGraphic, ShowResults, CType(-999, ObmeRelInterface.InspectLabelType), ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
                    Else
                        If ShowResults <> ObmeRelInterface.VsResultType.POINT Then
                            Call VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
                        End If
                    End If
                Else
                    If ShowResults <> ObmeRelInterface.VsResultType.POINT Then
                        Call VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
                    End If
                End If

            End If

        End Function

        ' Executes the tool
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

            ' Show is a full (non-handle) edit-mode Draw and passes on Draw's return value.
            Show = Draw(ObmeRelInterface.OperationMode.VsEditMode, False)

        End Function

        ''' <summary>
        ''' Not referenced by any code in this file.
        ''' </summary>
        Private Sub tClick(ByVal sender As Object, ByVal e As System.EventArgs)
            MessageBox.Show("Teach Clicked")

        End Sub

        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool

            ' The graphics target and the five handles are set before the Path check, so they
            ' exist even when InitTool returns early.
            eGraphic = GraphicObj

            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate

            FinderColor = Color.Yellow

            ' ReDim Preserve keeps the existing entries and grows the array to 21 elements,
            ' indices 0 through 20. Entry 11 becomes -1 only while it still holds 0, so a stored
            ' non-zero value survives re-initialisation.
            ReDim Preserve iOpr(20)
            If iOpr(11) = 0 Then iOpr(11) = -1

            ' A Nothing path ends initialisation here, before the camera image, results or Finder
            ' instance are set.
            If Path Is Nothing Then
                Exit Function
            Else
                finderPath = Path
            End If

            obCamImage = camImage

            ' The result list is reused and emptied when it already exists, so outside holders of
            ' the same list see it cleared rather than replaced.
            If Results.Results Is Nothing Then
                Results.Results = New ArrayList
            Else
                Call Results.Results.Clear()
            End If

            ' One slot per template. With an empty collection this is ReDim (-1), an empty array.
            ReDim pvTemplates(obTemplates.Count - 1)
            Dim n As Integer = 0

            For Each ft As FinderTemplate In obTemplates
                ' A template without a vision template stops initialisation after the message. In
                ' that case `b` is not created here and the button setup is skipped.
                If ft.VisionTemplate Is Nothing Then
                    MessageBox.Show(" Corrupted Template, Please delete '" & ft.Name & "'", "Template Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
                End If

                ReDim Preserve pvTemplates(n)
                pvTemplates(n) = ft.VisionTemplate
                n = n + 1
            Next

            ' The search region is built from the tool's centre, size and angle, and the same
            ' structure is handed to the Finder and stored on it as tToolRect.
            Dim vRoi As New ObmeRel.vbVsToolRect

            ReDim vRoi.dCenter(1)
            vRoi.dCenter(0) = xPos : vRoi.dCenter(1) = yPos
            vRoi.dWidth = width
            vRoi.dHeight = height
            vRoi.dAngle = angle

            b = New ObmeRel.Finder(camImage.oCamImage, vRoi, 0, pvTemplates)

            b.tToolRect = vRoi

            ' A zero or negative recognition-time limit is replaced by 100000.
            If (MaxRecognitionTime <= 0) Then
                MaxRecognitionTime = 100000
            End If

            ' Tools that do not need training are marked for planning straight away.
            If Not TrainingRequired Then
                Plan = True
            End If

            Call InitButtons()

        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

        End Function

        ''' <summary>
        ''' The hit test uses the unrotated window values xPos, yPos, width and height.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains

            Contains = VsGlobal.vsContains(Point, xPos, yPos, width, height)

        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose

            Try
                ' Returns 0 on success and 1 on any exception, including when InitTool exited
                ' before b was created.
                b.Dispose()
                Dispose = 0
            Catch ex As Exception
                Dispose = 1
            End Try

        End Function

        ''' <summary>
        ''' Returns Nothing, so no copy of this tool is produced.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone

            Clone = Nothing
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

            ' Arrays are reference types, so after these assignments the caller holds the same
            ' arrays. The slot-0 edits made below are therefore visible to it.
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
            ButtonColor = oButtonColor

            ' Button 0 depends only on the first template: it reads "Training Required" in yellow
            ' while teaching is pending, and "Execute" in light blue otherwise.
            Dim ft As FinderTemplate = Templates.Item(0)
            If ft.isTeachRequired Then
                oButtonEnabled(0) = True
                oButtonColor(0) = Color.Yellow
                oButtonNames(0) = "Training Required"
            Else
                oButtonNames(0) = "Execute"
                oButtonEnabled(0) = True
                oButtonColor(0) = Color.LightBlue
            End If

        End Function

        ''' <summary>
        ''' Each case only raises a flag or selects a template; other indices do nothing, and the
        ''' function returns 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton

            ' Defination of Result buttons
            Select Case ButtonIndex

                Case 0 ' Execute ( "Training Required", "Execute")
                    VsGlobal.vsCurrentToolExecute = True
                Case 1
                    TemplateShow = True
                Case 2
                    'Template Original Location
                    Dim ft As FinderTemplate = Templates.Item(0)
                    ' Button 2 asks the first template to load its original image.
                    ft.LoadOriginalImage = True
                Case 3
                    'Template Select
                    Dim ft As FinderTemplate = Templates.Item(0)
                    ' Button 3 makes the first template the current tool and flags the global
                    ' current-tool update.
                    ft.IsSelected = True
                    VsGlobal.vsCurrentTool = ft
                    VsGlobal.vsCurrentToolUpdate = True

            End Select

        End Function

        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery

            PropertyQuery = ErrorCodes.Success

            ' Set the default template to the first template on the collection
            Dim xTemplate As FinderTemplate = Templates.Item(0)
            Select Case Name

                ' Reads of "train" and "retrain" always return False. Under Option Strict Off, the
                ' Boolean False assigned to the String Value arrives as "False". A set of either
                ' name, with any value, runs the ReTrain setter and therefore the whole training
                ' sequence.
                Case "train", "retrain"
                    If Mode = PropertyAcess.VsGET Then
                        Value = False
                    Else
                        ReTrain = True
                    End If

                ' A set of "plan" or "replan" only raises the Plan flag; a read returns "False".
                Case "plan", "replan"
                    If Mode = PropertyAcess.VsGET Then
                        Value = False
                    Else
                        Plan = True
                    End If

                Case "scorehiresmin"
                    ' Return the HiRes MinScore of the first template in the template collection
                    If xTemplate Is Nothing Then
                        PropertyQuery = ErrorCodes.UnknownTool
                        Exit Function
                    End If
                    ' With Option Strict Off, the string Value is converted implicitly to and from
                    ' the template's score property type on each get and set.
                    If Mode = PropertyAcess.VsGET Then
                        Value = xTemplate.ScoreHiResMin
                    Else
                        xTemplate.ScoreHiResMin = Value
                    End If
                Case "scoreloresmin"
                    ' Return the LoRes MinScore of the first template in the template collection
                    If xTemplate Is Nothing Then
                        PropertyQuery = ErrorCodes.UnknownTool
                        Exit Function
                    End If
                    If Mode = PropertyAcess.VsGET Then
                        Value = xTemplate.ScoreLoResMin
                    Else
                        xTemplate.ScoreLoResMin = Value
                    End If
                ' Reads and writes PercentageClipped on this tool, not on a template.
                Case "percentageclipped"
                    ' Is part of the search window allowed to go off the edge of the imae
                    If Mode = PropertyAcess.VsGET Then
                        Value = PercentageClipped
                    Else
                        PercentageClipped = Value
                    End If
                Case Else
                    ' Any other name is reported as PropertyNotFound and Value is left unchanged.
                    PropertyQuery = ErrorCodes.PropertyNotFound
            End Select

        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

            ' ReDim (3) gives four elements, indices 0 to 3, one for each published result. Each
            ' name is paired with its VsResultDoubleType code at the same index.
            ReDim ResultNames(3)
            ReDim RIndex(3)
            ResultNames(0) = "ResultRecognitionTime" : RIndex(0) = VsGlobal.VsResultDoubleType.FRecognitionTime
            ResultNames(1) = "ResultScaleX" : RIndex(1) = VsGlobal.VsResultDoubleType.FSearchScaleX
            ResultNames(2) = "ResultScaleY" : RIndex(2) = VsGlobal.VsResultDoubleType.FSearchScaleY
            ResultNames(3) = "ResultScore" : RIndex(3) = VsGlobal.VsResultDoubleType.FScore

        End Function

#Region "Properties"

        ' Return tool name (to display in the GLE, property grids, stats etc)
        ' when I set the property grid to value: VisionServer will set the tool name
        <System.ComponentModel.Description("Select a tool name from the defined vision tools."), _
        System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.TypeConverter(GetType(ToolList)), _
        System.ComponentModel.DefaultValue("")> Public Property RelativeToolName() As String
            Get
                ' "NONE" stands for an unlinked tool.
                If (oVt(0) Is Nothing) Then
                    Return "NONE"
                Else
                    Return VsGlobal.vsGetPropertyName(oVt(0))
                End If
            End Get
            Set(ByVal Value As String)

                ' The link is cleared before searching. An unmatched name, or a link rejected as
                ' circular, therefore leaves the tool with no relative tool.
                oVt(0) = Nothing

                VsGlobal.vsSelectedRelChanged = True

                For Each vt As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                    If VsGlobal.vsGetPropertyName(vt) = Value Then

                        ' A link is refused when vsCheckCircularLink reports a cycle through this
                        ' tool's Name and Type.
                        If (VsGlobal.vsCheckCircularLink(vt, Name, Type)) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If

                        ' Position and angle are saved and written back around the assignment, so
                        ' linking keeps the values the tool held before it. The handles are then
                        ' rebuilt from them.
                        Dim fud As Double = xPos
                        Dim fup As Double = yPos
                        Dim fua As Double = angle

                        oVt(0) = vt

                        xPos = fud
                        yPos = fup
                        angle = fua

                        Call setToolHandles()
                        Exit Property

                    End If
                Next

            End Set

        End Property

        ' Add template 
        <System.ComponentModel.Description("Add a template to the collection."), _
        System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.TypeConverter(GetType(GlobalTemplateList)), _
        System.ComponentModel.DefaultValue("")> Public Property TemplateAdd() As String
            Get
                Return "Add Template"
            End Get
            Set(ByVal Value As String)

                ' "new template" is matched case-insensitively and only raises the global insert
                ' flag for code elsewhere to act on.
                If (Value.ToLower = "new template") Then
                    VsGlobal.vsInsertTemplate = True

                Else

                    ' Names that match no tool only leave vsSelectedRelChanged set.
                    VsGlobal.vsSelectedRelChanged = True

                    For Each v As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                        If VsGlobal.vsGetPropertyName(v) = Value Then

                            ' A template already in the collection under the same property name is
                            ' reported and not added again.
                            For Each vt As ObmeRelInterface.IVisionTool In Templates
                                If VsGlobal.vsGetPropertyName(vt) = Value Then
                                    MessageBox.Show("This template is already part of the collection.", "Duplicate Template", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return
                                End If
                            Next

                            ' The tool list is searched again and the first match is added through
                            ' VsAddTemplate.
                            For Each v1 As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                                If VsGlobal.vsGetPropertyName(v1) = Value Then
                                    Dim fugt As Vs.FinderTemplate = v1
                                    VsAddTemplate(fugt)
                                    v1 = CType(fugt, ObmeRelInterface.IVisionTool)
                                    Exit Property
                                End If

                            Next
                            Exit Property
                        End If
                    Next
                End If

            End Set

        End Property

        <System.ComponentModel.TypeConverter(GetType(LocalTemplateList)), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.Description("Remove template from the collection.")> _
        Public Property TemplateRemove() As String
            Get
                Return "Remove Template"
            End Get
            Set(ByVal Value As String)

                ' Only the first template whose property name matches is removed. Exit For stops
                ' the enumeration right after the removal, so the loop never continues over the
                ' changed collection.
                VsGlobal.vsSelectedRelChanged = True

                For Each vt As ObmeRelInterface.IVisionTool In Templates
                    If VsGlobal.vsGetPropertyName(vt) = Value Then
                        Dim vtftf As Vs.FinderTemplate = vt
                        VsRemoveTemplate(vtftf)
                        vt = vtftf
                        Exit For
                    End If
                Next
            End Set

        End Property

        <System.ComponentModel.Browsable(True), _
        System.ComponentModel.Description("If set to true will Re-Train the current finder tool"), _
        System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property ReTrain() As Boolean
            Get
                ' Always reads False, so the grid shows an unset box and every assignment, True or
                ' False, reaches the setter.
                Return False
            End Get
            Set(ByVal Value As Boolean)

                Dim dlgStatusObj As dlgStatus = Nothing
                Try
                    dlgStatusObj = New dlgStatus
                    dlgStatusObj.SetStatus = "Training ... "
                    dlgStatusObj.Show()
                    ' The camera buffer is selected and DoEvents lets the status dialog paint
                    ' before the lengthy work starts.
                    VsGlobal.SelectBuffer(camera, True, True)
                    Windows.Forms.Application.DoEvents()

                    ' Only the first template is flagged for teaching and for reloading its
                    ' original image.
                    Dim ft As FinderTemplate = Templates.Item(0)

                    ft.TeachRequired = True
                    ft.IsTrainAllowed = True
                    ft.isTeachRequired = True 'Allow to train

                    ft.LoadOriginalImage = True
                    ft.isRetrain = True

                    VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, -1, -1)

                    Windows.Forms.Application.DoEvents()
                    ' Assigning True runs the Train setter below, which does the actual planning.
                    Train = True

                    dlgStatusObj.Close()
                Catch vex As Exception
                    ' The dialog is closed on both the normal and the exception path; the Nothing
                    ' check covers a failure while it is being created.
                    If Not dlgStatusObj Is Nothing Then
                        dlgStatusObj.Close()
                    End If
                    MessageBox.Show("Finder Exception: " & vex.Message, "Finder Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End Set

        End Property

        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.Description("If set to true will Train the current finder tool"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property Train() As Boolean

            Get
                Return False
            End Get

            Set(ByVal Value As Boolean)
                ' Only True starts training, so assigning False has no effect.
                If Not Value Then
                    Exit Property
                End If

                Try

                    ' The template array is resized to the current collection size because
                    ' templates may have been added or removed since InitTool.
                    ReDim Preserve pvTemplates(Templates.Count - 1)

                    Dim ti As Integer = 0

                    Dim lPC As New ObmeRel.vbVsToolRect
                    Dim ftl As FinderTemplate

                    Dim anyChildBoundaryDetected As Boolean = False

                    ' Each template is flagged for teach and plan and run in edit mode, returning
                    ' all results, before its vision template is copied into pvTemplates. Auto
                    ' speed selects all cores, and auto depth sets depth 6 for this run.
                    For Each ftl In Templates
                        ftl.isTeachRequired = True
                        If ftl.isTeachRequired Then
                            ftl.isPlanRequired = True

                            Select Case ftl.SpeedAutoSet

                                Case FinderTemplate.AutoScoreMode.THIS_TIME_ONLY, FinderTemplate.AutoScoreMode.YES
                                    ftl.InternalSpeed = ObmeRel.SearchSpeed.VsUseAllCores
                            End Select

                            Select Case ftl.DepthAutoSet

                                Case FinderTemplate.AutoScoreMode.THIS_TIME_ONLY, FinderTemplate.AutoScoreMode.YES
                                    ftl.Depth = 6
                            End Select
                            ftl.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)

                            ftl.isPlanRequired = False
                        End If
                        pvTemplates(ti) = ftl.VisionTemplate

                        ti = ti + 1

                        ' Force training if training a template whose boundary is a child of a sibling.
                        Dim ftBoundary As New Boundary
                        ' The flag is raised when any template's boundary is a child of a sibling,
                        ' and then blocks training below.
                        If ftBoundary.CheckChildBoundary(Me, ftl) Then
                            anyChildBoundaryDetected = True
                        End If
                    Next

                    ' The planning region comes from the FPC slots of sSize, not from the tool's
                    ' own xPos, yPos, width and height.
                    ReDim lPC.dCenter(1)
                    lPC.dCenter(0) = sSize(VsToolBoxSize.FPCx1) : lPC.dCenter(1) = sSize(VsToolBoxSize.FPCy1)
                    lPC.dWidth = sSize(VsToolBoxSize.FPCx2) ' This is actually centerx
                    lPC.dHeight = sSize(VsToolBoxSize.FPCy2) ' This is actually center y
                    lPC.dAngle = sSize(VsToolBoxSize.FPCx3)

                    ' The previous finder is released before a fresh one is built. If b
                    ' is Nothing, the outer Catch reports the exception.
                    b.Dispose()
                    ' Each training builds a fresh Finder, so no state from an earlier plan is
                    ' carried into this one.
                    b = New ObmeRel.Finder

                    Dim ipf As Boolean = False

                    ' Must force training if child boundary is detected.
                    If FenmeTix.ModuleGlobal.vsAdvanced Then anyChildBoundaryDetected = False
                    ' After a detected child boundary, Plan is called with zero values in both
                    ' numeric arguments, the positioning message is shown and training ends at
                    ' bye.
                    If anyChildBoundaryDetected Then
                        ipf = True
                        ipf = b.Plan(obCamImage.oCamImage, lPC, 0, pvTemplates, 0) <> 0
                        Dim message As String
                        message = ""
                        message = message & "The 'Red' template window must be positioned within the bounds of the 'Yellow' training window." & vbCrLf
                        message = message & "If the template width or height match that of the training window, please increase the size " & vbCrLf
                        message = message & "of the training window or reduce the size of the template window and try again."

                        MessageBox.Show(message, "Finder " & ObmeRel.Finder.ResultFlags.CHILDBOUNDARYDETECTED.ToString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        GoTo bye
                    End If

                    'Training resize template mask if needed
                    Dim iWidth, iHeight As Integer
                    ' The bounds are the last indices. A 64 by 48 pixel template rect gives
                    ' bytMask(47, 63): 48 rows by 64 columns.
                    iWidth = pvTemplates(0).tPixelRect.dWidth - 1
                    iHeight = pvTemplates(0).tPixelRect.dHeight - 1

                    Dim bytMask(iHeight, iWidth) As Byte

                    ' The first template's mask is copied cell by cell. At the first index outside
                    ' the stored mask, the exception switches to resizing the whole mask with
                    ' ResizeByteArray and jumps past the loops.
                    For i As Integer = 0 To iHeight
                        For j As Integer = 0 To iWidth
                            Try
                                bytMask(i, j) = pvTemplates(0).pbMask(i, j)
                            Catch ex As Exception
                                bytMask = VsGlobal.ResizeByteArray(pvTemplates(0).pbMask, iHeight, iWidth)
                                GoTo maskDone
                            End Try
                        Next
                    Next
maskDone:
                    ' The copied or resized mask replaces the stored one, so its size matches the
                    ' pixel rect before planning. Only template 0 is handled.
                    pvTemplates(0).pbMask = bytMask

                    ' An exception from Plan is reported with the Finder's error string and ends
                    ' training.
                    Try
                        ' Train based upon the optimization criteria
                        ipf = b.Plan(obCamImage.oCamImage, lPC, iOpr(1), pvTemplates, 120) <> 0
                    Catch ex_ As Exception
                        Dim strErrorMsg As String
                        strErrorMsg = ""
                        strErrorMsg = strErrorMsg & "Critical Finder error during planning." & vbCrLf
                        strErrorMsg = strErrorMsg & "The calibration for this camera may be outside the range from" & vbCrLf
                        strErrorMsg = strErrorMsg & "the original calibration used to teach this Finder."

                        MessageBox.Show(strErrorMsg, "Finder " & b.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        GoTo bye
                    End Try

                    ' Plan returning non-zero sets ipf, which is treated as a timeout and ends
                    ' training with guidance.
                    If ipf Then ' Planning failed

                        Dim strErrorMsg As String
                        strErrorMsg = ""
                        strErrorMsg = strErrorMsg & "The Finder has timed out during the training process." & vbCrLf
                        strErrorMsg = strErrorMsg & "There are a few possible reasons this may happen:" & vbCrLf
                        strErrorMsg = strErrorMsg & "1. Duplicate parts of the same type are in the 'Yellow' training window." & vbCrLf
                        strErrorMsg = strErrorMsg & "2. The object search angle is not set properly (i.e. circular part with +/- 180 search range)." & vbCrLf
                        strErrorMsg = strErrorMsg & "3. The 'Red' template window does not contain any noticable pattern to train." & vbCrLf & vbCrLf
                        strErrorMsg = strErrorMsg & "Please make appropriate adjustments and try again."

                        MessageBox.Show(strErrorMsg, "Finder " & b.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        GoTo bye
                    End If

                    ' Only when no bit in ERR_MASK is set are the planned parameters copied back
                    ' into each template.
                    If (b.iResultFlags And (ObmeRel.Finder.ResultFlags.ERR_MASK)) = ObmeRel.Finder.ResultFlags.NoError Then

                        Dim ft As FinderTemplate

                        b.eDisplayMode = ObmeRel.DisplayMode.DisplayNone
                        Dim i1 As Integer = 0
                        ' The copy goes to the tool-list entry with the same Name and Type. i1
                        ' advances once per template whether or not a match is found, so it stays
                        ' aligned with pvTemplates, which was filled in the same Templates order.
                        For Each ft In Templates
                            For Each v As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                                If v.Name = ft.Name AndAlso v.Type = ft.Type Then
                                    Dim vtft As FinderTemplate = v
                                    ' Depth is copied here for every matched template, before the
                                    ' DepthAutoSet switch below.
                                    vtft.Depth = pvTemplates(i1).iDepth

                                    'Scoring scheme for training
                                    Select Case vtft.ScoreAutoSetMin
                                        Case FinderTemplate.AutoScoreMode.YES
                                            vtft.ScoreHiResMin = pvTemplates(i1).dHiResMinScore
                                            vtft.ScoreLoResMin = pvTemplates(i1).dLoResMinScore
                                        Case FinderTemplate.AutoScoreMode.THIS_TIME_ONLY
                                            vtft.ScoreHiResMin = pvTemplates(i1).dHiResMinScore
                                            vtft.ScoreLoResMin = pvTemplates(i1).dLoResMinScore
                                            vtft.ScoreAutoSetMin = FinderTemplate.AutoScoreMode.NO
                                        Case FinderTemplate.AutoScoreMode.NO
                                            pvTemplates(i1).dHiResMinScore = vtft.ScoreHiResMin
                                            pvTemplates(i1).dLoResMinScore = vtft.ScoreLoResMin
                                    End Select

                                    ' Speed follows the same YES / THIS_TIME_ONLY / NO pattern,
                                    ' except that NO leaves both values untouched.
                                    Select Case vtft.SpeedAutoSet
                                        Case FinderTemplate.AutoScoreMode.YES
                                            vtft.InternalSpeed = pvTemplates(i1).iSpeed
                                        Case FinderTemplate.AutoScoreMode.NO
                                        Case FinderTemplate.AutoScoreMode.THIS_TIME_ONLY
                                            vtft.SpeedAutoSet = FinderTemplate.AutoScoreMode.NO
                                            vtft.InternalSpeed = pvTemplates(i1).iSpeed
                                    End Select

                                    Select Case vtft.DepthAutoSet
                                        Case FinderTemplate.AutoScoreMode.YES
                                            vtft.Depth = pvTemplates(i1).iDepth
                                        Case FinderTemplate.AutoScoreMode.NO
                                        Case FinderTemplate.AutoScoreMode.THIS_TIME_ONLY
                                            vtft.Depth = pvTemplates(i1).iDepth
                                            vtft.DepthAutoSet = FinderTemplate.AutoScoreMode.NO
                                    End Select

                                    ' Gain, accuracy and offset are always taken from the plan.
                                    ' The template's plan and teach flags are then cleared.
                                    vtft.GainLimit = pvTemplates(i1).dGainFactor
                                    vtft.Accuracy = pvTemplates(i1).iAccuracy
                                    vtft.OffsetLimit = pvTemplates(i1).iOffsetValue
                                    vtft.isPlanRequired = False
                                    vtft.isTeachRequired = False
                                    Exit For
                                End If
                            Next
                            i1 = i1 + 1
                        Next
                    End If

                    '*************************************
                    '************* Display Errors
                    '*************************************
                    If (b.iResultFlags And (ObmeRel.Finder.ResultFlags.ERR_MASK)) Then

                        MessageBox.Show(b.ErrorString & " (" & Hex(b.iResultFlags) & ")", "Finder Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        GoTo bye

                    ElseIf b.iResultFlags Then ' Display other Errors
                        MessageBox.Show(b.ErrorString & " (" & Hex(b.iResultFlags) & ")", "Finder Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                    ' Reached only on success; clearing the teach flags changes button 0 to
                    ' "Execute".
                    For Each ftl In Templates
                        ftl.isTeachRequired = False
                    Next

                    ' FIND makes Draw show the window in light green.
                    FinderMode = FOperationMode.FIND

                Catch ex As Exception
                    MessageBox.Show("Finder Exception: " & ex.Message, "Finder Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
' Every GoTo bye lands here with FinderMode unchanged, and with the teach flags still set as the
' loop above left them.
bye:

            End Set
        End Property

#End Region

    End Class

End Class
