' Defines two vision tools nested in Vs. FixedFrame draws a grid of coordinate frames: X and Y
' arrows with a running number, turned as one piece about the tool position. It places its angle
' handle from the grid size. It also expands one base result into one result per grid frame, in
' the same order the drawing numbers them. ComputedLine runs its two linked point tools and pairs
' their results by index. Each pair becomes a line result at the first point, with the angle from
' the first point to the second and optional offsets applied. The isComplete flag caches a run
' until ClearLinks resets it.
Option Explicit On 

Imports System
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.IO
Imports System.ComponentModel
Imports System.Collections
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports PVCOMM.VisionServer


Partial Public Class Vs


#Region "Fixed Frame"
    Partial Public Class FixedFrame
        Implements IVisionTool


        ''' <summary>
        ''' Slot numbers into a Single array: 0–4 hold placement, 5–7 hold relative placement and
        ''' 8–10 hold result offsets.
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
        ''' Slot numbers into the inspection Single array. InspectionTest writes 0 into the
        ''' oInsActual slot.
        ''' </summary>
        Public Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        ''' <summary>
        ''' Slot numbers into the inspection Integer array: type, label type and status.
        ''' </summary>
        Public Enum iInspect
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        ''' <summary>
        ''' Slot numbers for the frame grid settings: the counts and pitches along X and Y, and the
        ''' target size.
        ''' </summary>
        Public Enum sOperate
            sPatternIndexX = 0
            sPatternIndexY = 1
            sPatternPitchX = 2
            sPatternPitchY = 3
            sTargetSize = 4
        End Enum

        ''' <summary>
        ''' The values jump from 0 to 7, so an array indexed by this enum needs at least ten
        ''' elements for oTargetType to fit.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oShowResults = 7
            oMaxResults = 8
            oTargetType = 9
        End Enum
        ''' <summary>
        ''' Selected through TargetDisplayType in vsDrawCustom to choose what is drawn at each grid
        ''' origin.
        ''' </summary>
        Public Enum TargetType
            NONE = 0
            SQUARE = 1
            CIRCLE = 2
        End Enum
        Public Enum ResultIndex
            none = 0
        End Enum
        Public Enum FFInspectType
            NONE = 0
        End Enum


        ''' <summary>
        ''' Draws the frame grid. Each cell's origin sits at xPos plus column times X pitch, and
        ''' yPos plus row times Y pitch. The X tip is 70% of the X pitch along, the Y tip is 70% of
        ''' the Y pitch down, and the number anchor is a quarter pitch in on both axes. All four
        ''' points are rotated about (xPos, yPos) and converted to screen points. Example: xPos=100,
        ''' yPos=50, pitches 20 and 10, column 1, row 2 gives origin (120,70), X tip (134,70), Y tip
        ''' (120,77) and label (125,72.5) before rotation.
        ''' </summary>
        Public Sub vsDrawCustom(ByVal eGraphic As Graphics, _
                                ByVal ResultType As FenmeTix.ObmeRelInterface.VsResultType, _
                                 ByVal InspectLabel As FenmeTix.ObmeRelInterface.InspectLabelType, _
                                ByVal AlignLabel As FenmeTix.ObmeRelInterface.AlignType, _
                                 ByVal oMode As ObmeRelInterface.OperationMode, _
                                 ByRef oRelTool As IVisionTool, ByVal Result As Vs.ResultObject, ByRef oIsDrawComplete As Boolean)
            ' In edit mode the related tool's results are drawn first, so the frames drawn
            ' afterwards appear on top of them.
            If oRelTool Is Nothing = False And oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                oRelTool.DrawResults(ObmeRelInterface.OperationMode.VsRunMode)
            End If
            Dim i As Integer
            Dim oX As Single
            Dim oY As Single
            Dim oColor As Color
            Dim vsDraw As New VsDraw
            oColor = Drawing.Color.Yellow

            ' One matrix for the whole grid, rotating by angle (GDI+ degrees) about the tool
            ' position. The grid therefore turns rigidly around the first frame's origin.
            Dim oMat As New Drawing2D.Matrix
            Dim oPoints() As Drawing.PointF
            With oMat
                .RotateAt(angle, New Drawing.PointF(xPos, yPos), Drawing2D.MatrixOrder.Append)
            End With
            ' Four reused points per cell: the origin, the X arrow tip, the Y arrow tip and the
            ' number anchor.
            ReDim oPoints(3)
            Dim oFont As New Font("Verdana", 10)
            Dim oBrush As New SolidBrush(Drawing.Color.Blue)
            ' Frame numbers start at 1 and run down each Y column before moving to the next X
            ' column. FramePatternResults uses the same order, so label i matches ObjectIndex i-1
            ' when its Index is 0.
            i = 1
            Dim oXloc As Integer
            Dim oYloc As Integer
            ' A count of 0 or less on either axis leaves the loops empty, so nothing is drawn.
            For oXloc = 0 To FramePatternXIndex - 1
                For oYloc = 0 To FramePatternYIndex - 1
                    oX = xPos + oXloc * FramePatternXPitch
                    oY = yPos + oYloc * FramePatternYPitch
                    oPoints(0).X = oX
                    oPoints(0).Y = oY

                    ' The tips stop at 70% of the pitch, short of the neighbouring frame's origin.
                    ' A pitch of 0 gives zero-length arrows that all sit on the tool position.
                    oPoints(1).X = oX + (FramePatternXPitch * 0.7)
                    oPoints(1).Y = oY

                    oPoints(2).X = oX
                    oPoints(2).Y = oY + (FramePatternYPitch * 0.7)

                    oPoints(3).X = oX + (FramePatternXPitch * 0.25)
                    oPoints(3).Y = oY + (FramePatternYPitch * 0.25)

                    ' The rotation is applied in vision coordinates, before VisionToPC, so the
                    ' converted screen points already include the tool angle.
                    oMat.TransformPoints(oPoints)

                    Dim p1 As Drawing.PointF = VisionToPC(oPoints(0).X, oPoints(0).Y, 0, 0)
                    Dim p2 As Drawing.PointF = VisionToPC(oPoints(1).X, oPoints(1).Y, 0, 0)
                    Dim p3 As Drawing.PointF = VisionToPC(oPoints(2).X, oPoints(2).Y, 0, 0)
                    Dim p4 As Drawing.PointF = VisionToPC(oPoints(3).X, oPoints(3).Y, 0, 0)

                    ' Built from the base colour's RGB with alpha 128. A new pen is created per
                    ' cell and disposed at the end of the cell.
                    Dim oC As Color = Color.FromArgb(128, oColor.R, oColor.G, oColor.B)
                    Dim myP As New Pen(oC, 3)

                    Dim oCap As New AdjustableArrowCap(3, 4)
                    myP.CustomEndCap = oCap
                    oCap.Dispose()


                    ' Draws the Y arrow, then the X arrow, both from the frame origin. The custom
                    ' end cap puts the arrowhead at the tip.
                    eGraphic.DrawLine(myP, p1.X, p1.Y, p3.X, p3.Y)
                    eGraphic.DrawLine(myP, p1.X, p1.Y, p2.X, p2.Y)
                    ' Each label gets its own rotation by minus the tool angle about its anchor.
                    ' ResetTransform must follow each label, because the next cell's arrows are
                    ' given in plain screen coordinates and would otherwise be rotated a second
                    ' time.
                    Dim myMat As New Matrix
                    myMat.RotateAt(-angle, p2, Drawing2D.MatrixOrder.Append)
                    eGraphic.Transform = myMat
                    eGraphic.DrawString("X", oFont, oBrush, New Drawing.PointF(p2.X, p2.Y - 8))
                    eGraphic.ResetTransform()


                    ' The previous label matrix is disposed before a fresh one is built for the
                    ' next anchor.
                    myMat.Dispose()
                    myMat = New Matrix
                    myMat.RotateAt(-angle, p3, Drawing2D.MatrixOrder.Append)
                    eGraphic.Transform = myMat
                    ' The Y label is shifted 8 left and 20 up from the Y tip. The X label, by
                    ' contrast, is only shifted 8 up from its tip.
                    eGraphic.DrawString("Y", oFont, oBrush, New Drawing.PointF(p3.X - 8, p3.Y - 20))
                    eGraphic.ResetTransform()


                    myMat.Dispose()
                    myMat = New Matrix
                    myMat.RotateAt(-angle, p4, Drawing2D.MatrixOrder.Append)
                    eGraphic.Transform = myMat
                    ' The integer frame number is converted implicitly to text and centred roughly
                    ' on the quarter-pitch anchor by the -8 shifts.
                    eGraphic.DrawString(i, oFont, oBrush, New Drawing.PointF(p4.X - 8, p4.Y - 8))
                    eGraphic.ResetTransform()
                    myMat.Dispose()
                    myP.Dispose()


                    ' Only SQUARE draws a target. CIRCLE, NONE and any other value draw nothing.
                    ' The square gets the rotated grid origin together with the angle.
                    Select Case TargetDisplayType
                        Case FixedFrame.TargetType.SQUARE
                            Dim rect As New VsDraw
                            ' The square receives oPoints(0) in rotated vision coordinates rather
                            ' than the screen point p1, with TargetDisplaySize used for both
                            ' sides.
                            rect.Rectangle(eGraphic, oPoints(0).X, oPoints(0).Y, TargetDisplaySize, TargetDisplaySize, angle, Drawing.Color.Orange, Drawing.Color.Orange)
                        Case FixedFrame.TargetType.CIRCLE
                        Case FixedFrame.TargetType.NONE
                        Case Else
                    End Select


                    ' The counter advances for every cell, whatever target type is drawn.
                    i = i + 1
                Next oYloc
            Next oXloc
            ' The matrix, font and brush are shared by all cells and are released only after both
            ' loops finish.
            oMat.Dispose()
            oFont.Dispose()
            oBrush.Dispose()
        End Sub
        ''' <summary>
        ''' Positions the angle handle to the right of xPos, at yPos, and returns that spacing. A
        ''' single frame (both counts at most 1) uses (vsFrameWidth / 6 - 20) times sd(0). Example:
        ''' width 1200 and sd(0)=0.05 give (200-20)*0.05 = 9. Otherwise the spacing is X pitch times
        ''' X count times 0.75. Example: pitch 10 and count 4 give 30. An X count of 0 with a Y
        ''' count of 3 takes the second branch and gives 0.
        ''' </summary>
        Private Function setToolHandles() As Single
            Dim sm() As Double = New Double() {0, 0}
            Dim sd() As Double = New Double() {0, 0}
            sm(0) = 0 : sm(1) = 0
            ' MMPerPixel fills the two-element arrays. Only sd(0) is read afterwards, as the scale
            ' in the single-frame branch.
            vsCamI.MMPerPixel(sm, sd)
            Dim oSpace As Single
            If FramePatternXIndex <= 1 And FramePatternYIndex <= 1 Then
                oSpace = ((vsFrameWidth / 6) - 20) * sd(0)
            Else
                oSpace = FramePatternXPitch * FramePatternXIndex * 0.75
            End If
            oAngleHandle.XPos = xPos + oSpace
            oAngleHandle.YPos = yPos
            Return oSpace
        End Function
        ''' <summary>
        ''' Sets the actual inspection value in the sIns slot to 0. Any exception is shown in an
        ''' error message box instead of being passed to the caller.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                sIns(sInspect.oInsActual) = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
        End Sub
        ''' <summary>
        ''' Adds one result per frame of the pattern grid laid out from BaseResult, in the order
        ''' vsDrawCustom numbers them (down Y inside each X column), each offset by the pitches and
        ''' turned with BaseResult's angle. Frames are numbered in ObjectIndex from Index times the
        ''' grid size.
        ''' </summary>
        Private Sub FramePatternResults(ByVal BaseResult As VisionResult, ByVal Index As Integer)
            ' The first frame number is Index times the grid size. Example: Index 2 with a 3 by 2
            ' grid numbers the frames 12 to 17.
            Dim n As Integer = Index * FramePatternXIndex * FramePatternYIndex
            For oXloc As Integer = 0 To FramePatternXIndex - 1
                For oYloc As Integer = 0 To FramePatternYIndex - 1
                    Dim pt As PointF = vsGetWorldPosition(BaseResult, oXloc * FramePatternXPitch, oYloc * FramePatternYPitch)
                    Dim frame As New VisionResult
                    frame.Xpos = pt.X
                    frame.Ypos = pt.Y
                    frame.Theta = BaseResult.Theta
                    ' Each frame gets its own new one-element arrays instead of sharing the base
                    ' result's arrays.
                    frame.sData = New Single(0) {}
                    frame.iData = New Integer(0) {}
                    ' Status and object ID are copied from the base result, so every frame of the
                    ' grid reports the same pass or fail and the same object.
                    frame.InspectStatus = BaseResult.InspectStatus
                    frame.ObjectID = BaseResult.ObjectID
                    frame.ObjectIndex = n
                    Results.Results.Add(frame)
                    n += 1
                Next
            Next
        End Sub
    End Class
