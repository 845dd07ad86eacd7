' Measures two edges in a camera image with a pair of sub-pixel line fitters and reports figures
' taken from the pair: their average angle, total edge points, average fit RMS, and the distance
' between their found centres as a line thickness. Settings live in plain numeric arrays indexed
' by the enums near the end. The constructor fills them from the first fitter's defaults, and
' SetToolProperties copies them onto both fitters, so most changed settings reach the fitters only
' after that copy. The tool's position can be tied to another vision tool, and the position
' properties convert between that tool's frame and world coordinates, redrawing the drag handles
' each time. A second tool type, an image-processing rectangle, exposes identity, handle and
' placement properties through the same interface.
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports PVCOMM.VisionServer
Imports ObmeRel
Imports PreciseGraph
Imports FenmeTix.ObmeRelInterface

Partial Public Class Vs
#Region "Tool: FindMid"

    Partial Public Class FindMid ' Find Line Centers
        Implements IVisionTool
#Region "Declares"
        ''' <summary>
        ''' Both fitters run over the same camera image and each finds one line. Every combined
        ''' figure in InspectionTest and ComputeLineThickness reads both, so both must exist before
        ''' any setter that touches them runs.
        ''' </summary>
        <NonSerialized()> Dim lineFitter(1) As ObmeRel.LineFitter
        ''' <summary>
        ''' The drag handles are runtime-only. setToolHandles repositions them from xPos, yPos,
        ''' width and height whenever placement changes.
        ''' </summary>
        <NonSerialized()> Dim oTopHandle As New GHandle
        <NonSerialized()> Dim oLeftHandle As New GHandle
        <NonSerialized()> Dim oRightHandle As New GHandle
        <NonSerialized()> Dim oBottomHandle As New GHandle
        <NonSerialized()> Dim oAngleHandle As New GHandleRotate
        <NonSerialized()> Dim oIsDrawComplete As Boolean = False
        <NonSerialized()> Dim oLastResult As Integer = 0
        Dim oResult As New ResultObject
        ''' <summary>
        ''' Holds the single tool this one is placed relative to. Slot 0 is both
        ''' oVisionTools.oRelTool and the index the position properties read, and Nothing means the
        ''' tool uses absolute coordinates.
        ''' </summary>
        Dim oVt(0) As IVisionTool
        ''' <summary>
        ''' Placement values indexed by eAsize: absolute position, size, angle, position relative to
        ''' the linked tool, and offsets. Only the first 11 of the 16 slots have names.
        ''' </summary>
        Dim sSize(15) As Single
        ''' <summary>
        ''' sIns is indexed by sInspect and iIns by iInspect; between them they hold the inspect
        ''' type, label type, status and the last measured figure.
        ''' </summary>
        Dim sIns(10) As Single
        Dim iIns(10) As Integer
        ''' <summary>
        ''' sOpr holds the single-precision filter values (sOperate) and iOpr the integer and enum
        ''' settings (iOperate); SetToolProperties copies both onto the fitters.
        ''' </summary>
        Dim sOpr(10) As Single
        Dim iOpr(20) As Integer
#End Region
#Region "New"
        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As Graphics)
            ' Camera and result-display defaults go straight into iOpr before any property reads
            ' it.
            iOpr(iOperate.oCamera) = vsCamNum
            iOpr(iOperate.oShowResults) = 2

            eGraphic = Graphics
            ' The fitters start hidden; SetToolGraphics later picks their display mode for run or
            ' edit mode.
            lineFitter(0) = New ObmeRel.LineFitter(camImage.oCamImage)
            lineFitter(1) = New ObmeRel.LineFitter(camImage.oCamImage)
            lineFitter(0).eDisplayMode = DisplayMode.DM_INVISIBLE
            lineFitter(1).eDisplayMode = DisplayMode.DM_INVISIBLE

            'Inintalize Operation Settings
            Me.EdgeMode = lineFitter(0).sUseWhichEdges
            ' The fitters must already exist here because the SigmaFilter setter writes to both of
            ' them. Copying the first fitter's defaults makes the stored settings match what the
            ' line fitter starts with, though the MaxEdgePoints setter keeps its old value if that
            ' default is below 2.
            Me.BiasFilter = lineFitter(0).sBiasFilter
            Me.MaxEdgePoints = lineFitter(0).sMaxEdgePoints
            Me.MaxIterations = lineFitter(0).sMaxIterations
            Me.SigmaFilter = CSng(lineFitter(0).dSigmaFilter)
            Me.EdgeThreshold = lineFitter(0).sThresh
            Me.MinFilterDistance = CSng(lineFitter(0).dMinFilterDist)

            'Initialize Inspection Settings
            Me.InspectType = LFInspectType.NONE
            ' Inspection starts off, so InspectPassed reports "N/A" until a type is chosen.
            Me.InspectLabel = InspectLabelType.NONE

            'Draw Add Tool Buttons 
            InitButtons()
        End Sub
