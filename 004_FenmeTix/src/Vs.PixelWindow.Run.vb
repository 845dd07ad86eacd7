' Runs a pixel-window vision tool: it measures pixels inside a rotated rectangle on a camera image
' through an ObmeRel.CountRotPixels engine, and exposes its placement, inspection and result
' settings as property-grid properties. Those properties are stored in the arrays sSize, iOpr and
' sIns. InitTool must run first with a non-Nothing path to create the handles and the engine. Doit
' then places the rectangle either at the tool's own world pose or, for each result of a linked
' reference tool oVt(0), at an offset relative to that result, and runs the measurement and the
' inspection test to fill Results. isComplete latches after Doit, so later calls in the same cycle
' return the cached code until ClearLinks resets it. Draw and DrawResults render the handles and
' results, and oIsDrawComplete keeps results from being drawn twice.
Imports ObmeRel
Imports System.Drawing.Imaging
Imports System.io
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel


Partial Public Class Vs

    Partial Public Class PixelWindow
        Implements ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' Measurement engine that InitTool creates over the camera image. Because it is
        ''' NonSerialized, it is not saved with the tool and stays Nothing until InitTool runs with
        ''' a path. Doit writes the rectangle geometry into it and reads the counts and statistics
        ''' back from it.
        ''' </summary>
        <NonSerialized()> Private pixelWindow As ObmeRel.CountRotPixels


        ''' <summary>
        ''' Doit sets this to True at its end and ClearLinks clears it. While it is True, a call to
        ''' Doit returns oLastResult without measuring again, so a tool that links to this one gets
        ''' the cached code within one cycle.
        ''' </summary>
        <Description("Vision tool has been executed"), Browsable(False), Category("Status"), DefaultValue(0)> Public Property isComplete() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' The four edge handles and the rotate handle are created only in InitTool when a path is
        ''' given. Before that these properties return Nothing.
        ''' </summary>
        <Browsable(False)> ReadOnly Property HandleTop() As FenmeTix.Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> ReadOnly Property HandleBottom() As FenmeTix.Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> ReadOnly Property HandleLeft() As FenmeTix.Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> ReadOnly Property HandleRight() As FenmeTix.Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> ReadOnly Property HandleAngle() As FenmeTix.Vs.GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ''' <summary>
        ''' Container whose Results list InitTool replaces with a new ArrayList. Doit clears and
        ''' refills that list on every run that is not short-circuited by isComplete.
        ''' </summary>
        <Browsable(False)> Property Results() As FenmeTix.Vs.ResultObject Implements FenmeTix.ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As FenmeTix.Vs.ResultObject)
                oResult = Value
            End Set
        End Property

        <Description("Vision Tool Name"), Category("1. Identity"), DefaultValue(0)> Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property


        ''' <summary>
        ''' Fixed value that identifies this tool kind. Nothing can change it.
        ''' </summary>
        <Browsable(True), Description("Vision Tool Type"), Category("1. Identity"), DefaultValue(0)> ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsPixelWindow
            End Get
        End Property


        ''' <summary>
        ''' The sSize layout is: 0 and 1 hold world X and Y, 2 width, 3 height, 4 world angle, 5 and
        ''' 6 X and Y relative to the reference tool, 7 relative angle, and 8 to 10 the result
        ''' offsets. For SQUARE and ROUND shapes the setter forces height equal to width, so setting
        ''' 40 on a ROUND tool gives sSize(2) = sSize(3) = 40. The handles are then moved to match.
        ''' </summary>
        <Description("Width of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get

                Return sSize(2)
            End Get

            Set(ByVal Value As Single)
                sSize(2) = Value
                Select Case ToolShapeType
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(3) = Value
                End Select
                setToolHandles()
            End Set

        End Property

        ''' <summary>
        ''' Mirror of width: for SQUARE and ROUND shapes the width follows the new height, and then
        ''' the handles are repositioned.
        ''' </summary>
        <Description("Height of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal Value As Single)
                sSize(3) = Value
                Select Case ToolShapeType
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(2) = Value
                End Select
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' When a reference tool is linked, the world position is not stored but derived each time
        ''' from the relative offsets sSize(5) and sSize(6). Reading xPos therefore recomputes both
        ''' world coordinates and caches them in sSize(0) and sSize(1) as a side effect. Without a
        ''' reference, the stored value is returned.
        ''' </summary>
        <DefaultValue(0), Description("X Position"), Category("2. Placement / Size")> Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                If Not oVt(0) Is Nothing Then
                    Dim pt As PointF = New PointF
                    pt = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = pt.X
                    sSize(1) = pt.Y
                    Return pt.X
                Else
                    Return sSize(0)
                End If

            End Get
            Set(ByVal Value As Single)
                ' After the new X is stored, the current world point is converted back into
                ' offsets relative to the reference. Linked reads derive the world point from
                ' those offsets, so without this step the new X would be lost on the next read.
                sSize(0) = Value
                Dim Mypoint As PointF = New PointF
                Mypoint = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = Mypoint.X
                sSize(6) = Mypoint.Y
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Same as xPos for the Y axis. Reading it also refreshes the cached X in sSize(0).
        ''' </summary>
        <Description("Y Position"), Category("2. Placement / Size"), DefaultValue(0)> Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If Not oVt(0) Is Nothing Then
                    Dim pt As PointF = New PointF
                    pt = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(1) = pt.Y
                    sSize(0) = pt.X
                    Return pt.Y
                Else
                    Return sSize(1)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Same conversion as in the xPos setter: the relative offsets are recomputed so
                ' that linked reads return the new Y.
                sSize(1) = Value
                Dim Mypoint As PointF = New PointF
                Mypoint = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = Mypoint.X
                sSize(6) = Mypoint.Y
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Reads return 0 when no reference tool is linked. Setting it without a reference stores
        ''' 0, not the given value.
        ''' </summary>
        <Description("Relative Y Position"), Category("2. Placement / Size"), DefaultValue(0)> Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(6)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(6) = 0.0
                Else
                    sSize(6) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Reads return 0 when no reference tool is linked. The setter stores the given value
        ''' whether or not a reference is linked.
        ''' </summary>
        <Description("Relative X Position"), Category("2. Placement / Size"), DefaultValue(0)> Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(5)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(5) = Value
                Else
                    sSize(5) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' sSize(7) is the angle added to the reference tool's angle. Reads return 0 without a
        ''' reference, while the setter always stores the value. Doit also adds it to each reference
        ''' result's Theta.
        ''' </summary>
        <Description("Relative Angle"), Category("2. Placement / Size"), DefaultValue(0)> Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(7)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(7) = Value
                Else
                    sSize(7) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' With a reference, the world angle is recomputed from the reference plus sSize(7) and
        ''' cached in sSize(4). The setter first converts the requested world angle into the
        ''' relative angle, so the tool keeps that angle when the reference moves.
        ''' </summary>
        <Description("Angle"), Category("2. Placement / Size"), DefaultValue(0)> Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If Not oVt(0) Is Nothing Then
                    sSize(4) = vsGetTotalAngle(oVt(0), sSize(7))
                End If

                Return sSize(4)
            End Get
            Set(ByVal Value As Single)
                If Not oVt(0) Is Nothing Then
                    sSize(7) = vsGetRelativeAngle(oVt(0), Value)
                End If
                sSize(4) = Value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Always reads False, and assignments are ignored.
        ''' </summary>
        <Browsable(False), DefaultValue(False), Category("3. Operation"), Description("Automatically Set tool properties.")> Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' Accepts camera numbers 1 through 24. Any other value shows an error box and selects
        ''' camera 1, so 0 or 25 both end up as 1.
        ''' </summary>
        <Description("Camera Number (1-6)"), Category("3. Operation"), DefaultValue(0)> Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                If (Value > 0 And Value <= 24) Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property


        ''' <summary>
        ''' Always False, so this tool never asks for a training step.
        ''' </summary>
        <Browsable(False), Description("Training Required"), Category("3. Operation"), DefaultValue(0)> ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Lower inspection bound, kept in sIns(0) next to the upper bound in sIns(1), and copied
        ''' by Clone.
        ''' </summary>
        <Description("Inspect Min Value"), Category("4. Inspection Settings"), DefaultValue(0)> Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property
        <Description("Inspect Max Value"), Category("4. Inspection Settings"), DefaultValue(0)> Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr(6) and passed to vsDrawResults to choose which result graphics are drawn.
        ''' </summary>
        <Description("Show Result Graphics"), Category("5. Results Settings"), DefaultValue(0)> Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property


        ''' <summary>
        ''' sSize(8) to sSize(10) are result offsets. When any of them is nonzero, Doit passes the
        ''' measured point and the rectangle angle as a pose, together with xOffset and yOffset, to
        ''' VsGlobal.vsGetWorldPosition. It also adds AngleOffset to the reported Theta.
        ''' </summary>
        <Description("X offset applied to result"), Category("5. Results Settings"), DefaultValue(0)> Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Description("Y offset applied to result"), Category("5. Results Settings"), DefaultValue(0)> Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property
        <Description("Angle offset applied to result"), Category("5. Results Settings"), DefaultValue(0)> Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property
        <Browsable(False), Description("Maximum number of requested results"), Category("5. Results Settings"), DefaultValue(0)> Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        ''' <summary>
        ''' Results are always reported as FRAME results.
        ''' </summary>
        <Browsable(False), Description("Result Type"), Category("6. Results"), DefaultValue(0)> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property


        ''' <summary>
        ''' Always False. In Doit, failure entries depend on iIns(0), not on this property.
        ''' </summary>
        <Browsable(False), Description("Output result if not found"), Category("6. Results"), DefaultValue(0)> ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds a new list on each read. It holds the reference tool when one is linked and is
        ''' empty otherwise, so callers get at most one entry.
        ''' </summary>
        <Browsable(False)> ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim ToolList As System.Collections.ArrayList = New System.Collections.ArrayList
                If Not oVt(0) Is Nothing Then
                    ToolList.Add(oVt(0))
                End If
                Return ToolList
            End Get
        End Property

        ''' <summary>
        ''' Measures once per cycle and returns the result flags, where zero in the low 16 bits
        ''' means success. On the linked path, the reference runs first and the window is measured
        ''' once per reference result that has no error. Reference results that carry errors are
        ''' passed through unchanged. On the unlinked path, the window is measured once at the
        ''' tool's own pose.
        ''' </summary>
        Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            ' Cached return: a tool linked by several others is measured only once until
            ' ClearLinks clears the flag.
            If isComplete Then Return oLastResult
            Dim oAngle As Single
            Dim ErrorCode As Integer
            Dim pt As PointF
            Dim iCount As Integer
            Dim oVsResult As VisionResult

            pt = New PointF
            ErrorCode = 0

            ' Runs before any rectangle geometry is written, on both the linked and unlinked
            ' paths.
            SetToolProperties()

            ' A tool that references itself exits here with the default return 0 and without
            ' setting isComplete. This prevents endless recursion through oVt(0).Doit.
            If Not oVt(0) Is Nothing Then
                ' code to prevent recussive links from occcuring
                If oVt(0) Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If

                ' In edit mode the reference is asked for one result, and in run mode for all of
                ' its results.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If


                ' Earlier results are cleared only when the reference found something. When it
                ' found nothing, the else branch below clears them.
                If oVt(0).Results.ResultCount > 0 Then
                    Results.Results.Clear()
                    ' ResultSelect is 1-based, so each reference result is selected in turn before
                    ' ResultSelected is read.
                    For iCount = 1 To oVt(0).Results.ResultCount
                        oVt(0).Results.ResultSelect = iCount
                        ' The window angle is the reference result's angle plus the relative
                        ' angle. For example, a reference Theta of 30 with sSize(7) = 5 gives 35.
                        oAngle = oVt(0).Results.ResultSelected.Theta + sSize(7)
                        ErrorCode = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Only the low 16 bits decide whether a reference result is usable. An
                        ' error code of &H10000 passes this test, while &H0001 fails it.
                        If (ErrorCode And &HFFFF) = 0 Then
                            ' Places the window at the stored relative offset from the current
                            ' reference pose.
                            pt = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                            pixelWindow.tToolRect.dCenter(0) = pt.X
                            pixelWindow.tToolRect.dCenter(1) = pt.Y
                            pixelWindow.tToolRect.dAngle = oAngle
                            pixelWindow.tToolRect.dWidth = sSize(2)
                            pixelWindow.tToolRect.dHeight = sSize(3)
                            SetToolGraphics(oMode, iCount)
                            ' The return value is not used here. The flags are read from
                            ' iResultFlags on the next line instead.
                            PerformOperation(False)
                            oLastResult = pixelWindow.iResultFlags
                            iIns(2) = 0
                            ' iIns(2) is reset to 0 before the inspection test and later copied
                            ' into InspectStatus.
                            InspectionTest(iIns(2))

                            ' Cleared so that DrawResults draws the fresh results.
                            oIsDrawComplete = False

                            ' The measurement succeeded: a result entry is built from the window,
                            ' with InspectActual taken from the inspection.
                            If (oLastResult And &HFFFF) = 0 Then
                                oVsResult = New VisionResult()
                                oVsResult.InspectActual = CType(InspectActual, Single)

                                If (oLastResult And &HFFFF) <> 0 Then
                                    Select Case PixelMode
                                        Case iPixelMode.EDGE_LEVEL, iPixelMode.GRAY_STATS
                                            oVsResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                            oVsResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                            oVsResult.Theta = pixelWindow.tToolRect.dAngle
                                        Case Else
                                            oVsResult.Xpos = pixelWindow.dCentroid(0)
                                            oVsResult.Ypos = pixelWindow.dCentroid(1)
                                            oVsResult.Theta = pixelWindow.tToolRect.dAngle
                                    End Select

                                Else
                                    ' offset
                                    If sSize(8) <> 0.0 Or sSize(9) <> 0.0 Or sSize(10) <> 0.0 Then
                                        ' Offsets apply. The measured point is the window center
                                        ' for EDGE_LEVEL and GRAY_STATS and the pixel centroid
                                        ' otherwise. That point, with the rectangle angle, forms
                                        ' the pose that is shifted by xOffset and yOffset.
                                        Dim sPose As VisionResult = New VisionResult()
                                        Dim zPose As PointF

                                        Select Case PixelMode
                                            Case iPixelMode.EDGE_LEVEL, iPixelMode.GRAY_STATS
                                                sPose.Xpos = pixelWindow.tToolRect.dCenter(0)
                                                sPose.Ypos = pixelWindow.tToolRect.dCenter(1)
                                            Case Else
                                                sPose.Xpos = pixelWindow.dCentroid(0)
                                                sPose.Ypos = pixelWindow.dCentroid(1)
                                        End Select
                                        sPose.Theta = pixelWindow.tToolRect.dAngle
                                        zPose = VsGlobal.vsGetWorldPosition(sPose, xOffset, yOffset)

                                        oVsResult.Xpos = zPose.X
                                        oVsResult.Ypos = zPose.Y
                                        ' The angle offset is simply added. For example, a
                                        ' rectangle angle of 35 with AngleOffset 10 reports 45.
                                        oVsResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset

                                    Else
                                        ' No offsets: the same mode rule picks the window center
                                        ' or the centroid as the reported position.
                                        Select Case PixelMode
                                            Case iPixelMode.GRAY_STATS, iPixelMode.EDGE_LEVEL
                                                oVsResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                                oVsResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                            Case Else
                                                oVsResult.Xpos = pixelWindow.dCentroid(0)
                                                oVsResult.Ypos = pixelWindow.dCentroid(1)
                                        End Select
                                        oVsResult.Theta = pixelWindow.tToolRect.dAngle
                                    End If
                                End If
                                ' The sData layout is: 0 count, 1 mean, 2 standard deviation, 3
                                ' min, 4 max, 5 pixel sum, 6 sum of squares. BINARY_STATS and
                                ' EDGE_LEVEL fill only the count (the binary count or the edge
                                ' count) and zero the rest. Other modes fill the gray statistics
                                ' and set the count to 0.
                                ReDim oVsResult.sData(6)
                                If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                                    oVsResult.sData(4) = 0
                                    oVsResult.sData(3) = 0
                                    oVsResult.sData(1) = 0
                                    If PixelMode = iPixelMode.BINARY_STATS Then
                                        oVsResult.sData(0) = pixelWindow.iBinaryCount '.dCount
                                    Else
                                        oVsResult.sData(0) = pixelWindow.iEdgeCount
                                    End If
                                    oVsResult.sData(5) = 0
                                    oVsResult.sData(6) = 0
                                    oVsResult.sData(2) = 0
                                Else
                                    oVsResult.sData(4) = pixelWindow.iMaxPixelVal '.dMaxPixelValue
                                    oVsResult.sData(3) = pixelWindow.iMinPixelVal '.dMinPixelValue
                                    oVsResult.sData(1) = pixelWindow.dMean
                                    oVsResult.sData(0) = 0 ' not used
                                    oVsResult.sData(5) = pixelWindow.dPixelSum
                                    oVsResult.sData(6) = pixelWindow.dPixelSumSqr
                                    oVsResult.sData(2) = pixelWindow.dStdDev

                                End If
                                ' Outcome of InspectionTest above.
                                oVsResult.InspectStatus = iIns(2)

                                If Not oVt(0) Is Nothing Then
                                    ' On success, ObjectID and ObjectIndex come from the
                                    ' reference's Results object itself. The failure entry below
                                    ' takes them from its selected result.
                                    oVsResult.ObjectID = oVt(0).Results.ObjectID
                                    oVsResult.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If
                                oVsResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString
                                oVsResult.ObjectErrorCode = CType(pixelWindow.iResultFlags, Integer)
                                Results.Results.Add(oVsResult)
                                ' In VsReturnOne mode the loop stops after the first successful
                                ' entry. Failed measurements never stop it.
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                    Exit For
                                End If

                            Else ' result error detected
                                ' add result to result list
                                If iIns(0) Then             ' object pass on return on fail
                                    ' A failed measurement is listed only when iIns(0) is nonzero.
                                    ' The entry has the same position and statistics layout as a
                                    ' success but no InspectActual.
                                    oVsResult = New VisionResult
                                    Select Case PixelMode
                                        Case iPixelMode.EDGE_LEVEL, iPixelMode.GRAY_STATS
                                            oVsResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                            oVsResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                        Case Else
                                            oVsResult.Xpos = pixelWindow.dCentroid(0)
                                            oVsResult.Ypos = pixelWindow.dCentroid(1)
                                    End Select
                                    oVsResult.Theta = pixelWindow.tToolRect.dAngle

                                    If Not oVt(0) Is Nothing Then
                                        oVsResult.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                        oVsResult.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                    End If
                                    oVsResult.ObjectErrorCodeString = CType(pixelWindow.iResultFlags, Integer)
                                    ReDim oVsResult.sData(6)
                                    ReDim oVsResult.iData(4)
                                    If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then ' purrty stupid
                                        oVsResult.sData(4) = 0
                                        oVsResult.sData(3) = 0
                                        oVsResult.sData(1) = 0
                                        If PixelMode = iPixelMode.BINARY_STATS Then
                                            oVsResult.sData(0) = pixelWindow.iBinaryCount '.dCount
                                        Else
                                            oVsResult.sData(0) = pixelWindow.iEdgeCount
                                        End If
                                        oVsResult.sData(5) = 0
                                        oVsResult.sData(6) = 0
                                        oVsResult.sData(2) = 0
                                    Else
                                        oVsResult.sData(4) = pixelWindow.iMaxPixelVal '.dMaxPixelValue
                                        oVsResult.sData(3) = pixelWindow.iMinPixelVal '.dMinPixelValue
                                        oVsResult.sData(1) = pixelWindow.dMean
                                        oVsResult.sData(0) = 0 ' not used
                                        oVsResult.sData(5) = pixelWindow.dPixelSum
                                        oVsResult.sData(6) = pixelWindow.dPixelSumSqr
                                        oVsResult.sData(2) = pixelWindow.dStdDev
                                    End If
                                    ' The failure entry still records the inspection status and
                                    ' the full result flags, so consumers can tell why it failed.
                                    oVsResult.InspectStatus = iIns(2)
                                    oVsResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString
                                    oVsResult.ObjectErrorCode = CType(pixelWindow.iResultFlags, Integer)
                                    Results.Results.Add(oVsResult)
                                End If
                            End If
                        Else
                            Dim oVsResultx As VisionResult
                            oVsResultx = New VisionResult
                            ' The reference's own selected result is added unchanged, so its error
                            ' code and pose reach consumers of this tool.
                            oVsResultx = oVt(0).Results.ResultSelected
                            Results.Results.Add(oVsResultx)
                        End If
                    Next

                Else ' reference tool exists but no positions found
                    ' The reference found no positions. The tool returns -1 and leaves Results
                    ' empty, and -1 And &HFFFF = &HFFFF, so dependent checks treat it as a
                    ' failure.
                    oAngle = 0
                    ErrorCode = -1
                    oLastResult = ErrorCode
                    Results.Results.Clear()
                End If

            Else
                ' Without a reference, xPos and yPos return the stored sSize(0) and sSize(1), and
                ' the stored world angle is used.
                pt = New PointF(xPos, yPos)
                oAngle = sSize(4)
                pixelWindow.tToolRect.dCenter(0) = pt.X
                pixelWindow.tToolRect.dCenter(1) = pt.Y
                pixelWindow.tToolRect.dAngle = oAngle
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                SetToolGraphics(oMode, 0)
                ' On this path the return value of PerformOperation becomes the result code.
                oLastResult = PerformOperation(False)
                oIsDrawComplete = False
                iIns(2) = 0
                InspectionTest(iIns(2))

                ' Results are cleared before adding, so a failed unlinked measurement leaves the
                ' list empty rather than adding a failure entry.
                Results.Results.Clear()

                If (oLastResult And &HFFFF) = 0 Then
                    oVsResult = New VisionResult()
                    oVsResult.InspectActual = CType(InspectActual, Single)

                    ' Same offset handling as on the linked path: the pose is shifted by xOffset
                    ' and yOffset, and AngleOffset is added to Theta.
                    If sSize(8) <> 0.0 Or sSize(9) <> 0.0 Or sSize(10) <> 0.0 Then
                        Dim sPose As VisionResult = New VisionResult()
                        Dim zPose As PointF

                        If PixelMode = iPixelMode.GRAY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                            sPose.Xpos = pixelWindow.tToolRect.dCenter(0)
                            sPose.Ypos = pixelWindow.tToolRect.dCenter(1)
                        Else
                            sPose.Xpos = pixelWindow.dCentroid(0)
                            sPose.Ypos = pixelWindow.dCentroid(1)
                        End If
                        sPose.Theta = pixelWindow.tToolRect.dAngle
                        zPose = VsGlobal.vsGetWorldPosition(sPose, xOffset, yOffset)

                        oVsResult.Xpos = zPose.X
                        oVsResult.Ypos = zPose.Y
                        oVsResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset
                    Else
                        If PixelMode = iPixelMode.GRAY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                            oVsResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                            oVsResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                        Else
                            oVsResult.Xpos = pixelWindow.dCentroid(0)
                            oVsResult.Ypos = pixelWindow.dCentroid(1)
                        End If
                        oVsResult.Theta = pixelWindow.tToolRect.dAngle
                    End If

                    ' Same sData layout and mode rule as on the linked path.
                    ReDim oVsResult.sData(6)
                    ReDim oVsResult.iData(4)
                    oVsResult.InspectStatus = iIns(2)
                    oVsResult.ObjectErrorCode = CType(pixelWindow.iResultFlags, Integer)
                    oVsResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString

                    If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then ' purrty stupid
                        oVsResult.sData(4) = 0
                        oVsResult.sData(3) = 0
                        oVsResult.sData(1) = 0
                        If PixelMode = iPixelMode.BINARY_STATS Then
                            oVsResult.sData(0) = pixelWindow.iBinaryCount '.dCount
                        Else
                            oVsResult.sData(0) = pixelWindow.iEdgeCount
                        End If
                        oVsResult.sData(5) = 0
                        oVsResult.sData(6) = 0
                        oVsResult.sData(2) = 0
                    Else
                        oVsResult.sData(4) = pixelWindow.iMaxPixelVal '.dMaxPixelValue
                        oVsResult.sData(3) = pixelWindow.iMinPixelVal '.dMinPixelValue
                        oVsResult.sData(1) = pixelWindow.dMean
                        oVsResult.sData(0) = 0 ' not used
                        oVsResult.sData(5) = pixelWindow.dPixelSum
                        oVsResult.sData(6) = pixelWindow.dPixelSumSqr
                        oVsResult.sData(2) = pixelWindow.dStdDev
                    End If

                    Results.Results.Add(oVsResult)
                End If

            End If
            ' Latches completion so that further calls in this cycle return oLastResult until
            ' ClearLinks runs.
            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Resets the completion and draw flags so the next Doit measures again. In run mode it
        ''' also clears results and the last code, then recurses into the reference so the whole
        ''' chain resets. In edit mode it only marks the reference incomplete and keeps its results.
        ''' An unlinked tool resets only its own flags.
        ''' </summary>
        Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If Not oVt(0) Is Nothing Then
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

        ''' <summary>
        ''' Drops the link only when the given tool is this tool's current reference, compared by
        ''' reference identity. Other tools leave it unchanged.
        ''' </summary>
        Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then
                oVt(0) = Nothing
            End If
        End Function

        ''' <summary>
        ''' With HandlesOnly, the handles are repositioned and drawn at the world pose and size, and
        ''' then the results are drawn. Otherwise the tool is run in edit mode for one result and
        ''' its code is returned.
        ''' </summary>
        Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                Dim pt As PointF = New PointF(xPos, yPos)
                Dim oAngle As Single

                If oVt(0) Is Nothing Then
                    oAngle = sSize(4)
                Else
                    oAngle = vsGetTotalAngle(oVt(0), sSize(7))
                End If
                Dim bColor As Color = Color.FromArgb(200, 200, 200, 255)
                Dim tColor As Color = Color.FromArgb(128, 0, 0, 255)
                Dim pEllipse As PointF = New PointF
                pEllipse.X = xPos
                pEllipse.Y = yPos
                vsDrawHandles2(eGraphic, vsCamI, pEllipse, angle, width, height, tColor, bColor, True)
                DrawResults(oMode)
            Else
                Dim tmp As Integer

                tmp = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Lets pending UI messages run so the edit view can repaint after the
                    ' measurement.
                    Application.DoEvents()
                End If
                Return tmp

            End If

        End Function

        ''' <summary>
        ''' Skips drawing once oIsDrawComplete is True. Doit and ClearLinks clear that flag, so only
        ''' new results get drawn.
        ''' </summary>
        Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete Then Exit Function
            vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
        End Function

        ''' <summary>
        ''' Has no body, so it returns the default 0.
        ''' </summary>
        Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

        End Function

        ''' <summary>
        ''' The graphics object is always stored. A Nothing path stops there, leaving the handles
        ''' and the engine Nothing. Otherwise the handles and the engine are created, and the engine
        ''' receives the stored pose. BINARY_STATS maps to the engine's BINARY_STATS mode, and any
        ''' other mode, EDGE_LEVEL included, maps to GRAY_STATS. The white-pixel option iOpr(3) and
        ''' display mode are copied, the result list is replaced, and the buttons are set up.
        ''' </summary>
        Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            If Path Is Nothing Then
            Else
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate

                pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
                ' map values to CountRotPixels object
                pixelWindow.tToolRect.dCenter(0) = sSize(0)
                pixelWindow.tToolRect.dCenter(1) = sSize(1)
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                pixelWindow.tToolRect.dAngle = sSize(4)

                If PixelMode = iPixelMode.BINARY_STATS Then
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.BINARY_STATS
                Else
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.GRAY_STATS
                End If

                pixelWindow.yCountWhitePixels = iOpr(3)
                pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_ALL
                Results.Results = New ArrayList()
                InitButtons()
            End If

        End Function

        ''' <summary>
        ''' Has no body and returns the default 0.
        ''' </summary>
        Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

        End Function
        ''' <summary>
        ''' Hit test against the current world position and size. Reading xPos and yPos here also
        ''' refreshes the cached world point when a reference is linked.
        ''' </summary>
        Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function
        ''' <summary>
        ''' Returns 0 after disposing the engine and 1 if that throws, which includes the case where
        ''' InitTool never created the engine.
        ''' </summary>
        Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                pixelWindow.Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try

        End Function
        ''' <summary>
        ''' Copies settings through the public setters, so each assignment repeats its side effects,
        ''' such as setToolHandles. Height and width are both copied explicitly, so they match the
        ''' source whatever the clone's shape is when they are set. The later xPos and yPos
        ''' assignments recompute the relative offsets from the world position through
        ''' vsGetRelativePosition.
        ''' </summary>
        Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim NewTool As New PixelWindow(vsCamI, eGraphic)
            NewTool.Name = Name
            NewTool.angle = angle
            NewTool.camera = camera
            NewTool.DisplayMode = DisplayMode
            NewTool.height = height
            NewTool.InspectLabel = InspectLabel
            NewTool.InspectType = InspectType
            NewTool.InspectMax = InspectMax
            NewTool.InspectMin = InspectMin
            NewTool.AngleOffset = AngleOffset
            NewTool.xOffset = xOffset
            NewTool.yOffset = yOffset
            NewTool.relAngle = relAngle
            NewTool.RelativeToolName = RelativeToolName
            NewTool.relXpos = relXpos
            NewTool.relYpos = relYpos
            NewTool.ShowResults = ShowResults
            NewTool.toolShape = toolShape
            NewTool.width = width
            NewTool.xPos = xPos
            NewTool.yPos = yPos
            NewTool.CountWhitePixels = CountWhitePixels

            NewTool.PixelMode = PixelMode
            NewTool.ToolShapeType = ToolShapeType

            NewTool.Threshold = Threshold

            Return NewTool
        End Function

        ''' <summary>
        ''' Enables the first button for BINARY_STATS and EDGE_LEVEL and disables it for GRAY_STATS;
        ''' other modes keep its previous state. The ByRef parameters receive the tool's own arrays,
        ''' so the caller shares them. The color parameters are left unchanged, and the function
        ''' returns the default 0.
        ''' </summary>
        Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

            Select Case PixelMode
                Case iPixelMode.GRAY_STATS
                    oButtonEnabled(0) = False
                Case iPixelMode.BINARY_STATS, iPixelMode.EDGE_LEVEL
                    oButtonEnabled(0) = True
            End Select
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function


    End Class ' PixelWindow


End Class
