' Wraps a rotatable pixel-statistics engine (the CountRotPixels object held in pixelWindow) as a
' vision tool with property-grid settings and pass/fail inspection. Settings live in small arrays
' (iOpr, iIns, sIns, sSize) indexed by the enums declared here, and the properties read and write
' those slots. SetToolProperties copies the settings into the engine before PerformOperation runs
' its DoIt. Statistics then come back through Results and the engine fields, and InspectionTest
' checks the chosen statistic against InspectMin and InspectMax. The threshold button, the
' relative-tool link and the drag handles built by setToolHandles let the tool be adjusted
' interactively, and the PixelWindowColor part supplies the identity and handle plumbing its
' interface requires.
Imports System.ComponentModel
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface

Partial Public Class Vs

    Partial Public Class PixelWindow
        Implements IVisionTool

        ''' <summary>
        ''' Drag handles at the window's edges and corner; setToolHandles places them around the
        ''' current centre, and they are NonSerialized so they are not saved with the tool.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0
        ''' <summary>
        ''' Backing store for the Results property; every ResultXPos, ResultCount and ResultsData
        ''' getter below reads through it.
        ''' </summary>
        Private oResult As New ResultObject
        ''' <summary>
        ''' One slot, indexed by oVisionTools.oRelTool, holding the tool this window is linked to,
        ''' or Nothing when unlinked.
        ''' </summary>
        Private oVt(0) As IVisionTool

        ''' <summary>
        ''' Pose and size values indexed by eAsize, whose eleven members use slots 0 to 10 of these
        ''' sixteen.
        ''' </summary>
        Private sSize(15) As Single

        ''' <summary>
        ''' Inspection values indexed by sInspect; InspectionTest writes the measured statistic into
        ''' the oInsActual slot, and InspectActual reads it back.
        ''' </summary>
        Private sIns(10) As Single

        ''' <summary>
        ''' Inspection settings indexed by iInspect: the statistic to test, the label type and the
        ''' status that InspectPassed reads.
        ''' </summary>
        Private iIns(10) As Integer

        Private sOpr(10) As Single

        ''' <summary>
        ''' Operation settings indexed by iOperate; booleans are stored as integers, so True becomes
        ''' -1 and any nonzero value reads back as True.
        ''' </summary>
        Private iOpr(10) As Integer

        ''' <summary>
        ''' Only button index 0 does anything: it opens the threshold dialog preloaded with this
        ''' tool's mode and threshold, previews it with PvDoit, copies the threshold back, disposes
        ''' the dialog and reruns the tool in edit mode so results reflect the new value. Any other
        ''' index falls through and the function returns 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim oResult As New dlgThreshold
                    oResult.PvCountWhite = True
                    ' Only binary and edge modes map to a dialog operation; in GRAY_STATS the
                    ' dialog keeps its own default mode.
                    Select Case Me.PixelMode
                        Case iPixelMode.BINARY_STATS
                            oResult.PvThreshOpr = dlgThreshold.PvtMode.Binary
                        Case iPixelMode.EDGE_LEVEL
                            oResult.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    End Select
                    oResult.PvThreshValue = Me.Threshold
                    oResult.PvDoit()
                    oResult.ShowDialog()
                    ' ShowDialog's return value is not checked, so the dialog's threshold is taken
                    ' however the dialog was closed.
                    Me.Threshold = oResult.PvThreshValue
                    oResult.Dispose()
                    Me.Doit(ObmeRelInterface.OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
            End Select
        End Function

        ' Setup Button Label and Enable Status
        Private Sub InitButtons()
            ' Exactly one button is defined, matching the single index handled in SetToolButton;
            ' the constructor calls this so the arrays exist before the tool is shown.
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Adjust Threshold"
        End Sub

        ''' <summary>
        ''' Property names are matched exactly in lower case, and any other name returns
        ''' VisionInvalidProperty. For known names the result is left as Nothing, which is the
        ''' enum's zero value. Setting parses Value with CInt, CBool or CSng, which throw on text
        ''' they cannot convert.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery
            PropertyQuery = Nothing
            Select Case Name
                Case "threshold"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.VsGetProperty Then
                        Value = Threshold
                    Else
                        Threshold = CInt(Value)
                    End If

                Case "countwhitepixels"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.VsGetProperty Then
                        Value = CountWhitePixels
                    Else
                        CountWhitePixels = CBool(Value)
                    End If


                Case "pixelmode"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.VsGetProperty Then
                        Value = PixelMode
                    Else
                        ' This goes through the PixelMode setter, so a real mode change also
                        ' resets the threshold: setting "2" (EDGE_LEVEL) from binary makes
                        ' Threshold 30. A caller setting both must therefore set pixelmode before
                        ' threshold.
                        PixelMode = CInt(Value)
                    End If

                Case "inspectmin"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.VsGetProperty Then
                        Value = InspectMin
                    Else
                        ' CSng parses with the current culture, so the decimal separator must
                        ' match it.
                        InspectMin = CSng(Value)
                    End If


                Case "inspectmax"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.VsGetProperty Then
                        Value = InspectMax
                    Else
                        InspectMax = CSng(Value)
                    End If

                Case Else
                    Return PVCOMM.VisionServer.ErrorCodes.VisionInvalidProperty
            End Select

        End Function

        ''' <summary>
        ''' Seven results are listed, names in alphabetical order, each paired with its ResultIndex
        ''' slot so a caller can read ResultsData by that index. ReDim 6 gives seven elements, and
        ''' the function returns 0 because nothing assigns it.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(6)
            ReDim RIndex(6)
            ResultNames(0) = "ResultMaxPixelValue"
            RIndex(0) = ResultIndex.iMaxPixelVal
            ResultNames(1) = "ResultMean"
            RIndex(1) = ResultIndex.iMean
            ResultNames(2) = "ResultMinPixelValue"
            RIndex(2) = ResultIndex.iMinPixelVal
            ResultNames(3) = "ResultPixelCount"
            RIndex(3) = ResultIndex.iPixelCount
            ResultNames(4) = "ResultPixelSum"
            RIndex(4) = ResultIndex.iPixelSum
            ResultNames(5) = "ResultPixelSumSqr"
            RIndex(5) = ResultIndex.iPixelSumSqr
            ResultNames(6) = "ResultStandardDev"
            RIndex(6) = ResultIndex.iStdDev
        End Function

        ''' <summary>
        ''' The numeric values are what is stored in iOpr(oWindowMode) and what PropertyQuery
        ''' accepts as text.
        ''' </summary>
        Public Enum iPixelMode
            BINARY_STATS = 0
            GRAY_STATS = 1
            EDGE_LEVEL = 2
        End Enum

        <Category("3. Operation"), _
        Description("Operating Mode"), _
        DefaultValue(0)> _
        Public Property PixelMode() As iPixelMode
            Get
                Return iOpr(iOperate.oWindowMode)
            End Get
            Set(ByVal Value As iPixelMode)
                ' Defaults apply only when the mode actually changes: switching to binary sets the
                ' threshold to 128 and switching to edge sets it to 30. Gray leaves the threshold
                ' as it is, and re-selecting the current mode keeps a user-tuned threshold.
                If Value <> iOpr(iOperate.oWindowMode) Then
                    iOpr(iOperate.oWindowMode) = Value
                    Select Case Value
                        Case iPixelMode.BINARY_STATS
                            Me.Threshold = 128
                        Case iPixelMode.EDGE_LEVEL
                            Me.Threshold = 30
                    End Select
                End If
                ' The camera image is redrawn on every set, even when the value is unchanged.
                vsEnv.Display(vsCamI.oCamImage, 0, -1)
            End Set
        End Property

        <Category("3. Operation"), _
        Description("Forground Pixel Color"), _
        DefaultValue(False)> _
        Public Property CountWhitePixels() As Boolean
            Get
                Return iOpr(iOperate.oCountWhitePixels)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(iOperate.oCountWhitePixels) = Value
            End Set
        End Property

        <Category("3. Operation"), _
        Description("Threshold Value (0-255)"), _
        DefaultValue(128)> _
        Public Property Threshold() As Integer
            Get
                Return iOpr(iOperate.oThreshold)
            End Get
            Set(ByVal Value As Integer)
                ' No range check is made here, so values outside 0 to 255 are stored as given and
                ' passed on to the engine by SetToolProperties.
                iOpr(iOperate.oThreshold) = Value
            End Set
        End Property

        Public Enum iShape
            SQUARE = 0
            ROUND = 1
            RECTANGULAR = 2
        End Enum

        <Category("3. Operation"), _
        Description("Tool Shape"), _
        DefaultValue(0)> _
        Public Property ToolShapeType() As iShape
            Get
                Return iOpr(iOperate.oShape)
            End Get
            Set(ByVal Value As iShape)
                ' Square and round shapes force the width to equal the height so the outline stays
                ' equal-sided: with height 80 and width 120, choosing ROUND makes the width 80.
                ' RECTANGULAR leaves both sizes free.
                iOpr(iOperate.oShape) = Value
                Select Case Value
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(eAsize.oWidth) = sSize(eAsize.oHeight)
                End Select
            End Set
        End Property

        <Category("3. Operation"), _
        Description("Select a tool name from the defined vision tools."), _
        TypeConverter(GetType(ToolList)), _
        DefaultValue("")> _
        Public Property RelativeToolName() As String
            Get
                ' "NONE" is shown in the grid when no tool is linked.
                If oVt(oVisionTools.oRelTool) Is Nothing Then Return "NONE"
                Return vsGetPropertyName(oVt(oVisionTools.oRelTool))
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so a name that matches no tool, or one rejected as
                ' circular, leaves the window unlinked; the selection-changed flag is raised in
                ' every case.
                oVt(oVisionTools.oRelTool) = Nothing
                vsSelectedRelChanged = True
                For Each sVt As IVisionTool In vsToolList
                    If vsGetPropertyName(sVt) = Value Then
                        ' The circular-link check runs before the link is stored; when it fails,
                        ' the slot stays Nothing and the user is told.
                        If vsCheckCircularLink(sVt, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        ' Position and angle are captured before linking and written back
                        ' afterwards, so the window keeps the values it had before the relative
                        ' tool was assigned. The handles are then rebuilt from them.
                        Dim x As Double = xPos
                        Dim y As Double = yPos
                        Dim ang As Double = angle
                        oVt(oVisionTools.oRelTool) = sVt
                        xPos = x
                        yPos = y
                        angle = ang
                        Call setToolHandles()
                        Exit For
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' The four SA_ properties are hidden pass-throughs that read and write engine fields
        ''' directly, with no conversion or side effects.
        ''' </summary>
        <Category("3B. Super Advanced"), _
        Description("DisplayMode"), _
        Browsable(False), _
        DefaultValue(128)> Public Property SA_DisplayMode() As ObmeRel.DisplayMode
            Get
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

        <Category("3B. Super Advanced"), _
        Description("ShowOptions"), _
        Browsable(False), _
        DefaultValue(128)> Public Property SA_ShowOptions() As CountRotPixels.ShowOptions
            Get
                Return pixelWindow.iShowStage
            End Get
            Set(ByVal Value As CountRotPixels.ShowOptions)
                pixelWindow.iShowStage = Value
            End Set
        End Property

        <Category("3B. Super Advanced"), _
        Description("Shape"), _
        Browsable(False), _
        DefaultValue(128)> Public Property SA_Circular() As Boolean
            Get
                Return pixelWindow.yCircular
            End Get
            Set(ByVal Value As Boolean)
                pixelWindow.yCircular = Value
            End Set
        End Property

        <Category("3B. Super Advanced"), _
        Description("Mode"), _
        Browsable(False), _
        DefaultValue(128)> Public Property SA_Mode() As CountRotPixels.Mode
            Get
                Return pixelWindow.eMode
            End Get
            Set(ByVal Value As CountRotPixels.Mode)
                pixelWindow.eMode = Value
            End Set
        End Property

        Public Enum oVisionTools
            oRelTool = 0
        End Enum

        ''' <summary>
        ''' Slot layout of sSize: absolute pose, size, pose relative to the linked tool, then
        ''' offsets.
        ''' </summary>
        Public Enum eAsize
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

        Public Enum iInspect
            oInsType = 0
            oInsLabelType = 1
            oInsStt = 2
        End Enum

        Public Enum sInspect
            oInsMin = 0
            oInsMax = 1
            oInsActual = 2
        End Enum

        ''' <summary>
        ''' Selects which statistic InspectionTest compares against InspectMin and InspectMax; NONE
        ''' skips the comparison.
        ''' </summary>
        Public Enum LFInspectType
            NONE = 0
            RESULT_NUM_PIXELS = 1
            RESULT_MEAN = 2
            RESULT_STANDARD_DEV = 3
            RESULT_MINPIXELVAL = 4
            RESULT_MAXPIXELVAL = 5
            RESULT_PIXELSUM = 6
            RESULT_PIXELSUMSQUARE = 7
        End Enum

        <Category("4. Inspection Settings"), _
         Description("Inspect Type"), _
          DefaultValue(0)> _
        Public Property InspectType() As LFInspectType
            Get
                Return iIns(iInspect.oInsType)
            End Get
            Set(ByVal Value As LFInspectType)
                iIns(iInspect.oInsType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), _
        Description("Inspect Label Type"), _
     DefaultValue(0)> _
        Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return iIns(iInspect.oInsLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                iIns(iInspect.oInsLabelType) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), _
    Description("Inspect Status"), _
    DefaultValue(0)> _
        Public ReadOnly Property InspectPassed() As String
            Get
                ' The status slot holds 0 for pass, and any other value reads as Fail; with no
                ' inspect type set the status is reported as N/A.
                If iIns(iInspect.oInsType) = LFInspectType.NONE Then Return "N/A"
                If iIns(iInspect.oInsStt) = 0 Then Return "Pass"
                Return "Fail"
            End Get
        End Property

        <Category("4. Inspection Settings"), _
    Description("Inspect Actual Result"), _
    DefaultValue(0)> _
        Public ReadOnly Property InspectActual() As String
            Get
                ' The Single is returned as a String through implicit conversion.
                Return sIns(sInspect.oInsActual)
            End Get
        End Property

        ''' <summary>
        ''' Slot layout of iOpr; the constructor fills oCamera through the literal index 0 from
        ''' vsCamNum.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oWindowMode = 1
            oBitPlane = 2
            oCountWhitePixels = 3
            oThreshold = 4
            oShape = 5
            oShowResults = 6
            oMaxResults = 7
        End Enum

        Public Enum sOperate
            none
        End Enum

        ''' <summary>
        ''' Same indexes as GetResultList hands out, and the indexes the Result getters below use
        ''' into ResultsData.
        ''' </summary>
        Public Enum ResultIndex
            iPixelCount = 0
            iMean = 1
            iStdDev = 2
            iMinPixelVal = 3
            iMaxPixelVal = 4
            iPixelSum = 5
            iPixelSumSqr = 6
        End Enum

        <Category("5. Results Settings"), _
       Description("Select Result"), _
       Browsable(False), _
       DefaultValue(0)> _
    Public Property ResultSelect() As Integer
            Get
                ' Result properties delegate to the ResultObject held in oResult.
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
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

        <Category("6. Results"), _
  Description("Number of results available"), _
        Browsable(False), _
  DefaultValue(0)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <Category("6. Results"), _
 Description("Tool Error Code"), _
 DefaultValue(0)> _
        Public ReadOnly Property ResultErrorCode() As String
            Get
                ' With no results, the lower 16 bits of the engine's flags are returned, so
                ' &H10003 gives "3". A no-results code is reported as ToolOutsidePartMargins, and
                ' any other code is shown as the name of the matching CountRotPixels.ResultFlags
                ' member.
                If Results.ResultCount = 0 Then Return (pixelWindow.iResultFlags And &HFFFFI)
                If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then Return PVCOMM.VisionServer.ErrorCodes.ToolOutsidePartMargins.ToString 'make CountRotPixel work when outside part margins
                Return CType(Results.ResultErrorCode, CountRotPixels.ResultFlags).ToString
            End Get
        End Property

        <Category("6. Results"), _
   Description("Max Pixel Value (Gray only)"), _
   DefaultValue(0)> _
        Public ReadOnly Property ResultMaxPixelValue() As Single
            Get
                Return Results.ResultsData(ResultIndex.iMaxPixelVal)
            End Get
        End Property

        <Category("6. Results"), _
  Description("Gray Mean Value (Gray only)"), _
  DefaultValue(0)> _
        Public ReadOnly Property ResultMean() As Single
            Get
                Return Results.ResultsData(ResultIndex.iMean)
            End Get
        End Property

        <Category("6. Results"), _
  Description("Min Pixel Value (Gray only)"), _
  DefaultValue(0)> _
        Public ReadOnly Property ResultMinPixelValue() As Single
            Get
                Return Results.ResultsData(ResultIndex.iMinPixelVal)
            End Get
        End Property

        <Category("6. Results"), _
    Description("Pixel Count (Binary only)"), _
    DefaultValue(0)> _
        Public ReadOnly Property ResultPixelCount() As Single
            Get
                Return Results.ResultsData(ResultIndex.iPixelCount)
            End Get
        End Property

        <Category("6. Results"), _
    Description("Pixel Sum (Gray only)"), _
    DefaultValue(0)> _
        Public ReadOnly Property ResultPixelSum() As Single
            Get
                Return Results.ResultsData(ResultIndex.iPixelSum)
            End Get
        End Property

        <Category("6. Results"), _
    Description("Pixel sum of the squares (Gray only)"), _
    DefaultValue(0)> _
        Public ReadOnly Property ResultPixelSumSqr() As Single
            Get
                Return Results.ResultsData(ResultIndex.iPixelSumSqr)
            End Get
        End Property

        <Category("6. Results"), _
  Description("Standard Deviation (Gray only)"), _
  DefaultValue(0)> _
        Public ReadOnly Property ResultStandardDev() As Single
            Get
                Return Results.ResultsData(ResultIndex.iStdDev)
            End Get
        End Property


        <Browsable(False), _
       Category("Display"), _
       Description("Tool display mode"), _
       DefaultValue(0)> _
    Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Shares the engine field with SA_DisplayMode, so changing either changes both.
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the engine on the camera image and sets its display mode to 100, the same
        ''' single-result value SetToolGraphics uses. It then mirrors the engine's initial mode and
        ''' white-pixel flag into the settings: any non-binary engine mode, edge included, maps to
        ''' GRAY_STATS. Because the PixelMode setter calls vsEnv.Display, construction redraws the
        ''' camera image.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            iOpr(0) = vsCamNum
            iOpr(iOperate.oShowResults) = 0
            eGraphic = Graphics
            Dim rect As New ObmeRel.vbVsToolRect
            ReDim rect.dCenter(2)
            rect.dCenter(0) = 100.0
            rect.dCenter(1) = 100.0
            rect.dAngle = 0.0
            rect.dHeight = 100.0
            rect.dWidth = 100.0
            pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
            pixelWindow.eDisplayMode = CType(100, ObmeRel.DisplayMode)
            If pixelWindow.eMode = CountRotPixels.Mode.BINARY Then
                Me.PixelMode = iPixelMode.BINARY_STATS
            Else
                Me.PixelMode = iPixelMode.GRAY_STATS
            End If
            If pixelWindow.yCountWhitePixels Then
                Me.CountWhitePixels = True
            Else
                Me.CountWhitePixels = False
            End If
            ' Set explicitly because the PixelMode setter applies its 128 default only on a
            ' change, and iOpr starts at BINARY_STATS, so picking binary here changes nothing.
            Me.Threshold = 128
            ' RECTANGULAR keeps the width and height independent, so construction does not copy
            ' the height into the width.
            Me.ToolShapeType = iShape.RECTANGULAR
            pixelWindow.iShowStage = 0
            Me.InspectType = LFInspectType.NONE
            Me.InspectLabel = ObmeRelInterface.InspectLabelType.NONE
            Call InitButtons()
        End Sub

        ''' <summary>
        ''' Top and bottom sit at the centre plus and minus half the height, left and right at plus
        ''' and minus half the width, and the angle handle at the minus-width, minus-height corner.
        ''' For a 60 by 40 window at (100,100) that gives top (100,120), bottom (100,80), left
        ''' (70,100), right (130,100) and angle (70,80). The angle is not used in these offsets.
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + (height / 2.0!)

            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - (height / 2.0!)

            oLeftHandle.XPos = xPos - (width / 2.0!)
            oLeftHandle.Ypos = yPos

            oRightHandle.XPos = xPos + (width / 2.0!)
            oRightHandle.Ypos = yPos

            oAngleHandle.xPos = xPos - (width / 2.0!)
            oAngleHandle.yPos = yPos - (height / 2.0!)
        End Sub

        ' Check Inspection Test Results
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                Dim Data As Single
                sIns(iInspect.oInsStt) = 0.0!
                ' Nonzero engine flags are passed straight through as the result, and no statistic
                ' is compared.
                If pixelWindow.iResultFlags Then
                    sIns(iInspect.oInsStt) = 0.0!
                    InspectionResult = pixelWindow.iResultFlags
                Else
                    Select Case iIns(iInspect.oInsType)
                        Case LFInspectType.RESULT_MAXPIXELVAL
                            Data = CSng(pixelWindow.iMaxPixelVal)
                            sIns(sInspect.oInsActual) = Data
                            ' The range is inclusive: with min 10 and max 20, a value of 20 passes
                            ' and 20.5 sets the result to -1.
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_MEAN
                            Data = CSng(pixelWindow.dMean)
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_MINPIXELVAL
                            Data = CSng(pixelWindow.iMinPixelVal)
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_NUM_PIXELS
                            ' The count depends on the mode: binary uses the binary count, edge
                            ' uses the edge count, and gray reports 0, which passes only when 0
                            ' lies inside the range.
                            Select Case PixelMode
                                Case iPixelMode.BINARY_STATS
                                    Data = CSng(pixelWindow.iBinaryCount)
                                Case iPixelMode.EDGE_LEVEL
                                    Data = CSng(pixelWindow.iEdgeCount)
                                Case iPixelMode.GRAY_STATS
                                    Data = 0.0!
                            End Select
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_PIXELSUM
                            Data = CSng(pixelWindow.dPixelSum)
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_PIXELSUMSQUARE
                            Data = CSng(pixelWindow.dPixelSumSqr)
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        Case LFInspectType.RESULT_STANDARD_DEV
                            Data = CSng(pixelWindow.dStdDev)
                            sIns(sInspect.oInsActual) = Data
                            If Data < Me.InspectMin Or Data > Me.InspectMax Then InspectionResult = -1
                        ' NONE performs no check and leaves the previous actual value in place.
                        Case LFInspectType.NONE
                    End Select
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Display mode 100 is used for index 0 or 1 and 101 for higher indexes. In run mode, the
        ''' overlay setting Off forces 0 and Automatic and On behave the same; an overlay value not
        ''' listed leaves the mode unchanged. Edit mode ignores the overlay setting.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                Select Case vsToolOverlay
                    Case GraphicMode.GraphicAutomatic
                        pixelWindow.eDisplayMode = 100
                        If Index > 1 Then pixelWindow.eDisplayMode = 101
                    Case GraphicMode.GraphicOff
                        pixelWindow.eDisplayMode = 0
                    Case GraphicMode.GraphicOn
                        pixelWindow.eDisplayMode = 100
                        If Index > 1 Then pixelWindow.eDisplayMode = 101
                End Select
            Else
                pixelWindow.eDisplayMode = 100
                If Index > 1 Then pixelWindow.eDisplayMode = 101
            End If
        End Sub

        ''' <summary>
        ''' Copies the grid settings into the engine; it must run before PerformOperation so that
        ''' the gray branch there, which does not set eMode, sees the right mode.
        ''' </summary>
        Private Sub SetToolProperties()
            Select Case PixelMode
                Case iPixelMode.BINARY_STATS
                    pixelWindow.eMode = CountRotPixels.Mode.BINARY
                Case iPixelMode.EDGE_LEVEL
                    pixelWindow.eMode = CountRotPixels.Mode.EDGE
                Case iPixelMode.GRAY_STATS
                    pixelWindow.eMode = CountRotPixels.Mode.GRAY
            End Select

            Select Case ToolShapeType
                Case iShape.RECTANGULAR, iShape.SQUARE
                    ' Square and rectangle both run as non-circular; ROUND sets -1, the VB True
                    ' value.
                    pixelWindow.yCircular = 0
                Case iShape.ROUND
                    pixelWindow.yCircular = -1
            End Select

            ' The single Threshold value feeds the engine's edge threshold whatever the mode.
            pixelWindow.iEdgeThreshold = Threshold
            pixelWindow.yCountWhitePixels = CountWhitePixels
        End Sub

        ''' <summary>
        ''' Binary and edge set the engine mode again before DoIt, while the gray branch asks for an
        ''' exact minimum pixel instead. A nonzero DoIt return is passed back as is; a zero return
        ''' is replaced by the engine's result flags, so a run with flags 4 returns 4.
        ''' </summary>
        Private Function PerformOperation(ByVal Prompt As Boolean) As Integer
            Select Case PixelMode
                Case iPixelMode.BINARY_STATS
                    pixelWindow.eMode = CountRotPixels.Mode.BINARY
                    PerformOperation = pixelWindow.DoIt()
                Case iPixelMode.EDGE_LEVEL
                    pixelWindow.eMode = CountRotPixels.Mode.EDGE
                    PerformOperation = pixelWindow.DoIt()
                Case Else
                    pixelWindow.yComputeMinPixelExactly = -1
                    PerformOperation = pixelWindow.DoIt()
            End Select
            If PerformOperation = 0 Then PerformOperation = pixelWindow.iResultFlags
        End Function

        ''' <summary>
        ''' Runs a threshold over an axis-aligned rectangle built from the window's centre and size,
        ''' with no angle. The camera image is both source and destination, so the result overwrites
        ''' it.
        ''' </summary>
        Private Sub ThresholdImage(ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
            Dim thresholder As ObmeRel.Threshold
            Dim trec As New ObmeRel.vbVsToolRect
            ' ReDim 1 gives two elements, holding the centre's x and y.
            ReDim trec.dCenter(1)
            Dim h As Double = Me.xPos
            Dim v As Double = Me.yPos
            Dim w As Double = Me.width
            Dim l As Double = Me.height
            trec.dCenter(0) = h
            trec.dCenter(1) = v
            trec.dWidth = w
            trec.dHeight = l
            thresholder = New ObmeRel.Threshold(vsCamI.oCamImage, 7, LowerThresh, UpperThresh, trec, vsCamI.oCamImage, 7, 0)
            thresholder.DoIt()
        End Sub

        ''' <summary>
        ''' Runs a Canny edge filter over the same axis-aligned region, again writing back into the
        ''' camera image.
        ''' </summary>
        Private Sub EdgeThresholdImage(ByVal Thresh As Integer)
            Dim thresholder As ObmeRel.EdgeFilter
            Dim trec As New ObmeRel.vbVsToolRect
            ReDim trec.dCenter(1)
            Dim h As Double = Me.xPos
            Dim v As Double = Me.yPos
            Dim w As Double = Me.width
            Dim l As Double = Me.height
            trec.dCenter(0) = h
            trec.dCenter(1) = v
            trec.dWidth = w
            trec.dHeight = l
            thresholder = New ObmeRel.EdgeFilter(vsCamI.oCamImage, 7, trec, EdgeFilter.Method.Canny, Thresh, vsCamI.oCamImage, 7, 0)
            ' The filter's threshold is assigned from the Threshold property after construction
            ' and before DoIt runs.
            thresholder.iThreshold = Me.Threshold
            thresholder.DoIt()
        End Sub
    End Class


    <Serializable()> _
   Partial Public Class PixelWindowColor
        Implements IVisionTool
        ''' <summary>
        ''' Working state that is NonSerialized and so is not saved with the tool; ToolName and the
        ''' results object are.
        ''' </summary>
        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <NonSerialized()> Private oIsComplete As Boolean

        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean
        Private ToolName As String


        ''' <summary>
        ''' Always reports Rectangle; the setter ignores what it is given.
        ''' </summary>
        <Description("Tool Shape"), Browsable(False)> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)
            End Set
        End Property

        <Category("Status"), _
       Description("Vision tool has been executed"), _
        DefaultValue(0), _
       Browsable(False)> _
        Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                ' Set after the tool runs; hidden from the grid and not serialized, so a restored
                ' tool starts as not complete.
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As Vs.GHandle Implements IVisionTool.HandleTop
            Get
                ' Each handle property returns its stored field itself, so callers work with the
                ' same handle objects that setToolHandles positions.
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As Vs.GHandle Implements IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleLeft() As Vs.GHandle Implements IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As Vs.GHandle Implements IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As Vs.GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        <Browsable(False)> _
        Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                ' The setter replaces the whole result object that all the Result properties read
                ' from.
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property


        <Category("1. Identity"), _
        Description("Vision Tool Name"), _
        DefaultValue(0)> _
        Public Property Name() As String Implements IVisionTool.Name
            Get
                ' The name is what vsGetPropertyName matches when another tool selects this one as
                ' its relative tool.
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property

        <Category("1. Identity"), _
      Description("Vision Tool Type"), _
      DefaultValue(0), _
      Browsable(True)> _
        ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                ' Always reports the color pixel-window type, whatever the settings.
                Return ToolType.VsPixelWindowColor
            End Get
        End Property

    End Class

End Class
