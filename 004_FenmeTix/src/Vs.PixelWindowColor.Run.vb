' Measures a rotatable pixel window over a camera image and its red, green and blue planes, and
' reports the window's position, mean colour, per-channel match percentages and HSV values as
' vision results. Placement lives in the sSize array. When an upstream tool is linked in oVt(0),
' the window is held as relative offsets and is converted to world coordinates for each upstream
' result. Doit runs the upstream tool first, then measures once per usable upstream result, and
' keeps isComplete set until ClearLinks resets it. Draw either draws handles and a colour swatch
' or runs Doit, and DrawResults renders the result list. InitTool must be called with a non-null
' path before Doit, Draw or Dispose, because it creates the pixel windows.
Imports System.ComponentModel
Imports ObmeRel
Partial Public Class Vs

    Partial Public Class PixelWindowColor
        Implements ObmeRelInterface.IVisionTool

#Region "Tool Declarations"

        ''' <summary>
        ''' Main window over the combined camera image. Its tToolRect is the placement that is
        ''' copied into the three colour windows, its iResultFlags give the result flags, and its
        ''' dCentroid gives the position in centroid modes. It is excluded from serialization and is
        ''' created by InitTool.
        ''' </summary>
        <NonSerialized()> Private pixelWindow As ObmeRel.CountRotPixels

        ''' <summary>
        ''' Drawing surface supplied by InitTool and used by Draw and DrawResults; it is excluded
        ''' from serialization like the pixel window.
        ''' </summary>
        <NonSerialized()> Private eGraphic As Graphics

#End Region