#End Region


#Region "Computed Line"
    <Serializable()> _
Partial Public Class ComputedLine
        Implements IVisionTool


        ''' <summary>
        ''' NonSerialized fields are skipped by the serializers. After a tool is read back, trec
        ''' holds its default and oIsComplete is False, so the first Doit runs the tool.
        ''' </summary>
        <NonSerialized()> Private trec As vbVsToolRect
        <NonSerialized()> Private oIsComplete As Boolean

#Region "Properties"


#Region "Settings"
#Region "Settings|Tool Identidy"

#Region "Settings|Identidy|Name"

        ''' <summary>
        ''' The getter always reports Line and the setter ignores its value, so Clone's assignment
        ''' of toolShape changes nothing.
        ''' </summary>
        <System.ComponentModel.Description("Tool Shape"), _
           Browsable(False)> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Line
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property
        ''' <summary>
        ''' While True, Doit returns the cached oLastResult without rerunning the point tools.
        ''' ClearLinks sets it back to False.
        ''' </summary>
        <Browsable(False), Category("Status"), Description("Vision tool has been executed"), DefaultValue(0)> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property
        ''' <summary>
        ''' These handle properties return the objects InitTool creates and are Nothing before
        ''' InitTool runs.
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
        ''' <summary>
        ''' Doit clears and refills this object's Results list on every run that is not cached.
        ''' </summary>
        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property
        ''' <summary>
        ''' Stored in the tool's string array under the ToolName slot.
        ''' </summary>
        <DefaultValue(0), Category("1. Identity"), _
               System.ComponentModel.Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(oString.ToolName)
            End Get
            Set(ByVal Value As String)
                oStr(oString.ToolName) = Value
            End Set
        End Property
#End Region

#Region "Settings|Identidy|Type"
        ''' <summary>
        ''' Always VsComputedLine. It has no setter, so Clone does not copy it.
        ''' </summary>
        <DefaultValue(0), Category("1. Identity"), _
           System.ComponentModel.Description("Vision Tool Type"), _
           Browsable(True)> _
        Public Overloads ReadOnly Property Type() As ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ToolType.VsComputedLine
            End Get
        End Property
