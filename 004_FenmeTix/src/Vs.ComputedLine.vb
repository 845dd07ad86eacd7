Imports System.ComponentModel

Partial Public Class Vs
#Region " Vision Tool: COMPUTED LINE "
    Partial Public Class ComputedLine : Implements ObmeRelInterface.IVisionTool

#Region " 'Graphic handles "

        <NonSerialized()> Private eGraphic As System.Drawing.Graphics
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oLastResult As Integer = 0 'Last returned result from Program.
        <NonSerialized()> Private oIsDrawComplete As Boolean = False

#End Region

        'Enums
        Enum iOperate
            oCamera = 0 'Camera Number
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7 'Maximum number of results to find
            oResultOnNotFound = 8 'Output result if not found?
            oOutputResultOnNotFound = oResultOnNotFound
        End Enum
        Enum oString
            ToolName         ' 0
        End Enum
        Enum eAsize
            oXpos            ' 0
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
        Enum sOperate
            none
        End Enum
        Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
            ''' <summary>
            ''' Doit clears this slot before each line and takes the line's status from it after
            ''' InspectionTest, which is the status slot.
            ''' </summary>
            oInspectActual = oInsStt
            oInspectType = oInsStt
        End Enum
        Enum sInspect
            oInsMin '= 0
            oInsMax ' = 1
            oInsActual '= 2
        End Enum
        Enum bOperate
            none
        End Enum
        Enum ResultIndex
            iResultFlag = 0
            sRMS = 1
            iNumEdgesFound = 2
            iNumEdgesUsed = 3
        End Enum
        Enum CLInspectType
            NONE = 0
            RESULT_ANGLE = 1
        End Enum

        'Global variables
        Dim oVt(0) As ObmeRelInterface.IVisionTool
        Dim oResult As New ResultObject
        Public oPoint1Tool As ObmeRelInterface.IVisionTool 'Point 1 Related vision tool
        Public oPoint2Tool As ObmeRelInterface.IVisionTool 'Point 2 Related vision tool

        Private oStr(1) As String  'Global Vision tool String Array
        Private sSize(20) As Single  'Global Vision tool properites Array
        Private sIns(10) As Single   'Inspection Parameters
        Private iIns(10) As Integer  'Inspection parameters
        Private sOpr(10) As Single   'Operator Parameters
        Private iOpr(10) As Integer  'Operator Parameters
        Private bOpr(2) As Boolean  'Operator Parameters

        'Constructor
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)   'Constructor
            iOpr(iOperate.oCamera) = VsGlobal.vsCamNum ' init to active cam
            maxResults = -1 'Unlimited
            ShowResults = ObmeRelInterface.VsResultType.LINE
            eGraphic = Graphics
        End Sub
        Private Sub setToolHandles()
        End Sub
        Private Sub InspectionTest(ByRef vsResult As VisionResult)  'ComputedLine
            Try
                sIns(iInspect.oInsStt) = 0.0F
                Select Case iIns(iInspect.oInsType)
                    Case CLInspectType.NONE
                    Case CLInspectType.RESULT_ANGLE
                        Dim tmp As Single
                        sIns(iInspect.oInsStt) = vsResult.Theta
                        tmp = sIns(iInspect.oInsStt)
                        If tmp < InspectMin Or tmp > InspectMax Then
                            vsResult.InspectStatus = ObmeRelInterface.InspectStatusType.FAIL
                            iIns(iInspect.oInsStt) = vsResult.InspectStatus
                        End If
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

