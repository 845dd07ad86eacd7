' Wraps an ObmeRel arc fitter as a vision tool: InitTool builds the native fitter from the
' iOpr/sOpr/sSize arrays, and the properties read and write those same arrays. PropertyQuery, the
' tool buttons and the property grid therefore all change one shared state, and each change only
' reaches the image through a later Doit call. The AutoSetTool setter chains several Doit runs
' with different FindWhat modes to refine center, radius and search range from the fitter's found
' values, and then asks the user whether to keep them. Result properties read Results.ResultsData,
' whose slots are named by GetResultList.
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports PVCOMM.VisionServer
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Soap


Partial Public Class Vs

    Partial Public Class ArcFitter
        Implements IVisionTool


#Region "Initialize, Save, Contains, Dispose, Clone, Get/SetToolButtons, set/PropertyQuery, Get/SetResultList"
        ''' <summary>
        ''' Copies the stored settings into a new native fitter, so settings changed after this call
        ''' do not reach it here. Angles are set relative to sSize(4). For example, with sSize(4) =
        ''' 30 and AngularSize 90 (sOpr(3) = 45, sOpr(4) = -45), the search covers -15 to 75
        ''' degrees. When Path is Nothing no fitter or handles are created, and the function returns
        ''' the default 0 either way.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements IVisionTool.InitTool

            ' Keeps existing values and makes sure iOpr has slots 0 to 20, since the properties
            ' below index it up to 11.
            ReDim Preserve iOpr(20)

            InitButtons()

            eGraphic = GraphicObj

            If Path Is Nothing Then                     'only non-nothing allowed are flags 
            Else
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate

                arcFitter = New ObmeRel.ArcFitter(camImage.oCamImage)
                arcFitter.dNominalCenter(0) = sSize(0)
                arcFitter.dNominalCenter(1) = sSize(1)
                ' The nominal radius is half of sSize(2); for example, sSize(2) = 80 gives a
                ' radius of 40.
                arcFitter.dNominalRadius = sSize(2) / 2

                ' A size of 360 or more sets both limits to 0, which the MinimumAngle/MaximumAngle
                ' descriptions define as a full circle.
                If AngularSize >= 360 Then
                    arcFitter.dSearchMaxAngle = 0
                    arcFitter.dSearchMinAngle = 0
                Else
                    arcFitter.dSearchMinAngle = sSize(4) + sOpr(4)
                    arcFitter.dSearchMaxAngle = sSize(4) + sOpr(3)
                End If

                ' -1 is treated as "not yet set" and turns drawing of edge points on by default.
                If DrawEdgePoints = -1 Then
                    DrawEdgePoints = ArcFitter.DrawEdgePoints.TRUE
                End If
                arcFitter.dSearchRadiusRange = sOpr(2)
                arcFitter.sMaxEdgePoints = iOpr(2)
                arcFitter.sMaxIterations = iOpr(3)
                arcFitter.dMinFilterDist = sOpr(1)
                arcFitter.sFindWhat = iOpr(10)      'find center and/or radius of fit
                ' The DarkOutside polarity flag is passed through as stored: -1 for True, 0 for
                ' False.
                arcFitter.yBrightCircle = iOpr(8)
                arcFitter.sThresh = iOpr(1)
                arcFitter.sUseWhichEdges = iOpr(4)      'transition or first strongest edge
                arcFitter.eDisplayMode = ObmeRel.DisplayMode.VS_ALL_TOOLS

                ' Starts with an empty result list so the result properties have a list to read
                ' before the first run.
                Results.Results = New System.Collections.ArrayList

            End If
        End Function
        Public Function SaveTool(ByVal Path As String) As Integer Implements IVisionTool.SaveTool

        End Function

        ''' <summary>
        ''' Hit-tests the point against the tool's current position and size, using the shared
        ''' vsContains helper.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Returns 0 after releasing the native fitter, or 1 if that call throws, for example when
        ''' InitTool never created it because Path was Nothing.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Try
                arcFitter.Dispose()
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Builds a new tool from the same camera image and graphics, then copies settings through
        ''' the public properties, so each value runs through its setter. xPos and yPos are assigned
        ''' last, after RelativeToolName has already linked the copy.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim iReturnTool As New ArcFitter(vsCamI, eGraphic)

            iReturnTool.angle = angle
            iReturnTool.AngularSize = AngularSize
            iReturnTool.camera = camera
            iReturnTool.DarkOutside = DarkOutside
            iReturnTool.DisplayMode = DisplayMode
            iReturnTool.DrawEdgePoints = DrawEdgePoints
            iReturnTool.EdgeThreshold = EdgeThreshold
            iReturnTool.FindWhat = FindWhat
            iReturnTool.height = height
            iReturnTool.InspectLabel = InspectLabel
            iReturnTool.InspectMax = InspectMax
            iReturnTool.InspectMin = InspectMin
            iReturnTool.InspectType = InspectType
            iReturnTool.MaxEdgePoints = MaxEdgePoints
            iReturnTool.MaximumAngle = MaximumAngle
            iReturnTool.MaxIterations = MaxIterations
            iReturnTool.maxResults = maxResults
            iReturnTool.MinFilterDistance = MinFilterDistance
            iReturnTool.MinimumAngle = MinimumAngle
            iReturnTool.Name = Name
            iReturnTool.AngleOffset = AngleOffset
            iReturnTool.xOffset = xOffset
            iReturnTool.yOffset = yOffset
            iReturnTool.Radius = Radius
            iReturnTool.relAngle = relAngle
            iReturnTool.RelativeToolName = RelativeToolName
            iReturnTool.relXpos = relXpos
            iReturnTool.relYpos = relYpos
            iReturnTool.SearchRadiusRange = SearchRadiusRange
            iReturnTool.ShowResults = ShowResults
            iReturnTool.SigmaFilter = SigmaFilter
            iReturnTool.toolShape = toolShape
            iReturnTool.UseWhichEdge = UseWhichEdge
            iReturnTool.width = width
            iReturnTool.xPos = xPos
            iReturnTool.yPos = yPos

            Return iReturnTool
        End Function
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons
            ' Hands back the tool's own arrays rather than copies, so a caller that changes them
            ' changes the tool's buttons. ButtonColor and ButtonFontColor are left as passed in.
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton
            ' Index 0 runs the automatic setup, and index 1 edits the edge threshold. Any other
            ' index does nothing.
            Select Case ButtonIndex
                Case 0
                    ' Setting the property to True performs the whole multi-step auto-adjust;
                    ' DoEvents then lets the UI repaint.
                    AutoSetTool = True
                    Windows.Forms.Application.DoEvents()
                Case 1
                    Dim oThreshold As New dlgThreshold

                    ' The dialog opens in edge mode, seeded with the current threshold. The value
                    ' is read back only after the modal dialog closes.
                    oThreshold.PvThreshOpr = dlgThreshold.PvtMode.Edge
                    oThreshold.PvThreshValue = EdgeThreshold
                    oThreshold.PvDoit()
                    oThreshold.ShowDialog()

                    EdgeThreshold = oThreshold.PvThreshValue
                    oThreshold.Dispose()

                    '-----Zero Output values - return to default-----------
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

            End Select
        End Function
        ''' <summary>
        ''' Names must match the lowercase strings exactly. Read-only mode fills Value, and any
        ''' other mode writes Value into the property through VB's implicit string conversion. An
        ''' unknown name returns PV_BAD_PROPERTY at once; otherwise the result is PV_BAD_OK unless a
        ''' usewhichedge value is rejected.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements IVisionTool.PropertyQuery
            Dim iError As ErrorCodes = ErrorCodes.PV_BAD_OK

            Select Case Name
                Case "edgethreshold"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = EdgeThreshold
                    Else
                        EdgeThreshold = Value
                    End If
                Case "inspectmin"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = InspectMin
                    Else
                        InspectMin = Value
                    End If
                Case "inspectmax"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = InspectMax
                    Else
                        InspectMax = Value
                    End If
                Case "radius"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = Radius
                    Else
                        Radius = Value
                    End If
                Case "searchradiusrange"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = SearchRadiusRange
                    Else
                        SearchRadiusRange = Value
                    End If
                Case "angularsize"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = AngularSize
                    Else
                        AngularSize = Value
                    End If
                Case "darkoutside"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = DarkOutside
                    Else
                        DarkOutside = Value
                    End If
                Case "findwhat"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = FindWhat.ToString
                    Else
                        ' Accepts either the numeric code or the keyword. A value that matches
                        ' neither leaves FindWhat unchanged and still reports PV_BAD_OK.
                        Select Case Value
                            Case "0", "fitarc_find_center"
                                FindWhat = ArcFitter.FindWhat.ENUM_FIND_CENTER_INSPECTION
                            Case "1", "fitarc_find_radius"
                                FindWhat = ArcFitter.FindWhat.ENUM_FIND_RADIUS_INSPECTION
                            Case "2", "fitarc_find_both"
                                FindWhat = ArcFitter.FindWhat.ENUM_FIND_CENTER_AND_RADIUS
                        End Select
                    End If
                Case "sigmafilter"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = SigmaFilter
                    Else
                        SigmaFilter = Value
                    End If
                Case "usewhichedge"
                    If Mode = PropertyAcess.VsServerReadOnly Then
                        Value = UseWhichEdge.ToString
                    Else
                        Select Case Value
                            Case "0", "fitarc_middle_edges"
                                UseWhichEdge = ObmeRel.ArcFitter.UseWhichEdges.ENUM_GAMMA_MIDDLE_EDGES
                            Case "1", "fitarc_inner_edges"
                                UseWhichEdge = ObmeRel.ArcFitter.UseWhichEdges.ENUM_GAMMA_INNER_EDGES
                            Case "2", "fitarc_outer_edges"
                                UseWhichEdge = ObmeRel.ArcFitter.UseWhichEdges.ENUM_GAMMA_OUTER_EDGES
                            Case "3", "fitarc_max_gradients"
                                UseWhichEdge = ObmeRel.ArcFitter.UseWhichEdges.ENUM_GAMMA_MAX_GRADIENTS
                            ' An unmatched edge mode leaves UseWhichEdge unchanged and reports
                            ' PV_BAD_PARAMETER.
                            Case Else
                                iError = ErrorCodes.PV_BAD_PARAMETER

                        End Select
                    End If
                Case Else
                    Return ErrorCodes.PV_BAD_PROPERTY
            End Select
            Return iError

        End Function
        ''' <summary>
        ''' Each RIndex entry is the ResultsData slot that holds the named result, matching the
        ''' getters below: RMS in slot 0, edges found in 1, edges used in 2, radius in 3.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
            ReDim ResultNames(3)
            ReDim RIndex(3)

            ResultNames(0) = "ResultNumEdgesFound"
            RIndex(0) = 1
            ResultNames(1) = "ResultNumEdgesUsed"
            RIndex(1) = 2

            ResultNames(2) = "ResultRadiusFound"
            RIndex(2) = 3

            ResultNames(3) = "ResultRMS"
            RIndex(3) = 0
        End Function