#End Region

#End Region

#Region "Settings|Tool Placement"
#Region "Settings|Placement|Dimension"
        ''' <summary>
        ''' Width and height are kept in the eAsize slots of sSize.
        ''' </summary>
        <Category("2. Placement / Size"), _
                 Browsable(False), _
                 DefaultValue(0), _
                 Description("Width of Tool")> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value

            End Set
        End Property

        <DefaultValue(0), _
            Description("Height of Tool"), _
             Browsable(False), _
            Category("2. Placement / Size")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
            End Set
        End Property


#End Region

#Region "Settings|Placement|Position"
        <Description("X Position"), _
            Browsable(False), _
            DefaultValue(0), _
                   Category("2. Placement / Size")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property


        <DefaultValue(0), _
                   Description("Y Position"), _
                    Browsable(False), _
                   Category("2. Placement / Size")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <Browsable(False), _
                   DefaultValue(0), _
                   Category("2. Placement / Size"), _
                   Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <Browsable(False), _
                   DefaultValue(0), _
                   Category("2. Placement / Size"), _
                   Description("Relative X Position")> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False), _
                   DefaultValue(0), _
                   Category("2. Placement / Size"), _
                   Description("Relative Angle")> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <Browsable(False), _
                   DefaultValue(0), _
                   Category("2. Placement / Size"), _
                   Description("Angle")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <Browsable(False), _
                    DefaultValue(False), _
                    Category("3. Operation"), _
                    Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property
#End Region
#End Region

#Region "Settings|Calibration Settings"
#Region "Settings|Calibration|CameraType"
        ''' <summary>
        ''' Always False, so this tool never asks for a training step.
        ''' </summary>
        <Browsable(False), _
                    DefaultValue(0), _
                    Category("3. Operation"), _
                    Description("Training Required")> _
          Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property
