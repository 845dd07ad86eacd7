' Fits an arc to edge points around a nominal centre and reports the found centre as vision
' results. Placement, size, relative offsets and result offsets live in sSize: 0/1 world X/Y, 2/3
' width/height, 4 angle, 5/6 relative X/Y, 7 relative angle, 8/9/10 X/Y/angle result offsets.
' Settings live in iOpr (0 camera, 6 result graphics, 7 max results, 12 output-when-not-found),
' and inspection limits and status live in sIns and iIns. Doit runs any reference tool in oVt(0)
' first and places the arc relative to each of its results. It fits the arc, runs the inspection
' test and fills Results. isComplete caches a run until ClearLinks resets it, and Draw either
' paints handles and results or triggers an edit-mode Doit.
Imports ObmeRel
Imports PVCOMM
Imports PVCOMM.VisionServer
Imports System.Windows.Forms
Imports System.ComponentModel

Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class Vs

    <Serializable()> _
    Partial Public Class ArcFitter
        Implements ObmeRelInterface.IVisionTool
        <NonSerialized()> Private trec As vbVsToolRect

        ''' <summary>
        ''' The fitting engine configured and run by Doit; it is marked NonSerialized, so it is not
        ''' written when the tool is serialized and is Nothing after deserialization until it is
        ''' created again.
        ''' </summary>
        <NonSerialized()> Public arcFitter As ObmeRel.ArcFitter
        ''' <summary>
        ''' Graphics surface handed to the handle and result drawing helpers in Draw and
        ''' DrawResults; it is not serialized.
        ''' </summary>
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics

        ''' <summary>
        ''' Per-run cache flag behind isComplete; because it is not serialized, a freshly loaded
        ''' tool starts as not yet executed.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean

        ''' <summary>
        ''' Backing field for Name; unlike the engine and graphics fields, it is serialized with the
        ''' tool.
        ''' </summary>
        Private ToolName As String







#Region "Vision Tool Interface Functions"

        <Description("Tool Shape"), Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                ' The shape is fixed as a rectangle for handle purposes, and the setter ignores
                ' any assigned value.
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)

            End Set
        End Property


        ''' <summary>
        ''' Set by Doit at the end of a run so that later calls return the cached oLastResult;
        ''' ClearLinks sets it back to False.
        ''' </summary>
        <Category("Status"), DefaultValue(False), Browsable(False), Description("Vision tool has been executed")> Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ''' <summary>
        ''' Results is the list Doit clears and refills on every uncached run; other tools that use
        ''' this one as a reference read it through this property.
        ''' </summary>
        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue("0"), Description("Vision Tool Name")> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property


        <Category("1. Identity"), DefaultValue(0), Browsable(True), Description("Vision Tool Type")> Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsArcFitter
            End Get
        End Property

#End Region

#Region "Vision Tool Property Dialog"