#End Region
#Region "Toolbar Buttons"
        ''' <summary>
        ''' oButtonNames and oButtonEnabled are parallel arrays, so both are resized together and
        ''' must keep the same length; here they describe one enabled button.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)

            oButtonNames(0) = "Adjust Threshold"
            oButtonEnabled(0) = True
        End Sub
#End Region
#Region "SetToolHandles"
        ''' <summary>
        ''' Places the handles at the midpoints of the box's sides around (xPos, yPos), with the
        ''' rotate handle at corner (xPos - width/2, yPos - height/2); the angle is not applied. For
        ''' example, centre (100, 50) with width 40 and height 20 gives top (100, 60), bottom (100,
        ''' 40), left (80, 50), right (120, 50) and rotate (80, 40), so "top" sits at the larger y.
        ''' Reading xPos and yPos goes through their getters, which recompute world coordinates when
        ''' a tool is linked.
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = CSng(yPos + (height / 2))
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = CSng(yPos - (height / 2))
            oLeftHandle.XPos = CSng(xPos - (width / 2))
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = CSng(xPos + (width / 2))
            oRightHandle.Ypos = yPos
            oAngleHandle.XPos = CSng(xPos - (width / 2))
            oAngleHandle.YPos = CSng(yPos - (height / 2))
        End Sub
