' Runs a rectangular edge and area inspection through the clearGrip engine object and publishes
' its outcome as VisionResult entries. The box is placed either in world coordinates or relative
' to a linked tool (oRelTool). When linked, Doit runs the linked tool first and then runs the
' engine once per linked result, stopping at the first pass when one result is requested. Settings
' live in the small arrays sSize, sIns, iIns and iOpr, which the properties read and write.
' isComplete makes Doit a once-per-cycle operation until ClearLinks resets it, so a chain of
' linked tools runs each tool only once. Draw either renders handles and stored results or
' triggers an edit-mode Doit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports VBFile = Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml.Serialization
Imports System.CodeDom
Imports System.ComponentModel
Imports FenmeTix.ObmeRelInterface
Partial Public Class Vs

    Partial Public Class ClearGrip
        Implements ObmeRelInterface.IVisionTool
#Region " Local Declarations "
        ''' <summary>
        ''' These handles are NonSerialized, so a deserialized tool has none until InitTool
        ''' recreates them.
        ''' </summary>
        <System.NonSerialized()> Private oTopHandle As New GHandle
        <System.NonSerialized()> Private oLeftHandle As New GHandle
        <System.NonSerialized()> Private oRightHandle As New GHandle
        <System.NonSerialized()> Private oBottomHandle As New GHandle
        <System.NonSerialized()> Private oAngleHandle As New GHandleRotate
        ''' <summary>
        ''' Doit and ClearLinks set this to False so the next DrawResults call draws again;
        ''' DrawResults returns at once while it is True.
        ''' </summary>
        <System.NonSerialized()> Private oIsDrawComplete As Boolean = False
        ''' <summary>
        ''' Holds the raw flag word from the last engine run. Doit returns it when isComplete is
        ''' already set, and ClearLinks resets it to 0 in run mode.
        ''' </summary>
        <System.NonSerialized()> Private oLastResult As Integer = 0
        Private oResult As New ResultObject

        ''' <summary>
        ''' sSize slots used here: 0/1 world X/Y, 4 world angle, 5/6 X/Y offset from the linked
        ''' tool, 7 angle relative to the linked tool, and 8/9/10 the X/Y/angle result offsets.
        ''' </summary>
        Private sSize() As Single = New Single(15) {}
        ''' <summary>
        ''' sIns: 0 InspectMin, 1 InspectMax, 2 the actual inspected value placed on results and
        ''' shown by InspectActual.
        ''' </summary>
        Private sIns() As Single = New Single(10) {}
        ''' <summary>
        ''' iIns: 0 InspectType (0 means no inspection, as InspectPassed shows), 1 InspectLabel, 2
        ''' inspection status where 0 reads as Pass.
        ''' </summary>
        Private iIns() As Integer = New Integer(10) {}
        ''' <summary>
        ''' iOpr: 0 camera, 1 EdgeThreshold, 2 mask state (-1 means SetToolMask must run before the
        ''' next engine call), 6 DisplayResultMode, 7 ShowResults, 8 maxResults, 9 ResultOnNotFound.
        ''' </summary>
        Private sOpr() As Single = New Single(10) {}
        Private iOpr() As Integer = New Integer(10) {}

        ''' <summary>
        ''' Tool whose results position this one; Nothing means the box uses its own world
        ''' coordinates.
        ''' </summary>
        Public oRelTool As ObmeRelInterface.IVisionTool
        Private oVt() As ObmeRelInterface.IVisionTool = New ObmeRelInterface.IVisionTool(0) {}
#End Region

#Region " Constructors "
        ''' <summary>
        ''' ClearGrip constructor.  This constructor initializes the clearGrip class local to this context specific vision tool.
        ''' </summary>
        ''' <param name="camImage">vsCamI as in the GUI, the CamImage structure that is passed by reference from the calling program. (This allows all vision tools to share a single CamImage structure)</param>
        ''' <param name="Graphics">vsGraphicObj as in the GUI, the System.Drawing.Graphics ojbect in which to render the vision tool using System.Drawing methods (MoveTo(), LineTo(), etc..)</param>
        ''' <remarks></remarks>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)

            ' Defaults: the current global camera, no result graphics, edge threshold 30, label
            ' type 3, inspection type 1 and an upper inspection limit of 100.
            iOpr(0) = vsCamNum
            iOpr(7) = 0
            eGraphic = Graphics
            iOpr(1) = 30
            iIns(1) = 3
            iIns(0) = 1
            InspectMax = 100

            ' Forces SetToolMask on the first Doit; InitTool sets the same flag after a load.
            iOpr(2) = -1
            InitButtons()
        End Sub

        ''' <summary>
        ''' Builds a single-entry button list. Index 0 here must match Case 0 in SetToolButton,
        ''' which opens the threshold dialog.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Adjust Edge Threshold"
            oButtonEnabled(0) = True
        End Sub

        ''' <summary>
        ''' Places the four side handles at the midpoints of the unrotated box and the angle handle
        ''' at one corner. For example, center (100,50), width 40 and height 20 give top (100,60),
        ''' bottom (100,40), left (80,50), right (120,50) and angle handle (80,40).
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


            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2
        End Sub

#End Region

#Region "Key IVisionTool Elements "
        ''' <summary>
        ''' Returns only the low 16 bits of the engine flags, so any upper bits never show up as an
        ''' error code to the caller.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode _
            , ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            Dim sCount As Integer

            ' Once a cycle has run this tool, later calls return the cached flags without
            ' rerunning the engine or rebuilding Results; ClearLinks clears isComplete for the
            ' next cycle.
            If isComplete Then
                Return oLastResult
            End If
            ' Copies the global not-found setting each run; the read-only ResultOnNotFound
            ' property reports this copy.
            iOpr(9) = vsResultOnNotFound
            Dim resultMap(vsFrameWidth * vsFrameHeight) As Byte
            Dim i As Integer
            Dim rtheta As Single
            Dim rid As Integer
            Dim tpos As PointF = New PointF(0, 0)
            Dim Index As Integer = 0

            If Not oRelTool Is Nothing Then
                ' A tool linked to itself would recurse without end. The function returns 0 here
                ' and leaves isComplete unset.
                If oRelTool Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                ' The linked tool runs first. Edit mode needs only its first result, while other
                ' modes ask for all results so each can be inspected.
                If oMode = OperationMode.VsEditMode Then
                    oRelTool.Doit(oMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oRelTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If
                ' Results are cleared only when the linked tool found something; the Else branch
                ' below clears them too, so no stale entries survive either way.
                If oRelTool.Results.ResultCount > 0 Then
                    Me.Results.Results.Clear()
                    sCount = oRelTool.Results.ResultCount
                    For i = 1 To sCount
                        ' ResultSelect is driven 1-based here, from 1 to ResultCount, and
                        ' ResultSelected then refers to that entry.
                        oRelTool.Results.ResultSelect = i
                        ' The world angle is the linked result's angle plus the stored relative
                        ' angle. For example, a linked theta of 30 with sSize(7) = 15 gives 45.
                        rtheta = oRelTool.Results.ResultSelected.Theta + sSize(7)
                        rid = oRelTool.Results.ResultSelected.ObjectErrorCode
                        ' Converts the stored relative offsets sSize(5)/sSize(6) into a world
                        ' point using the linked tool's current selection.
                        tpos = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))

                        ' The mask is built lazily, at most once until iOpr(2) is set back to -1.
                        If iOpr(2) = -1 Then
                            SetToolMask()
                            iOpr(2) = 0
                        End If

                        SetToolGraphics(oMode, i)

                        ' The engine takes its threshold and pose as fields, so all of them must
                        ' be set before DoIt for each linked result.
                        clearGrip.iEdgeThreshold = EdgeThreshold
                        clearGrip.dCenterX = tpos.X
                        clearGrip.dCenterY = tpos.Y
                        clearGrip.dAngle = rtheta
                        clearGrip.DoIt()
                        ' In this branch the flags come from iResultFlags rather than from DoIt's
                        ' return value.
                        oLastResult = clearGrip.iResultFlags
                        ' Status is reset to 0 (Pass) before InspectionTest receives it, so a
                        ' previous result's status is not the starting point.
                        iIns(2) = 0
                        InspectionTest(iIns(2))

                        oIsDrawComplete = False
                        ' A result counts as found when the low 16 bits of the flags are zero. For
                        ' example, &H10000 masks to 0 and is accepted, while &H10004 masks to 4
                        ' and is not.
                        If oLastResult = 0 Or (oLastResult And &HFFFF) = 0 Then
                            Dim result As New VisionResult
                            result.Xpos = tpos.X
                            result.Ypos = tpos.Y
                            result.Theta = rtheta
                            ' sData(0) holds the edge count and sData(1) the area;
                            ' ResultEdgeCount, ResultTotalArea and GetResultList rely on this
                            ' order.
                            result.sData = New Single(1) {}
                            result.iData = New Integer(2) {}
                            result.sData(0) = clearGrip.iEdgeCount
                            result.sData(1) = clearGrip.iArea
                            result.InspectStatus = iIns(2)
                            result.InspectActual = sIns(2)
                            If Not oRelTool Is Nothing Then
                                result.ObjectID = oRelTool.Results.ObjectID
                                result.ObjectIndex = oRelTool.Results.ObjectIndex
                            End If
                            result.ObjectErrorCodeString = CType(clearGrip.iResultFlags, ObmeRel.ClearGrip.ResultFlags).ToString
                            Me.Results.Results.Add(result)
                            ' Only a found result ends the loop in VsReturnOne mode; failed
                            ' results are recorded or skipped, and the loop moves on.
                            If rMode = ReturnMode.VsReturnOne Then Exit For
                        Else
                            ' On failure with inspection enabled, the result uses the tool's xPos,
                            ' yPos and angle properties instead of this iteration's tpos and
                            ' rtheta.
                            If iIns(0) <> 0 Then
                                Dim result As New VisionResult
                                result.Xpos = xPos
                                result.Ypos = yPos
                                result.Theta = angle
                                If Not oRelTool Is Nothing Then
                                    result.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                    result.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                                End If
                                result.sData = New Single(2) {}
                                result.sData(0) = clearGrip.iEdgeCount
                                result.sData(1) = clearGrip.iArea
                                result.InspectStatus = iIns(2)
                                result.InspectActual = sIns(2)
                                result.ObjectErrorCodeString = CStr(clearGrip.iResultFlags)
                                result.ObjectErrorCodeString = CType(clearGrip.iResultFlags, ObmeRel.ClearGrip.ResultFlags).ToString
                                Me.Results.Results.Add(result)
                            Else
                                ' With inspection off, a failure is reported only when
                                ' ResultOnNotFound is set. The error string then carries the
                                ' NOT_FOUND name instead of the engine flags.
                                If ResultOnNotFound Then
                                    Dim result As New VisionResult
                                    result.Xpos = xPos
                                    result.Ypos = yPos
                                    result.Theta = angle
                                    If Not oRelTool Is Nothing Then
                                        result.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                        result.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                                    End If
                                    result.sData = New Single(2) {}
                                    result.sData(0) = clearGrip.iEdgeCount
                                    result.sData(1) = clearGrip.iArea
                                    result.InspectStatus = iIns(2)
                                    result.InspectActual = sIns(2)
                                    result.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.NOT_FOUND
                                    result.ObjectErrorCodeString = CType(PVCOMM.VisionServer.ErrorCodes.NOT_FOUND, PVCOMM.VisionServer.ErrorCodes).ToString
                                    Me.Results.Results.Add(result)
                                End If
                            End If
                        End If
                    Next i
                Else
                    ' The linked tool found nothing, so the engine is not run and the result list
                    ' is left empty.
                    rtheta = 0
                    rid = -1
                    Me.Results.Results.Clear()
                End If
            Else
                ' Stand-alone path: the engine runs once at the tool's own world pose, and DoIt's
                ' return value becomes the stored flag word.
                If iOpr(2) = -1 Then
                    SetToolMask()
                    iOpr(2) = 0
                End If

                SetToolGraphics(oMode, 0)
                clearGrip.iEdgeThreshold = EdgeThreshold
                clearGrip.dCenterX = xPos
                clearGrip.dCenterY = yPos
                clearGrip.dAngle = angle
                oLastResult = clearGrip.DoIt()
                oIsDrawComplete = False
                iIns(2) = 0
                InspectionTest(iIns(2))
                Me.Results.Results.Clear()
                ' Here only an exact zero counts as found, and no result is added on failure,
                ' whatever ResultOnNotFound says.
                If oLastResult = 0 Then
                    'Item Found: Call Results Method
                    Dim result As New VisionResult
                    result.Xpos = xPos
                    result.Ypos = yPos
                    result.Theta = angle
                    result.ObjectErrorCode = clearGrip.iResultFlags
                    result.ObjectErrorCodeString = clearGrip.ErrorString()
                    ' This result has five data slots: 0 edge count, 1 area, 2 the flag word.
                    result.sData = New Single(4) {}
                    result.iData = New Integer(4) {}
                    result.InspectStatus = iIns(2)
                    result.InspectActual = sIns(2)
                    result.ObjectErrorCodeString = CType(clearGrip.iResultFlags, ObmeRel.ClearGrip.ResultFlags).ToString
                    Me.Results.Results.Add(result)
                    result.sData(1) = clearGrip.iArea
                    result.sData(0) = clearGrip.iEdgeCount
                    result.sData(2) = clearGrip.iResultFlags
                End If
            End If
            ' Marks the cycle done, so repeated calls return cached flags. For example, a flag
            ' word of &H00020004 is returned as 4.
            isComplete = True
            Return (oLastResult And &HFFFF)
        End Function
        ''' <summary>
        ''' Prepares the tool for a new cycle. Run mode clears results and recurses down the link
        ''' chain so every linked tool reruns. Edit mode only clears the direct link's isComplete
        ''' flag without recursing.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode _
            ) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If Not oRelTool Is Nothing Then
                Select Case Mode
                    Case OperationMode.VsRunMode
                        Me.Results.Results.Clear()
                        oLastResult = 0
                        oRelTool.ClearLinks(Mode)
                    Case OperationMode.VsEditMode
                        oRelTool.isComplete = False
                    Case Else
                End Select
            End If
        End Function

        ''' <summary>
        ''' Drops the link when the given tool is the current parent, so a removed tool is no longer
        ''' referenced.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool _
            ) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oRelTool Then
                oRelTool = Nothing
            End If
        End Function
        ''' <summary>
        ''' With HandlesOnly, the box and the stored results are drawn without running the engine.
        ''' Otherwise an edit-mode Doit runs, and its low-word flags are returned.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode _
            , ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw

            If HandlesOnly Then
                setToolHandles()
                Dim tPos As New PointF(xPos, yPos)
                Dim rAngle As Single
                If oRelTool Is Nothing Then
                    rAngle = sSize(4)
                Else
                    ' When linked, the drawn box follows the parent's total angle plus this tool's
                    ' relative angle; otherwise it uses the stored world angle.
                    rAngle = vsGetTotalAngle(oRelTool, sSize(7))
                End If
                Dim IBox As Color
                Dim IBoxClear As Color
                ' ARGB colors: the clear-area color is a light blue-grey at alpha 200, and the box
                ' color is pure blue at alpha 128.
                IBoxClear = System.Drawing.Color.FromArgb(200, 200, 200, 255)
                IBox = System.Drawing.Color.FromArgb(128, 0, 0, 255)
                vsDrawHandles2(eGraphic, vsCamI, tPos, rAngle, width, height, IBox, IBoxClear, True)
                DrawResults(oMode)
            Else
                Dim sCount As Integer
                sCount = Doit(OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = OperationMode.VsEditMode Then
                    ' Lets the UI process pending messages after an edit-mode run, so the redraw
                    ' appears immediately.
                    Application.DoEvents()
                End If
                Return sCount
            End If
            Return 0
        End Function

        Public Shadows Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            ' Drawing is skipped until Doit or ClearLinks resets the flag.
            If oIsDrawComplete Then Exit Function
            vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsCenter, oMode, oRelTool, Me.Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        
        ''' <summary>
        ''' Restores the graphics target and buttons for a loaded tool. A Nothing path returns
        ''' before the handles, the results list and the mask flag are reset.
        ''' </summary>
        Public Shadows Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics _
            ) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            InitButtons()
            If Path Is Nothing Then Exit Function
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            Me.Results.Results = New ArrayList
            iOpr(2) = -1
        End Function


        Public Shadows Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        
        Public Function Contains(ByVal Point As System.Drawing.PointF _
            ) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            ' Hit-tests against the unrotated box built from the center, width and height.
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Returns 0 when the engine disposes normally and 1 if its Dispose throws; the exception
        ''' is not rethrown.
        ''' </summary>
        Public Shadows Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                clearGrip.Dispose()
                Return 0
            Catch e As Exception
                Return 1
            End Try
        End Function


        ''' <summary>
        ''' Settings are copied through property setters, so their order matters. RelativeToolName
        ''' links the clone first, and the later yPos setter recomputes the relative offsets from
        ''' the copied world position. Results, mask state and buttons are not copied; the
        ''' constructor supplies fresh ones.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim NewObj As New ClearGrip(vsCamI, eGraphic)
            NewObj.angle = angle
            NewObj.camera = camera
            NewObj.DisplayMode = DisplayMode
            NewObj.DisplayResultMode = DisplayResultMode
            NewObj.EdgeThreshold = EdgeThreshold
            NewObj.height = height
            NewObj.InspectLabel = InspectLabel
            NewObj.InspectMax = InspectMax
            NewObj.InspectMin = InspectMin
            NewObj.InspectType = InspectType
            NewObj.maxResults = maxResults
            NewObj.Name = Name
            NewObj.AngleOffset = AngleOffset
            NewObj.xOffset = xOffset
            NewObj.yOffset = yOffset
            NewObj.relAngle = relAngle
            NewObj.RelativeToolName = RelativeToolName
            NewObj.relXpos = relXpos
            NewObj.relYpos = relYpos
            NewObj.ShowResults = ShowResults
            NewObj.toolShape = toolShape
            NewObj.width = width
            NewObj.xPos = xPos
            NewObj.yPos = yPos
            Return NewObj
        End Function

        ''' <summary>
        ''' Hands out the tool's own name and enabled arrays rather than copies. The color arrays
        ''' are left as passed.
        ''' </summary>
        Public Shadows Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean _
            , ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Button 0 opens the threshold dialog seeded with the current threshold, stores whatever
        ''' value the dialog holds after it closes, then runs an edit-mode Doit.
        ''' </summary>
        Public Shadows Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim dlg As New dlgThreshold
                    dlg.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    dlg.PvThreshValue = EdgeThreshold
                    dlg.PvDoit()
                    dlg.ShowDialog()
                    EdgeThreshold = dlg.PvThreshValue
                    dlg.Dispose()
                    Me.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
            End Select
        End Function

        ''' <summary>
        ''' Property names are matched exactly in lowercase. On Set, CInt and CSng throw on text
        ''' that is not numeric. A known name returns 0 converted to ErrorCodes; any other name
        ''' returns PROPERTY_NAME_NOT_FOUND.
        ''' </summary>
        Public Shadows Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String _
            ) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Dim RValue As Integer = 0
            Select Case Name
                Case "edgethreshold"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Get Then
                        Value = Me.EdgeThreshold
                    Else
                        Me.EdgeThreshold = CInt(Value)
                    End If
                Case "inspectmin"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Get Then
                        Value = Me.InspectMin
                    Else
                        Me.InspectMin = CSng(Value)
                    End If
                Case "inspectmax"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Get Then
                        Value = Me.InspectMax
                    Else
                        Me.InspectMax = CType(Value, Single)
                    End If
                Case Else
                    RValue = PVCOMM.VisionServer.ErrorCodes.PROPERTY_NAME_NOT_FOUND
            End Select
            PropertyQuery = CType(RValue, PVCOMM.VisionServer.ErrorCodes)
        End Function

