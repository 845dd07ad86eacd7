' Holds two nested parts of Vs: PixelWindowColor, and SensorWindow, a vision tool that counts
' pixels in a rectangle. PixelWindowColor declares index enums for its setting and result slots.
' It maps its pixel mode and shape onto one main pixel-counting object and three per-channel
' objects, runs them, can threshold or edge-filter the camera image inside its window, and
' converts RGB means to hue, saturation, value and intensity. SensorWindow keeps its geometry in
' sSize and its operation settings in iOpr. It can be placed relative to a linked tool in oVt(0),
' whose results decide where its window lands. Doit runs the linked tool first, then the window
' once per good parent result, and caches the outcome through isComplete until ClearLinks resets
' it. Draw and DrawResults then render the tool and its results.
Option Strict Off
Option Explicit On
Imports System
Imports System.Drawing
Imports System.ComponentModel

Partial Public Class Vs

    Partial Public Class PixelWindowColor
        Implements FenmeTix.ObmeRelInterface.IVisionTool
        Public Enum LFInspectType
            NONE = 0
            RESULT_NORMALIZED
            RESULT_FIXED
        End Enum

        ''' <summary>
        ''' Slot order for the size array. SensorWindow reads the same positions as literals in
        ''' sSize: width 2, height 3, angle 4, relative x/y/angle 5/6/7, and x/y/angle offsets
        ''' 8/9/10.
        ''' </summary>
        Public Enum eAsize
            oXpos = 0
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

        ''' <summary>
        ''' Ordinal slots from 0: min, max and actual first, then nominal, tolerance and actual for
        ''' red, green and blue in turn, then one error slot per channel.
        ''' </summary>
        Public Enum sInspect
            oInsMin = 0
            oInsMax
            oInsActual
            oInsNomRed
            oInsTolRed
            oInsActualRed
            oInsNomGreen
            oInsTolGreen
            oInsActualGreen
            oInsNomBlue
            oInsTolblue
            oInsActualBlue
            oInsRedErr
            oInsGreenErr
            oInsBlueErr
        End Enum

        ''' <summary>
        ''' oInsStt is slot 2, the index SensorWindow.Doit uses in iIns(2) for the inspection status
        ''' it resets, passes to InspectionTest and stores in each result's InspectStatus.
        ''' </summary>
        Public Enum iInspect
            oInsType = 0
            oInsLabelType
            oInsStt
            oInsSttRed
            oInsSttGreen
            oInsSttBlue
            oInsLabelDisplay
        End Enum

        Public Enum oVisionTools
            oRelTool = 0
        End Enum

        ''' <summary>
        ''' oHueOffset is slot 0 of the single-valued operation settings. The HueOffset value is
        ''' what Rgb2Hsv adds to every computed hue.
        ''' </summary>
        Public Enum sOperate
            oHueOffset = 0
        End Enum

        ''' <summary>
        ''' Slot order for iOpr. In SensorWindow, camera reads iOpr(0), ShowResults reads iOpr(6)
        ''' and maxResults reads iOpr(7), which matches oCamera, oShowResults and oMaxResults here.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oWindowMode
            oBitPlane
            oCountWhitePixels
            oThreshold
            oShape
            oShowResults
            oMaxResults
        End Enum

        ''' <summary>
        ''' SetToolProperties and PerformOperation both branch on these modes. Only GRAY_STATS also
        ''' drives the three per-channel counting objects.
        ''' </summary>
        Public Enum iPixelMode
            BINARY_STATS = 0
            GRAY_STATS
            EDGE_LEVEL
        End Enum

        ''' <summary>
        ''' SQUARE and RECTANGULAR are handled the same way (non-circular window). Only ROUND
        ''' switches the counting objects to a circular area.
        ''' </summary>
        Public Enum iShape
            SQUARE = 0
            ROUND
            RECTANGULAR
        End Enum

        Public Enum InspectLabelDisplayMode
            RGB_DISPLAY = 0
            HSVI_DISPLAY
        End Enum

        ''' <summary>
        ''' Order of the colour outputs: three channel means, three channel percentages, then the
        ''' four HSVI components produced by Rgb2Hsv.
        ''' </summary>
        Public Enum ResultIndex
            iMeanRed = 0    'Result output
            iMeanGreen
            iMeanBlue
            iPercentRed
            iPercentGreen
            iPercentBlue
            iHue
            iSaturation
            iValue
            iIntensity
        End Enum

        ''' <summary>
        ''' Chooses how the main pixel window draws itself. Index is the parent-result number from
        ''' Doit, 0 when unlinked. Indexes 0 and 1 get DISPLAY_MODE_ON and any later result gets
        ''' DISPLAY_MODE_ON_RESULTS: with three parent results, i=1 is ON and i=2 and i=3 are
        ''' ON_RESULTS. In run mode the global overlay setting decides. Automatic and On behave
        ''' identically here, Off hides the window, and an overlay value matching no case leaves
        ''' eDisplayMode as it was. Outside run mode the display is always on.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)

            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then

                Select Case VsGlobal.vsToolOverlay
                    Case FenmeTix.VsGlobal.GraphicMode.GraphicAutomatic
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON_RESULTS
                        End If

                    Case FenmeTix.VsGlobal.GraphicMode.GraphicOff
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_OFF

                    Case FenmeTix.VsGlobal.GraphicMode.GraphicOn
                        pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON
                        If Index > 1 Then
                            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON_RESULTS
                        End If
                End Select
            Else
                pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON
                If Index > 1 Then
                    pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_MODE_ON_RESULTS
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the chosen pixel mode and shape onto the counting objects before they run. The
        ''' mode goes to the three per-channel objects only for GRAY_STATS, so in binary or edge
        ''' mode their eMode keeps whatever it had. The circular flag is always applied to all four
        ''' objects.
        ''' </summary>
        Private Sub SetToolProperties()
            Dim channel As Integer
            Select Case PixelMode
                Case iPixelMode.BINARY_STATS
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.MODE_BINARY_STATS
                Case iPixelMode.EDGE_LEVEL
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.MODE_EDGE_LEVEL
                Case iPixelMode.GRAY_STATS
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.MODE_GRAY_STATS
                    For channel = 0 To 2
                        pixelWindowColor(channel).eMode = ObmeRel.CountRotPixels.Mode.MODE_GRAY_STATS
                    Next
            End Select

            ' A ToolShapeType outside the three iShape values leaves every yCircular flag
            ' unchanged.
            Select Case ToolShapeType
                Case iShape.SQUARE, iShape.RECTANGULAR
                    pixelWindow.yCircular = False
                    For channel = 0 To 2
                        pixelWindowColor(channel).yCircular = False
                    Next
                Case iShape.ROUND
                    pixelWindow.yCircular = True
                    For channel = 0 To 2
                        pixelWindowColor(channel).yCircular = True
                    Next
            End Select

        End Sub

        ''' <summary>
        ''' Runs the counting for the current pixel mode. Binary and edge modes set eMode again and
        ''' run only the main object. Every other mode runs the main object plus the red, green and
        ''' blue channel objects. Whatever the mode, the value returned is the main object's DoIt
        ''' code, and the channel objects' return values do not affect it.
        ''' </summary>
        Private Function PerformOperation(ByVal Prompt As Boolean) As Integer
            Dim iError As Integer = 0
            Dim Channel As Integer

            Select Case PixelMode
                Case iPixelMode.BINARY_STATS
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.MODE_BINARY_STATS
                    iError = pixelWindow.DoIt()

                Case iPixelMode.EDGE_LEVEL
                    pixelWindow.eMode = ObmeRel.CountRotPixels.Mode.MODE_EDGE_LEVEL
                    iError = pixelWindow.DoIt()

                Case Else
                    iError = pixelWindow.DoIt()
                    For Channel = 0 To 2
                        pixelWindowColor(Channel).DoIt()
                    Next

            End Select
            PerformOperation = iError
        End Function


        ''' <summary>
        ''' Thresholds the RGB camera image between the two limits, but only inside a rectangle
        ''' centred on the tool's position with the tool's width and height. No angle is set on the
        ''' rectangle. The camera image is passed as both source and destination, so the pixels are
        ''' rewritten in place.
        ''' </summary>
        Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
            Dim oImage As ObmeRel.Threshold

            Dim XPos As Double = Me.xPos
            Dim yPos As Double = Me.yPos
            Dim wdth As Double = Me.width
            Dim hgt As Double = Me.height
            With VsGlobal.vsCamI
                Dim region As ObmeRel.vbVsToolRect
                region = New ObmeRel.vbVsToolRect
                ' Sizes dCenter to two elements (indexes 0 and 1) for the x and y of the centre.
                ReDim region.dCenter(1)
                region.dCenter(0) = XPos
                region.dCenter(1) = yPos
                region.dWidth = wdth
                region.dHeight = hgt
                oImage = New ObmeRel.Threshold(.oCamImage, ObmeRel.BasciFilter.BitPlane.BIT_PLANE_R_G_B, _
                                                     LowerThresh, UpperThresh, _
                                                     region, .oCamImage, ObmeRel.BasciFilter.BitPlane.BIT_PLANE_R_G_B, 0)


                oImage.DoIt()
            End With
        End Sub

        ''' <summary>
        ''' Runs a Sobel absolute-sum edge filter over the RGB camera image inside the tool's
        ''' rectangle. The same image is given as destination, so the filtered result replaces the
        ''' camera pixels in that region.
        ''' </summary>
        Private Sub EdgeThresholdImage(ByVal Thresh As Integer)
            Dim oImage As ObmeRel.EdgeFilter

            Dim XPos As Double = Me.xPos
            Dim yPos As Double = Me.yPos
            Dim wdth As Double = Me.width
            Dim hgt As Double = Me.height
            With VsGlobal.vsCamI

                Dim region As ObmeRel.vbVsToolRect
                region = New ObmeRel.vbVsToolRect
                ReDim region.dCenter(1)
                region.dCenter(0) = XPos
                region.dCenter(1) = yPos
                region.dWidth = wdth
                region.dHeight = hgt

                oImage = New ObmeRel.EdgeFilter(.oCamImage, ObmeRel.BasciFilter.BitPlane.BIT_PLANE_R_G_B, _
                                                     region, ObmeRel.EdgeFilter.Method.METHOD_SOBEL_ABS_SUM, CType(Thresh, Integer), .oCamImage, _
                                                     ObmeRel.BasciFilter.BitPlane.BIT_PLANE_R_G_B, 0)

                oImage.iThreshold = Threshold
                oImage.DoIt()

            End With
        End Sub

        ''' <summary>
        ''' Plain holder for one colour in HSVI form. Every field starts at 0, which is also what
        ''' callers get back on the early exits and on error in Rgb2Hsv.
        ''' </summary>
        Public Class ColorHSVI
            Public Hue As Single
            Public Saturation As Single
            Public Value As Single
            Public Intensity As Single
        End Class
        ''' <summary>
        ''' Value is the largest raw channel and Intensity is the mean of the raw channels. The
        ''' channels are divided by Value, and saturation becomes (1 - min/max) * 100. They are then
        ''' stretched so the smallest is 0 and the largest is 1, and hue is taken from the sector of
        ''' the largest. Example: red=200, green=100, blue=50 gives Intensity 116.67 and Value 200.
        ''' Scaling gives 1, 0.5, 0.25, so delta is 0.75 and Saturation is 75. Stretching gives 1,
        ''' 0.333, 0, so red is the maximum and hue = 60 * 0.333 = 20, before HueOffset is added.
        ''' </summary>
        Public Function Rgb2Hsv(ByVal red As Single, ByVal green As Single, ByVal blue As Single) As ColorHSVI
            Dim minVal As Single
            Dim maxVal As Single
            Dim value As Single
            Dim delta As Single
            Dim hue As Single
            Dim Hsvi As ColorHSVI


            Try

                Hsvi = New ColorHSVI()
                Hsvi.Hue = 0
                Hsvi.Saturation = 0
                Hsvi.Value = 0
                Hsvi.Intensity = 0

                ' Intensity is set before the early exits, so black or grey input still reports
                ' its mean level.
                Hsvi.Intensity = (red + green + blue) / 3
                minVal = Math.Min(red, Math.Min(green, blue))
                maxVal = Math.Max(red, Math.Max(green, blue))

                value = maxVal
                ' Black input (all channels 0) returns here with Hue, Saturation and Value left at
                ' 0, which also avoids dividing by zero below.
                If (value = 0) Then
                    Return Hsvi
                End If

                red = red / value
                green = green / value
                blue = blue / value

                minVal = Math.Min(red, Math.Min(green, blue))
                maxVal = Math.Max(red, Math.Max(green, blue))

                delta = maxVal - minVal
                ' Grey input (all channels equal and non-zero) returns here: only Intensity is
                ' filled, and Hue, Saturation and Value stay 0.
                If (delta = 0) Then
                    Return Hsvi
                End If
                ' After this step one channel is exactly 1 and another exactly 0. That keeps each
                ' 60 * difference term within ±60 of its sector base.
                red = (red - minVal) / (maxVal - minVal)
                green = (green - minVal) / (maxVal - minVal)
                blue = (blue - minVal) / (maxVal - minVal)

                minVal = Math.Min(red, Math.Min(green, blue))
                maxVal = Math.Max(red, Math.Max(green, blue))


                ' Red maximum gives a hue in -60..60, and a negative hue is moved up by 360. Green
                ' maximum gives 60..180 and blue maximum gives 180..300.
                If (maxVal = red) Then
                    hue = 0.0 + 60.0 * (green - blue)
                    If (hue < 0.0) Then
                        hue = hue + 360.0
                    End If
                ElseIf (maxVal = green) Then
                    hue = 120.0 + 60.0 * (blue - red)
                Else
                    hue = 240.0 + 60.0 * (red - green)
                End If

                ' Only a sum above 360 is folded back, and only once. Hue 20 with offset 350 gives
                ' 370, which becomes 10, while a sum of exactly 360 is kept as 360.
                Hsvi.Hue = hue + HueOffset
                If (Hsvi.Hue > 360) Then
                    Hsvi.Hue = Hsvi.Hue - 360
                End If

                ' delta is measured after dividing by the maximum, so it equals (max - min) / max
                ' of the raw inputs, expressed here as a percentage.
                Hsvi.Saturation = delta * 100
                Hsvi.Value = value

                Return Hsvi

            Catch ex As Exception
                ' Any exception yields a fresh all-zero colour instead of propagating.
                Return New ColorHSVI()
            End Try

        End Function

    End Class