#Region "Visible Properties"
        ''' <summary>
        ''' Radius is half the stored width. Setting it writes width and height together so the tool
        ''' stays square, e.g. Radius 25 stores 50 in both sSize(2) and sSize(3), and the getter
        ''' returns 50 / 2 = 25.
        ''' </summary>
        <Category("2. Placement / Size"), DefaultValue(0), Browsable(True), Description("Radius of Tool")> Public Property Radius() As Single
            Get
                Return sSize(2) / 2
            End Get
            Set(ByVal Value As Single)
                sSize(2) = Value * 2
                sSize(3) = Value * 2

                ' Handles are rebuilt after every geometry change so the drawn drag points match
                ' the new size.
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Width and height are tied: setting either one writes the same value to both sSize(2) and
        ''' sSize(3), keeping the search region square.
        ''' </summary>
        <Category("2. Placement / Size"), DefaultValue(CSng(0)), Browsable(False), Description("Width of Tool")> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal Value As Single)
                sSize(2) = Value
                sSize(3) = Value
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(CSng(0)), Browsable(False), Description("Height of Tool")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal Value As Single)
                sSize(3) = Value
                sSize(2) = Value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' When a reference tool is linked, the getter recomputes the world position from the
        ''' stored relative offsets sSize(5)/sSize(6) and writes both X and Y back into
        ''' sSize(0)/sSize(1), so reading xPos also updates the cached yPos.
        ''' </summary>
        <Category("2. Placement / Size"), Description("X Position"), DefaultValue(CSng(0))> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                Dim tempXY As New System.Drawing.PointF
                If oVt(0) IsNot Nothing Then
                    tempXY = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = tempXY.X
                    sSize(1) = tempXY.Y
                    Return tempXY.X
                End If
                Return sSize(0)
            End Get
            Set(ByVal Value As Single)
                ' The setter stores the new world X, then derives fresh relative offsets from the
                ' current world X and Y through the reference tool, so the tool keeps this
                ' placement when the reference later moves.
                sSize(0) = Value
                Dim tempXY As New Drawing.PointF
                tempXY = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = tempXY.X
                sSize(6) = tempXY.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Y Position"), DefaultValue(CSng(0))> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                Dim tempXY As New System.Drawing.PointF
                If oVt(0) IsNot Nothing Then
                    ' Same conversion as xPos: the world point follows the reference result, and
                    ' both cached coordinates are refreshed.
                    tempXY = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(1) = tempXY.Y
                    sSize(0) = tempXY.X
                    Return tempXY.Y
                End If
                Return sSize(1)

            End Get
            Set(ByVal Value As Single)
                ' Storing Y and then recomputing both relative offsets keeps sSize(5)/sSize(6)
                ' consistent with the absolute position just entered.
                sSize(1) = Value
                Dim tempXY As New Drawing.PointF
                tempXY = VsGlobal.vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = tempXY.X
                sSize(6) = tempXY.Y
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Relative Y Position"), DefaultValue(CSng(0))> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Without a reference tool the relative offsets have no meaning, so the getter
                ' reports 0.
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(6)
                End If
            End Get
            Set(ByVal Value As Single)
                ' With no reference tool the relative Y is forced to 0 whatever value is assigned.
                If oVt(0) Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = Value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Relative X is read from sSize(5) only when linked; unlinked tools report 0.
        ''' </summary>
        <Category("2. Placement / Size"), Description("Relative X Position"), DefaultValue(CSng(0))> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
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
        ''' Relative angle sSize(7) is added to the reference result's theta in Doit; unlinked tools
        ''' report 0 here, but the stored value is kept.
        ''' </summary>
        <Category("2. Placement / Size"), Description("Relative Angle"), DefaultValue(CSng(0))> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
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

        <Category("2. Placement / Size"), Description("Angle"), DefaultValue(CSng(0))> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' When linked, the absolute angle is rebuilt from the reference tool and the
                ' relative angle, and cached in sSize(4).
                If oVt(0) IsNot Nothing Then
                    sSize(4) = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal Value As Single)
                ' Assigning an absolute angle while linked converts it to a relative angle first,
                ' so the tool keeps its orientation relative to the reference.
                If oVt(0) IsNot Nothing Then
                    sSize(7) = VsGlobal.vsGetRelativeAngle(oVt(0), Value)
                End If
                sSize(4) = Value
                setToolHandles()
            End Set
        End Property

        <Category("3. Operation"), Description("Camera Number (1-6)"), DefaultValue(CInt(0))> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Values outside 1 to 24 show an error box and reset the camera to 1 instead of
                ' keeping the invalid number.
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" + 24.ToString + ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), Description("Training Required"), DefaultValue(CInt(0)), Browsable(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                ' This tool needs no teach step, so it always reports that no training is
                ' required.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Lower inspection limit in sIns(0); sIns(2) holds the actual measured value that Doit
        ''' copies into each result.
        ''' </summary>
        <Category("4. Inspection Settings"), Description("Inspect Min Value"), DefaultValue(CSng(0))> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' Upper inspection limit in sIns(1), used with InspectMin by the inspection test.
        ''' </summary>
        <Category("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(CSng(0))> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property


        ''' <summary>
        ''' Result graphics mode is stored as an integer in iOpr(6) and passed to vsDrawResults.
        ''' </summary>
        <Category("5. Results Settings"), Description("Show Result Graphics"), DefaultValue(CInt(0))> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(6), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' X offset sSize(8); when any of the three offsets is nonzero, Doit reports the found
        ''' centre shifted by these offsets in the frame of the found centre and angle.
        ''' </summary>
        <Category("5. Results Settings"), Description("X offset applied to result"), DefaultValue(CSng(0))> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Y offset applied to result"), DefaultValue(CSng(0))> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' Angle offset sSize(10) is added directly to the reported theta in the offset branch of
        ''' Doit.
        ''' </summary>
        <Category("5. Results Settings"), Description("Angle offset applied to result"), DefaultValue(CSng(0))> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property