#End Region
#Region "Inspection"
        ''' <summary>
        ''' Compares one combined figure from both fitters against InspectMin and InspectMax,
        ''' according to the inspect type, and stores the figure in sIns(oInsActual). For most types
        ''' the ByRef result is only ever set to failed, so the caller's starting value stands when
        ''' the figure is in range; the thickness case sets pass or fail itself. An exception is
        ''' shown in a message box and leaves the result untouched.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                ' Clearing the actual value first means the NONE type, or an exception partway
                ' through, reports 0.
                sIns(sInspect.oInsActual) = 0
                Select Case iIns(iInspect.oInsType)
                    Case LFInspectType.RESULT_ANGLE
                        ' Averages the two lines' angles. For example, 10 and 12 give 11, which
                        ' passes with limits 9 to 13; the limits are inclusive because only values
                        ' strictly outside them fail.
                        Dim localAngle As Single = CSng((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2)
                        sIns(sInspect.oInsActual) = localAngle
                        If localAngle < Me.InspectMin Or localAngle > Me.InspectMax Then
                            InspectionResult = CInt(InspectStatus.INSPECT_FAILED)
                        End If

                    Case LFInspectType.RESULT_NUM_EDGES_FOUND
                        ' Edge counts are added, not averaged: 30 on one line and 28 on the other
                        ' give 58, so the limits must cover both lines together.
                        Dim localEdges As Integer = CInt(lineFitter(0).sNumEdgesFound + lineFitter(1).sNumEdgesFound)
                        sIns(sInspect.oInsActual) = localEdges
                        If localEdges < Me.InspectMin Or localEdges > Me.InspectMax Then
                            InspectionResult = CInt(InspectStatus.INSPECT_FAILED)
                        End If

                    Case LFInspectType.RESULT_NUM_EDGES_USED
                        Dim localEdges As Integer = CInt(lineFitter(0).sNumEdgesUsed + lineFitter(1).sNumEdgesUsed)
                        sIns(sInspect.oInsActual) = localEdges
                        If localEdges < Me.InspectMin Or localEdges > Me.InspectMax Then
                            InspectionResult = CInt(InspectStatus.INSPECT_FAILED)
                        End If

                    Case LFInspectType.RESULT_RMS
                        ' RMS is averaged like the angle, so 0.4 and 0.6 give 0.5.
                        Dim localRMS As Single = CSng((lineFitter(0).dRMS + lineFitter(1).dRMS) / 2)
                        sIns(sInspect.oInsActual) = localRMS
                        If localRMS < Me.InspectMin Or localRMS > Me.InspectMax Then
                            InspectionResult = CInt(InspectStatus.INSPECT_FAILED)
                        End If

                    Case LFInspectType.RESULT_LINE_THICKNESS
                        ' ComputeLineThickness returns -1 on failure. That value is first compared
                        ' with the limits and then overridden by the negative check below.
                        Dim localLineThickness As Double = ComputeLineThickness()
                        sIns(sInspect.oInsActual) = CSng(localLineThickness)
                        If localLineThickness < Me.InspectMin Or localLineThickness > Me.InspectMax Then
                            InspectionResult = CInt(InspectStatus.INSPECT_FAILED)
                        Else
                            InspectionResult = CInt(FenmeTix.ObmeRelInterface.InspectStatus.INSPECT_PASSED)
                        End If

                        ' A negative distance can only be the failure value, so it forces a fail
                        ' and shows 0 as the actual value instead of -1.
                        If localLineThickness < 0 Then
                            InspectionResult = CInt(FenmeTix.ObmeRelInterface.InspectStatus.INSPECT_FAILED)
                            localLineThickness = 0
                        End If
                        sIns(sInspect.oInsActual) = CSng(localLineThickness)

                    Case LFInspectType.NONE 'None

                End Select

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
#End Region
#Region "Compute Line Thickness"
        'gets distance between the 2 found lines
        Private Function ComputeLineThickness() As Double
            ' Straight-line distance between the two fitters' found centres, treating elements 0
            ' and 1 of each centre as its two coordinates. For example, (10, 20) and (13, 24) give
            ' sqrt(9 + 16) = 5. Any exception while reading the centres yields -1, which
            ' InspectionTest treats as a failed measurement.
            Try
                Dim a As Double = lineFitter(0).dFoundCenter(0)
                Dim b As Double = lineFitter(1).dFoundCenter(0)
                Dim c As Double = lineFitter(0).dFoundCenter(1)
                Dim d As Double = lineFitter(1).dFoundCenter(1)
                Dim locThickness As Double = Math.Sqrt(((b - a) * (b - a)) + ((d - c) * (d - c)))
                Return locThickness
            Catch ex As Exception
                Return -1
            End Try
        End Function
#End Region
#Region "SetToolGraphics / SetToolProperties"
        'Mode form  DisplayGroup.DGTOOLRESULT_SUBPIX_LINE_FIT()
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, _
                                    ByVal Index As Integer)
            'Set Display Type 
            If oMode = OperationMode.VsRunMode Then
                ' In every branch, an Index above 1 marks an embedded tool, whose fitters draw on
                ' top instead of on white. That check comes after the normal choice so that it
                ' overrides it.
                Select Case vsToolOverlay
                    ' Automatic does not touch yDrawFittedLineOnly, so it keeps whatever an
                    ' earlier mode set.
                    Case GraphicMode.GraphicAutomatic
                        lineFitter(0).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE
                        lineFitter(1).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE

                        If Index > 1 Then
                            'Set Embeded Tool Displays
                            lineFitter(0).eDisplayMode = DisplayMode.DM_ONTOP
                            lineFitter(1).eDisplayMode = DisplayMode.DM_ONTOP
                        End If

                    Case GraphicMode.GraphicOff
                        ' Off hides both fitters and clears the fitted-line-only flag, so a later
                        ' switch to Automatic keeps that flag cleared.
                        lineFitter(0).eDisplayMode = DisplayMode.DM_INVISIBLE
                        lineFitter(1).eDisplayMode = DisplayMode.DM_INVISIBLE
                        lineFitter(0).yDrawFittedLineOnly = 0
                        lineFitter(1).yDrawFittedLineOnly = 0

                    Case GraphicMode.GraphicOn
                        lineFitter(0).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE
                        lineFitter(0).yDrawFittedLineOnly = True
                        lineFitter(1).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE
                        lineFitter(1).yDrawFittedLineOnly = True

                        If Index > 1 Then
                            'Is Embedded Tool
                            lineFitter(0).eDisplayMode = DisplayMode.DM_ONTOP
                            lineFitter(1).eDisplayMode = DisplayMode.DM_ONTOP
                        End If
                End Select
            Else
                'Edit Mode
                lineFitter(0).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE
                ' Edit mode ignores vsToolOverlay and always uses the same display as GraphicOn.
                lineFitter(1).eDisplayMode = DisplayMode.DM_LINE_DRAW_ON_WHITE

                lineFitter(0).yDrawFittedLineOnly = True
                lineFitter(1).yDrawFittedLineOnly = True
                'yDrawFittedLineOnly must be true for measurement and thus line thickness inspection

                If Index > 1 Then 'Is Embedded Tool
                    lineFitter(0).eDisplayMode = DisplayMode.DM_ONTOP
                    lineFitter(1).eDisplayMode = DisplayMode.DM_ONTOP
                End If
            End If

        End Sub 'SetToolGraphics
        'Properties affected when Green Center Mark is dragged
        Private Sub SetToolProperties()
            ' Copies every stored operation setting onto both fitters so they search the same way;
            ' the loop bound 0 To 1 matches the two-element lineFitter array. The CShort
            ' conversions throw an OverflowException for values outside the Short range.
            Dim x As Integer
            For x = 0 To 1
                lineFitter(x).sBiasFilter = Me.BiasFilter
                lineFitter(x).sMaxEdgePoints = CShort(Me.MaxEdgePoints)
                lineFitter(x).sMaxIterations = CShort(Me.MaxIterations)
                lineFitter(x).dSigmaFilter = Me.SigmaFilter
                lineFitter(x).dMinFilterDist = Me.MinFilterDistance
                lineFitter(x).sThresh = CShort(Me.EdgeThreshold)
                lineFitter(x).sUseWhichEdges = Me.EdgeMode
                lineFitter(x).eDrawEdgePoints = Me.DrawEdgePoints
            Next
        End Sub
