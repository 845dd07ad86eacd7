' Implements a vision tool that puts two line fitters at one point, facing opposite ways (angle +
' 90 and angle + 270), fits a line with each, and reports the average of their found centers and
' angles as the result, optionally shifted by x, y and angle offsets. The properties keep their
' settings in the shared arrays iOpr, sIns and sSize, which InitTool, Doit, Draw and Clone read by
' index. Doit either follows a relative tool in oVt(0), running it first and placing the fitters
' at a world point for each of its results, or uses this tool's own position and the angle in
' sSize(4). Results collect in Results.Results, and isComplete caches a run until ClearLinks
' resets it. InitTool must create the lineFitter array before Doit, Draw or Dispose touch it.
Imports ObmeRel
Imports PVCOMM
Partial Public Class Vs
    Partial Public Class FindMid : Implements ObmeRelInterface.IVisionTool



        '   used by propertybag to display & set camera number selection
        <System.ComponentModel.Description("Camera Number (1-6)"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("3. Operation")> _
        Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Only 1 through 24 is stored. Any other value, including 0 and negatives, shows
                ' an error box and sets camera 1, so after this setter iOpr(0) always holds a
                ' number in that range.
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" + 24.ToString + ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("3. Operation"), System.ComponentModel.Description("Training Required")> _
        ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                ' This tool has no training step, so the property returns a constant False.
                Return False
            End Get
        End Property

        <System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Inspect Min Value"), System.ComponentModel.Category("4. Inspection Settings")> _
        Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                ' The minimum is kept in sIns(0) and the maximum in sIns(1), next to each other.
                ' sIns(2) is the slot whose value Doit copies into InspectActual.
                InspectMin = sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        <System.ComponentModel.Description("Inspect Max Value"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("4. Inspection Settings")> _
        Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                InspectMax = sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property


        <System.ComponentModel.Description("Show Result Graphics"), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer))> _
        Property ShowResults() As FenmeTix.ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' The enum is stored as a plain integer in iOpr(6). DrawResults passes it to
                ' vsDrawResults to choose which result graphics appear.
                ShowResults = iOpr(6)
            End Get
            Set(ByVal Value As FenmeTix.ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property


        '       offset in x axes to find mid point 
        <System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("X offset applied to result")> Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                ' Doit checks sSize(8), sSize(9) and sSize(10) directly for non-zero to choose the
                ' offset path. These three properties and those index checks must stay in step.
                xOffset = sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        '       offset in y axes to find mid point
        <System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Y offset applied to result"), System.ComponentModel.Category("5. Results Settings")> Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                yOffset = sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        '       offset in angles to find mid point 
        <System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("Angle offset applied to result")> Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                AngleOffset = sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property


        <System.ComponentModel.Description("Maximum number of requested results"), System.ComponentModel.Browsable(False), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer))> Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                ' Kept in iOpr(7). Clone copies it, but Doit does not read it; the number of
                ' results is set by the relative tool and rMode.
                maxResults = iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(True), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("Output result if not found")> _
        ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Doit overwrites iOpr(10) from ModuleGlobal.vsResultOnNotFound at the start of
                ' every run that is not cached. This read-only flag therefore follows that global
                ' setting and not a per-tool setting.
                ResultOnNotFound = iOpr(10) <> 0
            End Get
        End Property


        <System.ComponentModel.Description("Result Type"), System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Category("6. Results")> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                ' The tool reports LINE as its result type whatever the outcome of the fits.
                ResultType = ObmeRelInterface.VsResultType.LINE
            End Get
        End Property


        ' Return relative tool list

        <System.ComponentModel.Browsable(False)> ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' A new list is built on each read, holding the single relative tool oVt(0) or
                ' nothing, so callers can't change the link through it.
                Dim oList As System.Collections.ArrayList = New System.Collections.ArrayList

                If Not oVt(0) Is Nothing Then
                    oList.Add(oVt(0))
                End If
                Return oList
            End Get
        End Property

        ' Find mid point between two points given by the two line fitters.  Each line fitter
        ' is moved to the middle of its respective rectangle and a line fit performed.  Then
        ' the resulting line's (x,y) location in the middle of the two line fitter rectangles
        ' is computed.
        Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            Dim FoundAngle As Single, ResultFlag As Integer
            Dim oWorldPoint As PointF
            Dim oOffsetPoint As PointF
            Dim c As Integer
            Dim oResult As VisionResult
            Dim oObjectResult As VisionResult
            Dim oFailedResult As VisionResult
            Dim oIdentityResult As VisionResult
            Dim oDraw As VsDraw
            Dim totalAngle As Double

            ' if already run then return last result
            If isComplete Then
                Doit = oLastResult
                Exit Function
            End If

            ' if this tool wants error grab results then do it, even if the relative object failed 
            ' to produce a result
            iOpr(10) = CInt(ModuleGlobal.vsResultOnNotFound)

            ResultFlag = 0
            oWorldPoint = New PointF
            ' Nested vision tool object detected
            SetToolProperties()

            If Not oVt(0) Is Nothing Then
                ' A tool linked to itself would recurse without end. The function leaves early and
                ' returns 0, the default Integer value. isComplete stays False and Results is not
                ' touched.
                If oVt(0) Is Me Then
                    '   avoid circular link
                    Console.WriteLine("Circular Link Detected")
                    Exit Function
                End If

                '  Run a preparatory relative tool if there is one.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Edit mode asks the relative tool for one result only. Run mode asks for all
                    ' of them, so the loop below may visit several parent results.
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If

                ' Each run with parent results starts from an empty list, so results from an
                ' earlier cycle never mix with this one.
                If oVt(0).Results.ResultCount > 0 Then
                    ' A possible multiple result count traversal for non-identity results

                    Results.Results.Clear()

                    ' ResultSelect is 1-based here. Each pass selects one parent result, and the
                    ' rest of the pass reads it through ResultSelected.
                    For c = 1 To oVt(0).Results.ResultCount
                        oVt(0).Results.ResultSelect = c
                        ' FoundAngle is the parent's angle plus the relative angle in sSize(7).
                        ' For example, Theta 30 and sSize(7) 15 give 45, so fitter 0's rectangle
                        ' is set to 135 and fitter 1's to 315.
                        FoundAngle = oVt(0).Results.ResultSelected.Theta + sSize(7)
                        ResultFlag = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Only the lower 16 bits of the parent's error code decide failure. A code
                        ' of &H10000 still passes, while any set low bit sends the pass to the
                        ' Else branch, which copies the parent's result.
                        If (ResultFlag And 65535) = 0 Then
                            ' The world point is found from the parent's result and the offsets in
                            ' sSize(5) and sSize(6). Both fitters are then centered on that same
                            ' point.
                            oWorldPoint = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                            lineFitter(0).tToolRect.dCenter(0) = oWorldPoint.X
                            lineFitter(0).tToolRect.dCenter(1) = oWorldPoint.Y
                            ' The two rectangles share center and size but differ by 180 degrees,
                            ' so the fitters search in opposite directions from the same point.
                            lineFitter(0).tToolRect.dAngle = FoundAngle + 90
                            lineFitter(0).tToolRect.dHeight = sSize(2)
                            lineFitter(0).tToolRect.dWidth = sSize(3)

                            lineFitter(1).tToolRect.dCenter(0) = oWorldPoint.X
                            lineFitter(1).tToolRect.dCenter(1) = oWorldPoint.Y
                            lineFitter(1).tToolRect.dAngle = FoundAngle + 180 + 90
                            lineFitter(1).tToolRect.dHeight = sSize(2)
                            lineFitter(1).tToolRect.dWidth = sSize(3)

                            ' Graphics are set up for result index c before fitting.
                            SetToolGraphics(oMode, c)
                            ' Both fitters always run here. oLastResult takes fitter 0's flags and
                            ' falls back to fitter 1's flags only when fitter 0 reports 0, so it
                            ' is non-zero if either fit failed.
                            lineFitter(0).FitLine()
                            lineFitter(1).FitLine()
                            oLastResult = lineFitter(0).iResultFlags

                            ' The tool's own rectangle is drawn at xPos/yPos on every pass, not at
                            ' the world point.
                            oDraw = New VsDraw
                            oDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Blue, Color.Gray)

                            ' If the linefitter returns no results, check the 2nd line fitter for more information
                            If oLastResult = 0 Then
                                oLastResult = lineFitter(1).iResultFlags
                            End If

                            ' iIns(2) is cleared before InspectionTest so that a status from an
                            ' earlier pass isn't carried over. Its value then becomes
                            ' InspectStatus.
                            iIns(2) = 0
                            InspectionTest(iIns(2))
                            ' Clearing this flag makes the next DrawResults call draw again
                            ' instead of returning at once.
                            oIsDrawComplete = False ' set this so the graphics are drawn

                            ' We we found a line we mark all results as if we did a valid measurement.  The 
                            ' sResultOnNotFound flag has already been taken care off at this point in the code.
                            ' So we do not need to worry it here.
                            If ((oLastResult) And &HFFFF) = 0 Then
                                ' Reached only when the combined flags have no low 16 bits set,
                                ' which means both fits succeeded in those bits.
                                oResult = New VisionResult
                                '   Compute mid point between two line "closest corners" or centers
                                If oLastResult And &HFFFF Then
                                    oResult.Xpos = (lineFitter(0).tToolRect.dCenter(0) + lineFitter(1).tToolRect.dCenter(0)) / 2D
                                    oResult.Ypos = (lineFitter(0).tToolRect.dCenter(1) + lineFitter(1).tToolRect.dCenter(1)) / 2D
                                    oResult.Theta = ((lineFitter(0).tToolRect.dAngle + lineFitter(1).tToolRect.dAngle) / 2D) + 90

                                ElseIf (sSize(8) <> 0) Or (sSize(9) <> 0) Or (sSize(10) <> 0) Then
                                    ' This part will produce a line fitter solution that has some offsets built in.
                                    ' It fits a general line through the part and then compensates for the offset.

                                    ' The min point is extrapolated beyond the last edge point; therefore, we cannot
                                    ' use it to do line fit.

                                    oObjectResult = New VisionResult
                                    ' When any offset is non-zero, the averaged found center and
                                    ' angle form a temporary result, and vsGetWorldPosition
                                    ' applies xOffset and yOffset relative to it. For example,
                                    ' found angles 10 and 190 average to 100; adding 90 gives 190,
                                    ' and an AngleOffset of 5 gives 195.
                                    oObjectResult.Xpos = (lineFitter(0).dFoundCenter(0) + lineFitter(1).dFoundCenter(0)) / 2D
                                    oObjectResult.Ypos = (lineFitter(0).dFoundCenter(1) + lineFitter(1).dFoundCenter(1)) / 2D
                                    oObjectResult.Theta = ((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2D) + 90
                                    ' Adjust world point offset parameters for the found point
                                    oOffsetPoint = VsGlobal.vsGetWorldPosition(oObjectResult, xOffset, yOffset)

                                    oResult.Xpos = oOffsetPoint.X
                                    oResult.Ypos = oOffsetPoint.Y
                                    oResult.Theta = ((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2D) + AngleOffset + 90

                                Else
                                    ' This part will produce a best fit solution with the most optimal line. 
                                    ' Mainly it fits a line and returns that solution. No search for a suitable place to measure the part.
                                    oResult.Xpos = (lineFitter(0).dFoundCenter(0) + lineFitter(1).dFoundCenter(0)) / 2D
                                    ' With no offsets, the result is the plain average of the two
                                    ' found centers, and the average found angle plus 90.
                                    oResult.Ypos = (lineFitter(0).dFoundCenter(1) + lineFitter(1).dFoundCenter(1)) / 2D
                                    oResult.Theta = ((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2D) + 90
                                End If

                                ' sData has five slots (0 to 4). Slot 0 holds the mean RMS, for
                                ' example 0.4 and 0.6 give 0.5. Slot 1 holds the total edges
                                ' found, slot 2 the total edges used and slot 3 the line
                                ' thickness.
                                oResult.sData = New Single(4) {}
                                oResult.sData(1) = CType(lineFitter(0).sNumEdgesFound + lineFitter(1).sNumEdgesFound, Short)
                                oResult.sData(2) = CType(lineFitter(0).sNumEdgesUsed + lineFitter(1).sNumEdgesUsed, Short)
                                oResult.sData(0) = CType((lineFitter(0).dRMS + lineFitter(1).dRMS) / 2, Single)
                                oResult.sData(3) = ComputeLineThickness()
                                oResult.InspectStatus = iIns(2)
                                oResult.InspectActual = sIns(2)

                                If Not oVt(0) Is Nothing Then
                                    oResult.ObjectID = oVt(0).Results.ObjectID
                                    oResult.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If

                                ' The error code is fitter 0's flags unless those are 0, in which
                                ' case fitter 1's flags are used. On this path only high bits can
                                ' be set.
                                oResult.ObjectErrorCode = lineFitter(0).iResultFlags
                                oResult.ObjectErrorCodeString = lineFitter(0).iResultFlags.ToString
                                '   In case of error, the "tool" that generated the error is the source(r) tool or the secondary tool,
                                '   not this tool.
                                If lineFitter(0).iResultFlags = 0 Then
                                    oResult.ObjectErrorCode = lineFitter(1).iResultFlags
                                    oResult.ObjectErrorCodeString = lineFitter(1).iResultFlags.ToString
                                End If

                                ' The per-result tool rectangle uses the world point so that
                                ' DrawResults can redraw each fitter's location. The identity and
                                ' failed results store xPos/yPos instead.
                                oResult.vsToolX = oWorldPoint.X
                                oResult.vsToolY = oWorldPoint.Y
                                oResult.vsToolWidth = width
                                oResult.vsToolHeight = height
                                oResult.vsToolAngle = FoundAngle
                                Results.Results.Add(oResult)

                                '   In Run Mode we only run until the first result is found.  However, in the case of calibration,
                                '  wherein we want to see all results of a multiple object tool, at least until we determine a
                                '  good means of automatic calibration with multiple objects, the relativetool will call this
                                '  (clients of this relatvie tool) tool with vsReturnALL rather than vsReturnFirst
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                    Exit For
                                End If
                                '       not complete
                            Else
                                ' When a fit fails and iIns(0) is non-zero, a result is still
                                ' reported at the rectangles' midpoint with InspectStatus -1. The
                                ' centers are equal, so Xpos is the world point's X. For angle A =
                                ' 45, the angle is (135 + 315) / 2 + 90 = 315.
                                If iIns(0) Then
                                    '   Results
                                    oIdentityResult = New VisionResult
                                    oIdentityResult.Xpos = ((lineFitter(0).tToolRect.dCenter(0)) + lineFitter(1).tToolRect.dCenter(0)) / 2D
                                    oIdentityResult.Ypos = (lineFitter(0).tToolRect.dCenter(1) + lineFitter(1).tToolRect.dCenter(1)) / 2D
                                    oIdentityResult.Theta = ((lineFitter(0).tToolRect.dAngle + lineFitter(1).tToolRect.dAngle) / 2D) + 90

                                    If Not oVt(0) Is Nothing Then
                                        oIdentityResult.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                        oIdentityResult.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                    End If

                                    oIdentityResult.ObjectErrorCodeString = lineFitter(0).iResultFlags & lineFitter(1).iResultFlags
                                    ' Here sData has four slots (0 to 3), and iData has five.
                                    oIdentityResult.sData = New Single(3) {}
                                    oIdentityResult.iData = New Integer(4) {}
                                    oIdentityResult.sData(1) = CType(lineFitter(0).sNumEdgesFound + lineFitter(1).sNumEdgesFound, Short)
                                    oIdentityResult.sData(2) = CType(lineFitter(0).sNumEdgesUsed + lineFitter(1).sNumEdgesUsed, Short)

                                    oIdentityResult.sData(3) = ComputeLineThickness()
                                    oIdentityResult.sData(0) = (lineFitter(0).dRMS + lineFitter(1).dRMS) / 2
                                    oIdentityResult.InspectStatus = -1
                                    oIdentityResult.InspectActual = sIns(2)
                                    oIdentityResult.ObjectErrorCode = lineFitter(0).iResultFlags
                                    oIdentityResult.ObjectErrorCodeString = lineFitter(0).iResultFlags.ToString
                                    '   In case of error, the "tool" that generated the error is the source(r) tool or the secondary tool,
                                    '   not this tool.
                                    If lineFitter(0).iResultFlags = 0 Then
                                        oIdentityResult.ObjectErrorCode = lineFitter(1).iResultFlags
                                        oIdentityResult.ObjectErrorCodeString = lineFitter(1).iResultFlags.ToString
                                    End If

                                    oIdentityResult.vsToolX = xPos
                                    oIdentityResult.vsToolY = yPos
                                    oIdentityResult.vsToolWidth = width
                                    oIdentityResult.vsToolHeight = height
                                    oIdentityResult.vsToolAngle = FoundAngle
                                    Results.Results.Add(oIdentityResult)

                                    '   No inspection and Result On Not Found
                                ElseIf ResultOnNotFound Then
                                    '   If this tool requests a result on error and the error was caused by
                                    '   the relative tool (since no inspection), then create a result for the
                                    '   error
                                    oFailedResult = New VisionResult

                                    ' With no inspection and ResultOnNotFound set, a failed result
                                    ' carries VSERR_MEASURE_NOT_FOUND and no edge statistics, so
                                    ' its sData stays all zero.
                                    oFailedResult.Xpos = (lineFitter(0).tToolRect.dCenter(0) + lineFitter(1).tToolRect.dCenter(0)) / 2D
                                    oFailedResult.Ypos = (lineFitter(0).tToolRect.dCenter(1) + lineFitter(1).tToolRect.dCenter(1)) / 2D
                                    oFailedResult.Theta = ((lineFitter(0).tToolRect.dAngle + lineFitter(1).tToolRect.dAngle) / 2D) + 90

                                    If Not oVt(0) Is Nothing Then
                                        oFailedResult.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                        oFailedResult.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                    End If

                                    oFailedResult.sData = New Single(3) {}
                                    oFailedResult.iData = New Integer(4) {}

                                    oFailedResult.InspectStatus = -1
                                    oFailedResult.InspectActual = sIns(2)
                                    oFailedResult.ObjectErrorCode = CType(PVCOMM.VisionServer.ErrorCodes.VSERR_MEASURE_NOT_FOUND, Integer)
                                    oFailedResult.ObjectErrorCodeString = CType(PVCOMM.VisionServer.ErrorCodes.VSERR_MEASURE_NOT_FOUND, PVCOMM.VisionServer.ErrorCodes).ToString
                                    oFailedResult.vsToolX = xPos
                                    oFailedResult.vsToolY = yPos
                                    oFailedResult.vsToolWidth = width
                                    oFailedResult.vsToolHeight = height
                                    oFailedResult.vsToolAngle = FoundAngle

                                    Results.Results.Add(oFailedResult)

                                End If
                            End If

                        Else
                            ' The current identity result has a vision error. Set the resulting result.
                            oObjectResult = New VisionResult
                            ' The parent's selected result object itself is added, so its error
                            ' code and position pass through unchanged to this tool's clients.
                            oObjectResult = oVt(0).Results.ResultSelected
                            Results.Results.Add(oObjectResult)
                            ' nothing else to do. End of the exteral tool result loop.
                        End If
                    Next
                Else
                    ' When the parent gives no results, the list is emptied. oLastResult is not
                    ' changed here, so Doit returns whatever it held before, which is 0 after a
                    ' run-mode ClearLinks.
                    FoundAngle = 0
                    ResultFlag = -1
                    Results.Results.Clear()
                End If
                ' No relative tool
            Else
                ' With no relative tool, the fitters are centered on the tool's own position, and
                ' sSize(4) is the base angle.
                oWorldPoint = New PointF(xPos, yPos)
                FoundAngle = sSize(4)
                Dim c1 As Integer = 0
                totalAngle = (FoundAngle + 90) * Math.PI / 180
                lineFitter(0).tToolRect.dCenter(0) = oWorldPoint.X
                lineFitter(0).tToolRect.dCenter(1) = oWorldPoint.Y
                lineFitter(0).tToolRect.dAngle = FoundAngle + 90
                lineFitter(0).tToolRect.dHeight = sSize(2)
                lineFitter(0).tToolRect.dWidth = sSize(3)

                lineFitter(1).tToolRect.dCenter(0) = oWorldPoint.X
                lineFitter(1).tToolRect.dCenter(1) = oWorldPoint.Y
                lineFitter(1).tToolRect.dAngle = FoundAngle + 180 + 90
                lineFitter(1).tToolRect.dHeight = sSize(2)
                lineFitter(1).tToolRect.dWidth = sSize(3)

                SetToolGraphics(oMode, 0)
                ' Here oLastResult comes from FitLine's return values, and fitter 1 is fitted only
                ' when fitter 0 returned 0. Otherwise fitter 1 keeps its found values from its
                ' last fit.
                oLastResult = lineFitter(0).FitLine()

                ' If the linefitter returns no results, check the 2nd line fitter for more information
                If oLastResult = 0 Then
                    oLastResult = lineFitter(1).FitLine()
                End If

                oDraw = New VsDraw
                oDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Blue, Color.Gray)

                oIsDrawComplete = False
                iIns(2) = 0
                InspectionTest(iIns(2))
                ' The list is cleared after the fit and inspection and before the single result of
                ' this branch is added.
                Results.Results.Clear()

                ' We we found a line we mark all results as if we did a valid measurement.  The 
                ' sResultOnNotFound flag has already been taken care off at this point in the code.
                ' So we do not need to worry it here.
                If (oLastResult = 0) Or (oLastResult And 0) Then
                    ' Reached only when oLastResult is 0, which means fitter 0 returned 0 and so
                    ' did fitter 1.
                    oResult = New VisionResult

                    ' Any non-zero offset takes this path. The averaged fit is treated as a
                    ' reference point, and xOffset/yOffset are applied relative to it by
                    ' vsGetWorldPosition.
                    If ((sSize(8) <> 0) Or (sSize(9) <> 0) Or (sSize(10) <> 0)) Then
                        ' The min point is extrapolated beyond the last edge point; therefore, we cannot
                        ' use it to do line fit.
                        Dim oTempResult As VisionResult
                        oTempResult = New VisionResult


                        oTempResult.Xpos = (lineFitter(0).dFoundCenter(0) + lineFitter(1).dFoundCenter(0)) / 2D
                        oTempResult.Ypos = (lineFitter(0).dFoundCenter(1) + lineFitter(1).dFoundCenter(1)) / 2D
                        oTempResult.Theta = ((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2D) + 90
                        ' Adjust world point offset parameters for the found point
                        oWorldPoint = VsGlobal.vsGetWorldPosition(oTempResult, xOffset, yOffset)

                        oResult.Xpos = oWorldPoint.X
                        oResult.Ypos = oWorldPoint.Y

                        ' The reported angle is the averaged found angle plus 90, plus
                        ' AngleOffset. For example, 100 + 90 + 5 = 195.
                        oResult.Theta = oTempResult.Theta + AngleOffset
                    Else

                        oResult.Xpos = (lineFitter(0).dFoundCenter(0) + lineFitter(1).dFoundCenter(0)) / 2D
                        oResult.Ypos = (lineFitter(0).dFoundCenter(1) + lineFitter(1).dFoundCenter(1)) / 2D
                        oResult.Theta = ((lineFitter(0).dFoundAngle + lineFitter(1).dFoundAngle) / 2D) + 90
                    End If

                    ' The array is attached before Add, so the sData writes after Add land in the
                    ' same array that the list holds.
                    oResult.sData = New Single(3) {}
                    oResult.iData = New Integer(4) {}

                    oResult.InspectStatus = iIns(2)
                    oResult.InspectActual = sIns(2)
                    oResult.ObjectErrorCode = lineFitter(0).iResultFlags
                    oResult.ObjectErrorCodeString = lineFitter(0).iResultFlags.ToString
                    '   In case of error, the "tool" that generated the error is the source(r) tool or the secondary tool,
                    '   not this tool.
                    If lineFitter(0).iResultFlags = 0 Then
                        oResult.ObjectErrorCode = lineFitter(1).iResultFlags
                        oResult.ObjectErrorCodeString = lineFitter(1).iResultFlags.ToString
                    End If

                    oResult.vsToolX = xPos
                    oResult.vsToolY = yPos
                    oResult.vsToolWidth = width
                    oResult.vsToolHeight = height
                    oResult.vsToolAngle = FoundAngle
                    Results.Results.Add(oResult)

                    oResult.sData(1) = CType(lineFitter(0).sNumEdgesFound + lineFitter(1).sNumEdgesFound, Short)
                    oResult.sData(2) = CType(lineFitter(0).sNumEdgesUsed + lineFitter(1).sNumEdgesUsed, Short)
                    oResult.sData(0) = CType((lineFitter(0).dRMS + lineFitter(1).dRMS) / 2, Single)
                    oResult.sData(3) = ComputeLineThickness()
                Else
                    ' No inspection and Result On Not Found
                    If ResultOnNotFound Then
                        Dim OutResult As VisionResult
                        ' The not-found result sits at the tool's own position and angle and
                        ' carries VSERR_MEASURE_NOT_FOUND, so clients still receive one result.
                        OutResult = New VisionResult

                        OutResult.sData = New Single(3) {}
                        OutResult.iData = New Integer(4) {}

                        OutResult.Xpos = xPos
                        OutResult.Ypos = yPos
                        OutResult.Theta = angle

                        OutResult.InspectStatus = -1
                        OutResult.ObjectErrorCode = CType(PVCOMM.VisionServer.ErrorCodes.VSERR_MEASURE_NOT_FOUND, Integer)
                        OutResult.ObjectErrorCodeString = CType(PVCOMM.VisionServer.ErrorCodes.VSERR_MEASURE_NOT_FOUND, PVCOMM.VisionServer.ErrorCodes).ToString
                        Results.Results.Add(OutResult)
                    End If
                End If
            End If
            ' Both branches mark the tool complete. Only the circular-link exit skips this, so
            ' such a call repeats on every invocation.
            isComplete = True

            Doit = oLastResult
        End Function

    ''' <summary>
    ''' Resets the caches so that Doit and DrawResults work again. Run mode also empties results,
    ''' zeroes oLastResult and recurses into the parent. Edit mode only marks the parent incomplete,
    ''' so it reruns but keeps its own results. The return value is the default 0.
    ''' </summary>
    Function ClearLinks(ByVal Mode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
        isComplete = False
        oIsDrawComplete = False

        If Not oVt(0) Is Nothing Then
            Select Case Mode
                Case ObmeRelInterface.OperationMode.VsRunMode
                    ' The client tool must call the relative tool's clearlinks routine so that collision detection works
                    Results.Results.Clear()
                    oLastResult = 0
                    oVt(0).ClearLinks(Mode)
                Case ObmeRelInterface.OperationMode.VsEditMode
                    oVt(0).isComplete = False
            End Select
        End If
    End Function

    Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer _
            Implements ObmeRelInterface.IVisionTool.ClearRelTool

        ' The link is dropped only when the given tool is the same object as oVt(0). Any other
        ' tool leaves it in place.
        If vsTool Is oVt(0) Then
            oVt(0) = Nothing
        End If
    End Function


    ''' <summary>
    ''' With HandlesOnly, draws the handles, the mid line, each fitter's found line and the results.
    ''' Otherwise it runs Doit in edit mode for one result and returns Doit's value. In the handles
    ''' branch the return value is the default 0.
    ''' </summary>
    Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
        Dim drawPoint As PointF
        Dim drawAngle As Single
        Dim oResult As Integer
        If HandlesOnly Then
            setToolHandles()
            drawPoint = New PointF(xPos, yPos)
            ' Test for the case where there is a relative tool.  The origin then moves.
            Dim oDraw As VsDraw
            Dim drawForeColor As System.Drawing.Color
            Dim drawBackColor As System.Drawing.Color
            Dim tempX As Single
            Dim tempY As Single
            Dim tempAngle As Single

            ' The handles turn with sSize(4) when there is no parent. With a parent they turn with
            ' the total angle from vsGetTotalAngle, given the parent and sSize(7).
            If oVt(0) Is Nothing Then
                drawAngle = sSize(4)
            Else
                drawAngle = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
            End If

            ' Both colors are mostly transparent (alpha 200 and 128), so the image stays visible
            ' under the handles.
            drawBackColor = Color.FromArgb(200, 200, 200, 255)
            drawForeColor = Color.FromArgb(128, 0, 0, 255)
            VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, drawPoint, drawAngle, width, height, drawForeColor, drawBackColor, True)
            oDraw = New VsDraw
            oDraw.MidLine(eGraphic, xPos, yPos, width, height, angle, Color.Blue, Color.Gray, Color.GreenYellow)
            ' A fitter's found line is drawn only when its flags are 0. A failed fitter shows no
            ' line.
            If lineFitter(0).iResultFlags = 0 Then
                tempX = lineFitter(0).dFoundCenter(0)
                tempY = lineFitter(0).dFoundCenter(1)
                tempAngle = lineFitter(0).dFoundAngle
                'Draw the found angle that the subclass Line fit has computed
                oDraw.Line(eGraphic, tempX, tempY, tempAngle, Color.LightSkyBlue)
            End If

            If lineFitter(1).iResultFlags = 0 Then
                tempX = lineFitter(1).dFoundCenter(0)
                tempY = lineFitter(1).dFoundCenter(1)
                tempAngle = lineFitter(1).dFoundAngle
                'Draw the found angle that the subclass Line fit has computed
                oDraw.Line(eGraphic, tempX, tempY, tempAngle, Color.LightSkyBlue)
            End If

            DrawResults(oMode)
        Else
            ' Doit returns the cached oLastResult while isComplete is set, so this call fits again
            ' only after ClearLinks.
            oResult = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)

            If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                ' In edit mode the pending window messages are processed so that the new graphics
                ' show at once.
                Application.DoEvents()
            End If

            Return oResult

        End If
    End Function


    Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
        ' Doit sets oIsDrawComplete to False after each fit, so results are drawn once per fit and
        ' not on every paint.
        If oIsDrawComplete Then
            Exit Function
        End If
        VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, String.Empty)
        ' Draw the line fitter rectangles
        Dim c As Integer
        ' Find the range of objects shown
        If Results.ResultCount > 0 And VsGlobal.vsToolOverlay = VsGlobal.GraphicMode.GraphicOn Then
            Dim cMin As Integer = Results.ResultSelect
            Dim cMax As Integer = Results.ResultSelect
            ' Every result's stored tool rectangle is drawn while the overlay is on. The loop
            ' leaves ResultSelect at the last result, ResultCount.
            For c = 1 To Results.ResultCount
                Results.ResultSelect = c
                Dim oDraw As New VsDraw
                Dim cx As Double = Results.ResultSelected.vsToolX
                Dim cy As Double = Results.ResultSelected.vsToolY
                Dim cWidth As Double = Results.ResultSelected.vsToolWidth
                Dim cHeight As Double = Results.ResultSelected.vsToolHeight
                Dim cAngle As Double = Results.ResultSelected.vsToolAngle
                oDraw.Rectangle(eGraphic, CType(cx, Single), CType(cy, Single), CType(cWidth, Single), CType(cHeight, Single), CType(cAngle, Single), Color.Blue, Color.Gray)
            Next

        End If

    End Function

    Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

    End Function


    ''' <summary>
    ''' Always stores the graphics object and sets up the buttons. Only with a non-null Path does it
    ''' create the handles, the two line fitters and a new Results list. The fitters take their
    ''' settings by index: threshold iOpr(1), edge points iOpr(2), iterations iOpr(3), edge choice
    ''' iOpr(4), bias iOpr(5), sigma sOpr(0) and minimum distance sOpr(1).
    ''' </summary>
    Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
        Dim c As Integer

        eGraphic = GraphicObj
        InitButtons()

        If Not (Path Is Nothing) Then

            oTopHandle = New GHandle()
            oBottomHandle = New GHandle()
            oLeftHandle = New GHandle()
            oRightHandle = New GHandle()
            oAngleHandle = New GHandleRotate()
            ' -1 is treated as unset and turned into DrawEdgePointsOn. Any other value stays as it
            ' is.
            If DrawEdgePoints = -1 Then
                DrawEdgePoints = ObmeRel.LineFitter.DrawEdgePoints.DrawEdgePointsOn
            End If

            ' ReDim with upper bound 1 gives exactly two slots, 0 and 1, which Doit, Draw and
            ' Dispose index directly.
            ReDim lineFitter(1)
            ' Create two line fit objects
            For c = 0 To 1
                lineFitter(c) = New ObmeRel.LineFitter(camImage.oCamImage)
                lineFitter(c).tToolRect.dCenter(0) = sSize(0)
                lineFitter(c).tToolRect.dCenter(1) = sSize(1)
                lineFitter(c).tToolRect.dWidth = sSize(2)
                lineFitter(c).tToolRect.dHeight = sSize(3)
                lineFitter(c).tToolRect.dAngle = sSize(4)
                lineFitter(c).sBiasFilter = iOpr(5)
                lineFitter(c).sMaxEdgePoints = CType(iOpr(2), Short)
                lineFitter(c).sMaxIterations = CType(iOpr(3), Short)
                lineFitter(c).dSigmaFilter = sOpr(0)
                lineFitter(c).dMinFilterDist = sOpr(1)
                lineFitter(c).sThresh = CType(iOpr(1), Short)
                lineFitter(c).sUseWhichEdges = CType(iOpr(4), ObmeRel.LineFitter.UseWhichEdges)
                lineFitter(c).eDisplayMode = 0
            Next
            Results.Results = New System.Collections.ArrayList

        End If

    End Function

    Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

    End Function

    Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
        Contains = (VsGlobal.vsContains(Point, xPos, yPos, width, height))  'use windows default which consists of the full rectangle boundry of the tool only
    End Function

    ''' <summary>
    ''' Returns 0 when both fitters are disposed, or 1 if either call throws. If fitter 0 throws,
    ''' fitter 1 is not disposed.
    ''' </summary>
    Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
        Try
            lineFitter(0).Dispose()
            lineFitter(1).Dispose()
            Return 0
        Catch e As Exception
            Return 1
        End Try
    End Function


    ''' <summary>
    ''' The copy is built on the global camera image and the same graphics object. Settings go
    ''' through the property setters, so their rules still apply, such as the camera range. Results,
    ''' caches and the oVt(0) link are not copied; only RelativeToolName is.
    ''' </summary>
    Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
        Dim newFindMid As FindMid
        newFindMid = New FindMid(VsGlobal.vsCamI, eGraphic)
        newFindMid.maxResults = maxResults
        newFindMid.Name = Name
        newFindMid.angle = angle
        newFindMid.BiasFilter = BiasFilter
        newFindMid.camera = camera
        newFindMid.DisplayMode = DisplayMode
        newFindMid.EdgeMode = EdgeMode
        newFindMid.DisplayMode = DisplayMode
        newFindMid.EdgeThreshold = EdgeThreshold
        newFindMid.height = height
        newFindMid.InspectLabel = InspectLabel
        newFindMid.InspectType = InspectType
        newFindMid.InspectMax = InspectMax
        newFindMid.InspectMin = InspectMin
        newFindMid.MaxEdgePoints = MaxEdgePoints
        newFindMid.MaxIterations = MaxIterations
        newFindMid.MinFilterDistance = MinFilterDistance
        newFindMid.AngleOffset = AngleOffset
        newFindMid.xOffset = xOffset
        newFindMid.yOffset = yOffset
        newFindMid.relAngle = relAngle
        newFindMid.RelativeToolName = RelativeToolName
        newFindMid.relXpos = relXpos
        newFindMid.relYpos = relYpos
        newFindMid.ShowResults = ShowResults
        newFindMid.SigmaFilter = SigmaFilter
        newFindMid.toolShape = toolShape
        newFindMid.width = width
        newFindMid.xPos = xPos
        newFindMid.yPos = yPos
        Clone = newFindMid
    End Function

    ''' <summary>
    ''' The caller's name and enabled arrays are replaced with this tool's own arrays. The color
    ''' arrays are left as the caller passed them.
    ''' </summary>
    Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
        ButtonNames = oButtonNames
        IsButtonEnabled = oButtonEnabled
    End Function

    Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
        Dim thresholdForm As dlgThreshold
        ' Only button 0 is handled. It opens an edge-threshold dialog seeded with the current
        ' EdgeThreshold and writes back the chosen value. Doit then runs in edit mode, but it fits
        ' again only if isComplete has been cleared; otherwise it returns the cached result.
        Select Case ButtonIndex
            Case 0
                thresholdForm = New dlgThreshold
                thresholdForm.PvThreshOpr = dlgThreshold.PvtMode.Edge

                thresholdForm.PvThreshValue = EdgeThreshold
                thresholdForm.PvDoit()
                thresholdForm.ShowDialog()
                EdgeThreshold = thresholdForm.PvThreshValue
                thresholdForm.Dispose()
                Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                Exit Function
        End Select
    End Function


    End Class


End Class