#Region " Inteface Methods & Properites"

        <Category("3. Operation"), _
            TypeConverter(GetType(Vs.ToolList)), _
            DefaultValue(""), _
            Description("Select a tool source for point 1.")> _
        Public Property SourcePoint1Name() As String
            Get
                If oPoint1Tool Is Nothing Then Return "NONE"
                Return VsGlobal.vsGetPropertyName(oPoint1Tool)
            End Get
            Set(ByVal Value As String)
                oPoint1Tool = Nothing 'Clear existing result
                VsGlobal.vsSelectedRelChanged = True  'To Refresh tool properties
                For Each t As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                    If VsGlobal.vsGetPropertyName(t) = Value Then
                        If VsGlobal.vsCheckCircularLink(t, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        Dim x As Double = xPos
                        Dim y As Double = yPos
                        Dim a As Double = angle
                        oPoint1Tool = t
                        xPos = x
                        yPos = y
                        angle = a
                        Exit For
                    End If
                Next
            End Set
        End Property
        <Category("3. Operation"), _
        DefaultValue(""), _
        TypeConverter(GetType(Vs.ToolList)), _
        Description("Select a tool source for point 2.")> _
        Public Property SourcePoint2Name() As String
            Get
                If oPoint2Tool Is Nothing Then Return "NONE"
                Return VsGlobal.vsGetPropertyName(oPoint2Tool)
            End Get
            Set(ByVal Value As String)
                oPoint2Tool = Nothing 'Clear existing result
                VsGlobal.vsSelectedRelChanged = True  'To Refresh tool properties
                For Each t As ObmeRelInterface.IVisionTool In VsGlobal.vsToolList
                    If VsGlobal.vsGetPropertyName(t) = Value Then
                        If VsGlobal.vsCheckCircularLink(t, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        Dim x As Double = xPos
                        Dim y As Double = yPos
                        Dim a As Double = angle
                        oPoint2Tool = t
                        xPos = x
                        yPos = y
                        angle = a
                        Exit For
                    End If
                Next
            End Set
        End Property

        <Category("4. Inspection Settings"), _
          Description("Inspect Type"), _
          DefaultValue(0)> _
        Public Property InspectType() As CLInspectType
            Get
                Return iIns(iInspect.oInsType)
            End Get
            Set(ByVal Value As CLInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property
        <Category("4. Inspection Settings"), _
            Description("Inspect Label Type"), _
            DefaultValue(0)> _
        Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return iIns(iInspect.oInsLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property
        <Category("4. Inspection Settings"), _
            Description("Inspect Status"), _
            DefaultValue(0)> _
        Public ReadOnly Property InspectPassed() As String
            Get
                If iIns(iInspect.oInsType) = CLInspectType.NONE Then Return "N/A"
                If iIns(iInspect.oInsStt) = ObmeRelInterface.InspectStatusType.PASSED Then
                    Return "Pass"
                End If
                Return "Fail"
            End Get
        End Property
        <Category("4. Inspection Settings"), _
            Description("Inspect Actual Result"), _
            DefaultValue(0)> _
         Public ReadOnly Property InspectActual() As String
            Get
                Return sIns(sInspect.oInsActual)
            End Get
        End Property

        <Category("6. Results"), _
            Description("X position of selected result"), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), _
            Description("Y position of selected result"), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Category("6. Results"), _
            Description("Angle of selected result"), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Category("6. Results"), _
            Description("Result Error Code"), _
            Browsable(False), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultErrorCode() As String
            Get
                If Results.ResultCount <> 0 Then
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VS_nonType Then
                        Return PVCOMM.VisionServer.ErrorCodes.VS_nonType.ToString
                    End If
                    Dim flags As ObmeRel.LineFitter.ResultFlags = Results.ResultErrorCode
                    Return flags.ToString
                End If
                Return PVCOMM.VisionServer.ErrorCodes.VS_nonType.ToString
            End Get
        End Property

#End Region

    End Class
#End Region

#Region " Vision Tool Compute Line Intersect"

    <Serializable()> Partial Public Class ComputeIntersection : Implements ObmeRelInterface.IVisionTool

#Region " 'Graphic handles "
        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics
        <NonSerialized()> Private oIsComplete As Boolean  'True if Program has been previously run.
#End Region

        'Global variables
        Public oLine1Tool As ObmeRelInterface.IVisionTool 'Line 1 Related vision tool
        Public oLine2Tool As ObmeRelInterface.IVisionTool 'Line 2 Related vision tool

#Region " Interface Region "
        <Description("Tool Shape"), _
         Browsable(False)> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Line
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)

            End Set
        End Property

        <Browsable(False), _
         Category("Status"), _
         Description("Vision tool has been executed"), _
         DefaultValue(0)> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property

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

        <Category("1. Identity"), _
            Description("Vision Tool Name"), _
            DefaultValue(0)> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(oString.ToolName)
            End Get
            Set(ByVal Value As String)
                oStr(oString.ToolName) = Value
            End Set
        End Property

        <Browsable(True), _
         Category("1. Identity"), _
         Description("Vision Tool Type"), _
         DefaultValue(0)> _
         Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsLineLineFrame
            End Get
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
          Description("Width of Tool"), _
          DefaultValue(0)> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
          Description("Height of Tool"), _
          DefaultValue(0)> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
            End Set
        End Property

        <Category("2. Placement / Size"), _
            Description("X Position"), _
            DefaultValue(0), _
            Browsable(False)> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
            Description("Y Position"), _
            DefaultValue(0)> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
            Description("Relative Y Position"), _
            DefaultValue(0)> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
            Description("Relative X Position"), _
            DefaultValue(0)> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
            Description("Relative Angle"), _
            DefaultValue(0)> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False)> _
        <Category("2. Placement / Size"), _
            Description("Angle"), _
            DefaultValue(0)> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False), _
          Category("3. Operation"), _
          Description("Automatically Set tool properties."), _
          DefaultValue(False)> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <Category("3. Operation"), _
            Browsable(False), _
            Description("Training Required"), _
            DefaultValue(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False 'Does not requires training
            End Get
        End Property

        <Category("3. Operation"), _
           Description("Camera Number (1-6)"), _
           DefaultValue(0)> _
         Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    MessageBox.Show("Camera range is (1-" + (24).ToString + ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property

        <Category("4. Inspection Settings"), _
            Description("Inspect Min Value"), _
            DefaultValue(0)> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMin) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), _
        Description("Inspect Max Value"), _
            DefaultValue(0)> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMax) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
            Description("Result Mode"), _
            DefaultValue(0)> _
        Public Property ResultMode() As ResultModeType
            Get
                Return Me.iOpr(iOperate.oResultMode)
            End Get
            Set(ByVal value As ResultModeType)
                Me.iOpr(iOperate.oResultMode) = value
            End Set
        End Property

        <Category("5. Results Settings"), _
          Description("Select Result"), _
          DefaultValue(0)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal value As Integer)
                Results.ResultSelect = value
            End Set
        End Property

        <Category("5. Results Settings"), _
          Description("Show Result Graphics"), _
          DefaultValue(0)> _
          Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return Me.iOpr(iOperate.oShowResults)
            End Get
            Set(ByVal value As ObmeRelInterface.VsResultType)
                Me.iOpr(iOperate.oShowResults) = value
            End Set
        End Property


        <Category("5. Results Settings"), _
            Description("X offset applied to result"), _
            DefaultValue(0)> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
            Description("Y offset applied to result"), _
            DefaultValue(0)> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
           Description("Angle offset applied to result"), _
           DefaultValue(0)> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property

        <Browsable(False)> _
        <Category("5. Results Settings"),
        Description("Maximum number of requested results"), _
        DefaultValue(0)> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
            Description("Output result if not found"), _
            Browsable(True), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(iOperate.oResultOnNotFound)
            End Get
        End Property

        <Browsable(False)> _
        <Category("6. Results"), _
            Description("Result Type"), _
            DefaultValue(0)> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim vsList As New ArrayList
                If oLine1Tool IsNot Nothing Then
                    vsList.Add(oLine1Tool)
                End If
                If oLine2Tool IsNot Nothing Then
                    vsList.Add(oLine2Tool)
                End If
                Return vsList
            End Get
        End Property
