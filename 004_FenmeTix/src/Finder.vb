' Wraps a template-matching search as a vision tool. The properties map a tool rectangle, result
' offsets and inspection limits onto the arrays sSize, iOpr and sIns. Doit runs the search and
' turns the matched points of each template into VisionResult entries in Results. Placement
' properties keep two sets of values, one for training and one for finding; in find mode,
' positions are stored relative to oVt(0) when that tool exists and are converted to world
' coordinates on read. Doit trains and plans first when any template asks for it, then searches
' once at the tool's own place, or once per result of oVt(0) when that link is set. isComplete
' makes Doit run once until ClearLinks resets it, and ClearRelTool drops the link to oVt(0).
Imports System.Math
Imports Logging
Imports TcpGplEdit
Imports PVCOMM.VisionServer.ErrorCodes
Imports System.ComponentModel

Imports pvResultFlags = ObmeRel.Finder.ResultFlags

Partial Public Class Vs

  Partial Public Class Finder
        Implements ObmeRelInterface.IVisionTool



#Region " Private Storage "

        ''' <summary>
        ''' NonSerialized keeps this field out of serialized copies of the tool; while it is
        ''' Nothing, Doit returns oLastResult unchanged.
        ''' </summary>
        <NonSerialized()> Private b As ObmeRel.Finder

#End Region

