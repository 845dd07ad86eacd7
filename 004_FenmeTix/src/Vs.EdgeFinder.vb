Imports System.ComponentModel
Imports PVCOMM.VisionServer

Partial Public Class Vs

    ''' <summary>
    ''' The IVisionTool side of the Edge Locator: a line of length width at angle, centred on xPos,
    ''' yPos, that the edge locator scans from its left end. It follows the linked tool's results the
    ''' way the other relative tools do.
    ''' </summary>
    Partial Public Class EdgeFinder

        <NonSerialized()> Private oIsComplete As Boolean

        Private ToolName As String

#Region " IVisionTool Properties "

        <Category("1. Identity"), DefaultValue(0), Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Browsable(True), Description("Vision Tool Type")> _
        Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsEdgeLocator
            End Get
        End Property

        ''' <summary>
        ''' Always a line, so the window uses its left and angle handles. Assigned values are ignored.
        ''' </summary>
        <Browsable(False), Description("Tool Shape")> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Line
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)
            End Set
        End Property

        <Category("Status"), DefaultValue(0), Browsable(False), Description("Vision tool has been executed")> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' A line has no top or bottom handle.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Length of Tool")> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Browsable(False), Description("Height of Tool")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("X Position")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                ' A linked tool takes its world position from the linked tool's selected result
                ' plus the stored offsets, and caches it in the absolute slots.
                If oRelTool IsNot Nothing Then
                    Dim pt As PointF = vsGetWorldPosition(oRelTool, sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = pt.X
                    sSize(eAsize.oYpos) = pt.Y
                    Return pt.X
                End If
                Return sSize(eAsize.oXpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXpos) = Value
                Dim pt As PointF = vsGetRelativePosition(oRelTool, sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = pt.X
                sSize(eAsize.oRelYpos) = pt.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Y Position")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oRelTool IsNot Nothing Then
                    Dim pt As PointF = vsGetWorldPosition(oRelTool, sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = pt.X
                    sSize(eAsize.oYpos) = pt.Y
                    Return pt.Y
                End If
                Return sSize(eAsize.oYpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYpos) = Value
                Dim pt As PointF = vsGetRelativePosition(oRelTool, sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = pt.X
                sSize(eAsize.oRelYpos) = pt.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Relative X Position")> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oRelTool Is Nothing Then Return 0
                Return sSize(eAsize.oRelXpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oRelXpos) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oRelTool Is Nothing Then Return 0
                Return sSize(eAsize.oRelYpos)
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(eAsize.oRelYpos) = 0
                Else
                    sSize(eAsize.oRelYpos) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Relative Angle")> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oRelTool Is Nothing Then Return 0
                Return sSize(eAsize.oRelAngle)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oRelAngle) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Angle")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If oRelTool IsNot Nothing Then
                    sSize(eAsize.oAngle) = vsGetTotalAngle(oRelTool, sSize(eAsize.oRelAngle))
                End If
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                If oRelTool IsNot Nothing Then
                    sSize(eAsize.oRelAngle) = vsGetRelativeAngle(oRelTool, Value)
                End If
                sSize(eAsize.oAngle) = Value
                setToolHandles()
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(False), Browsable(False), Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Camera Number (1-6)")> _
        Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Browsable(False), Description("Training Required")> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Min Value")> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMin) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Max Value")> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMax) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("Show Result Graphics")> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(iOperate.oShowResults), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(iOperate.oShowResults) = CInt(Value)
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("X offset applied to result")> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("Y offset applied to result")> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("Angle offset applied to result")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property

        ''' <summary>
        ''' A negative value means no cap on the number of edge points reported.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0), Description("Maximum number of requested results")> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Browsable(True), Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(iOperate.oResultOnNotFound) <> 0
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Browsable(False), Description("Result Type")> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.POINT
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim list As New ArrayList
                If oRelTool IsNot Nothing Then list.Add(oRelTool)
                Return list
            End Get
        End Property

#End Region

