' Runs a pixel-sampling measurement over a rectangular window on a camera image through a
' CountPixels object, and exposes it as a vision tool with result, drawing and property-grid
' members. Doit places the window either at the tool's own position or, when a relative tool is
' linked in oVt(0), once for each result of that tool shifted by relative offsets, and fills
' Results from each pass. Doit sets isComplete, so later calls return the cached oLastResult until
' ClearLinks resets it; that reset also clears oIsDrawComplete so DrawResults draws again.
' Settings live in the sSize, sOpr and iOpr arrays, which the properties index directly.
' pixelWindow is built in the constructor and rebuilt by InitTool, and Doit, ResultErrorCode and
' DisplayMode all read it.
Imports System.ComponentModel
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports FenmeTix.Vs
Imports FenmeTix.Vs.SizeMode
Imports FenmeTix.Vs.FractionEnum
Imports FenmeTix.Vs.DifferenceMode

Partial Public Class Vs

#Region "    *--- Vision Tool ---*"

#Region "    *--- Light Integration ---*"

    Partial Public Class LightRecorder
        Implements ObmeRelInterface.IVisionTool

#Region "        *--- Properties ---*"
#Region "            *--- Standard Properties---*"

        ''' <summary>
        ''' Gray-level combining modes offered through GrayMode; the chosen member is stored as a
        ''' Single in sOpr(2).
        ''' </summary>
        Enum oprMode
            LINEAR_AVERAGE
            NON_LINEAR_AVERAGE
            MAX
            MIN
            DIFFERENCE
        End Enum

#End Region

        ''' <summary>
        ''' Interface stub: the getter has no body, so it always returns False, and assigned values
        ''' are discarded.
        ''' </summary>
        <Browsable(False), DefaultValue(False), Category("3. Operation"), Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr(0). The setter accepts 1 through 24; any other value shows an error box
        ''' and stores 1, so when Clone copies a camera of 0 the copy ends up with 1. The
        ''' constructor writes iOpr(0) directly and skips this check.
        ''' </summary>
        <CategoryAttribute("3. Operation"), Description("Camera Number (1-6)"), DefaultValue(0)> _
        Public Property camera() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                If (Value > 0 And Value <= 24) Then
                    iOpr(0) = Value
                Else
                    System.Windows.Forms.MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Browsable(False), CategoryAttribute("3. Operation"), Description("Training Required"), DefaultValue(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' InspectMin and InspectMax are placeholders: Nothing converts to 0 for Single, and their
        ''' setters store nothing.
        ''' </summary>
        <Browsable(False), CategoryAttribute("4. Inspection Settings"), Description("Inspect Min Value"), DefaultValue(0)> _
        Public Property InspectMin() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return Nothing
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Browsable(False), CategoryAttribute("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(0)> _
        Public Property InspectMax() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return Nothing
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr(6) and passed to vsDrawResults, where it selects which result graphics
        ''' are drawn.
        ''' </summary>
        <CategoryAttribute("5. Results Settings"), Description("Show Result Graphics"), DefaultValue(0)> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' xOffset, yOffset and AngleOffset live in sSize(8) to sSize(10); Doit applies them to a
        ''' result only when at least one of the three is nonzero.
        ''' </summary>
        <Browsable(False), CategoryAttribute("5. Results Settings"), Description("X offset applied to result"), DefaultValue(0)> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Browsable(False), CategoryAttribute("5. Results Settings"), Description("Y offset applied to result"), DefaultValue(0)> _
           Public Property yOffset() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        <Browsable(False), CategoryAttribute("5. Results Settings"), Description("Angle offset applied to result"), DefaultValue(0)> _
   Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property

        <Browsable(False), CategoryAttribute("5. Results Settings"), Description("Maximum number of requested results"), DefaultValue(0)> _
         Public Property maxResults() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property


        ''' <summary>
        ''' Always FRAME, whatever the measurement produced.
        ''' </summary>
        <Browsable(False), Category("6. Results"), Description("Result Type"), DefaultValue(0)> _
           Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        ''' <summary>
        ''' The getter has no body, so it always returns False.
        ''' </summary>
        <Browsable(False), CategoryAttribute("6. Results"), Description("Output result if not found"), DefaultValue(0)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get

            End Get
        End Property

        ''' <summary>
        ''' Builds a new list holding the linked relative tool, or an empty list when none is
        ''' linked, so callers cannot change oVt through it.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements FenmeTix.ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim tempList As New ArrayList
                If oVt(0) IsNot Nothing Then tempList.Add(oVt(0))
                Return tempList
            End Get
        End Property