#End Region

#Region "Tool Properties"
        ''' <summary>
        ''' The getter is empty, so reading the property gives False. Only assigning True does any
        ''' work.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(False), Browsable(False), Description("Automatically Set Center, Radius and Range based on currently found arc (one shot operation)")> Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Dim RadiusTemp As Single
                    Dim xTemp As Single
                    Dim yTemp As Single
                    Dim rrTemp As Single
                    Dim findSave As ObmeRel.ArcFitter.FindWhat
                    Dim msgtxt As String
                    Dim cirEdges As Integer

                    '----Save original values----
                    findSave = FindWhat
                    ' The position, radius and search range are saved so the user can reject the
                    ' outcome at the end.
                    xTemp = xPos
                    yTemp = yPos
                    RadiusTemp = Radius
                    rrTemp = SearchRadiusRange

                    ' The refinement sequence runs twice, and the second pass starts from the
                    ' first pass's results.
                    For cirEdges = 1 To 2
                        '-----Find center-----------
                        FindWhat = ArcFitter.FindWhat.ENUM_FIND_CENTER_AND_RADIUS

                        isComplete = False
                        Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                        ' After the combined fit, the center and radius are adopted and the search
                        ' range is set to the full found radius, a wide band for the next step.
                        xPos = arcFitter.dFoundCenter(0)
                        yPos = arcFitter.dFoundCenter(1)
                        Radius = arcFitter.dFoundRadius
                        SearchRadiusRange = arcFitter.dFoundRadius

                        '-----Find center-----------
                        FindWhat = ArcFitter.FindWhat.ENUM_FIND_CENTER_INSPECTION

                        isComplete = False
                        Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                        ' A center-only fit refines the position while the radius just found is
                        ' kept.
                        xPos = arcFitter.dFoundCenter(0)
                        yPos = arcFitter.dFoundCenter(1)
                        '-----Back off radius search to left---

                        For i = 0 To 2
                            ' Three radius-only fits follow. Each takes the found radius and
                            ' narrows the search range to half of it; for example, a found radius
                            ' of 40 gives a range of 20 for the next fit.
                            FindWhat = ArcFitter.FindWhat.ENUM_FIND_RADIUS_INSPECTION

                            isComplete = False
                            Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                            Radius = arcFitter.dFoundRadius
                            SearchRadiusRange = Radius * 0.5
                        Next

                        '-----Re-Find center with expanded rr------
                        FindWhat = ArcFitter.FindWhat.ENUM_FIND_CENTER_AND_RADIUS

                        ' A final combined fit sets the center and radius for this pass and again
                        ' sets the range to half the radius.
                        Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                        xPos = arcFitter.dFoundCenter(0)
                        yPos = arcFitter.dFoundCenter(1)
                        Radius = arcFitter.dFoundRadius
                        SearchRadiusRange = arcFitter.dFoundRadius * 0.5

                    Next

                    '----Restore original FindWhat Value-----
                    FindWhat = findSave

                    '---Redisplay to see if user likes----
                    isComplete = False
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                    ' The image is redrawn and events are pumped so the user sees the adjusted
                    ' tool before answering.
                    vsEnv.Display(vsCamI.oCamImage, 0, -1)
                    Windows.Forms.Application.DoEvents()

                    msgtxt = "Keep automatic adjustments?"
                    ' Answering No restores the four saved values, and FindWhat has already been
                    ' restored. Either way the tool then runs once more with the kept settings.
                    If MessageBox.Show(msgtxt, "Keep Settings?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        xPos = xTemp
                        yPos = yTemp
                        Radius = RadiusTemp
                        SearchRadiusRange = rrTemp
                    End If

                    isComplete = False
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as a symmetric pair around the tool angle: setting 90 gives sOpr(3) = 45 and
        ''' sOpr(4) = -45, and the getter returns their difference, 90. Writing MaximumAngle or
        ''' MinimumAngle directly can make the span asymmetric, and this getter still reports the
        ''' difference.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(360), Description("Angle range of arc fitter (0-360)")> Public Property AngularSize() As Single
            Get
                AngularSize = sOpr(3) - sOpr(4)
            End Get
            Set(ByVal Value As Single)
                Dim tmp As Single

                tmp = Value / 2
                sOpr(3) = tmp
                sOpr(4) = -tmp
            End Set
        End Property


        ''' <summary>
        ''' Stored in sOpr(2), which InitTool passes to the fitter as its radial search band.
        ''' AutoSetTool and SnapSearchRange set it to a fraction of the found radius.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(False), Description("Radius range (thickness) of the tool")> Public Property SearchRadiusRange() As Single
            Get
                SearchRadiusRange = sOpr(2)
            End Get
            Set(ByVal Value As Single)

                sOpr(2) = Value
            End Set
        End Property

        <Category("3. Operation"), Browsable(False), DefaultValue(False), Description("Maximum angles defining the angular extent of the tool. For a full circle, set both to 0.")> Public Property MaximumAngle() As Single
            Get
                MaximumAngle = sOpr(3)
            End Get
            Set(ByVal Value As Single)
                sOpr(3) = Value
            End Set
        End Property

        <Category("3. Operation"), Browsable(False), DefaultValue(False), Description("Minimum angles defining the angular extent of the tool. For a full circle, set both to 0.")> Public Property MinimumAngle() As Single
            Get
                MinimumAngle = sOpr(4)
            End Get
            Set(ByVal Value As Single)
                sOpr(4) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as CInt(Boolean), which gives -1 for True and 0 for False. The getter treats any
        ''' nonzero value as True.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(False), Description("Search Polarity, Exterior of circle is dark = TRUE")> Public Property DarkOutside() As Boolean
            Get
                DarkOutside = iOpr(8)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(8) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Stored in iOpr(10) and passed to the fitter in InitTool. AutoSetTool switches it between
        ''' its three modes and restores it at the end.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(ObmeRel.ArcFitter.FindWhat.ENUM_FIND_CENTER_INSPECTION), Description("What to search for")> Public Property FindWhat() As ObmeRel.ArcFitter.FindWhat
            Get
                FindWhat = iOpr(10)
            End Get
            Set(ByVal Value As ObmeRel.ArcFitter.FindWhat)
                iOpr(10) = Value
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Edge Strength")> Public Property EdgeThreshold() As Integer
            Get
                EdgeThreshold = iOpr(1)
            End Get
            Set(ByVal Value As Integer)
                iOpr(1) = Value
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Tool operating mode")> Public Property UseWhichEdge() As ObmeRel.ArcFitter.UseWhichEdges
            Get
                UseWhichEdge = iOpr(4)
            End Get
            Set(ByVal Value As ObmeRel.ArcFitter.UseWhichEdges)
                iOpr(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter shows "NONE" when no tool is linked in oVt(0).
        ''' </summary>
        <Category("3. Operation"), DefaultValue(""), Description("Select a tool name from the defined vision tools."), TypeConverterAttribute(GetType(ToolList))> Public Property RelativeToolName() As String
            Get
                If (oVt(0) Is Nothing) Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oVt(0))
                End If
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so a name that matches no tool, or one that would
                ' create a circular link, leaves this tool unlinked.
                Dim it2 As IVisionTool
                Dim x, y, a As Double

                oVt(0) = Nothing
                vsSelectedRelChanged = True

                For Each it2 In vsToolList
                    If (vsGetPropertyName(it2) = Value) Then
                        If vsCheckCircularLink(it2, Name, Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        ' Position and angle are read before oVt(0) is set and written back after
                        ' it, so they pass through the setters again with the new link in place.
                        ' The handles are then rebuilt to match.
                        x = xPos
                        y = yPos
                        a = angle
                        oVt(0) = it2
                        xPos = x
                        yPos = y
                        angle = a
                        setToolHandles()
                        Exit For
                    End If
                Next
            End Set

        End Property
        ''' <summary>
        ''' Moves the tool center to the center found by the last run, then runs the tool again.
        ''' Reading the property gives False.
        ''' </summary>
        <Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0), Description("Automatically Set Center (one time operation)")> Public Property SnapToCenter() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    '-----Set center----
                    xPos = arcFitter.dFoundCenter(0)
                    yPos = arcFitter.dFoundCenter(1)

                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Copies the radius found by the last run into Radius and runs the tool again.
        ''' </summary>
        <Browsable(False), Category("3A. Advanced Operation"), DefaultValue(0), Description("Automatically Set Radius (one time operation)")> Public Property SnapToRadius() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    '-----Set radius----
                    Radius = arcFitter.dFoundRadius
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets the search range to half the radius found by the last run; for example, a found
        ''' radius of 40 gives a range of 20. It then reruns the tool.
        ''' </summary>
        <Browsable(False), Category("3A. Advanced Operation"), DefaultValue(0), Description("Automatically Set Thickness Range (one time operation)")> Public Property SnapSearchRange() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    '-----Set search Radius Range----
                    SearchRadiusRange = arcFitter.dFoundRadius / 2
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                End If
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool Max edge points")> Public Property MaxEdgePoints() As Integer
            Get
                MaxEdgePoints = iOpr(2)
            End Get
            Set(ByVal Value As Integer)
                ' Values below 2 are ignored and the previous setting stays, so at least two edge
                ' points are always requested.
                If Value >= 2 Then
                    iOpr(2) = Value
                End If
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool Max iterations")> Public Property MaxIterations() As Integer
            Get
                MaxIterations = iOpr(3)
            End Get
            Set(ByVal Value As Integer)
                iOpr(3) = Value
            End Set
        End Property
        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool Sigma filter")> Public Property SigmaFilter() As Single
            Get
                SigmaFilter = sOpr(0)
            End Get
            Set(ByVal Value As Single)
                ' Unlike most settings, this value is also pushed to the native fitter at once
                ' rather than only being stored in the array.
                sOpr(0) = Value
                arcFitter.dSigmaFilter = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Tool Bias filter")> Public Property MinFilterDistance() As Single
            Get
                MinFilterDistance = sOpr(1)
            End Get
            Set(ByVal Value As Single)
                sOpr(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored in iOpr(11). InitTool replaces the unset value -1 with TRUE, even though the
        ''' attribute default is FALSE.
        ''' </summary>
        <Category("3A. Advanced Operation"), DefaultValue(ObmeRel.ArcFitter.DrawEdgePoints.FALSE), Description("Display tool points found.")> Public Property DrawEdgePoints() As ObmeRel.ArcFitter.DrawEdgePoints
            Get
                DrawEdgePoints = CType(iOpr(11), ObmeRel.ArcFitter.DrawEdgePoints)
            End Get
            Set(ByVal Value As ObmeRel.ArcFitter.DrawEdgePoints)
                iOpr(11) = Value
            End Set
        End Property
        <Category("4. Inspection Settings"), DefaultValue(AFInspectType.None), Description("Inspect Type")> Public Property InspectType() As AFInspectType
            Get
                Return CType(iIns(0), AFInspectType)
            End Get
            Set(ByVal Value As AFInspectType)
                iIns(0) = Value
            End Set
        End Property
        <Category("4. Inspection Settings"), DefaultValue(InspectLabelType.None), Description("Inspect Label Type")> Public Property InspectLabel() As InspectLabelType
            Get
                Return CType(iIns(1), InspectLabelType)
            End Get
            Set(ByVal Value As InspectLabelType)
                iIns(1) = CType(Value, Integer)
            End Set
        End Property

        ''' <summary>
        ''' Gives "N/A" when no inspection type is set. Otherwise iIns(2) = 0 means "Pass" and any
        ''' other value means "Fail".
        ''' </summary>
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Status")> Public ReadOnly Property InspectPassed() As String
            Get
                If iIns(0) = AFInspectType.None Then
                    InspectPassed = "N/A"
                ElseIf iIns(2) = 0 Then
                    InspectPassed = "Pass"
                Else
                    InspectPassed = "Fail"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reports the measured value kept in sIns(2) as text.
        ''' </summary>
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Actual Result")> Public ReadOnly Property InspectActual() As String
            Get
                InspectActual = CStr(sIns(2))
            End Get
        End Property
