' Defines an edge-finding vision tool whose settings live in small indexed arrays (iOpr, iIns,
' sIns, sSize), which the property grid edits through typed properties and PropertyQuery edits by
' string name. The tool's position can be stored relative to a reference tool held in oVt: the
' position getters convert it to world coordinates and cache the result in sSize, and the setters
' convert back. PerformScan runs an EdgeLocator along lines parallel to the tool's width, both
' above and below its centre, and leaves the chosen edge in Xres and Yres. The inspection, result
' and display properties read from or write to the CountRotPixels pixelWindow and the Results
' object. setToolHandles must run after any change to size or position so that the drag handles
' follow the tool.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Soap
Partial Public Class Vs

    Partial Public Class PointFinder

        ''' <summary>
        ''' Drag handles sit at the edge midpoints and at one corner, and setToolHandles positions
        ''' them. They are marked NonSerialized, so the formatter does not save them.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0

        ''' <summary>
        ''' Backing store returned and replaced by the Results property.
        ''' </summary>
        Private oResult As New ResultObject
        ''' <summary>
        ''' Has a single slot, indexed by oVisionTools.oRelTool. When it holds a tool, xPos, yPos
        ''' and angle are stored relative to that tool.
        ''' </summary>
        Private oVt(0) As ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' Indexed by eAsize, which uses slots 0 to 10: world position and angle, width and height,
        ''' and the offsets relative to the reference tool. The world slots also act as a cache that
        ''' the position getters refresh.
        ''' </summary>
        Private sSize(15) As Single
        ''' <summary>
        ''' sIns is indexed by sInspect, and iIns by iInspect, which holds the inspection type, the
        ''' label type and the pass/fail status (0 means pass).
        ''' </summary>
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' Indexed by iOperate: camera number, display mode, operation mode, threshold,
        ''' centre-result flag and show-results flag, among others.
        ''' </summary>
        Private iOpr(10) As Integer

        ''' <summary>
        ''' Gets or sets a setting by its string name. Names are matched exactly, so the lowercase
        ''' spelling is required. Values cross the interface as strings and are converted with CStr,
        ''' CInt or CSng.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Dim rc As PVCOMM.VisionServer.ErrorCodes = PVCOMM.VisionServer.ErrorCodes.Success
            Select Case Name
                Case "threshold"
                    ' A mode of 0 reads the value into Value. Any other mode parses Value and
                    ' stores it.
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(Threshold)
                    Else
                        ' CInt throws on non-numeric text and rounds fractional text, so "30.6"
                        ' stores 31.
                        Threshold = CInt(Value)
                    End If
                Case "inspectmin"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(InspectMin)
                    Else
                        InspectMin = CSng(Value)
                    End If
                Case "inspectmax"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(InspectMax)
                    Else
                        InspectMax = CSng(Value)
                    End If
                ' For an unknown name, the return code is PropertyNotFound and Value is left as
                ' passed.
                Case Else
                    rc = PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
            End Select
            Return rc
        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
            Dim rc As Integer
            Return rc
        End Function

        ''' <summary>
        ''' Stored in iOpr. PerformScan sends it to EdgeLocator.sThresh, SetToolProperties sends it
        ''' to pixelWindow.iEdgeThreshold, and EdgeThresholdImage sends it to the edge filter.
        ''' </summary>
        <Description("Threshold Value (0-255)"), DefaultValue(128), Category("3. Operation")> _
        Public Property Threshold() As Integer
            Get
                Return iOpr(iOperate.oThreshold)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oThreshold) = Value
            End Set
        End Property

        <Description("Select a tool name from the defined vision tools."), _
        Category("3. Operation"), _
        TypeConverter(GetType(ToolList)), _
        DefaultValue("")> _
        Public Property RelativeToolName() As String
            Get
                ' "NONE" is reported when no reference tool is set. Otherwise the reference tool's
                ' name is reported, as read by vsGetPropertyName.
                If oVt(oVisionTools.oRelTool) Is Nothing Then
                    Return "NONE"
                End If
                Dim relTool As ObmeRelInterface.IVisionTool = oVt(oVisionTools.oRelTool)
                Return vsGetPropertyName(relTool)
            End Get
            Set(ByVal Value As String)
                ' The reference is cleared before the search. If no tool in vsToolList matches the
                ' name, or a circular link is found, the tool is left with no reference.
                oVt(oVisionTools.oRelTool) = Nothing
                vsSelectedRelChanged = True
                Dim relTool As ObmeRelInterface.IVisionTool
                Dim saveAngle, saveX, saveY As Double
                For Each relTool In vsToolList
                    If vsGetPropertyName(relTool) = Value Then
                        ' Stops the tool from referring, directly or through a chain, back to
                        ' itself.
                        If vsCheckCircularLink(relTool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Exit Property
                        End If
                        ' Because the reference was cleared just above, these getters return the
                        ' cached world position and angle from sSize. They must be read before the
                        ' new reference is assigned.
                        saveX = xPos
                        saveY = yPos
                        saveAngle = angle
                        oVt(oVisionTools.oRelTool) = relTool
                        ' Writing the saved world values back through the setters makes them
                        ' compute new relative offsets against the new reference tool. As a
                        ' result, the tool stays where it was on screen instead of jumping.
                        xPos = CSng(saveX)
                        yPos = CSng(saveY)
                        angle = CSng(saveAngle)
                        setToolHandles()
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Selects whether PerformScan shows the EdgeLocator search graphics (display mode 101) or
        ''' none (0).
        ''' </summary>
        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool DisplayMode")> _
        Public Property ToolDisplayMode() As tDisplayMode
            Get
                Return CType(iOpr(iOperate.oWindowMode), tDisplayMode)
            End Get
            Set(ByVal Value As tDisplayMode)
                iOpr(iOperate.oWindowMode) = Value
            End Set
        End Property

        ''' <summary>
        ''' Picks the branch in PerformScan: NearestEdge keeps the closest hit, and AverageEdge
        ''' averages the X values of all hits.
        ''' </summary>
        <DefaultValue(0), Browsable(False), Category("3A. Advanced Operation"), Description("Tool Operation Mode")> _
        Public Property ToolOperation() As tOperationMode
            Get
                Return CType(iOpr(iOperate.oOperationMode), tOperationMode)
            End Get
            Set(ByVal Value As tOperationMode)
                iOpr(iOperate.oOperationMode) = Value
            End Set
        End Property

        <Browsable(False), Description("Result Mode"), DefaultValue(0), Category("3A. Advanced Operation")> _
        Public Property CenterResult() As Boolean
            Get
                ' The setter stores CInt(True), which is -1, so the getter tests for any non-zero
                ' value instead of comparing with 1.
                Return iOpr(iOperate.oResultCenter) <> 0
            End Get
            Set(ByVal Value As Boolean)
                iOpr(iOperate.oResultCenter) = CInt(Value)
            End Set
        End Property

        <Browsable(False), Description("DisplayMode"), DefaultValue(128), Category("3B. Super Advanced")> _
        Public Property SA_DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Reads and writes the same pixelWindow.eDisplayMode field as the DisplayMode
                ' property. A change through either one shows up in both.
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

        <DefaultValue(128), Category("3B. Super Advanced"), Browsable(False), Description("ShowOptions")> _
        Public Property SA_ShowOptions() As ObmeRel.CountRotPixels.ShowOptions
            Get
                Return pixelWindow.iShowStage
            End Get
            Set(ByVal Value As ObmeRel.CountRotPixels.ShowOptions)
                pixelWindow.iShowStage = Value
            End Set
        End Property

        <Description("Shape"), DefaultValue(128), Category("3B. Super Advanced"), Browsable(False)> _
        Public Property SA_Circular() As Boolean
            Get
                ' Stored as an integer on pixelWindow, with True written as -1. Any non-zero value
                ' reads back as True.
                Return pixelWindow.yCircular <> 0
            End Get
            Set(ByVal Value As Boolean)
                pixelWindow.yCircular = CInt(Value)
            End Set
        End Property

        <Description("Mode"), DefaultValue(128), Browsable(False), Category("3B. Super Advanced")> _
        Public Property SA_Mode() As ObmeRel.CountRotPixels.Mode
            Get
                Return pixelWindow.eMode
            End Get
            Set(ByVal Value As ObmeRel.CountRotPixels.Mode)
                pixelWindow.eMode = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Type")> _
        Public Property InspectType() As LFInspectType
            Get
                Return CType(iIns(iInspect.oInsType), LFInspectType)
            End Get
            Set(ByVal Value As LFInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property

        <DefaultValue(0), Category("4. Inspection Settings"), Description("Inspect Label Type")> _
        Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return CType(iIns(iInspect.oInsLabelType), ObmeRelInterface.InspectLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Status")> _
        Public ReadOnly Property InspectPassed() As String
            Get
                ' Reports "N/A" when no inspection type is set (type 0), whatever the status slot
                ' holds. Otherwise a status of 0 is reported as "Pass" and anything else as
                ' "Fail".
                If iIns(iInspect.oInsType) = 0 Then
                    Return "N/A"
                End If
                If iIns(iInspect.oInsStt) = 0 Then
                    Return "Pass"
                End If
                Return "Fail"
            End Get
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Actual Result"), DefaultValue(0)> _
        Public ReadOnly Property InspectActual() As String
            Get
                ' Shows the value that InspectionTest writes, which is reset to 0 at the start of
                ' each test.
                Return CStr(sIns(sInspect.oInsActual))
            End Get
        End Property

        <Description("Select Result"), Category("5. Results Settings"), DefaultValue(0), Browsable(False)> _
        Public Property ResultSelect() As Integer
            Get
                ' Delegated to the Results object. The ResultXPos, ResultYPos and ResultAngle
                ' properties below report the result that it selects.
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <DefaultValue(0), Category("6. Results"), Description("X position of selected result")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), Description("Y position of selected result"), DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Description("Angle of selected result"), DefaultValue(0), Category("6. Results")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Browsable(False), Category("6. Results"), DefaultValue(0), Description("Number of results available")> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <Category("6. Results"), Description("Tool Error Code"), DefaultValue(0)> _
        Public ReadOnly Property ResultErrorCode() As String
            Get
                ' With results present, the error code is shown by name: either as
                ' VISION_TOOL_NO_RESULTS or as the names of the CountRotPixels result flags it
                ' contains.
                If Results.ResultCount <> 0 Then
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then
                        Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                    End If
                    Dim flags As ObmeRel.CountRotPixels.ResultFlags = CType(Results.ResultErrorCode, ObmeRel.CountRotPixels.ResultFlags)
                    Return flags.ToString()
                End If
                ' With no results, only the low 16 bits of pixelWindow's flags are shown, as a
                ' decimal number. For example, flags of 65539 (hex 10003) display as "3".
                Return CStr(CInt(pixelWindow.iResultFlags) And 65535)
            End Get
        End Property

        ''' <summary>
        ''' Has the same backing field as SA_DisplayMode, but is tagged with the "Display" category.
        ''' </summary>
        <Browsable(False), DefaultValue(0), Category("Display"), Description("Tool display mode")> _
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets the defaults, builds the CountRotPixels and EdgeLocator on the camera image that
        ''' was passed in, and then calls InitButtons. Threshold starts at 30, and both inspection
        ''' settings start at NONE.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            ' The camera number is taken from vsCamNum at construction time.
            iOpr(iOperate.oCamera) = vsCamNum
            iOpr(iOperate.oShowResults) = 1
            eGraphic = Graphics
            Dim toolRect As ObmeRel.vbVsToolRect
            ReDim toolRect.dCenter(2)
            toolRect.dCenter(0) = 100
            toolRect.dCenter(1) = 100
            toolRect.dAngle = 0
            toolRect.dHeight = 100
            toolRect.dWidth = 100
            pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
            EdgeLocator = New ObmeRel.EdgeLocator(camImage.oCamImage, 2048, 1000)
            ' Both image objects start in display mode 100, which is the same value
            ' SetToolGraphics uses for a single result.
            EdgeLocator.eDisplayMode = CType(100, ObmeRel.DisplayMode)
            pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
            Threshold = 30
            pixelWindow.iShowStage = CType(0, ObmeRel.CountRotPixels.ShowOptions)
            InspectType = LFInspectType.NONE
            InspectLabel = ObmeRelInterface.InspectLabelType.NONE
            InitButtons()
        End Sub

        ''' <summary>
        ''' Places the EdgeLocator on one scan line. The line starts at the tool's left edge,
        ''' shifted up or down by offset, and is then rotated by angle (in degrees, as
        ''' Matrix.RotateAt expects) about point. For example, with xPos 200, width 100, yPos 150,
        ''' offset 10 and angle 0, the line starts at (150, 160) and runs for 100 units.
        ''' </summary>
        Private Sub setToolPosition(ByVal angle As Single, ByVal point As PointF, ByVal offset As Double)
            Dim mx As New System.Drawing.Drawing2D.Matrix
            mx.RotateAt(angle, point)
            Dim pts(0) As PointF
            pts(0).X = xPos - width / 2
            pts(0).Y = CSng(yPos + offset)
            mx.TransformPoints(pts)
            mx.Reset()
            EdgeLocator.dStart(0) = pts(0).X
            EdgeLocator.dStart(1) = pts(0).Y
            EdgeLocator.dAngle = angle
            ' The scan length equals the tool width, so every line crosses the whole tool.
            EdgeLocator.dLength = sSize(eAsize.oWidth)
        End Sub

        ''' <summary>
        ''' Handles are placed only from xPos, yPos, width and height; the tool's angle is not
        ''' applied to them. The width, height, position and angle setters all call this method.
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            ' Top has the larger Y value. For example, with yPos 150 and height 60, the top handle
            ' sits at 180 and the bottom handle at 120.
            oTopHandle.Ypos = yPos + height / 2
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - height / 2
            oLeftHandle.XPos = xPos - width / 2
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + width / 2
            oRightHandle.Ypos = yPos
            ' The rotate handle sits on the corner with the lower X and lower Y values.
            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2
        End Sub

        ''' <summary>
        ''' Clears the actual value and then checks pixelWindow's result flags. If any flag is set,
        ''' the flags are returned through InspectionResult. Otherwise InspectionResult keeps the
        ''' value the caller passed in, because the only inspection type, NONE, takes no action.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                sIns(sInspect.oInsActual) = 0
                If pixelWindow.iResultFlags <> CType(0, ObmeRel.CountRotPixels.ResultFlags) Then
                    sIns(sInspect.oInsActual) = 0
                    InspectionResult = CInt(pixelWindow.iResultFlags)
                    Exit Sub
                End If
                Select Case iIns(iInspect.oInsType)
                    Case LFInspectType.NONE
                End Select
            Catch ex As Exception
                ' Exceptions are reported in a message box and are not passed on to the caller.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the pixelWindow overlay: display mode 0 when the overlay is off in run mode, and
        ''' otherwise 100, switching to 101 when Index is greater than 1.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                ' An overlay value not listed here leaves the display mode unchanged.
                Select Case vsToolOverlay
                    Case GraphicMode.GraphicAutomatic
                        pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = CType(101, ObmeRel.DisplayMode)
                        End If
                    Case GraphicMode.GraphicOff
                        pixelWindow.eDisplayMode = CType(0, ObmeRel.DisplayMode)
                    Case GraphicMode.GraphicOn
                        pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = CType(101, ObmeRel.DisplayMode)
                        End If
                End Select
            Else
                ' Outside run mode, the overlay setting is ignored and the same 100/101 rule is
                ' applied.
                pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
                If Index > 1 Then
                    pixelWindow.eDisplayMode = CType(101, ObmeRel.DisplayMode)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the Threshold property to pixelWindow; it is not applied until this method is
        ''' called.
        ''' </summary>
        Private Sub SetToolProperties()
            pixelWindow.iEdgeThreshold = Threshold
        End Sub

        ''' <summary>
        ''' Draws the tool rectangle and then sweeps scan lines from the centre outwards in both
        ''' directions until it reaches half the height. resNone stays True, and Xres and Yres stay
        ''' at their starting values, until some line finds an edge.
        ''' </summary>
        Private Sub PerformScan(ByVal Angle As Double, ByVal tP As PointF)
            Dim sumX As Double
            Dim vDraw As VsDraw
            ' Starts far above any real location, so the first edge found always becomes the
            ' nearest in NearestEdge mode.
            Dim minLoc As Double = 1.0E+38
            resNone = True
            Dim pixelSize(1) As Double
            Dim mmSize(1) As Double
            pixelSize(0) = 1
            pixelSize(1) = 1
            ' Converts a 1×1 pixel size to millimetres. The X size becomes the spacing between
            ' scan lines.
            vsCamI.MMPerPixel(pixelSize, mmSize)
            Dim stepSize As Double = mmSize(0)
            vDraw = New VsDraw
            ' The rectangle is drawn at the tool's current world position and at the scan angle
            ' that was passed in, before any edge is searched.
            vDraw.Rectangle(eGraphic, xPos, yPos, width, height, CSng(Angle), Color.Orange, Color.Blue)
            Xres = 1000
            Yres = 1000
            ' Each scan line asks for a single edge, using the tool's Threshold.
            EdgeLocator.lDesiredGrads = CType(1, ObmeRel.EdgeLocator.DesiredGrads)
            EdgeLocator.sThresh = CShort(iOpr(iOperate.oThreshold))
            EdgeLocator.iNumEdges = 1
            ' Display modes other than the two listed leave the EdgeLocator's display mode
            ' unchanged.
            Select Case ToolDisplayMode
                Case tDisplayMode.DisplaySearch
                    EdgeLocator.eDisplayMode = CType(101, ObmeRel.DisplayMode)
                Case tDisplayMode.NoDisplay
                    EdgeLocator.eDisplayMode = CType(0, ObmeRel.DisplayMode)
            End Select
            Dim rc, found As Integer
            Dim avgOffset, nearOffset As Double
            Select Case ToolOperation
                Case tOperationMode.AverageEdge
                    found = 0
                    sumX = 0
                    ' Offsets run from 0 to half the height in steps of stepSize, and each offset
                    ' is scanned on both sides. For example, with height 10 and stepSize 0.5 there
                    ' are 11 offsets and 22 scans. Offset 0 is scanned twice, once for +0 and once
                    ' for -0.
                    For avgOffset = 0 To height / 2 Step stepSize
                        setToolPosition(CSng(Angle), tP, avgOffset)
                        rc = EdgeLocator.LocateEdges()
                        rc = CInt(EdgeLocator.iResultFlags)
                        ' A hit counts only when the low 16 bits of the result flags are clear and
                        ' at least one edge was reported.
                        If (rc And 65535) = 0 And EdgeLocator.iNumEdges > 0 Then
                            Xres = EdgeLocator.pdEdgeCoords(0)
                            Yres = EdgeLocator.pdEdgeCoords(1)
                            sumX += EdgeLocator.pdEdgeCoords(0)
                            resNone = False
                            found += 1
                        End If
                        ' This is the mirror line, the same distance below the centre.
                        setToolPosition(CSng(Angle), tP, -avgOffset)
                        rc = EdgeLocator.LocateEdges()
                        rc = CInt(EdgeLocator.iResultFlags)
                        If (rc And 65535) = 0 And EdgeLocator.iNumEdges > 0 Then
                            Xres = EdgeLocator.pdEdgeCoords(0)
                            Yres = EdgeLocator.pdEdgeCoords(1)
                            sumX += EdgeLocator.pdEdgeCoords(0)
                            resNone = False
                            found += 1
                        End If
                    Next
                    ' Only X is averaged. Y is taken from the tool centre, and the per-hit Xres
                    ' and Yres values set in the loop are replaced here. With no edge found they
                    ' keep 1000, 1000.
                    If found > 0 Then
                        Xres = sumX / found
                        Yres = yPos
                    End If
                Case tOperationMode.NearestEdge
                    For nearOffset = 0 To height / 2 Step stepSize
                        setToolPosition(CSng(Angle), tP, nearOffset)
                        rc = EdgeLocator.LocateEdges()
                        rc = CInt(EdgeLocator.iResultFlags)
                        ' Keeps the hit with the smallest location along its own scan line, which
                        ' is the edge closest to the scan's starting side. A later hit that is
                        ' only equal is ignored, so the first one found is kept.
                        If (rc And 65535) = 0 And EdgeLocator.iNumEdges > 0 AndAlso EdgeLocator.pfEdgeLocs(0) < minLoc Then
                            minLoc = EdgeLocator.pfEdgeLocs(0)
                            Xres = EdgeLocator.pdEdgeCoords(0)
                            Yres = EdgeLocator.pdEdgeCoords(1)
                            resNone = False
                        End If
                        setToolPosition(CSng(Angle), tP, -nearOffset)
                        rc = EdgeLocator.LocateEdges()
                        rc = CInt(EdgeLocator.iResultFlags)
                        If (rc And 65535) = 0 And EdgeLocator.iNumEdges > 0 AndAlso EdgeLocator.pfEdgeLocs(0) < minLoc Then
                            minLoc = EdgeLocator.pfEdgeLocs(0)
                            Xres = EdgeLocator.pdEdgeCoords(0)
                            Yres = EdgeLocator.pdEdgeCoords(1)
                            resNone = False
                        End If
                    Next
            End Select
        End Sub

        Private Function PerformOperation(ByVal Prompt As Boolean) As Integer
            Dim rc As Integer = 0
            Return rc
        End Function

        ''' <summary>
        ''' Thresholds the tool's axis-aligned area (centre xPos, yPos and size width by height,
        ''' with the rectangle's angle left at 0) on the camera image. Source and destination are
        ''' the same image, so the frame is changed in place.
        ''' </summary>
        Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
            Dim thresh As ObmeRel.Threshold
            Dim rectHeight As Double
            Dim rect As ObmeRel.vbVsToolRect
            ReDim rect.dCenter(1)
            Dim rectWidth As Double
            Dim centerX As Double = xPos
            Dim centerY As Double = yPos
            rectWidth = width
            rectHeight = height
            rect.dCenter(0) = centerX
            rect.dCenter(1) = centerY
            rect.dWidth = rectWidth
            rect.dHeight = rectHeight
            thresh = New ObmeRel.Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, rect, vsCamI.oCamImage, 7, 0)
            thresh.DoIt()
        End Sub

        ''' <summary>
        ''' Runs an edge filter over the same axis-aligned tool area of the camera image, writing
        ''' the result back into that image.
        ''' </summary>
        Private Sub EdgeThresholdImage(ByVal Thresh As Integer)
            Dim edgeFilter As ObmeRel.EdgeFilter
            Dim rectHeight As Double
            Dim rect As ObmeRel.vbVsToolRect
            ReDim rect.dCenter(1)
            Dim rectWidth As Double
            Dim centerX As Double = xPos
            Dim centerY As Double = yPos
            rectWidth = width
            rectHeight = height
            rect.dCenter(0) = centerX
            rect.dCenter(1) = centerY
            rect.dWidth = rectWidth
            rect.dHeight = rectHeight
            edgeFilter = New ObmeRel.EdgeFilter(vsCamI.oCamImage, 7, rect, CType(1, ObmeRel.EdgeFilter.Method), Thresh, vsCamI.oCamImage, 7, 0)
            ' The filter's iThreshold is set from the Threshold property after construction,
            ' separately from the Thresh argument passed to the constructor.
            edgeFilter.iThreshold = Threshold
            edgeFilter.DoIt()
        End Sub

        ''' <summary>
        ''' NONE (0) is the only inspection type, so InspectPassed reports "N/A" unless the
        ''' inspection type slot is set to some other value directly.
        ''' </summary>
        Enum LFInspectType
            NONE = 0
        End Enum

        Enum ResultIndex
            iResultFlag = 0
        End Enum

        ''' <summary>
        ''' These are the slot indices into sSize. World values are in slots 0 to 4, and values
        ''' relative to the reference tool are in slots 5 to 7.
        ''' </summary>
        Enum eAsize
            oXpos = 0
            oYpos = 1
            oWidth = 2
            oHeight = 3
            oAngle = 4
            oRelXpos = 5
            oRelYpos = 6
            oRelAngle = 7
            oXoffset = 8
            oYoffset = 9
            oAngleOffset = 10
        End Enum

        Enum iInspect
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' These are the slot indices into iOpr. The constructor sets oCamera and oShowResults, and
        ''' the operation properties use the rest.
        ''' </summary>
        Enum iOperate
            oCamera = 0
            oWindowMode = 1
            oShowRulers = 2
            oOperationMode = 3
            oThreshold = 4
            oResultCenter = 5
            oShowResults = 6
            oMaxResults = 7
            oResultOnNotFound = 8
        End Enum

        Enum oVisionTools
            oRelTool = 0
        End Enum

        Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        Enum sOperate
            none = 0
        End Enum

        Enum tDisplayMode
            NoDisplay = 0
            DisplaySearch = 1
        End Enum

        ''' <summary>
        ''' NearestEdge is 0, so a new tool uses the nearest-edge scan unless ToolOperation is
        ''' changed.
        ''' </summary>
        Enum tOperationMode
            NearestEdge = 0
            AverageEdge = 1
        End Enum

    End Class

    <Serializable()> Partial Public Class FindMid
        Implements ObmeRelInterface.IVisionTool


        ''' <summary>
        ''' Backing field for the Name property. It is serialized, unlike the fields marked
        ''' NonSerialized below.
        ''' </summary>
        Private LineFitterName As String
        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect

        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean

        ''' <summary>
        ''' The shape is always reported as Rectangle. The setter ignores its value.
        ''' </summary>
        <Browsable(False), Description("Tool Shape")> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)
                'do nothing
            End Set
        End Property

        ''' <summary>
        ''' Backed by a NonSerialized field, so it reads False after the tool has been deserialized.
        ''' </summary>
        <DefaultValue(0)> _
        <Category("Status")> _
        <Description("Vision tool has been executed")> _
        <Browsable(False)> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' The handle properties expose the handle objects themselves, so a caller that moves a
        ''' handle moves the same instance setToolHandles updates.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        <Browsable(False)> _
        Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        <DefaultValue(0)> _
        <Category("1. Identity"), Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return LineFitterName
            End Get
            Set(ByVal Value As String)
                LineFitterName = Value
            End Set
        End Property

        <Browsable(True), Category("1. Identity"), Description("Vision Tool Type"), DefaultValue(0)> _
        Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                ' This is the tool type reported to the host, through the IVisionTool interface.
                Return ObmeRelInterface.ToolType.VsFindCenterLine
            End Get
        End Property

        ''' <summary>
        ''' Changing the size repositions the handles right away. The centre stays fixed, so the
        ''' tool grows equally on both sides.
        ''' </summary>
        <Category("2. Placement / Size"), Description("Height of Tool"), DefaultValue(0)> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Width of Tool"), DefaultValue(0)> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("X Position"), DefaultValue(0)> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                ' With a reference tool, the world position is computed from the stored relative
                ' offsets. Both world slots are refreshed, so they hold the last computed position
                ' if the reference is removed later.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    Dim tp As New PointF
                    tp = vsGetWorldPosition(oVt(oVisionTools.oRelTool), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = tp.X
                    sSize(eAsize.oYpos) = tp.Y
                    Return tp.X
                Else
                    Return sSize(eAsize.oXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' The new world X is stored, and the relative offsets are recomputed from both
                ' world slots. The Y slot therefore needs to be current, which it is after any
                ' earlier read of xPos or yPos.
                Me.sSize(eAsize.oXpos) = Value
                Dim tp As New PointF
                tp = vsGetRelativePosition(Me.oVt(oVisionTools.oRelTool), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                Me.sSize(eAsize.oRelXpos) = tp.X
                Me.sSize(eAsize.oRelYpos) = tp.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Y Position"), DefaultValue(0)> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    Dim tp As New PointF
                    tp = vsGetWorldPosition(oVt(oVisionTools.oRelTool), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oYpos) = tp.Y
                    sSize(eAsize.oXpos) = tp.X
                    Return tp.Y
                Else
                    Return sSize(eAsize.oYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' This mirrors the xPos setter: the new world Y is stored, and the relative
                ' offsets are rebuilt from both world slots.
                Me.sSize(eAsize.oYpos) = Value
                Dim tp As New PointF
                tp = vsGetRelativePosition(Me.oVt(oVisionTools.oRelTool), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                Me.sSize(eAsize.oRelXpos) = tp.X
                Me.sSize(eAsize.oRelYpos) = tp.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative Y Position"), DefaultValue(0)> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Without a reference tool, the relative offset reads as 0, whatever is stored.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    Return sSize(eAsize.oRelYpos)
                Else
                    Return 0
                End If
            End Get
            Set(ByVal Value As Single)
                ' Without a reference tool, the stored relative Y is forced to 0.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    sSize(eAsize.oRelYpos) = Value
                Else
                    sSize(eAsize.oRelYpos) = 0
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative X Position"), DefaultValue(0)> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    Return sSize(eAsize.oRelXpos)
                Else
                    Return 0
                End If
            End Get
            Set(ByVal Value As Single)
                ' The value is stored whether or not a reference tool is set, but the getter
                ' reports it only while a reference exists.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    sSize(eAsize.oRelXpos) = Value
                Else
                    sSize(eAsize.oRelXpos) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative Angle"), DefaultValue(0)> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    Return sSize(eAsize.oRelAngle)
                Else
                    Return 0
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    sSize(eAsize.oRelAngle) = Value
                Else
                    sSize(eAsize.oRelAngle) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Angle"), DefaultValue(0)> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' With a reference tool, the world angle is rebuilt from the reference and the
                ' stored relative angle, and is cached in the world slot.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    sSize(eAsize.oAngle) = vsGetTotalAngle(oVt(oVisionTools.oRelTool), sSize(eAsize.oRelAngle))
                End If
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                ' The relative angle is updated only while a reference exists. The world angle is
                ' always stored.
                If oVt(oVisionTools.oRelTool) IsNot Nothing Then
                    sSize(eAsize.oRelAngle) = vsGetRelativeAngle(oVt(oVisionTools.oRelTool), Value)
                End If
                sSize(eAsize.oAngle) = Value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' The getter has no body, so it returns False, and the setter discards its value.
        ''' </summary>
        <Category("3. Operation"), _
        Browsable(False), _
        DefaultValue(False), _
        Description("Automatically Set tool properties.") _
        > _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get

            Set(ByVal value As Boolean)

            End Set
        End Property

    End Class

End Class
