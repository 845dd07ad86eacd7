Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO
Imports System.Math
Imports System.ComponentModel
Imports PVCOMM.VisionServer

Partial Public Class Vs

#Region "FindPoint Tool"
#Region "Tool"
    <Serializable()> _
    Partial Public Class PointFinder

        Implements ObmeRelInterface.IVisionTool
        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <NonSerialized()> Private pixelWindow As ObmeRel.CountRotPixels
        <NonSerialized()> Private EdgeLocator As ObmeRel.EdgeLocator
        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean
        <NonSerialized()> Private Xres, Yres As Double
        <NonSerialized()> Private resNone As Boolean

        Private ToolName As String

        <Browsable(False), Description("Tool Shape")> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)
            End Set
        End Property

        <Category("Status"), DefaultValue(0), Description("Vision tool has been executed"), Browsable(False)> _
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
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal value As String)
                ToolName = value
            End Set
        End Property

        <Browsable(True), Description("Vision Tool Type"), DefaultValue(0), Category("1. Identity")> _
        Public ReadOnly Property [Type]() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsFindPoint
            End Get
        End Property

        <Category("2. Placement / Size"), Description("Width of Tool"), DefaultValue(0)> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal value As Single)
                sSize(2) = value
                setToolHandles()
            End Set
        End Property

        <Description("Height of Tool"), DefaultValue(0), Category("2. Placement / Size")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal value As Single)
                sSize(3) = value
                setToolHandles()
            End Set
        End Property

        <Description("X Position"), DefaultValue(0), Category("2. Placement / Size")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim pos As PointF
                    pos = VsGlobal.vsGetWorldPosition(oVt(0), CDbl(sSize(5)), CDbl(sSize(6)))
                    sSize(0) = pos.X
                    sSize(1) = pos.Y
                    Return pos.X
                End If
                Return sSize(0)
            End Get
            Set(ByVal value As Single)
                sSize(0) = value
                Dim pos As PointF
                pos = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = pos.X
                sSize(6) = pos.Y
                setToolHandles()
            End Set
        End Property

        <DefaultValue(0), Description("Y Position"), Category("2. Placement / Size")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim pos As PointF
                    pos = VsGlobal.vsGetWorldPosition(oVt(0), CDbl(sSize(5)), CDbl(sSize(6)))
                    sSize(1) = pos.Y
                    sSize(0) = pos.X
                    Return pos.Y
                End If
                Return sSize(1)
            End Get
            Set(ByVal value As Single)
                sSize(1) = value
                Dim pos As PointF
                pos = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = pos.X
                sSize(6) = pos.Y
                setToolHandles()
            End Set
        End Property

        <Description("Relative Y Position"), DefaultValue(0), Category("2. Placement / Size")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If
                Return sSize(6)
            End Get
            Set(ByVal value As Single)
                If oVt(0) Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Description("Relative X Position"), Category("2. Placement / Size"), DefaultValue(0)> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If
                Return sSize(5)
            End Get
            Set(ByVal value As Single)
                If oVt(0) Is Nothing Then
                    sSize(5) = value
                Else
                    sSize(5) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Relative Angle")> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If
                Return sSize(7)
            End Get
            Set(ByVal value As Single)
                If oVt(0) Is Nothing Then
                    sSize(7) = value
                Else
                    sSize(7) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Description("Angle"), DefaultValue(0), Category("2. Placement / Size")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If oVt(0) IsNot Nothing Then
                    sSize(4) = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal value As Single)
                If oVt(0) IsNot Nothing Then
                    sSize(7) = VsGlobal.vsGetRelativeAngle(oVt(0), value)
                End If
                sSize(4) = value
                setToolHandles()
            End Set
        End Property

        <Description("Automatically Set tool properties."), Category("3. Operation"), Browsable(False), DefaultValue(False)> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        <DefaultValue(0), Description("Camera Number (1-6)"), Category("3. Operation")> _
        Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal value As Integer)
                If value > 0 And value <= 24 Then
                    iOpr(0) = value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Browsable(False), Description("Training Required")> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Description("Inspect Min Value"), Category("4. Inspection Settings"), DefaultValue(0)> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal value As Single)
                sIns(0) = value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(0)> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal value As Single)
                sIns(1) = value
            End Set
        End Property

        <Description("Show Result Graphics"), Category("5. Results Settings"), DefaultValue(0)> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(6), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal value As ObmeRelInterface.VsResultType)
                iOpr(6) = CInt(value)
            End Set
        End Property

        <DefaultValue(0), Description("X offset applied to result"), Category("5. Results Settings")> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal value As Single)
                sSize(8) = value
            End Set
        End Property

        <DefaultValue(0), Category("5. Results Settings"), Description("Y offset applied to result")> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal value As Single)
                sSize(9) = value
            End Set
        End Property

        <DefaultValue(0), Category("5. Results Settings"), Description("Angle offset applied to result")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal value As Single)
                sSize(10) = value
            End Set
        End Property

        <Description("Maximum number of requested results"), Browsable(False), Category("5. Results Settings"), DefaultValue(0)> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal value As Integer)
                iOpr(7) = value
            End Set
        End Property

        <DefaultValue(0), Browsable(True), Category("5. Results Settings"), Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(8) <> 0
            End Get
        End Property

        <DefaultValue(0), Category("6. Results"), Description("Result Type"), Browsable(False)> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim list As New ArrayList
                If oVt(0) IsNot Nothing Then
                    list.Add(oVt(0))
                End If
                Return list
            End Get
        End Property

        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If isComplete Then
                Return oLastResult
            End If
            iOpr(8) = CInt(ModuleGlobal.vsResultOnNotFound)
            Dim toolAngle As Single
            Dim errCode As Integer
            Dim center As PointF
            errCode = 0
            If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                VsGlobal.vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
            End If
            SetToolProperties()
            Dim idx, resultCount As Integer
            Dim result As VisionResult
            Dim offsetPos As PointF
            Dim baseResult, failResult, notFoundResult, linkedResult, singleResult As VisionResult
            Dim singleOffsetPos As PointF
            Dim singleBase, singleNotFound As VisionResult
            If oVt(0) IsNot Nothing Then
                If oVt(0) Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                If oVt(0).Results.ResultCount > 0 Then
                    Results.Results.Clear()
                    resultCount = oVt(0).Results.ResultCount
                    For idx = 1 To resultCount
                        oVt(0).Results.ResultSelect = idx
                        toolAngle = CSng(oVt(0).Results.ResultSelected.Theta + sSize(7))
                        errCode = oVt(0).Results.ResultSelected.ObjectErrorCode
                        If (errCode And 65535) = 0 Then
                            center = VsGlobal.vsGetWorldPosition(oVt(0), CDbl(sSize(5)), CDbl(sSize(6)))
                            pixelWindow.tToolRect.dCenter(0) = center.X
                            pixelWindow.tToolRect.dCenter(1) = center.Y
                            pixelWindow.tToolRect.dAngle = toolAngle
                            pixelWindow.tToolRect.dWidth = sSize(2)
                            pixelWindow.tToolRect.dHeight = sSize(3)
                            SetToolGraphics(oMode, idx)
                            PerformScan(toolAngle, center)
                            oLastResult = CInt(pixelWindow.iResultFlags)
                            iIns(2) = 0
                            oIsDrawComplete = False
                            If Not resNone Then
                                result = New VisionResult
                                result.InspectActual = CSng(InspectActual)
                                result.Xpos = Xres
                                result.Ypos = Yres
                                If (oLastResult And 65535) = 0 Then
                                    If sSize(8) <> 0 Or sSize(9) <> 0 Or sSize(10) <> 0 Then
                                        baseResult = New VisionResult
                                        baseResult.Xpos = Xres
                                        baseResult.Ypos = Yres
                                        baseResult.Theta = pixelWindow.tToolRect.dAngle
                                        offsetPos = VsGlobal.vsGetWorldPosition(baseResult, CDbl(xOffset), CDbl(yOffset))
                                        result.Xpos = offsetPos.X
                                        result.Ypos = offsetPos.Y
                                        result.Theta = pixelWindow.tToolRect.dAngle + AngleOffset + 90.0
                                    Else
                                        result.Xpos = Xres
                                        result.Ypos = Yres
                                        result.Theta = pixelWindow.tToolRect.dAngle + 90.0
                                    End If
                                End If
                                result.sData = New Single(6) {}
                                result.InspectStatus = iIns(2)
                                If oVt(0) IsNot Nothing Then
                                    result.ObjectID = oVt(0).Results.ObjectID
                                    result.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If
                                result.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                                result.ObjectErrorCode = CInt(pixelWindow.iResultFlags)
                                result.vsToolX = xPos
                                result.vsToolY = yPos
                                result.vsToolWidth = width
                                result.vsToolHeight = height
                                result.vsToolAngle = toolAngle
                                Results.Results.Add(result)
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                    Exit For
                                End If
                            ElseIf iIns(0) <> 0 Then
                                failResult = New VisionResult
                                failResult.Xpos = xPos
                                failResult.Ypos = yPos
                                failResult.Theta = angle + 90
                                If oVt(0) IsNot Nothing Then
                                    failResult.ObjectID = oVt(0).Results.ObjectID
                                    failResult.ObjectIndex = idx - 1
                                End If
                                failResult.sData = New Single(6) {}
                                failResult.iData = New Integer(4) {}
                                failResult.InspectStatus = -1
                                failResult.ObjectErrorCodeString = CType(2, ObmeRel.CountRotPixels.ResultFlags).ToString()
                                failResult.ObjectErrorCode = 2
                                failResult.vsToolX = xPos
                                failResult.vsToolY = yPos
                                failResult.vsToolWidth = width
                                failResult.vsToolHeight = height
                                failResult.vsToolAngle = angle
                                Results.Results.Add(failResult)
                            ElseIf ResultOnNotFound Then
                                notFoundResult = New VisionResult
                                notFoundResult.Xpos = xPos
                                notFoundResult.Ypos = yPos
                                notFoundResult.Theta = angle + 90
                                If oVt(0) IsNot Nothing Then
                                    notFoundResult.ObjectID = oVt(0).Results.ObjectID
                                    notFoundResult.ObjectIndex = idx - 1
                                End If
                                notFoundResult.sData = New Single(6) {}
                                notFoundResult.iData = New Integer(4) {}
                                notFoundResult.InspectStatus = -1
                                notFoundResult.ObjectErrorCodeString = ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                                notFoundResult.ObjectErrorCode = ErrorCodes.VISION_TOOL_NO_RESULTS
                                notFoundResult.vsToolX = xPos
                                notFoundResult.vsToolY = yPos
                                notFoundResult.vsToolWidth = width
                                notFoundResult.vsToolHeight = height
                                notFoundResult.vsToolAngle = angle
                                Results.Results.Add(notFoundResult)
                            End If
                        Else
                            linkedResult = oVt(0).Results.ResultSelected
                            Results.Results.Add(linkedResult)
                        End If
                    Next
                Else
                    toolAngle = 0
                    errCode = -1
                    oLastResult = errCode
                    Results.Results.Clear()
                End If
            Else
                center = New PointF(xPos, yPos)
                toolAngle = sSize(4)
                pixelWindow.tToolRect.dCenter(0) = center.X
                pixelWindow.tToolRect.dCenter(1) = center.Y
                pixelWindow.tToolRect.dAngle = toolAngle
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                SetToolGraphics(oMode, 0)
                oLastResult = PerformOperation(False)
                PerformScan(toolAngle, center)
                oIsDrawComplete = False
                iIns(2) = 0
                InspectionTest(iIns(2))
                Results.Results.Clear()
                If Not resNone Then
                    singleResult = New VisionResult
                    singleResult.InspectActual = CSng(InspectActual)
                    If sSize(8) <> 0 Or sSize(9) <> 0 Or sSize(10) <> 0 Then
                        singleBase = New VisionResult
                        singleBase.Xpos = Xres
                        singleBase.Ypos = Yres
                        singleBase.Theta = pixelWindow.tToolRect.dAngle
                        singleOffsetPos = VsGlobal.vsGetWorldPosition(singleBase, CDbl(xOffset), CDbl(yOffset))
                        singleResult.Xpos = singleOffsetPos.X
                        singleResult.Ypos = singleOffsetPos.Y
                        singleResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset + 90.0
                    Else
                        singleResult.Xpos = Xres
                        singleResult.Ypos = Yres
                        singleResult.Theta = pixelWindow.tToolRect.dAngle + 90.0
                    End If
                    singleResult.sData = New Single(6) {}
                    singleResult.iData = New Integer(4) {}
                    singleResult.InspectStatus = iIns(2)
                    singleResult.ObjectErrorCode = CInt(pixelWindow.iResultFlags)
                    singleResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                    singleResult.vsToolX = xPos
                    singleResult.vsToolY = yPos
                    singleResult.vsToolWidth = width
                    singleResult.vsToolHeight = height
                    singleResult.vsToolAngle = toolAngle
                    Results.Results.Add(singleResult)
                ElseIf ResultOnNotFound Then
                    singleNotFound = New VisionResult
                    singleNotFound.sData = New Single(6) {}
                    singleNotFound.iData = New Integer(4) {}
                    singleNotFound.Xpos = xPos
                    singleNotFound.Ypos = yPos
                    singleNotFound.Theta = angle
                    singleNotFound.InspectStatus = -1
                    singleNotFound.ObjectErrorCode = ErrorCodes.VISION_TOOL_NO_RESULTS
                    singleNotFound.ObjectErrorCodeString = ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                    Results.Results.Add(singleNotFound)
                End If
            End If
            isComplete = True
            Return oLastResult
        End Function

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oVt(0) IsNot Nothing Then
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
            If vsTool Is oVt(0) Then
                oVt(0) = Nothing
            End If
        End Function

        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                Dim pointDraw As VsDraw
                Dim fillColor, handleColor As Color
                handleColor = Color.FromArgb(200, 200, 200, 255)
                fillColor = Color.FromArgb(128, 0, 0, 255)
                Dim handlePos As PointF
                handlePos.X = xPos
                handlePos.Y = yPos
                VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, handlePos, angle, width, height, fillColor, handleColor, True)
                DrawResults(oMode)
                pointDraw = New VsDraw
                pointDraw.FindPoint(eGraphic, xPos, yPos, width, height, angle, Color.Orange, Color.Blue)
            Else
                Dim rectDraw As VsDraw
                Dim ret As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                rectDraw = New VsDraw
                rectDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Orange, Color.Blue)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If
                Return ret
            End If
        End Function

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If Not oIsDrawComplete Then
                VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
                If Results.ResultCount > 0 And VsGlobal.vsToolOverlay = VsGlobal.GraphicMode.GraphicOn Then
                    Dim idx As Integer
                    Dim toolAngle As Double
                    Dim rectDraw As VsDraw
                    Dim toolHeight, toolWidth, toolX, toolY As Double
                    For idx = 1 To Results.ResultCount
                        Results.ResultSelect = idx
                        rectDraw = New VsDraw
                        toolX = Results.ResultSelected.vsToolX
                        toolY = Results.ResultSelected.vsToolY
                        toolWidth = Results.ResultSelected.vsToolWidth
                        toolHeight = Results.ResultSelected.vsToolHeight
                        toolAngle = Results.ResultSelected.vsToolAngle
                        rectDraw.Rectangle(eGraphic, CSng(toolX), CSng(toolY), CSng(toolWidth), CSng(toolHeight), CSng(toolAngle), Color.Orange, Color.Blue)
                    Next
                End If
            End If
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            If Path IsNot Nothing Then
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate
                pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
                EdgeLocator = New ObmeRel.EdgeLocator(camImage.oCamImage, 2048, 10000)
                pixelWindow.tToolRect.dCenter(0) = sSize(0)
                pixelWindow.tToolRect.dCenter(1) = sSize(1)
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                pixelWindow.tToolRect.dAngle = sSize(4)
                pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
                Results.Results = New ArrayList
                InitButtons()
            End If
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        Public Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return VsGlobal.vsContains(Point, xPos, yPos, width, height)
        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Dim ret As Integer
            Try
                pixelWindow.Dispose()
                EdgeLocator.Dispose()
                ret = 0
            Catch ex As Exception
                ret = 1
            End Try
            Return ret
        End Function

        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim copy As New Vs.PointFinder(VsGlobal.vsCamI, eGraphic)
            copy.CenterResult = CenterResult
            copy.Threshold = Threshold
            copy.ToolDisplayMode = ToolDisplayMode
            copy.ToolOperation = ToolOperation
            copy.Name = Name
            copy.angle = angle
            copy.camera = camera
            copy.DisplayMode = DisplayMode
            copy.height = height
            copy.InspectLabel = InspectLabel
            copy.InspectType = InspectType
            copy.InspectMax = InspectMax
            copy.InspectMin = InspectMin
            copy.AngleOffset = AngleOffset
            copy.xOffset = xOffset
            copy.yOffset = yOffset
            copy.relAngle = relAngle
            copy.RelativeToolName = RelativeToolName
            copy.relXpos = relXpos
            copy.relYpos = relYpos
            copy.ShowResults = ShowResults
            copy.toolShape = toolShape
            copy.width = width
            copy.xPos = xPos
            copy.yPos = yPos
            Return copy
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            oButtonEnabled(0) = True
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Dim dlg As dlgThreshold
            Select Case ButtonIndex
                Case 0
                    dlg = New dlgThreshold
                    dlg.PvCountWhite = True
                    dlg.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    dlg.PvThreshValue = Threshold
                    dlg.PvDoit()
                    dlg.ShowDialog()
                    Threshold = dlg.PvThreshValue
                    dlg.Dispose()
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End Select
        End Function

        Private Sub InitButtons()
            oButtonNames = New String(0) {}
            oButtonEnabled = New Boolean(0) {}
            oButtonNames(0) = "Adjust Threshold"
        End Sub
    End Class

#End Region

#End Region

End Class