#Region " IRemoteVisionTool functions "


        ''' <summary>
        ''' Maps result names to ResultsData indexes: area is index 1 and edge count is index 0,
        ''' matching the sData layout written by Doit.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer _
            ) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(1)
            ReDim RIndex(1)
            ResultNames(0) = "ResultTotalArea"
            RIndex(0) = 1
            ResultNames(1) = "ResultEdgeCount"
            RIndex(1) = 0
        End Function
#End Region


#End Region

#Region "vsGuiPProperty definitions "
        <Category("2. Placement / Size") _
    , DefaultValue(0) _
    , Description("Y Position")> _
    Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                ' When linked, the world position is recomputed from the parent and the relative
                ' offsets on every read and cached in sSize(0)/sSize(1), so the cache follows the
                ' parent.
                If Not oRelTool Is Nothing Then
                    Dim wPos As PointF
                    wPos = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))
                    sSize(1) = wPos.Y
                    sSize(0) = wPos.X
                    Return wPos.Y
                End If
                Return sSize(1)
            End Get
            Set(ByVal Value As Single)
                ' Stores the world Y, then recomputes both relative offsets from the cached world
                ' X in sSize(0) and the new Y.
                sSize(1) = Value
                Dim rPos As PointF
                rPos = vsGetRelativePosition(oRelTool, sSize(0), sSize(1))
                sSize(5) = rPos.X
                sSize(6) = rPos.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size") _
    , Description("Relative Y Position") _
    , DefaultValue(0)> _
    Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Without a link the relative Y always reads 0, and the setter below stores 0 in
                ' that case.
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(6)
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size") _
    , Description("Relative X Position") _
    , DefaultValue(0)> _
    Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                ' Unlike relYpos, the relative X is stored whether or not a link exists, but it
                ' reads back as 0 until one does.
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(5)
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(5) = Value
                Else
                    sSize(5) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size") _
    , DefaultValue(0) _
    , Description("Relative Angle")> _
    Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                ' The relative angle reads as 0 while unlinked, although the setter stores the
                ' value in either case.
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(7)
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(7) = Value
                Else
                    sSize(7) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size") _
    , Description("Angle") _
    , DefaultValue(0)> _
    Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' When linked, the world angle is recomputed from the parent's total angle plus
                ' sSize(7) and cached in sSize(4).
                If Not oRelTool Is Nothing Then
                    sSize(4) = vsGetTotalAngle(oRelTool, sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal Value As Single)
                ' When linked, setting a world angle also stores the matching relative angle, so
                ' the box keeps this orientation as the parent moves.
                If Not oRelTool Is Nothing Then
                    sSize(7) = vsGetRelativeAngle(oRelTool, Value)
                End If
                sSize(4) = Value
                setToolHandles()
            End Set
        End Property

        <Category("3. Operation") _
    , Description("Automatically Set tool properties.") _
    , Browsable(False) _
    , DefaultValue(False)> _
    Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Category("3. Operation") _
    , Description("Camera Number (1-6)") _
    , DefaultValue(0)> _
    Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Accepts cameras 1 through 24. Any other value shows an error box and falls back
                ' to camera 1; for example, both 0 and 25 become 1.
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Category("3. Operation") _
    , DefaultValue(0) _
    , Description("Training Required") _
    , Browsable(False)> _
    Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Category("4. Inspection Settings") _
    , Description("Inspect Min Value") _
    , DefaultValue(0)> _
    Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                ' InspectMin and InspectMax are stored in sIns(0) and sIns(1); the constructor
                ' sets the maximum to 100.
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        <Category("4. Inspection Settings") _
    , Description("Inspect Max Value") _
    , DefaultValue(0)> _
    Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , DefaultValue(0) _
    , Description("Show Result Graphics")> _
    Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' Stored in iOpr(7) and passed to vsDrawResults to choose which result graphics
                ' appear.
                Return CType(iOpr(7), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(7) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , Description("X offset applied to result") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                ' The X, Y and angle result offsets occupy sSize(8) through sSize(10) and are only
                ' stored and returned here.
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , Description("Y offset applied to result") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , Description("Angle offset applied to result") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , Description("Maximum number of requested results") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                ' Stored in iOpr(8); Doit here does not limit the result count by this value.
                Return iOpr(8)
            End Get
            Set(ByVal Value As Integer)
                iOpr(8) = Value
            End Set
        End Property

        <Category("5. Results Settings") _
    , Description("Output result if not found") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Reflects the copy of the global setting that Doit writes into iOpr(9) at the
                ' start of each run.
                Return iOpr(9) <> 0
            End Get
        End Property

        <Category("6. Results") _
    , Description("Result Type") _
    , Browsable(False) _
    , DefaultValue(0)> _
    Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <Browsable(False)> _
    Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' The list holds the linked tool when one exists and is otherwise empty.
                Dim toolList As New ArrayList
                If Not oRelTool Is Nothing Then
                    toolList.Add(oRelTool)
                End If
                Return toolList
            End Get
        End Property

        <Category("3. Operation") _
    , Description("Select a tool name from the defined vision tools.") _
    , DefaultValue("") _
    , TypeConverter(GetType(ToolList))> _
    Public Shadows Property RelativeToolName() As String
            Get
                ' An unlinked tool reports the literal name NONE.
                If oRelTool Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oRelTool)
                End If
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so an unknown name or a rejected circular link leaves
                ' the tool unlinked.
                oRelTool = Nothing
                vsSelectedRelChanged = True
                For Each vt As ObmeRelInterface.IVisionTool In vsToolList
                    If vsGetPropertyName(vt) = Value Then
                        ' Refuses a parent whose own link chain leads back to this tool, which
                        ' would make Doit recurse through the chain.
                        If vsCheckCircularLink(vt, Me.Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        ' The world pose is read while unlinked and reapplied through the setters
                        ' after linking. This keeps the box where it is and recalculates its
                        ' relative offsets and angle against the new parent.
                        Dim objXpos As Double = xPos
                        Dim objYpos As Double = yPos
                        Dim objAngle As Double = angle
                        oRelTool = vt
                        xPos = objXpos
                        yPos = objYpos
                        angle = objAngle
                        setToolHandles()
                        Exit For
                    End If
                Next vt
            End Set
        End Property
#End Region

#Region " Transpose Operational Parameters "

        <Category("3. Operation") _
      , Description("Edge Strength") _
      , DefaultValue(0)> _
      Public Shadows Property EdgeThreshold() As Integer
            Get
                ' Stored in iOpr(1) and copied into the engine's iEdgeThreshold at every Doit; the
                ' constructor default is 30.
                Return iOpr(1)
            End Get
            Set(ByVal Value As Integer)
                iOpr(1) = Value
            End Set
        End Property

        <Category("3. Operation") _
      , Description("Tool operating mode") _
      , Browsable(False) _
      , DefaultValue(0)> _
      Public Property DisplayResultMode() As ObmeRel.ClearGrip.ShowOptions
            Get
                ' Stored in iOpr(6) as the engine's ShowOptions value.
                Return CType(iOpr(6), ObmeRel.ClearGrip.ShowOptions)
            End Get
            Set(ByVal Value As ObmeRel.ClearGrip.ShowOptions)
                iOpr(6) = Value
            End Set
        End Property

        <Category("4. Inspection Settings") _
         , Description("Inspect Type") _
         , DefaultValue(0)> _
         Public Shadows Property InspectType() As CGInspectType
            Get
                ' Stored in iIns(0). Zero disables inspection, which makes InspectPassed report
                ' N/A and lets Doit skip not-found results unless ResultOnNotFound is set.
                Return iIns(0)
            End Get
            Set(ByVal Value As CGInspectType)
                iIns(0) = Value
            End Set
        End Property

        <Category("4. Inspection Settings") _
         , Description("Inspect Label Type") _
         , DefaultValue(0)> _
         Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                ' Stored in iIns(1), passed to vsDrawResults as the label style, and defaulted to
                ' 3 by the constructor.
                Return CType(iIns(1), ObmeRelInterface.InspectLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(1) = Value
            End Set
        End Property

#End Region

#Region " Transpose Result Values "

#Region " Inspect Results "
        <Category("4. Inspection Settings") _
         , Description("Inspect Status") _
         , DefaultValue(0)> _
         Public Shadows ReadOnly Property InspectPassed() As String
            Get
                ' N/A when inspection is off, Pass when the status in iIns(2) is 0, and Fail for
                ' any other status.
                If iIns(0) = 0 Then Return "N/A"
                If iIns(2) = 0 Then Return "Pass"
                Return "Fail"
            End Get
        End Property

        <Category("4. Inspection Settings") _
         , Description("Inspect Actual Result") _
         , DefaultValue(0)> _
         Public ReadOnly Property InspectActual() As String
            Get
                ' Formats the last inspected value held in sIns(2).
                Return CStr(sIns(2))
            End Get
        End Property

#End Region

#Region " General Results "
        <Category("6. Results") _
         , Description("X position of selected result") _
         , DefaultValue(0)> _
         Public ReadOnly Property ResultXPos() As Double
            Get
                ' Position and angle come from the currently selected entry of Results, not from
                ' the engine directly.
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results") _
         , Description("Y position of selected result") _
         , DefaultValue(0)> _
         Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Category("6. Results") _
         , Description("Angle of selected result") _
         , DefaultValue(0)> _
         Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Category("6. Results") _
         , Description("Tool Error") _
         , DefaultValue(0)> _
        Public Shadows ReadOnly Property ResultErrorCode() As String
            Get
                ' With no results, the engine's current flags are masked to 16 bits and shown as a
                ' decimal string. Otherwise a NOT_FOUND code shows that name, and any other code
                ' is formatted by the ResultFlags enum's ToString.
                If Results.ResultCount = 0 Then
                    Return CStr(CInt(clearGrip.iResultFlags) And &HFFFF)
                Else
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.NOT_FOUND Then
                        Return CType(PVCOMM.VisionServer.ErrorCodes.NOT_FOUND, PVCOMM.VisionServer.ErrorCodes).ToString
                    Else
                        Dim iErr As New ObmeRel.ClearGrip.ResultFlags
                        iErr = CType(Results.ResultErrorCode, ObmeRel.ClearGrip.ResultFlags)
                        Return CType(iErr, ObmeRel.ClearGrip.ResultFlags).ToString
                    End If
                End If
            End Get
        End Property
#End Region
#Region " Clear Grip Specific Result Information "
        <Category("6. Results") _
         , Description("Actual Edge Count") _
         , DefaultValue(0)> _
         Public ReadOnly Property ResultEdgeCount() As Double
            Get
                ' Index 0 of the selected result's data is the edge count written by Doit.
                Return Results.ResultsData(0)
            End Get
        End Property

        <Category("6. Results") _
         , Description("Actual Total Area") _
         , DefaultValue(0)> _
         Public ReadOnly Property ResultTotalArea() As Double
            Get
                ' Index 1 of the selected result's data is the area written by Doit.
                Return Results.ResultsData(1)
            End Get
        End Property

        <Category("Display") _
, Description("Tool display mode") _
        , Browsable(False) _
        , DefaultValue(0)> _
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' The display mode is kept on the engine object itself rather than in the settings
                ' arrays.
                Return Me.clearGrip.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                Me.clearGrip.eDisplayMode = Value
            End Set
        End Property
#End Region


#End Region
    End Class

End Class