#End Region
#Region "Operations"
        <Description("Tool operating mode"), Category("3. Operation"), DefaultValue(0)> Public Property EdgeMode() As ObmeRel.LineFitter.UseWhichEdges
            Get
                ' EdgeMode and the other iOpr-backed settings only store the value; the fitters
                ' see it only after SetToolProperties runs.
                Return CType(iOpr(iOperate.oWhichEdge), ObmeRel.LineFitter.UseWhichEdges)
            End Get
            Set(ByVal Value As ObmeRel.LineFitter.UseWhichEdges)
                iOpr(iOperate.oWhichEdge) = Value
            End Set
        End Property

        <Description("Edge Strength"), Category("3. Operation"), DefaultValue(0)> Public Property EdgeThreshold() As Integer
            Get
                Return iOpr(iOperate.oEdgeThresh)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oEdgeThresh) = Value
            End Set
        End Property

        <DescriptionAttribute("Select a tool name from the defined vision tools."), CategoryAttribute("3. Operation"), TypeConverter(GetType(ToolList)), DefaultValue("")> _
        Public Property RelativeToolName() As String
            Get
                ' An empty relative slot is reported as "NONE". Writing that text back through the
                ' setter leaves the link cleared unless some tool happens to carry that name.
                If (oVt(oVisionTools.oRelTool) Is Nothing) Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oVt(oVisionTools.oRelTool))
            End Get

            Set(ByVal Value As String)
                ' The link is cleared and the change flag raised before the search. An unmatched
                ' name, or a circular link, therefore leaves the tool unlinked.
                oVt(oVisionTools.oRelTool) = Nothing
                vsSelectedRelChanged = True
                Dim t As IVisionTool
                Dim saveX, saveY, saveA As Double
                For Each t In vsToolList
                    If vsGetPropertyName(t) = Value Then
                        ' A positive circular-link check aborts after the message, with the link
                        ' still cleared.
                        If vsCheckCircularLink(t, Name, CInt(Type)) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        'keep coordinates
                        saveX = xPos
                        ' The position is read while unlinked, so the getters return the stored
                        ' absolute values. Writing them back after the link is set makes the xPos
                        ' and yPos setters compute fresh relative offsets against the new tool,
                        ' which keeps this tool at the same world position.
                        saveY = yPos
                        saveA = angle
                        oVt(oVisionTools.oRelTool) = t
                        xPos = CSng(saveX)
                        yPos = CSng(saveY)
                        angle = CSng(saveA)
                        ' The handles are redrawn once more after the angle is restored.
                        setToolHandles()
                        Exit Property
                    End If
                Next
            End Set
        End Property

        'Advanced Operations
        <Description("Tool Max edge points"), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property MaxEdgePoints() As Integer
            Get
                Return iOpr(iOperate.oMaxEdgePoints)
            End Get
            Set(ByVal Value As Integer)
                ' Values below 2 are ignored without any message and the previous value stays. The
                ' PropertyQuery write path therefore also returns success for such values.
                If Value >= 2 Then
                    iOpr(iOperate.oMaxEdgePoints) = Value
                Else 'NOTE: Run Time error in the Dll if you don't correct the oMaxEdgePoints value that may be < 2
                End If
            End Set
        End Property
        'Advanced Operations
        <Description("Tool Max iterations"), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property MaxIterations() As Integer
            Get
                Return iOpr(iOperate.oMaxIterations)
            End Get
            Set(ByVal Value As Integer)
                ' There is no range check here; the CShort conversion in SetToolProperties is the
                ' only bound applied.
                iOpr(iOperate.oMaxIterations) = Value
            End Set
        End Property
        <Description("Tool Sigma filter"), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property SigmaFilter() As Single
            Get
                Return sOpr(sOperate.oSigmaFilter)
            End Get
            Set(ByVal Value As Single)
                ' Unlike the other settings, the sigma filter is also written to both fitters at
                ' once. This is why the constructor must create the fitters before assigning it.
                sOpr(sOperate.oSigmaFilter) = Value
                lineFitter(0).dSigmaFilter = Value
                lineFitter(1).dSigmaFilter = Value
            End Set
        End Property
        <Description("Tool Bias filter"), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property BiasFilter() As ObmeRel.LineFitter.BiasFilter
            Get
                Return CType(iOpr(iOperate.oBiasFilter), ObmeRel.LineFitter.BiasFilter)
            End Get
            Set(ByVal Value As ObmeRel.LineFitter.BiasFilter)
                iOpr(iOperate.oBiasFilter) = Value
            End Set
        End Property
        <Description("Tool Min filter distance"), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property MinFilterDistance() As Single
            Get
                Return sOpr(sOperate.oMinFilterDist)
            End Get
            Set(ByVal Value As Single)
                ' Only stored here; the value reaches the fitters through SetToolProperties.
                sOpr(sOperate.oMinFilterDist) = Value
            End Set
        End Property
        <Description("Display tool points found."), Category("3A. Advanced Operation"), DefaultValue(0)> Public Property DrawEdgePoints() As ObmeRel.LineFitter.DrawEdgePoints
            Get
                Return CType(iOpr(iOperate.oDisplayPoints), ObmeRel.LineFitter.DrawEdgePoints)
            End Get
            Set(ByVal value As ObmeRel.LineFitter.DrawEdgePoints)
                iOpr(iOperate.oDisplayPoints) = value
            End Set
        End Property