End Class

Partial Public Class Vs
    <Serializable()> _
    Partial Public Class SensorWindow
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Fields marked NonSerialized are left out when the Serializable tool is serialized, so
        ''' after deserialization they hold Nothing or False until set again.
        ''' </summary>
        <NonSerialized()> _
      Private trec As ObmeRel.vbVsToolRect

        ''' <summary>
        ''' Counting object that Doit repositions through tToolRect before each run. Its
        ''' iResultFlags and iPixelCount feed the results.
        ''' </summary>
        <NonSerialized()> _
        Private pixelWindow As ObmeRel.CountPixels

        ''' <summary>
        ''' Drawing surface shared by Draw and DrawResults.
        ''' </summary>
        <NonSerialized()> _
       Private eGraphic As Graphics

        ' runtime variables
        <NonSerialized()> _
        Private oIsComplete As Boolean

        'Variables for button names
        <NonSerialized()> _
        Private oButtonNames() As String

        <NonSerialized()> _
        Private oButtonEnabled() As Boolean

        ''' <summary>
        ''' Not marked NonSerialized, so the tool's name travels with the serialized tool. It backs
        ''' the Name property.
        ''' </summary>
        Private ToolName As String

        ' PUBLIC INTERFACE ''''''''''''''''''''''''''''''

        <Description("Tool Shape"), Browsable(False)> _
        Public Property toolShape() As FenmeTix.ObmeRelInterface.Shape Implements FenmeTix.ObmeRelInterface.IVisionTool.toolShape
            Get
                ' Always reports a rectangle, and the setter ignores the value it is given.
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As FenmeTix.ObmeRelInterface.Shape)

            End Set
        End Property

        ''' <summary>
        ''' Doit returns the cached oLastResult while this is True. ClearLinks sets it back to
        ''' False.
        ''' </summary>
        <Browsable(False), Category("Status"), Description("Vision tool has been executed"), DefaultValue(0)> _
        Public Property isComplete() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property

        ''' <summary>
        ''' Handle getters return the stored handle objects without recomputing them. The geometry
        ''' setters and Draw call setToolHandles after each change.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As Vs.GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As Vs.GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> _
       Public ReadOnly Property HandleLeft() As Vs.GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As Vs.GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As Vs.GHandleRotate Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ''' <summary>
        ''' Doit clears and refills the list inside this object on each run.
        ''' </summary>
        <Browsable(False)> _
        Public Property Results() As ResultObject Implements FenmeTix.ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As ResultObject)
                oResult = value
            End Set
        End Property

        ' TOOL PARAMETERS '''''''''''''''''''''''''''''''
        ' 1. Identify ''''''''''''''''''''''''''''''''''' 
        <Category("1. Identity"), Description("Vision Tool Name"), DefaultValue(0)> _
        Public Property Name() As String Implements FenmeTix.ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal value As String)
                ToolName = value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Browsable(True), Description("Vision Tool Type")> _
        Public ReadOnly Property Type() As FenmeTix.ObmeRelInterface.ToolType Implements FenmeTix.ObmeRelInterface.IVisionTool.Type
            Get
                ' Fixed type tag for this tool: always VsSensor.
                Return ObmeRelInterface.ToolType.VsSensor
            End Get
        End Property

        ' 2. Placement/size '''''''''''''''''''''''''''''
        <Category("2. Placement / Size"), Description("Width of Tool"), DefaultValue(0)> _
        Public Property width() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.width
            Get
                ' Width lives in sSize(2). Each set refreshes the drag handles.
                Return sSize(2)
            End Get
            Set(ByVal value As Single)
                sSize(2) = value
                setToolHandles()
            End Set
        End Property
        <Category("2. Placement / Size"), Description("Height of Tool"), DefaultValue(0)> _
        Public Property height() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal value As Single)
                sSize(3) = value
                setToolHandles()
            End Set
        End Property
        <Category("2. Placement / Size"), Description("X Position"), DefaultValue(0)> _
        Public Property xPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.xPos
            Get
                ' When linked, the world position is recomputed from the stored relative offsets
                ' sSize(5) and sSize(6) through the parent tool. Both world coordinates are
                ' written back into sSize(0) and sSize(1) as a side effect, so reading xPos also
                ' refreshes the cached y.
                If oVt(0) IsNot Nothing Then
                    Dim oPt As PointF
                    oPt = New PointF()
                    oPt = VsGlobal.vsGetWorldPosition(oVt(0), CSng(sSize(5)), CSng(sSize(6)))
                    sSize(0) = oPt.X
                    sSize(1) = oPt.Y
                    Return oPt.X
                End If
                Return sSize(0)
            End Get
            Set(ByVal value As Single)
                ' The new world x is stored first. The relative pair sSize(5) and sSize(6) is then
                ' rebuilt from the current world x and y, so the tool stays at this spot when the
                ' parent moves.
                sSize(0) = value
                Dim oPt As PointF
                oPt = New PointF()
                oPt = VsGlobal.vsGetRelativePosition(oVt(0), CSng(sSize(0)), CSng(sSize(1)))
                sSize(5) = oPt.X
                sSize(6) = oPt.Y
                setToolHandles()
            End Set
        End Property
        <Category("2. Placement / Size"), Description("Y Position"), DefaultValue(0)> _
        Public Property yPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yPos
            Get
                ' Mirror of the xPos getter. It also refreshes both cached world coordinates
                ' before returning y.
                If oVt(0) IsNot Nothing Then
                    Dim oPt As PointF
                    oPt = New PointF()
                    oPt = VsGlobal.vsGetWorldPosition(oVt(0), CSng(sSize(5)), CSng(sSize(6)))
                    sSize(1) = oPt.Y
                    sSize(0) = oPt.X
                    Return oPt.Y
                End If
                Return sSize(1)
            End Get
            Set(ByVal value As Single)
                ' Mirror of the xPos setter: the relative pair is rebuilt from the stored world x
                ' and the new y.
                sSize(1) = value

                Dim oPt As PointF
                oPt = New PointF()
                oPt = VsGlobal.vsGetRelativePosition(oVt(0), CSng(sSize(0)), CSng(sSize(1)))
                sSize(5) = oPt.X
                sSize(6) = oPt.Y
                setToolHandles()
            End Set
        End Property
        <Description("Relative Y Position"), Category("2. Placement / Size"), Browsable(False), DefaultValue(0)> _
        Public Property relYpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Unlinked tools report a relative y of 0, whatever sSize(6) holds.
                If oVt(0) Is Nothing = True Then
                    Return 0
                Else
                    Return sSize(6)
                End If
            End Get
            Set(ByVal value As Single)
                ' Unlinked, the stored relative y is forced to 0. relXpos and relAngle instead
                ' store the given value in both branches.
                If oVt(0) Is Nothing = True Then
                    sSize(6) = 0
                Else
                    sSize(6) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Category("2. Placement / Size"), Description("Relative X Position")> _
        Public Property relXpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relXpos
            Get
                ' Unlinked, the getter returns 0 even after a setter call. For example, setting
                ' relXpos to 5 stores 5 in sSize(5), yet reads still give 0 until a parent is
                ' linked.
                If oVt(0) Is Nothing = True Then
                    Return 0
                Else
                    Return sSize(5)
                End If
            End Get
            Set(ByVal value As Single)
                If oVt(0) Is Nothing = True Then
                    sSize(5) = value
                Else
                    sSize(5) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Browsable(False), Description("Relative Angle"), DefaultValue(0), Category("2. Placement / Size")> _
        Public Property relAngle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relAngle
            Get
                ' Same pattern as relXpos: reads give 0 when unlinked and sSize(7) otherwise.
                If oVt(0) Is Nothing = True Then
                    Return 0
                Else
                    Return sSize(7)
                End If
            End Get
            Set(ByVal value As Single)
                If oVt(0) Is Nothing = True Then
                    sSize(7) = value
                Else
                    sSize(7) = value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), Description("Angle"), Browsable(False), DefaultValue(0)> _
        Public Property angle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.angle
            Get
                ' When linked, the absolute angle is rebuilt from the parent and the stored
                ' relative angle, then cached in sSize(4).
                If oVt(0) Is Nothing = False Then
                    sSize(4) = VsGlobal.vsGetTotalAngle(oVt(0), sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal value As Single)
                ' The relative angle is derived from the new absolute angle before that angle is
                ' stored, so both stay consistent when linked.
                If oVt(0) Is Nothing = False Then
                    sSize(7) = VsGlobal.vsGetRelativeAngle(oVt(0), value)
                End If
                sSize(4) = value
                setToolHandles()
            End Set
        End Property

        ' 3. Operation  '''''''''''''''''''''''''''''''''
        <Browsable(False), Category("3. Operation"), Description("Automatically Set tool properties."), _
        DefaultValue(False)> _
        Public Property AutoSetTool() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <Category("3. Operation"), Description("Camera Number (1-6)"), DefaultValue(0)> _
        Public Property camera() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal value As Integer)
                ' Only 1 through 24 are accepted. Anything else, such as 0 or 25, shows an error
                ' box and sets camera 1.
                If value > 0 And value <= 24 Then
                    iOpr(0) = value
                Else
                    System.Windows.Forms.MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), Description("Training Required"), Browsable(False), DefaultValue(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        ' 4. Inspection  ''''''''''''''''''''''''''''''''

        <Category("4. Inspection Settings"), Description("Inspect Min Value"), DefaultValue(0)> _
    Public Property InspectMin() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMin
            Get
            End Get
            Set(ByVal value As Single)
            End Set
        End Property
        <Category("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(0)> _
       Public Property InspectMax() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMax

            Get
            End Get
            Set(ByVal value As Single)

            End Set
        End Property
        ' 5. Results   ''''''''''''''''''''''''''''''''''
        <Category("5. Results Settings"), Description("Show Result Graphics"), DefaultValue(0)> _
        Public Property ShowResults() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' The enum is stored in and read from the integer slot iOpr(6). With Option Strict
                ' Off these conversions are implicit.
                Return iOpr(6)
            End Get
            Set(ByVal value As FenmeTix.ObmeRelInterface.VsResultType)
                iOpr(6) = value
            End Set
        End Property

        ''' <summary>
        ''' xOffset, yOffset and AngleOffset (sSize 8 to 10) shift each result within the window's
        ''' own frame when any of them is non-zero.
        ''' </summary>
        <Category("5. Results Settings"), Description("X offset applied to result"), DefaultValue(0), Browsable(False)> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal value As Single)
                sSize(8) = value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Y offset applied to result"), DefaultValue(0), Browsable(False)> _
        Public Property yOffset() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal value As Single)
                sSize(9) = value
            End Set
        End Property
        <Category("5. Results Settings"), Description("Angle offset applied to result"), DefaultValue(0), Browsable(False)> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal value As Single)
                sSize(10) = value
            End Set
        End Property
        ''' <summary>
        ''' Stored in iOpr(7).
        ''' </summary>
        <Browsable(False), Category("5. Results Settings"), Description("Maximum number of requested results"), _
        DefaultValue(0)> _
        Public Property maxResults() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal value As Integer)
                iOpr(7) = value
            End Set
        End Property

        ' 6. Ouput Options   '''''''''''''''''''''''''''
        <Browsable(False), Category("6. Results"), Description("Result Type"), DefaultValue(0)> _
        Public ReadOnly Property ResultType() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultType
            Get
                ' This tool always reports frame-type results.
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property
        <Browsable(False), Description("Output result if not found"), Category("6. Results"), DefaultValue(0)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get

            End Get
        End Property
        ' Input Option

        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements FenmeTix.ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' The list has at most one entry, the linked parent, or is empty when unlinked.
                Dim retList As New ArrayList
                If oVt(0) IsNot Nothing Then
                    retList.Add(oVt(0))
                End If
                Return retList
            End Get
        End Property


        ' Interface for running/ process the tool
        Public Function Doit(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal rMode As FenmeTix.ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Doit

            ' A tool already run in this cycle returns its cached result at once. A parent shared
            ' by several tools therefore runs only once until ClearLinks resets it.
            If isComplete = True Then
                Return oLastResult
            End If

            Dim angle As Single
            Dim errorCode As Integer
            Dim oPt As PointF
            oPt = New PointF()
            errorCode = 0
            ' Mode and shape must be copied onto the counting objects before any of them runs
            ' below.
            SetToolProperties()
            If oVt(0) IsNot Nothing Then
                ' A tool linked to itself would recurse forever. Returning Nothing gives 0 for an
                ' Integer, and isComplete stays False.
                If oVt(0) Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Return Nothing
                End If
                ' Edit mode asks the parent for one result, while run mode asks for all of them so
                ' the window can be applied at every instance.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                If oVt(0).Results.ResultCount > 0 Then
                    Me.Results.Results.Clear()
                    ' Parent results are selected 1-based through ResultSelect. Each selection
                    ' changes what ResultSelected returns.
                    For i As Integer = 1 To oVt(0).Results.ResultCount

                        oVt(0).Results.ResultSelect = i
                        ' The window angle is the parent's angle plus the stored relative angle:
                        ' parent theta 30 with sSize(7)=5 gives 35.
                        angle = CSng(oVt(0).Results.ResultSelected.Theta + sSize(7))
                        errorCode = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Zero low 16 bits in the parent's code mean the parent result is usable.
                        ' Otherwise the parent result is passed through unchanged (see the Else
                        ' branch).
                        If (errorCode And &HFFFF) = 0 Then


                            ' The window centre follows the parent's frame through the stored
                            ' relative offsets, while width and height come straight from sSize.
                            oPt = VsGlobal.vsGetWorldPosition(oVt(0), CSng(sSize(5)), CSng(sSize(6)))
                            pixelWindow.tToolRect.dCenter(0) = oPt.X
                            pixelWindow.tToolRect.dCenter(1) = oPt.Y
                            pixelWindow.tToolRect.dAngle = angle
                            pixelWindow.tToolRect.dWidth = sSize(2)
                            pixelWindow.tToolRect.dHeight = sSize(3)

                            ' Passing i means the first parent result draws with DISPLAY_MODE_ON
                            ' and later ones with DISPLAY_MODE_ON_RESULTS.
                            SetToolGraphics(oMode, i)

                            ' The status kept for this tool is the counting object's iResultFlags,
                            ' not the value PerformOperation returns.
                            PerformOperation(0)
                            oLastResult = pixelWindow.iResultFlags
                            ' The inspection status is reset to 0 before InspectionTest. Its value
                            ' afterwards is stored as InspectStatus in the result.
                            iIns(2) = 0
                            InspectionTest(iIns(2))
                            ' Clearing the flag makes the next DrawResults draw the new results.
                            oIsDrawComplete = False

                            ' A result is added only when this tool's own flags have zero low 16
                            ' bits. A window that fails at a good parent position adds nothing for
                            ' that position.
                            If (oLastResult And &HFFFF) = 0 Then
                                Dim res As New Vs.VisionResult()
                                If (oLastResult And &HFFFF) <> 0 Then
                                    res.Xpos = pixelWindow.tToolRect.dCenter(0)
                                    res.Ypos = pixelWindow.tToolRect.dCenter(1)
                                    res.Theta = pixelWindow.tToolRect.dAngle
                                ElseIf (sSize(8)) <> 0 Or (sSize(9)) <> 0 Or (sSize(10)) <> 0 Then
                                    Dim resTemp As New Vs.VisionResult()
                                    resTemp.Xpos = pixelWindow.tToolRect.dCenter(0)
                                    resTemp.Ypos = pixelWindow.tToolRect.dCenter(1)
                                    resTemp.Theta = pixelWindow.tToolRect.dAngle
                                    Dim opt2 As PointF
                                    opt2 = VsGlobal.vsGetWorldPosition(resTemp, Me.xOffset, Me.yOffset)
                                    res.Xpos = opt2.X
                                    res.Ypos = opt2.Y
                                    res.Theta = pixelWindow.tToolRect.dAngle + Me.AngleOffset
                                Else
                                    res.Xpos = pixelWindow.tToolRect.dCenter(0)
                                    res.Ypos = pixelWindow.tToolRect.dCenter(1)
                                    res.Theta = pixelWindow.tToolRect.dAngle
                                End If
                                ' The single data value is the pixel count from the counting
                                ' object.
                                res.sData = New Single(0) {}
                                res.sData(0) = pixelWindow.iPixelCount
                                res.InspectStatus = iIns(2)
                                ' Parent identity is copied so later tools can trace which parent
                                ' instance this result came from.
                                If oVt(0) IsNot Nothing Then
                                    res.ObjectID = oVt(0).Results.ObjectID
                                    res.ObjectIndex = oVt(0).Results.ObjectIndex
                                End If
                                res.ObjectErrorCodeString = pixelWindow.iResultFlags.ToString()
                                res.ObjectErrorCode = pixelWindow.iResultFlags
                                Me.Results.Results.Add(res)
                                ' VsReturnOne stops after the first stored result, even when the
                                ' parent reported more.
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                    Exit For
                                End If
                            End If
                        Else
                            Dim tmp As New Vs.VisionResult()
                            ' The stored entry is the parent's own result object, carrying the
                            ' parent's error code forward.
                            tmp = oVt(0).Results.ResultSelected
                            Results.Results.Add(tmp)
                        End If
                    Next
                Else ' no instance found in previous tool
                    ' With no parent result, Results is emptied and -4015 is returned.
                    angle = 0
                    errorCode = PVCOMM.VisionServer.ErrorCodes.Failed
                    oLastResult = errorCode
                    Results.Results.Clear()
                End If
            Else

                ' Unlinked path: the window uses the world position and the absolute angle in
                ' sSize(4). Results is cleared and no entry is added on this path. The status kept
                ' here is PerformOperation's return value.
                oPt = New PointF(Me.xPos, Me.yPos)
                angle = sSize(4)
                pixelWindow.tToolRect.dCenter(0) = oPt.X
                pixelWindow.tToolRect.dCenter(1) = oPt.Y
                pixelWindow.tToolRect.dAngle = angle
                pixelWindow.tToolRect.dWidth = sSize(2)
                pixelWindow.tToolRect.dHeight = sSize(3)
                SetToolGraphics(oMode, 0)
                Results.Results.Clear()
                oLastResult = PerformOperation(0)
                oIsDrawComplete = False
                iIns(2) = 0
            End If
            ' Marked complete on every path that gets here, including the one with no parent
            ' result, so repeated calls return oLastResult.
            isComplete = True
            Return oLastResult

        End Function

        ' Interface for clear all operation results, start the operation sequence again
        Public Function ClearLinks(ByVal Mode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearLinks
            ' Resets this tool so the next Doit runs again and redraws. In run mode, a linked tool
            ' also empties its results, zeroes oLastResult and clears the parent chain
            ' recursively. In edit mode only the parent's complete flag is reset, and its results
            ' are kept. The function returns 0.
            isComplete = False
            oIsDrawComplete = False
            If oVt(0) IsNot Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oVt(0).ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oVt(0).isComplete = False
                End Select
            End If
        End Function
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            ' Unlinks only when the tool being removed is this tool's parent, compared by
            ' reference.
            If vsTool Is oVt(0) Then
                oVt(0) = Nothing
            End If
        End Function

        ' Interface for drawing the tool
        Public Function Draw(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Draw
            ' Draws the tool outline in light green and refreshes the handles. It then draws the
            ' handles at the world position, using the absolute angle when unlinked and 0 when
            ' linked, and finally draws results. In edit mode a full draw also lets the UI process
            ' pending messages.
            Dim oPt As PointF
            Dim oHColor As Drawing.Color = System.Drawing.Color.LightGreen
            Dim vD As New VsDraw()
            vD.Rectangle(eGraphic, Me.xPos, Me.yPos, Me.width, Me.height, Me.angle, oHColor, oHColor)
            setToolHandles()
            oPt = New PointF(Me.xPos, Me.yPos)
            Dim angle As Single
            If oVt(0) Is Nothing Then
                angle = sSize(4)
            Else
                angle = 0
            End If
            ' Handle colours: back colour with alpha 200 and front colour with alpha 128, both
            ' built through FromArgb.
            Dim oBcolor As Color = Drawing.Color.FromArgb(200, 200, 200, 255)
            Dim oFcolor As Drawing.Color = Drawing.Color.FromArgb(128, 0, 0, 255)
            VsGlobal.vsDrawHandles2(eGraphic, VsGlobal.vsCamI, oPt, angle, width, height, oFcolor, oBcolor, False)
            DrawResults(oMode)
            If HandlesOnly = False Then
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If
            End If

        End Function

        ' Interface for drawing the operation results
        Public Function DrawResults(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.DrawResults
            ' Results are drawn once per run. Doit and ClearLinks clear oIsDrawComplete, so the
            ' next call draws again.
            If oIsDrawComplete = True Then
                Exit Function
            End If
            VsGlobal.vsDrawResults(eGraphic, ShowResults, FenmeTix.ObmeRelInterface.InspectLabelType.NONE, FenmeTix.ObmeRelInterface.AlignType.VsNone, oMode, oVt(0), Results, oIsDrawComplete, "")
        End Function

        Public Function Show() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Show
            ' Returns 0, since Nothing converts to 0 for an Integer result.
            Return Nothing
        End Function



    End Class
End Class