#End Region

#Region "        *--- Variables ---*"
        ''' <summary>
        ''' Edit handles for the four sides and the rotation corner; setToolHandles places them from
        ''' position and size, and InitTool recreates them.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        ''' <summary>
        ''' Set False by Doit and ClearLinks so DrawResults draws the newest results; while it is
        ''' True, DrawResults returns without drawing.
        ''' </summary>
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        ''' <summary>
        ''' Return value of the last Doit, handed back again while isComplete is True.
        ''' </summary>
        <NonSerialized()> Private oLastResult As Integer = 0
        <NonSerialized()> Private elapsedT As New ElapsedTime

        Dim oResult As New ResultObject
        ''' <summary>
        ''' Single slot for the relative tool whose results position this tool; Nothing means the
        ''' tool works at its own position.
        ''' </summary>
        Dim oVt(0) As ObmeRelInterface.IVisionTool


        ''' <summary>
        ''' Geometry as read in this file: indices 0 to 4 give the window center, width, height and
        ''' angle, 5 and 6 the offset from a relative result, 7 an angle added to it, and 8 to 10
        ''' the result offsets.
        ''' </summary>
        Private sSize(15) As Single
        Private sIns(20) As Single
        Private iIns(20) As Integer
        ''' <summary>
        ''' sOpr holds RecordTime, DesiredSampleRate and GrayMode at indices 0 to 2; iOpr holds
        ''' camera at 0, ShowResults at 6 and maxResults at 7.
        ''' </summary>
        Private sOpr(20) As Single
        Private iOpr(20) As Integer

#End Region

        ''' <summary>
        ''' Returns oLastResult: the measurement flags, the Failed code when the relative tool found
        ''' nothing, or 0 on a self link, in which case isComplete stays False. With a link, each
        ''' relative result whose low 16 error bits are zero yields one window placement and, when
        ''' the measurement also leaves those bits zero, one VisionResult. Relative results that
        ''' carry an error are copied into Results unchanged.
        ''' </summary>
        Public Function Doit(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal rMode As FenmeTix.ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Doit
            Dim tempAngle As Single
            Dim tempFlag As Integer
            Dim tempWorldPos As New PointF(0, 0)

            'Exit on completed relative tool
            If isComplete = True Then Return oLastResult

            tempFlag = 0

            'Set tool properities
            SetToolProperties()

            If oVt(0) IsNot Nothing Then
                'Exit for circular link
                If oVt(0) Is Me Then Debug.WriteLine("Circular Link Detected") : Return Nothing
                'Execute related tools
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Edit mode asks the relative tool for one result, so only one placement is
                    ' measured and drawn; run mode asks for all of them.
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                'Process result for every part of given part
                If oVt(0).Results.ResultCount > 0 Then
                    'Cleare result
                    Results.Results.Clear() : Dim tempIn As Integer
                    ' ResultSelect is 1-based; selecting each index makes ResultSelected that
                    ' part's result, which supplies the angle and the error code.
                    For tempIn = 1 To oVt(0).Results.ResultCount
                        oVt(0).Results.ResultSelect = tempIn
                        'Calculate angle
                        tempAngle = oVt(0).Results.ResultSelected.Theta + sSize(7)
                        'Get result flag
                        tempFlag = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Only the low 16 bits count as failure: a relative result flagged &H10000
                        ' is still measured, while &H0001 goes to the copy in the Else branch.
                        If (tempFlag And &HFFFF) = 0 Then
                            ' World center of the window: the relative result's pose shifted by
                            ' sSize(5) and sSize(6) through vsGetWorldPosition.
                            tempWorldPos = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                            'Set operation property
                            pixelWindow.tToolRect.dCenter(0) = tempWorldPos.X
                            pixelWindow.tToolRect.dCenter(1) = tempWorldPos.Y
                            pixelWindow.tToolRect.dAngle = tempAngle
                            pixelWindow.tToolRect.dWidth = sSize(2)
                            pixelWindow.tToolRect.dHeight = sSize(3)
                            'Set overlay grapics
                            SetToolGraphics(oMode, tempIn)
                            'Perform operation
                            PerformOperation()
                            'Perform inspection
                            oLastResult = pixelWindow.iResultFlags
                            ' iIns(2) restarts at 0 for each part; InspectionTest overwrites it
                            ' with the measurement flags only when they are nonzero, and it
                            ' becomes the result's InspectStatus.
                            iIns(2) = 0
                            InspectionTest(iIns(2))
                            ' Marks the graphics stale so the next DrawResults shows this
                            ' measurement.
                            oIsDrawComplete = False
                            'Process results
                            If (oLastResult And &HFFFF) = 0 Then
                                Dim tempResult As New VisionResult
                                Dim tempOff As VisionResult
                                Dim tempPos As PointF
                                'Process absolue results
                                If (oLastResult And &HFFFF) Then
                                    tempResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                    tempResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                    tempResult.Theta = pixelWindow.tToolRect.dAngle
                                Else
                                    'Process Offset results
                                    If sSize(8) <> Nothing Or sSize(9) <> Nothing Or sSize(10) <> Nothing Then
                                        ' A temporary VisionResult carries the window center and
                                        ' angle, so vsGetWorldPosition shifts from that pose by
                                        ' xOffset and yOffset the same way sSize(5) and sSize(6)
                                        ' shift from the relative result.
                                        tempOff = New VisionResult
                                        tempOff.Xpos = pixelWindow.tToolRect.dCenter(0)
                                        tempOff.Ypos = pixelWindow.tToolRect.dCenter(1)
                                        tempOff.Theta = pixelWindow.tToolRect.dAngle
                                        tempPos = vsGetWorldPosition(tempOff, xOffset, yOffset)
                                        tempResult.Xpos = tempPos.X
                                        tempResult.Ypos = tempPos.Y
                                        tempResult.Theta = pixelWindow.tToolRect.dAngle + AngleOffset
                                    Else
                                        tempResult.Xpos = pixelWindow.tToolRect.dCenter(0)
                                        tempResult.Ypos = pixelWindow.tToolRect.dCenter(1)
                                        tempResult.Theta = pixelWindow.tToolRect.dAngle
                                    End If
                                End If

                                ' One-element data array. ObjectID and ObjectIndex come from the
                                ' relative tool's results so each output can be matched to its
                                ' source part.
                                tempResult.sData = New Single(0) {}
                                tempResult.InspectStatus = iIns(2)
                                If oVt(0) IsNot Nothing Then
                                    tempResult.ObjectID = oVt(0).Results.ObjectID
                                    tempResult.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If

                                ' The error code is stored both as a number and as decimal text;
                                ' ResultErrorString reads the text.
                                tempResult.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString
                                tempResult.ObjectErrorCode = pixelWindow.iResultFlags
                                Results.Results.Add(tempResult)
                                ' VsReturnOne stops at the first part that produced a result, and
                                ' the remaining parts of the relative tool are not measured.
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                            End If
                        Else
                            'Process relative error
                            Dim tempResult As New VisionResult
                            ' The relative tool's own result object is added, so its error flags
                            ' pass through to this tool's Results.
                            tempResult = oVt(0).Results.ResultSelected
                            Results.Results.Add(tempResult)
                        End If
                    Next
                Else
                    'Error none of the search elements have been found
                    tempAngle = 0
                    ' Failed becomes the return value, so Doit reports failure when the relative
                    ' tool found no parts.
                    tempFlag = PVCOMM.VisionServer.ErrorCodes.Failed
                    oLastResult = tempFlag
                    ' With no related parts found, the result list is emptied and -4015 is returned.
                    Results.Results.Clear()
                End If
            Else

                ' Without a relative tool the window sits at the tool's own position and uses the
                ' fixed angle in sSize(4).
                tempWorldPos = New PointF(xPos, yPos)
                tempAngle = sSize(4)

                'Set operation property
                pixelWindow.tToolRect.dCenter(0) = tempWorldPos.X
                pixelWindow.tToolRect.dCenter(1) = tempWorldPos.Y
                pixelWindow.tToolRect.dAngle = tempAngle
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                ' Index 0 keeps the text overlay off.
                SetToolGraphics(oMode, 0)
                ' Results are emptied before PerformOperation and this branch adds none itself;
                ' oLastResult takes PerformOperation's return value instead of iResultFlags.
                Results.Results.Clear()
                oLastResult = PerformOperation()
                oIsDrawComplete = False : iIns(2) = 0
            End If
            ' Set only after a full pass, so any later call returns the cached oLastResult until
            ' ClearLinks clears the flag.
            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Resets this tool for a new run. In run mode it also empties Results, zeroes oLastResult
        ''' and recurses into the relative tool; in edit mode only the relative tool's isComplete is
        ''' cleared, so its results stay. Without a link only the two flags reset. The return value
        ''' is never assigned, so it is 0.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False : oIsDrawComplete = False

            If oVt(0) IsNot Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        'Clear result and status
                        Results.Results.Clear() : oLastResult = Nothing
                        'Clear isComplete on related tool
                        oVt(0).ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oVt(0).isComplete = False
                End Select
            End If
        End Function

        ''' <summary>
        ''' Drops the link only if it points to that exact instance, compared by reference.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is Me.oVt(0) Then
                oVt(0) = Nothing
            End If
        End Function

        ''' <summary>
        ''' Draws the window outline and handles, then the results; the handle angle is sSize(4)
        ''' when standalone and 0 when linked. HandlesOnly only skips the final DoEvents, since
        ''' results are drawn before that check.
        ''' </summary>
        Public Function Draw(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Draw
            'Declare variables
            Dim iColor As Color = Color.LightGreen
            Dim oDraw As New VsDraw
            oDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, iColor, iColor)
            'Draw Handles
            setToolHandles()
            Dim tempWorldPos As PointF = New PointF(xPos, yPos)
            Dim tempAngle As Single
            If oVt(0) Is Nothing Then
                tempAngle = sSize(4)
            Else
                tempAngle = Nothing
            End If
            ' ARGB colors: alpha 200 for the handle background and 128 for the foreground.
            Dim eColorBack As Color = Color.FromArgb(200, 200, 200, 255)
            Dim eColorFore As Color = Color.FromArgb(128, 0, 0, 255)
            vsDrawHandles2(eGraphic, vsCamI, tempWorldPos, tempAngle, width, height, eColorFore, eColorBack, False)

            DrawResults(oMode)

            If HandlesOnly = True Then
                Return Nothing
            End If

            ' Lets the edit form repaint and process input while drawing.
            If oMode = ObmeRelInterface.OperationMode.VsEditMode Then System.Windows.Forms.Application.DoEvents()

        End Function

        ''' <summary>
        ''' Draws at most once per measurement: the call is skipped while oIsDrawComplete is True,
        ''' the flag is passed on with the results, and Doit and ClearLinks set it False again.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete = True Then
                Return Nothing
            End If
            vsDrawResults(eGraphic, ShowResults, FenmeTix.ObmeRelInterface.InspectLabelType.NONE, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Show
        End Function

        ''' <summary>
        ''' Stores the graphics object even when Path is Nothing, but only a non-Nothing Path
        ''' rebuilds the handles, the CountPixels window and the result list. The window is created
        ''' in Measure mode and then switched to Sampled, with its rectangle loaded from sSize(0) to
        ''' sSize(4).
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As Graphics) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.InitTool
            Me.eGraphic = GraphicObj
            If Path Is Nothing Then Exit Function
            'Initialize the vision tool
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            Dim tempWindow As New vbVsToolRect
            ' Center array sized for X at index 0 and Y at index 1.
            tempWindow.dCenter = New Double(1) {}
            pixelWindow = New CountPixels(camImage.oCamImage, CountPixels.Mode.Measure, 7, tempWindow, 1)

            'Set operation properties
            pixelWindow.tToolRect.dCenter(0) = sSize(0)
            pixelWindow.tToolRect.dCenter(1) = sSize(1)
            pixelWindow.tToolRect.dWidth = sSize(2)
            pixelWindow.tToolRect.dHeight = sSize(3)
            pixelWindow.tToolRect.dAngle = sSize(4)
            pixelWindow.eMode = CountPixels.Mode.Sampled
            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE
            ' A fresh list drops any results held from before initialization.
            Results.Results = New ArrayList
            InitButtons()
        End Function

        ''' <summary>
        ''' Does nothing and returns 0.
        ''' </summary>
        Public Function SaveTool(ByVal Path As String) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SaveTool
            'Not currently implemented since the main vision tool will save everything
        End Function

        ''' <summary>
        ''' vsContains receives no angle, so the hit test uses only position, width and height.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Returns 0 on success and 1 if disposing throws, for example when pixelWindow is Nothing.
        ''' </summary>
        Public Function Dispose() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Dispose
            Try
                pixelWindow.Dispose()
                Return Nothing
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Builds a new tool on the same camera image and graphics and copies settings through the
        ''' public properties, so their setters run: camera goes through its range check, and
        ''' RelativeToolName relinks by name before xPos and yPos are set.
        ''' </summary>
        Public Function Clone() As FenmeTix.ObmeRelInterface.IVisionTool Implements FenmeTix.ObmeRelInterface.IVisionTool.Clone
            Dim tempT As New LightRecorder(vsCamI, eGraphic)
            tempT.RecordTime = RecordTime : tempT.DesiredSampleRate = DesiredSampleRate : tempT.GrayMode = GrayMode
            tempT.Name = Name : tempT.angle = angle : tempT.camera = camera : tempT.DisplayMode = DisplayMode : tempT.height = height
            tempT.AngleOffset = AngleOffset : tempT.xOffset = xOffset : tempT.yOffset = yOffset : tempT.relAngle = relAngle : tempT.RelativeToolName = RelativeToolName : tempT.relXpos = relXpos : tempT.relYpos = relYpos : tempT.ShowResults = ShowResults : tempT.toolShape = toolShape : tempT.width = width : tempT.xPos = xPos : tempT.yPos = yPos : Return tempT
        End Function

        ''' <summary>
        ''' Hands out the internal arrays themselves, not copies; the color arrays are left as the
        ''' caller passed them.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Button 0 runs one edit-mode measurement and, when results exist, plots the even-indexed
        ''' entries of ResultsData against their sample number. The bound (Length - 1) / 2 uses
        ''' floating division rounded to Integer: 7 entries give bound 3 and 4 points from indices
        ''' 0, 2, 4 and 6; 6 entries give 2.5, which rounds to 2, and 3 points. Other indices do
        ''' nothing.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Doit(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode, FenmeTix.ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    If Me.ResultCount > 0 Then
                        Dim har As New dlgHistogram
                        Dim hx((Results.ResultsData.Length - 1) / 2) As Single
                        Dim ht((Results.ResultsData.Length - 1) / 2) As Single
                        Dim counter As Integer = 0
                        For i As Integer = 0 To hx.Length - 1
                            hx(i) = i
                            ' Keeps counter inside ResultsData when rounding adds a point: for 8
                            ' entries 3.5 rounds to 4, the fifth point would need index 8, so it
                            ' stays 0.
                            If counter <= Me.Results.ResultsData.Length - 1 Then
                                ht(i) = Me.Results.ResultsData(counter)
                                counter += 2
                            End If
                        Next
                        har.Owner = Form.ActiveForm
                        har.GplTitle = "Gray Level Data"
                        har.Precise2dGraph1.GplGraphMode = PreciseGraph.Precise2dGraph.GplDrawMode.gplPoint
                        har.Precise2dGraph1.gplDrawGraph(hx, ht)
                        har.ShowDialog()
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Defines the single button that SetToolButton handles at index 0.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Execute and Graph"
            oButtonEnabled(0) = True
        End Sub

        ''' <summary>
        ''' No properties are exposed by name; every query answers PropertyNotFound.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery
            Return PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
        End Function

        ''' <summary>
        ''' Publishes one result, ResultActualTime, under index 1.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(0)
            ReDim RIndex(0)
            ResultNames(0) = "ResultActualTime"
            RIndex(0) = 1
        End Function


#Region "        *--- Tool Properties ---*"

        ''' <summary>
        ''' Stored in sOpr(0); the constructor sets it to 3 seconds.
        ''' </summary>
        <Category("3. Operation"), Description("Record Timeout (seconds)"), DefaultValue(128)> _
        Public Property RecordTime() As Single
            Get
                Return sOpr(0)
            End Get

            Set(ByVal Value As Single)
                sOpr(0) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("Desired Sample Rate (msec) 0 = as fast as possible"), DefaultValue(10)> _
         Public Property DesiredSampleRate() As Single
            Get
                Return sOpr(1)
            End Get

            Set(ByVal Value As Single)
                sOpr(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' The enum is kept in a Single slot and converted back on read, so only whole values map
        ''' to members.
        ''' </summary>
        <CategoryAttribute("3. Operation"), Description("Operation Mode"), DefaultValue(oprMode.LINEAR_AVERAGE)> _
        Public Property GrayMode() As oprMode
            Get
                Return sOpr(2)
            End Get
            Set(ByVal Value As oprMode)
                sOpr(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns "NONE" when unlinked. The setter clears the link and flags
        ''' vsSelectedRelChanged first, so a name missing from vsToolList, or one that would form a
        ''' circular link, leaves the tool unlinked.
        ''' </summary>
        <Browsable(False), CategoryAttribute("3. Operation"), TypeConverterAttribute(GetType(ToolList)), Description("Select a tool name from the defined vision tools."), DefaultValue("")> _
        Public Property RelativeToolName() As String
            Get
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oVt(0))
                End If
            End Get
            Set(ByVal Value As String)
                'Initialize
                Dim vt As ObmeRelInterface.IVisionTool
                'Clear Tool in case not found
                oVt(0) = Nothing
                'Indicate tool cache change
                vsSelectedRelChanged = True
                For Each vt In vsToolList
                    If vsGetPropertyName(vt) = Value Then
                        'Check for circular links
                        If vsCheckCircularLink(vt, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        ' Position and angle are read before the link changes and written back
                        ' afterwards, and the handles are then rebuilt from them.
                        Dim x As Double = xPos
                        Dim y As Double = yPos
                        Dim ang As Double = angle
                        oVt(0) = vt
                        xPos = x : yPos = y : angle = ang : setToolHandles()
                        Exit For
                    End If
                Next
            End Set
        End Property

        <Browsable(False), CategoryAttribute("5. Results Settings"), Description("Select Result"), DefaultValue(0)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <CategoryAttribute("6. Results"), Description("X position of selected result"), DefaultValue(0)> _
       Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <CategoryAttribute("6. Results"), Description("Y position of selected result"), DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <CategoryAttribute("6. Results"), Description("Angle of selected result"), DefaultValue(0)> _
         Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Browsable(False), CategoryAttribute("6. Results"), Description("Number of results available"), DefaultValue(0)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <CategoryAttribute("6. Results"), Description("Tool Error Code"), DefaultValue(0)> _
           Public ReadOnly Property ResultErrorCode() As Integer
            Get
                ' A nonzero result count reports the selected result's code; with no results, the
                ' low 16 bits of the window's flags are returned.
                If Results.ResultCount <> Nothing Then
                    Return Results.ResultErrorCode
                Else
                    Return pixelWindow.iResultFlags And &HFFFF
                End If

            End Get
        End Property

        <Browsable(False), CategoryAttribute("6. Results"), Description("Tool Error String"), DefaultValue(0)> _
        Public ReadOnly Property ResultErrorString() As String
            Get
                ' Reads the currently selected result, so it follows ResultSelect.
                Return Results.ResultSelected.ObjectErrorCodeString
            End Get
        End Property

        <CategoryAttribute("6. Results"), Description("Actual Time (seconds)"), DefaultValue(0)> _
            Public ReadOnly Property ResultActualTime() As Single
            Get
                ' Actual time is read from index 1 of ResultsData.
                Return Results.ResultsData(1)
            End Get
        End Property

        <Browsable(False), Category("Display"), Description("Tool display mode"), DefaultValue(0)> _
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Passes straight through to the CountPixels window; SetToolGraphics overwrites it
                ' on each Doit pass.
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

#End Region

#Region "        *--- Constructors ---*"

        ''' <summary>
        ''' Takes the camera number from vsCamNum without the range check and creates a Sampled-mode
        ''' CountPixels window. The defaults set here are GrayMode MAX and a 3 second RecordTime.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            iOpr(0) = vsCamNum
            iOpr(6) = 0
            eGraphic = Graphics
            Dim tempWindow As New vbVsToolRect
            tempWindow.dCenter = New Double(1) {}
            pixelWindow = New CountPixels(camImage.oCamImage, CountPixels.Mode.Sampled, 7, tempWindow, 1)
            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE

            'Set some defaults
            Me.GrayMode = oprMode.MAX
            Me.RecordTime = 3.0F

            'Create tool Tip Items
            InitButtons()
        End Sub

#End Region

#Region "        *--- Members ---*"

        ''' <summary>
        ''' Handles sit at edge midpoints of the unrotated window, plus one corner for rotation: at
        ''' xPos 100, yPos 50, width 40, height 20 they land at top (100,60), bottom (100,40), left
        ''' (80,50), right (120,50) and angle (80,40).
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
        ''' Leaves InspectionResult untouched when the window reports no flags; otherwise it copies
        ''' the flags into it. Exceptions are shown in a message box and not rethrown.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                'Initialize to GoodValue
                sIns(2) = 0

                'Operation error check
                If pixelWindow.iResultFlags <> ObmeRel.CountPixels.ResultFlags.none Then
                    sIns(2) = 0
                    InspectionResult = pixelWindow.iResultFlags
                    Exit Sub
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        ''' <summary>
        ''' In run mode the overlay follows vsToolOverlay: GraphicAutomatic and GraphicOn behave the
        ''' same here, GraphicOff hides everything. Edit mode always draws. Index above 1, meaning
        ''' the second or later relative part, adds the text flag to the complete display, so the
        ''' first part and the standalone call (index 0) show no text.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As OperationMode, ByVal Index As Integer)
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                Select Case vsToolOverlay
                    Case GraphicMode.GraphicAutomatic
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE + ObmeRel.DisplayMode.DM_TEXT_ON
                        End If
                    Case GraphicMode.GraphicOff
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_NONE
                    Case GraphicMode.GraphicOn
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE + ObmeRel.DisplayMode.DM_TEXT_ON
                        End If
                End Select
            Else
                pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE
                If Index > 1 Then
                    pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DM_COMPLETE + ObmeRel.DisplayMode.DM_TEXT_ON
                End If
            End If
        End Sub

        'Local call not tool interface
        Private Sub SetToolProperties()
        End Sub

        ''' <summary>
        ''' Keeps the window at least 16 pixels into the image: the world rectangle from sSize(0) to
        ''' sSize(3) is converted to image coordinates, and if X or Y is below 16 it is set to 16,
        ''' converted back, and the adjusted world center is stored in sSize(0) or sSize(1).
        ''' </summary>
        Private Sub SetXY()
            Dim mRect As New ObmeRel.vbVsToolRect
            mRect.dCenter = New Double(1) {}
            mRect.dCenter(0) = sSize(0)
            mRect.dCenter(1) = sSize(1)
            mRect.dWidth = sSize(2)
            mRect.dHeight = sSize(3)

            Dim imRect As New ObmeRel.vbVsImRect
            vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.WorldToImage, mRect, imRect)

            If imRect.iX < 16 Then
                imRect.iX = 16
                vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.ImageToWorld, mRect, imRect)
                sSize(0) = mRect.dCenter(0)

            End If
            If imRect.iY < 16 Then
                imRect.iY = 16
                vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.ImageToWorld, mRect, imRect)
                sSize(1) = mRect.dCenter(1)

            End If
        End Sub


#End Region

    End Class
#End Region

#End Region


End Class