#End Region

#Region "Hidden Properties"

        ''' <summary>
        ''' Requested result count is stored in iOpr(7).
        ''' </summary>
        <Category("5. Results Settings"), Description("Maximum number of requested results"), DefaultValue(CInt(0)), Browsable(False)> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property
 
        <Category("6. Results"), Description("Result Type"), DefaultValue(CInt(0)), Browsable(False)> Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                ' Results from this tool are always reported as frame type.
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <Category("5. Results Settings"), Browsable(True), Description("Output result if not found"), DefaultValue(CBool(0))> Public ReadOnly Property ResultOnNotFound() As Boolean _
        Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Reads iOpr(12), which Doit refreshes from vsResultOnNotFound at the start of
                ' each uncached run; any nonzero value means True.
                Return iOpr(12) <> 0
            End Get
        End Property

#End Region

#End Region

#Region "Special Dialog box"


#End Region

        ''' <summary>
        ''' Lists the tools this one depends on: empty when unlinked, otherwise just the single
        ''' reference tool.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim VT As New System.Collections.ArrayList
                If oVt(0) IsNot Nothing Then VT.Add(oVt(0))
                Return VT
            End Get
        End Property

        '*****************************************************************
        ' Doit
        '   Purpose:
        '       Finds a finds the center of an arc using a series of points sampled from the image.
        '       This tool does not find start and end point of the arc.  This is because as the start
        '       and ends points move, the center of the circle cannot be found.
        '
        '       The search parameters for this tool are similar to the EdgeFinder tool.  The user provides
        '       an estimate for the center of the arc and the radius along with the range and width of the 
        '       spokes used to find the edge points.  In addition, the user can specify the rotation of the arc
        '       and subset of the arc to be used for fitting.
        '
        '   Return Value:
        '       Error Return Code
        '*****************************************************************
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode,
                       ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            ' A tool already run in this cycle returns its previous result without refitting, so
            ' several dependent tools can share one execution.
            If isComplete Then
                Return oLastResult
            End If

            ' Copying the setting here keeps ResultOnNotFound current for this run; a True value
            ' becomes -1 through CInt, which is nonzero and reads as True.
            iOpr(12) = CInt(vsResultOnNotFound)

            Dim xyTheta As Single
            Dim xyPos As New Drawing.PointF
            Dim Err As Integer

            Err = 0

            ' Called on every uncached run, before the reference tool is executed or any fit is
            ' made.
            SetToolProperties()

            ' if a tool is needed for reference or link it will be executed and the 
            ' reference point will be moved with that tool
            If oVt(0) IsNot Nothing Then
                ' A tool that references itself would recurse forever, so it returns at once with
                ' the default return value and isComplete still False.
                If oVt(0) Is Me Then
                    'Circular Link*******************************************
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                Else
                    ' In edit mode the reference supplies one result for a quick preview; in run
                    ' mode it supplies all results and the arc is fitted once per reference
                    ' result.
                    If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                        oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                    Else
                        oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                    End If
                    If oVt(0).Results.ResultCount > 0 Then
                        Results.Results.Clear()
                        ' Reference results are selected 1-based, and the selection drives the
                        ' ResultSelected reads below.
                        For i As Integer = 1 To oVt(0).Results.ResultCount
                            oVt(0).Results.ResultSelect = i
                            ' Search orientation is the reference result's theta plus the relative
                            ' angle, e.g. reference theta 30 with relative angle 10 gives xyTheta
                            ' 40.
                            xyTheta = CSng(oVt(0).Results.ResultSelected.Theta + CDbl(sSize(7)))
                            Err = oVt(0).Results.ResultSelected.ObjectErrorCode
                            ' Only the low 16 bits count as an error; a reference result whose low
                            ' bits are zero is treated as found even if higher flag bits are set.
                            If (Err And &HFFFF) = 0 Then
                                ' The stored relative offsets are turned into a world centre
                                ' through the reference tool, so the nominal arc centre follows
                                ' the part.
                                xyPos = VsGlobal.vsGetWorldPosition(oVt(0), sSize(5), sSize(6))

                                arcFitter.dNominalCenter(0) = xyPos.X
                                arcFitter.dNominalCenter(1) = xyPos.Y

                                ' An angular size of 360 or more sets both search limits to 0.
                                ' Otherwise the limits are offset by xyTheta, e.g. xyTheta 40 with
                                ' MinimumAngle -45 and MaximumAngle 45 gives a search from -5 to
                                ' 85.
                                If AngularSize >= 360.0! Then
                                    arcFitter.dSearchMaxAngle = 0.0#
                                    arcFitter.dSearchMinAngle = 0.0#
                                Else
                                    arcFitter.dSearchMinAngle = CDbl(xyTheta + MinimumAngle)
                                    arcFitter.dSearchMaxAngle = CDbl(xyTheta + MaximumAngle)
                                End If

                                ' Graphics settings depend on the result index, so they are
                                ' applied before each fit.
                                SetToolGraphics(oMode, i)

                                arcFitter.FitArc()
                                ' In the linked path the status is taken from the fitter's
                                ' iResultFlags after FitArc; the unlinked path uses FitArc's
                                ' return value instead.
                                oLastResult = CInt(arcFitter.iResultFlags)

                                ' Inspection status is reset to 0 before the test so a status from
                                ' an earlier run does not carry over.
                                iIns(2) = 0
                                InspectionTest(iIns(2))

                                ' Clearing this flag makes the next DrawResults repaint the newly
                                ' posted results instead of returning early.
                                oIsDrawComplete = False
                                If (oLastResult And &HFFFF) = 0 Then
                                    ' Found
                                    Dim rVt As New VisionResult
                                    If (oLastResult And &HFFFF) And True Then
                                        rVt.Xpos = arcFitter.dFoundCenter(0)
                                        rVt.Ypos = arcFitter.dFoundCenter(1)
                                        rVt.Theta = xyTheta
                                    ElseIf (sSize(8) <> 0.0#) Or (sSize(9) <> 0.0#) Or (sSize(10) <> 0.0#) Then
                                        'Offset the result
                                        Dim TmpVt As New VisionResult
                                        Dim RVtb As New System.Drawing.PointF
                                        TmpVt.Xpos = arcFitter.dFoundCenter(0)
                                        TmpVt.Ypos = arcFitter.dFoundCenter(1)
                                        TmpVt.Theta = xyTheta
                                        RVtb = VsGlobal.vsGetWorldPosition(TmpVt, xOffset, yOffset)
                                        rVt.Xpos = RVtb.X
                                        rVt.Ypos = RVtb.Y
                                        rVt.Theta = xyTheta + AngleOffset
                                    Else
                                        rVt.Xpos = arcFitter.dFoundCenter(0)
                                        rVt.Ypos = arcFitter.dFoundCenter(1)
                                        rVt.Theta = xyTheta
                                    End If
                                    ' Result data layout: index 0 RMS of the fit, 1 edges found, 2
                                    ' edges used, 3 found radius; index 4 is left at 0.
                                    rVt.sData = New Single(4) {}
                                    rVt.sData(1) = arcFitter.sNumEdgesFound
                                    rVt.sData(2) = arcFitter.sNumEdgesUsed
                                    rVt.sData(0) = CSng(arcFitter.dRMS)
                                    rVt.sData(3) = CSng(arcFitter.dFoundRadius)
                                    rVt.InspectStatus = iIns(2)
                                    rVt.InspectActual = sIns(2)
                                    If oVt(0) IsNot Nothing Then
                                        ' A found result carries the reference tool's object ID
                                        ' and index from its result list.
                                        rVt.ObjectID = oVt(0).Results.ObjectID
                                        rVt.ObjectIndex = oVt(0).Results.ObjectIndex
                                    End If
                                    ' The numeric flags are also stored as an enum name; a value
                                    ' with no matching ErrorCodes member gives its number as text.
                                    rVt.ObjectErrorCodeString = CType(CInt(arcFitter.iResultFlags), VisionServer.ErrorCodes).ToString()
                                    rVt.ObjectErrorCode = CInt(arcFitter.iResultFlags)
                                    Results.Results.Add(rVt)
                                    ' ReturnOne stops at the first successful fit, so in edit mode
                                    ' at most one found result is posted.
                                    If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                                Else
                                    'Not Found
                                    ' Placed here to force values if not found.
                                    'if result points were requested for any tool and the tool fails to 
                                    ' find or be inspected then the result point(s) will be posted to the
                                    ' vision server to keep the list aligned.
                                    If iIns(0) <> 0.0! Then
                                        ' When an inspection type is set, a failed fit still posts
                                        ' a result at the nominal centre with status -1, keeping
                                        ' the fitter's own error flags.
                                        Dim rVt As New VisionResult
                                        rVt.Xpos = arcFitter.dNominalCenter(0)
                                        rVt.Ypos = arcFitter.dNominalCenter(1)
                                        rVt.Theta = xyTheta
                                        If oVt(0) IsNot Nothing Then
                                            ' Not-found results take the object ID from the
                                            ' currently selected reference result, so they line up
                                            ' with the reference entry that caused them.
                                            rVt.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                            rVt.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                        End If
                                        rVt.sData = New Single(4) {}
                                        rVt.iData = New Integer(4) {}
                                        rVt.sData(1) = arcFitter.sNumEdgesFound
                                        rVt.sData(2) = arcFitter.sNumEdgesUsed
                                        rVt.sData(0) = CSng(arcFitter.dRMS)
                                        rVt.sData(3) = CSng(arcFitter.dFoundRadius)

                                        rVt.InspectStatus = -1
                                        rVt.InspectActual = sIns(2)
                                        rVt.ObjectErrorCodeString = CType(CInt(arcFitter.iResultFlags), VisionServer.ErrorCodes).ToString()
                                        rVt.ObjectErrorCode = CInt(arcFitter.iResultFlags)
                                        Results.Results.Add(rVt)
                                    Else
                                        ' With no inspection type, a failed fit is posted only
                                        ' when output-on-not-found is enabled, and its code is
                                        ' forced to the not-found error instead of the fitter's
                                        ' flags.
                                        If ResultOnNotFound Then
                                            Dim rVt As New VisionResult
                                            rVt.Xpos = arcFitter.dNominalCenter(0)
                                            rVt.Ypos = arcFitter.dNominalCenter(1)
                                            rVt.Theta = xyTheta

                                            If oVt(0) IsNot Nothing Then
                                                rVt.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                                rVt.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                                            End If

                                            rVt.sData = New Single(4) {}
                                            rVt.iData = New Integer(4) {}
                                            rVt.sData(1) = arcFitter.sNumEdgesFound
                                            rVt.sData(2) = arcFitter.sNumEdgesUsed
                                            rVt.sData(0) = CSng(arcFitter.dRMS)
                                            rVt.sData(3) = CSng(arcFitter.dFoundRadius)

                                            rVt.InspectStatus = -1
                                            rVt.InspectActual = sIns(2)
                                            rVt.ObjectErrorCodeString = CType(PVCOMM.VisionServer.ErrorCodes.ERR_VISION_NOT_FOUND, VisionServer.ErrorCodes).ToString()
                                            rVt.ObjectErrorCode = CInt(PVCOMM.VisionServer.ErrorCodes.ERR_VISION_NOT_FOUND)
                                            Results.Results.Add(rVt)
                                        End If
                                    End If
                                End If
                            Else
                                ' When the reference result itself failed, it is passed through
                                ' unchanged so the failure propagates and the result count stays
                                ' matched to the reference.
                                Dim rVt As New VisionResult
                                rVt = oVt(0).Results.ResultSelected
                                Results.Results.Add(rVt)
                            End If
                        Next i
                    Else
                        ' The reference produced no results, so the list is cleared and nothing is
                        ' fitted, leaving no stale results from a previous run.
                        xyTheta = 0.0!
                        Err = -1
                        Results.Results.Clear()
                    End If
                End If
            Else
                ' An unlinked tool uses its absolute position and stored angle directly as the
                ' nominal centre and orientation.
                xyPos = New Drawing.PointF(xPos, yPos)
                xyTheta = sSize(4)
                arcFitter.dNominalCenter(0) = xyPos.X
                arcFitter.dNominalCenter(1) = xyPos.Y

                SetToolGraphics(oMode, 0)

                ' Here the return value of FitArc itself becomes the status.
                oLastResult = arcFitter.FitArc()

                oIsDrawComplete = False

                iIns(2) = 0
                InspectionTest(iIns(2))

                Results.Results.Clear()
                ' Any nonzero status counts as not found in this path, including bits above the
                ' low 16 that the linked path ignores.
                If oLastResult = 0 Then
                    ' Found
                    Dim rVt As New VisionResult
                    ' If any result offset is set, the found centre and xyTheta act as a local
                    ' frame. The X/Y offsets are placed in that frame and the angle offset is
                    ' added to theta; with all three at 0 the raw centre is reported.
                    If (sSize(8) <> 0.0#) Or (sSize(9) <> 0.0#) Or (sSize(10) <> 0.0#) Then
                        'Offset the result
                        Dim TmpVt As New VisionResult
                        Dim RVtb As New System.Drawing.PointF
                        TmpVt.Xpos = arcFitter.dFoundCenter(0)
                        TmpVt.Ypos = arcFitter.dFoundCenter(1)
                        TmpVt.Theta = xyTheta
                        RVtb = VsGlobal.vsGetWorldPosition(TmpVt, xOffset, yOffset)
                        rVt.Xpos = RVtb.X
                        rVt.Ypos = RVtb.Y
                        rVt.Theta = xyTheta + AngleOffset
                    Else
                        rVt.Xpos = arcFitter.dFoundCenter(0)
                        rVt.Ypos = arcFitter.dFoundCenter(1)
                        rVt.Theta = xyTheta
                    End If
                    ' Result data holds 0 RMS, 1 edges found, 2 edges used, 3 found radius.
                    rVt.sData = New Single(3) {}
                    rVt.iData = New Integer(4) {}
                    rVt.InspectStatus = iIns(2)
                    rVt.InspectActual = sIns(2)
                    rVt.ObjectErrorCode = CInt(arcFitter.iResultFlags)
                    rVt.ObjectErrorCodeString = CType(CInt(arcFitter.iResultFlags), VisionServer.ErrorCodes).ToString()
                    Results.Results.Add(rVt)
                    rVt.sData(0) = CSng(arcFitter.dRMS)
                    rVt.sData(1) = CSng(arcFitter.sNumEdgesFound)
                    rVt.sData(2) = CSng(arcFitter.sNumEdgesUsed)
                    rVt.sData(3) = CSng(arcFitter.dFoundRadius)
                ElseIf ResultOnNotFound Then
                    'Not Found
                    Dim rVt As New VisionResult
                    ' A not-found result in the unlinked path reports the tool's own position and
                    ' angle, with status -1 and the not-found code.
                    rVt.Xpos = xPos
                    rVt.Ypos = yPos
                    rVt.Theta = angle
                    rVt.InspectStatus = -1
                    rVt.ObjectErrorCode = CInt(PVCOMM.VisionServer.ErrorCodes.ERR_VISION_NOT_FOUND)
                    rVt.ObjectErrorCodeString = CType(PVCOMM.VisionServer.ErrorCodes.ERR_VISION_NOT_FOUND, VisionServer.ErrorCodes).ToString()
                    Results.Results.Add(rVt)
                End If

            End If
            ' Marks the run complete so repeated calls in the same cycle return oLastResult until
            ' ClearLinks resets it.
            isComplete = True
            Return oLastResult
        End Function

        '*****************************************************************
        ' ClearLinks
        '   Purpose:
        '       Clears the Link array
        '
        '   Return Value:
        '       Error Return Code
        '*****************************************************************
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks

            ' Both flags are reset so the next Doit refits and the next DrawResults repaints.
            isComplete = False
            oIsDrawComplete = False

            If oVt(0) IsNot Nothing Then
                Select Case Mode
                    ' In run mode the results and last status are cleared, and the reset is passed
                    ' down the reference chain recursively.
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oVt(0).ClearLinks(Mode)
                    ' In edit mode only the reference's complete flag is reset, so it re-runs on
                    ' the next Doit without clearing this tool's results or status.
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oVt(0).isComplete = False
                End Select
            End If

        End Function

        '*****************************************************************
        ' ClearRelTool
        '   Purpose:
        '       Removes interconnect to vision tool
        '
        '   Input Variables:
        '       vsTool - vision tool to remove
        '
        '   Return Value:
        '       Error Return Code
        '*****************************************************************
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            ' Unlinks only when the tool being removed is the current reference; any other tool
            ' leaves the link untouched.
            If vsTool Is oVt(0) Then oVt(0) = Nothing
        End Function

        '*****************************************************************
        ' Draw
        '   Purpose:
        '       Draws the user interface for the arc finder routine on the frame
        '       Also sets the parameters for the limit point routine.
        '
        '   Input Variables:
        '       DrawAllHandles - Flag to redraw all the interface handles
        '       All the arc finder parameters
        '
        '   Return Value:
        '       Error Return Code
        '*****************************************************************
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            ' Handle-only mode repaints the interactive handles and existing results without
            ' running the fit.
            If HandlesOnly Then
                Dim tempXY As New System.Drawing.PointF
                Dim HighColor, LowColor As System.Drawing.Color
                Dim tempTheta As Single
                setToolHandles()

                tempXY = New System.Drawing.PointF(xPos, yPos)

                ' Unlinked tools draw at the stored angle; linked tools combine the reference
                ' result with the relative angle.
                If oVt(0) Is Nothing Then
                    tempTheta = sSize(4)
                Else
                    tempTheta = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                End If

                ' Handle colours: a light semi-transparent tone (alpha 200) and a dark blue (alpha
                ' 128) for the highlighted parts.
                LowColor = Drawing.Color.FromArgb(200, 200, 200, 255)
                HighColor = Drawing.Color.FromArgb(128, 0, 0, 255)

                Dim CenterXy() As Double = {xPos, yPos}
                ' The handle drawing shows the square search region and the sector between
                ' MinimumAngle and MaximumAngle around the current centre.
                VsGlobal.vsDrawHandlesArcFinder(eGraphic, VsGlobal.vsCamI, CenterXy, tempTheta, width, height, HighColor, LowColor, width, MinimumAngle, MaximumAngle)

                DrawResults(oMode)

            Else
                ' This local hides the field, so the value returned here comes straight from Doit,
                ' which updates the field itself.
                Dim oLastResult As Integer

                ' A full draw runs the tool in edit mode, asking the reference for one result, and
                ' its status is returned to the caller.
                oLastResult = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                ' In edit mode pending window messages are processed so the display updates while
                ' the user adjusts the tool.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then Application.DoEvents()

                Return oLastResult
            End If
        End Function

        '*****************************************************************
        ' DrawResults
        '   Purpose:
        '       Draws the edges on the frame
        '
        '   Input Variables:
        '       DrawAllHandles - Flag to redraw all the interface handles
        '
        '   Return Value:
        '       Error Return Code
        '*****************************************************************
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            ' Returns early once the current results are drawn; Doit and ClearLinks clear the flag
            ' when new results need painting.
            If oIsDrawComplete Then Exit Function
            ' The result mode, inspection label, reference tool and result list are all handed to
            ' the shared drawing helper, along with the draw-complete flag.
            VsGlobal.vsDrawResults(eGraphic, _
                ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

    End Class

#Region "Vision Tool Nested data enums"


#End Region


End Class