#Region " Get / Set "


        <Category("1. Identity"), DefaultValue(0I), Description("Vision Tool Name")> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                ' The name is kept in oStr(0).
                Return oStr(0)
            End Get
            Set(ByVal Value As String)
                oStr(0) = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0I), Description("Vision Tool Type")> Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsFinder
            End Get
        End Property
        
        ''' <summary>
        ''' Always reads False, and writes are ignored.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(False), BrowsableAttribute(False), Description("Automatically Set tool properties.")> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0I), Description("Camera Number (1-6)")> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Only 1 to 24 is accepted, whatever the description says. Any other value, such
                ' as 0 or 30, shows an error box and stores 1 in iOpr(0).
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    Windows.Forms.MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If

            End Set
        End Property

        ''' <summary>
        ''' True as soon as one template reports isTeachRequired; with no templates it stays False.
        ''' </summary>
        <Category("3. Operation"), DefaultValue(0I), Description("Training Required"), Browsable(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired

            Get
                Dim _Train As Boolean = False
                For Each _Tmp As FinderTemplate In Templates
                    If _Tmp.isTeachRequired Then
                        _Train = True
                        Exit For
                    End If
                Next
                Return _Train
            End Get

        End Property

        ''' <summary>
        ''' sSize holds the rectangle twice. Indices 11 to 15 are x, y, width, height and angle
        ''' while training, and indices 0 to 4 are the same values for finding. Indices 5 to 7 hold
        ''' the position and angle relative to oVt(0), and 8 to 10 hold the result offsets.
        ''' </summary>
        <Category("2. Placement / Size"), DefaultValue(0I), Description("Width of Tool")> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width

            Get
                ' The training set is used when either vsIsTraining() returns true or FinderMode
                ' is TRAIN.
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    Return sSize(13)
                End If
                Return sSize(2)
            End Get
            Set(ByVal Value As Single)

                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    sSize(13) = Value
                Else
                    sSize(2) = Value
                End If

                ' Every placement setter ends with setToolHandles so that the handles follow the
                ' new size, angle or position.
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("Height of Tool")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    Return sSize(14)
                End If
                Return sSize(3)
            End Get
            Set(ByVal Value As Single)

                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then

                    sSize(14) = Value

                Else
                    sSize(3) = Value

                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("Angle"), Browsable(True)> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    Return sSize(15)
                End If
                ' In find mode with a relative tool, the angle is recomputed from oVt(0) and the
                ' relative angle sSize(7), then cached in sSize(4). An exception here is
                ' swallowed, so the last cached angle is returned instead.
                Try
                    If oVt(0) IsNot Nothing Then
                        sSize(4) = vsGetTotalAngle(oVt(0), sSize(7))
                    End If
                Catch ex As Exception
                End Try
                Return sSize(4)
            End Get
            Set(ByVal Value As Single)


                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then

                    sSize(15) = Value
                Else  'Find Mode

                    ' The relative angle is derived from the new world angle only when oVt(0)
                    ' exists; without it, only sSize(4) changes.
                    If oVt(0) IsNot Nothing Then
                        sSize(7) = vsGetRelativeAngle(oVt(0), Value)
                    End If
                    sSize(4) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("X Position")> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos

            Get
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    Return sSize(11)
                End If
                ' Reading xPos refreshes both cached world coordinates, sSize(0) and sSize(1),
                ' from the relative position in sSize(5) and sSize(6). A yPos read afterwards
                ' therefore gives the same point.
                If oVt(0) IsNot Nothing Then
                    Dim p As New PointF

                    p = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = p.X
                    sSize(1) = p.Y
                    Return p.X
                End If

                Return sSize(0)
            End Get
            Set(ByVal Value As Single)

                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then

                    sSize(11) = Value


                Else 'Find Mode

                    ' The new X is paired with the cached Y in sSize(1) to compute the relative
                    ' position. Setting X and then Y therefore updates sSize(5) and sSize(6)
                    ' twice, and only the second call uses both new values.
                    sSize(0) = Value

                    Dim p As New PointF

                    p = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                    sSize(5) = p.X
                    sSize(6) = p.Y


                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("Y Position")> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos

            Get
                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then
                    Return sSize(12)
                End If
                ' This is the same conversion as in xPos, and it also refreshes both cached world
                ' coordinates.
                If oVt(0) IsNot Nothing Then

                    Dim p As New PointF

                    p = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))


                    sSize(1) = p.Y
                    sSize(0) = p.X


                    Return p.Y
                End If

                Return sSize(1)
            End Get
            Set(ByVal Value As Single)

                If vsIsTraining() Or FinderMode = FOperationMode.TRAIN Then

                    sSize(12) = Value

                Else 'Find Mode

                    ' The new Y is paired with the cached X in sSize(0) before the relative
                    ' position is recomputed.
                    sSize(1) = Value

                    Dim p As New PointF

                    p = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                    sSize(5) = p.X
                    sSize(6) = p.Y


                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Doit applies sSize(8) to sSize(10) to every found point. When any of them is nonzero,
        ''' the point goes through vsGetWorldPosition with the found pose and the X and Y offsets,
        ''' and AngleOffset is added to the found orientation.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0I), Description("X offset applied to result")> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0I), Description("Y offset applied to result")> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property

        <Category("5. Results Settings"), DefaultValue(0I), Description("Angle offset applied to result")> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property

        ''' <summary>
        ''' Doit maps POINT to a yDisplayCross of -1 and every other value to 0.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0I), Description("Show Result Graphics")> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' Doit uses this value in three ways. Values above 500 or below 0 cap the first template
        ''' at 500 points. A value of 0 or more also stops adding once Results holds that many
        ''' entries, so 0 adds no matched results.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0I), Description("Maximum number of requested results")> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        ''' <summary>
        ''' iOpr(9) is converted to Boolean, so any nonzero value means true. When it is true and
        ''' the search reports no points at all, Doit adds one entry at the tool's own position.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0I), Description("Output result if not found"), Browsable(True)> Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(9)
            End Get

        End Property

        ''' <summary>
        ''' Always FRAME, whatever ShowResults holds.
        ''' </summary>
        <Category("6. Results"), DefaultValue(0I), Description("Result Type"), Browsable(False)> Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get

        End Property

        ''' <summary>
        ''' Without oVt(0), reading gives 0 and writing forces sSize(6) to 0. relXpos and relAngle
        ''' instead store the written value in either case and only read back 0.
        ''' </summary>
        <Category("2. Placement / Size"), DefaultValue(0I), Description("Relative Y Position")> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If
                Return sSize(6)
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = Value

                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("Relative X Position")> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If

                Return sSize(5)
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(5) = Value

                Else
                    sSize(5) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0I), Description("Relative Angle")> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                End If

                Return sSize(7)
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(7) = Value

                Else
                    sSize(7) = Value
                End If
                setToolHandles()
            End Set
        End Property


        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Always Rectangle; assignments are ignored.
        ''' </summary>
        <Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property

        <Browsable(False), DefaultValue(0I), Description("Vision tool has been executed"), Category("Status")> Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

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
        ''' The list holds at most one entry, oVt(0), and is empty when oVt is Nothing or its first
        ''' slot is empty.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim _List As New ArrayList
                If oVt IsNot Nothing AndAlso oVt(0) IsNot Nothing Then
                    _List.Add(oVt(0))
                End If
                Return _List
            End Get
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0I), Description("Inspect Min Value")> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), DefaultValue(0I), Description("Inspect Max Value")> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Returns oLastResult, the raw flags of the last search, or the previous value when the
        ''' call stops early. Accepted points are appended to Results as one VisionResult each.
        ''' </summary>
        Public Function Doit(ByVal oMode As  _
      ObmeRelInterface.OperationMode, ByVal rMode As  _
      ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean _
      ) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            ' Allows one reinitialising retry of the absolute-position search below.
            Dim RetryOnError As Integer = 1

            If b Is Nothing Then Return oLastResult

            'Run Once
            If isComplete Then
                ' Run once: a second call before ClearLinks returns the stored flags without
                ' searching again.
                Return oLastResult
            End If


            ' The setting is copied into vsResultOnNotFound before any training or search.
            vsResultOnNotFound = ResultOnNotFound

            'If Train / Plan Required Train / Plan
            Dim _Train As Boolean = False
            Dim _Plan As Boolean = False
            ' Unlike TrainingRequired, this scans every template and collects both teaching and
            ' planning needs.
            For Each _Tmp As FinderTemplate In Templates
                If _Tmp.isTeachRequired Then _Train = True
                If _Tmp.isPlanRequired Then _Plan = True
            Next

            If _Train Then

                ' The status dialog is shown, and DoEvents lets it paint before the training
                ' assignment runs on this thread. Planning is then not run separately.
                Dim _dlg As New dlgStatus
                _dlg.SetStatus = "Training ... "
                _dlg.Show()
                Application.DoEvents()

                Me.Train = True
                _Plan = False
                _Train = False
                _dlg.Close()
                _dlg.Dispose()
                ' Outside advanced mode, any bit set in the low 16 bits of iResultFlags after
                ' training ends the call with the previous oLastResult. Bits above those alone,
                ' such as &H10000, do not stop it.
                If Not vsAdvanced AndAlso (b.iResultFlags And &HFFFF) <> 0 Then
                    Return oLastResult
                End If
            End If


            If _Plan Then
                Me.Plan = True
                _Plan = False
            End If


            If ShowResults = ObmeRelInterface.VsResultType.POINT Then
                b.yDisplayCross = -1
            Else
                b.yDisplayCross = 0
            End If

            ' The match count is left unbounded. The limits that apply come from iMaxResultPoints
            ' on the first template and from the checks in the result loops.
            b.iMatchesToFind = Int32.MaxValue
            b.iPercentClipped = Me.PercentageClipped

            ' Only the first template gets the cap: maxResults 750 gives 500, 20 gives 20, and -1
            ' gives 500.
            If Me.maxResults >= 0 Then
                If Me.maxResults > 500 Then
                    pvTemplates(0).iMaxResultPoints = 500
                Else
                    pvTemplates(0).iMaxResultPoints = Me.maxResults
                End If
            Else
                pvTemplates(0).iMaxResultPoints = 500
            End If



            'If Relative Find the algorithum is a little different.
            If oVt(0) IsNot Nothing Then

                ' The relative tool runs first, returning one result in edit mode and all results
                ' otherwise. This tool then searches once for each returned result.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                ' When the relative tool returns nothing, the previous flags are returned and
                ' Results is left as it was.
                If oVt(0).Results.ResultCount <= 0 Then Return oLastResult

                ' Results is cleared once before the loop, so maxResults limits the entries from
                ' all relative results together.
                Results.Results.Clear()

                Dim _cnt As Integer = 0

                For j As Integer = 1 To oVt(0).Results.ResultCount
                    ' ResultSelect is 1-based here, running from 1 to ResultCount.
                    oVt(0).Results.ResultSelect = j

                    ' The search angle is the selected result's angle plus the relative angle; for
                    ' example, 30 plus 15 gives 45.
                    Dim _angle As Single = oVt(0).Results.ResultSelected.Theta + sSize(7)
                    Dim _Error As Integer = oVt(0).Results.ResultSelected.ObjectErrorCode

                    ' A relative result with any error bit in the low 16 bits is skipped and gets
                    ' no search.
                    If (_Error And &HFFFF) = 0 Then

                        'Set Center Point of Tool Select (??) Rel/ Abs
                        Dim p As New PointF

                        ' The tool center is the stored relative offset placed through
                        ' vsGetWorldPosition on oVt(0). Width and height come from the properties,
                        ' which give the training size while training.
                        p = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                        b.tToolRect.dCenter(0) = p.X
                        b.tToolRect.dCenter(1) = p.Y


                        b.tToolRect.dWidth = Me.width
                        b.tToolRect.dHeight = Me.height
                        b.tToolRect.dAngle = _angle

                        'Set Graphics On Image "Op0" / Camera
                        SetToolGraphics(oMode, j)

                        Try
                            ' In edit mode, the search runs only when oResult.ResultCount is 0; in
                            ' any other mode, it runs for every relative result. An exception is
                            ' shown in a message box, and the code carries on with whatever flags
                            ' the last search left.
                            If oMode <> ObmeRelInterface.OperationMode.VsEditMode OrElse oResult.ResultCount = 0 Then
                                ' MaxRecognitionTime is divided by 1000 before use; for example,
                                ' 2500 becomes 2.5.
                                b.dTimeout = Me.MaxRecognitionTime / 1000
                                b.Find(iOpr(1), pvTemplates)
                            End If

                        Catch ex As Exception
                            Windows.Forms.MessageBox.Show(ex.Message & ex.Source & ex.StackTrace, "Finder Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try


                        ' The flags of this search become the return value, and drawing is marked
                        ' as pending again.
                        oLastResult = b.iResultFlags
                        oIsDrawComplete = False

                        ' Sums the raw point counts of every template, before any cap, to decide
                        ' whether the not-found entry is needed.
                        Dim _TotalResults As Integer = 0
                        For i As Integer = 0 To pvTemplates.Length - 1
                            If pvTemplates(i) IsNot Nothing Then

                                Dim _NumResults As Integer = pvTemplates(i).iNumResultPoints
                                Dim _Tot As Integer = 0
                                For x As Integer = 0 To _NumResults - 1

                                    ' Three caps stop the point loop: the total entries in
                                    ' Results, MaxFinds points per template per relative result,
                                    ' and one entry in return-one mode. Exit For only leaves the
                                    ' point loop, so later templates are still visited.
                                    If Me.maxResults >= 0 Then
                                        If Me.Results.Results.Count >= Me.maxResults Then
                                            Exit For
                                        End If
                                    End If

                                    If MaxFinds >= 0 Then
                                        If _Tot >= MaxFinds Then Exit For
                                    End If

                                    If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                        If _cnt > 0 Then Exit For
                                    End If

                                    Dim _ResultPoint(1) As Double
                                    Dim _OpResultPoint(1) As Double
                                    Dim _dScale(1) As Double
                                    Dim _ResultCenter(0) As Double

                                    _dScale(0) = pvTemplates(i).ptFPoint(x).dScale(0)
                                    _OpResultPoint(0) = pvTemplates(i).ptFPoint(x).dLoc(0)
                                    _OpResultPoint(1) = pvTemplates(i).ptFPoint(x).dLoc(1)
                                    _ResultCenter(0) = pvTemplates(i).ptFPoint(x).dOrientation


                                    ' sData holds the score at 0, the two scale values at 1 and 2,
                                    ' the recognition time at 3, and the relative result number at
                                    ' 4.
                                    Dim _vsTmp As New VisionResult
                                    _vsTmp.sData = New Single(4) {}

                                    If DebugConsole Then
                                        LogFile.WriteLine("Finder -" & x & "-")
                                        LogFile.WriteLine("FinderX: " & pvTemplates(i).ptFPoint(x).dLoc(0))
                                        LogFile.WriteLine("FinderY: " & pvTemplates(i).ptFPoint(x).dLoc(1))
                                        LogFile.WriteLine("FinderT: " & pvTemplates(i).ptFPoint(x).dOrientation)
                                    End If

                                    If Me.xOffset <> 0 Or Me.yOffset <> 0 Or Me.AngleOffset <> 0 Then
                                        Dim _vsOff As New VisionResult
                                        _vsOff.Xpos = pvTemplates(i).ptFPoint(x).dLoc(0)
                                        _vsOff.Ypos = pvTemplates(i).ptFPoint(x).dLoc(1)
                                        _vsOff.Theta = pvTemplates(i).ptFPoint(x).dOrientation
                                        Dim _p As PointF = vsGetWorldPosition(_vsOff, Me.xOffset, Me.yOffset)
                                        _vsTmp.Xpos = _p.X
                                        _vsTmp.Ypos = _p.Y
                                        _vsTmp.Theta = pvTemplates(i).ptFPoint(x).dOrientation + Me.AngleOffset
                                    Else
                                        _vsTmp.Xpos = pvTemplates(i).ptFPoint(x).dLoc(0)
                                        _vsTmp.Ypos = pvTemplates(i).ptFPoint(x).dLoc(1)
                                        _vsTmp.Theta = pvTemplates(i).ptFPoint(x).dOrientation
                                    End If
                                    ' ObjectID also carries the relative result number j.
                                    ' ObjectIndex is a running count across all relative results
                                    ' and templates.
                                    _vsTmp.ObjectID = j
                                    _vsTmp.ObjectIndex = _cnt
                                    _vsTmp.sData(0) = pvTemplates(i).ptFPoint(x).dScore
                                    _vsTmp.sData(1) = pvTemplates(i).ptFPoint(x).dScale(0)
                                    _vsTmp.sData(2) = pvTemplates(i).ptFPoint(x).dScale(1)
                                    _vsTmp.sData(3) = b.dRecogTime
                                    _vsTmp.sData(4) = j
                                    ' Every point from one search gets the same error code, the
                                    ' low 16 bits of the search flags. The string is the enum text
                                    ' of the whole flag value.
                                    _vsTmp.ObjectErrorCode = b.iResultFlags And &HFFFF
                                    _vsTmp.ObjectErrorCodeString = CType(b.iResultFlags, pvResultFlags).ToString
                                    ' InspectionTest runs on each entry before it is added.
                                    Me.InspectionTest(_vsTmp)
                                    Me.Results.Results.Add(_vsTmp)
                                    'Report the result
                                    _cnt += 1
                                    _Tot += 1

                                    ' In return-one mode, the first error-free point ends Doit at
                                    ' once and leaves isComplete unchanged.
                                    If _vsTmp.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                        Return oLastResult
                                    End If

                                Next

                                _TotalResults += pvTemplates(i).iNumResultPoints
                            End If

                        Next

                        ' When the search reports no points for this relative result, one
                        ' placeholder is added at the position given by the xPos, yPos and angle
                        ' getters.
                        If _TotalResults = 0 AndAlso ResultOnNotFound Then


                            Dim _vsTmp As New VisionResult
                            _vsTmp.sData = New Single(4) {}
                            _vsTmp.Xpos = Me.xPos
                            _vsTmp.Ypos = Me.yPos
                            _vsTmp.Theta = Me.angle
                            ' The placeholder's ObjectID comes from the relative result that is
                            ' still selected.
                            _vsTmp.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                            _vsTmp.ObjectIndex = _cnt
                            _vsTmp.sData(4) = j
                            _cnt += 1

                            ' With an inspection type set, the placeholder is inspected and marked
                            ' Success. With none, it carries VISION_TOOL_NO_RESULTS and an
                            ' InspectStatus of -1.
                            If Me.InspectType <> FInspectType.NONE Then
                                Me.InspectionTest(_vsTmp)
                                _vsTmp.ObjectErrorCode = 0
                                _vsTmp.ObjectErrorCodeString = "Success"
                            Else
                                _vsTmp.InspectStatus = -1
                                _vsTmp.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                                _vsTmp.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                            End If

                            Me.Results.Results.Add(_vsTmp)

                        End If
                    End If


                Next
                ' The relative path returns here, so neither the absolute search below nor the
                ' isComplete assignment at the end is reached.
                Return oLastResult
            Else

                ' Absolute path: the rectangle comes straight from the properties, which give
                ' world values in find mode and the training values while training.
                SetToolGraphics(oMode, 0)


                b.tToolRect.dCenter(0) = Me.xPos
                b.tToolRect.dCenter(1) = Me.yPos


                b.tToolRect.dWidth = width
                b.tToolRect.dHeight = height
                b.tToolRect.dAngle = angle

            End If

' Retry target: a failing search is logged, InitTool reinitialises with finderPath, VsCamI and
' eGraphic, and the search runs again. Because RetryOnError starts at 1, one retry is allowed, and
' a second failure is only logged.
retry:
            Try
                oResult.Results.Clear()
                ' Uses the same edit-mode rule as the relative path, checked after the clear
                ' above.
                If oMode <> ObmeRelInterface.OperationMode.VsEditMode OrElse oResult.ResultCount = 0 Then
                    oResult.Results.Clear()
                    If DebugConsole Then Logging.LogFile.WriteLine("Finder.Find")
                    b.dTimeout = Me.MaxRecognitionTime / 1000
                    b.Find(iOpr(1), pvTemplates)

                End If
            Catch ex As Exception

                LogFile.WriteLine(Name & ".Doit: Finder.Find: Retry=" & RetryOnError & " " & ex.Message & ex.StackTrace)


                If RetryOnError > 0 Then
                    RetryOnError -= 1
                    InitTool(finderPath, VsCamI, eGraphic)
                    GoTo retry
                End If
            End Try

            ' The flags are read even when both attempts failed, so the return value then reflects
            ' whatever the last search left.
            oLastResult = b.iResultFlags
            oIsDrawComplete = False

            ' Cnt counts the added entries for return-one mode, and totinresults sums the raw
            ' points for the not-found check.
            Dim Cnt As Integer = 0
            Dim totinresults As Integer = 0

            For i As Integer = 0 To pvTemplates.Length - 1
                If pvTemplates(i) IsNot Nothing Then

                    Dim _NumResults As Integer = pvTemplates(i).iNumResultPoints

                    For x As Integer = 0 To _NumResults - 1

                        If Me.maxResults >= 0 Then
                            If Me.Results.Results.Count >= Me.maxResults Then
                                Exit For
                            End If
                        End If


                        If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                            If Cnt > 0 Then Exit For
                        End If

                        Dim _ResultPoint(1) As Double
                        Dim _OpResultPoint(1) As Double
                        Dim _dScale(1) As Double
                        Dim _ResultCenter(0) As Double

                        _dScale(0) = pvTemplates(i).ptFPoint(x).dScale(0)
                        _OpResultPoint(0) = pvTemplates(i).ptFPoint(x).dLoc(0)
                        _OpResultPoint(1) = pvTemplates(i).ptFPoint(x).dLoc(1)
                        _ResultCenter(0) = pvTemplates(i).ptFPoint(x).dOrientation


                        Dim _vsTmp As New VisionResult
                        _vsTmp.sData = New Single(4) {}

                        If DebugConsole Then
                            LogFile.WriteLine("Finder -" & x & "-")
                            LogFile.WriteLine("FinderX: " & pvTemplates(i).ptFPoint(x).dLoc(0))
                            LogFile.WriteLine("FinderY: " & pvTemplates(i).ptFPoint(x).dLoc(1))
                            LogFile.WriteLine("FinderT: " & pvTemplates(i).ptFPoint(x).dOrientation)
                        End If

                        If Me.xOffset <> 0 Or Me.yOffset <> 0 Or Me.AngleOffset <> 0 Then
                            Dim _vsOff As New VisionResult
                            _vsOff.Xpos = pvTemplates(i).ptFPoint(x).dLoc(0)
                            _vsOff.Ypos = pvTemplates(i).ptFPoint(x).dLoc(1)
                            _vsOff.Theta = pvTemplates(i).ptFPoint(x).dOrientation
                            Dim _p As PointF = vsGetWorldPosition(_vsOff, Me.xOffset, Me.yOffset)
                            _vsTmp.Xpos = _p.X
                            _vsTmp.Ypos = _p.Y
                            _vsTmp.Theta = pvTemplates(i).ptFPoint(x).dOrientation + Me.AngleOffset
                        Else
                            _vsTmp.Xpos = pvTemplates(i).ptFPoint(x).dLoc(0)
                            _vsTmp.Ypos = pvTemplates(i).ptFPoint(x).dLoc(1)
                            _vsTmp.Theta = pvTemplates(i).ptFPoint(x).dOrientation
                        End If

                        ' Unlike the relative path, ObjectID and sData(4) hold the template index
                        ' i, and ObjectIndex holds the point index x within that template.
                        _vsTmp.ObjectID = i
                        _vsTmp.ObjectIndex = x
                        _vsTmp.sData(0) = pvTemplates(i).ptFPoint(x).dScore
                        _vsTmp.sData(1) = pvTemplates(i).ptFPoint(x).dScale(0)
                        _vsTmp.sData(2) = pvTemplates(i).ptFPoint(x).dScale(1)
                        _vsTmp.sData(3) = b.dRecogTime
                        _vsTmp.sData(4) = i
                        _vsTmp.ObjectErrorCode = b.iResultFlags And &HFFFF
                        _vsTmp.ObjectErrorCodeString = CType(b.iResultFlags, pvResultFlags).ToString

                        Me.InspectionTest(_vsTmp)
                        Me.Results.Results.Add(_vsTmp)
                        Cnt += 1
                        'Report the result
                        If _vsTmp.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                            ' In return-one mode, the first error-free point returns before
                            ' isComplete is set.
                            Return oLastResult
                        End If
                    Next

                    totinresults += pvTemplates(i).iNumResultPoints
                End If
            Next

            ' This is the same placeholder as in the relative path, except that no ObjectID is set
            ' and sData(4) is 0.
            If totinresults = 0 AndAlso ResultOnNotFound Then


                Dim _vsTmp As New VisionResult
                _vsTmp.sData = New Single(4) {}
                _vsTmp.Xpos = Me.xPos
                _vsTmp.Ypos = Me.yPos
                _vsTmp.Theta = Me.angle
                _vsTmp.sData(4) = 0


                If Me.InspectType <> FInspectType.NONE Then
                    Me.InspectionTest(_vsTmp)
                    _vsTmp.ObjectErrorCode = 0
                    _vsTmp.ObjectErrorCodeString = "Success"
                Else
                    _vsTmp.InspectStatus = -1
                    _vsTmp.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                    _vsTmp.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                End If

                Me.Results.Results.Add(_vsTmp)

            End If

            ' Only a search that runs to the end marks the tool complete, which the check at the
            ' top uses to skip later calls.
            Me.isComplete = True
            Return oLastResult

        End Function


        ''' <summary>
        ''' Always clears the run-once and drawing flags. Without a relative tool, it returns 0 at
        ''' that point and keeps Results.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oVt(0) Is Nothing Then Exit Function

            Select Case mode

                ' Run mode clears Results and oLastResult, then passes the clear on to the
                ' relative tool, so both search again on the next Doit.
                Case ObmeRelInterface.OperationMode.VsRunMode
                    Results.Results.Clear()
                    oLastResult = 0
                    oVt(0).ClearLinks(mode)
                ' Edit mode keeps Results and only marks the relative tool incomplete, so the next
                ' Doit reruns that tool.
                Case ObmeRelInterface.OperationMode.VsEditMode
                    oVt(0).isComplete = False
            End Select

        End Function

        ''' <summary>
        ''' Detaches oVt(0) only when vsTool is that same object; with no return statement, the
        ''' function returns 0 in every case.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then
                oVt(0) = Nothing
            End If


        End Function


#End Region

    End Class

End Class
