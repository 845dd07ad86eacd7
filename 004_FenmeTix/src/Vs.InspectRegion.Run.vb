' Extends the Vs class with two vision tools: InspectRegion, which holds an inspection helper and
' the index enums, and InspectList, which combines pass/fail checks from up to twelve linked
' source tools for each object a master tool finds. InspectList.Doit runs the master tool and each
' enabled source. For every master result it selects the matching result in each source, checks
' that source's error code and range through PerformInspection, and adds one VisionResult holding
' a 24-entry pass/actual table. The isComplete and oIsDrawComplete flags make Doit and DrawResults
' run once per cycle; ClearLinks resets them, so each cycle runs ClearLinks, then Doit, then
' DrawResults. InitTool must run first to supply the Graphics object and widen ilResultEnable to
' 25 entries.
Imports PVCOMM
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports Logging

Partial Public Class Vs

    Partial Public Class InspectRegion
        Implements ObmeRelInterface.IVisionTool
        ' Member implementation of ObmeRelInterface.IVisionTool

        ' Inspection tool sources


        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            ' Holds the difference between two source actuals. It is only set in the MAX_PIXEL
            ' case.
            Dim iCompareValue As Single
            Try
                ' Clears the stored actual first, so a missing source or an exception leaves 0
                ' rather than the previous run's value.
                sIns(sInspect.oInsActual) = 0

                oInspectEval = "N/A"

                Select Case InspectType
                    ' Has no branch: InspectionResult keeps whatever the caller passed in and the
                    ' actual stays 0.
                    Case FInspectType.INSPECT_MAX_BLOB

                    Case FInspectType.INSPECT_MAX_PIXEL
                        ' Both operands must exist; without them the result is -1 and Exit Try
                        ' skips straight to storing the status.
                        If oInsSources(rSource.vSource02) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(rSource.vSource03) Is Nothing Then InspectionResult = -1 : Exit Try

                        ' Example: source 02 actual 150 and source 03 actual 120 give 30, and
                        ' oInspectEval becomes "(150) - (120)". InspectionResult itself is not
                        ' changed in this branch.
                        iCompareValue = oInsSources(rSource.vSource02).Results.ResultSelected.InspectActual - oInsSources(rSource.vSource03).Results.ResultSelected.InspectActual
                        sIns(sInspect.oInsActual) = iCompareValue
                        Me.oInspectEval = "(" & oInsSources(rSource.vSource02).Results.ResultSelected.InspectActual & ") - (" & oInsSources(rSource.vSource03).Results.ResultSelected.InspectActual & ")"

                    Case FInspectType.NONE
                        InspectionResult = 0
                        iCompareValue = 0
                        Me.oInspectEval = "No Inspection Selected"
                End Select

            Catch eX As Exception
                ' Any failure, such as a source with no selected result, shows a modal error box
                ' and marks the inspection as failed with -1.
                MessageBox.Show(eX.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                InspectionResult = -1
            End Try

            ' Runs after the Try block on every path, so the status slot always receives the final
            ' InspectionResult, including -1 from the early exits.
            iIns(iInspect.oInsStt) = InspectionResult

        End Sub

        ''' <summary>
        ''' Sets up a single tool button. oButtonEnabled gets one element with the default False, so
        ''' the button starts disabled unless other code enables it.
        ''' </summary>
        Private Sub InitButtons()

            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)

            oButtonNames(0) = "Adjust Threshold"

        End Sub

        ''' <summary>
        ''' Selects the calculation done by InspectionTest.
        ''' </summary>
        Public Enum FInspectType
            NONE = 0
            INSPECT_MAX_BLOB = 1
            INSPECT_MAX_PIXEL = 2
        End Enum

        ''' <summary>
        ''' The values jump from 6 to 20 for ANDED_IMAGE_WITH_BLOB, so these are not contiguous
        ''' indices.
        ''' </summary>
        Public Enum ProcessOpr
            Normal = 0
            LINE_ARC_BOUNDARY = 1
            FLOODED_REGION = 2
            ERODED_IMAGE = 3
            EDGE_IMAGE = 4
            THRESHOLDED_IMAGE = 5
            ANDED_IMAGE = 6
            ANDED_IMAGE_WITH_BLOB = 20
        End Enum

        Public Enum ToolMode
            EdgeLevel = 0
            Binary = 1
        End Enum

        Public Enum bOperate
            none = 0
        End Enum

        ''' <summary>
        ''' Indices into sSize. InspectList's xOffset, yOffset and AngleOffset read slots 8, 9 and
        ''' 10, which match oXoffset, oYoffset and oAngleOffset.
        ''' </summary>
        Public Enum eAsize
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
        ''' Indices into iIns; oInsStt (2) is the slot Doit and InspectionTest write the pass/fail
        ''' status into.
        ''' </summary>
        Public Enum iInspect
            oInsMode = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' Indices into iOpr; InspectList's camera, ShowResults and maxResults use slots 0, 6 and 7
        ''' as listed here.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oOperationMode = 1
            oEdgeThreshold = 2
            oMinBlobArea = 3
            oErosion = 4
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oShowTools = 8
            oShowToolInfo = 9
            oToolMode = 10
        End Enum

        Public Enum oOffsetMode
            NONE = 0
            OFFSET_ON_PASS = 1
            OFFSET_ON_FAIL = 2
            OFFSET_ALWAYS = 3
        End Enum

        Public Enum oSortOperation
            NONE = 0
            SORTFROMLEFT = 1
            SORTFORMRIGHT = 2
            SORTFROMBOTTOM = 3
            SORTFROMTOP = 4
        End Enum

        Public Enum oString
            ToolName = 0
            InspectName = 1
        End Enum

        ''' <summary>
        ''' Indices 0 to 11 into oInsSources, the twelve source tools an inspection can draw on.
        ''' </summary>
        Public Enum rSource
            vSource01 = 0
            vSource02 = 1
            vSource03 = 2
            vSource04 = 3
            vSource05 = 4
            vSource06 = 5
            vSource07 = 6
            vSource08 = 7
            vSource09 = 8
            vSource10 = 9
            vSource11 = 10
            vSource12 = 11
        End Enum

        ''' <summary>
        ''' Indices into sIns: InspectMin and InspectMax use 0 and 1, and the computed actual goes
        ''' in 2.
        ''' </summary>
        Public Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        Public Enum sOperate
            none = 0
        End Enum

    End Class

    <Serializable()> Partial Public Class InspectList
        Implements ObmeRelInterface.IVisionTool
        ' Member implementation of ObmeRelInterface.IVisionTool
        ' Local Variables 
        <NonSerialized()> Private eGraphic As Graphics
        ''' <summary>
        ''' Error code of the most recent Doit; it is Doit's return value and is reset to 0 by a
        ''' run-mode ClearLinks.
        ''' </summary>
        <NonSerialized()> Private oLastResult As Integer
        ''' <summary>
        ''' Set at the end of Doit and cleared by ClearLinks. While it is True, Doit returns 0 at
        ''' once, so a tool shared by several lists runs only once per cycle.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean

        ' Inspection Variables

        Public oSourceTool As ObmeRelInterface.IVisionTool    'Master tool to which this tool belongs

        ''' <summary>
        ''' Lists the master tool first, then each non-null source in slot order. The list is
        ''' rebuilt on every read, so changes to the slots show up at once.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim i As Integer
                Dim toolList As New ArrayList
                If oSourceTool IsNot Nothing Then
                    toolList.Add(oSourceTool)
                End If
                For i = 0 To oInsSources.Length - 1
                    If oInsSources(i) IsNot Nothing Then
                        toolList.Add(oInsSources(i))
                    End If
                Next
                Return toolList
            End Get
        End Property

        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property

        ''' <summary>
        ''' The tool has no shape of its own; the setter discards the value.
        ''' </summary>
        <Browsable(False), Description("Tool Shape")> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.None
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)
            End Set
        End Property

        <DefaultValue(0), Category("Status"), Browsable(False), Description("Vision tool has been executed")> Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property

        ''' <summary>
        ''' All five handle properties return Nothing, so the tool offers no draggable handles.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return Nothing
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return Nothing
            End Get
        End Property

        <DefaultValue(0), Category("1. Identity"), Description("Tool Name")> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(0)
            End Get
            Set(ByVal value As String)
                oStr(0) = value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Description("Vision Tool Type")> Public ReadOnly Property [Type]() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.[Type]
            Get
                Return ObmeRelInterface.ToolType.VsInspectList
            End Get
        End Property

        ''' <summary>
        ''' Width and height report the global frame size, so the tool covers the whole frame. The
        ''' setters ignore the values.
        ''' </summary>
        <DefaultValue(0), Category("2. Placement / Size"), Description("Width of Tool"), Browsable(False)> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return VsGlobal.vsFrameWidth
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Browsable(False), Category("2. Placement / Size"), Description("Height of Tool")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return VsGlobal.vsFrameHeight
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        ''' <summary>
        ''' Position, angle and relative placement are fixed at 0, and their setters discard the
        ''' value.
        ''' </summary>
        <Description("X Position"), DefaultValue(0), Browsable(False), Category("2. Placement / Size")> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Y Position"), Browsable(False), DefaultValue(0)> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Angle")> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), Description("Relative Y Position"), DefaultValue(0)> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Category("2. Placement / Size"), Browsable(False), Description("Relative X Position")> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Browsable(False), Category("2. Placement / Size"), Description("Relative Angle")> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(False), Description("Automatically Set tool properties."), Browsable(False), Category("3. Operation")> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        <DefaultValue(0), Description("Camera Number (1-6)"), Category("3. Operation")> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal value As Integer)
                ' Accepts 1 to 24. Any other value shows an error box and falls back to camera 1
                ' rather than keeping the old value.
                If value > 0 And value <= 24 Then
                    iOpr(0) = value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <DefaultValue(0), Category("3. Operation"), Description("Training Required"), Browsable(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Category("4. Inspection Settings"), Browsable(False), DefaultValue(0), Description("Inspect Min Value")> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal value As Single)
                sIns(0) = value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Category("4. Inspection Settings"), Description("Inspect Max Value")> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal value As Single)
                sIns(1) = value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Browsable(False), Description("X offset applied to result")> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal value As Single)
                sSize(8) = value
            End Set
        End Property

        <DefaultValue(0), Browsable(False), Category("5. Results Settings"), Description("Y offset applied to result")> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal value As Single)
                sSize(9) = value
            End Set
        End Property

        <DefaultValue(0), Browsable(False), Category("5. Results Settings"), Description("Angle offset applied to result")> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal value As Single)
                sSize(10) = value
            End Set
        End Property

        <Description("Show Result Graphics"), DefaultValue(0), Category("5. Results Settings")> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(6), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal value As ObmeRelInterface.VsResultType)
                iOpr(6) = CInt(value)
            End Set
        End Property

        <Description("Maximum number of requested results"), DefaultValue(0), Category("5. Results Settings")> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal value As Integer)
                iOpr(7) = value
            End Set
        End Property

        ''' <summary>
        ''' Forwards to the result object, so changing it changes which result ResultXPos,
        ''' ResultYPos and ResultAngle report.
        ''' </summary>
        <DefaultValue(0), Category("5. Results Settings"), Description("Select Result")> Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal value As Integer)
                Results.ResultSelect = value
            End Set
        End Property

        <Category("5. Result Settings"), Browsable(True), DefaultValue(0), Description("Output result if not found")> Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return ModuleGlobal.vsResultOnNotFound
            End Get
        End Property

        <Category("6. Results"), Browsable(False), Description("Result Type"), DefaultValue(0)> Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <DefaultValue(0), Description("X position of selected result"), Category("6. Results")> Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("Y position of selected result")> Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <DefaultValue(0), Category("6. Results"), Description("Angle of selected result")> Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <DefaultValue(0), Category("6. Results"), Browsable(True), Description("Number of results available")> Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("Result Flags")> Public ReadOnly Property ResultErrorCode() As String
            Get
                ' The no-results code is returned by its own name. Any other code is shown as a
                ' SelfInspectRegion.ResultFlags value through that enum's ToString text.
                If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then
                    Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString()
                End If
                Dim resultFlags As ObmeRel.SelfInspectRegion.ResultFlags = CType(Results.ResultErrorCode, ObmeRel.SelfInspectRegion.ResultFlags)
                Return resultFlags.ToString()
            End Get
        End Property

        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            ' Repeated calls in one cycle do nothing until ClearLinks resets isComplete. The 0
            ' returned here is not the stored oLastResult.
            If isComplete Then Return 0

            Dim i As Integer
            Dim iErrorCode As Integer
            Dim sErrorString As String
            ' These are set once per Doit and not reset inside the object loop. After a source
            ' error, every later object in the same run also carries that code and string.
            iErrorCode = 0
            sErrorString = ""

            If oSourceTool IsNot Nothing Then
                ' A tool that names itself as master would recurse without end, so the run stops
                ' here and the tool is not marked complete.
                If oSourceTool Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If

                ' Runs the master first so its result count is known. Then each enabled source
                ' runs with all its results returned, because the loop below selects them one by
                ' one.
                oSourceTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                For i = 0 To 11
                    If oInsSources(i) IsNot Nothing AndAlso ilResultEnable(i) Then
                        oInsSources(i).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                    End If
                Next

                ' Erases the graphics just drawn by the source tools when they are not meant to be
                ' shown.
                If Not ShowInspectTools Then
                    VsGlobal.vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
                End If

                If oSourceTool.Results.ResultCount > 0 Then
                    Results.Results.Clear()
                    Dim iObjectIndex As Integer
                    Dim bPassed As Boolean
                    Dim iCount As Integer = oSourceTool.Results.ResultCount
                    iObjectIndex = 0
                    oIsDrawComplete = False
                    ' Caps the object count. Example: with 5 master results, maxResults 3 gives 3
                    ' objects and maxResults 0 gives none, so Results stays empty. A negative
                    ' value or any value above 5 keeps all 5.
                    If maxResults >= 0 And maxResults <= iCount Then
                        iCount = maxResults
                    End If
                    bPassed = True

                    Dim vResult As VisionResult
                    ' Result selection here is 1-based, matching ResultSelect.
                    For i = 1 To iCount
                        oSourceTool.Results.ResultSelect = i
                        ' Fresh twelve-slot tables for each object. A null source keeps 0 in both
                        ' tables.
                        ReDim isPassed(11)
                        ReDim isActual(11)
                        bPassed = True

                        For iSource As Integer = 0 To 11
                            If oInsSources(iSource) IsNot Nothing Then
                                If ilResultEnable(iSource) Then
                                    Dim iSourceCount As Integer = oInsSources(iSource).Results.ResultCount
                                    ' A source must report either one result per master object
                                    ' or a single result shared by all objects. Anything else
                                    ' fails the source with -4025. The comparison uses the
                                    ' master's own count, before the maxResults cap.
                                    If iSourceCount = oSourceTool.Results.ResultCount Then
                                        oInsSources(iSource).Results.ResultSelect = i
                                    ElseIf iSourceCount = 1 Then
                                        oInsSources(iSource).Results.ResultSelect = 1
                                    Else
                                        iErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_RESULTS_MISMATCH
                                        bPassed = False
                                        isPassed(iSource) = 0
                                        isActual(iSource) = 0
                                        sErrorString = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_RESULTS_MISMATCH.ToString()
                                        Continue For
                                    End If

                                    Try
                                        ' Slot iSource + 12 chooses how strict the check is. When
                                        ' it is False, only the low 16 bits count: &H10000 is
                                        ' ignored but &H10001 fails. When it is True, any nonzero
                                        ' code fails.
                                        If Not ilResultEnable(iSource + 12) Then
                                            If (oInsSources(iSource).Results.ResultErrorCode And &HFFFF) <> 0 Then
                                                iErrorCode = oInsSources(iSource).Results.ResultErrorCode
                                                bPassed = False
                                                isPassed(iSource) = 0
                                                isActual(iSource) = 0
                                            End If
                                        Else
                                            If oInsSources(iSource).Results.ResultErrorCode <> 0 Then
                                                iErrorCode = oInsSources(iSource).Results.ResultErrorCode
                                                bPassed = False
                                                isPassed(iSource) = 0
                                                isActual(iSource) = 0
                                            End If
                                        End If
                                    Catch ex As Exception
                                        bPassed = False
                                        isPassed(iSource) = 0
                                        isActual(iSource) = 0
                                    End Try

                                    ' Runs even after an error-code failure. It rewrites isPassed
                                    ' and isActual for this source from its own evaluation, and a
                                    ' 0 return also clears bPassed.
                                    If PerformInspection(iSource) = 0 Then
                                        bPassed = False
                                    End If
                                Else
                                    ' A disabled source is reported as 1 with actual 0, and it
                                    ' never affects the object's overall result.
                                    isPassed(iSource) = 1
                                    isActual(iSource) = 0
                                End If
                            End If
                        Next

                        oLastResult = iErrorCode
                        If Not bPassed Then
                            ' -1 marks the object as failed and 0 as passed. The status is copied
                            ' into the result below.
                            iIns(2) = -1
                        Else
                            iIns(2) = 0
                        End If

                        vResult = New VisionResult
                        vResult.InspectStatus = iIns(2)
                        ' Takes whatever value sIns slot 2 already holds; this loop does not
                        ' compute it.
                        vResult.InspectActual = sIns(2)
                        vResult.vsStringData = sErrorString
                        If sErrorString.Length <> 0 Then
                            vResult.ObjectErrorCodeString = sErrorString
                        End If

                        ' The object's position and angle come from the master's currently
                        ' selected result, which is set by the loop above.
                        vResult.Xpos = oSourceTool.Results.ResultXPos
                        vResult.Ypos = oSourceTool.Results.ResultYPos
                        vResult.Theta = oSourceTool.Results.ResultAngle

                        ' Layout: entries 0 to 11 hold each source's pass flag and entries 12 to
                        ' 23 hold its actual value.
                        vResult.sData = New Single(23) {}
                        vResult.iData = New Integer(23) {}
                        vResult.ObjectIndex = iObjectIndex
                        vResult.ObjectID = oSourceTool.Results.ObjectID
                        vResult.ObjectErrorCode = oLastResult
                        For r As Integer = 0 To 11
                            vResult.sData(r) = isPassed(r)
                            vResult.sData(r + 12) = isActual(r)
                        Next
                        Results.Results.Add(vResult)
                        iObjectIndex += 1
                        ' With VsReturnOne only the first object is evaluated and stored.
                        If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                            Exit For
                        End If
                    Next
                Else
                    Results.Results.Clear()
                End If
            Else
                ' Without a master tool there is nothing to inspect, so results are cleared and
                ' the tool is still marked complete below.
                oIsDrawComplete = False
                Results.Results.Clear()
            End If

            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Evaluates source sIdx against the check chosen in ilResultIndex and the range in
        ''' ilResultMin/ilResultMax. It fills isPassed and isActual at that index and returns
        ''' isPassed: -1 for pass (VB's True) and 0 for fail. The source's ResultSelect must already
        ''' point at the current object.
        ''' </summary>
        Public Function PerformInspection(ByVal sIdx As Integer) As Integer
            Dim sMax, sMin As Single
            Dim eResultType As iResultType
            Dim sValue As Single
            Try
                eResultType = CType(ilResultIndex(sIdx), iResultType)
                sMin = ilResultMin(sIdx)
                sMax = ilResultMax(sIdx)
                Select Case eResultType
                    ' An inverted check: it passes when the source's selected result failed
                    ' (status -1).
                    Case iResultType.Inspect_Failed
                        If oInsSources(sIdx).Results.ResultSelected.InspectStatus = -1 Then
                            isPassed(sIdx) = -1
                        Else
                            isPassed(sIdx) = 0
                        End If
                        isActual(sIdx) = oInsSources(sIdx).Results.ResultSelected.InspectActual
                    Case iResultType.Inspect_Passed
                        If oInsSources(sIdx).Results.ResultSelected.InspectStatus = -1 Then
                            isPassed(sIdx) = 0
                        Else
                            isPassed(sIdx) = -1
                        End If
                        isActual(sIdx) = oInsSources(sIdx).Results.ResultSelected.InspectActual
                    ' With no check selected the source always passes.
                    Case iResultType.NONE
                        isPassed(sIdx) = -1
                        isActual(sIdx) = 0
                    Case iResultType.Result_Angle
                        sValue = CSng(oInsSources(sIdx).Results.ResultSelected.Theta)
                        isActual(sIdx) = sValue
                        ' The range includes both ends. Example: with min 10 and max 20, 20 passes
                        ' and 20.5 fails.
                        If sValue < sMin Or sValue > sMax Then
                            isPassed(sIdx) = 0
                        Else
                            isPassed(sIdx) = -1
                        End If
                    Case iResultType.Result_X_Pos
                        sValue = CSng(oInsSources(sIdx).Results.ResultSelected.Xpos)
                        isActual(sIdx) = sValue
                        If sValue < sMin Or sValue > sMax Then
                            isPassed(sIdx) = 0
                        Else
                            isPassed(sIdx) = -1
                        End If
                    Case iResultType.Result_Y_Pos
                        sValue = CSng(oInsSources(sIdx).Results.ResultSelected.Ypos)
                        isActual(sIdx) = sValue
                        If sValue < sMin Or sValue > sMax Then
                            isPassed(sIdx) = 0
                        Else
                            isPassed(sIdx) = -1
                        End If
                    ' Any other non-negative value is used as an index into the source's sData. A
                    ' negative value not named above matches no case, so isPassed keeps the 0 set
                    ' by Doit's ReDim and the source fails.
                    Case Is >= 0
                        sValue = oInsSources(sIdx).Results.ResultSelected.sData(eResultType)
                        isActual(sIdx) = sValue
                        If sValue < sMin Or sValue > sMax Then
                            isPassed(sIdx) = 0
                        Else
                            isPassed(sIdx) = -1
                        End If
                End Select
            Catch ex As Exception
                ' A failed read, such as a bad sData index or a source with no selected result,
                ' fails the source and stores -9999999 as its actual.
                isPassed(sIdx) = 0
                isActual(sIdx) = -9999999
            End Try
            Return isPassed(sIdx)
        End Function

        ''' <summary>
        ''' Resets both run flags. In run mode it also clears results and the last error code and
        ''' passes the reset on to the master and sources, so the next Doit runs them all again. In
        ''' edit mode only the master is marked incomplete. No explicit return value is set, so it
        ''' returns 0.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oSourceTool IsNot Nothing Then
                Select Case mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oSourceTool.ClearLinks(mode)
                        For i As Integer = 0 To 12
                            If oInsSources(i) IsNot Nothing Then
                                oInsSources(i).ClearLinks(mode)
                            End If
                        Next
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oSourceTool.isComplete = False
                End Select
            End If
        End Function

        ''' <summary>
        ''' Detaches a tool being removed, from both the master link and any source slot that refers
        ''' to it.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oSourceTool Then
                oSourceTool = Nothing
            End If
            For i As Integer = 0 To oInsSources.Length - 1
                If oInsSources IsNot Nothing AndAlso vsTool Is oInsSources(i) Then
                    oInsSources(i) = Nothing
                End If
            Next
        End Function

        ''' <summary>
        ''' With HandlesOnly only the stored results are redrawn. Otherwise Doit is called in edit
        ''' mode, and it does nothing if the tool is already complete for this cycle.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                DrawResults(oMode)
            Else
                Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Lets the UI process pending messages after an edit-mode run.
                    Application.DoEvents()
                End If
            End If
        End Function

        Private Sub setToolHandles()
            Dim pixelSize(1) As Double
            Dim mmSize(1) As Double
            pixelSize(0) = 0
            pixelSize(1) = 0
            VsGlobal.vsCamI.MMPerPixel(pixelSize, mmSize)
            ' Places the angle handle a fixed distance to the right of xPos: (frame width / 6 -
            ' 20) pixels converted with mmSize(0). Example: a 640-pixel frame gives about 86.67
            ' pixels times mmSize(0).
            Dim handleOffset As Single = CSng((VsGlobal.vsFrameWidth / 6.0 - 20.0) * mmSize(0))
            oAngleHandle.XPos = xPos + handleOffset
            oAngleHandle.YPos = yPos
        End Sub

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            ' Draws only once per cycle; Doit and ClearLinks reset the flag, and the vsDrawResults
            ' call receives oIsDrawComplete as well.
            If Not oIsDrawComplete Then
                Dim i, iSelected As Integer
                Dim vDraw As VsDraw
                VsGlobal.vsDrawResults(eGraphic, ShowResults, 0, 0, oMode, Nothing, Results, oIsDrawComplete, "")
                ' Labels are drawn only when overlays are on, an inspect string exists and there
                ' is at least one result.
                If VsGlobal.vsGraphicOverlay <> VsGlobal.GraphicMode.GraphicOff AndAlso InspectString.Length > 0 AndAlso Results.ResultCount > 0 Then
                    ' Saves the selected result because the label loop moves the selection, then
                    ' restores it afterwards.
                    iSelected = Results.ResultSelect
                    For i = 1 To Results.ResultCount
                        Results.ResultSelect = i
                        vDraw = New VsDraw
                        vDraw.Label(eGraphic, InspectString, Results.ResultXPos, Results.ResultYPos, Results.ResultAngle, True, Color.Blue, Color.White)
                    Next
                    Results.ResultSelect = iSelected
                End If
                oIsDrawComplete = True
            End If
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            ' The Graphics object is kept for DrawResults and is not serialized, so InitTool must
            ' run again after loading.
            eGraphic = GraphicObj
            If Path IsNot Nothing Then
                Results.Results = New ArrayList
                ' Grows the flag array to indices 0 to 24: 0 to 11 enable sources and 12 to 23
                ' pick the strict error check. Preserve keeps any flags that were already loaded.
                If ilResultEnable.Length < 25 Then
                    ReDim Preserve ilResultEnable(24)
                End If
                InitButtons()
            End If
        End Function

        Public Function SaveTool(ByVal path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

    End Class


End Class