#Region "Local External Properties"

        ''' <summary>
        ''' Width is sSize(2). For SQUARE and ROUND shapes the setter also writes the value to
        ''' height, sSize(3), so those shapes stay equal-sided; for example, setting width to 50 on
        ''' a SQUARE leaves both sides at 50. Every size or position setter ends with setToolHandles
        ''' so the drag handles follow the new geometry.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Width of Tool"), _
        DefaultValueAttribute(0)> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal value As Single)
                sSize(2) = value

                Select Case ToolShapeType
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(3) = value
                    Case Else
                End Select

                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Mirror of width: height is sSize(3), and for SQUARE and ROUND shapes the setter also
        ''' overwrites sSize(2).
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Height of Tool"), _
        DefaultValueAttribute(0)> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal value As Single)
                sSize(3) = value

                Select Case ToolShapeType
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(2) = value
                    Case Else
                End Select

                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' When an upstream tool is linked, the getter does not trust the stored world X. It
        ''' recomputes the world point from the relative offsets sSize(5) and sSize(6) and refreshes
        ''' both cached world coordinates, sSize(0) and sSize(1). When unlinked, sSize(0) is
        ''' returned as stored.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("X Position"), _
        DefaultValueAttribute(0)> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim oPoint As PointF = New PointF
                    oPoint = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = oPoint.X
                    sSize(1) = oPoint.Y
                    Return oPoint.X
                End If
                Return sSize(0)
            End Get
            Set(ByVal value As Single)
                ' The setter stores the world X, then derives new relative offsets sSize(5) and
                ' sSize(6) from the new world point against the upstream tool, so the relative and
                ' world forms stay in step.
                sSize(0) = value
                Dim oPoint As PointF = New PointF
                oPoint = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = oPoint.X
                sSize(6) = oPoint.Y
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as xPos for Y: when linked, the getter recomputes the world point from the
        ''' relative offsets and refreshes both cached coordinates before returning Y.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Y Position"), _
        DefaultValueAttribute(0)> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim oPoint As PointF = New PointF
                    oPoint = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(1) = oPoint.Y
                    sSize(0) = oPoint.X
                    Return oPoint.Y
                End If
                Return sSize(1)
            End Get
            Set(ByVal value As Single)
                sSize(1) = value
                Dim oPoint As PointF = New PointF
                oPoint = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = oPoint.X
                sSize(6) = oPoint.Y
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Relative Y, sSize(6), only has meaning against an upstream tool. When unlinked, the
        ''' getter reports 0 and the setter stores 0 whatever value is given.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Relative Y Position"), _
        DefaultValueAttribute(0)> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(6)
                End If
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

        ''' <summary>
        ''' Relative X, sSize(5). The getter reports 0 when unlinked, but the setter stores the
        ''' given value in both branches.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Relative X Position"), _
        DefaultValueAttribute(0)> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(5)
                End If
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

        ''' <summary>
        ''' Relative angle, sSize(7), is added to each upstream result's Theta in Doit. As with
        ''' relXpos, the getter reports 0 when unlinked while the setter always stores the value.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Relative Angle"), _
        DefaultValueAttribute(0)> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(7)
                End If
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

        ''' <summary>
        ''' Angle is sSize(4). When linked, the getter replaces it with the total angle derived from
        ''' the upstream tool and the relative angle sSize(7). The setter converts the requested
        ''' total into a new relative angle before caching it. When unlinked, sSize(4) is used
        ''' directly as the window angle in Doit.
        ''' </summary>
        <CategoryAttribute("2. Placement / Size"), _
        DescriptionAttribute("Angle"), _
        DefaultValueAttribute(0)> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If oVt(0) IsNot Nothing Then sSize(4) = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                Return sSize(4)
            End Get
            Set(ByVal value As Single)
                If oVt(0) IsNot Nothing Then sSize(7) = VsGlobal.vsGetRelativeAngle(oVt(0), value)
                sSize(4) = value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' This tool has no automatic setup: the getter is fixed at False and assigned values are
        ''' discarded.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        DescriptionAttribute("Automatically Set tool properties."), _
        DefaultValueAttribute(False), _
        BrowsableAttribute(False)> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Accepted camera numbers are 1 to 24, stored in iOpr(0). Any other value shows an error
        ''' box and falls back to camera 1; for example, assigning 0 or 30 leaves iOpr(0) at 1.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        DescriptionAttribute("Camera Number (1-6)"), _
        DefaultValueAttribute(0)> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal value As Integer)
                If value > 0 And value <= 24 Then
                    iOpr(0) = value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        ''' <summary>
        ''' Fixed at False, so the tool never reports that a training step is needed before it runs.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        DescriptionAttribute("Training Required"), _
        DefaultValueAttribute(0), _
        BrowsableAttribute(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Inspection limits live in sIns(0) and sIns(1) and are stored exactly as given; the
        ''' setters do not compare the minimum with the maximum.
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), _
        BrowsableAttribute(False), _
         DescriptionAttribute("Inspect Min Value"), _
        DefaultValueAttribute(0)> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal value As Single)
                sIns(0) = value
            End Set
        End Property

        <CategoryAttribute("4. Inspection Settings"), _
        DescriptionAttribute("Inspect Max Value"), _
        DefaultValueAttribute(0)> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal value As Single)
                sIns(1) = value
            End Set
        End Property

        ''' <summary>
        ''' Held as an integer in iOpr(6) and handed to vsDrawResults, where it selects which result
        ''' graphics are drawn.
        ''' </summary>
        <CategoryAttribute("5. Results Settings"), _
       DescriptionAttribute("Show Result Graphics"), _
         DefaultValueAttribute(0)> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal value As ObmeRelInterface.VsResultType)
                iOpr(6) = value
            End Set
        End Property


        ''' <summary>
        ''' The three result offsets sSize(8), sSize(9) and sSize(10) only matter in Doit. If any of
        ''' them is non-zero, the reported position is the offset point taken in the frame of the
        ''' measured point and window angle, and the angle offset is added to Theta.
        ''' </summary>
        <CategoryAttribute("5. Results Settings"), _
        DescriptionAttribute("X offset applied to result"), _
        DefaultValueAttribute(0)> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal value As Single)
                sSize(8) = value
            End Set
        End Property

        <CategoryAttribute("5. Results Settings"), _
        DescriptionAttribute("Y offset applied to result"), _
        DefaultValueAttribute(0)> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal value As Single)
                sSize(9) = value
            End Set
        End Property

        <CategoryAttribute("5. Results Settings"), _
        DescriptionAttribute("Angle offset applied to result"), _
        DefaultValueAttribute(0)> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal value As Single)
                sSize(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr(7). Doit bounds its results by the upstream count and rMode, not by this
        ''' value.
        ''' </summary>
        <CategoryAttribute("5. Results Settings"), _
        DescriptionAttribute("Maximum number of requested results"), _
        DefaultValueAttribute(0), _
        BrowsableAttribute(False)> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal value As Integer)
                iOpr(7) = value
            End Set
        End Property

        ''' <summary>
        ''' Always reports FRAME, whatever PixelMode is set to.
        ''' </summary>
        <CategoryAttribute("6. Results"), _
         BrowsableAttribute(False), _
         DescriptionAttribute("Result Type"), _
        DefaultValueAttribute(0)> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <CategoryAttribute("6. Results"), _
        DescriptionAttribute("Output result if not found"), _
        DefaultValueAttribute(0), _
        BrowsableAttribute(False)> ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Builds a fresh list on each call, holding the single upstream tool or nothing when
        ''' unlinked; changing the returned list does not change the link.
        ''' </summary>
        <BrowsableAttribute(False)> ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim oList As ArrayList = New ArrayList
                If oVt(0) IsNot Nothing Then oList.Add(oVt(0))
                Return oList
            End Get
        End Property
