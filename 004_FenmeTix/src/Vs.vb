' Defines two vision tools nested in the Vs class. EdgeFinder drives an ObmeRel.EdgeLocator along
' a line: the constructor builds the locator on a camera image, setToolPosition turns the line's
' left end, angle and length into the locator's start point and direction, InspectionTest turns
' the found edges or sampled pixel values into a pass (0) or fail value against InspectMin and
' InspectMax, and setResults turns the same locator output into VisionResult entries for the
' chosen result mode. Settings live in small indexed arrays (iOpr, iIns, sSize, sIns) addressed
' through the nested enums. InspectionTest and setResults both read edgeLocator's edge and pixel
' arrays, so they report whatever the locator last produced. Finder here holds only fields and
' enums: most of its runtime objects are excluded from serialization, while its template list,
' result object and setting arrays are kept.
Imports System.Math
Imports System.ComponentModel
Imports ObmeRel

Imports SoftekBarcodeNet

Imports PvCodeReader

Imports FenmeTix.vbPvTList

Partial Public Class Vs

#Region " EdgeFinder "

    <Serializable()> Partial Public Class EdgeFinder
        Implements FenmeTix.ObmeRelInterface.IVisionTool

#Region " Declarations "

        '//////////////////////////////////////////////////////////////////

        Enum EFInspectType
            ''' <summary>
            ''' Selects the measurement InspectionTest performs, read from iIns(iInspect.oInsType).
            ''' Values 1 to 5 measure the edge count or edge positions, 6 to 8 measure the sampled
            ''' pixel intensities, and NONE passes with a measured value of 0.
            ''' </summary>
            NONE = 0
            NUMBER_OF_POINTS = 1
            DISTANCE_TO_FIRST_POINT = 2
            DISTANCE_TO_LAST_POINT = 3
            DISTANCE_TO_MID_POINT = 4
            DISTANCE_FROM_FIRST_TO_LAST = 5
            GRAY_AVERAGE = 6
            GRAY_MIN = 7
            GRAY_MAX = 8
        End Enum

        ''' <summary>
        ''' Slot indexes into the sSize and sIns arrays. In the code shown, sIns uses only oWidth,
        ''' as the measured inspection value. sSize supplies the locator length (oWidth) and the
        ''' three offsets (oXoffset, oYoffset, oAngleOffset) that decide whether setResults converts
        ''' points to world coordinates.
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

        ''' <summary>
        ''' Enum used to set the Result Mode of the tool
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ResultModeType
            ''' <summary>
            ''' Set mode to provide the coordinates of all the edge points found.
            ''' This is the default mode for this tool.
            ''' </summary>
            RESULT_EDGE_POINTS = 0
            ''' <summary>
            ''' Set mode to provide the coordinates of the first edge point
            ''' found by the tool.
            ''' </summary>
            RESULT_FIRST_POINT = 1
            ''' <summary>
            ''' Set mode to provide the coordinates of the last edge point
            ''' found by the tool.
            ''' </summary>
            RESULT_LAST_POINT = 2
            ''' <summary>
            ''' Set mode to provide the coordinates of the mid point between
            ''' the first and last edge found by the tool.
            ''' </summary>
            RESULT_MID_POINT = 3
            ''' <summary>
            ''' Set mode to provide the results of the current or previous
            ''' tool assigned to this tool. 
            ''' </summary>
            RESULT_PASSTHRU_SOURCE = 4
            ''' <summary>
            ''' Set mode to provide the histogram (intensities and counts)
            ''' over the steps.
            ''' </summary>
            RESULT_HISTOGRAM = 5
            ''' <summary>
            ''' Set mode to provide intensity values over the steps.
            ''' </summary>
            RESULT_GRAYLEVEL = 6
        End Enum

        ''' <summary>
        ''' Slot indexes into iIns; InspectionTest switches on iIns(oInsType) as an EFInspectType
        ''' value.
        ''' </summary>
        Enum iInspect
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' Slot indexes into iOpr, whose 11 entries hold these nine settings. oCamera is slot 0,
        ''' filled first by the constructor. oResultMode backs the ResultMode property, and
        ''' oMaxResults caps how many edge points setResults emits.
        ''' </summary>
        Enum iOperate
            oCamera = 0
            oEdgeThresh = 1
            oMaxEdgePoints = 2
            oDesiredAlg = 3
            oDesiredGrads = 4
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oResultOnNotFound = 8
        End Enum

        ''' <summary>    ''' No longer used for this class.    ''' </summary>
        Enum ResultIndex
            iResultFlag = 0
        End Enum

        ''' <summary>    ''' No longer used for this class.    ''' </summary>
        Enum oString
            ToolName = 0
        End Enum

        ''' <summary>    ''' No longer used for this class.    ''' </summary>
        Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        ''' <summary>    ''' No longer used for this class.    ''' </summary>
        Enum sOperate
            none = 0
        End Enum

#End Region

