' Defines the inspection codes and array slot indexes used by vision tools, and a rectangular
' display tool that can be placed relative to a reference tool. Each setting lives in a fixed slot
' of the sSize, sIns, iIns or iOpr arrays, and the InspectList enums name those slots, so the
' property getters and setters read and write fixed positions. DisplayInfo.Doit runs its reference
' tool first, turns each reference result into a world position and angle, runs InspectionTest and
' collects VisionResult entries. The isComplete flag makes repeat calls return the cached code
' until ClearLinks resets it. Draw and DrawResults then paint the rotated tool rectangle, the
' targets and the text labels from those results, and oIsDrawComplete stops them from repainting.
Option Strict Off

Imports System.Collections
Imports System.Drawing.Drawing2D
Imports ObmeRel
Imports System.Runtime.InteropServices


Partial Public Class Vs

    Partial Public Class InspectList
        Implements ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Method executed to check inspection result for vision sub-tool
        ''' </summary>
        ''' <param name="InspectionResult">-1=Error, 0=Inspection Pass, 1=Inspection Fail</param>
        ''' <remarks>Called by the Doit method</remarks>

        Private Sub InspectionTest(ByRef InspectionResult As Integer)

            ' Every exit from this block, including Exit Try and the Catch, falls through to the
            ' store after End Try, so the status slot is written whatever happens inside.
            Try

                ' Holds the computed actual value; only the INSPECT_MAX_PIXEL branch gives it a
                ' value other than 0.
                Dim tempActual As Single

                ' The actual value is reset to 0 and the evaluation text to N/A before the type is
                ' checked, so a type whose branch writes nothing shows these defaults rather than
                ' the values left by the previous run.
                sIns(CSng(sInspect.oInsActual)) = 0
                oInspectEval = "N/A"

                ' INSPECT_MAX_BLOB has an empty branch: InspectionResult keeps whatever value the
                ' caller passed in, and the defaults set above remain.
                Select Case InspectType

                    Case FInspectType.INSPECT_MAX_BLOB

                    Case FInspectType.INSPECT_MAX_PIXEL

                        ' Both source tools must be linked; a missing one marks the inspection as
                        ' an error (-1), and Exit Try skips straight to storing that status.
                        If oInsSources(CInt(rSource.vSource02)) Is Nothing Then
                            InspectionResult = -1
                            Exit Try
                        End If

                        ' Checked separately from the first source, so either missing link gives
                        ' -1 before any subtraction is attempted.
                        If oInsSources(CInt(rSource.vSource03)) Is Nothing Then
                            InspectionResult = -1
                            Exit Try
                        End If

                        ' Actual = first source minus second source, each read from that tool's
                        ' currently selected result. Example: 120 - 45 gives 75, which is stored
                        ' as the actual value. InspectionResult is not assigned on this path, so
                        ' it keeps the value passed in.
                        tempActual = CSng(oInsSources(CInt(rSource.vSource02)).Results.ResultSelected().InspectActual -
                            (oInsSources(CInt(rSource.vSource03)).Results.ResultSelected().InspectActual))

                        sIns(CSng(sInspect.oInsActual)) = tempActual

                        ' Builds a readable form of the subtraction for display, e.g. "(120) -
                        ' (45)" for the example above.
                        oInspectEval = "(" & CStr(oInsSources(CInt(rSource.vSource02)).Results.ResultSelected().InspectActual) & ") - (" &
                        CStr(oInsSources(CInt(rSource.vSource03)).Results.ResultSelected().InspectActual) & ")"

                    ' NONE forces a pass (0) with a zero actual and a text saying that no
                    ' inspection was chosen.
                    Case FInspectType.NONE

                        InspectionResult = 0
                        tempActual = 0
                        oInspectEval = "No Inspection Selected"


                End Select

            Catch ex As Exception

                ' Any exception shows a modal error box and turns the status into -1 (error); the
                ' store after the Try still runs.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                InspectionResult = -1

            End Try

            ' Written after the Try so the status slot matches this call. When the caller passes
            ' iIns(oInsStt) ByRef, as Doit does, the slot already holds the value and this store
            ' repeats it.
            iIns(CInt(iInspect.oInsStt)) = InspectionResult


        End Sub

        ''' <summary>
        ''' Selects the calculation InspectionTest performs; InspectType holds one of these numeric
        ''' values.
        ''' </summary>
        Public Enum FInspectType
            NONE = 0                                'Nothing ...
            INSPECT_MAX_BLOB = 1                    'inspect the max blob
            INSPECT_MAX_PIXEL = 2                   'inspect the max pixel count
        End Enum

        ''' <summary>
        ''' Result slot layout: entries 0 to 11 hold the pass flags of sources 1 to 12, and entries
        ''' 12 to 23 hold their values. A source's value slot is therefore its pass slot plus 12;
        ''' source 3 has pass slot 2 and value slot 14.
        ''' </summary>
        Public Enum ResultIndex
            iResultSource1Pass = 0
            iResultSource2Pass = 1
            iResultSource3Pass = 2
            iResultSource4Pass = 3
            iResultSource5Pass = 4
            iResultSource6Pass = 5
            iResultSource7Pass = 6
            iResultSource8Pass = 7
            iResultSource9Pass = 8
            iResultSource10Pass = 9
            iResultSource11Pass = 10
            iResultSource12Pass = 11
            iResultSource1Value = 12
            iResultSource2Value = 13
            iResultSource3Value = 14
            iResultSource4Value = 15
            iResultSource5Value = 16
            iResultSource6Value = 17
            iResultSource7Value = 18
            iResultSource8Value = 19
            iResultSource9Value = 20
            iResultSource10Value = 21
            iResultSource11Value = 22
            iResultSource12Value = 23
        End Enum

        Public Enum bOperate
            none = 0
        End Enum

        ''' <summary>
        ''' Positions in the sSize Single array. DisplayInfo's geometry and offset properties use
        ''' these members, converted to numbers, as indexes. The absolute slots (0 to 4) and the
        ''' relative slots (5 to 7) are kept in step by xPos, yPos and angle.
        ''' </summary>
        Public Enum eAsize

            ''' <summary>
            ''' X position of Tool
            ''' </summary>
            oXpos = 0

            ''' <summary>
            ''' Y position of Tool
            ''' </summary>
            oYpos = 1

            ''' <summary>
            ''' Width of Tool
            ''' </summary>
            oWidth = 2

            ''' <summary>
            ''' Height of Tool
            ''' </summary>
            oHeight = 3

            ''' <summary>
            ''' Angle of Tool
            ''' </summary>
            oAngle = 4

            ''' <summary>
            ''' X offset from Relative tool
            ''' </summary>
            oRelXpos = 5

            ''' <summary>
            ''' Y offset from Relative tool
            ''' </summary>
            oRelYpos = 6

            ''' <summary>
            ''' Angle offset from Relative tool
            ''' </summary>
            oRelAngle = 7

            ''' <summary>
            ''' X Offset applied to result
            ''' </summary>
            oXoffset = 8

            ''' <summary>
            ''' Y Offset applied to result
            ''' </summary>
            oYoffset = 9

            ''' <summary>
            ''' Angle offset applied to result
            ''' </summary>
            oAngleOffset = 10
        End Enum

        ''' <summary>
        ''' Positions in the iIns Integer array. Doit resets and reads slot oInsStt (2) for the
        ''' inspection status, and checks slot oInsMode (0) to decide whether failed results are
        ''' still reported.
        ''' </summary>
        Public Enum iInspect

            'type of this inspect
            oInsMode = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' Positions in the iOpr Integer array. The numbers have gaps (2 to 4 and 9 have no name),
        ''' so each member is a fixed position rather than part of a dense sequence. DrawResults
        ''' reads slot 1 (oOperationMode) as the result-type code it matches against iResultType.
        ''' </summary>
        Public Enum iOperate

            ''' <summary>
            ''' Camera channel that image is grabbed from corresponding to edge board
            ''' </summary>
            oCamera = 0

            ''' <summary>
            ''' Current search type being performed
            ''' </summary>
            oOperationMode = 1

            ''' <summary>
            ''' OffsetMode for results
            ''' </summary>
            oResultMode = 5

            ''' <summary>
            ''' Flag to control results visualization
            ''' </summary>
            oShowResults = 6

            oMaxResults = 7

            ''' <summary>
            ''' Flag to control when tool handles are displayed
            ''' </summary>
            oShowTools = 8

            ''' <summary>
            ''' Operation mode to determine which search is applied to the image
            ''' </summary>
            oToolMode = 10
        End Enum

        ''' <summary>
        ''' Negative codes stored in iOpr(1) that make DrawResults print a special value. Any value
        ''' of 0 or more is used instead as an index into the reference result's sData. NONE (-1)
        ''' appends nothing.
        ''' </summary>
        Public Enum iResultType
            NONE = -1
            ''' <summary>
            ''' Inspect pass result
            ''' </summary>
            Inspect_Passed = -2

            ''' <summary>
            ''' Inspect fail result
            ''' </summary>
            Inspect_Failed = -3

            ''' <summary>
            ''' X Position Result
            ''' </summary>
            Result_X_Pos = -4

            ''' <summary>
            ''' Y Position Result
            ''' </summary>
            Result_Y_Pos = -5

            ''' <summary>
            ''' Angle result
            ''' </summary>
            Result_Angle = -6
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
            ''' <summary>
            ''' Named tool
            ''' </summary>
            ToolName = 0

            ''' <summary>
            ''' Name of the inspection 
            ''' </summary>
            InspectName = 1
        End Enum

        ''' <summary>
        ''' Zero-based indexes into oInsSources: vSource01 is slot 0, so InspectionTest's vSource02
        ''' and vSource03 address slots 1 and 2.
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
        ''' Positions in the sIns Single array. InspectMin and InspectMax use slots 0 and 1, and
        ''' InspectionTest writes the computed actual into slot 2.
        ''' </summary>
        Public Enum sInspect
            ''' <summary>
            ''' Inspection Minimum value
            ''' </summary>
            oInsMin = 0

            ''' <summary>
            ''' Inspection Maximum value
            ''' </summary>
            oInsMax = 1

            ''' <summary>
            ''' Inspection Actual value
            ''' </summary>
            oInsActual = 2
        End Enum

        Public Enum sOperate
            none = 0
        End Enum
    End Class


    <Serializable()> Partial Public Class DisplayInfo
        Implements ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' The NonSerialized fields are skipped during serialization. A deserialized instance
        ''' therefore starts with eGraphic set to Nothing and oIsComplete set to False, so its first
        ''' Doit runs in full.
        ''' </summary>
        <NonSerialized()> Private trec As vbVsToolRect
        ''' <summary>
        ''' Draw and DrawResults paint onto this surface. It must be assigned before either is
        ''' called, because neither method checks it.
        ''' </summary>
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics
        ''' <summary>
        ''' Cache flag for Doit: while it is True, Doit returns oLastResult without running the
        ''' reference tool or the inspection.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean


        Private ObjectName As String
        ''' <summary>
        ''' Reference tool that this one is positioned against. When it is set, position and angle
        ''' are derived from it and Doit runs it first. If it points to this same object, Doit
        ''' returns 0 at once.
        ''' </summary>
        Public oRelTool As ObmeRelInterface.IVisionTool

        <ComponentModel.Browsable(False)> _
        <ComponentModel.Description("Tool Shape")> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                ' Always reports a rectangle; the setter discards the value, so the shape cannot
                ' change.
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property

        ''' <summary>
        ''' True if the tool has been run or is complete
        ''' </summary>
        ''' <value>Assigned after tool processes results.</value>
        <ComponentModel.Category("Status")> _
        <ComponentModel.Browsable(False)> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Vision tool has been executed")> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                ' Set to True at the end of Doit and back to False by ClearLinks.
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' Return graphic handle representing the top of the tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                ' The handle objects are returned as stored, without recalculation; the geometry
                ' setters call setToolHandles after each change.
                Return oTopHandle
            End Get
        End Property
        ''' <summary>
        ''' Return Graphic handle representing the bottom of the tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property
        ''' <summary>
        ''' Return Graphic handle representing the left of the tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        ''' <summary>
        ''' Return Graphic handle representing the right of the tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        ''' <summary>
        ''' Return Graphic handle representing the angle of the tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ''' <summary>
        ''' Returns the property object from the IVisionTool interface
        ''' </summary>
        ''' <value>Returns the class object</value>
        <ComponentModel.Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Text to represent each instance of a tool: i.e. Tool1+Result
        ''' </summary>
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Category("1. Identity")> _
        <ComponentModel.Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ObjectName
            End Get
            Set(ByVal value As String)
                ObjectName = value
            End Set

        End Property

        <ComponentModel.Category("1. Identity")> _
        <ComponentModel.Description("Vision Tool Type")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Browsable(True)> Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                ' Reports the text tool type for every instance, whatever its settings.
                Return ObmeRelInterface.ToolType.VsText
            End Get
        End Property

        ''' <summary>
        ''' Tool width from editor
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.Browsable(False)> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Width of Tool")> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                ' Width and height are plain stored values in sSize; unlike xPos, they do not
                ' depend on the reference tool.
                Return sSize(CSng(Vs.InspectList.eAsize.oWidth))
            End Get
            Set(ByVal Value As Single)
                sSize(CSng(Vs.InspectList.eAsize.oWidth)) = Value
                ' setToolHandles runs after the slot is written, so it sees the new width.
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Height of tool from editor
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Height of Tool")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(CSng(Vs.InspectList.eAsize.oHeight))
            End Get
            Set(ByVal Value As Single)
                sSize(CSng(Vs.InspectList.eAsize.oHeight)) = Value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' X Position of Tool
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("X Position")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                ' With a reference tool, the stored absolute position is not used as is. It is
                ' recomputed from the relative offsets on every read, and both the X and Y slots
                ' are refreshed, so a later yPos read or setter sees a consistent pair.
                If (oRelTool IsNot Nothing) Then
                    Dim oPointTemp As New PointF
                    oPointTemp = vsGetWorldPosition(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oRelXpos)), sSize(CSng(Vs.InspectList.eAsize.oRelYpos)))
                    sSize(CSng(Vs.InspectList.eAsize.oXpos)) = oPointTemp.X
                    sSize(CSng(Vs.InspectList.eAsize.oYpos)) = oPointTemp.Y
                    Return oPointTemp.X


                End If
                Return sSize(CSng(Vs.InspectList.eAsize.oXpos))
            End Get
            Set(ByVal Value As Single)
                ' The new absolute X is stored first. Then both relative offsets are recomputed
                ' from it and the stored Y, so relXpos and relYpos follow the move. This runs even
                ' when oRelTool is Nothing, and its result overwrites the relative slots.
                sSize(CSng(Vs.InspectList.eAsize.oXpos)) = Value

                'Update Relative Positions
                Dim oPointTemp As New PointF
                oPointTemp = vsGetRelativePosition(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oXpos)), sSize(CSng(Vs.InspectList.eAsize.oYpos)))

                sSize(CSng(Vs.InspectList.eAsize.oRelXpos)) = oPointTemp.X
                sSize(CSng(Vs.InspectList.eAsize.oRelYpos)) = oPointTemp.Y

                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Y position of tool
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Y Position")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                ' Mirrors the xPos getter: both absolute slots are refreshed from the relative
                ' offsets before Y is returned.
                If (oRelTool IsNot Nothing) Then
                    Dim oPointTemp As New PointF
                    oPointTemp = vsGetWorldPosition(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oRelXpos)), sSize(CSng(Vs.InspectList.eAsize.oRelYpos)))
                    sSize(CSng(Vs.InspectList.eAsize.oYpos)) = oPointTemp.Y
                    sSize(CSng(Vs.InspectList.eAsize.oXpos)) = oPointTemp.X

                    Return oPointTemp.Y

                End If

                Return sSize(CSng(Vs.InspectList.eAsize.oYpos))
            End Get
            Set(ByVal Value As Single)
                ' Same order as the xPos setter: store the absolute Y, then derive both relative
                ' offsets again from the stored X and the new Y.
                sSize(CSng(Vs.InspectList.eAsize.oYpos)) = Value

                Dim oPointTemp As New PointF
                oPointTemp = vsGetRelativePosition(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oXpos)), sSize(CSng(Vs.InspectList.eAsize.oYpos)))

                sSize(CSng(Vs.InspectList.eAsize.oRelXpos)) = oPointTemp.X
                sSize(CSng(Vs.InspectList.eAsize.oRelYpos)) = oPointTemp.Y

                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Relative y position of tool
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Without a reference the relative offset reads as 0, whatever the slot holds.
                If (oRelTool Is Nothing) Then Return 0.0#
                Return sSize(CSng(Vs.InspectList.eAsize.oRelYpos))
            End Get
            Set(ByVal Value As Single)
                ' Without a reference the stored offset is forced to 0; with one, the value is
                ' kept as given. The absolute slots are not updated here, but the next xPos or
                ' yPos read recomputes them from this offset.
                If (oRelTool Is Nothing) Then
                    sSize(CSng(Vs.InspectList.eAsize.oRelYpos)) = 0.0
                Else
                    sSize(CSng(Vs.InspectList.eAsize.oRelYpos)) = Value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Relative x position of tool
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Relative X Position")> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If (oRelTool Is Nothing) Then Return 0.0#
                Return sSize(CSng(Vs.InspectList.eAsize.oRelXpos))
            End Get
            Set(ByVal Value As Single)
                ' Unlike relYpos, both branches store the given value. An X offset set without a
                ' reference is therefore kept in the slot but still reads back as 0 until a
                ' reference is set.
                If (oRelTool Is Nothing) Then
                    sSize(CSng(Vs.InspectList.eAsize.oRelXpos)) = Value
                Else
                    sSize(CSng(Vs.InspectList.eAsize.oRelXpos)) = Value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Angle relative to relative tool
        ''' </summary>
        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Relative Angle")> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If (oRelTool Is Nothing) Then Return 0.0#
                Return sSize(CSng(Vs.InspectList.eAsize.oRelAngle))
            End Get
            Set(ByVal Value As Single)
                ' Both branches store the value. The getter reports 0 while no reference is set,
                ' and angle uses this slot only once a reference exists.
                If (oRelTool Is Nothing) Then
                    sSize(CSng(Vs.InspectList.eAsize.oRelAngle)) = Value
                Else
                    sSize(CSng(Vs.InspectList.eAsize.oRelAngle)) = Value
                End If
                setToolHandles()
            End Set
        End Property


        <ComponentModel.Category("2. Placement / Size")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Angle")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' With a reference, the absolute angle is recomputed from the reference and the
                ' stored relative angle, and cached in oAngle before it is returned. Without one,
                ' the stored angle is returned unchanged.
                If (oRelTool IsNot Nothing) Then sSize(CSng(Vs.InspectList.eAsize.oAngle)) = vsGetTotalAngle(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oRelAngle)))

                Return sSize(CSng(Vs.InspectList.eAsize.oAngle))
            End Get
            Set(ByVal Value As Single)

                ' The relative angle is derived from the new absolute angle before that angle is
                ' stored, so both slots agree. Without a reference, only the absolute slot
                ' changes.
                If (oRelTool IsNot Nothing) Then sSize(CSng(Vs.InspectList.eAsize.oRelAngle)) = vsGetRelativeAngle(oRelTool, Value)
                sSize(CSng(Vs.InspectList.eAsize.oAngle)) = Value

                'update handles
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Vision Tool will set automatically wether the tool is active
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("3. Operation")> _
        <ComponentModel.DefaultValue(False)> _
        <ComponentModel.Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' Camera that is being used
        ''' </summary>
        <ComponentModel.Category("3. Operation")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Camera Number (1-6)")> _
        Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(CSng(Vs.InspectList.iOperate.oCamera))
            End Get
            Set(ByVal Value As Integer)
                ' Accepts 1 through 24 inclusive. Any other value, e.g. 0 or 25, shows an error
                ' box and sets the camera to 1 instead of keeping the previous number.
                If (Value > 0 And Value <= 24) Then
                    iOpr(CSng(Vs.InspectList.iOperate.oCamera)) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & 24.ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(CSng(Vs.InspectList.iOperate.oCamera)) = 1

                End If
            End Set
        End Property

        ''' <summary>
        ''' Training Required for this Vision Tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("3. Operation")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Training Required")> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Minimum inspect value for this tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("4. Inspection Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Inspect Min Value")> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                ' The limits live in sIns slots 0 (min) and 1 (max). InspectionTest writes the
                ' actual value to slot 2 without comparing it to these.
                Return sIns(CInt(Vs.InspectList.sInspect.oInsMin))
            End Get
            Set(ByVal Value As Single)
                sIns(CInt(Vs.InspectList.sInspect.oInsMin)) = Value
            End Set
        End Property

        ''' <summary>
        ''' Inspect maximum value for this tool
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("4. Inspection Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Inspect Max Value")> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(CInt(Vs.InspectList.sInspect.oInsMax))
            End Get
            Set(ByVal Value As Single)
                sIns(CInt(Vs.InspectList.sInspect.oInsMax)) = Value
            End Set
        End Property

        ''' <summary>
        ''' Option to turn result graphic on or off
        ''' </summary>
        <ComponentModel.Category("5. Results Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Show Result Graphics")> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' Kept as an integer in iOpr(7) and converted to the enum on read. When it is
                ' POINT, Doit reports result angles as 0 and Draw leaves out the handles.
                Return CType(iOpr(7), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(7) = CType(Value, Integer)
            End Set
        End Property

        ''' <summary>
        ''' x offset applied to result before being transmitted
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("5. Results Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("X offset applied to result")> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(CSng(Vs.InspectList.eAsize.oXoffset))
            End Get
            Set(ByVal Value As Single)
                sSize(CSng(Vs.InspectList.eAsize.oXoffset)) = Value
            End Set
        End Property

        ''' <summary>
        ''' y offset applied to result before being transmitted
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("5. Results Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Y offset applied to result")> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(CSng(Vs.InspectList.eAsize.oYoffset))
            End Get
            Set(ByVal Value As Single)
                sSize(CSng(Vs.InspectList.eAsize.oYoffset)) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the current angle offset value.  Not used in every tool.
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("5. Results Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Angle offset applied to result")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(CSng(Vs.InspectList.eAsize.oAngleOffset))
            End Get
            Set(ByVal Value As Single)
                sSize(CSng(Vs.InspectList.eAsize.oAngleOffset)) = Value
            End Set
        End Property

        ''' <summary>
        ''' Max Results requested by searches
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("5. Results Settings")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Maximum number of requested results")> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(8)
            End Get
            Set(ByVal Value As Integer)
                iOpr(8) = Value
            End Set
        End Property

        ''' <summary>
        '''  Result type used to determine offset
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("6. Results")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Result Type")> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        ''' <summary>
        ''' Flag to determine if a result should be downloaded when not found
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        <ComponentModel.Category("6. Results")> _
        <ComponentModel.DefaultValue(0)> _
        <ComponentModel.Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property

        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' A new list is built on each read, holding the reference tool if one is set. The
                ' count is therefore 0 or 1, and changing the returned list does not change
                ' oRelTool.
                Dim relToolList As New ArrayList

                If (oRelTool IsNot Nothing) Then
                    relToolList.Add(oRelTool)
                End If

                Return relToolList
            End Get
        End Property

        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            ' Once a run has completed, repeat calls return the cached code without running the
            ' reference or the inspection again; ClearLinks must be called to get a fresh run.
            If (isComplete) Then
                Return oLastResult
            End If


            'Update tool location with last position update of the reference

            Dim i As Integer
            Dim localAngle As Single
            Dim objectErrorCode As Integer
            Dim oResultTemp As New PointF
            objectErrorCode = 0

            If Not (oRelTool Is Nothing) Then
                ' A tool that references itself returns 0 at once, before its own Doit could call
                ' itself again. isComplete is not set on this path.
                If (oRelTool Is Me) Then Return 0

                'Do Inspection Start Here
                If (oMode = ObmeRelInterface.OperationMode.VsEditMode) Then
                    ' The reference runs first so that its results are current: edit mode asks it
                    ' for a single result, other modes for all of them. The reference's own
                    ' isComplete cache can return its earlier results instead.
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If

                ' This tool's list is rebuilt only when the reference produced results, and each
                ' reference result yields at most one result here.
                If (oRelTool.Results.ResultCount > 0) Then
                    Me.Results.Results.Clear()

                    ' ResultSelect is 1-based, so the loop runs from 1 to ResultCount; 3 reference
                    ' results give i = 1, 2 and 3.
                    Dim endIDX As Integer = oRelTool.Results.ResultCount
                    Dim finalIDX As Integer = 0



                    For i = 1 To endIDX

                        ' Selecting result i on the reference makes ResultSelected return that
                        ' result for the reads that follow.
                        oRelTool.Results.ResultSelect = i
                        ' Result angle = reference theta + stored relative angle; e.g. a theta of
                        ' 30 with a relative angle of 15 gives 45.
                        localAngle = oRelTool.Results.ResultSelected.Theta + sSize(CSng(Vs.InspectList.eAsize.oRelAngle)) 'relative angle
                        objectErrorCode = oRelTool.Results.ResultSelected.ObjectErrorCode

                        ' The world point is computed with the reference's selection set to i,
                        ' from the stored relative X and Y offsets.
                        oResultTemp = vsGetWorldPosition(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oRelXpos)), sSize(CSng(Vs.InspectList.eAsize.oRelYpos))) 'relative positions

                        SetToolGraphics(oMode, i)
                        ' oLastResult is reset to 0 for each reference result, before the test and
                        ' the pass check.
                        oLastResult = 0
                        ' sInspect.oInsActual is 2, the same slot as iInspect.oInsStt. This line
                        ' therefore resets the stored inspection status to 0 before InspectionTest
                        ' receives that slot ByRef, and a type whose branch sets no status leaves
                        ' it at 0.
                        iIns(CSng(Vs.InspectList.sInspect.oInsActual)) = 0

                        ' InspectionTest receives the status slot ByRef and updates iIns(oInsStt)
                        ' in place; that value is copied into InspectStatus below.
                        InspectionTest(iIns(CInt(Vs.InspectList.iInspect.oInsStt)))
                        ' The draw flag is cleared so Draw and DrawResults paint again after the
                        ' new results.
                        oIsDrawComplete = False

                        'Inspection passing return pass result when enabled
                        If (oLastResult = 0 Or (oLastResult And CInt(2 ^ 16 - 1)) = 0) Then
                            ' This branch is taken when oLastResult is 0 or its low 16 bits (mask
                            ' 65535) are all zero; e.g. 65536 counts as a pass and 65537 does not.
                            Dim tempResultPass As New VisionResult()

                            ' A passing result uses the world point computed for this reference
                            ' result, not the xPos and yPos properties.
                            tempResultPass.Xpos = oResultTemp.X
                            tempResultPass.Ypos = oResultTemp.Y

                            ' In POINT display mode the angle is dropped and reported as 0.
                            If (ShowResults <> ObmeRelInterface.VsResultType.POINT) Then
                                tempResultPass.Theta = localAngle
                            Else
                                tempResultPass.Theta = 0
                            End If

                            ' New Single(0) {} creates one element (upper bound 0), so sData and
                            ' iData each hold a single zero rather than being empty.
                            tempResultPass.sData = New Single(0) {}

                            tempResultPass.iData = New Integer(0) {}
                            ' Copies the status InspectionTest left in the slot, using its codes:
                            ' -1 error, 0 pass, 1 fail.
                            tempResultPass.InspectStatus = iIns(CInt(Vs.InspectList.iInspect.oInsStt))

                            ' ObjectID and ObjectIndex come from the reference's Results object
                            ' itself, whereas the failed branch below reads them from the selected
                            ' result.
                            If (oRelTool IsNot Nothing) Then
                                tempResultPass.ObjectID = oRelTool.Results.ObjectID
                                tempResultPass.ObjectIndex = oRelTool.Results.ObjectIndex
                            End If

                            Me.Results.Results.Add(tempResultPass)

                            ' In single-result mode the loop stops after the first passing result;
                            ' failed results do not end it.
                            If (rMode = ObmeRelInterface.ReturnMode.VsReturnOne) Then
                                Exit For
                            End If
                        ElseIf (iIns(CInt(Vs.InspectList.iInspect.oInsMode)) <> 0) Then
                            'Return failed result wanted
                            Dim tempResultFail As New VisionResult()

                            ' Failed results are reported only when iIns(oInsMode) is not 0. They
                            ' use the xPos, yPos and angle properties, which recompute from the
                            ' relative offsets, and they set no InspectStatus.
                            tempResultFail.Xpos = xPos
                            tempResultFail.Ypos = yPos
                            If (ShowResults <> ObmeRelInterface.VsResultType.POINT) Then
                                tempResultFail.Theta = angle
                            Else
                                tempResultFail.Theta = 0
                            End If
                            If (oRelTool IsNot Nothing) Then
                                tempResultFail.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                tempResultFail.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                            End If

                            ' Same single-element data arrays as a passing result.
                            tempResultFail.sData = New Single(0) {}
                            tempResultFail.iData = New Integer(0) {}
                            Me.Results.Results.Add(tempResultFail)


                        End If
                    Next

                Else
                    ' With no reference results the list is left empty and Doit returns -1.
                    localAngle = 0
                    objectErrorCode = -1
                    oLastResult = objectErrorCode
                    Me.Results.Results.Clear()

                End If
            Else
                'No Relatative tool used

                SetToolGraphics(oMode, 0)

                'Do Inspection Start Here
                oLastResult = 0
                ' Without a reference there is one evaluation at the tool's own position, and
                ' index 0 is passed to SetToolGraphics.
                oIsDrawComplete = False
                ' Same status-slot reset as in the reference loop, because slot 2 is also oInsStt.
                iIns(CSng(Vs.InspectList.sInspect.oInsActual)) = 0
                InspectionTest(iIns(CInt(Vs.InspectList.iInspect.oInsStt)))
                ' The list is cleared after the inspection and then filled with at most one
                ' result.
                Me.Results.Results.Clear()

                ' Unlike the reference path, only an oLastResult of exactly 0 counts as a pass
                ' here, and nothing is added on failure whatever oInsMode holds.
                If (oLastResult = 0) Then
                    'Inspection passing return pass result when enabled
                    Dim tempResultPass As New VisionResult()

                    ' Position and angle come from the properties, which return the stored
                    ' absolute slots when there is no reference.
                    tempResultPass.Xpos = xPos
                    tempResultPass.Ypos = yPos

                    If (ShowResults <> ObmeRelInterface.VsResultType.POINT) Then
                        tempResultPass.Theta = angle
                    Else
                        tempResultPass.Theta = 0
                    End If

                    tempResultPass.sData = New Single(0) {}
                    tempResultPass.iData = New Integer(0) {}
                    tempResultPass.InspectStatus = iIns(CInt(Vs.InspectList.iInspect.oInsStt))

                    Me.Results.Results.Add(tempResultPass)

                End If

            End If

            ' Every path that reaches this line marks the run complete, including the -1 case, so
            ' later calls return the cached code until ClearLinks.
            isComplete = True
            Return oLastResult
        End Function


        ''' <summary>
        ''' Resets this tool's run and draw flags. In run mode it also empties the results, sets
        ''' oLastResult to 0 and calls ClearLinks on the reference, so a chain of references is
        ''' reset from the top. In edit mode it only marks the reference incomplete, so the
        ''' reference's next Doit runs again. The function returns 0, the default, because no value
        ''' is assigned.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False

            'Clear Relative Tool links before starting run time measurement
            If (oRelTool IsNot Nothing) Then

                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Me.Results.Results.Clear()
                        oLastResult = 0
                        oRelTool.ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oRelTool.isComplete = False
                    Case Else
                        'Nothing
                End Select
            End If


        End Function

        ''' <summary>
        ''' Unlinks the reference only when the given tool is that exact object (reference
        ''' comparison); any other tool leaves the link unchanged. Returns 0 by default.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If (vsTool Is oRelTool) Then
                oRelTool = Nothing
            End If

        End Function

        ''' <summary>
        ''' Skips all drawing once oIsDrawComplete is set. Otherwise it first runs Doit in edit mode
        ''' for a single result, unless only handles are wanted. It then paints the tool rectangle
        ''' rotated about its centre, in edit mode or handles-only mode the results and the target,
        ''' and finally the handles.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If (oIsDrawComplete) Then
                Exit Function
            End If

            'Called only from the VS Editor and only first time one tool is selected
            If HandlesOnly Then
            Else
                ' Run to refresh Me.Results before painting. While isComplete is True, Doit
                ' returns the cached code without recomputing anything.
                Dim oResult As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End If


            Dim oBrushColor As Color
            Dim lg As LinearGradientBrush
            Dim rHeight, rWidth As Single
            Dim pColor As Color
            ' Reading xPos and yPos here also refreshes the absolute slots from the reference.
            Dim oPointTemp As New PointF(xPos, yPos)
            Dim m As Matrix
            Dim localAngle As Single

            'Update Tool Position

            If (oRelTool Is Nothing) Then
                ' The drawing angle is the stored absolute angle, or with a reference the total
                ' angle from vsGetTotalAngle, which is the same value the angle getter would
                ' cache.
                localAngle = sSize(CSng(Vs.InspectList.eAsize.oAngle))
            Else
                localAngle = vsGetTotalAngle(oRelTool, sSize(CSng(Vs.InspectList.eAsize.oRelAngle))) 'relative angle
            End If

            'Draw tools
            pColor = Color.FromArgb(200, 200, 200, 255)
            ' Fill colour is pure blue at alpha 128 of 255, so the image stays visible beneath it;
            ' the border colour uses alpha 200.
            oBrushColor = Color.FromArgb(128, 0, 0, 255)


            'Determine of bounds
            Dim localBounds As New Rectangle

            rWidth = width
            rHeight = height

            ' Tool coordinates are converted into a screen rectangle by RectangleVis2PC before
            ' rotation.
            localBounds = RectangleVis2PC(xPos, yPos, rWidth, rHeight)

            'Rotate graphics to draw at setting angle
            m = New Matrix
            ' Rotation is about the rectangle's centre, and the angle is negated. GDI+ turns
            ' positive angles clockwise on a y-down screen, so a positive tool angle appears
            ' counter-clockwise; a localAngle of 30 rotates by -30 degrees.
            m.RotateAt(-localAngle, New PointF(CType(localBounds.X + (localBounds.Width / 2), Single), CType(localBounds.Y + (localBounds.Height / 2), Single)), MatrixOrder.Append)
            eGraphic.Transform = m

            ' Start and end colours are the same, so the gradient brush paints a uniform fill.
            lg = New LinearGradientBrush(localBounds, oBrushColor, oBrushColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)

            eGraphic.FillRectangle(lg, localBounds) 'Draw text box
            ' The brush is disposed right after the fill; the pen is scoped by Using.
            lg.Dispose()
            Using borderPen As New Pen(pColor)
                eGraphic.DrawRectangle(borderPen, localBounds) 'draw border
            End Using


            ' The transform is reset before anything else is drawn, so handles, results and
            ' targets are not rotated by this matrix.
            eGraphic.ResetTransform()
            m.Reset()


            'get tool handles calculated depending on the ObjectVar array
            setToolHandles()

            Dim bResults As Boolean = oIsDrawComplete

            ' Results and the target are drawn in edit mode or when only handles are requested; a
            ' full draw in run mode skips them here.
            If (HandlesOnly Or oMode = ObmeRelInterface.OperationMode.VsEditMode) Then
                'Draw results in editor
                DrawResults(oMode)

                'Draw center target and vision tool targets for relative tools when selected
                Select Case TargetDisplayType

                    Case TargetType.NONE
                        'Do nothing here

                    Case TargetType.SQUARE
                        ' VsDraw object to draw target
                        Dim visTarget As New VsDraw

                        ' The square target uses the tool's own position and angle, with
                        ' TargetDisplaySize on each side.
                        visTarget.Rectangle(eGraphic, xPos, yPos, TargetDisplaySize, TargetDisplaySize, angle, Color.Orange, Color.Orange)

                    Case TargetType.CIRCLE
                        ' VsDraw object to draw target
                        Dim visTarget As New VsDraw

                        ' The circle target takes only the position and size, with no angle.
                        visTarget.Circle(eGraphic, xPos, yPos, TargetDisplaySize, Color.Orange)
                End Select
            End If

            'draw handles
            If (ShowResults <> ObmeRelInterface.VsResultType.POINT) Then
                ' Handles are left out in POINT mode. Only the angle handle is passed, with
                ' Nothing for the other two handle arguments.
                vsDrawHandles(eGraphic, localAngle, oPointTemp, Nothing, Nothing, oAngleHandle, oBrushColor, pColor, CType(getHandleSize, Single))
            End If

        End Function

        ''' <summary>
        ''' Paints the results once per draw cycle. vsDrawResults receives the result list and
        ''' oIsDrawComplete. Then, when the overlay is on, a target is drawn at each result. Finally
        ''' a text label is drawn for each result, built from the title, the optional result name
        ''' and a value from the reference tool's matching result.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If (oIsDrawComplete) Then
                Exit Function
            End If

            vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsCenter, oMode, oRelTool, Me.Results, oIsDrawComplete, "")

            'Draw center target and vision tool targets for relative tools when selected
            Select Case TargetDisplayType

                Case TargetType.NONE
                    'do nothing here


                Case TargetType.SQUARE, TargetType.CIRCLE
                    'Draw All tool results when graphic overlay is on

                    If (Me.Results.ResultCount > 0) And (vsToolOverlay = GraphicMode.GraphicOn) Then
                        Dim tempIDX As Integer

                        ' Walks the results from 1 to ResultCount and leaves ResultSelect on the
                        ' last one; the label section below saves the selection only after this
                        ' loop.
                        For tempIDX = 1 To Me.Results.ResultCount
                            Me.Results.ResultSelect = tempIDX

                            ' VsDraw object to draw target
                            Dim visTarget As New VsDraw
                            ' Each target sits at that result's position and, for squares, uses
                            ' that result's angle.
                            Dim tempResultX As Double = Me.Results.ResultSelected.Xpos
                            Dim tempResultY As Double = Me.Results.ResultSelected.Ypos
                            Dim tempWidth As Double = TargetDisplaySize
                            Dim tempHeight As Double = TargetDisplaySize
                            Dim tempAngle As Double = Me.Results.ResultSelected.Theta


                            If (TargetDisplayType = TargetType.SQUARE) Then
                                visTarget.Rectangle(eGraphic, tempResultX, tempResultY, tempWidth, tempHeight, tempAngle, Color.Orange, Color.Orange)
                            Else
                                visTarget.Circle(eGraphic, tempResultX, tempResultY, TargetDisplaySize, Color.Orange)

                            End If


                        Next


                    End If

                Case Else
                    'Do nothing

            End Select

            'draw result numbers
            If ((vsGraphicOverlay <> GraphicMode.GraphicOff) AndAlso Me.Results.ResultCount > 0) Then

                ' The current selection is saved and restored at the end, because the loop selects
                ' each result in turn. The reference's selection is moved too and is left on the
                ' last index.
                Dim oSave As Integer = Me.Results.ResultSelect
                Dim idx As Integer
                Dim rSlide, idy As Integer
                Dim targetFMT As String
                For idx = 1 To Me.Results.ResultCount
                    Me.Results.ResultSelect = idx
                    ' This tool's result idx is paired with the reference's result idx, so the
                    ' value printed below comes from the reference result with the same 1-based
                    ' index.
                    If (oRelTool IsNot Nothing) Then
                        oRelTool.Results.ResultSelect = idx
                    End If
                    Dim vsLabel As New VsDraw
                    Dim rData As String = ""

                    'Add Title to the data
                    If (TextTitle.Length) Then
                        ' Reached only for a non-empty title, because under Option Strict Off a
                        ' Length of 0 converts to False. The title is split on "|" into lines,
                        ' e.g. "Part|Width" becomes "Part", a CRLF, then "Width".
                        Dim tempTextTitle() As String = TextTitle.Split(CChar("|"))

                        For idy = 0 To tempTextTitle.Length - 1
                            rData &= tempTextTitle(idy)

                            ' The CRLF goes only between lines, never after the last one.
                            If (idy < tempTextTitle.Length - 1) Then 'not last lines
                                rData &= vbCrLf
                            End If

                        Next

                    End If

                    If (EnableResultName) Then
                        ' VsBuildTypeList is called before rListNames and rListIdx are searched.
                        ' The first entry whose index equals iOpr(1) has its name and a colon
                        ' appended.
                        VsBuildTypeList()

                        For rSlide = 0 To rListNames.Length - 1

                            If (iOpr(1) = rListIdx(rSlide)) Then
                                rData &= rListNames(rSlide) & ":"

                                Exit For
                            End If

                        Next
                    End If

                    If (oRelTool IsNot Nothing) Then

                        ' The integer format "0" rounds to a whole number, otherwise three
                        ' decimals are shown: 12.3456 prints as "12" or "12.346".
                        If (TextOutputType = ResultOutputType.FORMAT_INTEGER) Then
                            targetFMT = "0"
                        Else
                            targetFMT = "0.000"
                        End If


                        ' The result-type code in iOpr(1) is compared against iResultType values
                        ' converted to Single; the negative codes select the special outputs.
                        Select Case iOpr(1)
                            Case CSng(Vs.InspectList.iResultType.NONE)

                            Case CSng(Vs.InspectList.iResultType.Inspect_Passed)

                                ' A status of 0 prints PASSED, and any other status, including -1,
                                ' prints FAILED.
                                If (oRelTool.Results.ResultSelected.InspectStatus = 0) Then
                                    rData &= "PASSED"
                                Else
                                    rData &= "FAILED"
                                End If

                            Case CSng(Vs.InspectList.iResultType.Inspect_Failed)
                                ' The Inspect_Failed code prints the numeric actual value of the
                                ' selected reference result, not a pass or fail word.
                                rData &= Format(oRelTool.Results.ResultSelected.InspectActual, targetFMT)

                            Case CSng(Vs.InspectList.iResultType.Result_Angle)
                                rData &= Format(oRelTool.Results.ResultAngle, targetFMT)

                            Case CSng(Vs.InspectList.iResultType.Result_X_Pos)
                                rData &= Format(oRelTool.Results.ResultXPos, targetFMT)

                            Case CSng(Vs.InspectList.iResultType.Result_Y_Pos)
                                rData &= Format(oRelTool.Results.ResultYPos, targetFMT)

                            Case Else

                                ' Codes of 0 or more index the reference result's sData, e.g.
                                ' iOpr(1) = 3 prints sData(3). Negative codes not listed above,
                                ' such as -7, print nothing.
                                If (iOpr(1) >= 0) Then 'positive values are just points
                                    rData &= Format(oRelTool.Results.ResultSelected.sData(iOpr(1)), targetFMT)
                                End If

                        End Select

                    End If

                    Dim lAngle As Single

                    ' TextForceZeroAngle draws the label level; otherwise the label follows the
                    ' angle of this tool's selected result.
                    If (TextForceZeroAngle) Then
                        lAngle = 0
                    Else
                        lAngle = Me.Results.ResultAngle

                    End If

                    ' The label is placed at this tool's own result position, not at the
                    ' reference's.
                    vsLabel.LabelNoBackFontSize(eGraphic, rData, Me.Results.ResultXPos, Me.Results.ResultYPos, lAngle, False, TextColor, TextColor, TextSize)

                Next
                ' Restores the selection saved before the label loop.
                Me.Results.ResultSelect = oSave
            End If

        End Function

        ''' <summary>
        ''' Does nothing and returns 0, the default value of an Integer function with no assignment.
        ''' </summary>
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

    End Class

End Class
