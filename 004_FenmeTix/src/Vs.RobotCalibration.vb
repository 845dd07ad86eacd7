' Defines a calibration vision tool whose rectangular region is set by a center point and a width
' and height, with four edge handles that the position setters keep in step. The file also defines
' the calibration target presets, the handle hit-test types, the result records and a result
' store, plus two string converters that build dropdown lists for property grids. Drawing in Doit,
' Draw and Show goes to the Graphics stored in eGraphic, so the constructor or InitTool must
' supply it first. Robot and vision point pairs are kept in two small arrays that the location
' properties expose. Target dots are added, removed and cleared through a shared list that Draw
' reads on every call.
Imports System.ComponentModel

Partial Public Class Vs

Partial Public Class RobotCalibration
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' The four edge handles follow the region. The xPos and yPos setters put top and bottom at
        ''' the horizontal center and left and right at the vertical center, each offset by half the
        ''' width or height. HandleTop and the other handle properties expose them, and Draw paints
        ''' them.
        ''' </summary>
        Private oTopHandle As New GHandle
        Private oLeftHandle As New GHandle
        Private oRightHandle As New GHandle
        Private oBottomHandle As New GHandle
        ''' <summary>
        ''' HandleAngle exposes this handle. Nothing in this class sets its position, and angle
        ''' always reads 0.
        ''' </summary>
        Private oAngleHandle As New GHandleRotate

        ''' <summary>
        ''' Defaults to 1, but the constructor overwrites it with VsGlobal.vsCamNum without the
        ''' range check in the camera setter.
        ''' </summary>
        Private CameraNumber As Integer = 1

        ''' <summary>
        ''' Backing value for Threshold. The setter accepts any integer without a range check.
        ''' </summary>
        Private oThreshold As Integer = 128
        Private oDarkSquares As Boolean = True
        Private oFilterDistFraction As Single = 0.5

        Private oDrawGraphics As Boolean = True


        ''' <summary>
        ''' The setter stores the center X and then moves the handles horizontally. For example,
        ''' xPos 100 with width 40 puts top and bottom at X 100, left at 80 and right at 120. Handle
        ''' Y values are left alone, so yPos has to be set as well.
        ''' </summary>
        <CategoryAttribute("Size"), DescriptionAttribute("X Position"), DefaultValueAttribute(0)> _
        Property xPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.xPos
            Get
                xPos = oXpos
            End Get
            Set(ByVal Value As Single)
                oXpos = Value
                oTopHandle.XPos = xPos
                oBottomHandle.XPos = xPos
                oLeftHandle.XPos = xPos - width / 2
                oRightHandle.XPos = xPos + width / 2
            End Set
        End Property


        ''' <summary>
        ''' The top handle gets the larger Y value. For example, yPos 50 with height 20 puts top at
        ''' 60, bottom at 40, and left and right at 50. Handle X values are left alone.
        ''' </summary>
        <CategoryAttribute("Size"), DescriptionAttribute("Y Position"), DefaultValueAttribute(0)> _
        Property yPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yPos
            Get
                yPos = oYpos
            End Get
            Set(ByVal Value As Single)
                oYpos = Value
                oTopHandle.Ypos = yPos + height / 2
                oBottomHandle.Ypos = yPos - height / 2
                oLeftHandle.Ypos = yPos
                oRightHandle.Ypos = yPos
            End Set
        End Property


        ''' <summary>
        ''' Always reads 0 and discards writes. The ReadOnly attribute also stops edits in a
        ''' property grid, so every angle-based value in Draw works out to zero.
        ''' </summary>
        <CategoryAttribute("Size"), DescriptionAttribute("Angle"), _
        DefaultValueAttribute(0), [ReadOnly](True)> _
        Public Property angle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.angle
            Get
                angle = 0
            End Get
            Set(ByVal Value As Single)
                'This command doesn't do anything for calibration tool
            End Set
        End Property

        ''' <summary>
        ''' This tool does not follow another tool, so relYpos, relXpos and relAngle all read 0 and
        ''' ignore writes.
        ''' </summary>
        <CategoryAttribute("Size"), DescriptionAttribute("Relative Y Position"), DefaultValueAttribute(0)> _
        Public Property relYpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relYpos
            Get
                relYpos = 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property


        <CategoryAttribute("Size"), DescriptionAttribute("Relative X Position"), DefaultValueAttribute(0)> _
        Public Property relXpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relXpos
            Get
                relXpos = 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <CategoryAttribute("Size"), DescriptionAttribute("Relative Angle"), DefaultValueAttribute(0)> _
        Public Property relAngle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relAngle
            Get
                relAngle = 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        ''' <summary>
        ''' The getter never assigns a value, so Visual Basic returns the Single default 0. The same
        ''' holds for yOffset and AngleOffset.
        ''' </summary>
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        <Browsable(False), CategoryAttribute("Settings"), DefaultValueAttribute(0), DescriptionAttribute("Y offset applied to result")> _
          Public Property yOffset() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yOffset
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get

            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        ''' <summary>
        ''' Only values from 1 to 24 inclusive are stored. Any other value shows an error dialog and
        ''' resets the camera to 1 instead of keeping the previous number. For example, setting 25
        ''' or 0 leaves camera at 1.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DefaultValueAttribute(0), DescriptionAttribute("Camera Number (1-6)")> _
        Public Property camera() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.camera
            Get
                camera = CameraNumber
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    CameraNumber = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    CameraNumber = 1
                End If
            End Set
        End Property

        ''' <summary>
        ''' Always NONE. ToolList skips tools whose ResultType is NONE, so this tool never appears
        ''' in that dropdown.
        ''' </summary>
        <CategoryAttribute("Results"), DefaultValueAttribute(0), DescriptionAttribute("Result Type")> _
        Public ReadOnly Property ResultType() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultType
            Get
                ResultType = FenmeTix.ObmeRelInterface.VsResultType.NONE
            End Get
        End Property

        ''' <summary>
        ''' No value is assigned, so this reads as the Boolean default False.
        ''' </summary>
        <CategoryAttribute("6. Results"), DescriptionAttribute("Output result if not found"), DefaultValueAttribute(0), System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get

            End Get
        End Property

        ''' <summary>
        ''' Always reports NONE, and writes have no effect.
        ''' </summary>
        <CategoryAttribute("Settings"), DefaultValueAttribute(0), DescriptionAttribute("Show Result Graphics")> _
        Public Property ShowResults() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return ObmeRelInterface.VsResultType.NONE
            End Get
            Set(ByVal Value As FenmeTix.ObmeRelInterface.VsResultType)

            End Set
        End Property

        ''' <summary>
        ''' Plain flag backed by oIsComplete. ClearLinks sets it back to False.
        ''' </summary>
        <CategoryAttribute("Status"), DefaultValueAttribute(0), DescriptionAttribute("Vision tool has been executed")> _
        Public Property isComplete() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no range check.
        ''' </summary>
        <CategoryAttribute("Results"), DefaultValueAttribute(0), DescriptionAttribute("Maximum number of requested results")> _
        Public Property maxResults() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.maxResults
            Get
                Return oMaxResults
            End Get
            Set(ByVal Value As Integer)
                oMaxResults = Value
            End Set
        End Property

        ''' <summary>
        ''' Converts the region center to PC coordinates through VsGlobal.VisionToPC and outlines a
        ''' blue rectangle at that point on eGraphic. The returned answer is never assigned, so
        ''' callers get 0.
        ''' </summary>
        Public Function Doit(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal rMode As FenmeTix.ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Doit
            Dim PcRect As Rectangle
            Dim answer As Integer
            Dim P1 As New PointF

            P1 = VsGlobal.VisionToPC(xPos, yPos, width, height)
            Dim pcHeight, pcWidth As Double
            PcRect = New Rectangle(P1.X, P1.Y, pcWidth, pcHeight)
            eGraphic.DrawRectangle(New Pen(Color.Blue), PcRect)
            Doit = answer
        End Function

        ''' <summary>
        ''' Only marks the tool as not executed. The function result is not assigned, so it returns
        ''' 0.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False

        End Function

        ''' <summary>
        ''' Has no state to release and returns the default 0.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As FenmeTix.ObmeRelInterface.IVisionTool) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearRelTool

        End Function

        ''' <summary>
        ''' Paints in three passes: a red outline for the region, then two rings for each target
        ''' dot, then the four edge handles. Neither oMode nor HandlesOnly changes what is drawn.
        ''' eGraphic must already be set by the constructor or InitTool.
        ''' </summary>
        Public Function Draw(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Draw
            Dim rPC As Rectangle
            rPC = New Rectangle
            rPC = VsGlobal.RectangleVis2PC(xPos, yPos, width, height)
            eGraphic.DrawRectangle(New Pen(Color.Red), rPC)

            Dim oObj As New VsDraw
            Dim Obj(1) As Double
            Dim oRotate(1, 1) As Double

            Dim oLoc(1), ResultPixel(1) As Double
            Dim ox, px, py As Single
            Dim PcLoc As PointF
            Dim rSize As Integer = 4
            ' angle always returns 0, so this is 0 as well.
            Dim angleRad As Double = angle * Math.PI / 180
            Dim oPoint As PointDefDouble

            ' Each entry comes from TargetAddDisplay, where Width and Height both hold the dot
            ' diameter, so each ring is drawn as a circle.
            For Each oPoint In oTargetDisplay
                rPC = New Rectangle

                ' Mirror Hatch on target locations
                rPC = VsGlobal.RectangleVis2PC(oPoint.X, oPoint.Y, oPoint.Width, oPoint.Height)
                ' The converted rectangle is shifted by one PC pixel to the right and down before
                ' the blue ring is drawn.
                rPC.X = rPC.X + 1
                rPC.Y = rPC.Y + 1
                eGraphic.DrawEllipse(New Pen(Color.Blue), rPC)

                ' The yellow ring is one vision unit larger before conversion and gets the same
                ' one-pixel shift, so it sits just outside the blue ring.
                rPC = VsGlobal.RectangleVis2PC(oPoint.X, oPoint.Y, oPoint.Width + 1, oPoint.Height + 1)
                rPC.X = rPC.X + 1
                rPC.Y = rPC.Y + 1
                eGraphic.DrawEllipse(New Pen(Color.Yellow), rPC)

                ' The dot center goes into oLoc, and MMToPixel converts it in place, because the
                ' same array is passed as both input and output.
                oLoc(0) = oPoint.X
                oLoc(1) = oPoint.Y


                VsGlobal.vsCamI.MMToPixel(oLoc, oLoc)

                'adjust for y flip from software camera
                oLoc(1) = oLoc(1) + 1

                ' Uses the pixel location, the yellow ring's PC width and vsFrameScale. For
                ' example, pixel X 100, ring width 10, scale 2 and rSize 4 give (100 - 5 + 0.5) *
                ' 2 - 4 + 8 = 195. py uses the same width term.
                px = ((oLoc(0) - rPC.Width / 2 + 0.5) * VsGlobal.vsFrameScale) - rSize + (rSize * VsGlobal.vsFrameScale)
                py = ((oLoc(1) - rPC.Width / 2 + 0.5) * VsGlobal.vsFrameScale) - rSize + (rSize * VsGlobal.vsFrameScale)
            Next

            PcLoc = New PointF
            PcLoc = VsGlobal.VisionToPC(oTopHandle.XPos, oTopHandle.Ypos, oTopHandle.Width, oTopHandle.Width)
            ' Handle squares use the global handle size for both sides, so their on-screen size
            ' does not depend on the region size.
            ox = VsGlobal.getHandleSize()
            rPC = New Rectangle
            rPC = VsGlobal.RectangleVis2PC(oTopHandle.XPos, oTopHandle.Ypos, ox, ox)
            ' Each handle is outlined in red first and then filled with VsGlobal.HandleColor over
            ' the same rectangle.
            eGraphic.DrawRectangle(New Pen(Color.Red), rPC)
            eGraphic.FillRectangle(New SolidBrush(VsGlobal.HandleColor), rPC)

            rPC = VsGlobal.RectangleVis2PC(oLeftHandle.XPos, oLeftHandle.Ypos, ox, ox)
            eGraphic.DrawRectangle(New Pen(Color.Red), rPC)
            eGraphic.FillRectangle(New SolidBrush(VsGlobal.HandleColor), rPC)

            rPC = VsGlobal.RectangleVis2PC(oRightHandle.XPos, oRightHandle.Ypos, ox, ox)
            eGraphic.DrawRectangle(New Pen(Color.Red), rPC)
            eGraphic.FillRectangle(New SolidBrush(VsGlobal.HandleColor), rPC)

            rPC = VsGlobal.RectangleVis2PC(oBottomHandle.XPos, oBottomHandle.Ypos, ox, ox)
            eGraphic.DrawRectangle(New Pen(Color.Red), rPC)
            eGraphic.FillRectangle(New SolidBrush(VsGlobal.HandleColor), rPC)
        End Function

        ''' <summary>
        ''' Draws nothing and returns 0.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
        End Function

        ''' <summary>
        ''' Show is Draw in edit mode, so the region, the target rings and the handles are all
        ''' painted.
        ''' </summary>
        Public Function Show() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Show
            Draw(ObmeRelInterface.OperationMode.VsEditMode, False)
        End Function

        ''' <summary>
        ''' Stores only the Graphics target. Path and camImage are not used here.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
        End Function

        ''' <summary>
        ''' Writes nothing and returns 0.
        ''' </summary>
        Public Function SaveTool(ByVal Path As String) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SaveTool
        End Function

        ''' <summary>
        ''' Top Handle of the region
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleTop
            Get
                ' Returns the handle object itself, so a caller that moves it changes this tool's
                ' handle. It does not change xPos or yPos.
                HandleTop = oTopHandle
            End Get
        End Property

        ''' <summary>
        ''' Bottom Handle of the region
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleBottom
            Get
                ' Returns the bottom handle object itself. Moving it does not update the region.
                HandleBottom = oBottomHandle
            End Get
        End Property

        ''' <summary>
        ''' Left Handle of the region
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property HandleLeft() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleLeft
            Get
                ' Returns the left handle object itself.
                HandleLeft = oLeftHandle
            End Get
        End Property

        ''' <summary>
        ''' Right Handle of the region
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleRight
            Get
                ' Returns the right handle object itself.
                HandleRight = oRightHandle
            End Get
        End Property

        ''' <summary>
        ''' Rotate Handle of the region
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As GHandleRotate Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleAngle
            Get
                ' Returns the rotate handle object, which this class never positions.
                Return oAngleHandle
            End Get

        End Property

        ''' <summary>
        ''' Indexing is zero-based here. An empty list or a bad index raises an exception that is
        ''' caught, so the property returns Nothing instead.
        ''' </summary>
        Public ReadOnly Property ResultSelected() As VisionResult
            Get
                Try
                    ResultSelected = oResults(oResultSelected)
                Catch
                    ResultSelected = Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Returns the total number of results found by the correlation search.
        ''' </summary>
        Public ReadOnly Property ResultCount() As Integer
            Get
                ' Reads the live count of oResults.
                Return oResults.Count
            End Get
        End Property

        ''' <summary>
        ''' Selects/returns which result index to Return information about.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ResultSelect() As Integer
            Get
                Return oResultSelected
            End Get
            Set(ByVal Value As Integer)
                ' Values are zero-based and must lie between 0 and Count-1. Anything else is
                ' ignored silently and the previous selection stays.
                If Value < oResults.Count And Value >= 0 Then oResultSelected = Value

            End Set
        End Property

        ''' <summary>
        ''' The hit test covers the whole region through VsGlobal.vsContains. Handle hits are tested
        ''' separately by GHandle.Contains.
        ''' </summary>
        Public Function Contains(ByVal Point As PointF) As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.Contains
            Contains = VsGlobal.vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Returns 0 when the guarded block finishes and 1 if it throws.
        ''' </summary>
        Public Function Dispose() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Dispose
            Try


                Return 0

            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' The result is never assigned, so callers receive Nothing.
        ''' </summary>
        Public Function Clone() As FenmeTix.ObmeRelInterface.IVisionTool Implements FenmeTix.ObmeRelInterface.IVisionTool.Clone

        End Function

        ''' <summary>
        ''' Leaves every ByRef array untouched and returns 0, so the tool offers no buttons.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetToolButtons

        End Function

        ''' <summary>
        ''' Does nothing and returns 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SetToolButton

        End Function

        ''' <summary>
        ''' Rejects every property name with InvalidInspectionToolProperty, whatever the Mode, and
        ''' leaves Value unchanged.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery
            Return PVCOMM.VisionServer.ErrorCodes.InvalidInspectionToolProperty
        End Function

        ''' <summary>
        ''' Reports one result named "NONE" with index 0 and returns 0. ToolResultNames appends this
        ''' list after its six fixed entries when this tool is the first relative tool.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef ResultIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(0)
            ReDim ResultIndex(0)
            ResultNames(0) = "NONE"
            ResultIndex(0) = 0
        End Function

        ''' <summary>
        ''' Stores the Graphics target and takes the camera from VsGlobal.vsCamNum. It then zeroes
        ''' columns 0 and 1 of rows 0 to 3 in both location arrays. Column 2 keeps its default 0,
        ''' and camImage is not used.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Graphics)
            eGraphic = GraphicObj
            CameraNumber = VsGlobal.vsCamNum
            Dim ii As Integer
            For ii = 0 To 3
                oRobotLocation(ii, 0) = 0
                oRobotLocation(ii, 1) = 0
                oVisionLocation(ii, 0) = 0
                oVisionLocation(ii, 1) = 0
            Next ii

        End Sub

        ''' <summary>
        ''' vsCalType holds the chosen mode and defaults to CameraAboveRobot. The members are
        ''' numbered from 0 in declaration order, so reordering them changes their integer values.
        ''' </summary>
        Public Enum CalType
            CameraOnly 'Camera Calibration without robot movement.
            CameraAboveRobot 'Camera on fixed looking at robot
            CameraOnRobot  'Camera on Robot self looking at field
            CameraUpstream 'Camera located upstream of robot and robot is run by belt
            CameraManual ' Camera checks location of target for same results as calibration
            CameraUpward  'Camera location is above robot
        End Enum
        ''' <summary>
        ''' These are plain public fields with no validation. Their initial values are the starting
        ''' configuration of every new tool.
        ''' </summary>
        Public vsAutoMoveRobot As Boolean = True
        Public vsAutoLocate As Boolean = True

        Public vsAutoFreeRobot As Boolean = True
        Public vsAutoFreeJt1 As Boolean = True
        Public vsAutoFreeJt2 As Boolean = True
        Public vsAutoFreeJt3 As Boolean = True
        Public vsAutoFreeJt4 As Boolean = True
        Public vsAutoFreeJt5 As Boolean = True
        Public vsAutoFreeJt6 As Boolean = True

        Public vsUseZ As Boolean = False
        Public vsUseAvgZ As Boolean = False

        ''' <summary>
        ''' Vacuum and tool-extend settings, stored as plain values. Nothing in this class reads
        ''' them.
        ''' </summary>
        Public vsUseVacuum As Boolean = False
        Public vsVacuumAddr As Integer = 13
        Public vsToolExtendAddr As Integer = 0
        Public vsApproachHeight As Single = 25.4

        Public vsDelayVacuum As Integer = 500
        Public vsDelayExtend As Integer = 1000

        Public vsIsDarkTarget As Boolean = True
        Public vsIsGridDark As Boolean = True
        Public vsCalType As CalType = CalType.CameraAboveRobot
        ''' <summary>
        ''' A new CalTarget starts with the Large preset values: square size 20, pitch 30 and pixel
        ''' area 50.
        ''' </summary>
        Public vsCalTarget As New CalTarget 'Holds the information for the size of the calibration target
        Public vsRobot As Integer = 1
        Public vsCalLink As Integer = 3
        Public vsBelt As Integer = 2
        '********************************************************
        'These are the functions used in the setup tool.

        'Indicates that the threshold should be based on a timer
        Public Property vsEnableThresholdTimer() As Boolean
            Get
                ' Reads the public EnableThresholdTimer field. Writing that field directly skips
                ' the wait in the setter below.
                Return EnableThresholdTimer
            End Get
            Set(ByVal Value As Boolean)
                ' Turning the flag off after it was on clears it, then spins for about 0.2 seconds
                ' of DateAndTime.Timer while pumping Application.DoEvents. This lets pending
                ' messages on the UI thread see the false value before the setter returns. Setting
                ' True, or setting False when it is already false, takes effect at once.
                If Value = False Then
                    If EnableThresholdTimer = True Then
                        EnableThresholdTimer = False
                        Dim startTime As Double
                        startTime = DateAndTime.Timer
                        While DateAndTime.Timer - startTime < 0.2 ' This will allow timer to set false
                            Application.DoEvents()
                        End While

                    End If
                    ' The flag is cleared again after the wait, in case a pumped event set it
                    ' during the loop.
                    EnableThresholdTimer = False
                Else
                    EnableThresholdTimer = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Public backing field for vsEnableThresholdTimer, defaulting to False.
        ''' </summary>
        Public EnableThresholdTimer As Boolean = False
        ''' <summary>
        ''' Returns the threshold value to be used for the calibration tool
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Threshold() As Integer
            Get

                ' Defaults to 128.
                Threshold = oThreshold
            End Get
            Set(ByVal Value As Integer)
                oThreshold = Value
            End Set
        End Property

        ''' <summary>
        ''' Indicates that the dark (black) portion of the target is used for detection
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property DarkSquares() As Boolean
            Get
                ' Defaults to True through oDarkSquares.
                DarkSquares = oDarkSquares
            End Get
            Set(ByVal Value As Boolean)
                oDarkSquares = Value
            End Set
        End Property

        'Array to hold the robotic locations
        Default Public Property RobotLocations(ByVal pos As Integer, ByVal axis As Integer) As Double
            ' X,Y
            '1 0,0
            '2 1,0
            '3 0,1
            '4 1,1
            Get
                ' Because this is the Default property, tool(pos, axis) reaches it. pos runs from
                ' 0 to 3 and axis from 0 to 2. Any index outside those bounds throws
                ' IndexOutOfRangeException.
                Return oRobotLocation(pos, axis)
            End Get
            Set(ByVal Value As Double)
                oRobotLocation(pos, axis) = Value
            End Set
        End Property
        ''' <summary>
        ''' Upper bounds in Visual Basic are inclusive, so this is 4 rows by 3 columns.
        ''' RobotLocations, RobotCoordinates and Item all read and write this one array.
        ''' </summary>
        Dim oRobotLocation(3, 2) As Double

        ''' <summary>
        ''' The names the calibration dialogs use for RobotLocations.
        ''' </summary>
        Public Property RobotCoordinates(ByVal pos As Integer, ByVal axis As Integer) As Double
            Get
                ' An alias over oRobotLocation. A write here is visible through RobotLocations and
                ' Item.
                Return oRobotLocation(pos, axis)
            End Get
            Set(ByVal Value As Double)
                oRobotLocation(pos, axis) = Value
            End Set
        End Property
        Public Property Item(ByVal pos As Integer, ByVal axis As Integer) As Double
            Get
                ' A third accessor for the same robot array. Plain tool(pos, axis) syntax goes to
                ' RobotLocations, the Default property, not to this one.
                Return oRobotLocation(pos, axis)
            End Get
            Set(ByVal Value As Double)
                oRobotLocation(pos, axis) = Value
            End Set
        End Property

        'Array to hold the vision locations
        Public Property VisionLocations(ByVal pos As Integer, ByVal axis As Integer) As Double
            Get
                ' Reads and writes its own 4 by 3 array, kept apart from the robot points, with
                ' the same index bounds.
                Return oVisionLocation(pos, axis)
            End Get
            Set(ByVal Value As Double)
                oVisionLocation(pos, axis) = Value
            End Set
        End Property
        Dim oVisionLocation(3, 2) As Double

        Public Property DrawGraphics() As Boolean
            Get
                ' Plain flag backed by oDrawGraphics, defaulting to True.
                DrawGraphics = oDrawGraphics
            End Get
            Set(ByVal Value As Boolean)
                oDrawGraphics = Value
            End Set
        End Property

        Public vsOverrideThreshold As Boolean = False

        ''' <summary>
        ''' Holds the VisionResult entries that ResultSelected reads. oResultSelected is a
        ''' zero-based index into this list.
        ''' </summary>
        Dim oResults As New ArrayList
        Dim oResultCount As Integer = 0
        Dim oResultSelected As Integer = 0

        ''' <summary>
        ''' Holds the PointDefDouble dots that Draw paints as rings. TargetAddDisplay,
        ''' TargetRemoveDisplay and TargetClear are the methods that change it.
        ''' </summary>
        Dim oTargetDisplay As New ArrayList
        ''' <summary>
        ''' Adds a dot to target the display
        ''' </summary>
        Public Sub TargetAddDisplay(ByVal xPos As Single, ByVal yPos As Single, ByVal Dia As Single)
            ' The diameter is used as both width and height. The coordinates are kept exactly as
            ' passed, in the same units Draw later hands to RectangleVis2PC.
            Dim po As New PointDefDouble
            po.Width = Dia
            po.Height = Dia
            po.X = xPos
            po.Y = yPos
            oTargetDisplay.Add(po)
        End Sub
        ''' <summary>
        ''' Removes a dot from display
        ''' </summary>
        ''' <param name="xPos">Dot location</param>
        ''' <param name="yPos">Dot location</param>
        Public Sub TargetRemoveDisplay(ByVal xPos As Single, ByVal yPos As Single)
            ' A dot matches when the floor of its coordinates equals the floor of the arguments.
            ' For example, removing (10.9, 5.2) matches a dot at (10.1, 5.7). Int rounds down, so
            ' -0.5 becomes -1 and will not match 0.2.
            Dim ppos As PointDefDouble
            For Each ppos In oTargetDisplay
                If Int(xPos) = Int(ppos.X) Then
                    If Int(yPos) = Int(ppos.Y) Then
                        ' Only the first match is removed. Exit For is needed because an ArrayList
                        ' changed during For Each makes the next step throw
                        ' InvalidOperationException. If nothing matches, the list is unchanged.
                        oTargetDisplay.Remove(ppos)
                        Exit For
                    End If
                End If
            Next
        End Sub
        Public Sub TargetClear()
            ' After this, Draw paints no target rings until dots are added again.
            oTargetDisplay.Clear()
        End Sub


    End Class

    ''' <summary>
    ''' Serializable settings for the calibration grid. Choosing a preset in TargetSize rewrites the
    ''' square size, pitch and pixel area. Editing any of those three through its property marks the
    ''' target as Custom.
    ''' </summary>
    <Serializable()> _
    Public Class CalTarget
        ''' <summary>
        ''' Defaults to Large, which matches the initial field values of 20, 30 and 50.
        ''' </summary>
        Private CalType As TargetType = TargetType.Large
        Public SqSize As Double = 20 'in mm
        Public SqPitch As Double = 30 'in mm
        Public SqPixelArea As Integer = 50 'Minimum pixel area for the
        Public FilterDistFraction As Single = 20
        Public Enum TargetType
            Small
            Medium
            Large
            Custom
        End Enum
        Public Property TargetSize() As TargetType
            Get
                Return CalType
            End Get
            Set(ByVal Value As TargetType)
                ' Custom leaves the current values in place. In every preset the pitch is 1.5
                ' times the square size: 30/20, 15/10 and 7.5/5. The pixel area stays 50 in all
                ' three.
                Select Case Value
                    Case TargetType.Custom

                    Case TargetType.Large
                        SqSize = 20
                        SqPitch = 30
                        SqPixelArea = 50
                    Case TargetType.Medium
                        SqSize = 10
                        SqPitch = 15
                        SqPixelArea = 50
                    Case TargetType.Small
                        SqSize = 5
                        SqPitch = 7.5
                        SqPixelArea = 50
                End Select

            End Set
        End Property
        ''' <summary>
        ''' Setting this through the property marks the target Custom. Writing the public SqSize
        ''' field directly does not.
        ''' </summary>
        Public Property SquareSize() As Double

            Get
                Return SqSize
            End Get
            Set(ByVal Value As Double)
                SqSize = Value
                CalType = TargetType.Custom

            End Set
        End Property
        ''' <summary>
        ''' Same rule as SquareSize: the property marks the target Custom, and the SqPitch field
        ''' does not.
        ''' </summary>
        Public Property SquarePitch() As Double
            Get
                Return SqPitch
            End Get
            Set(ByVal Value As Double)
                SqPitch = Value
                CalType = TargetType.Custom
            End Set
        End Property
        ''' <summary>
        ''' Same rule for the minimum pixel area.
        ''' </summary>
        Public Property SquarePixelArea() As Integer
            Get
                Return SqPixelArea
            End Get
            Set(ByVal Value As Integer)
                SqPixelArea = Value
                CalType = TargetType.Custom
            End Set
        End Property


    End Class

    ''' <summary>
    ''' This is the class used to store the vision setup information
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VisionSetupObject
        ''' <summary>
        ''' A simple record of a robot X, Y and Z position paired with a vision X and Y position. It
        ''' has no behavior.
        ''' </summary>
        Public RobXposition As Single
        Public RobYposition As Single
        Public RobZposition As Single
        Public VisXposition As Single
        Public VisYposition As Single
    End Class
    ''' <summary>
    ''' Defines the data type for the vision handles
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class GHandle
        ''' <summary>
        ''' Width and Height take the global handle size when the handle is created, and Contains
        ''' refreshes them on every call.
        ''' </summary>
        Public XPos As Double
        Public Ypos As Double
        Public Width As Double = VsGlobal.getHandleSize()
        Public Height As Double = VsGlobal.getHandleSize()

        ''' <summary>
        ''' Returns true if the point is contained in the Handle
        ''' </summary>
        ''' <param name="Point">The point specified in the format of a .net Pointf</param>
        ''' <remarks></remarks>
        Function Contains(ByVal Point As System.Drawing.PointF) As Boolean
            ' Scale 1.0 makes the hit box exactly one handle size. The size is refreshed first so
            ' that hit tests follow the current global handle size. The vision-space point is
            ' converted with zero size, so the point and the box are both compared in PC
            ' coordinates.
            Dim Scale As Double = 1.0 'Zoom Level
            Dim HandleRect As System.Drawing.Rectangle
            HandleRect = New System.Drawing.Rectangle
            Me.Width = VsGlobal.getHandleSize()
            Me.Height = VsGlobal.getHandleSize()
            HandleRect = VsGlobal.RectangleVis2PC(XPos, Ypos, Width * Scale, Height * Scale)

            Dim vsPoint As New Drawing.Point
            vsPoint = VsGlobal.VisionToPCPoint(Point.X, Point.Y, 0, 0)

            Return HandleRect.Contains(vsPoint)
        End Function
    End Class

    <Serializable()> _
    Public Class GHandleRotate

        Public XPos As Double
        Public YPos As Double
        Public Radius As Single = VsGlobal.getHandleSize()

        ''' <summary>
        ''' Returns true if the point is contained in the Handle
        ''' </summary>
        ''' <param name="Point">The point specified in the format of a .net Pointf</param>
        ''' <remarks></remarks>
        Function Contains(ByVal Point As System.Drawing.PointF) As Boolean

            ' Scale 2 makes the hit box twice the radius on each side. For example, a handle size
            ' of 8 gives a 16 by 16 box.
            Dim Scale As Single = 2.0 'Make the Radius a little larger
            Dim HandleRect As System.Drawing.Rectangle
            HandleRect = New System.Drawing.Rectangle
            ' The radius is refreshed from the global handle size before each test, the same way
            ' GHandle does it.
            Me.Radius = VsGlobal.getHandleSize()
            HandleRect = VsGlobal.RectangleVis2PC(XPos, YPos, Radius * Scale, Radius * Scale)

            Dim vsPoint As New Drawing.Point
            vsPoint = VsGlobal.VisionToPCPoint(Point.X, Point.Y, 0, 0)

            Return HandleRect.Contains(vsPoint)

        End Function
    End Class

    'Defines the data type for the vision results when they are returned
    <Serializable()> _
    Public Class VisionResult
        ''' <summary>
        ''' Position and angle of one result. The robot orientation defaults to pitch 180 with yaw
        ''' and roll at 0.
        ''' </summary>
        Public Xpos As Double = 0
        Public Ypos As Double = 0
        Public Theta As Double = 0

        'Robot location
        Public RobXPos As Double = 0 'Robot Location in X
        Public RobYPos As Double = 0 'Robot Location in Y
        Public RobZPos As Double = 0 'Robot Location in Z
        Public RobYawPos As Double = 0 'Robot Orientation Yaw
        Public RobPitchPos As Double = 180 'Robot Orientation Pitch
        Public RobRollPos As Double = 0 ' Robot Orientation Roll


        ''' <summary>
        ''' ObjectID and ObjectIndex both start at 0 until a search fills them in.
        ''' </summary>
        Public ObjectID As Integer = 0 'ID given by the sort for pattern search
        Public ObjectIndex As Integer = 0 'Original Index on the pattern search
        'Data used for common results that each vision tool needs to support.
        Public sData() As Single 'Used for double data
        ''' <summary>
        ''' Both arrays are Nothing until assigned. ResultsData and ResultiData return them as they
        ''' are, so callers must check for Nothing.
        ''' </summary>
        Public iData() As Integer 'Used for integer data
        Public InspectActual As Single = 0.0
        Public InspectStatus As Integer = 0
        Public ObjectErrorCode As Integer = 0
        Public ObjectErrorCodeString As String = ""

        'General parameters for all tools
        Public vsToolX As Double 'X position of the tool
        Public vsToolY As Double
        Public vsToolWidth As Double
        Public vsToolHeight As Double
        Public vsToolAngle As Double
        Public vsStringData As String
        ''' <summary>
        ''' KeyNumber is NonSerialized, so it comes back as 0 after deserialization.
        ''' </summary>
        <NonSerialized()> _
        Public KeyNumber As Integer
    End Class

    ''' <summary>
    ''' Defines a class which can aid in storing results
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ResultObject
        ''' <summary>
        ''' Both fields are NonSerialized. Binary deserialization does not run field initializers,
        ''' so after a round trip oResults is Nothing and the selection is 0.
        ''' </summary>
        <NonSerialized()> _
        Private oResults As New ArrayList
        <NonSerialized()> _
       Private oResultSelected As Integer = 0

        Public ReadOnly Property ResultSelected() As VisionResult
            Get

                ' There is no guard here. An empty list throws ArgumentOutOfRangeException, unlike
                ' RobotCalibration.ResultSelected, which returns Nothing in that case.
                ResultSelected = oResults(oResultSelected)

            End Get
        End Property
        ''' <summary>
        ''' Returns the total number of results found by the correlation search.
        ''' </summary>
        Public ReadOnly Property ResultCount() As Integer
            Get
                ' The guard covers the Nothing list left behind by deserialization.
                If Results Is Nothing Then Return 0
                Return Results.Count

            End Get
        End Property
        ''' <summary>
        ''' Selects which result to Return.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ResultSelect() As Integer
            Get
                ' The public selection is one-based. Internal index 0 is reported as 1.
                Return oResultSelected + 1
            End Get
            Set(ByVal Value As Integer)

                ' Accepts values from 1 to Count. For example, with 3 results, setting 3 selects
                ' internal index 2, while 0 or 4 is ignored and the old selection stays.
                If Value <= Results.Count And Value > 0 Then
                    oResultSelected = Value - 1

                End If
            End Set
        End Property

        ''' <summary>
        ''' Replacing the list does not change oResultSelected.
        ''' </summary>
        Public Property Results() As ArrayList
            Get
                Return oResults

            End Get
            Set(ByVal Value As ArrayList)
                oResults = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads the selected entry and narrows its Double X to Single. An empty list throws.
        ''' </summary>
        Public ReadOnly Property ResultXPos() As Single
            Get
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)

                Return (VResult.Xpos)

            End Get
        End Property
        ''' <summary>
        ''' Y location of the result selected.
        ''' </summary>
        Public ReadOnly Property ResultYPos() As Single
            Get
                ' Reads Y from the same selected entry, with the same narrowing to Single.
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return (VResult.Ypos)
            End Get
        End Property
        ''' <summary>
        ''' Angle of the result selected.
        ''' </summary>
        Public ReadOnly Property ResultAngle() As Single
            Get
                ' Returns Theta narrowed to Single.
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return VResult.Theta
            End Get
        End Property
        ''' <summary>
        ''' Returns the Sorted ID of the result selected- Corresponds to the ID given to the display order.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ObjectID() As Integer
            Get
                ' Reads the ID stored on the selected entry.
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return VResult.ObjectID
            End Get

        End Property

        ''' <summary>
        ''' Index of the original data point
        ''' </summary>
        Public ReadOnly Property ObjectIndex() As Integer
            Get
                ' Reads the index stored on the selected entry.
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return VResult.ObjectIndex
            End Get
        End Property

        ''' <summary>
        ''' Gets/Sets the result's inspection status to override the calculated value.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ResultInspectStatus() As Integer
            Get
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return VResult.InspectStatus
            End Get
            Set(ByVal Value As Integer)
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                ' VisionResult is a class, so this updates the stored entry itself. Anyone else
                ' holding the list sees the change.
                VResult.InspectStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the result error code
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ResultErrorCode() As Integer
            Get
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                Return VResult.ObjectErrorCode
            End Get
            Set(ByVal Value As Integer)
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                ' Changes the error code on the stored entry in place, like ResultInspectStatus
                ' does.
                VResult.ObjectErrorCode = Value
            End Set
        End Property

        Public ReadOnly Property ResultsData() As Single()
            Get
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                ' Returns the array reference held by the entry. Changes made through it reach the
                ' stored result.
                Return VResult.sData
            End Get
        End Property

        Public ReadOnly Property ResultiData() As Integer()
            Get
                Dim VResult As VisionResult
                VResult = oResults(oResultSelected)
                ' Returns the integer array reference, which may be Nothing.
                Return VResult.iData
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A property-grid converter that lists tools able to produce results. GetStandardValues
    ''' rebuilds the array on every call, so the four initial names never show up.
    ''' </summary>
    Public Class ToolList
        Inherits System.ComponentModel.StringConverter

        Private ToolNames() As String = {"one", "two", "three", "four"}
        Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

            ' Starts each call from a single "NONE" entry, dropping the previous list.
            ReDim ToolNames(0)

            ToolNames(0) = "NONE"
            Dim ii As Integer = 1
            Dim vstool As FenmeTix.ObmeRelInterface.IVisionTool
            For Each vstool In VsGlobal.vsToolList
                If Not (vstool Is Nothing) Then
                    ' Null tools and tools whose ResultType is NONE are skipped. Each remaining
                    ' tool is added as "Name (type description)", growing the array by one slot.
                    If vstool.ResultType <> ObmeRelInterface.VsResultType.NONE Then
                        ReDim Preserve ToolNames(ii)
                        ToolNames(ii) = vstool.Name & " (" & VsGlobal.VsToolTypeDescription(vstool.Type) & ")"
                        ii = ii + 1
                    End If
                End If
            Next
            ' The whole array is sorted, "NONE" included, so "NONE" is not guaranteed to be first.
            ' For example, "Alpha (x)" sorts before it.
            System.Array.Sort(ToolNames)
            Return New TypeConverter.StandardValuesCollection(ToolNames)
        End Function
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            ' Non-exclusive, so the grid also accepts typed text that is not in the list.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' A property-grid converter that lists the outputs of the current tool's first relative tool.
    ''' Six fixed outputs use the negative codes -1 to -6. Entries from GetResultList keep whatever
    ''' index that tool supplies, for example 0 from RobotCalibration.
    ''' </summary>
    Public Class ToolResultNames
        Inherits System.ComponentModel.StringConverter

        Public Enum iResultType As Integer
            NONE = -1
            Inspect_Passed = -2
            Inspect_Actual = -3
            Result_X_Pos = -4
            Result_Y_Pos = -5
            Result_Angle = -6
        End Enum

        Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim ii As Integer
            Dim RelTool As FenmeTix.ObmeRelInterface.IVisionTool


            Dim ToolNames(5) As String
            Dim ToolIndex(5) As Integer
            'The default output for any inspection tool

            If VsGlobal.vsCurrentTool.RelateiveToolList.Count = 0 Then
                ' With no relative tools, the result is a one-item list whose item is Nothing. The
                ' fixed names are not filled in on this path.
                ReDim ToolNames(0)
                Return New TypeConverter.StandardValuesCollection(ToolNames)
            Else
                ' Only the first relative tool is consulted. Any others are ignored.
                RelTool = VsGlobal.vsCurrentTool.RelateiveToolList.Item(0)
            End If

            ' These six fixed entries always come first, in this order.
            ToolNames(0) = "NONE"
            ToolIndex(0) = iResultType.NONE

            ToolNames(1) = "InspectPassed"
            ToolIndex(1) = iResultType.Inspect_Passed

            ToolNames(2) = "InspectActual"
            ToolIndex(2) = iResultType.Inspect_Actual

            ToolNames(3) = "ResultXPos"
            ToolIndex(3) = iResultType.Result_X_Pos

            ToolNames(4) = "ResultYPos"
            ToolIndex(4) = iResultType.Result_Y_Pos

            ToolNames(5) = "ResultAngle"
            ToolIndex(5) = iResultType.Result_Angle

            Dim ResultNames() As String = Nothing
            Dim ResultIndex() As Integer = Nothing
            If Not (RelTool Is Nothing) Then
                If Not (RelTool Is Nothing) Then RelTool.GetResultList(ResultNames, ResultIndex)
                If Not (ResultNames Is Nothing) Then
                    ' Tool-supplied names go after the fixed six. For example, RobotCalibration's
                    ' single "NONE" makes nameCount 6 and the arrays grow to 7, so "NONE" appears
                    ' twice. ToolIndex is filled position by position alongside the names.
                    Dim nameCount As Integer = ToolNames.Length
                    ' The new upper bound is nameCount - 1 + Length, which makes the total length
                    ' nameCount + Length.
                    ReDim Preserve ToolNames(nameCount - 1 + ResultNames.Length)
                    ReDim Preserve ToolIndex(nameCount - 1 + ResultIndex.Length)
                    For ii = 0 To ResultNames.Length - 1
                        ToolNames(nameCount + ii) = ResultNames(ii)
                        ToolIndex(nameCount + ii) = ResultIndex(ii)
                    Next
                End If
            End If
            ' Returns only the names, unsorted, so the fixed entries keep their order, unlike in
            ' ToolList.
            Return New TypeConverter.StandardValuesCollection(ToolNames)
        End Function
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            ' Tells the grid to offer a dropdown for this property.
            Return True
        End Function
        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            ' Non-exclusive, as in ToolList.
            Return False
        End Function
    End Class

    Partial Public Class GlobalTemplateList
        Inherits System.ComponentModel.StringConverter

        Private ToolNames() As String = {"one", "two", "three", "four"}
    End Class

End Class
