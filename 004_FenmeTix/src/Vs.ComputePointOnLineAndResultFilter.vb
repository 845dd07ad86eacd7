' Defines two vision tools inside Vs: one that links a line-producing tool and a point-producing
' tool and checks the linked line's result angle against limits, and a filter tool that exposes
' one source tool through the IVisionTool property surface with fixed placement. Settings live in
' small indexed arrays (sSize, sIns, iIns, iOpr, oStr) whose slots are named by the enumerations,
' so most properties are a getter and setter over one slot. For the point-on-line tool, Draw
' either only redraws results or runs Doit in edit mode, and DrawResults skips drawing once its
' completion flag is set. Source tools are chosen by name from vsToolList, with circular links
' rejected. InitTool rebuilds the drawing handles and graphics reference, which are excluded from
' serialization.
Imports FenmeTix.ObmeRelInterface
Imports System.Drawing
Imports System.Windows.Forms
Imports FenmeTix.Vs
Imports System.Math
Imports System.ComponentModel
Imports PVCOMM.VisionServer
Imports ObmeRel

Partial Public Class Vs
    Partial Public Class ComputePointOnLine
        Implements IVisionTool

#Region " Operating Variables "
        ''' <summary>
        ''' Handles are excluded from serialization; InitTool replaces all five with fresh
        ''' instances, so every handle exists again after InitTool runs.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        ''' <summary>
        ''' Guard read by DrawResults: while True, DrawResults returns at once without drawing. It
        ''' is handed to vsDrawResults on each draw.
        ''' </summary>
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        ''' <summary>
        ''' Kept out of serialization like the handles, so it does not travel with saved settings.
        ''' </summary>
        <NonSerialized()> Private oLastResult As Integer = 0
        ''' <summary>
        ''' Serialized Operating Variables must be appear in the order of the Set() and Get() enumeration lists.
        ''' All undefined fields must be initialized post declaration, or in the constructor. Reference object initialization is recommended.
        ''' </summary>
        ''' <remarks></remarks>

        ''' <summary>
        ''' Variables that are position specific and require the applying of offsets go here.
        ''' </summary>
        ''' <remarks></remarks>
        Private oResult As New ResultObject

        ''' <summary>
        ''' Generic TOOL Objects
        ''' </summary>
        ''' <remarks></remarks>
        Private oVt(0) As IVisionTool
        ''' <summary>
        ''' Slot 0 holds the tool name (oString.ToolName); the declaration (1) gives two slots, 0
        ''' and 1.
        ''' </summary>
        Private oStr(1) As String
#Region " Serializable Setup Array's"
        ''' <summary>
        ''' Common Developer size properties are stored here.
        ''' </summary>
        ''' <remarks></remarks>
        Private sSize(20) As Single
        ''' <summary>
        ''' Common Developer inspection properties are stored here.
        ''' </summary>
        ''' <remarks></remarks>
        Private sIns(10) As Single
        ''' <summary>
        ''' Integer inspection slots named by iInspect: 0 inspect type, 1 label type, 2 status,
        ''' where 0 reads as Pass in InspectPassed.
        ''' </summary>
        Private iIns(10) As Integer
        ''' <summary>
        ''' Single operating slots; sOperate names only slot 0.
        ''' </summary>
        Private sOpr(10) As Single
        ''' <summary>
        ''' Integer operating slots named by iOperate; the bound (10) gives slots 0 to 10, so every
        ''' iOperate value addresses a valid slot.
        ''' </summary>
        Private iOpr(10) As Integer
        ''' <summary>
        ''' The bound (2) gives three Boolean slots; bOperate names only slot 0.
        ''' </summary>
        Private bOpr(2) As Boolean
#End Region

#Region " Operating Variables Constructor "
        ''' <summary>
        ''' Create Operating Variables Here.
        ''' Initial values Set() here for un-initialized variables.
        ''' </summary>
        ''' <remarks>
        ''' Failure to initialize a variable may cause unknown results.
        ''' </remarks>

        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As System.Drawing.Graphics)

            ' Set class defaults
            iOpr(iOperate.oCamera) = vsCamNum
            ' Result graphics default to a point; the camera slot above takes vsCamNum.
            iOpr(iOperate.oShowResults) = VsResultType.POINT
            ' Only the graphics surface is kept; the camImage argument is not stored here.
            eGraphic = Graphics

        End Sub

