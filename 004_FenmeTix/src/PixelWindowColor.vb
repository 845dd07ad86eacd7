' Implements a vision tool that measures the mean red, green and blue levels inside a window on
' the camera image and checks them against trained nominal values. One CountRotPixels counter runs
' on the combined camera image, and three more run on the red, green and blue planes, indexed 0, 1
' and 2. The Train Color button copies the three channel means into the nominal properties, and
' InspectionTest later compares fresh means against those nominals, either directly or scaled for
' brightness. Settings and outputs live in the indexed arrays iOpr, sIns, iIns and sOpr, so the
' properties, Clone, PropertyQuery and InspectionTest all read and write the same slots.
Imports System.Drawing.Graphics
Imports System.Drawing
Imports ObmeRel
Imports System.ComponentModel
Imports PVCOMM
Imports PVCOMM.VisionServer
Imports FenmeTix.ObmeRelInterface

Partial Public Class Vs
    Partial Public Class PixelWindowColor
        Implements IVisionTool

        ''' <summary>
        ''' Per-channel counters, where index 0 is the red plane, 1 is green and 2 is blue. Training
        ''' and InspectionTest both read dMean by these indexes, so the order set in the constructor
        ''' must not change.
        ''' </summary>
        <NonSerialized()> Private pixelWindowColor(2) As ObmeRel.CountRotPixels

        ''' <summary>
        ''' Edit handles placed by setToolHandles around the window centre. Like the other
        ''' NonSerialized fields, serialization skips them.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0
        Private oResult As New ResultObject
        Private oVt(0) As IVisionTool
        ''' <summary>
        ''' Size values. ToolShapeType copies index 3 into index 2 for square and round shapes, so
        ''' those two entries then match.
        ''' </summary>
        Private sSize(15) As Single
        ''' <summary>
        ''' Inspection singles. Index 2 is the overall actual value, and red, green and blue each
        ''' use a nominal/tolerance/actual triple at 3-5, 6-8 and 9-11. Indexes 12-14 hold the red,
        ''' green and blue percent matches written by InspectionTest.
        ''' </summary>
        Private sIns(20) As Single
        ''' <summary>
        ''' Inspection integers: 0 is the inspect type, 1 is the label type, 2 is the pass/fail
        ''' status read by InspectPassed, and 6 is the label display mode.
        ''' </summary>
        Private iIns(20) As Integer
        ''' <summary>
        ''' Index 0 holds the hue offset, clamped to 0-360 by HueOffset.
        ''' </summary>
        Private sOpr(10) As Single
        ''' <summary>
        ''' Operation integers: 0 is the camera number set in the constructor, 1 is the pixel mode,
        ''' 3 is the white-pixel flag, 4 is the threshold and 5 is the tool shape.
        ''' </summary>
        Private iOpr(10) As Integer

        ''' <summary>
        ''' Builds a fresh tool on the global camera and the same graphics, then copies settings
        ''' through the property setters, so each setter's side effects run on the copy.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim tNew As New PixelWindowColor(VsGlobal.vsCamI, eGraphic)

            tNew.Name = Name
            tNew.angle = angle
            tNew.camera = camera
            tNew.DisplayMode = DisplayMode
            tNew.height = height
            tNew.InspectLabel = InspectLabel
            tNew.InspectType = InspectType
            tNew.InspectMax = InspectMax
            tNew.InspectMin = InspectMin
            tNew.AngleOffset = AngleOffset
            tNew.xOffset = xOffset
            tNew.yOffset = yOffset
            tNew.relAngle = relAngle
            tNew.RelativeToolName = RelativeToolName
            tNew.relXpos = relXpos
            tNew.relYpos = relYpos
            tNew.ShowResults = ShowResults
            tNew.toolShape = toolShape
            tNew.width = width
            tNew.xPos = xPos
            tNew.yPos = yPos

            tNew.CountWhitePixels = CountWhitePixels
            tNew.InspectNominalBlue = InspectNominalBlue
            tNew.InspectNominalGreen = InspectNominalGreen
            tNew.InspectNominalRed = InspectNominalRed
            ' Threshold is copied after PixelMode because the PixelMode setter may overwrite it
            ' with 128 or 30. This order keeps the source's threshold on the copy.
            tNew.PixelMode = PixelMode
            tNew.Threshold = Threshold
            tNew.ToleranceBlue = ToleranceBlue
            tNew.ToleranceGreen = ToleranceGreen
            tNew.ToleranceRed = ToleranceRed
            tNew.ToolShapeType = ToolShapeType

            Return tNew
        End Function

        ''' <summary>
        ''' Hands back the shared button name and enabled arrays after enabling the single Train
        ''' Color button on every call.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons
            oButtonEnabled(0) = True
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Button 0 trains the nominal colour from the current window, and only after the user
        ''' answers Yes.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim Msg As String
                    Msg = "This operation will record the current value and" & vbCrLf
                    Msg = Msg & "automatically setup the color inspection." & vbCrLf
                    Msg = Msg & "Okay to proceed?"
                    If MessageBox.Show(Msg, "Train Color", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' The first pass measures the channel means that are about to become the
                        ' nominals.
                        Me.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                        Me.InspectNominalRed = pixelWindowColor(0).dMean
                        Me.InspectNominalGreen = pixelWindowColor(1).dMean
                        Me.InspectNominalBlue = pixelWindowColor(2).dMean
                        ' The second pass recomputes actual and percent-match values against the
                        ' newly stored nominals. DoEvents then lets the window repaint.
                        Me.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                        System.Windows.Forms.Application.DoEvents()
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Sizes the button arrays to one entry, which GetToolButtons later enables and returns.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Train Color"
        End Sub

        ''' <summary>
        ''' Reads or writes a setting by its lower-case text name. Writes convert the text with
        ''' CInt, CSng or CBool, so text that cannot be converted raises a conversion exception out
        ''' of this call. An unknown name leaves Value untouched and returns InvalidPropertyName; a
        ''' known name returns zero.
        ''' </summary>
        Function PropertyQuery(ByVal Mode As VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Dim Err As VisionServer.ErrorCodes = 0
            Select Case Name
                Case "threshold"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.Threshold
                    Else
                        Me.Threshold = CInt(Value)
                    End If
                Case "countwhitepixels"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.CountWhitePixels
                    Else
                        Me.CountWhitePixels = CBool(Value)
                    End If
                Case "pixelmode"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        ' The mode crosses the interface as its integer value, and the write
                        ' branch casts that integer back to iPixelMode.
                        Value = CInt(Me.PixelMode)
                    Else
                        Me.PixelMode = CType(CInt(Value), iPixelMode)
                    End If
                Case "inspectmin"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.InspectMin
                    Else
                        Me.InspectMin = CSng(Value)
                    End If
                Case "inspectmax"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.InspectMax
                    Else
                        Me.InspectMax = CSng(Value)
                    End If
                Case "toleranceblue"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.ToleranceBlue
                    Else
                        Me.ToleranceBlue = CSng(Value)
                    End If
                Case "tolerancegreen"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.ToleranceGreen
                    Else
                        Me.ToleranceGreen = CSng(Value)
                    End If
                Case "tolerancered"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.ToleranceRed
                    Else
                        Me.ToleranceRed = CSng(Value)
                    End If
                Case "hueoffset"
                    If Mode = VisionServer.PropertyAcess.PropertyRead Then
                        Value = Me.HueOffset
                    Else
                        ' The HueOffset setter clamps the parsed value, so writing 400 stores 360.
                        Me.HueOffset = CSng(Value)
                    End If
                Case Else
                    Err = VisionServer.ErrorCodes.InvalidPropertyName
            End Select
            Return Err
        End Function

        ''' <summary>
        ''' Publishes the result names with the index of each value inside Results.ResultsData. The
        ''' list is ordered blue first while the data is red first, so list position and data index
        ''' differ: ResultMeanBlue is entry 0 but maps to index 2. Indexes 3-5 carry the red, green
        ''' and blue percentages, and 6-9 carry hue, saturation, value and intensity.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(9)
            ReDim RIndex(9)
            ResultNames(0) = "ResultMeanBlue"
            RIndex(0) = 2
            ResultNames(1) = "ResultMeanGreen"
            RIndex(1) = 1
            ResultNames(2) = "ResultMeanRed"
            RIndex(2) = 0
            ResultNames(3) = "ResultPrecentBlue"
            RIndex(3) = 5
            ResultNames(4) = "ResultPrecentGreen"
            RIndex(4) = 4
            ResultNames(5) = "ResultPrecentRed"
            RIndex(5) = 3
            ResultNames(6) = "ResultHue"
            RIndex(6) = 6
            ResultNames(7) = "ResultSaturation"
            RIndex(7) = 7
            ResultNames(8) = "ResultValue"
            RIndex(8) = 8
            ResultNames(9) = "ResultIntensity"
            RIndex(9) = 9
        End Function

        <Category("3. Operation"), DefaultValue(iPixelMode.GRAY_STATS), Description("Operating Mode"), Browsable(False)> _
        Property PixelMode() As iPixelMode
            Get
                Return CType(iOpr(1), iPixelMode)
            End Get
            Set(ByVal Value As iPixelMode)
                ' Work is done only on a real change. A new BINARY_STATS mode resets the threshold
                ' to 128 and a new EDGE_LEVEL mode resets it to 30, while other modes keep the
                ' current threshold.
                If CInt(Value) <> iOpr(1) Then
                    iOpr(1) = CInt(Value)
                    Select Case Value
                        Case iPixelMode.BINARY_STATS
                            Threshold = 128
                        Case iPixelMode.EDGE_LEVEL
                            Threshold = 30
                    End Select
                End If
                ' Redraws the global camera image on every set, even when the mode did not change.
                VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)
            End Set
        End Property
        <Category("3. Operation"), DefaultValue(False), Description("Forground Pixel Color"), Browsable(False)> _
        Property CountWhitePixels() As Boolean
            Get
                ' The flag is stored as an integer: CInt(True) stores -1, and any nonzero value
                ' reads back as True.
                Return CBool(iOpr(3))
            End Get
            Set(ByVal Value As Boolean)
                iOpr(3) = CInt(Value)
            End Set
        End Property
        <DefaultValue(128), Description("Threshold Value (0-255)"), Category("3. Operation"), Browsable(False)> _
        Property Threshold() As Integer
            Get
                Return iOpr(4)
            End Get
            Set(ByVal Value As Integer)
                ' Stores the value as given; this setter applies no 0-255 range check.
                iOpr(4) = Value
            End Set
        End Property

        <Description("Tool Shape"), Category("3. Operation"), DefaultValue(iShape.RECTANGULAR)> _
        Property ToolShapeType() As iShape
            Get
                Return CType(iOpr(5), iShape)
            End Get
            Set(ByVal Value As iShape)
                iOpr(5) = CInt(Value)
                ' For square and round shapes the two size entries are made equal. A rectangular
                ' shape leaves them as they are.
                Select Case Value
                    Case iShape.SQUARE, iShape.ROUND
                        sSize(2) = sSize(3)
                End Select
            End Set
        End Property

        <Category("3. Operation"), Description("Select a tool name from the defined vision tools."), TypeConverter(GetType(ToolList)), DefaultValue("")> _