#End Region

#Region "Local Functions"
        ''' <summary>
        ''' Measures at most once per cycle. After the first completed call, isComplete makes later
        ''' calls return the cached oLastResult until ClearLinks resets it, so repeated calls within
        ''' a cycle do not measure again.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If isComplete Then Return oLastResult

            Dim oAngle As Single
            Dim oError As Integer
            Dim oPoint As PointF = New PointF
            oError = 0
            ' Tool settings are applied before either the linked or the unlinked branch places and
            ' measures the window.
            SetToolProperties()

            Dim iLoop, iCount, iColor As Integer

            If oVt(0) IsNot Nothing Then
                ' Only a direct self-link is detected. The method then returns 0 without measuring
                ' and without setting isComplete.
                If oVt(0) Is Me Then
                    Console.WriteLine("Circular Link Detected")
                    Return 0
                End If

                ' The upstream tool runs first so that its result list is current. In edit mode it
                ' is asked for one result, otherwise for all, and that count decides how many
                ' windows this tool measures.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If

                If oVt(0).Results.ResultCount > 0 Then
                    ' Results are rebuilt from scratch on each run. ResultSelect is 1-based, so
                    ' the loop runs from 1 to the upstream count.
                    Results.Results.Clear()
                    iCount = oVt(0).Results.ResultCount
                    For iLoop = 1 To iCount
                        oVt(0).Results.ResultSelect = iLoop
                        ' Each window's angle is the upstream result's Theta plus the relative
                        ' angle sSize(7); for example, an upstream Theta of 30 with a relAngle of
                        ' 15 rotates the window to 45.
                        oAngle = CSng(oVt(0).Results.ResultSelected.Theta + sSize(7))
                        oError = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Only the low 16 bits of the upstream error code decide whether that
                        ' result is usable. Higher bits are ignored, so a code of &H10000 still
                        ' counts as a good result.
                        If (oError And &HFFFF) = 0 Then
                            ' The window centre is the relative offset sSize(5), sSize(6)
                            ' converted to world coordinates against the upstream tool, after
                            ' ResultSelect has moved to this result.
                            oPoint = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                            pixelWindow.tToolRect.dCenter(0) = oPoint.X
                            pixelWindow.tToolRect.dCenter(1) = oPoint.Y
                            pixelWindow.tToolRect.dAngle = oAngle
                            pixelWindow.tToolRect.dWidth = sSize(2)
                            pixelWindow.tToolRect.dHeight = sSize(3)
                            ' The three colour windows share the main window's rectangle, so the
                            ' red, green and blue means come from the same pixels.
                            For iColor = 0 To 2
                                pixelWindowColor(iColor).tToolRect = pixelWindow.tToolRect
                            Next
                            ' Graphics are set up with the 1-based result index before measuring.
                            ' PerformOperation then fills pixelWindow, whose iResultFlags become
                            ' the value this method returns.
                            SetToolGraphics(oMode, iLoop)
                            PerformOperation(False)
                            oLastResult = CInt(pixelWindow.iResultFlags)
                            ' The inspection status is reset to 0 before InspectionTest evaluates
                            ' this measurement, so a status never carries over from the previous
                            ' upstream result.
                            iIns(2) = 0
                            InspectionTest(iIns(2))
                            ' Clearing the draw flag lets DrawResults draw the new results.
                            oIsDrawComplete = False

                            ' A measurement counts as found when the low 16 bits of its flags are
                            ' zero. Otherwise it is only recorded when iIns(0) is non-zero.
                            If (oLastResult And &HFFFF) = 0 Then
                                Dim oResult As VisionResult = New VisionResult
                                oResult.InspectActual = CSng(InspectActual)
                                If (oLastResult And &HFFFF) <> 0 Then
                                    Select Case PixelMode
                                        Case iPixelMode.GRAY_STATS, iPixelMode.EDGE_LEVEL
                                            oResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                            oResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                            oResult.Theta = pixelWindow.tToolRect.dAngle
                                        Case Else
                                            oResult.Xpos = pixelWindow.dCentroid(0)
                                            oResult.Ypos = pixelWindow.dCentroid(1)
                                            oResult.Theta = pixelWindow.tToolRect.dAngle
                                    End Select
                                ElseIf sSize(8) <> 0 Or sSize(9) <> 0 Or sSize(10) <> 0 Then
                                    ' With any non-zero offset, a temporary frame is built at the
                                    ' measured point with the window angle, and vsGetWorldPosition
                                    ' maps the xOffset, yOffset pair through it. The result Theta
                                    ' is the window angle plus AngleOffset.
                                    Dim oOffset As VisionResult = New VisionResult
                                    ' GRAY_STATS and EDGE_LEVEL report the window centre; every
                                    ' other pixel mode reports the centroid found by pixelWindow.
                                    Select Case PixelMode
                                        Case iPixelMode.GRAY_STATS, iPixelMode.EDGE_LEVEL
                                            oOffset.Xpos = pixelWindow.tToolRect.dCenter(0)
                                            oOffset.Ypos = pixelWindow.tToolRect.dCenter(1)
                                        Case Else
                                            oOffset.Xpos = pixelWindow.dCentroid(0)
                                            oOffset.Ypos = pixelWindow.dCentroid(1)
                                    End Select
                                    oOffset.Theta = pixelWindow.tToolRect.dAngle
                                    Dim oOffsetPoint As PointF = VsGlobal.vsGetWorldPosition(oOffset, xOffset, yOffset)
                                    oResult.Xpos = oOffsetPoint.X
                                    oResult.Ypos = oOffsetPoint.Y
                                    oResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset
                                Else
                                    Select Case PixelMode
                                        Case iPixelMode.GRAY_STATS, iPixelMode.EDGE_LEVEL
                                            oResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                            oResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                        Case Else
                                            oResult.Xpos = pixelWindow.dCentroid(0)
                                            oResult.Ypos = pixelWindow.dCentroid(1)
                                    End Select
                                    oResult.Theta = pixelWindow.tToolRect.dAngle
                                End If

                                ' sData always has ten slots. For BINARY_STATS and EDGE_LEVEL they
                                ' stay zero. Otherwise slots 0 to 2 hold the red, green and blue
                                ' means, 3 to 5 the per-channel match percentages, and 6 to 9 hue,
                                ' saturation, value and intensity.
                                oResult.sData = New Single(9) {}
                                If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                                Else
                                    oResult.sData(0) = CSng(pixelWindowColor(0).dMean)
                                    oResult.sData(1) = CSng(pixelWindowColor(1).dMean)
                                    oResult.sData(2) = CSng(pixelWindowColor(2).dMean)
                                    oResult.sData(3) = CSng(ResultPercentRedMatch)
                                    oResult.sData(4) = CSng(ResultPercentGreenMatch)
                                    oResult.sData(5) = CSng(ResultPercentBlueMatch)
                                    ' Rgb2Hsv receives the three window means, so the HSV slots
                                    ' describe the mean colour of the window rather than a
                                    ' per-pixel average.
                                    Dim oHsv As ColorHSVI = Rgb2Hsv(CSng(pixelWindowColor(0).dMean), CSng(pixelWindowColor(1).dMean), CSng(pixelWindowColor(2).dMean))
                                    oResult.sData(6) = oHsv.Hue
                                    oResult.sData(7) = oHsv.Saturation
                                    oResult.sData(8) = oHsv.Value
                                    oResult.sData(9) = oHsv.Intensity
                                End If
                                oResult.InspectStatus = iIns(2)
                                If oVt(0) IsNot Nothing Then
                                    ' In this branch the object identifiers are taken from the
                                    ' upstream results collection, not from its selected result.
                                    oResult.ObjectID = oVt(0).Results.ObjectID
                                    oResult.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If
                                oResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                                oResult.ObjectErrorCode = CInt(pixelWindow.iResultFlags)
                                Results.Results.Add(oResult)
                                ' With VsReturnOne the loop stops at the first found measurement,
                                ' so later upstream results are neither measured nor copied.
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                            ElseIf iIns(0) <> 0 Then
                                Dim oFail As VisionResult = New VisionResult
                                If PixelMode = iPixelMode.GRAY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                                    oFail.Xpos = pixelWindow.tToolRect.dCenter(0)
                                    oFail.Ypos = pixelWindow.tToolRect.dCenter(1)
                                Else
                                    oFail.Xpos = pixelWindow.dCentroid(0)
                                    oFail.Ypos = pixelWindow.dCentroid(1)
                                End If
                                oFail.Theta = pixelWindow.tToolRect.dAngle
                                If oVt(0) IsNot Nothing Then
                                    ' Here the identifiers come from the upstream tool's selected
                                    ' result.
                                    oFail.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                    oFail.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                End If
                                oFail.ObjectErrorCodeString = CStr(pixelWindow.iResultFlags)
                                oFail.sData = New Single(9) {}
                                oFail.iData = New Integer(4) {}
                                If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                                Else
                                    oFail.sData(0) = CSng(pixelWindowColor(0).dMean)
                                    oFail.sData(1) = CSng(pixelWindowColor(1).dMean)
                                    oFail.sData(2) = CSng(pixelWindowColor(2).dMean)
                                    oFail.sData(3) = CSng(ResultPercentRedMatch)
                                    oFail.sData(4) = CSng(ResultPercentGreenMatch)
                                    oFail.sData(5) = CSng(ResultPercentBlueMatch)
                                    Dim oHsv As ColorHSVI = Rgb2Hsv(CSng(pixelWindowColor(0).dMean), CSng(pixelWindowColor(1).dMean), CSng(pixelWindowColor(2).dMean))
                                    oFail.sData(6) = oHsv.Hue
                                    oFail.sData(7) = oHsv.Saturation
                                    oFail.sData(8) = oHsv.Value
                                    oFail.sData(9) = oHsv.Intensity
                                End If
                                oFail.InspectStatus = iIns(2)
                                oFail.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                                oFail.ObjectErrorCode = CInt(pixelWindow.iResultFlags)
                                Results.Results.Add(oFail)
                            End If
                        Else
                            ' When the upstream result itself carries an error, no window is
                            ' measured, and the upstream tool's selected result is added to this
                            ' tool's list in its place.
                            Dim oLinked As VisionResult = New VisionResult
                            oLinked = oVt(0).Results.ResultSelected
                            Results.Results.Add(oLinked)
                        End If
                    Next
                Else
                    ' With no upstream objects there is nothing to measure. The result list is
                    ' emptied and -1 is returned.
                    oAngle = 0
                    oError = -1
                    oLastResult = oError
                    Results.Results.Clear()
                End If
            Else
                ' When unlinked, the window is placed at the absolute position and the sSize(4)
                ' angle; xPos and yPos return sSize(0) and sSize(1) unchanged here.
                oPoint = New PointF(xPos, yPos)
                oAngle = sSize(4)
                pixelWindow.tToolRect.dCenter(0) = oPoint.X
                pixelWindow.tToolRect.dCenter(1) = oPoint.Y
                pixelWindow.tToolRect.dAngle = oAngle
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                For iColor = 0 To 2
                    pixelWindowColor(iColor).tToolRect = pixelWindow.tToolRect
                Next
                ' Index 0 is passed because there is no upstream result. In this branch
                ' oLastResult is PerformOperation's return value rather than iResultFlags.
                SetToolGraphics(oMode, 0)
                oLastResult = PerformOperation(False)
                oIsDrawComplete = False
                iIns(2) = 0
                InspectionTest(iIns(2))
                ' At most one result is produced, and none when the measurement fails, whatever
                ' iIns(0) holds.
                Results.Results.Clear()

                ' A result is added when the low 16 bits of the return value are zero; for
                ' example, a return of &H20000 still produces a result.
                If oLastResult = 0 Or (oLastResult And &HFFFF) = 0 Then
                    Dim oResult As VisionResult = New VisionResult
                    oResult.InspectActual = CSng(InspectActual)
                    ' Offsets are applied exactly as in the linked branch: the offset point is
                    ' mapped through a frame at the measured point, and AngleOffset is added to
                    ' the window angle.
                    If sSize(8) <> 0 Or sSize(9) <> 0 Or sSize(10) <> 0 Then
                        Dim oOffset As VisionResult = New VisionResult
                        If PixelMode = iPixelMode.GRAY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                            oOffset.Xpos = pixelWindow.tToolRect.dCenter(0)
                            oOffset.Ypos = pixelWindow.tToolRect.dCenter(1)
                        Else
                            oOffset.Xpos = pixelWindow.dCentroid(0)
                            oOffset.Ypos = pixelWindow.dCentroid(1)
                        End If
                        oOffset.Theta = pixelWindow.tToolRect.dAngle
                        Dim oOffsetPoint As PointF = VsGlobal.vsGetWorldPosition(oOffset, xOffset, yOffset)
                        oResult.Xpos = oOffsetPoint.X
                        oResult.Ypos = oOffsetPoint.Y
                        oResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset
                    Else
                        If PixelMode = iPixelMode.GRAY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                            oResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                            oResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                        Else
                            oResult.Xpos = pixelWindow.dCentroid(0)
                            oResult.Ypos = pixelWindow.dCentroid(1)
                        End If
                        oResult.Theta = pixelWindow.tToolRect.dAngle
                    End If
                    oResult.sData = New Single(9) {}
                    oResult.iData = New Integer(4) {}
                    oResult.InspectStatus = iIns(2)
                    oResult.ObjectErrorCode = CInt(pixelWindow.iResultFlags)
                    oResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                    ' The colour data layout matches the linked branch, with slots left at zero
                    ' for BINARY_STATS and EDGE_LEVEL.
                    If PixelMode = iPixelMode.BINARY_STATS Or PixelMode = iPixelMode.EDGE_LEVEL Then
                    Else
                        oResult.sData(0) = CSng(pixelWindowColor(0).dMean)
                        oResult.sData(1) = CSng(pixelWindowColor(1).dMean)
                        oResult.sData(2) = CSng(pixelWindowColor(2).dMean)
                        oResult.sData(3) = CSng(ResultPercentRedMatch)
                        oResult.sData(4) = CSng(ResultPercentGreenMatch)
                        oResult.sData(5) = CSng(ResultPercentBlueMatch)
                        Dim oHsv As ColorHSVI = Rgb2Hsv(CSng(pixelWindowColor(0).dMean), CSng(pixelWindowColor(1).dMean), CSng(pixelWindowColor(2).dMean))
                        oResult.sData(6) = oHsv.Hue
                        oResult.sData(7) = oHsv.Saturation
                        oResult.sData(8) = oHsv.Value
                        oResult.sData(9) = oHsv.Intensity
                    End If
                    Results.Results.Add(oResult)
                End If
            End If

            ' Marks the cycle as done so that later calls return oLastResult until ClearLinks
            ' runs. This line is reached by both branches, including the case with no upstream
            ' results, which returns -1.
            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Resets this tool for a new cycle. In run mode it also clears its results and oLastResult
        ''' and recurses up the chain of links, so a whole chain is reset from its last tool. In
        ''' edit mode only the direct upstream tool is marked incomplete, and its results are kept.
        ''' An unlinked tool only resets its own two flags. The function returns the Integer default
        ''' of 0.
        ''' </summary>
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

        ''' <summary>
        ''' Drops the link only when the argument is the very instance that is linked; any other
        ''' tool leaves oVt(0) unchanged.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then oVt(0) = Nothing
        End Function

        ''' <summary>
        ''' Public Draw Routine
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            ' HandlesOnly draws the outline and a swatch of the last measured mean colour without
            ' measuring. Otherwise the tool is measured and nothing is drawn here.
            If HandlesOnly Then
                setToolHandles()
                'Draw ROI shape
                Dim oPosition As New PointF(xPos, yPos)
                ' Reading xPos and yPos refreshes the cached world position when linked. The angle
                ' likewise follows the upstream tool through the relative angle sSize(7).
                Dim oAngle As Single
                If oVt(0) Is Nothing Then
                    oAngle = sSize(4)
                Else
                    oAngle = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                End If

                Dim oColor, oHColor As System.Drawing.Color
                ' FromArgb takes alpha first here: the outline is drawn at alpha 200 and the
                ' handles at alpha 128.
                oColor = Color.FromArgb(200, 200, 200, 255)
                oHColor = Color.FromArgb(128, 0, 0, 255)
                VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, oPosition, oAngle, width, height, oHColor, oColor, True)

                Dim ir, ig, ib As Integer
                ' CInt rounds the channel means. FromArgb accepts only 0 to 255 per component, so
                ' the means must lie in that range.
                ir = CInt(pixelWindowColor(0).dMean)
                ig = CInt(pixelWindowColor(1).dMean)
                ib = CInt(pixelWindowColor(2).dMean)

                Dim cc As System.Drawing.Color = New Color
                cc = Color.FromArgb(170, ir, ig, ib)

                ' The swatch is sized by the shorter side: a 100 by 60 window gives z = 60 and a
                ' swatch size of 48.
                Dim z As Single
                If width < height Then
                    z = width
                Else
                    z = height
                End If

                VsGlobal.vsDrawColor(eGraphic, oPosition, cc, z * 0.8)

                ' Results are drawn together with the handles, unless DrawResults finds them
                ' already drawn.
                DrawResults(oMode)
            Else
                Dim oResults As Integer
                ' Measuring uses edit mode and a single result whatever oMode is; the 0 passed for
                ' isRemote converts to False.
                oResults = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, 0)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' In edit mode, pending window messages are processed after measuring so the
                    ' interface can repaint.
                    Application.DoEvents()
                End If
                Return oResults
            End If
        End Function

        ''' <summary>
        ''' Skipped while oIsDrawComplete is True; Doit and ClearLinks set it to False so each new
        ''' measurement is drawn. The colour swatches use the same 80 percent of the shorter side as
        ''' Draw. Labels are then drawn in RGB form for RGB_DISPLAY and in HSV form for any other
        ''' InspectLabelDisplay, with oIsDrawComplete passed to vsDrawResults.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete = True Then Return 0
            'Draw Result Shape(s)
            Dim z As Single
            If width < height Then
                z = width
            Else
                z = height
            End If
            VsGlobal.vsDrawResultsColor(eGraphic, oMode, z * 0.8, oVt(0), Results, False)
            If InspectLabelDisplay = InspectLabelDisplayMode.RGB_DISPLAY Then
                VsGlobal.vsDrawResults(eGraphic, ShowResults, Me.InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "RGB")
            Else
                VsGlobal.vsDrawResults(eGraphic, ShowResults, Me.InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "HSV")
            End If
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        ''' <summary>
        ''' Always stores the drawing surface, but builds the handles, pixel windows and result list
        ''' only when Path is not Nothing. Doit, Draw and Dispose use those objects, so the tool
        ''' only works after a call with a non-null Path.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            Dim iLoop As Integer
            If Path IsNot Nothing Then
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate

                Dim oRect As New ObmeRel.vbVsToolRect
                oRect.dCenter = New Double(1) {}
                oRect.dCenter(0) = 100
                oRect.dCenter(1) = 100
                oRect.dWidth = 100
                oRect.dHeight = 100

                ' The main window reads the combined camera image, and the colour windows read the
                ' red, green and blue planes. Doit and Draw rely on that index order of 0, 1 and 2
                ' when reading dMean.
                pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
                ReDim pixelWindowColor(2)
                pixelWindowColor(0) = New ObmeRel.CountRotPixels(camImage.oRedImage)
                pixelWindowColor(1) = New ObmeRel.CountRotPixels(camImage.oGreenImage)
                pixelWindowColor(2) = New ObmeRel.CountRotPixels(camImage.oBlueImage)

                ' Every window starts from the stored placement sSize(0) to sSize(4); Doit
                ' recomputes the placement before each measurement.
                For iLoop = 0 To 2
                    pixelWindowColor(iLoop).tToolRect.dCenter(0) = sSize(0)
                    pixelWindowColor(iLoop).tToolRect.dCenter(1) = sSize(1)
                    pixelWindowColor(iLoop).tToolRect.dWidth = sSize(2)
                    pixelWindowColor(iLoop).tToolRect.dHeight = sSize(3)
                    pixelWindowColor(iLoop).tToolRect.dAngle = sSize(4)
                    pixelWindowColor(iLoop).eMode = CType(1, ObmeRel.CountRotPixels.Mode)
                    pixelWindowColor(iLoop).eDisplayMode = CType(0, ObmeRel.DisplayMode)
                Next

                pixelWindow.tToolRect.dCenter(0) = sSize(0)
                pixelWindow.tToolRect.dCenter(1) = sSize(1)
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                pixelWindow.tToolRect.dAngle = sSize(4)
                pixelWindow.eMode = CType(1, ObmeRel.CountRotPixels.Mode)
                pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)

                ' A fresh result list replaces any previous one, so re-initialising discards
                ' earlier results.
                Results.Results = New ArrayList
                InitButtons()
            End If
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        ''' <summary>
        ''' The hit test uses only position and size. The angle is not passed, so a rotated window
        ''' is tested by its unrotated extent.
        ''' </summary>
        Public Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return VsGlobal.vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Releases the four pixel windows. It returns 0, or 1 if any call throws, including when
        ''' InitTool never created the windows.
        ''' </summary>
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                pixelWindow.Dispose()
                pixelWindowColor(0).Dispose()
                pixelWindowColor(1).Dispose()
                pixelWindowColor(2).Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

#End Region


    End Class
End Class
