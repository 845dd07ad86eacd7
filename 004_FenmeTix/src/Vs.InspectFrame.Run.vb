#Region " Imports "

Imports System
Imports System.IO
Imports System.Drawing
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports FenmeTix.ObmeRelInterface

#End Region

Partial Public Class Vs

#Region "Tools"

#Region "InspectFrame"

    Partial Public Class InspectFrame

        Implements ObmeRelInterface.IVisionTool

#Region "Private Variables"

        <NonSerialized()> Private oResults As New ArrayList
        <NonSerialized()> Private oResultCount As Integer = 0
        <NonSerialized()> Private oResultSelected As Integer = 0
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oInspectEval As String = "N/A"
        Private oResult As New ResultObject

        ''' <summary>
        ''' Six slots exist. Doit uses only slots 1 and 2, which back InspectTool1 and
        ''' InspectTool2, while ClearLinks and ClearRelTool walk all six.
        ''' </summary>
        Public oInsSources(5) As ObmeRelInterface.IVisionTool

        Private oStr(1) As String
        Private sSize(20) As Single
        Private sIns(10) As Single
        ''' <summary>
        ''' iIns(0) holds the inspect type and iIns(2) the inspection status, where 0 means
        ''' pass. sIns(2) holds the actual inspection value.
        ''' </summary>
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' iOpr slots used here: 0 is the camera number, 1 the offset mode, 2 the
        ''' result-on-not-found flag, 7 maxResults, 8 the zero-angle flag and 9 the sort order.
        ''' </summary>
        Private iOpr(10) As Integer
        Private bOpr(2) As Boolean

#End Region