Property RelativeToolName() As String
            Get
                ' Returns "NONE" when no tool is linked, otherwise the linked tool's property
                ' name.
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oVt(0))
                End If
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so an unknown name or a rejected circular link leaves
                ' this tool unlinked.
                oVt(0) = Nothing
                vsSelectedRelChanged = True
                Dim tTool As IVisionTool
                For Each tTool In vsToolList
                    If vsGetPropertyName(tTool) = Value Then
                        ' Linking to a tool that already depends on this one is refused with a
                        ' message, and the link stays empty.
                        If vsCheckCircularLink(tTool, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error Or MessageBoxIcon.Error)
                            Return
                        End If
                        ' Position and angle are read before the link is assigned and written back
                        ' through the setters afterwards, so the values reported before linking
                        ' are re-applied with the new link in place. The handles are then rebuilt
                        ' from those values.
                        Dim tx As Double
                        Dim ty As Double
                        Dim ta As Double
                        tx = xPos
                        ty = yPos
                        ta = angle
                        oVt(0) = tTool
                        Me.xPos = tx
                        Me.yPos = ty
                        Me.angle = ta
                        Me.setToolHandles()
                        Exit For
                    End If
                Next
            End Set
        End Property
        <DefaultValue(95), Description("Red Tolerance (.1-100)%"), Category("3. Operation")> _
        Property ToleranceRed() As Single
            Get
                ' Red tolerance shares the red triple with the nominal at 3 and the actual at 5.
                ' InspectionTest fails red when its percent match falls below this value.
                Return sIns(4)
            End Get
            Set(ByVal Value As Single)
                sIns(4) = Value
            End Set
        End Property
        <DefaultValue(95), Description("Green Tolerance (.1-100)%"), Category("3. Operation")> _
        Property ToleranceGreen() As Single
            Get
                Return sIns(7)
            End Get
            Set(ByVal Value As Single)
                sIns(7) = Value
            End Set
        End Property
        <DefaultValue(95), Description("Blue Tolerance (.1-100)%"), Category("3. Operation")> _
        Property ToleranceBlue() As Single
            Get
                Return sIns(10)
            End Get
            Set(ByVal Value As Single)
                sIns(10) = Value
            End Set
        End Property
        <Description("Hue Offset (0-360) (allows offset to be added into Hue to prevent 0/360 crossing for application)"), Category("3A. Advanced Operation"), DefaultValue(0)> _
        Property HueOffset() As Single
            Get
                Return sOpr(0)
            End Get
            Set(ByVal Value As Single)
                ' Clamps to 0-360, so 400 becomes 360 and -5 becomes 0.
                If Value > 360 Then Value = 360
                If Value < 0 Then Value = 0
                sOpr(0) = Value
            End Set
        End Property

        <Category("3B. Super Advanced"), DefaultValue(128), Description("DisplayMode"), Browsable(False)> _
         Property SA_DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Reads the same counter field as DisplayMode.
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property


        <Category("3B. Super Advanced"), DefaultValue(128), Description("ShowOptions"), Browsable(False)> _
        Property SA_ShowOptions() As ObmeRel.CountRotPixels.ShowOptions
            Get
                Return pixelWindow.iShowStage
            End Get
            Set(ByVal Value As ObmeRel.CountRotPixels.ShowOptions)
                pixelWindow.iShowStage = Value
            End Set
        End Property

        <Category("3B. Super Advanced"), DefaultValue(128), Description("Shape"), Browsable(False)> _
       Property SA_Circular() As Boolean
            Get
                Return CBool(pixelWindow.yCircular)
            End Get
            Set(ByVal Value As Boolean)
                ' Stored as an integer, so True is written as -1.
                pixelWindow.yCircular = CInt(Value)
            End Set
        End Property
        <Category("3B. Super Advanced"), DefaultValue(128), Description("Mode"), Browsable(False)> _
       Property SA_Mode() As ObmeRel.CountRotPixels.Mode
            Get
                ' The stored mode is cast back to the counter's own Mode enumeration.
                Return CType(pixelWindow.eMode, ObmeRel.CountRotPixels.Mode)
            End Get
            Set(ByVal Value As ObmeRel.CountRotPixels.Mode)
                pixelWindow.eMode = Value
            End Set
        End Property

        <DefaultValue(LFInspectType.NONE), Description("Inspect Type"), Category("4. Inspection Settings")> _
        Property InspectType() As LFInspectType
            Get
                Return CType(Me.iIns(0), LFInspectType)
            End Get
            Set(ByVal Value As LFInspectType)
                ' This value chooses the InspectionTest branch: RESULT_NORMALIZED, RESULT_FIXED,
                ' or neither, which leaves the result unchanged.
                Me.iIns(0) = CInt(Value)
            End Set
        End Property

        <DefaultValue(InspectLabelType.NONE), Description("Inspect Label Type"), Category("4. Inspection Settings")> _
        Property InspectLabel() As InspectLabelType
            Get
                Return CType(Me.iIns(1), InspectLabelType)
            End Get
            Set(ByVal Value As InspectLabelType)
                Me.iIns(1) = CInt(Value)
            End Set
        End Property
        <DefaultValue(InspectLabelDisplayMode.RGB_DISPLAY), Description("Inspect Label Display Mode (if Real or Integer Selected)"), Category("4. Inspection Settings")> _
     Property InspectLabelDisplay() As InspectLabelDisplayMode
            Get
                Return CType(Me.iIns(6), InspectLabelDisplayMode)
            End Get
            Set(ByVal Value As InspectLabelDisplayMode)
                Me.iIns(6) = CInt(Value)
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Status"), DefaultValue(0)> _
        ReadOnly Property InspectPassed() As String
            Get
                ' An inspect type of 0 reports "N/A". Otherwise iIns(2) is the status, where 0
                ' means pass and any other value means fail.
                If iIns(0) = 0 Then
                    Return "N/A"
                ElseIf iIns(2) = 0 Then
                    Return "Pass"
                Else
                    Return "Fail"
                End If
            End Get
        End Property
        <DefaultValue(0), Description("Inspect Actual Result"), Category("4. Inspection Settings"), Browsable(False)> _
        ReadOnly Property InspectActual() As String 'Inspect Actual result 
            Get
                ' Overall actual value; InspectionTest resets it to zero on each run.
                Return CStr(Me.sIns(2))
            End Get
        End Property
        <DefaultValue(0), Description("Inspect Red Nominal Value"), Category("4. Inspection Settings")> _
        Property InspectNominalRed() As Single
            Get
                ' Written by the Train Color button from the red plane's mean. The green nominal
                ' (sIns 6) also serves as the trained/untrained check in InspectionTest.
                Return Me.sIns(3)
            End Get
            Set(ByVal Value As Single)
                Me.sIns(3) = Value
            End Set
        End Property
        <DefaultValue(0), Description("Inspect Actual Red Result"), Category("4. Inspection Settings")> _
        ReadOnly Property InspectActualRed() As String 'Red Inspect Actual result 
            Get
                Return CStr(Me.sIns(5))
            End Get
        End Property

        <DefaultValue(0), Description("Inspect Green Nominal Value"), Category("4. Inspection Settings")> _
       Property InspectNominalGreen() As Single
            Get
                Return Me.sIns(6)
            End Get
            Set(ByVal Value As Single)
                Me.sIns(6) = Value
            End Set
        End Property
        <DefaultValue(0), Description("Inspect Actual Green Result"), Category("4. Inspection Settings")> _
      ReadOnly Property InspectActualGreen() As String 'Green Inspect Actual result 
            Get
                Return CStr(Me.sIns(8))
            End Get
        End Property
        <DefaultValue(0), Description("Inspect Blue Nominal Value"), Category("4. Inspection Settings")> _
       Property InspectNominalBlue() As Single
            Get
                Return Me.sIns(9)
            End Get
            Set(ByVal Value As Single)
                Me.sIns(9) = Value
            End Set
        End Property
        <DefaultValue(0), Description("Inspect Actual Blue Result"), Category("4. Inspection Settings")> _
      ReadOnly Property InspectActualBlue() As String 'Blue Inspect Actual result 
            Get
                Return CStr(Me.sIns(11))
            End Get
        End Property

        <DefaultValue(0), Description("Select Result"), Category("5. Results Settings"), Browsable(False)> _
        Property ResultSelect() As Integer
            Get
                ' Selects which result the position and angle properties below report.
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property
        <DefaultValue(0), Category("6. Results"), Description("X position of selected result")> _
        ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Y position of selected result")> _
        ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Angle of selected result")> _
        ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Number of results available"), Browsable(False)> _
        ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        <DefaultValue(0), Category("6. Results"), Description("Tool Error Code")> _
       ReadOnly Property ResultErrorCode() As String
            Get
                ' With no results, the counter's flags are shown as a number cut to their low 16
                ' bits, so &H10003 shows as "3". With results, NoPassingPartOnImage is shown as
                ' VISION_TOOL_NO_RESULTS, and any other code is shown by its ResultFlags name.
                If Results.ResultCount = 0 Then
                    Return (pixelWindow.iResultFlags And &HFFFF).ToString
                Else
                    If Results.ResultErrorCode = VisionServer.ErrorCodes.NoPassingPartOnImage Then
                        Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                    Else
                        Return CType(Results.ResultErrorCode, ObmeRel.CountRotPixels.ResultFlags).ToString
                    End If
                End If
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Red Mean Value (Color only)")> _
        ReadOnly Property ResultMeanRed() As Single
            Get
                ' Mean values are read from ResultsData at the red-first indexes 0-2 that
                ' GetResultList publishes.
                Return Results.ResultsData(0)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Green Mean Value (Color only)")> _
        ReadOnly Property ResultMeanGreen() As Single
            Get
                Return Results.ResultsData(1)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Blue Mean Value (Color only)")> _
        ReadOnly Property ResultMeanBlue() As Single
            Get
                Return Results.ResultsData(2)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Red Percent Match")> _
        ReadOnly Property ResultPercentRedMatch() As String
            Get
                ' Percent matches come from sIns(12) to sIns(14), written by InspectionTest, and
                ' not from ResultsData.
                Return CStr(Me.sIns(12))
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Green Percent Match")> _
        ReadOnly Property ResultPercentGreenMatch() As String
            Get
                Return CStr(Me.sIns(13))
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("Blue Percent Match")> _
        ReadOnly Property ResultPercentBlueMatch() As String
            Get
                Return CStr(Me.sIns(14))
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("HSVI Hue (Color only)")> _
        ReadOnly Property ResultHSVI_Hue() As Single
            Get
                ' Indexes 6-9 of ResultsData hold hue, saturation, value and intensity, matching
                ' GetResultList.
                Return Results.ResultsData(6)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("HSVI Saturation (Color only)")> _
        ReadOnly Property ResultHSVI_Saturation() As Single
            Get
                Return Results.ResultsData(7)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("HSVI Value (Color only)")> _
        ReadOnly Property ResultHSVI_Value() As Single
            Get
                Return Results.ResultsData(8)
            End Get
        End Property
        <DefaultValue(0), Category("6. Results"), Description("HSVI Value (Color only)")> _
       ReadOnly Property ResultHSVI_Intensity() As Single
            Get
                Return Results.ResultsData(9)
            End Get
        End Property

        <DefaultValue(0), Description("Tool display mode"), Category("Display"), Browsable(False)> _
         Property DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Reads the same counter field as SA_DisplayMode.
                Return pixelWindow.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                pixelWindow.eDisplayMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Creates the four pixel counters and sets the defaults through the property setters. The
        ''' PixelMode setter redraws through VsGlobal, so the global environment and camera must
        ''' already exist before a tool is built.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As System.Drawing.Graphics)
            Me.iOpr(0) = VsGlobal.vsCamNum  'ok
            Me.iOpr(6) = InspectLabelDisplayMode.RGB_DISPLAY  'ok
            eGraphic = Graphics

            Dim vsRect As New vbVsToolRect
            vsRect.dCenter = New Double(2) {}
            vsRect.dCenter(0) = 100.0
            vsRect.dCenter(1) = 100.0
            vsRect.dAngle = 0.0
            vsRect.dHeight = 100
            vsRect.dWidth = 100

            ' The main counter runs on the combined image, and the three colour counters run on
            ' the red, green and blue planes in the order InspectionTest expects.
            pixelWindow = New ObmeRel.CountRotPixels(camImage.oCamImage)
            pixelWindowColor(0) = New ObmeRel.CountRotPixels(camImage.oRedImage)
            pixelWindowColor(1) = New ObmeRel.CountRotPixels(camImage.oGreenImage)
            pixelWindowColor(2) = New ObmeRel.CountRotPixels(camImage.oBlueImage)

            ' The colour counters draw only the tool outline, while the main counter draws its
            ' pixel set.
            pixelWindowColor(0).eDisplayMode = ObmeRel.DisplayMode.DISPLAY_TOOL 'ok
            pixelWindowColor(1).eDisplayMode = ObmeRel.DisplayMode.DISPLAY_TOOL 'ok
            pixelWindowColor(2).eDisplayMode = ObmeRel.DisplayMode.DISPLAY_TOOL 'ok
            pixelWindow.eDisplayMode = ObmeRel.DisplayMode.DISPLAY_PIXEL_SET 'ok

            ' The setter changes nothing here because iOpr(1) is already zero; it still triggers a
            ' redraw.
            PixelMode = iPixelMode.GRAY_STATS 'ok
            ToleranceRed = 95
            ToleranceGreen = 95
            ToleranceBlue = 95
            ToolShapeType = iShape.RECTANGULAR
            pixelWindow.iShowStage = ObmeRel.CountRotPixels.ShowOptions.Normal
            InspectType = LFInspectType.RESULT_NORMALIZED
            InspectLabel = InspectLabelType.NONE
            ' The button arrays are built last, after every setting has a default.
            InitButtons()
        End Sub

        ''' <summary>
        ''' Places the handles on an axis-aligned box around the centre and ignores the angle. For
        ''' centre (100,100), width 100 and height 60, top is (100,130), bottom (100,70), left
        ''' (50,100), right (150,100) and the angle handle (50,70).
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + height / 2
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - height / 2
            oLeftHandle.XPos = xPos - width / 2
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + width / 2
            oRightHandle.Ypos = yPos
            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2
        End Sub

        ''' <summary>
        ''' Sets InspectionResult to 0 for a pass, -1 for a colour failure, or the counter's flags
        ''' when measuring failed. Any other inspect type leaves it unchanged. An exception is shown
        ''' in a message box, and the result keeps whatever value it had reached.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                sIns(2) = 0.0!

                ' A measuring failure is returned as the raw flag value, and no colour comparison
                ' runs.
                If pixelWindow.iResultFlags <> ObmeRel.CountRotPixels.ResultFlags.OK Then
                    sIns(2) = 0.0!
                    InspectionResult = CType(pixelWindow.iResultFlags, Integer)
                    Return
                End If
                Select Case iIns(0)

                    Case LFInspectType.RESULT_NORMALIZED
                        Dim LowColor As Single
                        Dim r As Single
                        Dim g As Single
                        Dim b As Single
                        ' A zero green nominal counts as untrained and fails at once.
                        If InspectNominalGreen = 0.0! Then
                            InspectionResult = -1
                            Return
                        End If
                        r = CSng(pixelWindowColor(0).dMean)
                        g = CSng(pixelWindowColor(1).dMean)
                        b = CSng(pixelWindowColor(2).dMean)
                        LowColor = 0.0!
                        ' LowColor ends as the largest of the three measured means, and LowRGB as
                        ' that channel's nominal. Because the comparisons are strict, a tie keeps
                        ' the earlier channel, in red, green, blue order.
                        Dim LowRGB As Single
                        If r > LowColor Then
                            LowColor = r
                            LowRGB = InspectNominalRed
                        End If
                        If g > LowColor Then
                            LowColor = g
                            LowRGB = InspectNominalGreen
                        End If
                        If b > LowColor Then
                            LowColor = b
                            LowRGB = InspectNominalBlue
                        End If
                        Dim per As Single
                        ' This simplifies to LowColor / LowRGB and scales every nominal by the
                        ' brightness change. With means 100/150/50 and nominals 80/120/40, green
                        ' wins, per = 1 - (120-150)/120 = 1.25, and the scaled nominals are
                        ' 100/150/50, an exact match.
                        per = 1 - (LowRGB - LowColor) / LowRGB
                        ' All three channels are evaluated even after one fails, so every actual
                        ' and percent value stays current for display.
                        InspectionResult = 0
                        sIns(5) = r 'Red
                        sIns(12) = ComputePercentageAccuracy(InspectNominalRed * per, r)
                        If sIns(12) < ToleranceRed Then InspectionResult = -1
                        sIns(8) = g 'Green
                        sIns(13) = ComputePercentageAccuracy(InspectNominalGreen * per, g)
                        If sIns(13) < ToleranceGreen Then InspectionResult = -1
                        sIns(11) = b 'Blue
                        sIns(14) = ComputePercentageAccuracy(InspectNominalBlue * per, b)
                        If sIns(14) < ToleranceBlue Then InspectionResult = -1
                    ' Fixed mode compares the measured means with the unscaled nominals against
                    ' the same per-channel tolerances.
                    Case LFInspectType.RESULT_FIXED
                        If InspectNominalGreen = 0.0! Then
                            InspectionResult = -1
                            Return
                        End If
                        Dim r As Single
                        Dim g As Single
                        Dim b As Single
                        r = CSng(pixelWindowColor(0).dMean)
                        g = CSng(pixelWindowColor(1).dMean)
                        b = CSng(pixelWindowColor(2).dMean)
                        InspectionResult = 0
                        sIns(5) = r 'Red
                        sIns(12) = ComputePercentageAccuracy(InspectNominalRed, r)
                        If sIns(12) < ToleranceRed Then InspectionResult = -1
                        sIns(8) = g 'Green
                        sIns(13) = ComputePercentageAccuracy(InspectNominalGreen, g)
                        If sIns(13) < ToleranceGreen Then InspectionResult = -1
                        sIns(11) = b 'Blue
                        sIns(14) = ComputePercentageAccuracy(InspectNominalBlue, b)
                        If sIns(14) < ToleranceBlue Then InspectionResult = -1

                End Select
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error Or MessageBoxIcon.Error)
            End Try
        End Sub

    End Class
End Class