#End Region


#End Region

#Region " VisionToolbox GUI Interface & Generic Functions "

#Region " Public Method Interface "


        ''' <summary>
        ''' HandlesOnly only redraws existing results and then returns 0, because the function ends
        ''' without a Return; otherwise the tool is run through Doit in edit mode and Doit's code is
        ''' returned.
        ''' </summary>
        Public Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements IVisionTool.Draw
            If HandlesOnly Then
                DrawResults(oMode)
            Else
                ' Edit mode is forced whatever oMode was passed, and all results are requested.
                Return Doit(OperationMode.VsEditMode, ReturnMode.VsReturnAll, False)
            End If
        End Function
        ''' <summary>
        ''' Draws this tool's result graphics once per completion cycle; returns 0 in every path
        ''' because no Return is reached.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As OperationMode) As Integer Implements IVisionTool.DrawResults
            ' Once oIsDrawComplete is True nothing is drawn, including the linked tools below, so
            ' repeated paint calls do not redraw.
            If oIsDrawComplete Then Exit Function
            vsDrawResults(eGraphic, ShowResults, InspectLabel, AlignType.NONE, oMode, Nothing, Results, oIsDrawComplete, "")
            ' Only in edit mode are both linked tools asked to draw, each in run mode; a missing
            ' link is skipped, not treated as an error.
            If oMode = OperationMode.VsEditMode Then
                If oPointTool IsNot Nothing Then oPointTool.DrawResults(OperationMode.VsRunMode)
                If oLineTool IsNot Nothing Then oLineTool.DrawResults(OperationMode.VsRunMode)
            End If
        End Function

        ''' <summary>
        ''' Show does nothing and returns 0.
        ''' </summary>
        Public Function Show() As Integer Implements IVisionTool.Show

        End Function
        ''' <summary>
        ''' Rebinds the graphics surface and rebuilds the non-serialized handles before anything
        ''' else, so those are replaced even when Path is Nothing.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            ' A Nothing path stops here and keeps the existing Results list; any other path
            ' replaces it with an empty ArrayList, discarding earlier results.
            If Path Is Nothing Then Exit Function
            Results.Results = New ArrayList
        End Function
        ''' <summary>
        ''' SaveTool writes nothing and returns 0.
        ''' </summary>
        Public Function SaveTool(ByVal Path As String) As Integer Implements IVisionTool.SaveTool

        End Function
        ''' <summary>
        ''' Contains has no body, so it returns False for every point and the tool is never
        ''' hit-tested by position.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements IVisionTool.Contains
        End Function
        ''' <summary>
        ''' Dispose returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Try
            Catch ex As Exception
                Return 1
            End Try
        End Function
        ''' <summary>
        ''' Builds the copy through the constructor, so its camera and result-graphics defaults are
        ''' set first, then overwritten property by property. The two Source assignments run their
        ''' setters, so the copy is linked to the same tools found by name in vsToolList, not to
        ''' copies, and vsSelectedRelChanged is set.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim obj As ComputePointOnLine
            obj = New ComputePointOnLine(vsCamI, eGraphic)
            obj.Name = Name
            obj.angle = angle
            obj.camera = camera
            obj.height = height
            obj.InspectLabel = InspectLabel
            obj.InspectType = InspectType
            obj.InspectMax = InspectMax
            obj.InspectMin = InspectMin
            obj.maxResults = maxResults
            obj.AngleOffset = AngleOffset
            obj.xOffset = xOffset
            obj.yOffset = yOffset
            obj.relAngle = relAngle
            obj.relXpos = relXpos
            obj.relYpos = relYpos
            obj.ShowResults = ShowResults
            obj.toolShape = toolShape
            obj.width = width
            obj.xPos = xPos
            obj.yPos = yPos
            ' Placement is copied before the links, and each Source setter writes xPos, yPos and
            ' angle back after linking, so the copied placement survives.
            obj.SourceLineName = SourceLineName
            obj.SourcePointName = SourcePointName
            Return obj
        End Function


        ''' <summary>
        ''' Reports no buttons: returns 0 and leaves every ByRef array as passed.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons

        End Function
        ''' <summary>
        ''' SetToolButton ignores the owner and index and returns 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton

        End Function
        ''' <summary>
        ''' Every query, read or write, reports PropertyNotFound and leaves Value as passed.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements IVisionTool.PropertyQuery
            Return ErrorCodes.PropertyNotFound
        End Function

#End Region

#Region " Property Interface "

        ''' <summary>
        ''' setToolHandles has no body.
        ''' </summary>
        Private Sub setToolHandles()

        End Sub

