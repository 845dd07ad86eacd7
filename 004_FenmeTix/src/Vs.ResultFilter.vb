' Filters the results of one linked source vision tool and republishes the survivors as this
' tool's own results. ResultFilter.Doit runs the source and walks its results by 1-based
' selection. It drops any result that has an error code or fails InspectionTest's min/max check,
' can shift the rest by the configured offsets into world coordinates, and then sorts them by
' position if SortResults asks. Settings are kept in small indexed arrays (iOpr, iIns, sIns,
' sSize, oStr) addressed through the enums, and the properties in both classes read and write
' those same slots. isComplete makes Doit run once until ClearLinks resets it, and oIsDrawComplete
' makes DrawResults draw once until Doit refills the results.
Imports System.IO
Imports System.Math
Imports System.ComponentModel
Imports FenmeTix.ObmeRelInterface
Imports FenmeTix.VsGlobal

Partial Public Class Vs


    Partial Public Class ResultFilter
        Implements IVisionTool

        ''' <summary>
        ''' Selects which value of each source result InspectionTest checks against InspectMin and
        ''' InspectMax; NONE skips the check so every error-free result passes.
        ''' </summary>
        Public Enum RFInspectType
            NONE = 0
            RESULT_ID = 1 'Result index 
            RESULT_X_POS = 2 'Result X position 
            RESULT_Y_POS = 3 'Result Y position 
            RESULT_ANGLE = 4 'Result angle 
            RESULT_INSPECT_STATUS = 5 'Result Inspection error. 
        End Enum
        ''' <summary>
        ''' Placeholder enum with a single member; nothing shown indexes bOpr through it.
        ''' </summary>
        Public Enum bOperate
            none
        End Enum
        ''' <summary>
        ''' Indexes into sSize; only the three offset slots (8, 9, 10) are read in the shown code,
        ''' through xOffset, yOffset and AngleOffset.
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
        ''' <summary>
        ''' Indexes into iIns: slot 0 holds the inspection type (the same slot InspectType uses),
        ''' and slot 2 is read by InspectPassed as the status.
        ''' </summary>
        Public Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Indexes into iOpr; the values are fixed explicitly, so slots 2 to 4 are skipped and the
        ''' highest used index is 9, well inside the 11-element array.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0
            oResultOnNotFound = 1
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oClearAngle = 8
            oSort = 9
        End Enum
        ''' <summary>
        ''' Order applied by Doit after filtering. SORTFROMLEFT gives ascending X and SORTFORMRIGHT
        ''' descending X. SORTFROMBOTTOM gives ascending Y and SORTFROMTOP descending Y.
        ''' </summary>
        Public Enum oSortOperation
            NONE
            SORTFROMLEFT
            SORTFORMRIGHT
            SORTFROMBOTTOM
            SORTFROMTOP
        End Enum
        ''' <summary>
        ''' Indexes into oStr: slot 0 backs Name and slot 1 backs InspectString.
        ''' </summary>
        Public Enum oString
            ToolName
            InspectName
        End Enum
        ''' <summary>
        ''' Indexes into sIns: slots 0 and 1 are the inspection limits, and slot 2 holds the last
        ''' value InspectionTest measured.
        ''' </summary>
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Public Enum sOperate
            none
        End Enum

        <NonSerialized()> Private oResults As New ArrayList
        <NonSerialized()> Private oResultCount As Integer = 0
        <NonSerialized()> Private oResultSelected As Integer = 0
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        ''' <summary>
        ''' Backing store for the Results property; Doit clears and refills its Results list on each
        ''' run.
        ''' </summary>
        Private oResult As New ResultObject
        ''' <summary>
        ''' Six slots (indices 0 to 5) that RelateiveToolList reports alongside oSourceTool; null
        ''' slots are skipped there.
        ''' </summary>
        Public oInsSources(5) As IVisionTool
        '**** Added 11/18

        Private oStr(1) As String
        ''' <summary>
        ''' VB array bounds are inclusive, so sSize(20) has 21 elements; only indices up to 10
        ''' (eAsize.oAngleOffset) are addressed here.
        ''' </summary>
        Private sSize(20) As Single
        Private sIns(10) As Single
        ''' <summary>
        ''' iIns(0) is the inspection type and iIns(2) the pass/fail status read by InspectPassed.
        ''' </summary>
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' Operation settings: camera (0), ShowResults (6), maxResults cap (7), ZeroAngle flag (8)
        ''' and sort mode (9).
        ''' </summary>
        Private iOpr(10) As Integer
        Private bOpr(2) As Boolean
        ''' <summary>
        ''' Runs the source tool, filters its results into Me.Results and sorts them. The return
        ''' value is oLastResult converted to Integer, so it is -1 when the last examined source
        ''' result had an error code and 0 otherwise.
        ''' </summary>
        Public Function Doit(ByVal oMode As OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements IVisionTool.Doit
            ' Once a run has completed, further calls do nothing until ClearLinks sets isComplete
            ' back to False; this stops a tool shared by several chains from running twice in one
            ' cycle.
            If isComplete = True Then Return 0
            Dim oSourceToolResult As PointF
            oSourceToolResult = New PointF
            Dim handleCount As Integer = 0
            Dim idx As Integer
            Dim resultAngle As Single
            If Me.oSourceTool Is Nothing = False Then
                ' A self-link would recurse without end. In that case the function returns 0
                ' without setting isComplete, so it is tried again on the next call.
                If oSourceTool Is Me Then
                    Debug.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                ' The source is run first with all results requested, so its Results hold current
                ' data before they are read below.
                If (oMode = OperationMode.VsRunMode) Then
                    Me.oSourceTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                Else
                    Me.oSourceTool.Doit(oMode, ReturnMode.VsReturnAll, isRemote)
                End If
                ' The zero-result case falls to the Else branch, which still empties this tool's
                ' result list.
                If Me.oSourceTool.Results.ResultCount > 0 Then
                    Me.Results.Results.Clear()
                    ' maxcount starts as the source's full result count and may be capped below.
                    Dim maxcount As Integer = Me.oSourceTool.Results.ResultCount
                    idx = 0
                    ' Reset so DrawResults draws the new result set instead of skipping it as
                    ' already drawn.
                    Me.oIsDrawComplete = False

                    ' maxResults defaults to -1, which leaves maxcount unchanged. The cap limits
                    ' how many source results are examined, not how many survive: with 10 source
                    ' results and maxResults 3, only results 1 to 3 are tested, and fewer than 3
                    ' may be kept.
                    If Me.maxResults >= 0 And Me.maxResults <= maxcount Then
                        maxcount = Me.maxResults
                    End If

                    ' Source results are selected by 1-based index, matching the loop DrawResults
                    ' uses.
                    For i As Integer = 1 To maxcount ' Select result from max count 
                        Me.oSourceTool.Results.ResultSelect = i
                        ' Any nonzero error code becomes True, which excludes the result. Because
                        ' this is overwritten on each pass, the value Doit returns reflects only
                        ' the last examined result.
                        Me.oLastResult = CBool(Me.oSourceTool.Results.ResultErrorCode)   ' Check for Result error codes 
                        ' Must start at 0 for each result, because InspectionTest only ever sets
                        ' it to -1 and never clears it.
                        Dim foundError As Integer = 0 'Local variable 
                        ' Reads the result just selected, so this call must follow the
                        ' ResultSelect assignment above.
                        Me.InspectionTest(foundError) 'Do Inspection on result 
                        'If Inspection Passed don't save result 
                        If Me.oLastResult = False And foundError = 0 Then ' if result is valid and 
                            ' Holds the surviving result as this tool publishes it; it is built
                            ' from the selected source result's position and angle.
                            Dim vsResultUpdate As VisionResult = New VisionResult
                            'Check if a reference coordinate system ( Source Tool or Calibration is defined ) 
                            If Me.sSize(eAsize.oXoffset) <> 0.0F Or Me.sSize(eAsize.oYoffset) <> 0.0F Or Me.sSize(eAsize.oAngleOffset) <> 0.0 Then
                                'GET TOOL RESULT 
                                Dim trr As VisionResult = New VisionResult
                                ' These are raw source coordinates; below they are converted into
                                ' the offset frame before being stored.
                                trr.Xpos = Me.oSourceTool.Results.ResultXPos
                                trr.Ypos = Me.oSourceTool.Results.ResultYPos
                                ' ZeroAngle stores CInt(True), which is -1 in VB, so this equality
                                ' catches only the True setting.
                                If Me.iOpr(iOperate.oClearAngle) = -1 Then
                                    trr.Theta = 0.0
                                Else
                                    trr.Theta = Me.oSourceTool.Results.ResultAngle
                                End If


                                ' TO GET THE WORLD POSTION WE REQ TOOL RESULT AND OFFSETS 
                                Dim wpos As PointF = vsGetWorldPosition(trr, Me.xOffset, Me.yOffset)
                                ' Only the transformed position is kept. Theta is not rotated by
                                ' the offsets; it simply has AngleOffset added to the (possibly
                                ' zeroed) source angle.
                                vsResultUpdate.Xpos = CType(wpos.X, Double)
                                vsResultUpdate.Ypos = CType(wpos.Y, Double)
                                ' Example: a source angle of 12 with ZeroAngle off and AngleOffset
                                ' 3 gives a Theta of 15; with ZeroAngle on it gives 3.
                                vsResultUpdate.Theta = trr.Theta + Me.AngleOffset
                            Else
                                'INDEPENENT 
                                vsResultUpdate.Xpos = Me.oSourceTool.Results.ResultXPos
                                ' With all three offsets at zero, the source coordinates pass
                                ' through unchanged.
                                vsResultUpdate.Ypos = Me.oSourceTool.Results.ResultYPos
                                ' Same -1 test as above, so ZeroAngle behaves the same in both
                                ' branches.
                                If Me.iOpr(iOperate.oClearAngle) = -1 Then
                                    vsResultUpdate.Theta = 0.0
                                Else
                                    vsResultUpdate.Theta = Me.oSourceTool.Results.ResultAngle
                                End If
                            End If

                            ' INDEPENDENT RESULT WITH REF TO IMAGE ONY
                            ' UPDATE THE VISION RESULT FOR FILTER. 
                            ' IT CONTAINS ONLY SINGLE RESULT 
                            vsResultUpdate.sData = New Single(10) {}
                            ' iData keeps this fresh 11-element array, while sData is replaced two
                            ' lines below.
                            vsResultUpdate.iData = New Integer(10) {}
                            ' idx counts only kept results, so ObjectIndex is 0-based and has no
                            ' gaps even when earlier source results were rejected.
                            vsResultUpdate.ObjectIndex = idx
                            ' ObjectID keeps the source's identifier, so a kept result can still
                            ' be matched to its source result after filtering and sorting renumber
                            ' ObjectIndex.
                            vsResultUpdate.ObjectID = Me.oSourceTool.Results.ObjectID
                            ' sData ends up holding whatever the source's ResultsData returns for
                            ' the selected result, in place of the array allocated above.
                            vsResultUpdate.sData = Me.oSourceTool.Results.ResultsData
                            Me.Results.Results.Add(vsResultUpdate)
                            'Increament the handle count 
                            idx = idx + 1
                        End If
                    Next
                    ' All filtered Result in Results.Results Now Do Sorting if required 
                    Select Case Me.SortResults
                        ' With NONE the kept results stay in the order of the source's result
                        ' index.
                        Case oSortOperation.NONE       'NONE
                        ' Each sort case is a selection sort: it repeatedly finds the extreme
                        ' entry, appends it to tmp, renumbers its ObjectIndex and removes it from
                        ' the list. Its cost grows with the square of the result count.
                        Case oSortOperation.SORTFROMBOTTOM      'Z box top 
                            Dim tmp As ArrayList
                            Dim tmpr As VisionResult
                            tmp = New ArrayList
                            tmpr = Nothing
                            Dim tmpCount As Integer = 0
                            While (Me.Results.Results.Count > 0)
                                ' This sentinel is larger than any expected coordinate, so the
                                ' first entry scanned becomes the initial candidate.
                                Dim tmpy As Single = 1.0E+38!
                                For Each searchr As VisionResult In Me.Results.Results
                                    ' The strict comparison keeps the earliest of several equal Y
                                    ' values, so ties keep their filtered order. Example: Y values
                                    ' 5, 2, 9 come out as 2, 5, 9 with ObjectIndex 0, 1, 2.
                                    If searchr.Ypos < tmpy Then
                                        tmpr = searchr
                                        tmpy = CType(tmpr.Ypos, Single)
                                    End If
                                Next
                                ' ObjectIndex is rewritten to the sorted position, replacing the
                                ' filter-order index set earlier.
                                tmpr.ObjectIndex = tmpCount
                                tmp.Add(tmpr)
                                tmpCount = tmpCount + 1
                                ' Removing the chosen entry shrinks the list, so the While loop
                                ' ends after one pass per result.
                                Me.Results.Results.Remove(tmpr)
                            End While
                            ' The sorted list replaces the emptied one. Clone is a shallow copy,
                            ' so the same VisionResult objects are kept.
                            Me.Results.Results = CType(tmp.Clone, ArrayList)
                        Case oSortOperation.SORTFROMLEFT       ' Left 
                            Dim tmp As ArrayList
                            Dim tmpr As VisionResult
                            tmp = New ArrayList
                            tmpr = Nothing
                            Dim tmpCount As Integer = 0
                            While (Me.Results.Results.Count > 0)
                                ' Same selection sort as the previous case, but by ascending X:
                                ' the leftmost result first.
                                Dim tmpx As Single = 1.0E+38!
                                For Each searchr As VisionResult In Me.Results.Results
                                    If searchr.Xpos < tmpx Then
                                        tmpr = searchr
                                        tmpx = CType(tmpr.Xpos, Single)
                                    End If
                                Next
                                tmpr.ObjectIndex = tmpCount
                                tmp.Add(tmpr)
                                tmpCount = tmpCount + 1
                                Me.Results.Results.Remove(tmpr)
                            End While
                            Me.Results.Results = CType(tmp.Clone, ArrayList)
                        Case oSortOperation.SORTFORMRIGHT       'right 
                            Dim tmp As ArrayList
                            Dim tmpr As VisionResult
                            tmp = New ArrayList
                            tmpr = Nothing
                            Dim tmpCount As Integer = 0
                            While (Me.Results.Results.Count > 0)
                                ' Negative sentinel with a greater-than test, so the largest X is
                                ' picked first (descending X).
                                Dim tmpx As Single = -1.0E+38!
                                For Each searchr As VisionResult In Me.Results.Results
                                    If searchr.Xpos > tmpx Then
                                        tmpr = searchr
                                        tmpx = CType(tmpr.Xpos, Single)
                                    End If
                                Next
                                tmpr.ObjectIndex = tmpCount
                                tmp.Add(tmpr)
                                tmpCount = tmpCount + 1
                                Me.Results.Results.Remove(tmpr)
                            End While
                            Me.Results.Results = CType(tmp.Clone, ArrayList)
                        Case oSortOperation.SORTFROMTOP        'top 
                            Dim tmp As ArrayList
                            Dim tmpr As VisionResult
                            tmp = New ArrayList
                            tmpr = Nothing
                            Dim tmpCount As Integer = 0
                            While (Me.Results.Results.Count > 0)
                                ' Negative sentinel with a greater-than test, so the largest Y is
                                ' picked first (descending Y).
                                Dim tmpy As Single = -1.0E+38!
                                For Each searchr As VisionResult In Me.Results.Results
                                    If searchr.Ypos > tmpy Then
                                        tmpr = searchr
                                        tmpy = CType(tmpr.Ypos, Single)
                                    End If
                                Next
                                tmpr.ObjectIndex = tmpCount
                                tmp.Add(tmpr)
                                tmpCount = tmpCount + 1
                                Me.Results.Results.Remove(tmpr)
                            End While
                            Me.Results.Results = CType(tmp.Clone, ArrayList)
                    End Select
                Else
                    resultAngle = CSng(0.0)
                    handleCount = -1
                    ' With no source results, nothing from the previous run may remain in
                    ' Me.Results.
                    Me.Results.Results.Clear() 'clear all the results, otherwise, does it mean that the offsets from revious will still exist. 
                End If
            Else
                ' Without a source tool, the results are emptied and the next DrawResults call
                ' draws the empty set.
                Me.oIsDrawComplete = False
                Me.Results.Results.Clear() 'clear all the results, otherwise, does it mean that the offsets from revious will still exist. 
            End If

            ' Marks the run done, so repeated Doit calls in the same cycle return at once.
            Me.isComplete = True
            Return CType(Me.oLastResult, Integer)
        End Function
        ''' <summary>
        ''' Resets this tool's run and draw flags so the next Doit and DrawResults do real work. In
        ''' run mode it also clears the results and the error flag and recurses into the source
        ''' chain. In edit mode it only marks the direct source as incomplete.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As OperationMode) As Integer Implements IVisionTool.ClearLinks
            Me.isComplete = False
            Me.oIsDrawComplete = False
            ' Without a source, only this tool's own flags are reset and the results are left as
            ' they are.
            If Me.oSourceTool Is Nothing Then   'Source Tool 
                Exit Function
            End If
            Select Case mode
                Case OperationMode.VsRunMode
                    Me.Results.Results.Clear()
                    Me.oLastResult = False
                    Me.oSourceTool.ClearLinks(mode)
                    ' Exits before the line below; in run mode the recursive ClearLinks is what
                    ' resets the source's isComplete.
                    Exit Function
                Case OperationMode.VsEditMode
                ' Any mode other than run or edit leaves the source's state untouched.
                Case Else
                    Exit Function
            End Select
            Me.oSourceTool.isComplete = False
        End Function
        ''' <summary>
        ''' Called when a tool is being removed: if it is this filter's source, the link is dropped
        ''' so Doit stops using it.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As IVisionTool) As Integer Implements IVisionTool.ClearRelTool
            'take out a vision tool from all the relationships.
            If vsTool Is Me.oSourceTool Then
                Me.oSourceTool = Nothing
            End If
        End Function
        ''' <summary>
        ''' When HandlesOnly is set it only draws the current results. Otherwise it runs Doit in
        ''' edit mode, which does nothing if the tool is already complete, and in edit mode it
        ''' yields to the UI message loop.
        ''' </summary>
        Public Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements IVisionTool.Draw
            If HandlesOnly Then
                Me.DrawResults(oMode)
            Else
                Me.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnAll, False)
                'if the operation mode is vse edit, then doit before drawing
                If oMode = OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If
            End If
        End Function
        Public Function DrawResults(ByVal oMode As OperationMode) As Integer Implements IVisionTool.DrawResults
            ' Skips drawing once the current results have been drawn; Doit and ClearLinks reset
            ' this flag.
            If oIsDrawComplete Then
            Else
                Dim drawObj As VsDraw
                ' Draws the result graphics in the style chosen by ShowResults, with no inspect
                ' label; the InspectString labels are added below.
                Call vsDrawResults(eGraphic, Me.ShowResults, InspectLabelType.NONE, AlignType.vsLeftJustify, oMode, Nothing, Me.Results, Me.oIsDrawComplete, "")
                If (vsGraphicOverlay <> GraphicMode.GraphicOff) Then
                    ' InspectString defaults to an empty string in the constructor, so by default
                    ' no labels are drawn.
                    If Me.InspectString.Length > 0 Then
                        If Me.Results.ResultCount > 0 Then
                            Dim idx As Integer
                            ' Labelling changes the shared ResultSelect, so the caller's selection
                            ' is saved here and restored after the loop.
                            Dim oriResultIdx As Integer = Me.Results.ResultSelect
                            For idx = 1 To Me.Results.ResultCount
                                Me.Results.ResultSelect = idx
                                drawObj = New VsDraw
                                ' Each label is placed at the selected result's position and
                                ' angle, using fixed blue and white colours.
                                Call drawObj.Label(eGraphic, Me.InspectString, Me.Results.ResultXPos, Me.Results.ResultYPos, CType(Me.Results.ResultAngle, Single), True, Color.Blue, Color.White)
                            Next idx
                            Me.Results.ResultSelect = oriResultIdx
                        End If
                    End If

                End If

                ' Set after drawing, so further calls skip all drawing until the results change.
                Me.oIsDrawComplete = True
            End If
        End Function
        Public Function Show() As Integer Implements IVisionTool.Show
        End Function
        ''' <summary>
        ''' Keeps the graphics object for drawing. When Path is Nothing it returns before the result
        ''' list is replaced with a new empty ArrayList.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj
            If Path Is Nothing Then
                Exit Function
            End If
            Results.Results = New ArrayList
        End Function
        Public Function SaveTool(ByVal path As String) As Integer Implements IVisionTool.SaveTool

        End Function
        Public Function Contains(ByVal Point As PointF) As Boolean Implements IVisionTool.Contains

        End Function
        ''' <summary>
        ''' The Try block holds only the Return, so this returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Try

                Return 0
            Catch ex As Exception
                Return 1
            End Try

        End Function
        ''' <summary>
        ''' Builds a new filter through the constructor and copies the listed properties one at a
        ''' time; any property not assigned here keeps the value the constructor gives it. Assigning
        ''' SourceToolName and camera goes through their setters, so the tool lookup, the
        ''' circular-link check and the 1-24 range check all run again.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim cFilter As ResultFilter
            cFilter = New ResultFilter(vsCamI, Me.eGraphic)
            cFilter.ZeroAngle = Me.ZeroAngle
            cFilter.InspectString = Me.InspectString
            cFilter.Name = Me.Name
            cFilter.angle = Me.angle
            cFilter.camera = Me.camera
            cFilter.height = Me.height
            cFilter.InspectType = Me.InspectType
            cFilter.InspectMax = Me.InspectMax
            cFilter.InspectMin = Me.InspectMin
            cFilter.AngleOffset = Me.AngleOffset
            cFilter.xOffset = Me.xOffset
            cFilter.yOffset = Me.yOffset
            cFilter.relAngle = Me.relAngle
            cFilter.SourceToolName = Me.SourceToolName
            cFilter.relXpos = Me.relXpos
            cFilter.relYpos = Me.relYpos
            cFilter.ShowResults = Me.ShowResults
            cFilter.toolShape = Me.toolShape
            cFilter.width = Me.width
            cFilter.xPos = Me.xPos
            cFilter.yPos = Me.yPos
            Return cFilter
        End Function


        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons

        End Function

        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton

        End Function

        ''' <summary>
        ''' Remote property access: only the exact, case-sensitive name "inspectstring" is
        ''' recognised. Mode 0 reads it into Value and any other mode writes Value into it. The
        ''' result starts at 0 and is changed only when the name is unknown.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements IVisionTool.PropertyQuery
            Dim result As PVCOMM.VisionServer.ErrorCodes
            result = 0
            Select Case Name
                Case "inspectstring"
                    If Mode = 0 Then
                        Value = Me.InspectString
                    Else
                        Me.InspectString = CStr(Value)
                    End If
                Case Else
                    result = PVCOMM.VisionServer.ErrorCodes.eUnknownParameter
            End Select
            Return result
        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList

        End Function


        ''' <summary>
        ''' Sets defaults: no result cap (-1), frame-style result graphics, no label, and the camera
        ''' slot written straight from vsCamNum without the range check in the camera setter.
        ''' </summary>
        Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Graphics)
            eGraphic = GraphicObj
            Me.maxResults = -1
            Me.ShowResults = VsResultType.FRAME
            Me.InspectString = ""
            iOpr(ResultFilter.iOperate.oCamera) = vsCamNum
        End Sub

        'The source tool for this result filter.
        <System.ComponentModel.Description("Select a source tool from the defined vision tools."), Category("3. Operation"), System.ComponentModel.TypeConverter(GetType(ToolList)), System.ComponentModel.DefaultValue("")> Public Property SourceToolName() As String
            Get
                ' "NONE" is reported whenever no source is linked.
                If Me.oSourceTool Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(Me.oSourceTool)
                End If
            End Get
            Set(ByVal Value As String)
                ' The link is cleared first, so a name that matches no tool, or a tool rejected as
                ' circular, leaves the filter with no source.
                Me.oSourceTool = Nothing
                vsSelectedRelChanged = True
                For Each vsTool As IVisionTool In vsToolList
                    ' The first tool whose property name matches is taken, and the search stops
                    ' there whether or not the link is accepted.
                    If vsGetPropertyName(vsTool) = Value Then
                        ' A source whose own chain leads back to this filter would make Doit
                        ' recurse without end, so such a link is refused with a message.
                        If vsCheckCircularLink(vsTool, Me.Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Else
                            Me.oSourceTool = vsTool
                        End If
                        Exit Property
                    End If
                Next
            End Set
        End Property
        <System.ComponentModel.Category("3A. Advanced Operation"), System.ComponentModel.Description("Force result angle to zero."), _
        System.ComponentModel.DefaultValue(0)> Public Property ZeroAngle() As Boolean
            Get
                ' Any nonzero value reads as True, but Doit zeroes the angle only when the slot
                ' holds -1.
                Return iOpr(iOperate.oClearAngle) <> 0
            End Get
            Set(ByVal Value As Boolean)
                ' CInt(True) is -1 and CInt(False) is 0, matching the -1 test in Doit.
                iOpr(iOperate.oClearAngle) = CInt(Value)
            End Set
        End Property
        <System.ComponentModel.Category("3A. Advanced Operation"), System.ComponentModel.Description("Sort Closest to camera edge."), _
        System.ComponentModel.DefaultValue(0)> Public Property SortResults() As oSortOperation
            Get
                ' The mode is stored as a plain integer in iOpr(9) and cast back to the enum here.
                Return CType(iOpr(iOperate.oSort), oSortOperation)
            End Get
            Set(ByVal Value As oSortOperation)
                iOpr(iOperate.oSort) = CType(Value, Integer)
            End Set
        End Property
        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect Type"), _
       System.ComponentModel.DefaultValue(0)> Public Property InspectType() As RFInspectType
            Get
                ' Slot 0 is the same slot InspectionTest reads through iInspect.oInsType.
                Return CType(iIns(0), RFInspectType)
            End Get
            Set(ByVal Value As RFInspectType)
                iIns(0) = CType(Value, Integer)
            End Set
        End Property

        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect label displayed on result coordinates if defined."), _
       System.ComponentModel.DefaultValue(0)> Public Property InspectString() As String
            Get
                ' Shares the oStr array with Name, which uses slot 0.
                Return oStr(1)
            End Get
            Set(ByVal Value As String)
                oStr(1) = Value
            End Set
        End Property

        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect Status"), _
        System.ComponentModel.DefaultValue(0)> Public ReadOnly Property InspectPassed() As String
            Get
                ' An inspection type of NONE reports "N/A". Otherwise the result depends only on
                ' the status slot iIns(2): 0 gives "Pass" and any other value gives "Fail".
                If Me.iIns(iInspect.oInsType) = 0 Then Return "N/A"
                If Me.iIns(iInspect.oInsStt) = 0 Then Return "Pass"
                Return "Fail"

            End Get
        End Property
        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect Actual Result"), _
        System.ComponentModel.DefaultValue(0)> Public ReadOnly Property InspectActual() As String
            Get
                ' Holds the value measured for the last source result that InspectionTest
                ' examined, not a value for every result.
                Return CType(Me.sIns(sInspect.oInsActual), String)
            End Get
        End Property
        ''' <summary>
        ''' Checks the currently selected source result against the inclusive range InspectMin to
        ''' InspectMax and sets InspectionResult to -1 when the value is outside it. It never writes
        ''' 0, so the caller must pass in 0. Example: with RESULT_X_POS, min 100 and max 200, an X
        ''' of 250 fails and the result is dropped.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try

                ' Reset before each test, so with type NONE the actual value reads 0.
                Me.sIns(sInspect.oInsActual) = CType(0, Single)
                Select Case Me.iIns(iInspect.oInsType)
                    Case RFInspectType.RESULT_INSPECT_STATUS
                        Dim TmpDouble As Integer
                        ' Status and ObjectID are read into Integer variables, while angle and
                        ' positions keep their Single value before the comparison.
                        TmpDouble = Me.oSourceTool.Results.ResultInspectStatus
                        Me.sIns(sInspect.oInsActual) = CType(TmpDouble, Single)
                        ' Both limits default to 0, so once a type is chosen, any nonzero value
                        ' fails until the limits are set.
                        If TmpDouble < Me.InspectMin Or TmpDouble > Me.InspectMax Then
                            InspectionResult = -1
                        End If
                    Case RFInspectType.RESULT_ANGLE
                        Dim TmpDouble As Single
                        TmpDouble = Me.oSourceTool.Results.ResultAngle
                        Me.sIns(sInspect.oInsActual) = CType(TmpDouble, Single)
                        If TmpDouble < Me.InspectMin Or TmpDouble > Me.InspectMax Then
                            InspectionResult = -1
                        End If

                    Case RFInspectType.RESULT_ID
                        Dim TmpDouble As Integer
                        TmpDouble = Me.oSourceTool.Results.ObjectID
                        Me.sIns(sInspect.oInsActual) = CType(TmpDouble, Single)
                        If TmpDouble < Me.InspectMin Or TmpDouble > Me.InspectMax Then
                            InspectionResult = -1
                        End If

                    Case RFInspectType.RESULT_X_POS
                        Dim TmpDouble As Single
                        TmpDouble = Me.oSourceTool.Results.ResultXPos
                        Me.sIns(sInspect.oInsActual) = CType(TmpDouble, Single)
                        If TmpDouble < Me.InspectMin Or TmpDouble > Me.InspectMax Then
                            InspectionResult = -1
                        End If
                    Case RFInspectType.RESULT_Y_POS
                        Dim TmpDouble As Single
                        TmpDouble = Me.oSourceTool.Results.ResultYPos
                        Me.sIns(sInspect.oInsActual) = CType(TmpDouble, Single)
                        If TmpDouble < Me.InspectMin Or TmpDouble > Me.InspectMax Then
                            InspectionResult = -1
                        End If

                End Select
            Catch ex As System.Exception
                ' Any exception during the check shows a message and marks the result failed, so
                ' it is not kept.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                InspectionResult = -1
            End Try
        End Sub

    End Class

    <Serializable()> Partial Public Class InspectFrame
        Implements IVisionTool
        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private oLastResult As Integer
        <NonSerialized()> Private oIsComplete As Boolean

        ''' <summary>
        ''' The one tool whose results the filter consumes. SourceToolName, Doit, ClearLinks and
        ''' ClearRelTool all read or change this link.
        ''' </summary>
        Public oSourceTool As IVisionTool

        '**** Added 11/18

        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements IVisionTool.RelateiveToolList
            Get
                ' Builds a new list on each call, holding the source tool (if any) followed by
                ' each non-null entry of oInsSources.
                Dim tmps As New ArrayList
                If (Me.oSourceTool Is Nothing = False) Then
                    tmps.Add(Me.oSourceTool)
                End If

                For ilokp As Integer = 0 To Me.oInsSources.Length - 1
                    If Me.oInsSources(ilokp) Is Nothing = False Then
                        tmps.Add(Me.oInsSources(ilokp))
                    End If
                Next
                Return tmps
            End Get

        End Property

        <System.ComponentModel.Browsable(False)> Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Tool Shape")> Public Overloads Property toolShape() As Shape Implements IVisionTool.toolShape
            Get
                ' Always reports no shape, and the setter ignores its value, so the tool has no
                ' editable region.
                Return Shape.None
            End Get
            Set(ByVal Value As Shape)

            End Set
        End Property
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Vision tool has been executed"), Category("Status"), System.ComponentModel.DefaultValue(0)> Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                ' The tool has no drag handles, so all five handle properties return Nothing.
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Description("Filter Name"), Category("1. Identity"), System.ComponentModel.DefaultValue(0)> Public Overloads Property Name() As String Implements IVisionTool.Name
            Get
                ' The name shares the oStr array with InspectString, which uses slot 1.
                Return oStr(0)
            End Get
            Set(ByVal Value As String)
                oStr(0) = Value
            End Set
        End Property


        '''Result Filter identifer for Vision Editor 
        <System.ComponentModel.Description("Vision Tool Type"), Category("1. Identity"), _
        System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsInsFrame
            End Get
        End Property

        <System.ComponentModel.Description("Width of Tool"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property width() As Single Implements IVisionTool.width
            Get
                ' Width and height follow the global frame size, and their setters discard any
                ' value assigned.
                Return vsFrameWidth
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <System.ComponentModel.Description("Height of Tool"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property height() As Single Implements IVisionTool.height
            Get
                Return vsFrameHeight
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <System.ComponentModel.Description("X Position"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property xPos() As Single Implements IVisionTool.xPos
            Get
                ' The position and angle properties always read 0 and ignore assignments.
                Dim tmpFl As Single = 0.0
                Return tmpFl
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <System.ComponentModel.Description("Y Position"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property yPos() As Single Implements IVisionTool.yPos
            Get
                Dim tmpFl As Single = 0.0
                Return tmpFl
            End Get
            Set(ByVal Value As Single)
                '' Nothing to do 
            End Set
        End Property

        <System.ComponentModel.Description("Angle"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property angle() As Single Implements IVisionTool.angle
            Get
                Return 0.0F
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <System.ComponentModel.Description("Relative Y Position"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property relYpos() As Single Implements IVisionTool.relYpos
            Get
                Return 0.0F
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <System.ComponentModel.Description("Relative X Position"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property relXpos() As Single Implements IVisionTool.relXpos
            Get
                Return 0.0F
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property
        <System.ComponentModel.Description("Relative Angle"), Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> Public Overloads Property relAngle() As Single Implements IVisionTool.relAngle
            Get
                Return 0.0F
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

        ''' <summary>
        ''' The empty getter returns Boolean's default of False, and the setter stores nothing.
        ''' </summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Automatically Set tool properties."), Category("3. Operation"), System.ComponentModel.DefaultValue(False)> _
                Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property
        <System.ComponentModel.Description("Camera Number (1-6)"), Category("3. Operation"), System.ComponentModel.DefaultValue(0)> Public Property camera() As Integer Implements IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                ' Accepts cameras 1 to 24. Any other value shows a message and falls back to
                ' camera 1 instead of keeping the old value.
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Training Required"), Category("3. Operation"), System.ComponentModel.DefaultValue(0)> _
                Public ReadOnly Property TrainingRequired() As Boolean Implements IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property
        <Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect Min Value"), System.ComponentModel.DefaultValue(0)> Public Overloads Property InspectMin() As Single Implements IVisionTool.InspectMin
            Get
                ' Lower inclusive limit used by InspectionTest.
                Return Me.sIns(sInspect.oInsMin)
            End Get
            Set(ByVal Value As Single)
                Me.sIns(sInspect.oInsMin) = Value

            End Set
        End Property
        <Category("4. Inspection Settings"), System.ComponentModel.Description("Inspect Max Value"), System.ComponentModel.DefaultValue(0)> Public Overloads Property InspectMax() As Single Implements IVisionTool.InspectMax
            Get
                ' Upper inclusive limit used by InspectionTest; it should not be below InspectMin,
                ' otherwise every checked value fails.
                Return Me.sIns(sInspect.oInsMax)
            End Get
            Set(ByVal Value As Single)
                Me.sIns(sInspect.oInsMax) = Value

            End Set
        End Property


        <Category("5. Results Settings"), System.ComponentModel.Description("X offset applied to result"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(True)> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                ' A nonzero value in any of the three offset slots switches Doit to the
                ' world-position path.
                Return Me.sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                Me.sSize(eAsize.oXoffset) = Value

            End Set
        End Property

        <Category("5. Results Settings"), System.ComponentModel.Description("Y offset applied to result"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(True)> Public Property yOffset() As Single Implements IVisionTool.yOffset
            Get
                Return Me.sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                Me.sSize(eAsize.oYoffset) = Value

            End Set
        End Property

        <Category("5. Results Settings"), System.ComponentModel.Description("Angle offset applied to result"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(True)> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return Me.sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                ' Added directly to each kept result's Theta in the offset path.
                Me.sSize(eAsize.oAngleOffset) = Value

            End Set
        End Property

        <Category("5. Results Settings"), System.ComponentModel.Description("Show Result Graphics"), System.ComponentModel.DefaultValue(0)> Public Overloads Property ShowResults() As VsResultType Implements IVisionTool.ShowResults
            Get
                ' Passed to vsDrawResults to choose how results are drawn; the constructor sets it
                ' to FRAME.
                Return CType(iOpr(iOperate.oShowResults), VsResultType)
            End Get
            Set(ByVal Value As VsResultType)
                iOpr(iOperate.oShowResults) = CType(Value, Integer)
            End Set
        End Property

    End Class


End Class