#Region " Class-level Variables and Objects "

        '//////////////////////////////////////////////////////////////////

        ''' <summary>    ''' <b>[Non-Serializable]</b> A ObmeRel.EdgeLocator reference object.    ''' </summary>
        <NonSerialized()> _
        Private edgeLocator As ObmeRel.EdgeLocator

        ''' <summary>    ''' <b>[Non-Serializable]</b> A System.Drawing.Graphics reference object.    ''' </summary>
        <NonSerialized()> _
        Private eGraphic As System.Drawing.Graphics

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds the value of the last run mode execution.    ''' </summary>
        <NonSerialized()> _
        Private oLastResult As Integer = 0

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds the value of the complete status of the design mode drawing.    ''' </summary>
        <NonSerialized()> _
        Private oIsDrawComplete As Boolean = False

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds a reference to this tool's left GHandle object.    ''' </summary>
        <NonSerialized()> _
        Private oLeftHandle As New Vs.GHandle
        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds a reference to this tool's right GHandle object.    ''' </summary>
        <NonSerialized()> _
        Private oRightHandle As New Vs.GHandle

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds a reference to this tool's angle GHandleRotation object.    ''' </summary>
        <NonSerialized()> _
        Private oAngleHandle As New Vs.GHandleRotate

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds the names of buttons residing in the property grid.    ''' </summary>
        <NonSerialized()> _
        Private oButtonNames(0) As String

        ''' <summary>    ''' <b>[Non-Serializable]</b> Holds the enabled status of buttons residing in the property grid.    ''' </summary>
        <NonSerialized()> _
        Private oButtonEnabled(0) As Boolean

        ''' <summary>
        ''' The global Vision Studio Result Object
        ''' </summary>
        ''' <remarks></remarks>
        Private oResult As New ResultObject

        ''' <summary>    ''' Not used for this class.    ''' </summary>
        Private oStr(1) As String

        ''' <summary>
        ''' Sixteen slots, of which eAsize names 0 to 10; angles, sizes and offsets share this one
        ''' Single array.
        ''' </summary>
        Private sSize(15) As Single
        ''' <summary>
        ''' sIns(eAsize.oWidth) holds the value InspectionTest last measured, and it is reset to 0
        ''' at the start of every test.
        ''' </summary>
        Private sIns(10) As Single
        ''' <summary>
        ''' iIns(iInspect.oInsType) selects the EFInspectType that InspectionTest runs.
        ''' </summary>
        Private iIns(10) As Integer
        ''' <summary>    ''' Not used for this class.    ''' </summary>
        Private sOpr(10) As Single
        ''' <summary>
        ''' Settings addressed through iOperate; the ResultMode getter converts the stored Integer
        ''' back to ResultModeType.
        ''' </summary>
        Private iOpr(10) As Integer

        ''' <summary>
        ''' A reference to the tools relative tool
        ''' </summary>
        ''' <remarks></remarks>
        Public oRelTool As FenmeTix.ObmeRelInterface.IVisionTool

        Private oVt(0) As FenmeTix.ObmeRelInterface.IVisionTool

#End Region

#Region " Constructor "

        '//////////////////////////////////////////////////////////////////

        ''' <summary>
        ''' Creates an instance of the EdgeFinder class.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)

            ' Fills iOperate.oCamera (slot 0) from the global camera number current at
            ' construction, before any other setting is made.
            iOpr(0) = VsGlobal.vsCamNum

            eGraphic = Graphics
            maxResults = -1
            ' Each ResultMode assignment runs the property setter, which also rebuilds the button
            ' states through InitButtons. The later assignment of 0 selects RESULT_EDGE_POINTS
            ' again.
            ResultMode = ResultModeType.RESULT_EDGE_POINTS
            ShowResults = ObmeRelInterface.VsResultType.POINT
            EdgeThreshold = 20
            MaxEdgePoints = 100
            DesiredAlg = 3
            DesiredGrads = 1
            ResultMode = 0
            ' The locator is created from the camera image's oCamImage once the settings above are
            ' assigned. The quadrangle display chosen here is the same one setToolPosition
            ' reapplies and setToolGraphics starts from.
            edgeLocator = New ObmeRel.EdgeLocator(camImage.oCamImage, 2048, 500)
            edgeLocator.eDisplayMode = DisplayMode.EF_MODE_QUADRANGLE
            edgeLocator.yPerspectiveAngle = 1
            ' The ResultMode setter has already run this, and running it again leaves the three
            ' buttons matching the final mode.
            InitButtons()
        End Sub

#End Region

#Region " Result Mode "

        '//////////////////////////////////////////////////////////////////

        ''' <summary>
        ''' The working ResultMode to utilize
        ''' </summary>
        ''' <remarks></remarks>
        <Category("5. Results Settings"), DefaultValue(0), Description("Result Mode")> _
        Public Property ResultMode() As ResultModeType
            Get
                ' Stored as an Integer in iOpr and converted back to the enum on each read.
                Return iOpr(iOperate.oResultMode)
            End Get
            Set(ByVal Value As ResultModeType)
                ' Pass-through copies the linked tool's selected result, so it is refused when
                ' oRelTool is Nothing. The user is told, and the mode drops to RESULT_EDGE_POINTS
                ' instead of keeping the request.
                If Value = ResultModeType.RESULT_PASSTHRU_SOURCE Then
                    If oRelTool Is Nothing Then
                        MessageBox.Show("Tool must have a source for this selection", "Invalid Property Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        iOpr(iOperate.oResultMode) = ResultModeType.RESULT_EDGE_POINTS
                    Else
                        iOpr(iOperate.oResultMode) = Value
                    End If
                Else
                    iOpr(iOperate.oResultMode) = Value
                End If
                ' Runs on every assignment, accepted or refused, so Show Histogram, Show Gray
                ' Level and Adjust Threshold follow the mode actually stored.
                InitButtons()
            End Set
        End Property

        ''' <summary>
        ''' Sets which result will be the primary one. The results array of the overall tool will be shifted so the selected result
        ''' becomes the first in the array.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("5. Results Settings"), DefaultValue(0), _
         Description("Select Result")> _
        Public Property ResultSelect() As Integer

            Get

                ' Delegates to the Results object; this class keeps no copy of the selection.
                Return Me.Results.ResultSelect

            End Get
            Set(ByVal Value As Integer)

                Me.Results.ResultSelect = Value

            End Set
        End Property

        ''' <summary>
        ''' Sets the X position of the selected result
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("6. Results"), Description("X position of selected result"), DefaultValue(0)> Public ReadOnly Property ResultXPos() As Double
            Get
                ' Read straight from Results on each access; nothing is cached here.
                Return Results.ResultXPos
            End Get
        End Property

        ''' <summary>
        ''' Sets the Y position of the selected result
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("6. Results"), Description("Y position of selected result"), DefaultValue(0)> Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        ''' <summary>
        ''' Sets the Angle of the selected result
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("6. Results"), Description("Angle of selected result"), DefaultValue(0)> Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        ''' <summary>
        ''' Retrieves number of Results available, shows how many life edges were found
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("6. Results"), Description("Number of results available"), DefaultValue(0)> Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property


        ''' <summary>
        ''' The error code of the EdgeLocator ResultCount.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("Tool Errors"), Category("6. Results"), DefaultValue(0)> Public ReadOnly Property ResultErrorCode() As String
            Get
                ' Check to see if a VsCommand had an error first, as it will be only way to fail to run the Tool
                If Results.ResultCount Then
                    ' A nonzero ResultCount counts as True here. When results are present, the
                    ' server's no-results code is reported by its own name. Any other code is cast
                    ' to EdgeLocator.ResultFlags, so the flag names are shown rather than a
                    ' number.
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then
                        Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                    Else
                        Dim rc As ObmeRel.EdgeLocator.ResultFlags = CType(Results.ResultErrorCode, ObmeRel.EdgeLocator.ResultFlags)
                        Return rc.ToString
                    End If
                Else
                    ' With no results, the locator's raw flags are masked to their low 16 bits and
                    ' shown as a decimal number. For example, flags of &H10003 give "3".
                    Return (edgeLocator.iResultFlags And &HFFFF&).ToString
                End If
            End Get
        End Property



        ''' <summary>
        ''' The last ResultFlag retrieved.
        ''' </summary>
        ''' <value></value>
        ''' <returns>enum EdgeLocator.ResultFlags</returns>
        ''' <remarks></remarks>
        <Category("6. Results"), Browsable(False), Description("Last execution result"), DefaultValue(0)> Public ReadOnly Property LastResult() As ObmeRel.EdgeLocator.ResultFlags
            Get
                ' The stored Integer is cast to ResultFlags on each read.
                Return CType(oLastResult, ObmeRel.EdgeLocator.ResultFlags)
            End Get
        End Property