#End Region
#End Region

#Region "Settings|Parameters"
#Region "Settings|Parameters|Settings"
        ''' <summary>
        ''' Accepts 1 to 24. Any other value, such as 0 or 25, shows an error box and stores 1
        ''' instead.
        ''' </summary>
        <DefaultValue(0), _
            Description("Camera Number (1-6)"), _
            Category("3. Operation")> _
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

        ''' <summary>
        ''' The inspection limits live in the sIns slots oInsMin and oInsMax.
        ''' </summary>
        <DefaultValue(0), _
           Description("Inspect Min Value"), _
           Category("4. Inspection Settings")> _
         Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMin) = Value

            End Set
        End Property

        <DefaultValue(0), _
           Description("Inspect Max Value"), _
           Category("4. Inspection Settings")> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                sIns(sInspect.oInsMax) = Value

            End Set
        End Property

        ''' <summary>
        ''' Kept as an integer in iOpr and passed to vsDrawResults to pick what result graphics to
        ''' show.
        ''' </summary>
        <Category("5. Results Settings"), _
            DefaultValue(0), _
            Description("Show Result Graphics")> _
        Public Property ShowResults() As VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(iOperate.oShowResults)
            End Get
            Set(ByVal Value As VsResultType)
                iOpr(iOperate.oShowResults) = Value
            End Set
        End Property

#Region "Settings|Parameters|Offset"
        ''' <summary>
        ''' When any of the three offsets is non-zero, Doit moves the result in the line's own frame
        ''' instead of reporting the first point directly.
        ''' </summary>
        <DefaultValue(0), _
            Description("X offset applied to result"), _
            Category("5. Results Settings")> _
         Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <DefaultValue(0), _
           Description("Y offset applied to result"), _
           Category("5. Results Settings")> _
         Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <DefaultValue(0), _
            Description("Angle offset applied to result"), _
            Category("Result Settings")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property
#End Region
#Region "Settings|Parameters|Max Result"
        ''' <summary>
        ''' Stored in the iOpr oMaxResults slot, and copied by Clone.
        ''' </summary>
        <Browsable(False), DefaultValue(0), _
            Description("Maximum number of requested results"), _
            Category("5. Results Settings")> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property