#Region " Tool Properties "

        <Category("3. Operation"), DefaultValue(""), TypeConverter(GetType(ToolList)), Description("Select a tool name from the defined vision tools.")> _
        Public Property RelativeToolName() As String
            Get
                If oRelTool Is Nothing Then Return "NONE"
                Return vsGetPropertyName(oRelTool)
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so a name that matches no tool, or a circular link,
                ' leaves the tool unlinked at its absolute position.
                Dim saveX As Single = xPos
                Dim saveY As Single = yPos
                Dim saveAngle As Single = angle
                oRelTool = Nothing
                vsSelectedRelChanged = True
                For Each relTool As ObmeRelInterface.IVisionTool In vsToolList
                    If vsGetPropertyName(relTool) = Value Then
                        If vsCheckCircularLink(relTool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oRelTool = relTool
                        ' Writing the absolute pose back derives the offsets from the new tool.
                        xPos = saveX
                        yPos = saveY
                        angle = saveAngle
                        Exit Property
                    End If
                Next
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(20), Description("Edge Threshold Value (0-255)")> _
        Public Property EdgeThreshold() As Integer
            Get
                Return iOpr(iOperate.oEdgeThresh)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oEdgeThresh) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(100), Description("Maximum number of edge points")> _
        Public Property MaxEdgePoints() As Integer
            Get
                Return iOpr(iOperate.oMaxEdgePoints)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxEdgePoints) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(3), Description("Edge detection algorithm")> _
        Public Property DesiredAlg() As ObmeRel.EdgeLocator.DesiredAlg
            Get
                Return CType(iOpr(iOperate.oDesiredAlg), ObmeRel.EdgeLocator.DesiredAlg)
            End Get
            Set(ByVal Value As ObmeRel.EdgeLocator.DesiredAlg)
                iOpr(iOperate.oDesiredAlg) = CInt(Value)
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(1), Description("Edge gradients to report")> _
        Public Property DesiredGrads() As ObmeRel.EdgeLocator.DesiredGrads
            Get
                Return CType(iOpr(iOperate.oDesiredGrads), ObmeRel.EdgeLocator.DesiredGrads)
            End Get
            Set(ByVal Value As ObmeRel.EdgeLocator.DesiredGrads)
                iOpr(iOperate.oDesiredGrads) = CInt(Value)
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Type")> _
        Public Property InspectType() As EFInspectType
            Get
                Return CType(iIns(iInspect.oInsType), EFInspectType)
            End Get
            Set(ByVal Value As EFInspectType)
                iIns(iInspect.oInsType) = CInt(Value)
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Label Type")> _
        Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return CType(iIns(iInspect.oInsLabelType), ObmeRelInterface.InspectLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(iInspect.oInsLabelType) = CInt(Value)
            End Set
        End Property

#End Region

#Region " IVisionTool Functions "

        ''' <summary>
        ''' Locates the edges once per result of the linked tool, or once at the tool's own place,
        ''' and returns the low 16 bits of the locator flags. Later calls return the cached flags
        ''' until ClearLinks.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If isComplete Then Return oLastResult
            iOpr(iOperate.oResultOnNotFound) = CInt(vsResultOnNotFound)

            Dim resultCounter As Integer = 0
            Dim resultFail As Integer = 0

            edgeLocator.sThresh = CShort(EdgeThreshold)
            edgeLocator.sDesiredEdgeNum = CShort(MaxEdgePoints)
            edgeLocator.lDesiredAlg = DesiredAlg
            edgeLocator.lDesiredGrads = DesiredGrads

            Results.Results.Clear()
            If oRelTool IsNot Nothing Then
                If oRelTool Is Me Then Exit Function
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                For i As Integer = 1 To oRelTool.Results.ResultCount
                    oRelTool.Results.ResultSelect = i
                    Dim rtheta As Single = CSng(oRelTool.Results.ResultSelected.Theta + sSize(eAsize.oRelAngle))
                    setToolPosition(rtheta, vsGetWorldPosition(oRelTool, sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos)))
                    setToolGraphics(oMode, i)
                    edgeLocator.LocateEdges()
                    oLastResult = edgeLocator.iResultFlags
                    iIns(iInspect.oInsStt) = 0
                    InspectionTest(iIns(iInspect.oInsStt))
                    setResults(rMode, ResultMode, edgeLocator.iResultFlags, sIns(eAsize.oWidth), iIns(iInspect.oInsStt), resultCounter, resultFail)
                Next
            Else
                setToolPosition(angle, New PointF(xPos, yPos))
                setToolGraphics(oMode, 0)
                edgeLocator.LocateEdges()
                oLastResult = edgeLocator.iResultFlags
                iIns(iInspect.oInsStt) = 0
                InspectionTest(iIns(iInspect.oInsStt))
                setResults(rMode, ResultMode, edgeLocator.iResultFlags, sIns(eAsize.oWidth), iIns(iInspect.oInsStt), resultCounter, resultFail)
            End If

            If ResultOnNotFound AndAlso Results.Results.Count = 0 Then
                Dim notFound As New VisionResult
                notFound.Xpos = xPos
                notFound.Ypos = yPos
                notFound.Theta = angle
                notFound.sData = New Single(0) {}
                notFound.iData = New Integer(0) {}
                notFound.InspectStatus = -1
                notFound.ObjectErrorCode = ErrorCodes.VISION_TOOL_NO_RESULTS
                notFound.ObjectErrorCodeString = ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                Results.Results.Add(notFound)
            End If

            oIsDrawComplete = False
            isComplete = True
            oLastResult = oLastResult And &HFFFF
            Return oLastResult
        End Function

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oRelTool IsNot Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oRelTool.ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oRelTool.isComplete = False
                End Select
            End If
        End Function

        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oRelTool Then oRelTool = Nothing
        End Function

        ''' <summary>
        ''' With HandlesOnly the line, its two handles and the results are drawn. Otherwise the
        ''' tool is run in edit mode and Doit's return is handed back.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                Dim toolAngle As Single = angle
                setToolPosition(toolAngle, New PointF(xPos, yPos))
                Dim lineDraw As New VsDraw
                lineDraw.LineSegment(eGraphic, CSng(edgeLocator.dStart(0)), CSng(edgeLocator.dStart(1)), toolAngle, width, Color.Orange)
                vsDrawHandlesLinear(eGraphic, vsCamI, edgeLocator.dStart, toolAngle, width, Color.FromArgb(128, 0, 0, 255), Color.FromArgb(200, 200, 200, 255))
                DrawResults(oMode)
            Else
                Dim ret As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If
                Return ret
            End If
        End Function

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete Then Exit Function
            vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oRelTool, Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        ''' <summary>
        ''' Without a path only the graphics target is taken. With one, the parts that are not
        ''' saved with the project (handles, locator, result list) are built again.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            InitButtons()
            If Path Is Nothing Then Exit Function
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            edgeLocator = New ObmeRel.EdgeLocator(camImage.oCamImage, 2048, 500)
            edgeLocator.yPerspectiveAngle = 1
            Results.Results = New ArrayList
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        Public Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                edgeLocator.Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim copy As New EdgeFinder(vsCamI, eGraphic)
            copy.Name = Name
            copy.camera = camera
            copy.EdgeThreshold = EdgeThreshold
            copy.MaxEdgePoints = MaxEdgePoints
            copy.DesiredAlg = DesiredAlg
            copy.DesiredGrads = DesiredGrads
            copy.InspectType = InspectType
            copy.InspectLabel = InspectLabel
            copy.InspectMin = InspectMin
            copy.InspectMax = InspectMax
            copy.maxResults = maxResults
            copy.ShowResults = ShowResults
            copy.xOffset = xOffset
            copy.yOffset = yOffset
            copy.AngleOffset = AngleOffset
            copy.width = width
            copy.height = height
            copy.angle = angle
            copy.xPos = xPos
            copy.yPos = yPos
            copy.RelativeToolName = RelativeToolName
            copy.ResultMode = ResultMode
            Return copy
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Buttons 0 and 1 run the tool and graph the selected result's data (histogram bins or
        ''' gray levels along the line); button 2 opens the edge threshold dialog.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0, 1
                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    If Results.ResultCount > 0 Then
                        Dim data() As Single = Results.ResultSelected.sData
                        Dim hx(data.Length - 1) As Single
                        For i As Integer = 0 To hx.Length - 1
                            hx(i) = i
                        Next
                        Dim graph As New dlgHistogram
                        graph.Owner = Form.ActiveForm
                        If ButtonIndex = 0 Then graph.GplTitle = "Histogram" Else graph.GplTitle = "Gray Level Data"
                        graph.Precise2dGraph1.GplGraphMode = PreciseGraph.Precise2dGraph.GplDrawMode.gplPoint
                        graph.Precise2dGraph1.gplDrawGraph(hx, data)
                        graph.ShowDialog()
                    End If
                Case 2
                    Dim dlg As New dlgThreshold
                    dlg.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    dlg.PvThreshValue = EdgeThreshold
                    dlg.PvDoit()
                    dlg.ShowDialog()
                    EdgeThreshold = dlg.PvThreshValue
                    dlg.Dispose()
                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End Select
        End Function

        ''' <summary>
        ''' Names are matched as sent, so callers use lower case. A bad number on a set throws from
        ''' the conversion; an unknown name returns -4017.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Dim rc As ErrorCodes = ErrorCodes.Success
            Select Case Name
                Case "edgethreshold"
                    If Mode = CType(0, PropertyAcess) Then
                        Value = CStr(EdgeThreshold)
                    Else
                        EdgeThreshold = CInt(Value)
                    End If
                Case "inspectmin"
                    If Mode = CType(0, PropertyAcess) Then
                        Value = CStr(InspectMin)
                    Else
                        InspectMin = CSng(Value)
                    End If
                Case "inspectmax"
                    If Mode = CType(0, PropertyAcess) Then
                        Value = CStr(InspectMax)
                    Else
                        InspectMax = CSng(Value)
                    End If
                Case Else
                    rc = ErrorCodes.PropertyNotFound
            End Select
            Return rc
        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef ResultIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
        End Function

#End Region

    End Class

End Class