#End Region

        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If isComplete Then
                Return oLastResult 'tool has already been run in the past, no need to re-compute
            End If

            iOpr(iOperate.oResultOnNotFound) = CInt(vsResultOnNotFound)
            Dim retVal As Integer 'Return value of the tool to pass
            Dim i As Integer 'Iterator 
            Dim objectCount As Integer 'Number of time the compute intersection line will loop
            Dim eGeometry As ObmeRel.Geometry

            'Clear Results
            oResult.Results.Clear()
            'Process Line 1 tool if exist.
            If oLine1Tool IsNot Nothing Then
                'run line 1 tool
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oLine1Tool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oLine1Tool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If

            End If

            'process Line 2 tool if exist
            If oLine2Tool IsNot Nothing Then
                'run line 2 tool
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oLine2Tool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oLine2Tool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
            End If

            Dim x_result As Double
            Dim y_result As Double
            Dim r_result As Double

            'Compute Result
            If oLine1Tool Is Nothing Or oLine2Tool Is Nothing Then
                'one of the two tool link is missing 
                If ResultOnNotFound Then
                    'Return error result
                    Dim rs As New VisionResult
                    rs.Xpos = xPos
                    rs.Ypos = yPos
                    rs.Theta = angle
                    rs.InspectStatus = -1
                    rs.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                    rs.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VS_nonType.ToString
                    oResult.Results.Add(rs)
                End If
            ElseIf oLine1Tool.Results.ResultCount = 0 Or oLine2Tool.Results.ResultCount = 0 Then
                'one of tool doesn't have any results
                If ResultOnNotFound Then
                    'Return error result
                    Dim rs As New VisionResult
                    rs.Xpos = xPos
                    rs.Ypos = yPos
                    rs.Theta = angle
                    rs.InspectStatus = -1
                    rs.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                    rs.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VS_nonType.ToString
                    oResult.Results.Add(rs)
                End If
            Else
                ' everything is good!
                'Compute output results
                'if line 1 has 3 results, and line 2 has 2 results, the resulting intersection will be calculated using the 
                'first 2 results
                'if line 1 has 2 results and line 2 has 3 results, the resulting intersection will be calculated using the 
                'first 2 results.
                eGeometry = New ObmeRel.Geometry
                oIsDrawComplete = False
                'Process line 1
                objectCount = oLine1Tool.Results.ResultCount
                For i = 1 To objectCount
                    'Process result from node 1 and 2
                    oLine1Tool.Results.ResultSelect = i
                    If oLine2Tool.Results.ResultCount < i Then Exit For
                    oLine2Tool.Results.ResultSelect = i 'Set property to retrieve latest results
                    If oLine1Tool.Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VS_nonType Or oLine2Tool.Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VS_nonType Then
                        'One node or both nodes errored out, output with error result code
                        If ResultOnNotFound Then
                            'Return error result
                            Dim rs As New VisionResult
                            rs.Xpos = oLine1Tool.Results.ResultXPos
                            rs.Ypos = oLine1Tool.Results.ResultYPos
                            rs.Theta = oLine1Tool.Results.ResultAngle
                            rs.ObjectID = oLine1Tool.Results.ObjectID
                            rs.ObjectIndex = i - 1
                            rs.sData = New Single(0) {}
                            rs.iData = New Integer(0) {}
                            rs.InspectStatus = -1
                            rs.InspectActual = Me.sIns(sInspect.oInsActual)
                            rs.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VS_nonType
                            rs.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VS_nonType.ToString
                            oResult.Results.Add(rs)
                        End If
                    Else
                        'Both tools have results

                        'Compute result and push into array
                        'Run Tool VsGeom
                        Dim point1(1, 1) As Double
                        Dim point2(1, 1) As Double
                        Dim iRet As Integer
                        Dim tmpLine() As Double
                        tmpLine = New Double() {0, 0}

                        Select Case Me.ResultMode
                            Case ResultModeType.LINE_TO_LINE_INTERSECT
                                PointsFromLineDef(oLine1Tool.Results.ResultXPos, oLine1Tool.Results.ResultYPos, oLine1Tool.Results.ResultAngle, point1)
                                PointsFromLineDef(oLine2Tool.Results.ResultXPos, oLine2Tool.Results.ResultYPos, oLine2Tool.Results.ResultAngle, point2)
                                iRet = eGeometry.LineLineIntersect(point1, point2, tmpLine)

                                oLastResult = iRet
                            Case ResultModeType.MID_POINT_ANGLE_AVERAGE, ResultModeType.MID_POINT_ANGLE_SOURCE1, ResultModeType.MID_POINT_ANGLE_SOURCE2, ResultModeType.MID_POINT_ANGLE_ZERO
                                'lines are not intersected
                                x_result = (oLine1Tool.Results.ResultXPos + oLine2Tool.Results.ResultXPos) / 2.0
                                y_result = (oLine1Tool.Results.ResultYPos + oLine2Tool.Results.ResultYPos) / 2.0

                                Select Case Me.ResultMode
                                    Case ResultModeType.MID_POINT_ANGLE_AVERAGE
                                        r_result = (oLine1Tool.Results.ResultAngle + oLine2Tool.Results.ResultAngle) / 2.0
                                    Case ResultModeType.MID_POINT_ANGLE_SOURCE1
                                        r_result = oLine1Tool.Results.ResultAngle
                                    Case ResultModeType.MID_POINT_ANGLE_SOURCE2
                                        r_result = oLine2Tool.Results.ResultAngle
                                    Case ResultModeType.MID_POINT_ANGLE_ZERO
                                        r_result = 0
                                End Select
                                oLastResult = 1
                        End Select

                        If (oLastResult = 1) Then
                            oLastResult = 0
                        Else
                            oLastResult = -1
                        End If

                        iIns(iInspect.oInsStt) = 0
                        Me.InspectionTest(iIns(iInspect.oInsStt))

                        If (oLastResult = iResult.PROGRAM_RETURNED_SUCCESS) Then

                            Dim rs As New VisionResult
                            If Me.xOffset <> 0 Or Me.yOffset <> 0 Or Me.AngleOffset <> 0 Then
                                Dim c As New VisionResult
                                Dim pt As PointF

                                If Me.ResultMode = ResultModeType.LINE_TO_LINE_INTERSECT Then
                                    c.Xpos = tmpLine(0)
                                    c.Ypos = tmpLine(1)
                                    c.Theta = oLine1Tool.Results.ResultAngle
                                Else
                                    c.Xpos = x_result
                                    c.Ypos = y_result
                                    c.Theta = r_result
                                End If
                                pt = VsGlobal.vsGetWorldPosition(c, Me.xOffset, Me.yOffset)
                                rs.Xpos = pt.X
                                rs.Ypos = pt.Y
                                If Me.ResultMode = ResultModeType.LINE_TO_LINE_INTERSECT Then
                                    rs.Theta = oLine1Tool.Results.ResultAngle + Me.AngleOffset
                                Else
                                    rs.Theta = r_result + Me.AngleOffset
                                End If
                                rs.InspectActual = Me.sIns(sInspect.oInsActual)
                            Else
                                If Me.ResultMode = ResultModeType.LINE_TO_LINE_INTERSECT Then
                                    rs.Xpos = tmpLine(0)
                                    rs.Ypos = tmpLine(1)
                                    rs.Theta = oLine1Tool.Results.ResultAngle ' axisTheta
                                Else
                                    rs.Xpos = x_result
                                    rs.Ypos = y_result
                                    rs.Theta = r_result
                                End If

                                rs.InspectActual = Me.sIns(sInspect.oInsActual)
                            End If

                            rs.sData = New Single(0) {}
                            rs.iData = New Integer(0) {}
                            rs.ObjectID = oLine1Tool.Results.ObjectID
                            rs.ObjectIndex = i - 1
                            rs.InspectStatus = iIns(iInspect.oInsStt)
                            oResult.Results.Add(rs)
                        End If

                    End If
                Next
                isComplete = True
                Return oLastResult
            End If
            Return retVal
        End Function

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oLine1Tool IsNot Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()  'Clear the results
                        oLastResult = 0
                        oLine1Tool.ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oLine1Tool.isComplete = False
                End Select
            End If
            If oLine2Tool IsNot Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oLine2Tool.ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oLine2Tool.isComplete = False
                End Select
            End If

        End Function

        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oLine1Tool Then oLine1Tool = Nothing
            If vsTool Is oLine2Tool Then oLine2Tool = Nothing
        End Function

        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                DrawResults(oMode)
            Else
                Return Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, Nothing)
            End If
        End Function

    End Class
#End Region

End Class