#End Region
#Region "Properties - Settings"
#Region "PropertyQuery"
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements IVisionTool.PropertyQuery
            ' Reads and writes properties by lowercase name. Read mode puts the current value into
            ' Value as text; write mode parses Value and calls the normal property setter, so the
            ' same rules, such as the MaxEdgePoints lower bound, apply. Non-numeric text makes
            ' CInt or CSng throw, and that exception is not caught here.
            Dim Error_Code As ErrorCodes = ErrorCodes.PVCOMM_ERR_OK
            Select Case Name
                Case "biasfilter"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = BiasFilter.ToString
                    Else
                        ' Both the numeric form and the enum member name are accepted, so "2" and
                        ' "fitline_bias_to_dark" set the same filter. Anything else leaves the
                        ' filter unchanged and returns the bias-filter error code.
                        Select Case Value
                            Case "0", "fitline_bias_none"
                                BiasFilter = 0 'LineFitter.BiasFilter.fitline_bias_none
                            Case "1", "fitline_bias_to_light"
                                BiasFilter = 1 'LineFitter.BiasFilter.fitline_bias_to_light
                            Case "2", "fitline_bias_to_dark"
                                BiasFilter = 2 'LineFitter.BiasFilter.fitline_bias_to_dark
                            Case Else
                                Error_Code = ErrorCodes.PVCOMM_ERR_REMOTE_BIASFILTER_MODE_FAILED
                        End Select
                    End If
                Case "edgemode"
                    ' Edge mode is refused for reads and writes alike.
                    Error_Code = ErrorCodes.PVCOMM_ERR_REMOTE_EDGEMODE_PROPERTY_NOTSUPPORTED

                Case "edgethreshold"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = EdgeThreshold
                    Else
                        EdgeThreshold = CInt(Value)
                    End If

                Case "maxedgepoints"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = MaxEdgePoints
                    Else
                        MaxEdgePoints = CInt(Value)
                    End If

                Case "maxiterations"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = MaxIterations
                    Else
                        MaxIterations = CInt(Value)
                    End If

                Case "minfilterdistance"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = MinFilterDistance
                    Else
                        MinFilterDistance = CSng(Value)
                    End If

                Case "sigmafilter"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = SigmaFilter
                    Else
                        SigmaFilter = CSng(Value)
                    End If

                'inspect limits (for thickness? in mm)
                Case "inspectmin"
                    ' InspectionTest compares these limits with whichever figure the current
                    ' inspect type selects.
                    If Mode = PropertyAcess.PA_READ Then
                        Value = InspectMin
                    Else
                        InspectMin = CSng(Value)
                    End If

                Case "inspectmax"
                    If Mode = PropertyAcess.PA_READ Then
                        Value = InspectMax
                    Else
                        InspectMax = CSng(Value)
                    End If

                Case Else
                    ' Unknown names change nothing and return the invalid-property code; every
                    ' matched name that does not fail returns OK.
                    Error_Code = ErrorCodes.PVCOMM_ERR_REMOTE_INVALID_TOOL_PROPERTY
            End Select
            Return Error_Code
        End Function