#Region " Set Enumeration Lists "
        ''' <summary>
        ''' Indices into sSize: 0 to 4 absolute placement, 5 to 7 relative placement, 8 to 10 result
        ''' offsets (read by xOffset, yOffset and AngleOffset). Changing a value changes which
        ''' stored slot a property reads.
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
        ''' Indices into iOpr; slots 1 to 4 have no name here.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oResultOnNotFound = 8
        End Enum
        Public Enum bOperate
            none = 0
        End Enum
        ''' <summary>
        ''' Indices into iIns used by InspectType, InspectLabel and InspectPassed.
        ''' </summary>
        Public Enum iInspect
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum
        ''' <summary>
        ''' Indices into sIns: min and max are the limits InspectionTest compares against; actual is
        ''' the last value InspectionTest measured.
        ''' </summary>
        Public Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum
        Public Enum sOperate
            none = 0
        End Enum
        Public Enum oString
            ToolName = 0
        End Enum
        Public Enum ResultIndex
            iResultFlag = 0
        End Enum
        ''' <summary>
        ''' NONE makes InspectPassed report N/A and InspectionTest measure nothing; RESULT_ANGLE
        ''' tests the linked line tool's result angle.
        ''' </summary>
        Public Enum CPInspectType
            NONE = 0
            RESULT_ANGLE = 1
        End Enum
#End Region
        ''' <summary>
        ''' Reports no result names: returns 0 and leaves both arrays as passed.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
        End Function

