' Defines two nested vision tools that share the same layout: typed properties read and write
' slots in small per-category arrays indexed by the nested enums. DisplayInfo links to a source
' tool through SourceToolName and builds a menu of that tool's results, six fixed entries plus any
' the source reports, so ResultToolInfo can store the chosen entry as a numeric code.
' PropertyQuery gives remote read and write access to a subset of the text and target settings by
' lowercase name. LightRecorder reports placement in world coordinates, recomputing them on each
' read from offsets held relative to the tool in oVt(0).
Option Strict Off
Option Explicit On
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports System.ComponentModel
Imports System.IO.File
Imports System.IO.Path

Partial Public Class Vs

    Partial Public Class DisplayInfo
        Implements IVisionTool

        ''' <summary>
        ''' Editing handles are not serialized, so InitTool must recreate them after a tool is
        ''' loaded and before they are drawn or hit-tested.
        ''' </summary>
        <NonSerialized()>
        Private oTopHandle As New GHandle
        <NonSerialized()>
        Private oLeftHandle As New GHandle
        <NonSerialized()>
        Private oRightHandle As New GHandle
        <NonSerialized()>
        Private oBottomHandle As New GHandle
        <NonSerialized()>
        Private oAngleHandle As New GHandleRotate

        <NonSerialized()>
        Private oIsDrawComplete As Boolean = False
        <NonSerialized()>
        Private oLastResult As Integer = 0
        ''' <summary>
        ''' Parallel caches filled by VsBuildTypeList: entry i of rListNames is the display name for
        ''' code rListIdx(i). Both are rebuilt on every ResultToolInfo access, so their contents
        ''' only hold until the next rebuild.
        ''' </summary>
        <NonSerialized()>
        Private rListNames(5) As String
        <NonSerialized()>
        Private rListIdx(5) As Integer

        ''' <summary>
        ''' Result container exposed through Results; InitTool replaces its list with an empty
        ''' ArrayList.
        ''' </summary>
        Private oResult As New ResultObject

        ''' <summary>
        ''' Placement values indexed by eAsize: world position, size and angle, plus offsets
        ''' relative to a source tool.
        ''' </summary>
        Private sSize(15) As Single
        ''' <summary>
        ''' Inspection values indexed by sInspect (Single) and iInspect (Integer).
        ''' </summary>
        Private sIns(10) As Single
        Private iIns(10) As Integer
        ''' <summary>
        ''' Operation settings: sOpr is indexed by sOperate and also by iOperate.oTargetType, iOpr
        ''' by iOperate. TargetDisplayType is therefore kept as a Single in slot 9 and
        ''' TargetDisplaySize in slot 4.
        ''' </summary>
        Private sOpr(10) As Single
        Private iOpr(10) As Integer

        ''' <summary>
        ''' Single slot for the source tool that LightRecorder positions are measured from; when it
        ''' is Nothing, positions are absolute and relative getters return 0.
        ''' </summary>
        Private oVt(0) As IVisionTool
        ''' <summary>
        ''' Text slots indexed by strOperate; only slot 0, the title, is used here.
        ''' </summary>
        Private oStr(10) As String
        ''' <summary>
        ''' One-element arrays holding the text color and font, so the values live in array slots
        ''' like the other settings.
        ''' </summary>
        Private TColor(0) As System.Drawing.Color
        Private tFont(0) As System.Drawing.Font

        ''' <summary>
        ''' Always stores the graphics object. A non-null Path means a real initialisation: fresh
        ''' handles and an empty result list. With Nothing, the existing handles and results stay as
        ''' they are. No value is returned, so VB returns 0.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj
            If Path Is Nothing Then
            Else
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate
                Results.Results = New ArrayList
            End If
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements IVisionTool.SaveTool
        End Function

        ''' <summary>
        ''' Hit test against the tool's current world rectangle; xPos and yPos are read through
        ''' their getters, so any linked-position recalculation happens first.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' The Try body cannot fail, so this always returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Dim result As Integer
            Try
                result = 0
            Catch ex As Exception
                result = 1
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Builds a copy with the constructor defaults and then overwrites each listed setting.
        ''' SourceToolName is assigned before the relative and absolute positions, so those
        ''' positions are applied after the copy is linked. Inspection status, results and the
        ''' selected result entry are not part of this list.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim newTool As New DisplayInfo(vsCamI, eGraphic)
            newTool.Name = Name
            newTool.angle = angle
            newTool.camera = camera
            newTool.DisplayMode = DisplayMode
            newTool.InspectLabel = InspectLabel
            newTool.InspectType = InspectType
            newTool.InspectMax = InspectMax
            newTool.InspectMin = InspectMin
            newTool.AngleOffset = AngleOffset
            newTool.xOffset = xOffset
            newTool.yOffset = yOffset
            newTool.maxResults = maxResults
            newTool.relAngle = relAngle
            newTool.SourceToolName = SourceToolName
            newTool.relXpos = relXpos
            newTool.relYpos = relYpos
            newTool.ShowResults = ShowResults
            newTool.toolShape = toolShape
            newTool.height = height
            newTool.width = width
            newTool.xPos = xPos
            newTool.yPos = yPos
            newTool.TargetDisplayType = TargetDisplayType
            newTool.TargetDisplaySize = TargetDisplaySize
            newTool.TextTitle = TextTitle
            newTool.TextSize = TextSize
            newTool.TextForceZeroAngle = TextForceZeroAngle
            newTool.TextColor = TextColor
            newTool.TextOutputType = TextOutputType
            Return newTool
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons
        End Function

        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton
        End Function

        ''' <summary>
        ''' Remote access keyed by exact lowercase names. Reads return text forms, and writes parse
        ''' Value. A parse failure from CBool, CInt or CSng is raised out of this method rather than
        ''' returned as an error code. Any unknown name returns InvalidProperty and changes nothing.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements IVisionTool.PropertyQuery
            Dim result As PVCOMM.VisionServer.ErrorCodes = PVCOMM.VisionServer.ErrorCodes.NoError
            Select Case Name
                Case "texttitle"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        Value = TextTitle
                    Else
                        TextTitle = Value
                    End If
                Case "textforcezeroangle"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        ' The read gives "True" or "False", and CBool on write accepts those words
                        ' or numeric text, where any nonzero number is True.
                        Value = CStr(TextForceZeroAngle)
                    Else
                        TextForceZeroAngle = CBool(Value)
                    End If
                Case "textsize"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        Value = CStr(TextSize)
                    Else
                        TextSize = CInt(Value)
                    End If
                Case "targetdisplaysize"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        Value = CStr(TargetDisplaySize)
                    Else
                        TargetDisplaySize = CSng(Value)
                    End If
                Case "textcolor"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        ' Color.ToString produces text such as "Color [Red]", which is not the
                        ' lowercase form that a write accepts.
                        Value = TextColor.ToString()
                    Else
                        ' Accepts only the lowercase names listed; "Red" with a capital letter
                        ' falls to Case Else.
                        Select Case Value
                            Case "red"
                                TextColor = System.Drawing.Color.Red
                            Case "green"
                                TextColor = System.Drawing.Color.Green
                            Case "blue"
                                TextColor = System.Drawing.Color.Blue
                            Case "lightgreen"
                                TextColor = System.Drawing.Color.LightGreen
                            Case "lightblue"
                                TextColor = System.Drawing.Color.LightBlue
                            Case "yellow"
                                TextColor = System.Drawing.Color.Yellow
                            Case "orange"
                                TextColor = System.Drawing.Color.Orange
                            Case "black"
                                TextColor = System.Drawing.Color.Black
                            Case "white"
                                TextColor = System.Drawing.Color.White
                            Case "gray"
                                TextColor = System.Drawing.Color.Gray
                            Case "lightgray"
                                TextColor = System.Drawing.Color.LightGray
                            ' An unrecognised color name still changes the setting, to black, and
                            ' reports InvalidValue.
                            Case Else
                                TextColor = System.Drawing.Color.Black
                                result = PVCOMM.VisionServer.ErrorCodes.InvalidValue
                        End Select
                    End If
                Case "targetdisplaytype"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.Read Then
                        ' The read returns the enum member name in upper case ("CIRCLE"), while
                        ' writes expect lowercase. An unrecognised write value leaves the type
                        ' unchanged and still returns NoError.
                        Value = TargetDisplayType.ToString()
                    ElseIf Value = "circle" Then
                        TargetDisplayType = TargetType.CIRCLE
                    ElseIf Value = "square" Then
                        TargetDisplayType = TargetType.SQUARE
                    ElseIf Value = "none" Then
                        TargetDisplayType = TargetType.NONE
                    End If
                Case Else
                    result = PVCOMM.VisionServer.ErrorCodes.InvalidProperty
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Reports no result entries of its own: the ByRef arrays are left as passed and 0 is
        ''' returned.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
        End Function

        <DefaultValue(""), Category("3. Operation"), TypeConverter(GetType(ToolList)), Description("Select a tool name from the defined vision tools.")>
        Public Property SourceToolName() As String
            Get
                ' With no linked tool, the property grid shows "NONE".
                If oRelTool Is Nothing Then
                    Return "NONE"
                End If
                Dim relTool As IVisionTool = oRelTool
                Return vsGetPropertyName(relTool)
            End Get
            Set(ByVal value As String)
                ' Unlinks first, so a value that matches no tool, or a link refused as circular,
                ' leaves this tool unlinked. The changed-link flag is raised in every case.
                oRelTool = Nothing
                vsSelectedRelChanged = True
                Dim vsTool As IVisionTool
                Dim oldAngle, oldX, oldY As Double
                For Each vsTool In vsToolList
                    ' The first tool whose property name matches wins; later duplicates are
                    ' ignored.
                    If vsGetPropertyName(vsTool) = value Then
                        ' Refuses a source whose chain leads back to this tool, shows a message
                        ' and returns with the tool already unlinked.
                        If vsCheckCircularLink(vsTool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Return
                        End If
                        ' Captures the position and angle before the link changes, then writes
                        ' them back through the setters once oRelTool points at the new source.
                        ' Relative offsets are then derived for that source while the on-screen
                        ' placement is kept.
                        oldX = xPos
                        oldY = yPos
                        oldAngle = angle
                        oRelTool = vsTool
                        xPos = oldX
                        yPos = oldY
                        angle = oldAngle
                        ' Re-places the angle handle from the restored xPos and yPos.
                        setToolHandles()
                        Return
                    End If
                Next
            End Set
        End Property

        <TypeConverter(GetType(ToolResultNames)), Description("Select a result item from tool to display."), DefaultValue(""), Category("3. Operation")>
        Public Property ResultToolInfo() As String
            Get
                ' Guards against a deserialized instance whose text array was never allocated.
                If oStr Is Nothing Then
                    Return "UNKNOWN"
                End If
                Dim i As Integer
                Try
                    ' Rebuilds the list each time so it reflects the current source tool. Example:
                    ' the stored code -1 matches entry 0 and reads back "NONE", which is the
                    ' constructor's default.
                    VsBuildTypeList()
                    For i = 0 To rListNames.Length - 1
                        ' A code missing from the list, for example one belonging to a tool that
                        ' is no longer linked, falls through to "UNKNOWN".
                        If iOpr(iOperate.oResultTypeIndex) = rListIdx(i) Then
                            Return rListNames(i)
                        End If
                    Next
                    ' Any exception while the list is built or searched, such as an index array
                    ' shorter than its name array, is also shown as "UNKNOWN".
                    Return "UNKNOWN"
                Catch ex As Exception
                    Return "UNKNOWN"
                End Try
            End Get
            Set(ByVal value As String)
                Dim i As Integer
                Try
                    ' The name match ignores case ("resultxpos" selects code -4). A name not in
                    ' the list leaves the stored code unchanged, and errors are swallowed.
                    VsBuildTypeList()
                    For i = 0 To rListNames.Length - 1
                        If value.ToLower() = rListNames(i).ToLower() Then
                            iOpr(iOperate.oResultTypeIndex) = rListIdx(i)
                            Return
                        End If
                    Next
                Catch ex As Exception
                End Try
            End Set
        End Property

        <Description("Text Label used for custom labels '|' = line terminator"), Category("3. Operation"), DefaultValue("")>
        Public Property TextTitle() As String
            Get
                ' The title may contain '|' characters as line breaks; it is stored unchanged.
                Return oStr(strOperate.oTextLabel)
            End Get
            Set(ByVal value As String)
                oStr(strOperate.oTextLabel) = value
            End Set
        End Property

        <Category("3. Operation"), Description("Display Name Result Type"), DefaultValue("")>
        Public Property EnableResultName() As Boolean
            Get
                ' Stored as an Integer flag: any nonzero value reads as True, and CInt(True)
                ' writes -1, not 1.
                Return CBool(iOpr(iOperate.oResultShowType))
            End Get
            Set(ByVal value As Boolean)
                iOpr(iOperate.oResultShowType) = CInt(value)
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(""), Description("Text Forground Color")>
        Public Property TextColor() As System.Drawing.Color
            Get
                Return TColor(0)
            End Get
            Set(ByVal value As System.Drawing.Color)
                TColor(0) = value
            End Set
        End Property

        <DefaultValue(""), Description("Text Size"), Category("3. Operation")>
        Public Property TextSize() As Integer
            Get
                Return iOpr(iOperate.oResultFontSize)
            End Get
            Set(ByVal value As Integer)
                iOpr(iOperate.oResultFontSize) = value
            End Set
        End Property

        <DefaultValue(""), Category("3. Operation"), Description("Text Output Type")>
        Public Property TextOutputType() As ResultOutputType
            Get
                ' The enum is stored as its integer value: FORMAT_INTEGER is 0 and FORMAT_REAL is
                ' 1.
                Return CType(iOpr(iOperate.oResultOutputType), ResultOutputType)
            End Get
            Set(ByVal value As ResultOutputType)
                iOpr(iOperate.oResultOutputType) = value
            End Set
        End Property

        <Category("3. Operation"), Description("Text Zero Angle"), DefaultValue("")>
        Public Property TextForceZeroAngle() As Boolean
            Get
                Return CBool(iOpr(iOperate.oResultTextZeroAngle))
            End Get
            Set(ByVal value As Boolean)
                ' True is stored as -1, so reads in PropertyQuery return "True" for any nonzero
                ' slot.
                iOpr(iOperate.oResultTextZeroAngle) = CInt(value)
            End Set
        End Property

        <Browsable(False), Category("3A. Advanced Operation"), Description("Target Type"), DefaultValue(0)>
        Public Property TargetDisplayType() As TargetType
            Get
                ' Round-trips the enum through a Single slot; the values 0 to 2 convert back
                ' exactly.
                Return CType(sOpr(iOperate.oTargetType), TargetType)
            End Get
            Set(ByVal value As TargetType)
                sOpr(iOperate.oTargetType) = value
            End Set
        End Property

        <Description("Target Size"), DefaultValue(0), Browsable(False), Category("3A. Advanced Operation")>
        Public Property TargetDisplaySize() As Single
            Get
                Return sOpr(sOperate.sTargetSize)
            End Get
            Set(ByVal value As Single)
                sOpr(sOperate.sTargetSize) = value
            End Set
        End Property

        <Browsable(False), Description("Inspect Type"), Category("4. Inspection Settings"), DefaultValue(0)>
        Public Property InspectType() As FFInspectType
            Get
                Return CType(iIns(iInspect.oInsType), FFInspectType)
            End Get
            Set(ByVal value As FFInspectType)
                iIns(iInspect.oInsType) = value
            End Set
        End Property

        <DefaultValue(0), Description("Inspect Label Type"), Category("4. Inspection Settings"), Browsable(False)>
        Public Property InspectLabel() As InspectLabelType
            Get
                Return CType(iIns(iInspect.oInsLabelType), InspectLabelType)
            End Get
            Set(ByVal value As InspectLabelType)
                iIns(iInspect.oInsLabelType) = value
            End Set
        End Property

        <Browsable(False), Description("Inspect Status"), DefaultValue(0), Category("4. Inspection Settings")>
        Public ReadOnly Property InspectPassed() As String
            Get
                ' A type of 0 (NONE) means no inspection is configured, so the status slot is not
                ' consulted.
                If iIns(iInspect.oInsType) = 0 Then
                    Return "N/A"
                End If
                ' A status slot of 0 means pass; any other value means fail.
                If iIns(iInspect.oInsStt) = 0 Then
                    Return "Pass"
                End If
                Return "Fail"
            End Get
        End Property

        <Category("4. Inspection Settings"), Browsable(False), DefaultValue(0), Description("Inspect Actual Result")>
        Public ReadOnly Property InspectActual() As String
            Get
                ' Converted with CStr, so formatting follows the current culture.
                Return CStr(sIns(sInspect.oInsActual))
            End Get
        End Property

        <Browsable(False), Description("Select Result"), DefaultValue(0), Category("5. Results Settings")>
        Public Property ResultSelect() As Integer
            Get
                ' Selection, positions, angle and count are all forwarded to the shared
                ' ResultObject.
                Return Results.ResultSelect
            End Get
            Set(ByVal value As Integer)
                Results.ResultSelect = value
            End Set
        End Property

        <Description("X position of selected result"), Category("6. Results"), DefaultValue(0)>
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), DefaultValue(0), Description("Y position of selected result")>
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <DefaultValue(0), Category("6. Results"), Description("Angle of selected result")>
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Browsable(False), Description("Number of results available"), Category("6. Results"), DefaultValue(0)>
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <Description("Tool display mode"), Browsable(False), DefaultValue(0), Category("Display")>
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Display mode is not kept: the getter returns the enum's default value (0) and
                ' the setter discards its input.
                Return Nothing
            End Get
            Set(ByVal value As ObmeRel.DisplayMode)
            End Set
        End Property

        ''' <summary>
        ''' Sets defaults through the typed properties so each lands in its array slot. The camera
        ''' number comes from the shared vsCamNum, and the result type code -1 corresponds to the
        ''' "NONE" menu entry.
        ''' </summary>
        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As System.Drawing.Graphics)
            iOpr(iOperate.oCamera) = vsCamNum
            iOpr(iOperate.oShowResults) = 0
            eGraphic = Graphics
            TargetDisplayType = TargetType.NONE
            ' The default marker size scales with the frame. Example: a 640-pixel-wide frame gives
            ' 640 / 20 = 32.
            TargetDisplaySize = vsFrameWidth / 20
            TextTitle = ""
            TextSize = 10
            TextColor = System.Drawing.Color.Black
            TextOutputType = ResultOutputType.FORMAT_INTEGER
            iOpr(iOperate.oResultTypeIndex) = -1
        End Sub

        ''' <summary>
        ''' Places only the rotation handle, at the tool's y position and to the right of xPos. The
        ''' other four handles are not moved here.
        ''' </summary>
        Private Sub setToolHandles()
            Dim pixelPos(1) As Double
            Dim mmPerPixel(1) As Double
            pixelPos(0) = 0
            pixelPos(1) = 0
            ' Uses the scale at pixel (0,0) as a single calibration for the whole frame.
            vsCamI.MMPerPixel(pixelPos, mmPerPixel)
            ' Converts a pixel offset to calibrated units. Example: a 1200-pixel frame gives 1200
            ' / 6 - 20 = 180 pixels, and at 0.05 mm per pixel the handle sits 9 units right of
            ' xPos.
            Dim handleOffset As Single = (vsFrameWidth / 6 - 20) * mmPerPixel(0)
            oAngleHandle.XPos = xPos + handleOffset
            oAngleHandle.YPos = yPos
        End Sub

        ''' <summary>
        ''' Sets the actual value to 0 and leaves InspectionResult as passed in; the error box can
        ''' only come from the assignment.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                sIns(sInspect.oInsActual) = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        Private Sub SetToolGraphics(ByVal oMode As OperationMode, ByVal Index As Integer)
        End Sub

        ''' <summary>
        ''' Resets both arrays to the six fixed entries, whose codes run from -1 down to -6 so they
        ''' cannot clash with non-negative codes from a source tool. The source tool's own result
        ''' names are then appended after them.
        ''' </summary>
        Public Sub VsBuildTypeList()
            ReDim rListNames(5)
            ReDim rListIdx(5)
            Dim relTool As IVisionTool = oRelTool
            rListNames(0) = "NONE"
            rListIdx(0) = -1
            rListNames(1) = "InspectPassed"
            rListIdx(1) = -2
            rListNames(2) = "InspectActual"
            rListIdx(2) = -3
            rListNames(3) = "ResultXPos"
            rListIdx(3) = -4
            rListNames(4) = "ResultYPos"
            rListIdx(4) = -5
            rListNames(5) = "ResultAngle"
            rListIdx(5) = -6
            Dim toolIdx() As Integer
            Dim toolNames() As String = Nothing
            toolIdx = Nothing
            ' Without a source tool, the menu holds only the six fixed entries.
            If Not relTool Is Nothing Then
                If Not relTool Is Nothing Then
                    relTool.GetResultList(toolNames, toolIdx)
                End If
                ' The arrays grow with ReDim Preserve, which keeps the fixed entries. Example: a
                ' source reporting two results gives arrays of length 8, and the source's entries
                ' fill slots 6 and 7.
                If Not toolNames Is Nothing Then
                    Dim i As Integer
                    Dim baseCount As Integer = rListNames.Length
                    ReDim Preserve rListNames(baseCount - 1 + toolNames.Length)
                    ' Each array is sized from its own source, but the loop runs over toolNames,
                    ' so toolIdx needs at least as many entries as toolNames.
                    ReDim Preserve rListIdx(baseCount - 1 + toolIdx.Length)
                    For i = 0 To toolNames.Length - 1
                        rListNames(baseCount + i) = toolNames(i)
                        rListIdx(baseCount + i) = toolIdx(i)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only NONE is defined; InspectPassed treats that value as no inspection configured.
        ''' </summary>
        Public Enum FFInspectType As Integer
            NONE = 0
        End Enum

        Public Enum ResultIndex As Integer
            none = 0
        End Enum

        Public Enum ResultOutputType As Integer
            FORMAT_INTEGER = 0
            FORMAT_REAL = 1
        End Enum

        ''' <summary>
        ''' Stored in sOpr through TargetDisplayType; PropertyQuery maps the text "none", "square"
        ''' and "circle" to these values.
        ''' </summary>
        Public Enum TargetType As Integer
            NONE = 0
            SQUARE = 1
            CIRCLE = 2
        End Enum

        ''' <summary>
        ''' Slot numbers in sSize. World values (0 to 4) are cached copies, while the relative slots
        ''' (5 to 7) hold the offsets from the source tool.
        ''' </summary>
        Public Enum eAsize As Integer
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

        Public Enum iInspect As Integer
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' Slot numbers in iOpr. Slot 6 is not named, and oTargetType is also used as an index into
        ''' sOpr.
        ''' </summary>
        Public Enum iOperate As Integer
            oCamera = 0
            oResultTypeIndex = 1
            oResultShowType = 2
            oResultFontSize = 3
            oResultTextZeroAngle = 4
            oResultOutputType = 5
            oShowResults = 7
            oMaxResults = 8
            oTargetType = 9
        End Enum

        Public Enum sInspect As Integer
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        ''' <summary>
        ''' Slot 4 of sOpr holds the target size; slot 9 of the same array holds the target type.
        ''' </summary>
        Public Enum sOperate As Integer
            sTargetSize = 4
        End Enum

        Public Enum strOperate As Integer
            oTextLabel = 0
        End Enum
    End Class

    <Serializable()> Partial Public Class LightRecorder
        Implements IVisionTool

        <NonSerialized()>
        Private trec As vbVsToolRect
        <NonSerialized()>
        Private pixelWindow As CountPixels
        <NonSerialized()>
        Private eGraphic As System.Drawing.Graphics

        <NonSerialized()>
        Private oIsComplete As Boolean
        <NonSerialized()>
        Private oButtonNames As String()
        <NonSerialized()>
        Private oButtonEnabled As Boolean()

        ''' <summary>
        ''' Backing store for Name.
        ''' </summary>
        Private ToolName As String  'Name given to the vision tool

        <Browsable(False), Description("Tool Shape")>
        Public Property toolShape As Shape Implements IVisionTool.toolShape
            Get
                ' Always reports a rectangle; assignments are ignored.
                Return Shape.Rectangle
            End Get
            Set(value As Shape)

            End Set
        End Property
        ''' <summary>
        ''' Execution flag that is not serialized, so a loaded tool starts as not complete.
        ''' </summary>
        <Browsable(False), Description("Vision tool has been executed"), Category("Status"), DefaultValue(0)> Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property


        ''' <summary>
        ''' The handle getters return the shared handle objects themselves, so callers move them in
        ''' place.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        <Browsable(False)> Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property

        <Description("Vision Tool Name"), Category("1. Identity"), DefaultValue(0)>
        Public Property Name() As String Implements IVisionTool.Name
            Get

                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property

        <Browsable(True), DefaultValue(0), Category("1. Identity"), Description("Vision Tool Type")>
        Public ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                ' The type is fixed and cannot be set.
                Return ToolType.VsLightRecorder
            End Get
        End Property

        <Description("Width of Tool"), DefaultValue(0), Category("2. Placement / Size")>
        Public Property width() As Single Implements IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                ' After a size change, the handles and the derived coordinates are refreshed
                ' through setToolHandles and SetXY.
                sSize(eAsize.oWidth) = Value
                setToolHandles()
                SetXY()
            End Set
        End Property

        <Description("Height of Tool"), DefaultValue(0), Category("2. Placement / Size")>
        Public Property height() As Single Implements IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
                SetXY()
            End Set
        End Property

        <Description("X Position"), DefaultValue(0), Category("2. Placement / Size")>
        Public Property xPos() As Single Implements IVisionTool.xPos
            Get
                ' When linked, every read recomputes the world position from the stored relative
                ' offsets and caches both X and Y in sSize. Reading xPos therefore also refreshes
                ' the value yPos would return when unlinked.
                If Not oVt(0) Is Nothing Then
                    Dim vCoord As New System.Drawing.PointF
                    vCoord = vsGetWorldPosition(oVt(0), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = vCoord.X
                    sSize(eAsize.oYpos) = vCoord.Y
                    Return vCoord.X
                Else
                    Return sSize(eAsize.oXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Stores the new world X, then derives fresh relative offsets from the current
                ' world X and Y. This runs even when oVt(0) is Nothing.
                sSize(eAsize.oXpos) = Value
                Dim oPointF As New System.Drawing.PointF
                oPointF = vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = oPointF.X
                sSize(eAsize.oRelYpos) = oPointF.Y
                setToolHandles()
                SetXY()
            End Set
        End Property

        <Description("Y Position"), DefaultValue(0), Category("2. Placement / Size")>
        Public Property yPos() As Single Implements IVisionTool.yPos
            Get
                If Not oVt(0) Is Nothing Then
                    Dim vCoord As New System.Drawing.PointF
                    vCoord = vsGetWorldPosition(oVt(0), sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oYpos) = vCoord.Y
                    sSize(eAsize.oXpos) = vCoord.X
                    Return vCoord.Y
                Else
                    Return sSize(eAsize.oYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Mirrors the xPos setter: the new world Y is stored and both relative offsets are
                ' recomputed from the stored world pair.
                sSize(eAsize.oYpos) = Value
                Dim oPointF As New System.Drawing.PointF
                oPointF = vsGetRelativePosition(oVt(0), sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = oPointF.X
                sSize(eAsize.oRelYpos) = oPointF.Y
                setToolHandles()
                SetXY()
            End Set
        End Property

        <Description("Relative Y Position"), DefaultValue(0), Category("2. Placement / Size"), Browsable(False)>
        Public Property relYpos() As Single Implements IVisionTool.relYpos
            Get
                ' With no source tool, the relative values read as 0 whatever is stored.
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(eAsize.oRelYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Without a source tool, the relative Y offset is forced to 0, whereas relXpos and
                ' relAngle store the given value either way.
                If oVt(0) Is Nothing Then
                    sSize(eAsize.oRelYpos) = 0
                Else
                    sSize(eAsize.oRelYpos) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Description("Relative X Position"), Browsable(False), Category("2. Placement / Size"), DefaultValue(0)>
        Public Property relXpos() As Single Implements IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(eAsize.oRelXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(eAsize.oRelXpos) = Value
                Else
                    sSize(eAsize.oRelXpos) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <DefaultValue(0), Browsable(False), Category("2. Placement / Size"), Description("Relative Angle")>
        Public Property relAngle() As Single Implements IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(eAsize.oRelAngle)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(eAsize.oRelAngle) = Value
                Else
                    sSize(eAsize.oRelAngle) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Browsable(False), Category("2. Placement / Size"), Description("Angle"), DefaultValue(0)>
        Public Property angle() As Single Implements IVisionTool.angle
            Get
                ' When linked, the world angle is the source's angle combined with the stored
                ' relative angle, and it is cached in sSize before being returned.
                If Not oVt(0) Is Nothing Then
                    sSize(eAsize.oAngle) = vsGetTotalAngle(oVt(0), sSize(eAsize.oRelAngle))
                End If
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                ' When linked, the world angle is converted into an offset from the source, so a
                ' later change to the source's angle carries this tool with it.
                If Not oVt(0) Is Nothing Then
                    sSize(eAsize.oRelAngle) = vsGetRelativeAngle(oVt(0), Value)
                End If
                ' The world angle is always cached, so the unlinked getter returns exactly the
                ' value that was set.
                sSize(eAsize.oAngle) = Value
                setToolHandles()
            End Set
        End Property
    End Class
End Class