#Region "Shared Declarations"

        ''' <summary>
        ''' Maximum number of requested results
        ''' </summary>
        ''' <remarks>
        ''' Negative to get all results.
        ''' </remarks>
        <Description("Maximum number of requested results"), _
        Category("5. Results Settings"), _
        DefaultValue(0)> _
        Public Property maxResults As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                ' Negative means all results, and 0 means none. The value is stored in
                ' iOpr(7).
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        <DefaultValue(0), _
        Category("5. Results Settings"), _
        Description("Select Result")> _
        Public Property ResultSelect() As Integer
            Get
                ' The selection is forwarded to Results and is 1-based.
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <DefaultValue(0), _
        Category("5. Results Settings"), _
        Browsable(True), _
        Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Doit overwrites iOpr(2) from ModuleGlobal.vsResultOnNotFound on every run,
                ' so this value follows the global setting.
                Return IIf(iOpr(2) = 0, False, True)
            End Get
        End Property

        <DefaultValue(0), _
        Category("6. Results"), _
        Browsable(False), _
        Description("Result Type")> _
        Public ReadOnly Property ResultType() As VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return VsResultType.FRAME
            End Get
        End Property

        <DefaultValue(0), _
        Category("6. Results"), _
        Description("X position of selected result")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <DefaultValue(0), _
        Category("6. Results"), _
        Description("Y position of selected result")> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <DefaultValue(0), _
        Category("6. Results"), _
        Description("Angle of selected result")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <DefaultValue(0), _
        Category("6. Results"), _
        Browsable(True), _
        Description("Number of results available")> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        ''' <summary>
        ''' Runs the frame tool once per cycle and rebuilds Results from the source tool's
        ''' results. It returns the error code of the last source result it processed. A run
        ''' with no source results leaves that value as it was, and only ClearLinks in run mode
        ''' resets it to 0.
        ''' </summary>
        Public Function Doit(ByVal oMode As OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            'Exit if sub is completed.
            If isComplete Then
                ' isComplete stays set until ClearLinks clears it, so repeated calls in the
                ' same cycle reuse the results already built.
                Return 0
            End If

            'Store off progrmatic set options
            iOpr(2) = IIf(ModuleGlobal.vsResultOnNotFound, -1, 0)

            Dim oRet As Single

            Dim tResult As New PointF
            Dim oStatus As Integer

            oStatus = 0

            If Not oSourceTool Is Nothing Then

                'Properly set ref
                If oSourceTool Is Me Then

                    Debug.WriteLine("Circular Link Detected")
                    ' Exits with 0 before isComplete is set, so every later call detects the
                    ' self link again and builds no results.
                    Exit Function

                End If

                'Ensure most recent results are used, run the source tool (to reset it. Optimizes itself for changes).
                oSourceTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)

                'Set all links.
                If Not oInsSources(1) Is Nothing Then
                    If oMode = OperationMode.VsEditMode Then oInsSources(1).isComplete = False
                    oInsSources(1).Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If

                If Not oInsSources(2) Is Nothing Then
                    If oMode = OperationMode.VsEditMode Then oInsSources(2).isComplete = False
                    oInsSources(2).Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If

                If oSourceTool.Results.ResultCount > 0 Then

                    Try
                        Results.Results.Clear()
                    Catch ex As Exception
                    End Try

                    Dim index As Integer, counter As Integer
                    Dim totalResult As Integer
                    totalResult = oSourceTool.Results.ResultCount
                    counter = 0

                    'Result found, turn off Draw flag.
                    oIsDrawComplete = False

                    'Set end point for result loop.
                    If maxResults >= 0 And maxResults <= totalResult Then totalResult = maxResults

                    ' A negative maxResults keeps every source result. A value within range
                    ' caps the loop, and a larger one is ignored. For example, with 5 source
                    ' results, maxResults 3 gives 3 results, 8 gives 5, and 0 gives none.
                    For index = 1 To totalResult

                        'Set result object
                        oSourceTool.Results.ResultSelect = index

                        ' An inspection tool is stepped in step with the source only when its
                        ' result count equals the capped loop count. Otherwise its first
                        ' result is used for every frame. For example, with 4 source results
                        ' and 1 inspection result, all 4 frames are checked against that one
                        ' result.
                        If Not oInsSources(1) Is Nothing Then
                            If oInsSources(1).Results.ResultCount = totalResult Then
                                oInsSources(1).Results.ResultSelect = index
                            Else
                                oInsSources(1).Results.ResultSelect = 1
                            End If
                        End If

                        If Not oInsSources(2) Is Nothing Then
                            If oInsSources(2).Results.ResultCount = totalResult Then
                                oInsSources(2).Results.ResultSelect = index
                            Else
                                oInsSources(2).Results.ResultSelect = 1
                            End If
                        End If

                        'Set link's last result state
                        oLastResult = oSourceTool.Results.ResultErrorCode

                        'Execute tool.
                        Dim nResult As New VisionResult

                        ' oLastResult already holds this source result's error code. The
                        ' offset modes below test it, and after the loop it is the value Doit
                        ' returns.
                        If ResultOnNotFound Then

                            Dim passedResult As Boolean = False

                            ' If the source or either inspection tool reports a
                            ' source-dependent error, the frame is output at the source's raw
                            ' position and angle, marked as a failed inspection. Inspection,
                            ' offset and zero angle are all skipped.
                            If oSourceTool.Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.PV_Source_Dependent_Error Then
                                passedResult = True
                            End If

                            If Not oInsSources(1) Is Nothing Then
                                If oInsSources(1).Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.PV_Source_Dependent_Error Then passedResult = True
                            End If
                            If Not oInsSources(2) Is Nothing Then
                                If oInsSources(2).Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.PV_Source_Dependent_Error Then passedResult = True
                            End If

                            If passedResult Then

                                nResult.Xpos = oSourceTool.Results.ResultXPos
                                nResult.Ypos = oSourceTool.Results.ResultYPos
                                nResult.Theta = oSourceTool.Results.ResultAngle
                                nResult.InspectStatus = PVCOMM.VisionServer.ErrorCodes.PV_Failed_Inspection
                                nResult.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.PV_Source_Dependent_Error
                                nResult.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.PV_Source_Dependent_Error.ToString
                                GoTo SkipCoordinates

                            End If

                        End If

                        'Check inspection. Does not matter whether we use result or not.
                        Dim isPassed As Integer = 0
                        ' isPassed is 0 for a pass. The offset modes below read it that way,
                        ' and InspectPassed applies the same rule to iIns(2).
                        InspectionTest(isPassed)

                        Dim UseOffsetResult As Boolean = False

                        Select Case ApplyFrameOffset
                            Case oOffsetMode.NONE
                                UseOffsetResult = False
                            Case oOffsetMode.OFFSET_ALWAYS
                                UseOffsetResult = True
                            Case oOffsetMode.OFFSET_ON_FAIL
                                ' On fail, the offset applies when the inspection fails or
                                ' when the source result itself reported a failed inspection.
                                If ((isPassed <> 0) Or oLastResult = PVCOMM.VisionServer.ErrorCodes.PV_Failed_Inspection) Then UseOffsetResult = True
                            Case oOffsetMode.OFFSET_ON_PASS
                                ' On pass, both the source result and the inspection must
                                ' succeed.
                                If (oLastResult = PVCOMM.VisionServer.ErrorCodes.PV_Success And isPassed = 0) Then UseOffsetResult = True
                        End Select

                        'Set inspection result
                        nResult.InspectStatus = iIns(2)
                        ' The inspection status and actual value are copied to every result,
                        ' whether or not the offset is used.
                        nResult.InspectActual = sIns(2)

                        'Now check if user wants to use the result's offset (and calc a world offsetted result).
                        If UseOffsetResult Then

                            ' The angle is settled before the world position is computed, so
                            ' ZeroAngle also governs the angle that goes into
                            ' vsGetWorldPosition. iOpr(8) matches True only when it holds -1,
                            ' which is the value the ZeroAngle setter stores.
                            Dim t4 As New VisionResult
                            t4.Xpos = oSourceTool.Results.ResultXPos
                            t4.Ypos = oSourceTool.Results.ResultYPos

                            'Set result angle accordingly.
                            If iOpr(8) = True Then
                                'Set result angle
                                t4.Theta = 0.0
                            Else
                                'Set result angle
                                t4.Theta = oSourceTool.Results.ResultAngle
                            End If


                            'Get world position if use offset is checked.
                            Dim wPos As New PointF
                            ' xOffset and yOffset are applied through vsGetWorldPosition
                            ' together with t4's position and angle, not added directly to X
                            ' and Y.
                            wPos = vsGetWorldPosition(t4, xOffset, yOffset)

                            'Add angle back
                            nResult.Xpos = wPos.X
                            nResult.Ypos = wPos.Y
                            ' AngleOffset is added only on the offset path. A zeroed angle
                            ' therefore comes out as exactly AngleOffset.
                            nResult.Theta = t4.Theta + AngleOffset

                        Else

                            'Set results
                            nResult.Xpos = oSourceTool.Results.ResultXPos
                            ' Without an offset, the source position is passed through
                            ' unchanged.
                            nResult.Ypos = oSourceTool.Results.ResultYPos

                            'Set angle result normally.
                            If iOpr(8) = True Then
                                'Set result angle
                                nResult.Theta = 0.0
                            Else
                                'Set result angle
                                nResult.Theta = oSourceTool.Results.ResultAngle
                            End If

                        End If