#End Region

#Region "Result Methods"
        <Category("5. Results Settings"), Browsable(False), DefaultValue(0), Description("Select Result")> Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <Category("6. Results"), DefaultValue(0), Description("X position of selected result")> Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Y position of selected result")> Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Description("Angle of selected result")> Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        <Category("6. Results"), DefaultValue(0), Browsable(False), Description("Number of results available")> Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property

        ''' <summary>
        ''' When results exist, the find-failed code is shown by its ErrorCodes name and any other
        ''' code by its ResultFlags name. With no results, the low 16 bits of the fitter's own flags
        ''' are shown as a number; for example, &amp;H10004 gives "4".
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("Tool Error Code")> Public ReadOnly Property ResultErrorCode() As String
            Get
                If (Results.ResultCount > 0) Then
                    If (Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.PV_BEPC_VISION_TOOL_FIND_FAILED) Then
                        Return ErrorCodes.PV_BEPC_VISION_TOOL_FIND_FAILED.ToString()
                    Else
                        Return CType(CInt(Results.ResultErrorCode), ObmeRel.ArcFitter.ResultFlags).ToString()
                    End If
                Else
                    Return (CInt(arcFitter.iResultFlags) And &HFFFF).ToString()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reads ResultsData slot 0, which GetResultList names ResultRMS.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("RMS (Root mean square of the line fit.)")> Public ReadOnly Property ResultRMS() As Double
            Get
                Return Results.ResultsData(0)
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 3, which GetResultList names ResultRadiusFound.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("Radius found.")> Public ReadOnly Property ResultRadiusFound() As Single
            Get
                Return Results.ResultsData(3)
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 1 and converts it to an integer count.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("Number of edge points found.")> Public ReadOnly Property ResultNumEdgesFound() As Integer
            Get
                Return CType(Results.ResultsData(1), Integer)
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 2, the edge count left after filtering.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0), Description("Number of edge points that remained after filtering")> Public ReadOnly Property ResultNumEdgesUsed() As Integer
            Get
                Return CType(Results.ResultsData(2), Integer)
            End Get
        End Property
#End Region
        ''' <summary>
        ''' Not kept in the option arrays: it reads and writes the native fitter directly, so it
        ''' needs InitTool to have created the fitter. InitTool starts it at VS_ALL_TOOLS.
        ''' </summary>
        <Category("Display"), Browsable(False), DefaultValue(0), Description("Tool display mode")> Public Property DisplayMode() As DisplayMode
            Get
                DisplayMode = arcFitter.eDisplayMode
            End Get
            Set(ByVal Value As DisplayMode)
                arcFitter.eDisplayMode = Value
            End Set
        End Property
    End Class  'ArcFitter class
End Class  'VS Class