#End Region
#End Region
#End Region


#Region "Settings|Relative Settings"
#Region "Settings|Relative Settings|Status"


#End Region
#End Region
#End Region
#End Region

#Region "Results"


#Region "Results"

#Region "Results|Result Type"
        <Browsable(False), DefaultValue(0), _
            Description("Result Type"), _
            Category("6. Results")> _
        Public Overloads ReadOnly Property ResultType() As VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return VsResultType.LINE
            End Get
        End Property

        ''' <summary>
        ''' Returns the slot that Doit fills from ModuleGlobal.vsResultOnNotFound at the start of
        ''' each run. The stored -1 reads as True and 0 reads as False.
        ''' </summary>
        <DefaultValue(0), _
            Category("5. Results Settings"), _
            Description("Output result if not found"), _
        Browsable(True)> _
     Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(iOperate.oOutputResultOnNotFound)
            End Get
        End Property

#End Region
#End Region


#Region "Results|Computed Results"
        ''' <summary>
        ''' Holds zero, one or two entries, with the first point tool ahead of the second. Only
        ''' linked tools that are not Nothing are added.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim oReturnList As New ArrayList

                If oPoint1Tool Is Nothing = False Then
                    oReturnList.Add(oPoint1Tool)
                End If
                If oPoint2Tool Is Nothing = False Then
                    oReturnList.Add(oPoint2Tool)
                End If
                Return oReturnList
            End Get
        End Property


        ''' <summary>
        ''' Produces one line result per index-matched pair of the two point tools' results. Missing
        ''' tools or empty results give at most one not-found result at the tool's own position. The
        ''' pairing branch returns oLastResult and marks the tool complete. The not-found branches
        ''' return oResultCount, which holds 0, and leave isComplete False, so the next call runs
        ''' again.
        ''' </summary>
        Public Overloads Function Doit(ByVal oMode As OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements IVisionTool.Doit
            ' A completed run is reused until ClearLinks resets isComplete.
            If Me.isComplete Then
                Return oLastResult
            End If
            ' IIf yields -1 or 0, which ResultOnNotFound later reads back as True or False.
            iOpr(iOperate.oOutputResultOnNotFound) = IIf(ModuleGlobal.vsResultOnNotFound, -1, 0)

            Dim oResultCount As Integer
            Dim oResultNumber As Integer
            Dim oStatus As Integer
            Dim oResultPos As Drawing.PointF
            oResultPos = New Drawing.PointF
            oStatus = 0
            ' Clearing before the point tools run keeps results from an earlier run out of this
            ' one.
            Results.Results.Clear()
            If oPoint1Tool Is Nothing = False Then
                ' Edit mode asks each point tool for one result and run mode asks for all of them,
                ' so in edit mode at most one pair is formed.
                If oMode = OperationMode.VsEditMode Then
                    oPoint1Tool.Doit(oMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oPoint1Tool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If

            End If


            If oPoint2Tool Is Nothing = False Then
                If oMode = OperationMode.VsEditMode Then
                    oPoint2Tool.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oPoint2Tool.Doit(OperationMode.VsRunMode, ReturnMode.VsReturnAll, isRemote)
                End If

            End If


            If oPoint1Tool Is Nothing = True Or oPoint2Tool Is Nothing = True Then
                If ResultOnNotFound Then
                    Dim oRes As New VisionResult
                    oRes.Xpos = xPos
                    oRes.Ypos = yPos
                    oRes.Theta = angle
                    oRes.InspectStatus = -1
                    oRes.ObjectErrorCode = ErrorCodes.Err_NotFound
                    oRes.ObjectErrorCodeString = ErrorCodes.Err_NotFound.ToString
                    Results.Results.Add(oRes)
                End If
            ElseIf oPoint1Tool.Results.ResultCount = 0 Or oPoint2Tool.Results.ResultCount = 0 Then
                If ResultOnNotFound Then
                    Dim oRes As New VisionResult
                    oRes.Xpos = xPos
                    oRes.Ypos = yPos
                    oRes.Theta = angle
                    oRes.InspectStatus = -1
                    oRes.ObjectErrorCode = ErrorCodes.Err_NotFound
                    oRes.ObjectErrorCodeString = ErrorCodes.Err_NotFound.ToString
                    Results.Results.Add(oRes)
                End If
            Else
                ' Reset so the next DrawResults draws the new results instead of exiting early.
                oIsDrawComplete = False
                ' Pairs are formed by 1-based index. Example: 3 results from the first tool and 2
                ' from the second give pairs 1 and 2. The third is dropped when the second tool
                ' runs out.
                For oResultNumber = 1 To oPoint1Tool.Results.ResultCount
                    ' ResultSelect picks the current result, so the ResultXPos, ResultYPos and
                    ' ResultErrorCode reads that follow refer to it.
                    oPoint1Tool.Results.ResultSelect = oResultNumber
                    If oPoint2Tool.Results.ResultCount < oResultNumber Then
                        Exit For
                    End If
                    oPoint2Tool.Results.ResultSelect = oResultNumber
                    ' If either point of the pair was not found, the pair produces no line. When
                    ' enabled, a not-found result is placed at the first point, and then the loop
                    ' moves to the next pair.
                    If oPoint1Tool.Results.ResultErrorCode = ErrorCodes.Err_NotFound Or oPoint2Tool.Results.ResultErrorCode = ErrorCodes.Err_NotFound Then
                        If ResultOnNotFound Then
                            Dim oRes As New VisionResult
                            oRes.Xpos = oPoint1Tool.Results.ResultXPos
                            oRes.Ypos = oPoint1Tool.Results.ResultYPos
                            oRes.Theta = oPoint1Tool.Results.ResultAngle
                            oRes.ObjectID = oPoint1Tool.Results.ObjectID
                            ' ObjectIndex is 0-based, one less than the pair number.
                            oRes.ObjectIndex = oResultNumber - 1
                            ReDim oRes.sData(0)
                            ReDim oRes.iData(0)
                            oRes.InspectStatus = -1
                            oRes.InspectActual = iIns(iInspect.oInspectActual)
                            oRes.ObjectErrorCode = ErrorCodes.Err_NotFound
                            oRes.ObjectErrorCodeString = ErrorCodes.Err_NotFound.ToString
                            Results.Results.Add(oRes)
                        End If
                        Continue For
                    End If
                    Dim oX1 As Double = oPoint1Tool.Results.ResultXPos, oY1 As Double = oPoint1Tool.Results.ResultYPos
                    Dim oX2 As Double = oPoint2Tool.Results.ResultXPos, oY2 As Double = oPoint2Tool.Results.ResultYPos
                    ' Angle in degrees from point 1 to point 2, between -180 and 180. Example:
                    ' (0,0) to (10,10) gives 45, and (0,0) to (-10,0) gives 180.
                    Dim oAngle As Double = Math.Atan2(oY2 - oY1, oX2 - oX1) * (180 / Math.PI)

                    ' With oLastResult just set to 0, the If below is always taken.
                    oLastResult = 0

                    iIns(iInspect.oInspectActual) = 0


                    If oLastResult = 0 Then
                        Dim oRes As VisionResult = New VisionResult
                        ' Builds a temporary result at point 1 carrying the line angle.
                        ' vsGetWorldPosition then applies xOffset and yOffset in that rotated
                        ' frame, and AngleOffset is added to the angle.
                        If sSize(eAsize.oXoffset) <> 0 Or sSize(eAsize.oYoffset) <> 0 Or sSize(eAsize.oAngleOffset) <> 0 Then
                            Dim oTemp As New VisionResult
                            oTemp.Xpos = oX1
                            oTemp.Ypos = oY1
                            oTemp.Theta = oAngle
                            Dim p As PointF = vsGetWorldPosition(oTemp, xOffset, yOffset)
                            oRes.Xpos = p.X
                            oRes.Ypos = p.Y
                            oRes.Theta = oAngle + AngleOffset
                            oRes.InspectActual = iIns(iInspect.oInspectActual)
                        Else
                            oRes.Xpos = oX1
                            oRes.Ypos = oY1
                            oRes.Theta = oAngle
                            oRes.InspectActual = iIns(iInspect.oInspectActual)
                        End If


                        ReDim oRes.sData(0)
                        ReDim oRes.iData(0)
                        oRes.ObjectID = oPoint1Tool.Results.ObjectID
                        oRes.ObjectIndex = oResultNumber - 1
                        ' The inspection check runs on the finished result. Its status then comes
                        ' from the oInspectType slot of iIns.
                        Call InspectionTest(oRes)
                        oRes.InspectStatus = iIns(iInspect.oInspectType)
                        Results.Results.Add(oRes)

                    End If
                Next
                ' Set only on this branch, so a run that hit a missing tool or an empty result is
                ' repeated on the next call.
                Me.isComplete = True
                Return oLastResult
            End If

            Return oResultCount
        End Function

        ''' <summary>
        ''' Resets this tool's run and draw flags. In run mode it also clears its results and
        ''' recurses into each linked tool. In edit mode it only marks the linked tools incomplete,
        ''' so they rerun without their own links being cleared.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oPoint1Tool Is Nothing = False Then
                Select Case Mode
                    Case OperationMode.VsRunMode
                        Me.Results.Results.Clear()
                        oLastResult = 0
                        oPoint1Tool.ClearLinks(Mode)
                    Case OperationMode.VsEditMode
                        oPoint1Tool.isComplete = False

                    Case Else

                End Select

            End If

            If oPoint2Tool Is Nothing = False Then
                Select Case Mode
                    Case OperationMode.VsRunMode
                        Me.Results.Results.Clear()
                        oLastResult = 0
                        oPoint2Tool.ClearLinks(Mode)
                    Case OperationMode.VsEditMode
                        oPoint2Tool.isComplete = False

                    Case Else

                End Select

            End If
        End Function

        ''' <summary>
        ''' Unlinks by reference identity. Both slots are checked, so a tool linked as both points
        ''' is removed from both.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oPoint1Tool = True Then
                oPoint1Tool = Nothing
            End If
            If vsTool Is oPoint2Tool = True Then
                oPoint2Tool = Nothing
            End If
        End Function
        ''' <summary>
        ''' With HandlesOnly it only draws the existing results. Otherwise it runs Doit in edit mode
        ''' with one result per point tool, which returns the cached result if the tool is complete.
        ''' </summary>
        Public Overloads Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements IVisionTool.Draw

            If HandlesOnly Then
                Me.DrawResults(oMode)
            Else
                Return Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
            End If


        End Function
        ''' <summary>
        ''' Exits early once results are marked drawn, and in that case the linked tools are not
        ''' drawn either. In edit mode the point tools' results are drawn after this tool's, so they
        ''' appear on top.
        ''' </summary>
        Public Overloads Function DrawResults(ByVal oMode As OperationMode) As Integer Implements IVisionTool.DrawResults
            If oIsDrawComplete Then
                Exit Function
            End If

            vsDrawResults(eGraphic, ShowResults, InspectLabel, AlignType.ALIGN_TOPLEFT, oMode, Nothing, Results, oIsDrawComplete, "")

            If oMode = OperationMode.VsEditMode Then
                If oPoint1Tool Is Nothing = False Then
                    oPoint1Tool.DrawResults(OperationMode.VsRunMode)
                End If
                If oPoint2Tool Is Nothing = False Then
                    oPoint2Tool.DrawResults(OperationMode.VsRunMode)
                End If

            End If
        End Function
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function
        ''' <summary>
        ''' Keeps the graphics object and creates all five handles. A new empty result list is
        ''' assigned only when Path is not Nothing. With Nothing, the existing list is kept.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate

            If Path Is Nothing = True Then

            Else

                Results.Results = New ArrayList

            End If
        End Function
        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

        End Function
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
        End Function

        ''' <summary>
        ''' Always returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            Try
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Copies settings and the two source point names into a new tool built on the same camera
        ''' image and graphics. The linked tool objects and the results are not carried over.
        ''' </summary>
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim oNew As New Vs.ComputedLine(vsCamI, eGraphic)

            oNew.Name = Name
            oNew.angle = angle
            oNew.camera = camera

            oNew.height = height
            oNew.InspectLabel = InspectLabel

            oNew.InspectType = InspectType
            oNew.InspectMax = InspectMax
            oNew.InspectMin = InspectMin

            oNew.maxResults = maxResults
            oNew.AngleOffset = AngleOffset
            oNew.xOffset = xOffset
            oNew.yOffset = yOffset
            oNew.relAngle = relAngle
            oNew.relXpos = relXpos
            oNew.relYpos = relYpos

            oNew.ShowResults = ShowResults

            oNew.toolShape = toolShape
            oNew.width = width
            oNew.xPos = xPos
            oNew.yPos = yPos

            oNew.SourcePoint1Name = SourcePoint1Name
            oNew.SourcePoint2Name = SourcePoint2Name


            Return oNew

        End Function
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

        End Function
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton

        End Function
#End Region
#End Region

        ''' <summary>
        ''' Every query, read or write, reports Failed.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements IVisionTool.PropertyQuery
            Return ErrorCodes.Failed
        End Function
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

        End Function
    End Class
#End Region

End Class