' Both the not-found path and the normal path join here, so every result receives an index, an ID
' and data from the current source result.
SkipCoordinates:
                        'Now create result object to be passed back to user.
                        nResult.sData = New Single(10) {}
                        nResult.iData = New Integer(10) {}
                        ' ObjectIndex is 0-based, while ResultSelect values are 1-based.
                        ' Sorting below renumbers ObjectIndex in the new order.
                        nResult.ObjectIndex = counter
                        nResult.ObjectID = oSourceTool.Results.ObjectID
                        nResult.sData = oSourceTool.Results.ResultsData
                        ' Results are added in source order. With VsReturnOne the loop ends
                        ' after the first result is added.
                        Results.Results.Add(nResult)

                        'Increase counter for indexing.
                        counter += 1

                        'Determine whether to return or not.
                        If rMode = ReturnMode.VsReturnOne Then Exit For

                    Next

                    'Now determine if object needs to be reordered.
                    Select Case SortResults

                        ' Each sort is a selection sort that repeatedly takes the extreme
                        ' entry from Results.Results and moves it to a new list. This costs n
                        ' squared comparisons for n results.
                        Case oSortOperation.NONE
                            'Do not sort object
                        Case oSortOperation.SORTFROMBOTTOM

                            Dim vResult As New ArrayList
                            Dim rObject As VisionResult
                            Dim cObject As VisionResult = Nothing
                            Dim resultIndex As Integer = 0


                            'sort from furthest towards camera
                            Do While Results.Results.Count > 0
                                ' The sentinel starts above any expected coordinate, so the
                                ' first comparison always picks a result.
                                oRet = 1.0E+38F
                                For Each rObject In Results.Results
                                    ' The strict comparison means that among equal Y values
                                    ' the earliest remaining result is taken first, keeping
                                    ' their original order. The result is ascending Y order.
                                    If CType(rObject, VisionResult).Ypos < oRet Then
                                        cObject = CType(rObject, VisionResult)
                                        oRet = cObject.Ypos
                                    End If
                                Next
                                ' ObjectIndex is rewritten to the sorted position, so index 0
                                ' is always the first entry after sorting.
                                cObject.ObjectIndex = resultIndex
                                vResult.Add(cObject)
                                resultIndex += 1
                                Results.Results.Remove(cObject)
                            Loop

                            'Assign new result set back
                            Results.Results = vResult.Clone

                        Case oSortOperation.SORTFROMLEFT

                            Dim vResult As New ArrayList
                            Dim rObject As VisionResult
                            Dim cObject As VisionResult = Nothing
                            Dim resultIndex As Integer = 0


                            'sort from left to right
                            Do While Results.Results.Count > 0
                                oRet = 1.0E+38F
                                For Each rObject In Results.Results
                                    ' Same as above on X: results come out in ascending X
                                    ' order, left to right on screen.
                                    If CType(rObject, VisionResult).Xpos < oRet Then
                                        cObject = CType(rObject, VisionResult)
                                        oRet = cObject.Xpos
                                    End If
                                Next
                                cObject.ObjectIndex = resultIndex
                                vResult.Add(cObject)
                                resultIndex += 1
                                Results.Results.Remove(cObject)
                            Loop

                            'Assign new result set back
                            Results.Results = vResult.Clone

                        Case oSortOperation.SORTFORMRIGHT

                            Dim vResult As New ArrayList
                            Dim rObject As VisionResult
                            Dim cObject As VisionResult = Nothing
                            Dim resultIndex As Integer = 0

                            'sort from right to left
                            Do While Results.Results.Count > 0
                                ' The negative sentinel lets the largest value win. The result
                                ' is descending X order.
                                oRet = -1.0E+38F
                                For Each rObject In Results.Results
                                    If CType(rObject, VisionResult).Xpos > oRet Then
                                        cObject = CType(rObject, VisionResult)
                                        oRet = cObject.Xpos
                                    End If
                                Next
                                cObject.ObjectIndex = resultIndex
                                vResult.Add(cObject)
                                resultIndex += 1
                                Results.Results.Remove(cObject)
                            Loop

                            'Assign new result set back.
                            Results.Results = vResult.Clone

                        Case oSortOperation.SORTFROMTOP

                            Dim vResult As New ArrayList
                            Dim rObject As VisionResult
                            Dim cObject As VisionResult = Nothing
                            Dim resultIndex As Integer = 0

                            'sort from camera towards furthest
                            Do While Results.Results.Count > 0
                                oRet = -1.0E+38F
                                For Each rObject In Results.Results
                                    ' Descending Y order, the reverse of SORTFROMBOTTOM.
                                    If CType(rObject, VisionResult).Ypos > oRet Then
                                        cObject = CType(rObject, VisionResult)
                                        oRet = cObject.Ypos
                                    End If
                                Next
                                cObject.ObjectIndex = resultIndex
                                vResult.Add(cObject)
                                resultIndex += 1
                                Results.Results.Remove(cObject)
                            Loop

                            'Assign new result set back
                            Results.Results = vResult.Clone

                    End Select

                Else
                    ' The source found nothing, so Results is left empty for this cycle.
                    oRet = 0
                    oStatus = -1
                    Results.Results.Clear()
                End If

            Else
                'Complete drawing sequence
                oIsDrawComplete = False
                ' With no source tool linked, Results is emptied and the tool still marks
                ' itself complete.
                Results.Results.Clear()
            End If

            'Mark success
            isComplete = True
            'Return success
            Return oLastResult

        End Function

        ''' <summary>
        ''' isComplete and the draw flag are reset on every call, so the next Doit and
        ''' DrawResults run again. Run mode also clears results, resets the returned code, and
        ''' passes the clear to the source and to every inspection slot. Edit mode only forces
        ''' the source to run again.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearLinks

            'Ensure result flag is marked as incompleted.
            isComplete = False
            oIsDrawComplete = False

            If Not Me.oSourceTool Is Nothing Then
                Select Case mode
                    Case OperationMode.VsRunMode

                        'Clear results
                        Try
                            Results.Results.Clear()
                        Catch ex As Exception
                        End Try

                        ' Without this reset, Doit would keep returning the previous cycle's
                        ' code when the source later finds nothing.
                        oLastResult = 0
                        oSourceTool.ClearLinks(mode)

                        For index As Integer = 0 To oInsSources.Length - 1
                            If Not oInsSources(index) Is Nothing Then oInsSources(index).ClearLinks(mode)
                        Next

                    Case OperationMode.VsEditMode

                        'Force source tool to execute.
                        oSourceTool.isComplete = False

                End Select

            End If

        End Function

        ''' <summary>
        ''' Drops every link that points to the given tool, so a removed tool is no longer run
        ''' or read by this frame.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearRelTool

            'Remove any links if relinked.
            If vsTool Is oSourceTool Then oSourceTool = Nothing
            For index As Integer = 0 To oInsSources.Length - 1
                'Remove any links if relinked.
                If Not oInsSources Is Nothing Then
                    If vsTool Is oInsSources(index) Then oInsSources(index) = Nothing
                End If
            Next

        End Function