#End Region

#Region " Private Functions "

#Region " Design Functions "

        '      //////////////////////////////////////////

        ''' <summary>
        ''' Initializes the visibility of the buttons on the Runtime Control
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitButtons()

            ' ReDim replaces both arrays with three fresh entries on each call. Names and enabled
            ' states share the same index order, so a button's name and its state sit at the same
            ' index.
            ReDim oButtonNames(2)
            ReDim oButtonEnabled(2)

            oButtonNames(0) = "Show Histogram"
            oButtonNames(1) = "Show Gray Level"
            oButtonNames(2) = "Adjust Threshold"

            ' The histogram button is enabled only in RESULT_HISTOGRAM mode.
            If ResultMode = ResultModeType.RESULT_HISTOGRAM Then
                oButtonEnabled(0) = True
            Else
                oButtonEnabled(0) = False
            End If
            ' The gray-level button is enabled only in RESULT_GRAYLEVEL mode.
            If ResultMode = ResultModeType.RESULT_GRAYLEVEL Then
                oButtonEnabled(1) = True
            Else
                oButtonEnabled(1) = False
            End If
            ' Adjust Threshold is offered only when neither data view is active, that is, in each
            ' of the point and pass-through modes (values 0 to 4).
            If Not oButtonEnabled(1) And Not oButtonEnabled(0) Then
                oButtonEnabled(2) = True
            Else
                oButtonEnabled(2) = False
            End If

        End Sub

      ''' <summary>
      ''' <para>Recalculates the Locations for the handles</para>
      ''' </summary>
      Private Sub setToolHandles()

         '    ////////////////////////////////////////////
         oLeftHandle.XPos = (xPos - width / 2)
         ' The left handle sits at the left end of the tool line and the angle handle at the right
         ' end, both at yPos and without rotation. For example, xPos 100 and width 40 put them at
         ' x 80 and x 120. oRightHandle is not moved here.
         oLeftHandle.Ypos = (yPos)

         oAngleHandle.XPos = (xPos + width / 2)
         oAngleHandle.YPos = (yPos)

      End Sub

        ''' <summary>
        ''' Recalculates the values for the EdgeLocator tool object
        ''' </summary>
        ''' <param name="angle">Angle of rotation of the RubberBand</param>
        ''' <param name="point">PointF in the center of the Rubberband used for rotation</param>
        Private Sub setToolPosition(ByVal angle As Single, ByVal point As System.Drawing.PointF)

            ' The angle sent to this routine wants to rotate the RubberBand
            ' clockwise by angle degrees.

            '    ////////////////////////////////////////////

            Dim rotationMatrix As New Drawing2D.Matrix
            ' RotateAt spins about the given centre rather than the origin, so that pivot stays
            ' fixed while the line's left end swings around it.
            rotationMatrix.RotateAt(angle, point)

            Dim pnts(0) As PointF

            ' Only the left end is transformed, because the locator is given a start point, an
            ' angle and a length below.
            pnts(0).X = (xPos - width / 2)
            pnts(0).Y = (yPos)

            ' Example: a left end at (80, 50) rotated 90 degrees about (100, 50) becomes (100,
            ' 30), which on a y-down image lies above the centre.
            rotationMatrix.TransformPoints(pnts)
            rotationMatrix.Reset()

            ' dStart takes x at index 0 and y at index 1; dAngle receives the same angle the
            ' matrix used.
            edgeLocator.dStart(0) = pnts(0).X
            edgeLocator.dStart(1) = pnts(0).Y
            edgeLocator.dAngle = angle
            ' The length comes from sSize(eAsize.oWidth), not from the width used for the start
            ' point above.
            edgeLocator.dLength = sSize(eAsize.oWidth)

            ' Reapplies the quadrangle display after each repositioning, replacing any values
            ' display that setToolGraphics chose.
            edgeLocator.eDisplayMode = DisplayMode.EF_MODE_QUADRANGLE

        End Sub

#End Region

