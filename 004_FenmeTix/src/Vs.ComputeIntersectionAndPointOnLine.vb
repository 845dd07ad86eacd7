' Defines two vision tools nested in Vs that build their output from other tools in the shared
' tool list. ComputeIntersection links two line-source tools, chosen by display name, and applies
' an angle inspection. It draws its results and, in edit mode, the results of its sources.
' ComputePointOnLine runs a line source and a point source, pairs their results by index, and
' passes each pair to a Geometry helper as a point and a two-point line. Each returned position is
' stored with the line angle and any offsets. Settings live in small arrays indexed by the enums
' below. Doit caches its outcome through isComplete until ClearLinks resets it, and InitTool
' recreates the handles that serialization does not keep.
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.IO.MemoryStream
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface

Partial Public Class Vs

    Partial Public Class ComputeIntersection
        Implements IVisionTool

#Region "Local Variables"
        ''' <summary>
        ''' Marked NonSerialized, so these handles are not written with the tool and come back as
        ''' Nothing after binary deserialization; InitTool creates them again.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        ''' <summary>
        ''' DrawResults draws nothing while this is True; Doit and ClearLinks set it back to False
        ''' so the next draw repaints.
        ''' </summary>
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        ''' <summary>
        ''' Doit returns this value immediately when isComplete is already set, so repeated calls in
        ''' one cycle do not rerun the sources.
        ''' </summary>
        <NonSerialized()> Private oLastResult As Integer = 0
        Private oVt(0) As IVisionTool
        Private oResult As New ResultObject

        ''' <summary>
        ''' Slot oString.ToolName (0) backs the Name property.
        ''' </summary>
        Private oStr(1) As String

        ''' <summary>
        ''' Indexed by eAsize; only slots 0 to 10 have names, and the rest of the 21 slots are
        ''' spare.
        ''' </summary>
        Private sSize(20) As Single
        ''' <summary>
        ''' sIns is indexed by sInspect (min, max, actual) and iIns by iInspect (type, label type,
        ''' status).
        ''' </summary>
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' Indexed by iOperate, whose members have fixed values, so camera uses slot 0 and the
        ''' result settings use slots 5 to 8 of the 11.
        ''' </summary>
        Private iOpr(10) As Integer

        Private bOpr(2) As Boolean

        Enum bOperate
            none
        End Enum
        Enum iOperate
            ''' <summary>
            ''' Explicit numbers pin each setting to its array slot, so changing a value moves where
            ''' that setting is read and written.
            ''' </summary>
            oCamera = 0
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oResultOnNotfound = 8
        End Enum
        Enum oString
            ToolName
        End Enum
        Enum sOperate
            none
        End Enum

        Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum

        Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum

        Enum ResultIndex
            iResultFlag
            sRMS
            iNumEdgesFound
            iNumEdgesUsed
        End Enum

        Enum iResult
            PROGRAM_RETURNED_SUCCESS = 0
        End Enum

        ''' <summary>
        ''' The member order sets each field's slot in sSize, so inserting a member would shift
        ''' every later field.
        ''' </summary>
        Enum eAsize
            oXpos
            oYpos
            oWidth
            oHeight
            oAngle
            oRelXpos
            oRelYpos
            oRelAngle
            oXoffset
            oYoffset
            oAngleOffset
        End Enum

#End Region

#Region "Public Declarations & Properties"

        ''' <summary>
        ''' Only RESULT_ANGLE triggers a range check in InspectionTest; NONE makes InspectPassed
        ''' report "N/A".
        ''' </summary>
        Enum CIInspectType
            NONE = 0
            RESULT_ANGLE = 1
        End Enum

        Enum ResultModeType
            LINE_TO_LINE_INTERSECT = 0
            MID_POINT_ANGLE_AVERAGE = 1
            MID_POINT_ANGLE_SOURCE1 = 2
            MID_POINT_ANGLE_SOURCE2 = 3
            MID_POINT_ANGLE_ZERO = 4
        End Enum


        ''' <summary>
        ''' The grid shows "NONE" when no source is linked; setting a name looks up the tool whose
        ''' property name matches in vsToolList.
        ''' </summary>
        <Category("3. Operation"), TypeConverter(GetType(ToolList)), Description("Select a tool source for line 1."), DefaultValue("")> _
        Public Property SourceLine1Name() As String
            Get
                If oLine1Tool Is Nothing Then
                    Return "NONE"
                End If

                Return vsGetPropertyName(oLine1Tool)
            End Get

            Set(ByVal Value As String)
                oLine1Tool = Nothing

                ' Raised on every assignment, even when no tool matches, so dependents see that
                ' the relation changed.
                vsSelectedRelChanged = True

                Dim vt As IVisionTool

                For Each vt In vsToolList
                    If vsGetPropertyName(vt) = Value Then
                        ' The check uses this tool's own Name and Type, so Name must already be
                        ' set for it to recognise this tool in the chain.
                        If vsCheckCircularLink(vt, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        ' Position and angle are captured before the link is assigned and written
                        ' back afterwards, so the tool keeps the same placement after the source
                        ' changes.
                        Dim X, y, a As Double
                        X = xPos
                        y = yPos
                        a = angle

                        oLine1Tool = vt
                        xPos = X
                        yPos = y
                        angle = a
                        Exit For
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Works the same way as SourceLine1Name, for the second link: it is cleared first, checked
        ''' for circular links, and keeps the tool's position across the change.
        ''' </summary>
        <Category("3. Operation"), TypeConverter(GetType(ToolList)), Description("Select a tool source for line 2."), DefaultValue("")> _
         Public Property SourceLine2Name() As String
            Get
                If oLine2Tool Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oLine2Tool)
            End Get

            Set(ByVal Value As String)
                oLine2Tool = Nothing

                vsSelectedRelChanged = True

                Dim vt As IVisionTool

                For Each vt In vsToolList
                    If vsGetPropertyName(vt) = Value Then
                        If vsCheckCircularLink(vt, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        Dim X, y, a As Double
                        X = xPos
                        y = yPos
                        a = angle

                        oLine2Tool = vt
                        xPos = X
                        yPos = y
                        angle = a
                        Exit For
                    End If
                Next
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Type"), DefaultValue(0)> _
        Public Property InspectType() As CIInspectType
            Get
                ' The enum is stored as a plain integer in iIns, and the getter converts it back.
                Return iIns(iInspect.oInsType)
            End Get
            Set(ByVal Value As CIInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Label Type"), DefaultValue(0)> _
         Public Property InspectLabel() As InspectLabelType
            Get
                Return iIns(iInspect.oInsLabelType)
            End Get
            Set(ByVal Value As InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Status"), DefaultValue(0)> _
        Public ReadOnly Property InspectPassed() As String
            Get
                ' "N/A" takes priority over the stored status, so a Fail left over from an earlier
                ' angle check is hidden once the type is NONE.
                If iIns(iInspect.oInsType) = CIInspectType.NONE Then
                    Return "N/A"
                End If
                If iIns(iInspect.oInsStt) = 0 Then
                    Return "Pass"
                Else
                    Return "Fail"
                End If
            End Get
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Actual Result"), DefaultValue(0)> _
         Public ReadOnly Property InspectActual() As String
            Get
                ' Shows the last value InspectionTest wrote; it stays 0 when the inspect type is
                ' NONE, because the test resets it first.
                Return CStr(sIns(sInspect.oInsActual))
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("X position of selected result")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                ' Reads from whichever result entry is currently selected in Results, so the value
                ' changes with ResultSelect.
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("Y position of selected result")> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("Angle of selected result")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

#End Region
#Region " Overriden Methods "

#Region " Constructors & Destructors "

        ''' <summary>
        ''' Takes the camera from the current vsCamNum, shows frame graphics by default, and sets
        ''' maxResults to -1; the image argument is not stored.
        ''' </summary>
        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As Graphics)
            iOpr(iOperate.oCamera) = vsCamNum
            ShowResults = VsResultType.FRAME
            maxResults = -1
            eGraphic = Graphics

        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Draws once per run through vsDrawResults, which receives oIsDrawComplete as the flag
        ''' that stops repeat drawing.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As OperationMode) As Integer Implements IVisionTool.DrawResults
            If Not oIsDrawComplete Then
                vsDrawResults(eGraphic, ShowResults, InspectLabel, 0, oMode, Nothing, Results, oIsDrawComplete, "")

                ' In edit mode the sources are also drawn, in run mode, so the user sees the lines
                ' this tool is built from.
                If oMode = OperationMode.VsEditMode Then
                    If oLine1Tool IsNot Nothing Then
                        oLine1Tool.DrawResults(OperationMode.VsRunMode)
                    End If
                    If oLine2Tool IsNot Nothing Then
                        oLine2Tool.DrawResults(OperationMode.VsRunMode)
                    End If
                End If
            End If
        End Function

        Public Function Show() As Integer Implements IVisionTool.Show
        End Function

        ''' <summary>
        ''' Rebuilds the graphics target and all five handles, which is needed after loading, since
        ''' those fields are not serialized.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate

            ' A non-null path also starts a fresh, empty result list.
            If Path IsNot Nothing Then
                Results.Results = New ArrayList
            End If
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements IVisionTool.SaveTool
        End Function

        Public Function Contains(ByVal Point As PointF) As Boolean Implements IVisionTool.Contains
        End Function

        ''' <summary>
        ''' Reports 0; the Catch only returns 1 if setting the return value were to throw.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Try
                Dispose = 0
            Catch ex As Exception
                Dispose = 1
            End Try
        End Function

        ''' <summary>
        ''' Builds a new tool and copies the settings through the public properties, so the setters'
        ''' checks run again (for example, the camera range check).
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim tool As New ComputeIntersection(vsCamI, eGraphic)
            ' Name is copied first because the source-name setters below run a circular-link check
            ' that uses this tool's Name.
            tool.Name = Name
            tool.angle = angle
            tool.camera = camera
            tool.height = height
            tool.InspectLabel = InspectLabel
            tool.InspectType = InspectType
            tool.InspectMax = InspectMax
            tool.InspectMin = InspectMin
            tool.maxResults = maxResults
            tool.AngleOffset = AngleOffset
            tool.xOffset = xOffset
            tool.yOffset = yOffset
            tool.relAngle = relAngle
            tool.relXpos = relXpos
            tool.relYpos = relYpos
            tool.ShowResults = ShowResults
            tool.toolShape = toolShape
            tool.width = width
            tool.xPos = xPos
            tool.yPos = yPos
            ' Source links are copied last, by name, so the clone links to the same tools found in
            ' vsToolList, and the position restore in those setters keeps the xPos, yPos and angle
            ' copied above.
            tool.SourceLine1Name = SourceLine1Name
            tool.SourceLine2Name = SourceLine2Name
            Return tool
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements IVisionTool.GetToolButtons
        End Function

        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton
        End Function

        ''' <summary>
        ''' Every query, read or write, reports PropertyNotFound whatever the name.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements IVisionTool.PropertyQuery
            Return PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
        End Function

#End Region

#Region " Private Methods "

        Private Sub setToolHandles()
        End Sub

        ''' <summary>
        ''' Writes -1 into InspectionResult when the angle is out of range, and otherwise leaves the
        ''' caller's value, which Doit presets to 0.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                'Test Angle Only

                sIns(sInspect.oInsActual) = 0

                Select Case iIns(iInspect.oInsType)
                    Case CIInspectType.NONE
                    Case CIInspectType.RESULT_ANGLE
                        sIns(sInspect.oInsActual) = oLine1Tool.Results.ResultAngle
                        Select Case sIns(sInspect.oInsActual)
                            ' Bounds are inclusive: with min 10 and max 20, an angle of 20 passes,
                            ' while 25 or 9.5 sets -1, which InspectPassed reports as "Fail".
                            Case Is < InspectMin, Is > InspectMax
                                InspectionResult = -1
                        End Select
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End Sub

#End Region

#Region " Helper Functions "

        ''' <summary>
        ''' Turns a line given as origin and angle into two points: the origin, and a point 1000
        ''' units along the direction set by the angle.
        ''' </summary>
        Private Sub PointsFromLineDef(ByVal LineX As Single, ByVal LineY As Single, ByVal LineAngle As Single, ByRef Points As Double(,))


            Dim tmatrix As New System.Drawing.Drawing2D.Matrix
            Dim tcentre As New System.Drawing.PointF(LineX, LineY)
            ' RotateAt takes degrees and turns the +X axis toward +Y; for example, origin (10,20)
            ' at 90 gives a second point of about (10,1020), and at 0 it gives (1010,20).
            tmatrix.RotateAt(LineAngle, tcentre)
            Dim tPointArray(0) As System.Drawing.PointF
            tPointArray(0).X = LineX + 1000
            tPointArray(0).Y = LineY

            tmatrix.TransformPoints(tPointArray)
            ' Row 0 holds the origin and row 1 the far point, with column 0 for X and column 1 for
            ' Y, the layout PointLine receives as its line.
            ReDim Points(1, 1)

            Points(0, 0) = LineX
            Points(0, 1) = LineY
            Points(1, 0) = tPointArray(0).X
            Points(1, 1) = tPointArray(0).Y

            ' The Matrix holds unmanaged GDI+ resources, so it is disposed as soon as the point
            ' has been transformed.
            tmatrix.Reset()
            tmatrix.Dispose()


        End Sub

#End Region

#End Region

    End Class

    <Serializable()> _
    Partial Public Class ComputePointOnLine
        Implements IVisionTool

        <NonSerialized()> Private trec As vbVsToolRect
#Region "Local Variables"
        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private oIsComplete As Boolean
        ''' <summary>
        ''' Public link fields set by the hosting code; Doit needs both, and ClearRelTool drops
        ''' either one when its tool is removed.
        ''' </summary>
        Public oLineTool As IVisionTool
        Public oPointTool As IVisionTool

#End Region


#Region "Public Declarations & Properties"

        ''' <summary>
        ''' The shape is always reported as Line, and assignments are ignored.
        ''' </summary>
        <Browsable(False), Description("Tool Shape")> Public Overloads Property toolShape() As Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return Shape.Line
            End Get
            Set(ByVal Value As Shape)
                Return
            End Set
        End Property

        ''' <summary>
        ''' Set by Doit after a full pass and cleared by ClearLinks; while True, Doit returns the
        ''' cached oLastResult.
        ''' </summary>
        <Category("Status"), DefaultValue(0), Description("Vision tool has been executed"), Browsable(False)> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the handle fields directly, so callers get the same GHandle instances that
        ''' InitTool replaces.
        ''' </summary>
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

        <Browsable(False)> _
        Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Description("Vision Tool Name")> _
       Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(oString.ToolName)
            End Get
            Set(ByVal Value As String)
                oStr(oString.ToolName) = Value
            End Set
        End Property

        <Category("1. Identity"), Browsable(True), DefaultValue(0), Description("Vision Tool Type")> _
        Public Overloads ReadOnly Property Type() As ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                ' A fixed type, also passed to the circular-link check when sources are linked.
                Return ToolType.VsPointLineFrame
            End Get
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Width of Tool"), Browsable(False)> _
         Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Height of Tool")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
            End Set
        End Property

        ''' <summary>
        ''' This accessor and the others below have empty bodies, so the getter returns 0 and the
        ''' setter discards the value; Doit's not-found placeholders therefore carry position 0 and
        ''' angle 0.
        ''' </summary>
        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("X Position")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Y Position")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Relative X Position")> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Relative Angle")> _
         Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("2. Placement / Size"), Browsable(False), DefaultValue(0), Description("Angle")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("3. Operation"), Browsable(False), DefaultValue(False), Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Category("3. Operation"), Browsable(False), DefaultValue(0), Description("Training Required")> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired

            Get
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Valid cameras are 1 to 24 despite the description; any other value, such as 0 or 25,
        ''' shows an error and sets the camera to 1.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(0), Description("Camera Number (1-6)")> _
         Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Min Value")> _
         Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMin) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Max Value")> _
         Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMax) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as an integer in iOpr, so any VsResultType value is kept without checks.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0), Description("Show Result Graphics")> _
         Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(iOperate.oShowResults)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(iOperate.oShowResults) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("X offset applied to result")> _
          Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("Y offset applied to result")> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0), Description("Angle offset applied to result")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property

        ''' <summary>
        ''' The constructor sets this to -1; it is stored only and is not read by the Doit shown
        ''' here.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0), Browsable(False), Description("Maximum number of requested results")> _
         Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property

        ''' <summary>
        ''' The value comes from the global vsResultOnNotFound, which Doit copies in at the start of
        ''' each run, so it reflects the last run, not a per-tool setting.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0), Browsable(True), Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(iOperate.oResultOnNotfound) <> 0
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Browsable(False), Description("Result Type")> _
         Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        ''' <summary>
        ''' Builds a new list on each call, holding the line source first and then the point source,
        ''' and skips any that are not linked.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim oAl As New ArrayList
                If oLineTool IsNot Nothing Then
                    oAl.Add(oLineTool)
                End If
                If oPointTool IsNot Nothing Then
                    oAl.Add(oPointTool)
                End If

                Return oAl
            End Get
        End Property

        ''' <summary>
        ''' Runs both sources, then makes one result for each index up to the shorter result list;
        ''' failures are either skipped or recorded as not-found placeholders, depending on
        ''' ResultOnNotFound.
        ''' </summary>
        Public Function Doit(ByVal oMode As OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            ' Returns the cached outcome without clearing or recomputing results, until ClearLinks
            ' resets isComplete.
            If isComplete = True Then
                Return oLastResult
            End If

            iOpr(iOperate.oResultOnNotfound) = vsResultOnNotFound

            Dim lRetVal As Integer
            Dim k As Integer
            Dim fitter As Geometry
            Dim lResult As Integer = 0

            ' The result list is cleared before anything is checked, so an early return leaves it
            ' empty or holding only a placeholder.
            Results.Results.Clear()

            If oLineTool Is Nothing = False Then
                ' Edit mode asks each source for a single result, while run mode asks for all of
                ' them, so the pairing loop below can handle several objects.
                If oMode = OperationMode.VsEditMode Then
                    oLineTool.Doit(oMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oLineTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If
            End If

            If oPointTool Is Nothing = False Then
                If oMode = OperationMode.VsEditMode Then
                    oPointTool.Doit(oMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oPointTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If
            End If

            ' With either source missing, one placeholder at this tool's own position is added,
            ' with status -1 and a not-found code.
            If oLineTool Is Nothing = True Or oPointTool Is Nothing = True Then
                If ResultOnNotFound = True Then
                    Dim tVr As New VisionResult
                    tVr.Xpos = xPos
                    tVr.Ypos = yPos
                    tVr.Theta = angle
                    tVr.InspectStatus = -1
                    tVr.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND
                    tVr.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND.ToString
                    Results.Results.Add(tVr)
                End If
                ' lRetVal is never assigned, so this returns 0, and isComplete stays False, so the
                ' next call runs the sources again.
                Return lRetVal

            End If

            ' The same placeholder is used when both sources are linked but either one returned no
            ' results.
            If oLineTool.Results.ResultCount = 0 Or oPointTool.Results.ResultCount = 0 Then
                If ResultOnNotFound = True Then
                    Dim tVr As New VisionResult
                    tVr.Xpos = xPos
                    tVr.Ypos = yPos
                    tVr.Theta = angle
                    tVr.InspectStatus = -1
                    tVr.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND
                    tVr.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND.ToString
                    Results.Results.Add(tVr)
                End If
                Return lRetVal
            End If

            fitter = New Geometry
            oIsDrawComplete = False


            ' Result selection is 1-based; for example, with 3 line results and 2 point results, k
            ' runs 1 and 2, and the loop ends at k = 3.
            For k = 1 To oLineTool.Results.ResultCount
                oLineTool.Results.ResultSelect = k

                ' The check comes after the line result is selected, so the line source is left
                ' pointing at index k when the loop ends early.
                If oPointTool.Results.ResultCount < k Then
                    Exit For
                End If

                oPointTool.Results.ResultSelect = k

                ' If either paired result reports not found, the pair is skipped, and the optional
                ' placeholder takes the line result's position and ID instead.
                If oLineTool.Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND Or oPointTool.Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND Then
                    If ResultOnNotFound = True Then
                        Dim tVr As New VisionResult
                        tVr.Xpos = oLineTool.Results.ResultXPos
                        tVr.Ypos = oLineTool.Results.ResultYPos
                        tVr.Theta = oLineTool.Results.ResultAngle
                        tVr.ObjectID = oLineTool.Results.ObjectID
                        ' ObjectIndex is zero-based, so pair k = 1 is stored as index 0.
                        tVr.ObjectIndex = k - 1
                        tVr.sData = New Single(0) {}
                        tVr.iData = New Integer(0) {}
                        tVr.InspectStatus = -1
                        ' This holds whatever the last inspection wrote, which may come from an
                        ' earlier pair.
                        tVr.InspectActual = sIns(sInspect.oInsActual)
                        tVr.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND
                        tVr.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VSE_OBJECTNOTFOUND.ToString
                        Results.Results.Add(tVr)
                      End If
                    Continue For
                End If

                ' pts is sized again by PointsFromLineDef; res receives the X and Y that PointLine
                ' produces.
                Dim pts(1, 1) As Double
                Dim lnPt(1) As Double
                Dim res(1) As Double

                lnPt(0) = oPointTool.Results.ResultXPos
                lnPt(1) = oPointTool.Results.ResultYPos

                ' The line result's origin and angle become two points 1000 units apart along the
                ' line.
                PointsFromLineDef(oLineTool.Results.ResultXPos, _
                    oLineTool.Results.ResultYPos, oLineTool.Results.ResultAngle, pts)

                ' The point and the two-point line go to the Geometry helper, and res(0) and
                ' res(1) are then used as the output position.
                fitter.PointLine(lnPt, pts, res)

                ' Both the return value and the status slot are reset before each inspection, so a
                ' failure on one pair does not carry into the next.
                oLastResult = 0
                iIns(iInspect.oInsStt) = 0
                ' Passing the status slot ByRef lets InspectionTest write -1 straight into iIns
                ' when the angle is out of range.
                InspectionTest(iIns(iInspect.oInsStt))

                If oLastResult = 0 Then
                    Dim tvr As New VisionResult

                    ' The world-position path runs only when some offset is nonzero; otherwise the
                    ' raw position is used, with no angle offset.
                    If sSize(eAsize.oXoffset) <> 0 OrElse _
                            sSize(eAsize.oYoffset) <> 0 OrElse _
                            sSize(eAsize.oAngleOffset) <> 0 Then

                        Dim result As PointF
                        Dim baseResult As New VisionResult
                        baseResult.Xpos = res(0)
                        baseResult.Ypos = res(1)
                        baseResult.Theta = oLineTool.Results.ResultAngle
                        ' Passes the computed position with the line angle as its orientation, so
                        ' xOffset and yOffset are applied in that result's frame.
                        result = vsGetWorldPosition(baseResult, xOffset, yOffset)

                        tvr.Xpos = result.X
                        tvr.Ypos = result.Y
                        ' The angle offset is added on top of the line angle; the point source's
                        ' angle is not used.
                        tvr.Theta = oLineTool.Results.ResultAngle + AngleOffset
                        tvr.InspectActual = sIns(sInspect.oInsActual)

                    Else
                        tvr.Xpos = res(0)
                        tvr.Ypos = res(1)
                        tvr.Theta = oLineTool.Results.ResultAngle
                        tvr.InspectActual = sIns(sInspect.oInsActual)

                    End If

                    tvr.sData = New Single(0) {}
                    tvr.iData = New Integer(0) {}
                    tvr.ObjectID = oLineTool.Results.ObjectID
                    tvr.ObjectIndex = k - 1

                    ' Records the inspection outcome for each result: 0 passes, and -1 means the
                    ' angle was outside InspectMin to InspectMax.
                    tvr.InspectStatus = iIns(iInspect.oInsStt)
                    Results.Results.Add(tvr)

                End If

            Next

            ' Marks the run done, so later calls return the cached value until ClearLinks runs.
            isComplete = True

            Return oLastResult
        End Function

        ''' <summary>
        ''' Resets this tool's cache and drawn flag, then resets each linked source in a way that
        ''' depends on the mode.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oLineTool Is Nothing = False Then
                ' Run mode clears results and recurses into the source's own links, while edit
                ' mode only marks the source for rerun and keeps its links.
                Select Case Mode
                    Case OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oLineTool.ClearLinks(Mode)
                    Case OperationMode.VsEditMode
                        'Referencing another tool that is referencing this tool would 
                        'call it's doItAgain.
                        oLineTool.isComplete = False
                End Select
            End If

            If oPointTool Is Nothing = False Then
                Select Case Mode
                    Case OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oPointTool.ClearLinks(Mode)
                    Case OperationMode.VsEditMode
                        'Referencing another tool that is referencing this tool would 
                        'call it's doItAgain.
                        oPointTool.isComplete = False
                End Select
            End If

        End Function

        ''' <summary>
        ''' Compares by reference, so if the same tool is linked as both the line and the point
        ''' source, both links are cleared.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oLineTool Then
                oLineTool = Nothing
            End If
            If vsTool Is oPointTool Then
                oPointTool = Nothing
            End If

        End Function

#End Region

    End Class

End Class