#Region "Draw"

        ''' <summary>
        ''' Draws the object (ROI) on the screen
        ''' </summary>
        Public Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw

            ' HandlesOnly only redraws the existing results. Otherwise the tool runs again in
            ' edit mode, which does nothing new while isComplete is still set.
            If HandlesOnly Then

                'Draw results
                DrawResults(oMode)

            Else

                'Now draw results
                Doit(OperationMode.VsEditMode, ReturnMode.VsReturnAll, False)

                'Force the results to redraw on screen if in edit mode (i.e. user is dragging handles)
                If oMode = OperationMode.VsEditMode Then System.Windows.Forms.Application.DoEvents()

            End If

        End Function

        ''' <summary>
        ''' Set position of angle handle.
        ''' </summary>
        Private Sub setToolHandles()

            'Define objects used to set handle position.

            Dim rec(1) As Double : Dim mpp(1) As Double
            ' Millimetres per pixel are sampled at the image origin.
            rec(0) = 0.0 : rec(1) = 0.0

            'Convert to real world coordinates
            vsCamI.MMPerPixel(rec, mpp)

            Dim x As Single

            'Now get offset in pixels, multiply by mmper pixel and add to place handle.
            x = ((vsFrameWidth / 6) - 20) * mpp(0)

            'Place rotationhandle
            oAngleHandle.XPos = xPos + x
            oAngleHandle.YPos = yPos

        End Sub

        ''' <summary>
        ''' Draws the results of the object on the screen
        ''' </summary>
        Public Function DrawResults(ByVal oMode As OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            ' Doit clears this flag when it builds new results, so a frame is drawn once per
            ' set of results.
            If oIsDrawComplete Then
                Exit Function
            End If

            Dim tIndex As Integer

            ' With an offset mode set, drawing also uses the source tool, so a frame can be
            ' drawn relative to the source reference point.
            If ApplyFrameOffset = oOffsetMode.NONE Then
                'Draw results on screen using results derived internally.
                vsDrawResults(eGraphic, ShowResults, InspectLabelType.NONE, AlignType.VsNone, oMode, Nothing, Results, oIsDrawComplete, "")

            Else

                'Draw results dervied from source tool and inspection tool(s) which reference point can be offset.
                vsDrawResults_iFrame(eGraphic, ShowResults, InspectLabelType.NONE, AlignType.VsNone, oMode, oSourceTool, Results, oIsDrawComplete, "")
            End If


            'Draw inspect string if it is defined.
            If vsGraphicOverlay <> GraphicMode.GraphicOff Then
                If InspectString.Length > 0 Then

                    If Results.ResultCount > 0 Then

                        ' Selecting a result changes what ResultXPos, ResultYPos and
                        ' ResultAngle report. The caller's selection is saved here and
                        ' restored after the loop.
                        tIndex = Results.ResultSelect

                        ' Result selection is 1-based, matching Doit.
                        For x As Integer = 1 To Results.ResultCount

                            Results.ResultSelect = x

                            'Prepare the drawing classes
                            Dim DrawVs As New VsDraw

                            'Draw the label
                            DrawVs.Label(eGraphic, InspectString, Results.ResultXPos, Results.ResultYPos, Results.ResultAngle, True, Color.Blue, Color.White)

                        Next

                        Results.ResultSelect = tIndex

                    End If

                End If
            End If


            'Mark draw as complete to prevent lockup.
            oIsDrawComplete = True

        End Function


#End Region

        ''' <summary>
        ''' Shows the dialog box.  VsSetup function should be used instead
        ''' </summary>
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

        End Function

        ''' <summary>
        ''' Initializes the object and attaches an image
        ''' </summary>
        ''' <param name="Path">The filename (with path) to open</param>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool

            eGraphic = GraphicObj

            ' A path other than Nothing replaces the result list, while Nothing keeps the
            ' current one.
            If Path Is Nothing Then

            Else
                Results.Results = New ArrayList
            End If


        End Function

        ''' <summary>
        ''' Saves the tool's settings to the file specified
        ''' </summary>
        Public Function SaveTool(ByVal path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

            'Temporarily Disabled to move tool to new file format.

        End Function

        ''' <summary>
        ''' This function is used to determine whether or not tool's area contains a reference point.
        ''' </summary>
        ''' <param name="Point">The point in which to check</param>
        ''' <returns>True if tool area contains reference point</returns>
        Public Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains

        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose

            Try

            Catch ex As Exception
                Return 1
            End Try

            'Return success
            Return 0

        End Function

        ''' <summary>
        ''' It is used to duplicate a tool.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone

            ' The links are copied by name through the FrameSource and InspectTool properties.
            ' Each name is looked up again in vsToolList and checked for circular links, and a
            ' name with no matching tool leaves that link empty.
            Dim nCopy As New InspectFrame(vsCamI, eGraphic)
            nCopy.InspectString = Me.InspectString
            nCopy.ApplyFrameOffset = Me.ApplyFrameOffset
            nCopy.FrameSource = Me.FrameSource
            nCopy.InspectTool1 = Me.InspectTool1
            nCopy.InspectTool2 = Me.InspectTool2
            nCopy.maxResults = Me.maxResults
            nCopy.SortResults = Me.SortResults
            nCopy.ZeroAngle = Me.ZeroAngle
            nCopy.Name = Me.Name
            nCopy.angle = Me.angle
            nCopy.camera = Me.camera
            nCopy.height = Me.height
            nCopy.InspectType = Me.InspectType
            nCopy.InspectMax = Me.InspectMax
            nCopy.InspectMin = Me.InspectMin
            nCopy.AngleOffset = Me.AngleOffset
            nCopy.xOffset = Me.xOffset
            nCopy.yOffset = Me.yOffset
            nCopy.relAngle = Me.relAngle
            nCopy.relXpos = Me.relXpos
            nCopy.relYpos = Me.relYpos
            nCopy.ShowResults = Me.ShowResults
            nCopy.toolShape = Me.toolShape
            nCopy.width = Me.width
            nCopy.xPos = Me.xPos
            nCopy.yPos = Me.yPos
            Return nCopy

        End Function

        ''' <summary>
        ''' The function is used to enable the button details for remote execution of custom buttons.
        ''' </summary>
        ''' <param name="ButtonNames">Name of buttons </param>
        ''' <param name="IsButtonEnabled">Flag indicating if button can be pressed.</param>
        ''' <param name="ButtonColor">Color of the button</param>
        ''' <param name="ButtonFontColor">Font color of button.  The text on the button</param>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

        End Function

        ''' <summary>
        ''' Sets the tool button of the form with same caption.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
        End Function

        ''' <summary>
        ''' The function is used to determine the values of properties that are not 
        ''' accessible by this library and are used for remote setup/query functions.
        ''' </summary>
        ''' <param name="Mode">Access mode to specify whether attribute is being read or set</param>
        ''' <param name="Name">Name of the attribute that is being accessed.</param>
        ''' <param name="Value">Value to be read from the tool or value to be set into the tool</param>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery

            'Prepare return results.
            PropertyQuery = PVCOMM.VisionServer.ErrorCodes.PV_Success

            ' Each case label is the lower-case form of the property name.
            Select Case Name

                Case "InspectString".ToLower

                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        Value = InspectString
                    Else
                        InspectString = Value
                    End If

                Case "InspectType".ToLower

                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        ' InspectType is exchanged as the numeric value of the enumeration.
                        Value = CType(InspectType, Integer)
                    Else
                        InspectType = CType(Value, FInspectType)
                    End If

                Case "InspectEval".ToLower

                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        Value = InspectEval
                    Else
                        ' InspectEval is read-only. A write returns the error code -4018 and
                        ' changes nothing.
                        PropertyQuery = PVCOMM.VisionServer.ErrorCodes.PropertyNoAccess
                    End If


                Case Else
                    ' Any other name is reported as invalid and Value is left untouched.
                    PropertyQuery = PVCOMM.VisionServer.ErrorCodes.PV_Invalid_Name
            End Select

        End Function

        ''' <summary>
        ''' The function is used to get the sub result list of the tool. This list is used for setting up AnaCriteria of the tool.
        ''' </summary>
        ''' <param name="ResultNames">Array containing names of results; returns the proper result name associated with the index.</param>
        ''' <param name="RIndex">Array containing result indexes; passed as a reference to insure any size array can be passed to the object.</param>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

        End Function

        ''' <summary>
        ''' maxResults -1 means all results are returned by default.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Graphics)

            'Store main graphic object to draw on.
            eGraphic = GraphicObj

            'Set default options
            maxResults = -1
            ' The results are shown as frames.
            ShowResults = VsResultType.FRAME

            'Main result variable
            Me.InspectString = ""

            'Set camera number
            Me.iOpr(0) = vsCamNum

        End Sub

#End Region

#Region "Operation"

        ''' <summary>
        ''' Determine source tool for frame selection.
        ''' </summary>
        ''' <value>Frame selection source</value>
        ''' <returns>Selected tool if any</returns>
        <DefaultValue(""), _
        Category("3. Operation"), _
        Description("Select a source tool used that returns a frame from the defined vision tools."), _
        TypeConverterAttribute(GetType(ToolList))> _
        Public Property FrameSource() As String
            Get
                'Check to see if reference if object was deleted.
                If oSourceTool Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oSourceTool)
            End Get
            Set(ByVal Value As String)

                'Now set source tool.
                oSourceTool = Nothing

                'Now define the new I-Frame Source
                vsSelectedRelChanged = True

                Dim tool As ObmeRelInterface.IVisionTool
                For Each tool In vsToolList
                    'Search for tool name and add it to linked source.
                    If vsGetPropertyName(tool) = Value Then
                        'Check for circular link
                        If vsCheckCircularLink(tool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' The rejected tool is not linked and the source stays empty.
                            Exit Property
                        End If
                        oSourceTool = tool
                        Exit Property
                    End If
                Next

            End Set
        End Property

        ''' <summary>
        ''' Determine Inspection Source.
        ''' </summary>
        <DefaultValue(""), _
        Category("3. Operation"), _
        Description("Select Inspection tool that returns inspection results from the defined vision tools."), _
        TypeConverterAttribute(GetType(ToolList))> _
        Public Property InspectTool1() As String
            Get
                'Check to see if reference object was deleted.
                If oInsSources(1) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oInsSources(1))
            End Get

            Set(ByVal Value As String)

                'Now set source tool.
                oInsSources(1) = Nothing

                'Now define the new I-Frame Source
                vsSelectedRelChanged = True

                Dim tool As ObmeRelInterface.IVisionTool
                For Each tool In vsToolList
                    'Search for tool name and add it to linked source.
                    If vsGetPropertyName(tool) = Value Then
                        'Check for circular link
                        If vsCheckCircularLink(tool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(1) = tool
                        Exit Property
                    End If
                Next

            End Set
        End Property

        ''' <summary>
        ''' Determine Inspection Source.
        ''' </summary>
        <TypeConverterAttribute(GetType(ToolList)), _
        Category("3. Operation"), _
        Description("Select Inspection tool that returns inspection results from the defined vision tools."), _
        DefaultValue("")> _
        Public Property InspectTool2() As String
            Get

                'Check to see if reference if object was deleted.
                If oInsSources(2) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oInsSources(2))

            End Get
            Set(ByVal Value As String)

                'Now set source tool.
                oInsSources(2) = Nothing

                'Now define the new I-Frame Source
                vsSelectedRelChanged = True

                Dim tool As ObmeRelInterface.IVisionTool
                For Each tool In vsToolList
                    'Search for tool name and add it to linked source.
                    If vsGetPropertyName(tool) = Value Then
                        'Check for circular link
                        If vsCheckCircularLink(tool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(2) = tool
                        Exit Property
                    End If
                Next

            End Set
        End Property

        ''' <summary>
        ''' Determine whether to apply an offset derived from inspection results.
        ''' </summary>
        ''' <value>When to apply offset</value>
        <Category("3. Operation"), _
        Description("Apply offset based on results of inspection settings."), _
        DefaultValue(0)> _
        Public Property ApplyFrameOffset() As oOffsetMode
            Get
                Return iOpr(1)
            End Get
            Set(ByVal Value As oOffsetMode)
                iOpr(1) = Value
            End Set
        End Property

        <DefaultValue(0), _
        Category("3A. Advanced Operation"), _
        Description("Force result angle to zero.")> _
        Public Property ZeroAngle() As Boolean
            Get
                ' Any non-zero value reads as True, but the setter stores only 0 or -1.
                Return IIf(iOpr(8) = 0, False, True)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(8) = IIf(Value = False, 0, -1)
            End Set
        End Property

        ''' <summary>
        ''' Determine order of result
        ''' </summary>
        <Category("3A. Advanced Operation"), _
        Description("Sort Closest to camera edge."), _
        DefaultValue(0)> _
        Public Property SortResults() As oSortOperation
            Get
                Return iOpr(9)
            End Get
            Set(ByVal Value As oSortOperation)
                iOpr(9) = Value
            End Set
        End Property

#End Region

#Region "Inspection"

        ''' <summary>
        ''' Enumarates the desired inspect type
        ''' </summary>
        ''' <value>The inspect type to use</value>
        ''' <returns>The current inspect type</returns>
        <Category("4. Inspection Settings"), _
        Description("Inspect Type"), _
        DefaultValue(0)> _
        Public Property InspectType() As FInspectType
            Get
                Return iIns(0)
            End Get
            Set(ByVal Value As FInspectType)
                iIns(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets the inspection string to draw in the on screen display.
        ''' </summary>
        <DefaultValue(0), _
        Category("4. Inspection Settings"), _
        Description("Inspect label displayed on result coordinates if defined.")> _
        Public Property InspectString() As String
            Get
                Return oStr(1)
            End Get
            Set(ByVal Value As String)
                oStr(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' Current Inspect Pass status
        ''' </summary>
        ''' <returns>The current pass state</returns>
        <DefaultValue(0), _
        Category("4. Inspection Settings"), _
        Description("Inspect Status")> _
        Public ReadOnly Property InspectPassed() As String
            Get
                ' With no inspect type set, the status reads "N/A" whatever iIns(2) holds.
                If iIns(0) = FInspectType.NONE Then Return "N/A"
                ' A status of 0 means pass, and any other value means fail.
                If iIns(2) = 0 Then
                    Return "Pass"
                Else
                    Return "Fail"
                End If
            End Get
        End Property

        <Category("4. Inspection Settings"), _
        Description("Inspect Actual Result"), _
        DefaultValue(0)> _
        Public ReadOnly Property InspectActual() As String
            Get
                Return sIns(2)
            End Get
        End Property

        ''' <summary>
        ''' Displayes the criteria for this inspect
        ''' </summary>
        <DefaultValue(0), _
        Category("4. Inspection Settings"), _
        Description("Inspect Eval String")> _
        Public ReadOnly Property InspectEval() As String
            Get
                Return oInspectEval
            End Get
        End Property


#End Region

    End Class

#End Region

#End Region

End Class