#Region " Operational Functions "

        '//////////////////////////////////////////////////////////////////

        ''' <summary>
        ''' Check to see if a value is within the InspectMin and InspectMax range
        ''' </summary>
        ''' <param name="InspectionResult">ByRef variable for PassFail value</param>
        ''' <remarks></remarks>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)

            ' The result is 0 for a pass and -1 for a fail, with 32 in one case below. Limits are
            ' inclusive at both ends. Each measure reads edgeLocator's current edge list
            ' (pfEdgeLocs, iNumEdges) or pixel list (psPixVals, iNumPixVals).
            Dim Dist As Single
            Dim PointF, InspStart As Single
            Dim InspEnd As Single

            ' Exceptions outside the gray-level cases show a message box and leave
            ' InspectionResult as the caller passed it.
            Try

                '//////////////////////////////////////////////
                sIns(eAsize.oWidth) = 0
                '//////////////////////////////////////////////

                Select Case iIns(iInspect.oInsType)

                    Case EFInspectType.NONE
                        sIns(eAsize.oWidth) = 0         ' Which option was selected 
                        InspectionResult = 0            ' No inspection

                    ' Needs at least two edges. With fewer, the test fails and sIns keeps 0.
                    Case EFInspectType.DISTANCE_FROM_FIRST_TO_LAST

                        'check to see if there are at least two points
                        If CInt(edgeLocator.iNumEdges) <= 1 Then
                            InspectionResult = 32
                            InspectionResult = -1
                            Exit Sub
                        End If

                        ' pfEdgeLocs holds positions along the tool, so the span is the last minus
                        ' the first. Example: edges at 12 and 47 give 35, which passes limits of
                        ' 30 to 40 and fails limits of 40 to 50.
                        InspStart = CSng(edgeLocator.pfEdgeLocs(0))
                        InspEnd = CSng(edgeLocator.pfEdgeLocs((edgeLocator.iNumEdges) - 1))

                        Dist = ((InspEnd) - (InspStart))

                        sIns(eAsize.oWidth) = Dist  ' Distance between first and last points

                        If Dist >= CSng(InspectMin) And Dist <= CSng(InspectMax) Then
                            InspectionResult = 0
                        Else
                            InspectionResult = -1
                        End If
                        Exit Sub

                    ' With no edges the test fails. Otherwise the first edge's position along the
                    ' tool is the measure, and it passes when it lies inside the limits or on
                    ' them.
                    Case EFInspectType.DISTANCE_TO_FIRST_POINT

                        'check to see if at least one edgepoint is found
                        If CInt(edgeLocator.iNumEdges) <= 0 Then
                            InspectionResult = -1
                            Exit Sub
                        End If

                        PointF = CSng(edgeLocator.pfEdgeLocs(0))
                        sIns(eAsize.oWidth) = PointF  ' Calculate the distance from the start of the Edge Tool to the first 
                        ' point found. This is Returned from the EdgeLocator() method Array 
                        ' pfEdgeLocs.

                        If PointF < CSng(InspectMin) Or PointF > CSng(InspectMax) Then
                            InspectionResult = -1
                        Else
                            InspectionResult = 0
                        End If
                        Exit Sub

                    Case EFInspectType.DISTANCE_TO_LAST_POINT

                        'check to see if at least one edgepoint is found.
                        If CInt(edgeLocator.iNumEdges) <= 0 Then
                            InspectionResult = -1
                            Exit Sub
                        End If

                        ' The last edge is at index iNumEdges - 1; for example, five edges read
                        ' index 4.
                        PointF = CSng(edgeLocator.pfEdgeLocs((edgeLocator.iNumEdges) - 1))
                        sIns(eAsize.oWidth) = PointF  ' Calculate the distance from the start of the Edge Tool to the last 
                        ' point found. This is Returned from the EdgeLocator() method Array 
                        ' pfEdgeLocs.

                        If PointF < CSng(InspectMin) Or PointF > CSng(InspectMax) Then
                            InspectionResult = -1
                        Else
                            InspectionResult = 0
                        End If
                        Exit Sub

                    ' With fewer than two edges, this case reports 32 rather than -1 and leaves
                    ' sIns at 0.
                    Case EFInspectType.DISTANCE_TO_MID_POINT

                        'check to see if there at least two points 
                        If CInt(edgeLocator.iNumEdges) <= 1 Then
                            InspectionResult = 32
                            Exit Sub
                        End If

                        ' Only the first and last edges are used, so inner edges do not move the
                        ' midpoint.
                        Dim PointA As Single = CSng(edgeLocator.pfEdgeLocs(0))
                        Dim PointB As Single = CSng(edgeLocator.pfEdgeLocs(edgeLocator.iNumEdges - 1))

                        ' The mid point is measured along the edge list, as the last point is.
                        ' Example: edges at 10 and 30 give 10 + 10 = 20.
                        Dim MidPos As Single = PointA + ((PointB - PointA) / 2)

                        sIns(eAsize.oWidth) = MidPos  ' Calculate the distance from the start of the Edge Tool to 
                        ' the middle point of the first point and last point found. 
                        ' This is Returned from the EdgeLocator() method Array pfEdgeLocs.

                        If MidPos < CSng(InspectMin) Or MidPos > CSng(InspectMax) Then
                            InspectionResult = -1
                        Else
                            InspectionResult = 0
                        End If
                        Exit Sub

                    ' Counts edges and needs none to run. Example: limits of 2 to 4 pass three
                    ' edges and fail zero or five.
                    Case EFInspectType.NUMBER_OF_POINTS

                        sIns(eAsize.oWidth) = CSng(edgeLocator.iNumEdges)

                        If (sIns(eAsize.oWidth) < CSng(InspectMin)) Or (sIns(eAsize.oWidth) > CSng(InspectMax)) Then
                            InspectionResult = -1
                        Else
                            InspectionResult = 0
                        End If
                        Exit Sub

                    ' Each gray case has its own Try, so an error while reading pixels becomes a
                    ' silent fail (-1) instead of the outer message box.
                    Case EFInspectType.GRAY_AVERAGE

                        Try

                            Dim PixelSum As Single

                            ' The loop bound is iNumPixVals, so only that many leading entries of
                            ' psPixVals are read.
                            For i As Integer = 0 To (edgeLocator.iNumPixVals - 1)
                                PixelSum = PixelSum + edgeLocator.psPixVals(i)
                            Next
                            ' The sum over iNumPixVals values is divided by their number. Example:
                            ' four values summing to 400 give 100. With no value read the average
                            ' is NaN, which is not within the limits.
                            PixelSum = PixelSum / edgeLocator.iNumPixVals

                            sIns(eAsize.oWidth) = CSng(PixelSum)

                            If Not ((sIns(eAsize.oWidth) >= CSng(InspectMin)) And (sIns(eAsize.oWidth) <= CSng(InspectMax))) Then
                                InspectionResult = -1
                            Else
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            InspectionResult = -1
                        End Try
                        Exit Sub

                    Case EFInspectType.GRAY_MAX

                        Try

                            ' PixelMax starts at 0, so with no pixel values the reported maximum
                            ' is 0. Example: values 40, 180 and 90 give 180.
                            Dim PixelMax As Single

                            For i As Integer = 0 To (edgeLocator.iNumPixVals - 1)
                                If PixelMax < edgeLocator.psPixVals(i) Then PixelMax = edgeLocator.psPixVals(i)
                            Next

                            sIns(eAsize.oWidth) = CSng(PixelMax)

                            If (sIns(eAsize.oWidth) < CSng(InspectMin)) Or (sIns(eAsize.oWidth) > CSng(InspectMax)) Then
                                InspectionResult = -1
                            Else
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            InspectionResult = -1
                        End Try
                        Exit Sub

                    Case EFInspectType.GRAY_MIN

                        Try

                            ' PixelMin starts at 255, so with no pixel values the reported minimum
                            ' is 255. Example: values 40, 180 and 90 give 40.
                            Dim PixelMin As Single = 255

                            For i As Integer = 0 To (edgeLocator.iNumPixVals - 1)
                                If PixelMin > edgeLocator.psPixVals(i) Then PixelMin = edgeLocator.psPixVals(i)
                            Next

                            sIns(eAsize.oWidth) = CSng(PixelMin)

                            If (sIns(eAsize.oWidth) < CSng(InspectMin)) Or (sIns(eAsize.oWidth) > CSng(InspectMax)) Then
                                InspectionResult = -1
                            Else
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            InspectionResult = -1
                        End Try
                        Exit Sub

                    ' Any other inspect type leaves InspectionResult as passed in and sIns at 0.
                    Case Else


                End Select

            Catch ex As Exception

                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End Sub

        ''' <summary>
        ''' Appends VisionResult entries to Results.Results from the locator's last run.
        ''' resultCounter is ByRef and grows by one per appended entry, so numbering carries across
        ''' calls. resultFail receives CInt(rc), which is -1 when a point mode found no edge and 0
        ''' otherwise.
        ''' </summary>
        Private Sub setResults(ByVal rMode As ObmeRelInterface.ReturnMode, _
                               ByVal resultMode As ResultModeType, _
                               ByVal toolFlags As ObmeRel.EdgeLocator.ResultFlags, _
                               ByVal inspectActual As Single, _
                               ByVal inspectResult As Integer, _
                               ByRef resultCounter As Integer, _
                               ByRef resultFail As Integer)

            ' rc turns True only in the four point modes, and only when the locator found no edge.
            ' It drives both the fallback entry at the end and resultFail.
            Dim rc As Boolean = False

            Dim rs As ObmeRel.EdgeLocator.ResultFlags = toolFlags

            Try

                Dim i, ic, dsSize As Integer

                ' ic starts as the edge count and may be reduced by the result cap. pdEdgeCoords
                ' holds x and y interleaved, so edge i sits at indexes 2i and 2i+1.
                ic = edgeLocator.iNumEdges

                Select Case resultMode

                    Case ResultModeType.RESULT_EDGE_POINTS
                        If ic = 0 Then
                            rc = True
                        Else
                            ' The cap applies only when iOpr(iOperate.oMaxResults) is 0 or more.
                            ' Example: ten edges with a cap of 3 give three results, and a cap of
                            ' -1 gives all ten.
                            If (iOpr(iOperate.oMaxResults) >= 0) And (ic > iOpr(iOperate.oMaxResults)) Then ic = iOpr(iOperate.oMaxResults)

                            For i = 0 To ic - 1

                                Dim result As New VisionResult

                                ' With a linked tool whose Results exist, the entry takes that
                                ' tool's ObjectID and the running counter as its ObjectIndex.
                                ' Without a linked tool, the counter is the final ObjectIndex.
                                If oRelTool IsNot Nothing Then
                                    If oRelTool.Results IsNot Nothing Then
                                        result.ObjectID = oRelTool.Results.ObjectID
                                        result.ObjectIndex = resultCounter
                                    End If
                                Else
                                    result.ObjectIndex = i
                                    result.ObjectIndex = resultCounter
                                End If

                                ' When sSize holds no x, y or angle offset, the camera coordinates
                                ' are used as they are and Theta is the measured angle plus 90.
                                ' Any nonzero offset sends the point through vsGetWorldPosition,
                                ' and Theta then uses the set angle dAngle plus AngleOffset
                                ' instead of the measured one.
                                If (sSize(eAsize.oXoffset) = 0 And sSize(eAsize.oYoffset) = 0 And sSize(eAsize.oAngleOffset) = 0) Then
                                    ' Example: edge 2 reads x from index 4 and y from index 5.
                                    result.Xpos = edgeLocator.pdEdgeCoords((i * 2))
                                    result.Ypos = edgeLocator.pdEdgeCoords((i * 2) + 1)
                                    result.Theta = edgeLocator.dActualAngle + 90
                                Else
                                    Dim cam As New VisionResult
                                    cam.Xpos = edgeLocator.pdEdgeCoords((i * 2))
                                    cam.Ypos = edgeLocator.pdEdgeCoords((i * 2) + 1)
                                    cam.Theta = edgeLocator.dActualAngle + 90
                                    Dim pnt As PointF = VsGlobal.vsGetWorldPosition(cam, xOffset, yOffset)
                                    result.Xpos = pnt.X
                                    result.Ypos = pnt.Y
                                    result.Theta = edgeLocator.dAngle + AngleOffset
                                End If

                                ' One-element data arrays are attached, so each point entry
                                ' carries sData and iData even though point modes put no data in
                                ' them.
                                result.sData = New Single(0) {}
                                result.iData = New Integer(0) {}

                                ' InspectStatus is written only on failure, so a passing
                                ' inspection leaves its default in place.
                                If inspectResult <> 0 Then result.InspectStatus = inspectResult
                                result.InspectActual = inspectActual
                                result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()

                                ' The counter advances after each append, so ObjectIndex values
                                ' stay consecutive across entries and calls.
                                Results.Results.Add(result)

                                resultCounter += 1

                                ' In VsReturnOne mode, the loop stops after the first appended
                                ' entry whose ObjectErrorCode is 0.
                                If result.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For

                            Next
                        End If

                    ' First point uses indexes 0 and 1 of pdEdgeCoords. Unlike edge-points mode,
                    ' it ignores the result cap and emits one entry.
                    Case ResultModeType.RESULT_FIRST_POINT
                        If ic = 0 Then
                            rc = True
                        Else
                            Dim result As New VisionResult

                            If oRelTool IsNot Nothing Then
                                If oRelTool.Results IsNot Nothing Then result.ObjectID = oRelTool.Results.ObjectID
                            Else
                                result.ObjectIndex = 1
                            End If

                            ' The running counter is the ObjectIndex in each branch.
                            result.ObjectIndex = resultCounter

                            If (sSize(eAsize.oXoffset) = 0 And sSize(eAsize.oYoffset) = 0 And sSize(eAsize.oAngleOffset) = 0) Then
                                result.Xpos = edgeLocator.pdEdgeCoords(0)
                                result.Ypos = edgeLocator.pdEdgeCoords(1)
                                result.Theta = edgeLocator.dActualAngle + 90
                            Else
                                Dim cam As New VisionResult
                                cam.Xpos = edgeLocator.pdEdgeCoords(0)
                                cam.Ypos = edgeLocator.pdEdgeCoords(1)
                                cam.Theta = edgeLocator.dActualAngle + 90
                                Dim pnt As PointF = VsGlobal.vsGetWorldPosition(cam, xOffset, yOffset)
                                result.Xpos = pnt.X
                                result.Ypos = pnt.Y
                                result.Theta = edgeLocator.dAngle + AngleOffset
                            End If

                            result.sData = New Single(0) {}
                            result.iData = New Integer(0) {}

                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()

                            Results.Results.Add(result)

                            resultCounter += 1
                        End If

                    ' Last point reads from index (ic - 1) * 2. Example: five edges give x at
                    ' index 8 and y at index 9.
                    Case ResultModeType.RESULT_LAST_POINT
                        If ic = 0 Then
                            rc = True
                        Else
                            Dim result As New VisionResult

                            If oRelTool IsNot Nothing Then
                                If oRelTool.Results IsNot Nothing Then result.ObjectID = oRelTool.Results.ObjectID
                            Else
                                result.ObjectIndex = 1
                            End If

                            result.ObjectIndex = resultCounter

                            If (sSize(eAsize.oXoffset) = 0 And sSize(eAsize.oYoffset) = 0 And sSize(eAsize.oAngleOffset) = 0) Then
                                result.Xpos = edgeLocator.pdEdgeCoords(((ic - 1) * 2))
                                result.Ypos = edgeLocator.pdEdgeCoords(((ic - 1) * 2) + 1)
                                result.Theta = edgeLocator.dActualAngle + 90
                            Else
                                Dim cam As New VisionResult
                                cam.Xpos = edgeLocator.pdEdgeCoords(((ic - 1) * 2))
                                cam.Ypos = edgeLocator.pdEdgeCoords(((ic - 1) * 2) + 1)
                                cam.Theta = edgeLocator.dActualAngle + 90
                                Dim pnt As PointF = VsGlobal.vsGetWorldPosition(cam, xOffset, yOffset)
                                result.Xpos = pnt.X
                                result.Ypos = pnt.Y
                                result.Theta = edgeLocator.dAngle + AngleOffset
                            End If

                            result.sData = New Single(0) {}
                            result.iData = New Integer(0) {}

                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()

                            Results.Results.Add(result)

                            resultCounter += 1
                        End If

                    ' A single edge gives no entry and, since ic is not 0, no fallback either. Two
                    ' or more edges give the point halfway between the first and the last.
                    Case ResultModeType.RESULT_MID_POINT
                        If ic = 0 Then
                            rc = True
                        Else
                            If ic > 1 Then
                                Dim l1x As Single = edgeLocator.pdEdgeCoords(0)
                                Dim l1y As Single = edgeLocator.pdEdgeCoords(1)
                                Dim l2x As Single = edgeLocator.pdEdgeCoords(((ic - 1) * 2))
                                Dim l2y As Single = edgeLocator.pdEdgeCoords(((ic - 1) * 2) + 1)

                                Dim result As New VisionResult

                                If oRelTool IsNot Nothing Then
                                    If oRelTool.Results IsNot Nothing Then result.ObjectID = oRelTool.Results.ObjectID
                                Else
                                    result.ObjectIndex = 1
                                End If

                                result.ObjectIndex = resultCounter

                                ' Example: a first edge at (10, 20) and a last edge at (30, 60)
                                ' give (20, 40).
                                Dim pt1x As Single = l1x + (((l2x) - (l1x)) / 2)
                                Dim pt1y As Single = l1y + (((l2y) - (l1y)) / 2)

                                If (sSize(eAsize.oXoffset) = 0 And sSize(eAsize.oYoffset) = 0 And sSize(eAsize.oAngleOffset) = 0) Then
                                    result.Xpos = pt1x
                                    result.Ypos = pt1y
                                    result.Theta = edgeLocator.dActualAngle + 90
                                Else
                                    Dim cam As New VisionResult
                                    cam.Xpos = pt1x
                                    cam.Ypos = pt1y
                                    cam.Theta = edgeLocator.dActualAngle + 90
                                    Dim pnt As PointF = VsGlobal.vsGetWorldPosition(cam, xOffset, yOffset)
                                    result.Xpos = pnt.X
                                    result.Ypos = pnt.Y
                                    result.Theta = edgeLocator.dAngle + AngleOffset
                                End If

                                result.sData = New Single(0) {}
                                result.iData = New Integer(0) {}

                                If inspectResult <> 0 Then result.InspectStatus = inspectResult
                                result.InspectActual = inspectActual
                                result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()

                                Results.Results.Add(result)

                                resultCounter += 1
                            End If
                        End If

                    ' Pass-through takes its position from the linked tool's selected result, not
                    ' from the locator's edges. The entry is added whether or not edges were
                    ' found, and rc stays False.
                    Case ResultModeType.RESULT_PASSTHRU_SOURCE

                        If ic = 0 Then
                            rc = False
                        End If

                        ' Without a linked tool nothing is added; the ResultMode setter also
                        ' refuses this mode when oRelTool is Nothing at the moment it is selected.
                        If oRelTool IsNot Nothing Then

                            Dim result As New VisionResult

                            result.Xpos = oRelTool.Results.ResultSelected.Xpos
                            result.Ypos = oRelTool.Results.ResultSelected.Ypos
                            result.Theta = oRelTool.Results.ResultSelected.Theta
                            result.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                            result.ObjectIndex = resultCounter

                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()

                            Results.Results.Add(result)

                            resultCounter += 1
                        End If

                    ' The histogram entry sits at the tool's own position and angle; a linked tool
                    ' contributes only its selected result's ObjectID.
                    Case ResultModeType.RESULT_HISTOGRAM
                        dsSize = edgeLocator.iNumPixVals
                        If dsSize = 0 Then rc = False
                        Dim result As New VisionResult

                        If oRelTool IsNot Nothing Then
                            result.Xpos = xPos
                            result.Ypos = yPos
                            result.Theta = angle
                            result.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()
                        Else
                            result.Xpos = xPos
                            result.Ypos = yPos
                            result.Theta = angle
                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()
                        End If

                        result.ObjectIndex = resultCounter

                        Dim dsDatum As Integer

                        ' 256 bins indexed by intensity 0 to 255, and each sampled value
                        ' increments its bin. Example: values 10, 10 and 200 give sData(10) = 2
                        ' and sData(200) = 1. With no values, the all-zero histogram is still
                        ' added.
                        result.sData = New Single(255) {}

                        For i = 0 To (dsSize - 1)
                            dsDatum = edgeLocator.psPixVals(i)
                            result.sData(dsDatum) += 1
                        Next
                        result.iData = New Integer(0) {}

                        Results.Results.Add(result)

                        resultCounter += 1

                    ' Gray level keeps the raw profile instead of counts: sData gets one entry per
                    ' sampled value, in the order sampled.
                    Case ResultModeType.RESULT_GRAYLEVEL
                        dsSize = edgeLocator.iNumPixVals
                        If dsSize = 0 Then rc = False
                        Dim result As New VisionResult

                        If oRelTool IsNot Nothing Then
                            result.Xpos = xPos
                            result.Ypos = yPos
                            result.Theta = angle
                            result.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()
                        Else
                            result.Xpos = xPos
                            result.Ypos = yPos
                            result.Theta = angle
                            If inspectResult <> 0 Then result.InspectStatus = inspectResult
                            result.InspectActual = inspectActual
                            result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()
                        End If

                        result.ObjectIndex = resultCounter

                        ' With dsSize 0 this is New Single(-1) {}, an empty array, and the loop
                        ' below does not run.
                        result.sData = New Single(dsSize - 1) {}

                        For i = 0 To (dsSize - 1)
                            result.sData(i) = edgeLocator.psPixVals((i))
                        Next
                        result.iData = New Integer(0) {}

                        Results.Results.Add(result)

                        resultCounter += 1

                End Select

                ' When a point mode found nothing and the inspection failed, a single entry at the
                ' locator's start point and set angle still carries the failure status, so the
                ' failure is recorded even with no points.
                If (rc = True And inspectResult <> 0) Then
                    Dim result As New VisionResult
                    result.Xpos = edgeLocator.dStart(0)
                    result.Ypos = edgeLocator.dStart(1)
                    result.Theta = edgeLocator.dAngle
                    result.InspectStatus = inspectResult
                    result.ObjectErrorCodeString = edgeLocator.iResultFlags.ToString()
                    If oRelTool IsNot Nothing Then
                        result.ObjectID = oRelTool.Results.ObjectID
                        result.ObjectIndex = oRelTool.Results.ObjectIndex
                    End If

                    Results.Results.Add(result)
                End If

                ' CInt(True) is -1 in Visual Basic, so resultFail is -1 exactly when rc is True
                ' and 0 otherwise. An exception skips this assignment.
                resultFail = CInt(rc)

            Catch ex As Exception
                ' Errors are shown to the user and not rethrown, and any entries added before the
                ' error stay in Results.Results.
                MessageBox.Show(ex.Message, "Error setting results", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' Chooses the locator's display mode. An Index above 1 adds the values overlay to the
        ''' quadrangle: Index 1 gives the quadrangle only, and Index 2 gives values and quadrangle.
        ''' </summary>
        Private Sub setToolGraphics(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal Index As Integer)

            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then

                ' In run mode the overlay setting decides. Automatic and on behave alike, and off
                ' sets the display mode to 0.
                Select Case vsToolOverlay

                    Case GraphicMode.GraphicAutomatic
                        edgeLocator.eDisplayMode = DisplayMode.EF_MODE_QUADRANGLE

                        If Index > 1 Then
                            edgeLocator.eDisplayMode = DisplayMode.EF_MODE_VALUES_AND_QUADRANGLE
                        End If

                    Case GraphicMode.GraphicOff
                        edgeLocator.eDisplayMode = 0

                    Case GraphicMode.GraphicOn
                        edgeLocator.eDisplayMode = DisplayMode.EF_MODE_QUADRANGLE

                        If Index > 1 Then
                            edgeLocator.eDisplayMode = DisplayMode.EF_MODE_VALUES_AND_QUADRANGLE
                        End If

                End Select

            Else

                ' Outside run mode the overlay setting is not consulted.
                edgeLocator.eDisplayMode = DisplayMode.EF_MODE_QUADRANGLE

                If Index > 1 Then
                    edgeLocator.eDisplayMode = DisplayMode.EF_MODE_VALUES_AND_QUADRANGLE
                End If

            End If

        End Sub

#End Region

#End Region

    End Class

#End Region

#Region " Finder "

    <Serializable()> Partial Public Class Finder
        Implements FenmeTix.ObmeRelInterface.IVisionTool

#Region " Class-level Variables and Objects "

        '//////////////////////////////////////////////////////////////////

        <NonSerialized()> _
        Private pvFinder As ObmeRel.Finder


        ''' <summary>
        ''' Excluded from serialization, like every NonSerialized field here, so it holds Nothing in
        ''' a deserialized Finder.
        ''' </summary>
        <NonSerialized()> _
        Private obCamImage As ObmeRel.CamImage

        <NonSerialized()> _
        Private trec As ObmeRel.vbVsToolRect

        <NonSerialized()> _
        Private eGraphic As System.Drawing.Graphics

        ''' <summary>
        ''' pvTemplates is not serialized, whereas obTemplates below is.
        ''' </summary>
        <NonSerialized()> _
        Private pvTemplates() As ObmeRel.FTemplate

        <NonSerialized()> _
        Private FinderColor As System.Drawing.Color

        ''' <summary>
        ''' The handle field initializers run on construction. The runtime formatters do not run
        ''' them during deserialization, so these handles are Nothing in a deserialized Finder.
        ''' </summary>
        <NonSerialized()> _
        Private oTopHandle As New Vs.GHandle

        <NonSerialized()> _
        Private oLeftHandle As New Vs.GHandle

        <NonSerialized()> _
        Private oRightHandle As New Vs.GHandle

        <NonSerialized()> _
        Private oBottomHandle As New Vs.GHandle

        <NonSerialized()> _
        Private oAngleHandle As New Vs.GHandleRotate

        <NonSerialized()> _
        Private oIsComplete As Boolean

        <NonSerialized()> _
        Private oIsDrawComplete As Boolean

        <NonSerialized()> _
        Private oLastResult As Integer

        <NonSerialized()> _
        Private oOperationMode As Integer

        <NonSerialized()> _
        Private oButtonNames() As String

        <NonSerialized()> _
        Private oButtonEnabled() As Boolean

        <NonSerialized()> _
        Private oButtonColor() As System.Drawing.Color

        <NonSerialized()> _
        Private DebugConsole As Boolean

        <NonSerialized()> _
        Private vsCamImageBackup As ObmeRel.CamImage

        ''' <summary>
        ''' These are public but not serialized, so import state and the path do not survive
        ''' serialization.
        ''' </summary>
        <NonSerialized()> _
        Public IsImported As Boolean

        <NonSerialized()> _
        Public ImportProjectPrefix As String

        <NonSerialized()> _
        Public finderPath As String

        ''' <summary>
        ''' Serialized, unlike pvTemplates above.
        ''' </summary>
        Private obTemplates As New System.Collections.ArrayList

        ''' <summary>
        ''' The result object is serialized with the tool, unlike the handles and the other
        ''' NonSerialized objects.
        ''' </summary>
        Private oResult As New Vs.ResultObject

        Private oStr(1) As String

        ''' <summary>
        ''' Sized like EdgeFinder's arrays. sSize's 16 slots reach index 15, the highest
        ''' VsToolBoxSize value.
        ''' </summary>
        Private sSize(15) As Single
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' 21 slots here, against 11 in EdgeFinder.
        ''' </summary>
        Private iOpr(20) As Integer

        Private oVt(0) As FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' FIND is 0, the mode FinderMode falls back to; TRAIN is 1, the mode it forces while a
        ''' template needs teaching.
        ''' </summary>
        Public Enum FOperationMode
            FIND = 0
            TRAIN = 1
            ''' <summary>
            ''' SHOW_TEMPLATE and EDIT_TEMPLATE take the values 2 and 3 implicitly.
            ''' </summary>
            SHOW_TEMPLATE
            EDIT_TEMPLATE
        End Enum

        Public Enum FInspectType
            NONE = 0
            ''' <summary>
            ''' The unnumbered members continue from NONE: RESULT_ANGLE is 1, RESULT_ID is 2 and
            ''' RESULT_SCORE is 3.
            ''' </summary>
            RESULT_ANGLE
            RESULT_ID
            RESULT_SCORE
        End Enum

        ''' <summary>
        ''' sSize slots: FAngle is the angle relative to the linked tool, FPCx1 to FPCx3 the training
        ''' window (centre x, centre y, width, height, angle) that Train plans with.
        ''' </summary>
        Enum VsToolBoxSize
            ''' <summary>
            ''' FAngle uses slot 7 of sSize, the slot that EdgeFinder's eAsize calls oRelAngle.
            ''' </summary>
            FAngle = 7
            ''' <summary>
            ''' FPCx1 to FPCx3 occupy the consecutive slots 11 to 15, above the 0 to 10 range that
            ''' eAsize names.
            ''' </summary>
            FPCx1 = 11
            FPCy1 = 12
            FPCx2 = 13
            FPCy2 = 14
            FPCx3 = 15
        End Enum

#End Region

    End Class

#End Region

End Class
