Imports System.ComponentModel
Imports PVCOMM.VisionServer

Partial Public Class Vs

#Region "Line Fitter"
    ''' <summary>
    ''' Tool used to fit a line to an edge. The rectangle's width runs along the expected line and
    ''' the edge scans run across it, so a box at angle 0 fits a level edge and one at angle 90 an
    ''' upright edge. The result is the fitted line: the point of it nearest the box center, at the
    ''' fitted angle.
    ''' </summary>
    <Serializable()> Public Class LineFitter
        Implements ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' The runtime objects below are not saved with the tool. InitTool sets them up again
        ''' after loading.
        ''' </summary>
        <NonSerialized()> Public lineFitter As ObmeRel.LineFitter
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0
        <NonSerialized()> Private oButtonNames(0) As String
        <NonSerialized()> Private oButtonEnabled(0) As Boolean

        Private ToolName As String
        Private oResult As New ResultObject
        ''' <summary>
        ''' One slot: the reference tool the line fitter is placed relative to.
        ''' </summary>
        Private oVt(0) As ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' InspectionTest switches on these values as stored in iIns(oInsType); NONE skips the
        ''' limit check.
        ''' </summary>
        Enum LFInspectType
            NONE
            RESULT_RMS
            RESULT_ANGLE
            RESULT_NUM_EDGES_FOUND
            RESULT_NUM_EDGES_USED
        End Enum
        Enum iOperate
            oCamera
            oEdgeThresh
            oMaxEdgePoints
            oUseWhichEdge
            oShowResults
            oMaxResults
            oResultOnNotFound
        End Enum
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
        Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        Private sSize(15) As Single
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private iOpr(10) As Integer

        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            ' The tool starts on whichever camera is globally current when it is created.
            iOpr(iOperate.oCamera) = VsGlobal.vsCamNum
            iOpr(iOperate.oShowResults) = ObmeRelInterface.VsResultType.LINE
            eGraphic = Graphics
            lineFitter = New ObmeRel.LineFitter(camImage.oCamImage)
            ' The GUI settings start from the fitter's own defaults.
            Me.UseWhichEdge = lineFitter.sUseWhichEdges
            Me.MaxEdgePoints = lineFitter.sMaxEdgePoints
            Me.EdgeThreshold = lineFitter.sThresh
            Me.InspectType = LFInspectType.NONE
            Me.InspectLabel = ObmeRelInterface.InspectLabelType.NONE
            InitButtons()
        End Sub

#Region "Vision Tool Interface Functions"

        <Description("Tool Shape"), Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)

            End Set
        End Property

        <Category("Status"), DefaultValue(False), Browsable(False), Description("Vision tool has been executed")> Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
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

        <Category("1. Identity"), DefaultValue("0"), Description("Vision Tool Name")> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Browsable(True), Description("Vision Tool Type")> Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsLineFitter
            End Get
        End Property

#End Region

#Region "Visible Properties"

        <Category("2. Placement / Size"), DefaultValue(CSng(0)), Description("Width of Tool (along the line)")> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(CSng(0)), Description("Height of Tool (across the line)")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("X Position"), DefaultValue(CSng(0))> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                ' When linked, the world position is derived from the reference tool plus the
                ' relative offset, and cached in the absolute slots.
                If oVt(0) IsNot Nothing Then
                    Dim tempXY As PointF = VsGlobal.vsGetWorldPosition(oVt(0), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = tempXY.X
                    sSize(eAsize.oYpos) = tempXY.Y
                End If
                Return sSize(eAsize.oXpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXpos) = Value
                Dim tempXY As PointF = VsGlobal.vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = tempXY.X
                sSize(eAsize.oRelYpos) = tempXY.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Y Position"), DefaultValue(CSng(0))> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim tempXY As PointF = VsGlobal.vsGetWorldPosition(oVt(0), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = tempXY.X
                    sSize(eAsize.oYpos) = tempXY.Y
                End If
                Return sSize(eAsize.oYpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYpos) = Value
                Dim tempXY As PointF = VsGlobal.vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = tempXY.X
                sSize(eAsize.oRelYpos) = tempXY.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative X Position"), DefaultValue(CSng(0))> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                ' Without a reference tool the relative values always read as 0.
                If oVt(0) Is Nothing Then Return 0
                Return sSize(eAsize.oRelXpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oRelXpos) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative Y Position"), DefaultValue(CSng(0))> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then Return 0
                Return sSize(eAsize.oRelYpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oRelYpos) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative Angle"), DefaultValue(CSng(0))> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then Return 0
                Return sSize(eAsize.oRelAngle)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oRelAngle) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Angle (direction of the line)"), DefaultValue(CSng(0))> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' When linked, the total angle is the reference angle plus the relative angle.
                If oVt(0) IsNot Nothing Then
                    sSize(eAsize.oAngle) = VsGlobal.vsGetTotalAngle(oVt(0), sSize(eAsize.oRelAngle))
                End If
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                If oVt(0) IsNot Nothing Then
                    sSize(eAsize.oRelAngle) = VsGlobal.vsGetRelativeAngle(oVt(0), Value)
                End If
                sSize(eAsize.oAngle) = Value
                setToolHandles()
            End Set
        End Property

        <Category("3. Operation"), Description("Camera Number (1-6)"), DefaultValue(CInt(0))> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    MessageBox.Show("Camera range is (1-" + 24.ToString + ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), Description("Training Required"), DefaultValue(CInt(0)), Browsable(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Category("3. Operation"), DefaultValue(False), Browsable(False), Description("Automatically Set tool properties.")> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Edge Strength")> Public Property EdgeThreshold() As Integer
            Get
                Return iOpr(iOperate.oEdgeThresh)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oEdgeThresh) = Value
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Tool operating mode")> Public Property UseWhichEdge() As ObmeRel.LineFitter.UseWhichEdges
            Get
                Return CType(iOpr(iOperate.oUseWhichEdge), ObmeRel.LineFitter.UseWhichEdges)
            End Get
            Set(ByVal Value As ObmeRel.LineFitter.UseWhichEdges)
                iOpr(iOperate.oUseWhichEdge) = Value
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(""), Description("Select a tool name from the defined vision tools."), TypeConverterAttribute(GetType(ToolList))> Public Property RelativeToolName() As String
            Get
                If oVt(0) Is Nothing Then Return "NONE"
                Return vsGetPropertyName(oVt(0))
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so a name that matches no tool, including "NONE",
                ' leaves the tool unlinked.
                oVt(0) = Nothing
                vsSelectedRelChanged = True
                For Each it2 As ObmeRelInterface.IVisionTool In vsToolList
                    If vsGetPropertyName(it2) = Value Then
                        If vsCheckCircularLink(it2, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        ' Position and angle are written back after linking, so the tool stays
                        ' where it was shown.
                        Dim x As Single = xPos, y As Single = yPos, a As Single = angle
                        oVt(0) = it2
                        xPos = x
                        yPos = y
                        angle = a
                        Exit For
                    End If
                Next
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool Max edge points")> Public Property MaxEdgePoints() As Integer
            Get
                Return iOpr(iOperate.oMaxEdgePoints)
            End Get
            Set(ByVal Value As Integer)
                ' Values below 2 are ignored without error, and the previous value stays.
                If Value >= 2 Then
                    iOpr(iOperate.oMaxEdgePoints) = Value
                End If
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Min Value"), DefaultValue(CSng(0))> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMin) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(CSng(0))> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMax) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(LFInspectType.NONE), Description("Inspect Type")> Public Property InspectType() As LFInspectType
            Get
                Return CType(iIns(iInspect.oInsType), LFInspectType)
            End Get
            Set(ByVal Value As LFInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(ObmeRelInterface.InspectLabelType.NONE), Description("Inspect Label Type")> Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return CType(iIns(iInspect.oInsLabelType), ObmeRelInterface.InspectLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Show Result Graphics"), DefaultValue(CInt(0))> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(iOperate.oShowResults), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(iOperate.oShowResults) = CInt(Value)
            End Set
        End Property

        <Category("5. Results Settings"), Description("X offset applied to result"), DefaultValue(CSng(0))> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Y offset applied to result"), DefaultValue(CSng(0))> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Angle offset applied to result"), DefaultValue(CSng(0))> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Maximum number of requested results"), DefaultValue(CInt(0)), Browsable(False)> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Browsable(True), Description("Output result if not found"), DefaultValue(CBool(0))> Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Doit copies vsResultOnNotFound in here at the start of every run.
                Return iOpr(iOperate.oResultOnNotFound) <> 0
            End Get
        End Property

        <Category("6. Results"), Description("Result Type"), DefaultValue(CInt(0)), Browsable(False)> Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.LINE
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim VT As New System.Collections.ArrayList
                If oVt(0) IsNot Nothing Then VT.Add(oVt(0))
                Return VT
            End Get
        End Property

#End Region

#Region "Result Methods"
        <Category("6. Results"), DefaultValue(0), Description("X position of selected result")> Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Y position of selected result")> Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Angle of selected result")> Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Tool Error Code")> Public ReadOnly Property ResultErrorCode() As String
            Get
                ' Without results the fitter's own flags of the last fit are shown.
                ' Negative codes are the program's own (not found, or a failed reference result).
                If Results.ResultCount = 0 Then Return lineFitter.iResultFlags.ToString()
                If Results.ResultErrorCode < 0 Then Return CType(Results.ResultErrorCode, ErrorCodes).ToString()
                Return CType(Results.ResultErrorCode, ObmeRel.LineFitter.ResultFlags).ToString()
            End Get
        End Property
        ''' <summary>
        ''' The slots of sData match GetResultList: 0 RMS, 1 edges found, 2 edges used.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("RMS (Root mean square of the line fit.)")> Public ReadOnly Property ResultRMS() As Double
            Get
                Return Results.ResultsData(0)
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Number of edge points found.")> Public ReadOnly Property ResultNumEdgesFound() As Integer
            Get
                Return CInt(Results.ResultsData(1))
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Number of edge points that remained after filtering")> Public ReadOnly Property ResultNumEdgesUsed() As Integer
            Get
                Return CInt(Results.ResultsData(2))
            End Get
        End Property
#End Region

        '*****************************************************************
        ' Doit
        '   Purpose:
        '       Fits a line to the edge points that scans across the tool's rectangle find,
        '       once at the tool's own place or once for each result of its reference tool.
        '
        '   Return Value:
        '       Error Return Code (the error bits of the last fit)
        '*****************************************************************
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode,
                       ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            ' Later calls in the same cycle return the first run's result until ClearLinks.
            If isComplete Then Return oLastResult
            iOpr(iOperate.oResultOnNotFound) = CInt(vsResultOnNotFound)

            SetToolProperties()
            Results.Results.Clear()
            oIsDrawComplete = False

            If oVt(0) IsNot Nothing Then
                If oVt(0) Is Me Then
                    'Circular Link*******************************************
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                For i As Integer = 1 To oVt(0).Results.ResultCount
                    oVt(0).Results.ResultSelect = i
                    If (oVt(0).Results.ResultSelected.ObjectErrorCode And &HFFFF) = 0 Then
                        Dim xyTheta As Single = CSng(oVt(0).Results.ResultSelected.Theta + CDbl(sSize(eAsize.oRelAngle)))
                        Dim xyPos As PointF = VsGlobal.vsGetWorldPosition(oVt(0), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                        ' In single-result mode the loop stops at the first line that is found.
                        If FitAt(oMode, xyPos, xyTheta) AndAlso rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                    Else
                        ' A failed reference result is copied through as it is, so downstream
                        ' lists stay aligned with the reference.
                        Results.Results.Add(oVt(0).Results.ResultSelected)
                    End If
                Next i
            Else
                FitAt(oMode, New PointF(xPos, yPos), sSize(eAsize.oAngle))
            End If

            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Fits the line in the rectangle centered at xyPos at angle xyTheta and adds its result,
        ''' or the not-found result when ResultOnNotFound is set. Returns True when a line was fitted.
        ''' </summary>
        Private Function FitAt(ByVal oMode As ObmeRelInterface.OperationMode, ByVal xyPos As PointF, ByVal xyTheta As Single) As Boolean
            lineFitter.tToolRect.dCenter(0) = xyPos.X
            lineFitter.tToolRect.dCenter(1) = xyPos.Y
            lineFitter.tToolRect.dAngle = xyTheta
            lineFitter.tToolRect.dWidth = width
            lineFitter.tToolRect.dHeight = height
            SetToolGraphics(oMode)

            Dim ret As Integer = lineFitter.FitLine()
            oLastResult = CInt(lineFitter.iResultFlags And ObmeRel.LineFitter.ResultFlags.FITLINE_ERROR_MASK)
            If oLastResult = 0 AndAlso ret <> 0 Then oLastResult = ret

            ' The status is reset before each test, so a failure does not carry over.
            iIns(iInspect.oInsStt) = 0
            InspectionTest(iIns(iInspect.oInsStt))

            Dim rVt As New VisionResult
            If oVt(0) IsNot Nothing Then
                rVt.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                rVt.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
            End If
            If oLastResult = 0 Then
                ' Found
                rVt.Xpos = lineFitter.dFoundCenter(0)
                rVt.Ypos = lineFitter.dFoundCenter(1)
                rVt.Theta = lineFitter.dFoundAngle
                If (sSize(eAsize.oXoffset) <> 0.0#) Or (sSize(eAsize.oYoffset) <> 0.0#) Or (sSize(eAsize.oAngleOffset) <> 0.0#) Then
                    'Offset the result along and across the found line
                    Dim RVtb As PointF = VsGlobal.vsGetWorldPosition(rVt, xOffset, yOffset)
                    rVt.Xpos = RVtb.X
                    rVt.Ypos = RVtb.Y
                    rVt.Theta = lineFitter.dFoundAngle + AngleOffset
                End If
                rVt.sData = New Single(2) {}
                rVt.iData = New Integer(4) {}
                rVt.sData(0) = CSng(lineFitter.dRMS)
                rVt.sData(1) = lineFitter.sNumEdgesFound
                rVt.sData(2) = lineFitter.sNumEdgesUsed
                rVt.InspectStatus = iIns(iInspect.oInsStt)
                rVt.InspectActual = sIns(sInspect.oInsActual)
                rVt.ObjectErrorCode = CInt(lineFitter.iResultFlags)
                rVt.ObjectErrorCodeString = lineFitter.iResultFlags.ToString()
                Results.Results.Add(rVt)
                Return True
            ElseIf ResultOnNotFound Then
                'Not Found
                ' A not-found result reports the rectangle's own place and angle with status -1.
                rVt.Xpos = xyPos.X
                rVt.Ypos = xyPos.Y
                rVt.Theta = xyTheta
                rVt.sData = New Single(2) {}
                rVt.iData = New Integer(4) {}
                rVt.sData(1) = lineFitter.sNumEdgesFound
                rVt.InspectStatus = -1
                rVt.InspectActual = sIns(sInspect.oInsActual)
                rVt.ObjectErrorCode = CInt(ErrorCodes.ERR_VISION_NOT_FOUND)
                rVt.ObjectErrorCodeString = ErrorCodes.ERR_VISION_NOT_FOUND.ToString()
                Results.Results.Add(rVt)
            End If
            Return False
        End Function

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oVt(0) IsNot Nothing Then
                ' Run mode clears results down the whole reference chain. Edit mode only marks
                ' the reference incomplete, so it runs again.
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oVt(0).ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oVt(0).isComplete = False
                End Select
            End If
        End Function

        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then oVt(0) = Nothing
        End Function

        '*****************************************************************
        ' Draw
        '   Purpose:
        '       Draws the tool's rectangle and handles with its last results, or runs the tool
        '       once in edit mode.
        '*****************************************************************
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                ' Orange marks the sides along the line, blue the sides across it.
                Dim rectDraw As New VsDraw
                rectDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Orange, Color.Blue)
                VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, New PointF(xPos, yPos), angle, width, height, Color.FromArgb(128, 0, 0, 255), Color.FromArgb(200, 200, 200, 255), True)
                DrawResults(oMode)
            Else
                Dim ret As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then Application.DoEvents()
                Return ret
            End If
        End Function

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            ' Results are drawn only once after each fit, until Doit clears the flag again.
            If oIsDrawComplete Then Exit Function
            VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

#Region "Initialize, Save, Contains, Dispose, Clone, Get/SetToolButtons, PropertyQuery, GetResultList"
        ''' <summary>
        ''' Without a path only the graphics target and buttons are set. With one, the parts that
        ''' are not saved with the project (handles, fitter, result list) are built again.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            InitButtons()
            eGraphic = GraphicObj
            If Path Is Nothing Then Exit Function
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            lineFitter = New ObmeRel.LineFitter(camImage.oCamImage)
            Results.Results = New System.Collections.ArrayList
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                lineFitter.Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Copies go through the property setters; the link is set last, and it keeps the
        ''' position and angle already copied.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim iReturnTool As New LineFitter(vsCamI, eGraphic)
            iReturnTool.Name = Name
            iReturnTool.camera = camera
            iReturnTool.EdgeThreshold = EdgeThreshold
            iReturnTool.UseWhichEdge = UseWhichEdge
            iReturnTool.MaxEdgePoints = MaxEdgePoints
            iReturnTool.InspectType = InspectType
            iReturnTool.InspectLabel = InspectLabel
            iReturnTool.InspectMin = InspectMin
            iReturnTool.InspectMax = InspectMax
            iReturnTool.maxResults = maxResults
            iReturnTool.ShowResults = ShowResults
            iReturnTool.xOffset = xOffset
            iReturnTool.yOffset = yOffset
            iReturnTool.AngleOffset = AngleOffset
            iReturnTool.width = width
            iReturnTool.height = height
            iReturnTool.angle = angle
            iReturnTool.xPos = xPos
            iReturnTool.yPos = yPos
            iReturnTool.RelativeToolName = RelativeToolName
            Return iReturnTool
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim oThreshold As New dlgThreshold
                    oThreshold.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    oThreshold.PvThreshValue = EdgeThreshold
                    oThreshold.PvDoit()
                    oThreshold.ShowDialog()
                    EdgeThreshold = oThreshold.PvThreshValue
                    oThreshold.Dispose()
                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End Select
        End Function

        ''' <summary>
        ''' Names must match exactly and in lower case; an unknown name returns PV_BAD_PROPERTY.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Select Case Name
                Case "edgethreshold"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = EdgeThreshold
                    Else
                        EdgeThreshold = Value
                    End If
                Case "maxedgepoints"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = MaxEdgePoints
                    Else
                        MaxEdgePoints = Value
                    End If
                Case "inspectmin"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = InspectMin
                    Else
                        InspectMin = Value
                    End If
                Case "inspectmax"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = InspectMax
                    Else
                        InspectMax = Value
                    End If
                Case Else
                    Return ErrorCodes.PV_BAD_PROPERTY
            End Select
            Return ErrorCodes.PV_BAD_OK
        End Function

        ''' <summary>
        ''' RIndex gives each name's slot in Results.ResultsData (0 = RMS, 1 = found, 2 = used).
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
            ResultNames = New String() {"ResultNumEdgesFound", "ResultNumEdgesUsed", "ResultRMS"}
            RIndex = New Integer() {1, 2, 0}
        End Function
#End Region

        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Adjust Edge Threshold"
            oButtonEnabled(0) = True
        End Sub

        ''' <summary>
        ''' Handles are placed on the unrotated box, and the angle handle at its (-w/2, -h/2)
        ''' corner, as the other rectangle tools place them.
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + (height / 2)
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - (height / 2)
            oLeftHandle.XPos = xPos - (width / 2)
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + (width / 2)
            oRightHandle.Ypos = yPos
            oAngleHandle.XPos = xPos - (width / 2)
            oAngleHandle.YPos = yPos - (height / 2)
        End Sub

        ''' <summary>
        ''' InspectionResult is only ever set to -1 on failure, so the caller sets its pass value
        ''' first. Limits are inclusive.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Dim xx As Single
            sIns(sInspect.oInsActual) = 0
            Select Case iIns(iInspect.oInsType)
                Case LFInspectType.RESULT_RMS
                    xx = CSng(lineFitter.dRMS)
                Case LFInspectType.RESULT_ANGLE
                    xx = CSng(lineFitter.dFoundAngle)
                Case LFInspectType.RESULT_NUM_EDGES_FOUND
                    xx = lineFitter.sNumEdgesFound
                Case LFInspectType.RESULT_NUM_EDGES_USED
                    xx = lineFitter.sNumEdgesUsed
                Case Else
                    Exit Sub
            End Select
            sIns(sInspect.oInsActual) = xx
            If xx < InspectMin Or xx > InspectMax Then InspectionResult = -1
        End Sub

        ''' <summary>
        ''' Only run mode honours the global overlay setting; in every other mode the fitter's
        ''' graphics are drawn.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode)
            If oMode = ObmeRelInterface.OperationMode.VsRunMode AndAlso VsGlobal.vsToolOverlay = VsGlobal.GraphicMode.GraphicOff Then
                lineFitter.eDisplayMode = ObmeRel.DisplayMode.DM_NONE
            Else
                lineFitter.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE
            End If
        End Sub

        ''' <summary>
        ''' Puts the settings into the fitter; it must run before each fit, because the fitter keeps
        ''' only the values pushed here.
        ''' </summary>
        Private Sub SetToolProperties()
            lineFitter.sThresh = CShort(EdgeThreshold)
            lineFitter.sMaxEdgePoints = CShort(MaxEdgePoints)
            lineFitter.sUseWhichEdges = UseWhichEdge
        End Sub

    End Class
#End Region

End Class
