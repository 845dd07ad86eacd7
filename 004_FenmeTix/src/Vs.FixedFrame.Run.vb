' Implements a fixed reference frame as a vision tool. Doit builds the tool's results either from
' every result of a linked relative tool (oRelTool) or, when there is no link, from the tool's own
' xPos, yPos and angle. Each candidate result passes through InspectionTest, and then either goes
' straight into Results or goes through FramePatternResults when the X or Y pattern index is above
' 1. isComplete and oIsDrawComplete cache one evaluation and one drawing per cycle until
' ClearLinks resets them, and Draw runs Doit in edit mode before it paints. Most settings live in
' the shared arrays sOpr and iIns rather than in separate fields, and some setters write to each
' other's slots.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Logging
Imports PVCOMM.VisionServer
Imports PVCOMM.VsCollection


Partial Public Class Vs
    Partial Public Class FixedFrame
        Implements ObmeRelInterface.IVisionTool

#Region " Vision Tool Private Variables "


        'Handles

        'int variable used to flag an error

#End Region

#Region " Vision Tool Special Properties "

#End Region

#Region " Vision Tool Default Parameters "

#End Region

#Region " Inspection Public Variables "

#End Region

        ''' <summary>
        ''' Returns the cached oLastResult while isComplete is set, so Draw, dependent tools and
        ''' repeated calls in one cycle reuse a single evaluation. A non-zero low word in
        ''' oLastResult after InspectionTest marks a failed inspection.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            If Me.isComplete Then
                Return Me.oLastResult
            End If

            Dim rCount, i As Integer
            Dim ResultAngle As Single
            Dim ObjectErrorCode As Integer = 0
            Dim pt As New System.Drawing.PointF()
            Dim rVision3 As FenmeTix.Vs.VisionResult
            Dim rVision2 As FenmeTix.Vs.VisionResult
            Dim tVision1 As FenmeTix.Vs.VisionResult
            Dim tVision2 As FenmeTix.Vs.VisionResult
            Dim iCountAll As Integer

            ' There are two paths: one result or pattern per result of the linked tool, or a
            ' single frame built from this tool's own position when it is unlinked.
            If Not oRelTool Is Nothing Then

                '===============================================================
                '   Added for circular logic check this tool will not do it
                '   Made a judgement call here change when ever needed
                If oRelTool Is Me Then
                    ' A self-link returns the Integer default 0 and leaves isComplete unset, so
                    ' the next call takes this same path again.
                    Exit Function
                End If
                '===============================================================

                '---------------------------------------------------------------
                '  call relative tool , there may be target on screen
                '  get number of results from relative tool

                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' In edit mode the relative tool is asked for one result, which keeps
                    ' interactive redraws small; every other mode asks for all of them.
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If

                If (oRelTool.Results.ResultCount > 0) Then

                    '-----------------------------------------------------------
                    ' Put frame results in a results collection 

                    Results.Results.Clear()

                    ' The count is taken once before the loop, and the loop reads the relative
                    ' tool's results through its 1-based ResultSelect.
                    iCountAll = oRelTool.Results.ResultCount
                    i = 0

                    For rCount = 1 To iCountAll

                        ' Selecting the result first means the ResultSelected reads below, and the
                        ' vsGetWorldPosition call, come after this result has become the relative
                        ' tool's selection.
                        oRelTool.Results.ResultSelect = rCount

                        ' The frame angle is the relative result's Theta plus the offset in
                        ' sSize(7). For example, a Theta of 10 with sSize(7) = 5 gives 15.
                        ResultAngle = CSng(oRelTool.Results.ResultSelected.Theta + sSize(7))
                        ObjectErrorCode = oRelTool.Results.ResultSelected.ObjectErrorCode

                        ' The offsets sSize(5) and sSize(6) are passed with the relative tool to
                        ' vsGetWorldPosition, which returns the point this frame result is placed
                        ' at.
                        pt = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))

                        'Set Graphic property for handles
                        SetToolGraphics(oMode, rCount)

                        ' oLastResult and iIns(2) are cleared before each InspectionTest so that
                        ' the outcome of an earlier result cannot carry into this one.
                        Me.oLastResult = 0

                        iIns(2) = 0

                        InspectionTest( _
                        iIns(2))

                        Me.oIsDrawComplete = False

                        ' A result passes when the low 16 bits of oLastResult are zero. &H10000
                        ' passes, while &H10001 goes to the failure branch.
                        If Me.oLastResult = 0 Or (Me.oLastResult And &HFFFF) = 0 Then

                            rVision2 = New FenmeTix.Vs.VisionResult()

                            rVision2.Xpos = pt.X
                            rVision2.Ypos = pt.Y

                            ' With the POINT display type the stored angle is forced to 0, so a
                            ' point result carries no rotation.
                            If Me.ShowResults <> ObmeRelInterface.VsResultType.POINT Then
                                rVision2.Theta = ResultAngle
                            Else
                                rVision2.Theta = 0R
                            End If

                            ' sData and iData are given one element each so that later readers of
                            ' the result find arrays rather than Nothing.
                            ReDim rVision2.sData(0)
                            ReDim rVision2.iData(0)

                            rVision2.InspectStatus = iIns(2)

                            If Not oRelTool Is Nothing Then
                                ' Object identity is copied from the relative tool's Results
                                ' object itself here, whereas the failure branch reads it from
                                ' ResultSelected.
                                rVision2.ObjectID = oRelTool.Results.ObjectID
                                rVision2.ObjectIndex = oRelTool.Results.ObjectIndex
                            End If

                            ' A single frame (both indices at most 1), or a request for one
                            ' result, stores this result directly. With X index 3 and Y index 1 in
                            ' run mode, it goes to FramePatternResults instead. In ReturnOne mode
                            ' the loop ends after the first passing result, so at most one entry
                            ' is produced.
                            If (Me.FramePatternXIndex <= 1 And Me.FramePatternYIndex <= 1) Or rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then

                                Results.Results.Add(rVision2)

                                'don't calculate bigger pattern if 1 result
                                If (rMode = ObmeRelInterface.ReturnMode.VsReturnOne) Then
                                    Exit For
                                End If

                            Else

                                ' If the relative tool return multiple results then for each result we need to apply the pattern
                                ' so now pattern should be applied to each result of relative tool
                                FramePatternResults(rVision2, i)

                                'don't calculate bigger pattern if 1 result
                                If (rMode = ObmeRelInterface.ReturnMode.VsReturnOne) Then
                                    Exit For
                                End If

                            End If

                        ElseIf InspectType <> FFInspectType.NONE Then

                            ' A failed result is still reported when an inspection type is set,
                            ' but at the tool's own xPos, yPos and angle and without setting
                            ' InspectStatus. With InspectType NONE a failing result adds nothing.
                            tVision1 = New Vs.VisionResult()

                            tVision1.Xpos = Me.xPos
                            tVision1.Ypos = Me.yPos

                            If Me.ShowResults <> ObmeRelInterface.VsResultType.POINT Then
                                tVision1.Theta = Me.angle
                            Else
                                tVision1.Theta = 0R
                            End If


                            If Not oRelTool Is Nothing Then
                                ' The failure branch takes ObjectID and ObjectIndex from the
                                ' currently selected relative result.
                                tVision1.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                tVision1.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                            End If

                            ReDim tVision1.sData(0)
                            ReDim tVision1.iData(0)

                            Results.Results.Add(tVision1)

                        End If

                    Next

                Else

                    'the relative has no patterns found reset angle
                    ResultAngle = 0
                    ' oLastResult is not changed on this path, so the function returns whatever it
                    ' held before. A run-mode ClearLinks sets it to 0.
                    ObjectErrorCode = -1

                    Results.Results.Clear()

                End If

            Else

                '---------------------------------------------------------------
                'set Graphic property for handles
                Me.SetToolGraphics(oMode, 0)

                'Reset Frame Results (it holds offset data per result)

                Me.oLastResult = 0

                ' The unlinked path runs one inspection with the same resets as the linked loop,
                ' and then rebuilds Results from scratch.
                Me.oIsDrawComplete = False

                Me.iIns(2) = 0

                InspectionTest( _
                iIns(2))

                ' Results is cleared after InspectionTest, so only this frame's outcome remains; a
                ' failing inspection (oLastResult not 0) leaves Results empty.
                Results.Results.Clear()

                'check no target conditions
                If (Me.oLastResult = 0) Then

                    'add original frame result to results collection
                    If (Me.FramePatternXIndex <= 1 And Me.FramePatternYIndex <= 1) Or rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then

                        ' Single frame or a one-result request: exactly one result at the tool's
                        ' own pose, carrying the inspection status.
                        rVision3 = New Vs.VisionResult()

                        rVision3.Xpos = Me.xPos
                        rVision3.Ypos = Me.yPos
                        If Me.ShowResults <> ObmeRelInterface.VsResultType.POINT Then
                            rVision3.Theta = Me.angle
                        Else
                            rVision3.Theta = 0R
                        End If

                        ReDim rVision3.sData(0)
                        ReDim rVision3.iData(0)

                        rVision3.InspectStatus = iIns(2)

                        'Add to Results collection
                        Results.Results.Add(rVision3)

                    Else

                        ' The pattern branch keeps the tool's angle even for POINT display, sets
                        ' ObjectID and ObjectIndex to 0, and leaves building the entries to
                        ' FramePatternResults.
                        rVision2 = New Vs.VisionResult()

                        rVision2.Xpos = Me.xPos
                        rVision2.Ypos = Me.yPos

                        rVision2.Theta = Me.angle
                        rVision2.ObjectID = 0
                        rVision2.ObjectIndex = 0

                        FramePatternResults(rVision2, 0)

                    End If

                End If

            End If
            'Set Me.isComplete Property to True to indicate completion (needed for dependant tool)
            Me.isComplete = True

            ' isComplete is set just before this return, so the cached value is what later calls
            ' in the same cycle receive.
            Return Me.oLastResult
        End Function

        ''' <summary>
        ''' Clears the per-cycle caches so the next Doit and Draw run again. In run mode it also
        ''' empties Results, resets oLastResult and recurses down the relative chain. In edit mode
        ''' it only marks the relative tool incomplete, leaving that tool's results in place. The
        ''' function returns the Integer default 0.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks

            Me.isComplete = False

            Me.oIsDrawComplete = False

            If Not oRelTool Is Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode

                        Results.Results.Clear()
                        oLastResult = 0

                        oRelTool.ClearLinks(Mode)

                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oRelTool.isComplete = False
                End Select
            End If

        End Function

        ''' <summary>
        ''' Drops the link only when the given tool is this tool's current relative tool. This lets
        ''' a tool being removed unlink itself from dependants.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool

            If vsTool Is Me.oRelTool Then
                Me.oRelTool = Nothing
            End If

        End Function

        ''' <summary>
        ''' Skips all drawing once oIsDrawComplete is set. Unless only handles are wanted, it first
        ''' runs Doit in edit mode with ReturnOne, so a single-frame draw shows at most one fresh
        ''' result.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw

            If Me.oIsDrawComplete Then
                Exit Function
            End If

            Dim angle, handleSize As Single
            Dim CenterColor, HandleColor As System.Drawing.Color

            If Not HandlesOnly Then
                Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False) 'this will generate frame results
            End If

            Dim pt As New System.Drawing.PointF(Me.xPos, Me.yPos)

            If oRelTool Is Nothing Then
                ' Unlinked, the handle angle comes from sSize(4). Linked, vsGetTotalAngle combines
                ' the relative tool with the sSize(7) offset.
                angle = Me.sSize(4)
            Else
                angle = vsGetTotalAngle(oRelTool, sSize(7))
            End If

            ' The handles are drawn in a light grey at alpha 200, and the center in a
            ' half-transparent blue at alpha 128.
            HandleColor = System.Drawing.Color.FromArgb(200, 200, 200, 255)
            CenterColor = System.Drawing.Color.FromArgb(128, 0, 0, 255)

            Dim bDrawComplete As Boolean = Me.oIsDrawComplete

            'draw linear handles.
            If (HandlesOnly) Or oMode = ObmeRelInterface.OperationMode.VsEditMode Then

                ' A single frame draws its result plus an optional target at the tool's own pose.
                ' A pattern hands the whole Results collection to vsDrawCustom instead.
                If FramePatternXIndex <= 1 And FramePatternYIndex <= 1 Then

                    DrawResults(oMode)  'Draw one result

                    'draw target if single frame
                    Select Case Me.TargetDisplayType

                        Case TargetType.NONE

                        Case TargetType.SQUARE
                            Dim g As New VsDraw()
                            ' The square target uses TargetDisplaySize for both sides and is
                            ' rotated by the tool's angle.
                            g.Rectangle(Me.eGraphic, Me.xPos, Me.yPos, Me.TargetDisplaySize, Me.TargetDisplaySize, Me.angle, Color.Orange, Color.Orange)

                        Case TargetType.CIRCLE
                            Dim g As New VsDraw()
                            g.Circle(Me.eGraphic, Me.xPos, Me.yPos, Me.TargetDisplaySize, Color.Orange)

                    End Select
                Else
                    vsDrawCustom(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsCenter, oMode, oRelTool, Results, oIsDrawComplete)
                End If

            End If

            ' The linear handles are drawn in every mode, centered on the tool's xPos and yPos,
            ' with the size setToolHandles returns.
            Dim targets() As Double = {Me.xPos, Me.yPos}
            handleSize = Me.setToolHandles()
            vsDrawHandlesLinear( _
                eGraphic, _
                vsCamI, _
                targets, _
                angle, _
                handleSize, _
                CenterColor, _
                HandleColor)

        End Function

        ''' <summary>
        ''' Draws the stored results through vsDrawResults. When the square or circle target type is
        ''' chosen, it then outlines each result with an orange target of TargetDisplaySize. It does
        ''' nothing once oIsDrawComplete is set.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            If oIsDrawComplete Then
                Exit Function
            End If

            VsGlobal.vsDrawResults( _
            eGraphic, _
            ShowResults, _
            InspectLabel, _
            ObmeRelInterface.AlignType.VsCenter, _
            oMode, _
            Me.oRelTool, _
            Me.Results, _
            oIsDrawComplete, _
            "")


            Select Case Me.TargetDisplayType

                Case TargetType.NONE

                Case TargetType.SQUARE, TargetType.CIRCLE
                    ' Targets are drawn only when results exist and the global tool overlay is on.
                    ' The loop moves ResultSelect, so the last result stays selected afterwards.
                    If (Results.ResultCount > 0) And (vsToolOverlay = VsGlobal.GraphicMode.GraphicOn) Then
                        For sdf As Integer = 1 To Me.Results.ResultCount

                            Results.ResultSelect = sdf

                            Dim b As New VsDraw()
                            Dim r2, mX, mY, r3, r4 As Double

                            mX = Me.Results.ResultSelected.Xpos
                            mY = Me.Results.ResultSelected.Ypos
                            r3 = Me.TargetDisplaySize
                            r4 = Me.TargetDisplaySize
                            ' The result's Theta rotates the square; the circle has no rotation.
                            r2 = Me.Results.ResultSelected.Theta
                            If (Me.TargetDisplayType = TargetType.SQUARE) Then
                                b.Rectangle(Me.eGraphic, mX, mY, r3, r4, r2, Color.Orange, Color.Orange)
                            Else
                                b.Circle(Me.eGraphic, mX, mY, Me.TargetDisplaySize, Color.Orange)
                            End If
                        Next
                    End If

            End Select

        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

        End Function

        ''' <summary>
        ''' Only stores the graphics object when Path is Nothing. Otherwise it recreates the
        ''' handles, gives Results a new empty list, and turns a pattern index of 0 into 1 with a
        ''' zero pitch.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool

            Me.eGraphic = GraphicObj

            If Path Is Nothing Then

            Else

                oTopHandle = New Vs.GHandle()
                oBottomHandle = New Vs.GHandle()
                oLeftHandle = New Vs.GHandle()
                oRightHandle = New Vs.GHandle()
                oAngleHandle = New Vs.GHandleRotate()

                Results.Results = New ArrayList()

                ' The pitch is reset after the index because the index setter fills a zero pitch
                ' with a default. Setting the index to 1 with pitch 0 first gives half the image
                ' width, which the next line puts back to 0.
                If Me.FramePatternXIndex = 0 Then
                    Me.FramePatternXIndex = 1
                    Me.FramePatternXPitch = 0
                End If

                If Me.FramePatternYIndex = 0 Then
                    Me.FramePatternYIndex = 1
                    Me.FramePatternYPitch = 0
                End If

            End If

        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

        End Function

        ''' <summary>
        ''' Hit-tests the point against the tool's box centered data: xPos, yPos, width and height,
        ''' through vsContains.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains

            Return vsContains(Point, Me.xPos, Me.yPos, Me.width, Me.height)

        End Function

        ''' <summary>
        ''' Nothing is released, so this always returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose

            Try

                'Set resources to nothing here
                Return 0

            Catch ex As Exception

                Return 1

            End Try

        End Function

        ''' <summary>
        ''' Builds a new FixedFrame on the global camera image and copies the settings one by one.
        ''' Results, handles and the caches are not copied. The link is re-established through the
        ''' RelativeToolName setter, which looks the name up in vsToolList.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone

            Dim tcVision As New Vs.FixedFrame(VsGlobal.vsCamI, Me.eGraphic)

            tcVision.DisplayMode = Me.DisplayMode

            ' The order matters: each index setter may fill in a default pitch, and the pitch
            ' copied right after it overwrites that default.
            tcVision.FramePatternXIndex = Me.FramePatternXIndex
            tcVision.FramePatternXPitch = Me.FramePatternXPitch
            tcVision.FramePatternYIndex = Me.FramePatternYIndex
            tcVision.FramePatternYPitch = Me.FramePatternYPitch
            tcVision.maxResults = Me.maxResults
            tcVision.Name = Me.Name
            tcVision.angle = Me.angle
            tcVision.camera = Me.camera
            tcVision.InspectLabel = Me.InspectLabel
            tcVision.InspectType = Me.InspectType
            tcVision.InspectMax = Me.InspectMax
            tcVision.InspectMin = Me.InspectMin
            tcVision.AngleOffset = Me.AngleOffset
            tcVision.xOffset = Me.xOffset
            tcVision.yOffset = Me.yOffset
            tcVision.relAngle = Me.relAngle
            ' The link is set before xPos and yPos, so the copied positions are the last values
            ' written.
            tcVision.RelativeToolName = Me.RelativeToolName
            tcVision.relXpos = Me.relXpos
            tcVision.relYpos = Me.relYpos
            tcVision.ShowResults = Me.ShowResults
            tcVision.toolShape = Me.toolShape
            tcVision.height = Me.height
            tcVision.width = Me.width
            tcVision.xPos = Me.xPos
            tcVision.yPos = Me.yPos
            tcVision.TargetDisplayType = Me.TargetDisplayType
            tcVision.TargetDisplaySize = Me.TargetDisplaySize

            Return tcVision

        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

        End Function

        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton

        End Function

        ''' <summary>
        ''' Reads or writes a setting by its exact lowercase name as text; any other name returns
        ''' VsInvalidProperty. Numeric writes rely on implicit string conversion, so a non-numeric
        ''' Value raises a conversion error. Writing an index goes through its setter, including the
        ''' default-pitch rule.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery

            Dim er As PVCOMM.VisionServer.ErrorCodes = PVCOMM.VisionServer.ErrorCodes.VsSuccess

            Select Case Name
                Case "framepatternxindex"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        Value = (Me.FramePatternXIndex)
                    Else
                        Me.FramePatternXIndex = Value
                    End If

                Case "framepatternyindex"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        Value = (Me.FramePatternYIndex)
                    Else
                        Me.FramePatternYIndex = Value
                    End If

                Case "framepatternxpitch"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        Value = (Me.FramePatternXPitch)
                    Else
                        Me.FramePatternXPitch = Value
                    End If

                Case "framepatternypitch"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        Value = (Me.FramePatternYPitch)
                    Else
                        Me.FramePatternYPitch = Value
                    End If

                Case "targetdisplaysize"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        Value = (Me.TargetDisplaySize)
                    Else
                        Me.TargetDisplaySize = Value
                    End If

                Case "targetdisplaytype"

                    If Mode = PVCOMM.VisionServer.PropertyAcess.ReadProperty Then
                        ' Reading gives the enum member name, such as "CIRCLE". Writing matches
                        ' only "circle", "square" and "none"; any other text leaves the type
                        ' unchanged and still returns VsSuccess.
                        Value = (Me.TargetDisplayType.ToString)
                    Else
                        Select Case Value
                            Case "circle"
                                Me.TargetDisplayType = TargetType.CIRCLE
                            Case "square"
                                Me.TargetDisplayType = TargetType.SQUARE
                            Case "none"
                                Me.TargetDisplayType = TargetType.NONE
                        End Select

                    End If

                Case Else

                    er = PVCOMM.VisionServer.ErrorCodes.VsInvalidProperty

            End Select

            Return er

        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

        End Function

        <System.ComponentModel.Description("Select a tool name from the defined vision tools."), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.TypeConverter(GetType(Vs.ToolList)), _
        System.ComponentModel.Category("3. Operation")> _
        Public Overloads Property RelativeToolName() As String
            Get
                ' Returns "NONE" when unlinked; otherwise the linked tool's name from
                ' vsGetPropertyName.
                If (oRelTool Is Nothing) Then
                    Return "NONE"
                Else
                    Dim vt1 As ObmeRelInterface.IVisionTool = oRelTool
                    Return VsGlobal.vsGetPropertyName(vt1)
                End If

            End Get
            Set(ByVal val As String)

                Dim vt1 As ObmeRelInterface.IVisionTool

                ' The link is dropped and vsSelectedRelChanged is raised before the search. An
                ' unknown name, or a circular link, therefore leaves the tool unlinked.
                oRelTool = Nothing
                VsGlobal.vsSelectedRelChanged = True

                'iterate through collection of tools and find one to link to
                Dim tsx, tsy, tsangle As Double

                For Each vt1 In VsGlobal.vsToolList

                    If (VsGlobal.vsGetPropertyName(vt1) = val) Then

                        'Check for a circular link
                        If (VsGlobal.vsCheckCircularLink(vt1, Me.Name, Me.Type)) Then
                            MessageBox.Show( _
                                "A circular link has been detected.", _
                                "Circular Link Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                            Exit Property
                        End If

                        ' xPos, yPos and angle are read before oRelTool is assigned and written
                        ' back after it, so the values read before the link are reassigned once
                        ' the link exists. setToolHandles then refreshes the handles.
                        tsx = Me.xPos
                        tsy = Me.yPos
                        tsangle = Me.angle
                        Me.oRelTool = vt1
                        Me.xPos = tsx
                        Me.yPos = tsy
                        Me.angle = tsangle
                        setToolHandles()
                        Exit Property

                    End If

                Next

            End Set
        End Property

        ''' <summary>
        ''' Stored in sOpr(0). When the X pitch is still 0, the setter fills it with half the buffer
        ''' width divided by the index; a width of 640 with index 2 gives 160. An index of 0 makes
        ''' that Single division give Infinity.
        ''' </summary>
        <System.ComponentModel.Description("Frame Pattern X Index"), _
            System.ComponentModel.Category("3A. Advanced Operation"), _
            System.ComponentModel.DefaultValue(1)> _
            Public Property FramePatternXIndex() As Integer
            Get
                Return CInt(sOpr(0))
            End Get
            Set(ByVal Value As Integer)
                sOpr(0) = Value

                If (FramePatternXPitch = 0) Then
                    Dim ImgWidth, ImgHeight As Single
                    Dim VsDrawTemp As New VsDraw()
                    VsDrawTemp.GetBufferArea(vsCamI, ImgWidth, ImgHeight)
                    FramePatternXPitch = ImgWidth / Value / 2
                End If

            End Set
        End Property

        ''' <summary>
        ''' Stored in sOpr(1), with the same default-pitch rule applied to the buffer height.
        ''' </summary>
        <System.ComponentModel.Description("Frame Pattern Y Index"), _
            System.ComponentModel.Category("3A. Advanced Operation"), _
            System.ComponentModel.DefaultValue(1)> _
            Public Property FramePatternYIndex() As Integer
            Get
                Return CInt(sOpr(1))
            End Get
            Set(ByVal Value As Integer)
                sOpr(1) = Value

                If (FramePatternYPitch = 0) Then
                    Dim ImgWidth, ImgHeight As Single
                    Dim VsDrawTemp As New VsDraw()
                    VsDrawTemp.GetBufferArea(vsCamI, ImgWidth, ImgHeight)
                    ' The Y default is derived from the buffer height: a height of 480 with
                    ' index 2 gives 120.
                    FramePatternYPitch = ImgHeight / Value / 2
                End If

            End Set
        End Property

        ''' <summary>
        ''' Stored in sOpr(2). While the Y index is at most 1, the same value is copied into
        ''' sOpr(3), so a single-row pattern keeps both pitches equal. Setting 50 with Y index 1
        ''' makes both pitches 50.
        ''' </summary>
        <System.ComponentModel.Description("Frame Pattern X Pitch"), _
            System.ComponentModel.Category("3A. Advanced Operation"), _
            System.ComponentModel.DefaultValue(0)> _
            Public Property FramePatternXPitch() As Single
            Get
                Return sOpr(2)
            End Get
            Set(ByVal Value As Single)

                sOpr(2) = Value

                'set the y pitch to be the same a x
                If (FramePatternYIndex <= 1) Then
                    sOpr(3) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored in sOpr(3), and mirrored into sOpr(2) while the X index is at most 1.
        ''' </summary>
        <System.ComponentModel.Description("Frame Pattern Y Pitch"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("3A. Advanced Operation")> _
        Public Property FramePatternYPitch() As Single
            Get
                Return sOpr(3)
            End Get
            Set(ByVal Value As Single)

                sOpr(3) = Value

                'set the x pitch to be the same as y
                If (FramePatternXIndex <= 1) Then
                    sOpr(2) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept in sOpr(9) as a number and converted back to TargetType when read.
        ''' </summary>
        <System.ComponentModel.Description("Target Type"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Category("3A. Advanced Operation")> _
            Public Property TargetDisplayType() As TargetType
            Get
                Return CInt(sOpr(9))
            End Get
            Set(ByVal Value As TargetType)
                sOpr(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept in sOpr(4). It is used as the square side and as the circle size when targets are
        ''' drawn.
        ''' </summary>
        <System.ComponentModel.Description("Target Size"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("3A. Advanced Operation")> _
        Public Property TargetDisplaySize() As Single
            Get
                Return sOpr(4)
            End Get
            Set(ByVal Value As Single)
                sOpr(4) = Value
            End Set
        End Property

        'Begin Inspection Settings
        <System.ComponentModel.Description("Inspect Type"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Category("4. Inspection Settings"), _
            System.ComponentModel.Browsable(False)> _
            Public Property InspectType() As FFInspectType
            Get
                ' The settings share iIns: InspectType is iIns(0), InspectLabel is iIns(1), and
                ' Doit writes the last inspection status into iIns(2).
                Return iIns(0)
            End Get
            Set(ByVal Value As FFInspectType)
                iIns(0) = Value
            End Set
        End Property

        <System.ComponentModel.Description("Inspect Label Type"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Category("4. Inspection Settings"), _
            System.ComponentModel.Browsable(False)> _
        Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return iIns(1)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(1) = Value
            End Set
        End Property

        <System.ComponentModel.Description("Inspect Status"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("4. Inspection Settings"), _
        System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property InspectPassed() As String
            Get

                ' With no inspection type the answer is "N/A", whatever the status is. Otherwise a
                ' status of 0 means "Pass" and any other value means "Fail".
                Select Case iIns(0)
                    Case FFInspectType.NONE
                        Return "N/A"
                End Select

                Select Case iIns(2)
                    Case 0
                        Return "Pass"
                    Case Else
                        Return "Fail"
                End Select

            End Get
        End Property

        <System.ComponentModel.Description("Inspect Actual Result"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Category("4. Inspection Settings"), _
            System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property InspectActual() As String
            Get
                ' Returns the text held in sIns(2).
                Return sIns(2)
            End Get
        End Property

        'uses collection object to store collection and individual results
        <System.ComponentModel.Description("Select Result"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Category("5. Results Settings"), _
            System.ComponentModel.Browsable(False)> _
        Public Overloads Property ResultSelect() As Integer
            Get
                ' This delegates to the Results collection, whose selection Doit's callers and
                ' DrawResults also move.
                Return Me.Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Me.Results.ResultSelect = Value
            End Set
        End Property

        <System.ComponentModel.Description("X position of selected result"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("6. Results")> _
        Public Overloads ReadOnly Property ResultXPos() As Double
            Get
                Return Me.Results.ResultXPos
            End Get
        End Property

        <System.ComponentModel.Description("Y position of selected result"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("6. Results")> _
        Public Overloads ReadOnly Property ResultYPos() As Double
            Get
                Return Me.Results.ResultYPos
            End Get
        End Property

        <System.ComponentModel.Description("Angle of selected result"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("6. Results")> _
        Public Overloads ReadOnly Property ResultAngle() As Double
            Get
                Return Me.Results.ResultAngle
            End Get
        End Property

        <System.ComponentModel.Description("Number of results available"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("6. Results"), _
        System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Me.Results.ResultCount
            End Get
        End Property

        <System.ComponentModel.Description("Tool display mode"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("Display"), _
        System.ComponentModel.Browsable(False)> _
        Public Overloads Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' The display mode is fixed: reads always give Normal, and writes are ignored.
                Return ObmeRel.DisplayMode.Normal
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                'do nothing
            End Set
        End Property

        ''' <summary>
        ''' Creates the handles and result object and sizes the setting arrays. sOpr gets 11 slots,
        ''' which covers indices 0 to 9, and iIns gets 11. Pattern and target defaults are then
        ''' applied through the property setters.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)

            oTopHandle = New Vs.GHandle()
            oLeftHandle = New Vs.GHandle()
            oRightHandle = New Vs.GHandle()
            oBottomHandle = New Vs.GHandle()
            oAngleHandle = New Vs.GHandleRotate()

            Me.oIsDrawComplete = False
            Me.oLastResult = 0

            'Create new result object
            oResult = New Vs.ResultObject()

            'redimension arrays and initialize  system defaults

            ReDim Me.sSize(15)
            ' These arrays must exist before the property setters below, because every setter
            ' reads or writes sOpr.
            ReDim Me.sIns(10)
            ReDim Me.iIns(10)

            ReDim Me.sOpr(10)
            ReDim Me.iOpr(10)

            ReDim Me.oVt(0)

            ' The camera number is copied from the global vsCamNum.
            Me.iOpr(0) = vsCamNum
            Me.iOpr(7) = 4

            Me.eGraphic = Graphics

            ' The trace starts from all-zero slots. X index 1 finds pitch 0, so it writes half the
            ' image width to both pitches (the Y index is still 0). Y index 1 then sees a non-zero
            ' Y pitch and leaves it alone. The two zero-pitch writes after that set sOpr(2) and
            ' sOpr(3) back to 0.
            Me.FramePatternXIndex = 1
            Me.FramePatternYIndex = 1
            Me.FramePatternXPitch = 0
            Me.FramePatternYPitch = 0

            Me.TargetDisplayType = TargetType.NONE
            ' The default target size is a twentieth of vsFrameWidth; a width of 640 gives 32.
            Me.TargetDisplaySize = vsFrameWidth / 20

        End Sub

    End Class

End Class