#Region " Properties A "

        ''' <summary>
        ''' Getter returns NONE when no line tool is linked, otherwise the linked tool's display
        ''' name from vsGetPropertyName.
        ''' </summary>
        <Category("3. Operation"), _
        Description("Select a tool source for the line."), _
        DefaultValue(""), _
        TypeConverter(GetType(ToolList))> _
        Public Property SourceLineName() As String
            Get
                If oLineTool Is Nothing Then Return "NONE"
                Return vsGetPropertyName(oLineTool)
            End Get
            Set(ByVal Value As String)
                ' The link is cleared and the relation flag set before searching, so a name with
                ' no match, or a rejected circular link, leaves the tool unlinked.
                oLineTool = Nothing
                vsSelectedRelChanged = True
                ' Stops at the first tool whose display name matches, so with duplicate names the
                ' earliest in vsToolList is linked.
                For Each Tool As IVisionTool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        ' A link that would loop back to this tool is refused with a message box,
                        ' and the setter returns with the link still cleared.
                        If vsCheckCircularLink(Tool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        ' xPos, yPos and angle are captured before linking and written back after,
                        ' so this tool's placement after the call equals its placement before it.
                        Dim locX As Double = xPos
                        Dim locY As Double = yPos
                        Dim locAng As Double = angle
                        oLineTool = Tool
                        xPos = locX
                        yPos = locY
                        angle = locAng
                        Return
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same steps as SourceLineName, filling oPointTool: clear first, first name match wins,
        ''' circular links refused, placement kept.
        ''' </summary>
        <Category("3. Operation"), _
        Description("Select a tool source for the point."), _
        TypeConverter(GetType(ToolList)), _
        DefaultValue("")> _
        Public Property SourcePointName() As String
            Get
                If oPointTool Is Nothing Then Return "NONE"
                Return vsGetPropertyName(oPointTool)
            End Get
            Set(ByVal Value As String)
                oPointTool = Nothing
                vsSelectedRelChanged = True
                For Each Tool As IVisionTool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        Dim locX As Double = xPos
                        Dim locY As Double = yPos
                        Dim locAng As Double = angle
                        oPointTool = Tool
                        xPos = locX
                        yPos = locY
                        angle = locAng
                        Return
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Integer in iIns slot 0 and converted back on read.
        ''' </summary>
        <Category("4. Inspection Settings"), _
        Description("Inspect Type"), _
        DefaultValue(0)> _
        Public Property InspectType() As CPInspectType
            Get
                Return iIns(iInspect.oInsType)
            End Get
            Set(ByVal Value As CPInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), _
        Description("Inspect Label Type"), _
        DefaultValue(0)> _
        Public Property InspectLabel() As InspectLabelType
            Get
                Return iIns(iInspect.oInsLabelType)
            End Get
            Set(ByVal Value As InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property

        ''' <summary>
        ''' N/A when the inspect type is NONE (0); otherwise Pass when status slot 2 holds 0 and
        ''' Fail for any other value.
        ''' </summary>
        <Category("4. Inspection Settings"), _
          Description("Inspect Status"), _
          DefaultValue(0)> _
        Public ReadOnly Property InspectPassed() As String
            Get
                If iIns(iInspect.oInsType) = 0 Then Return "N/A"
                If iIns(iInspect.oInsStt) = 0 Then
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
                ' The Single in slot 2 is converted to text on return; it stays 0 until
                ' InspectionTest stores a measured angle.
                Return sIns(sInspect.oInsActual)
            End Get
        End Property
        ''' <summary>
        ''' Hidden from the property grid; reads and writes go straight to the shared Results
        ''' object.
        ''' </summary>
        <Category("5. Results Settings"), _
        DefaultValue(0), _
        Description("Select Result"), _
        Browsable(False)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect() = Value
            End Set
        End Property

        ''' <summary>
        ''' The three result values all come from Results and follow whichever entry ResultSelect
        ''' points at.
        ''' </summary>
        <Category("6. Results"), _
         DefaultValue(0), _
        Description("X position of selected result")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <Category("6. Results"), _
         DefaultValue(0), _
        Description("Y position of selected result")> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <Category("6. Results"), _
         DefaultValue(0), _
        Description("Angle of selected result")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <Category("6. Results"), _
         DefaultValue(0), _
         Browsable(False), _
        Description("Number of results available")> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        ''' <summary>
        ''' Typed as the line fitter's result flags, as reported by Results.
        ''' </summary>
        <Category("6. Results"), _
          DefaultValue(0), _
          Browsable(False), _
        Description("Result Error Code")> _
        Public ReadOnly Property ResultErrorCode() As ObmeRel.LineFitter.ResultFlags
            Get
                Return Results.ResultErrorCode
            End Get
        End Property

        ''' <summary>
        ''' Sets InspectionResult to -1 on failure and never sets it on a pass, so the caller must
        ''' seed it with its pass value first.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                ' Reset first so that a NONE inspect type, or an exception, leaves the actual
                ' value at 0 rather than the previous run's angle.
                sIns(sInspect.oInsActual) = 0
                Select Case iIns(iInspect.oInsType)
                    Case CPInspectType.RESULT_ANGLE
                        ' Needs a linked line tool: with none, reading its Results throws
                        ' NullReferenceException, which the Catch below shows as a message.
                        sIns(sInspect.oInsActual) = oLineTool.Results.ResultAngle
                        Select Case sIns(sInspect.oInsActual)
                            ' Limits are inclusive: with min 10 and max 20, an angle of 20 passes
                            ' while 20.5 or 9.9 sets -1.
                            Case Is < InspectMin, Is > InspectMax
                                InspectionResult = -1
                        End Select
                End Select
            Catch ex As Exception
                ' Exceptions are shown to the user and not rethrown, so the caller continues with
                ' InspectionResult as it was.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Exit Sub
        End Sub

#End Region


#End Region

#End Region

#Region " Helper Functions "

        ''' <summary>
        ''' Turns a point and angle into a two-point line: row 0 is the given point, row 1 is a
        ''' point 10 units along the angle, rotated in degrees about the given point. Example: (100,
        ''' 50) at 90 gives (110, 50) rotated to (100, 60), since y grows downward.
        ''' </summary>
        Private Sub PointsFromLineDef(ByVal LineX As Single, ByVal LineY As Single, ByVal LineAngle As Single, ByRef Points(,) As Double)
            Dim TM As Drawing2D.Matrix = New Drawing2D.Matrix
            TM.RotateAt(LineAngle, New Drawing.PointF(LineX, LineY))
            Dim RPT(0) As PointF
            RPT(0).X = LineX + 10
            RPT(0).Y = LineY
            TM.TransformPoints(RPT)
            ' ReDim replaces the caller's array with a new 2x2 one, so earlier contents are
            ' discarded; being ByRef, the caller receives the new array.
            ReDim Points(1, 1)
            Points(0, 0) = LineX
            Points(0, 1) = LineY
            Points(1, 0) = RPT(0).X
            Points(1, 1) = RPT(0).Y
            TM.Reset()
            TM.Dispose()
        End Sub

#End Region
    End Class

    <Serializable()>
    Partial Public Class ResultFilter
        Implements IVisionTool

#Region " Operating Variables "
        ''' <summary>
        ''' Graphics, last result and completion flag are excluded from serialization, so they start
        ''' at Nothing or False after the object is rebuilt from a stream.
        ''' </summary>
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics
        <NonSerialized()> Private oLastResult As Boolean
        <NonSerialized()> Private oIsComplete As Boolean

        ''' <summary>
        ''' The tool whose results this filter works from; RelateiveToolList reports it as the only
        ''' relation.
        ''' </summary>
        Public oSourceTool As IVisionTool

#End Region

#Region " Properties "

        ''' <summary>
        ''' Builds a fresh list on every read, empty when no source is set, so changing the returned
        ''' list does not change the link.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements IVisionTool.RelateiveToolList
            Get
                Dim list As New ArrayList
                If oSourceTool IsNot Nothing Then list.Add(oSourceTool)
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the shared result object directly, with no copy.
        ''' </summary>
        <Browsable(False)> _
        Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Always reports no shape, and assignments are ignored, so the filter has no drawable
        ''' region.
        ''' </summary>
        <Description("Tool Shape"), _
        Browsable(False)> _
        Public Property toolShape() As Shape Implements IVisionTool.toolShape
            Get
                Return Shape.None
            End Get
            Set(ByVal Value As Shape)
            End Set
        End Property

        <Category("Status"), _
        Description("Vision tool has been executed"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' Every handle property returns Nothing, so callers must test for Nothing before dragging
        ''' or drawing handles.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                Return Nothing
            End Get
        End Property
        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property
        <Browsable(False)> _
        Public ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return Nothing
            End Get
        End Property
        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return Nothing
            End Get
        End Property
        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Stored in oStr slot 0.
        ''' </summary>
        <Category("1. Identity"), _
        Description("Filter Name"), _
        DefaultValue(0)> _
        Public Property Name() As String Implements IVisionTool.Name
            Get
                Return oStr(0)
            End Get
            Set(ByVal Value As String)
                oStr(0) = Value
            End Set
        End Property

        <Category("1. Identity"), _
        Description("Vision Tool Type"), _
        DefaultValue(0)> _
        Public ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsToolFilter
            End Get
        End Property

        ''' <summary>
        ''' Width and height report the full frame size from vsFrameWidth and vsFrameHeight;
        ''' assignments are ignored.
        ''' </summary>
        <Category("2. Placement / Size"), _
        Description("Width of Tool"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property width() As Single Implements IVisionTool.width
            Get
                Return vsFrameWidth
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Height of Tool"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property height() As Single Implements IVisionTool.height
            Get
                Return vsFrameHeight
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        ''' <summary>
        ''' All absolute and relative placement values read 0 and ignore assignments, so the filter
        ''' cannot be moved.
        ''' </summary>
        <Category("2. Placement / Size"), _
        Description("X Position"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property xPos() As Single Implements IVisionTool.xPos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Y Position"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property yPos() As Single Implements IVisionTool.yPos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Angle"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property angle() As Single Implements IVisionTool.angle
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Relative Y Position"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property relYpos() As Single Implements IVisionTool.relYpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Relative X Position"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property relXpos() As Single Implements IVisionTool.relXpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), _
        Description("Relative Angle"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public Property relAngle() As Single Implements IVisionTool.relAngle
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        ''' <summary>
        ''' Always False; assignments are ignored.
        ''' </summary>
        <Category("3. Operation"), _
        Description("Automatically Set tool properties."), _
        DefaultValue(False), _
        Browsable(False)> _
        Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr slot 0, the same slot iOperate.oCamera names.
        ''' </summary>
        <Category("3. Operation"), _
        Description("Camera Number (1-6)"), _
        DefaultValue(0)> _
        Public Property camera() As Integer Implements IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Accepts 1 to 24 inclusive; for example 24 is kept, while 0 or 25 shows the error
                ' and the camera becomes 1.
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & 24.ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), _
        Description("Training Required"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements IVisionTool.TrainingRequired
            Get
                ' No training is ever required.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Min and max use sIns slots 0 and 1, the positions sInspect names oInsMin and oInsMax.
        ''' </summary>
        <Category("4. Inspection Settings"), _
        Description("Inspect Min Value"), _
        DefaultValue(0)> _
        Public Property InspectMin() As Single Implements IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), _
        Description("Inspect Max Value"), _
        DefaultValue(0)> _
        Public Property InspectMax() As Single Implements IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' The three offsets use sSize slots 8, 9 and 10, matching eAsize oXoffset, oYoffset and
        ''' oAngleOffset.
        ''' </summary>
        <Category("5. Results Settings"), _
        Description("X offset applied to result"), _
        DefaultValue(0)> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
        Description("Y offset applied to result"), _
        DefaultValue(0)> _
        Public Property yOffset() As Single Implements IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
        Description("Angle offset applied to result"), _
        DefaultValue(0)> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property

        ''' <summary>
        ''' iOpr slot 6, the slot iOperate names oShowResults; the enum value is stored as an
        ''' Integer.
        ''' </summary>
        <Category("5. Results Settings"), _
        Description("Show Result Graphics"), _
        DefaultValue(0)> _
        Public Property ShowResults() As VsResultType Implements IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As VsResultType)
                iOpr(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' iOpr slot 7, matching iOperate.oMaxResults.
        ''' </summary>
        <Category("5. Results Settings"), _
        Description("Maximum number of requested results"), _
        DefaultValue(0)> _
        Public Property maxResults() As Integer Implements IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        <Category("5. Results Settings"), _
        Description("Select Result"), _
        DefaultValue(0)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only; any nonzero value in iOpr slot 1 reads as True, and 0 as False.
        ''' </summary>
        <Category("5. Results Settings"), _
        Description("Output result if not found"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements IVisionTool.ResultOnNotFound
            Get
                Return CBool(iOpr(1))
            End Get
        End Property

        <Category("6. Results"), _
        Description("Result Type"), _
        DefaultValue(0), _
        Browsable(False)> _
        Public ReadOnly Property ResultType() As VsResultType Implements IVisionTool.ResultType
            Get
                ' Always reports a frame result, whatever the source tool produces.
                Return VsResultType.FRAME
            End Get
        End Property

        <Category("6. Results"), _
        Description("X position of selected result"), _
        DefaultValue(0)> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), _
        Description("Y position of selected result"), _
        DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Category("6. Results"), _
        Description("Angle of selected result"), _
        DefaultValue(0)> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other result values, the count is shown in the property grid, and it follows
        ''' Results.ResultCount.
        ''' </summary>
        <Category("6. Results"), _
        Description("Number of results available"), _
        DefaultValue(0), _
        Browsable(True)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

#End Region
    End Class
End Class