#End Region
#Region "GetResultList"
        'REMOTE only
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
            ' Builds parallel arrays of result names and their ResultIndex slots; the upper bound
            ' sLineThickness (3) gives four entries, so Count is always 4. The names are not in
            ' enum order, so callers must use RIndex rather than the list position to find each
            ' result.
            Dim Count As Integer
            ReDim ResultNames(ResultIndex.sLineThickness)
            ReDim RIndex(ResultIndex.sLineThickness)

            ResultNames(0) = "ResultNumEdgesFound"
            RIndex(0) = CInt(ResultIndex.iNumEdgesFound)
            ResultNames(1) = "ResultNumEdgesUsed"
            RIndex(1) = CInt(ResultIndex.iNumEdgesUsed)
            ResultNames(2) = "ResultLineThickness"
            RIndex(2) = CInt(ResultIndex.sLineThickness)
            ResultNames(3) = "ResultRMS"
            RIndex(3) = CInt(ResultIndex.sRMS)
            Count = ResultNames.Length

            Return Count
        End Function
#End Region
#End Region
#Region "Inspection"
        <Description("Inspect Type"), Category("4. Inspection Settings"), DefaultValue(0)> _
         Public Property InspectType() As LFInspectType
            Get
                ' The stored type selects the case InspectionTest runs; NONE makes it do nothing.
                Return CType(iIns(iInspect.oInsType), LFInspectType)
            End Get
            Set(ByVal value As LFInspectType)
                iIns(iInspect.oInsType) = value
            End Set
        End Property

        <Description("Inspect Label Type"), Category("4. Inspection Settings"), DefaultValue(0)> _
         Public Property InspectLabel() As InspectLabelType
            Get
                Return CType(iIns(iInspect.oInsLabelType), InspectLabelType)
            End Get
            Set(ByVal value As InspectLabelType)
                iIns(iInspect.oInsLabelType) = value
            End Set
        End Property

        <Description("Inspect Status"), Category("4. Inspection Settings"), DefaultValue(0)> _
        Public ReadOnly Property InspectPassed() As String
            Get
                ' The type is checked first, so an old status shows as "N/A" once inspection is
                ' turned off. Otherwise, only an exact INSPECT_PASSED value reads as "Pass".
                If iIns(iInspect.oInsType) = LFInspectType.NONE Then
                    Return "N/A"
                ElseIf iIns(iInspect.oInsStt) = InspectStatus.INSPECT_PASSED Then
                    Return "Pass"
                Else
                    Return "Fail"
                End If
            End Get
        End Property

        <Description("Inspect Actual Result"), Category("4. Inspection Settings"), DefaultValue(0)> _
        Public ReadOnly Property InspectActual() As String
            Get
                ' The stored Single is converted to text implicitly.
                Return sIns(sInspect.oInsActual)
            End Get
        End Property

#End Region
#Region "Results"
        <Description("Select Result"), Category("5. Results Settings"), DefaultValue(0), Browsable(False)> _
        Public Property ResultSelect() As Integer
            Get
                ' The result properties pass through to the ResultObject; ResultSelect picks which
                ' result the position and angle properties report.
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <Description("X position of selected result"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Description("Y position of selected result"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Description("Angle of selected result"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <Description("Number of results available"), Category("6. Results"), DefaultValue(0), Browsable(False)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property
        <Description("Tool Error Code"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultErrorCode() As String
            Get
                ' When results exist, the stored code is shown either as the zero-edge name or as
                ' a LineFitter.ResultFlags name. When there are none, the flags come straight from
                ' the fitters: only the low 16 bits of fitter 0 are kept, falling back to fitter 1
                ' when those are zero, so flags 0x10005 on fitter 0 give 5.
                If Results.ResultCount <> 0 Then
                    If Results.ResultErrorCode = CInt(ServerMsgResult.RESULT_ERRCODE_ZERO_EDGE_FOUND) Then
                        Return ServerMsgResult.RESULT_ERRCODE_ZERO_EDGE_FOUND.ToString
                    Else
                        Dim ResultFlag As ObmeRel.LineFitter.ResultFlags = CType(Results.ResultErrorCode, ObmeRel.LineFitter.ResultFlags)
                        Return ResultFlag.ToString
                    End If
                Else
                    Dim temp As Integer = CInt(lineFitter(0).iResultFlags) And 65535
                    If temp = 0 Then
                        temp = CInt(lineFitter(1).iResultFlags) And 65535
                    End If
                    ' The masked integer is returned as its decimal text.
                    Return temp
                End If
            End Get
        End Property
        <Description("RMS (Root mean square of the line fit.)"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultRMS() As Double
            Get
                ' ResultsData follows ResultIndex order: 0 RMS, 1 edges found, 2 edges used, 3
                ' thickness. The RMS passes through Single, so it carries Single precision despite
                ' the Double return type.
                Return CSng(Results.ResultsData(0))
            End Get
        End Property
        <Description("Number of edge points found."), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultNumEdgesFound() As Integer
            Get
                Return CInt(Results.ResultsData(1))
            End Get
        End Property
        <Description("Measured line thickness."), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultLineThickness() As Single
            Get
                Return CSng(Results.ResultsData(3))
            End Get
        End Property
        <Description("Number of edge points that remained after filtering"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultNumEdgesUsed() As Integer
            Get
                Return CInt(Results.ResultsData(2))
            End Get
        End Property

        <Description("Tool display mode"), Category("Display"), DefaultValue(0), Browsable(False)> _
        Public Property DisplayMode() As DisplayMode
            Get
                ' The getter reads only fitter 0 while the setter writes both, so the two agree as
                ' long as mode changes go through this property or SetToolGraphics.
                Return lineFitter(0).eDisplayMode
            End Get
            Set(ByVal Value As DisplayMode)
                lineFitter(0).eDisplayMode = Value
                lineFitter(1).eDisplayMode = Value
            End Set
        End Property

#End Region
#Region "ENumerations - Size, Operations and Inspection"
        ''' <summary>
        ''' Slot names for sSize. Each relative position is stored beside the absolute one so the
        ''' position properties can convert between them.
        ''' </summary>
        Enum eAsize
            oXpos
            oYpos
            oWidth
            oHeight
            oAngle
            oRelXpos
            oRelYpos
            oRelAngle
            oXoffset
            oYoffset
            oAngleOffset
        End Enum

        Enum iInspect
            oInsType = 0
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Slot names for iOpr. oDisplayPoints is pinned at 9, leaving slot 8 unnamed, and
        ''' oResultOnNotfound follows at 10, well inside the 21-slot array.
        ''' </summary>
        Enum iOperate
            oCamera
            oEdgeThresh
            oMaxEdgePoints
            oMaxIterations
            oWhichEdge
            oBiasFilter
            oShowResults
            oMaxResults
            oDisplayPoints = 9
            oResultOnNotfound
        End Enum

        ''' <summary>
        ''' Only one related tool is kept, so oVt has a single element.
        ''' </summary>
        Enum oVisionTools
            oRelTool = 0
        End Enum

        ''' <summary>
        ''' Slot names for sIns; oInsActual (2) receives the figure measured by InspectionTest.
        ''' </summary>
        Enum sInspect
            oInsMin = 0
            oInsMax
            oInsActual
        End Enum
        Enum sOperate
            oSigmaFilter
            oMinFilterDist
        End Enum

        ''' <summary>
        ''' These are the positions in ResultsData and the RIndex values handed out by
        ''' GetResultList.
        ''' </summary>
        Enum ResultIndex
            sRMS
            iNumEdgesFound
            iNumEdgesUsed
            sLineThickness
        End Enum

#End Region
#Region "Enumerations - Properties"
        ''' <summary>
        ''' NONE is 0, the default, which InspectionTest skips and InspectPassed shows as "N/A".
        ''' </summary>
        Public Enum LFInspectType
            NONE
            RESULT_RMS
            RESULT_ANGLE
            RESULT_NUM_EDGES_FOUND
            RESULT_NUM_EDGES_USED
            RESULT_LINE_THICKNESS
        End Enum
#End Region
    End Class

#End Region

#Region "Tool: ImageProcess"
    ' Must be placed inside the Vs class

    <Serializable()> Partial Public Class ImageProcess
        Implements IVisionTool
        'Must Implement Standard GUI properties for Handle and ToolName
#Region "Old Declares"
        <NonSerialized()> Dim trec As vbVsToolRect
#End Region
#Region "Declares"
        ''' <summary>
        ''' Set once the tool has run. Because the field is not serialized, a loaded tool starts as
        ''' not complete.
        ''' </summary>
        <NonSerialized()> Dim oIsComplete As Boolean
        Dim ToolName As String

#End Region

#Region "Properties - Set in Size Window"
        ''' <summary>
        ''' The shape is fixed to a rectangle, and assignments are ignored.
        ''' </summary>
        <Description("Tool Shape"), Browsable(False)> Public Property toolShape() As Shape Implements IVisionTool.toolShape
            Get
                Return Shape.Rectangle
            End Get
            Set(ByVal Value As Shape)
                'Not allowed
            End Set
        End Property

        <Description("Vision tool has been executed"), Browsable(False), Category("Status"), DefaultValue(0)> _
        Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property
        ''' <summary>
        ''' The handle properties expose the same handle fields that setToolHandles positions.
        ''' </summary>
        <Browsable(False)> ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property
        <Browsable(False)> ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property
        <Browsable(False)> ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property
        <Browsable(False)> ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property
        <Browsable(False)> ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property
        <Browsable(False)> Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property
        'Get and Set use in Designer Window
        <Description("Vision Tool Name"), Category("1. Identity"), DefaultValue(0)> Public Property Name() As String Implements IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property
        <Description("Vision Tool Type"), Category("1. Identity"), DefaultValue(0), Browsable(True)> Public ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsImageProcess
            End Get
        End Property

        ''' <summary>
        ''' Changing width or height repositions the handles at once, since setToolHandles reads
        ''' both.
        ''' </summary>
        <Description("Width of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Public Property width() As Single Implements IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                setToolHandles()
            End Set
        End Property
        <Description("Height of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Public Property height() As Single Implements IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
            End Set
        End Property
        <Description("X Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property xPos() As Single Implements IVisionTool.xPos
            Get
                ' With a linked tool, every read recomputes the world position from the stored
                ' relative offsets and caches it into both absolute slots, so reading xPos also
                ' refreshes the stored Y. Without a link, the stored absolute value is returned.
                If Not oVt(0) Is Nothing Then
                    Dim P As New PointF
                    P = vsGetWorldPosition(oVt(0), CSng(sSize(eAsize.oRelXpos)), CSng(sSize(eAsize.oRelYpos)))
                    sSize(eAsize.oXpos) = P.X
                    sSize(eAsize.oYpos) = P.Y
                    Return P.X
                Else
                    Return sSize(eAsize.oXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Stores the absolute X, then recalculates both relative offsets from the current
                ' absolute X and Y, so a later read through a link returns this position.
                sSize(eAsize.oXpos) = Value
                Dim P As New PointF
                P = vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = P.X
                sSize(eAsize.oRelYpos) = P.Y
                setToolHandles()
            End Set
        End Property
        <Description("Y Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property yPos() As Single Implements IVisionTool.yPos
            Get
                If Not oVt(0) Is Nothing Then
                    Dim P As New PointF
                    P = vsGetWorldPosition(oVt(0), CSng(sSize(eAsize.oRelXpos)), CSng(sSize(eAsize.oRelYpos)))
                    sSize(eAsize.oYpos) = P.Y
                    sSize(eAsize.oXpos) = P.X
                    Return P.Y
                Else
                    Return sSize(eAsize.oYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' As with xPos, the absolute Y is stored first and both relative offsets are then
                ' derived from the absolute pair.
                sSize(eAsize.oYpos) = Value
                Dim P As New PointF
                P = vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = P.X
                sSize(eAsize.oRelYpos) = P.Y
                setToolHandles()
            End Set
        End Property
#End Region
    End Class
#End Region

End Class
