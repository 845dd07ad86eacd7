' Runs a connectivity (blob) search over a rectangle of the camera image and turns the outcome
' into an ordered, trimmed list of VisionResult entries. It also provides the drawing, cloning,
' threshold-button and remote-property handling of the vision-tool interface. Doit rebuilds the
' finder from xPos, yPos, width and height. It optionally runs a related tool first and searches
' once per related result, then adds a not-found entry if asked and sorts the list. isComplete and
' oLastResult are shared by Doit, ClearLinks and SetToolButton: once a run completes, Doit returns
' the stored flags until isComplete is cleared. Doit also resets oIsDrawComplete so the next
' DrawResults repaints.
Option Explicit On 
Imports ObmeRel
Imports Logging


Partial Public Class Vs

    Partial Public Class FindBlob
        Implements ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Executes one search and returns the finder's flags masked to their low 16 bits, or -1
        ''' when the finder cannot be built. A flag value of -1 from a failed execute comes back as
        ''' 65535 (-1 And &amp;HFFFF). oMode and rMode pick graphics and how the related tool is
        ''' asked to return. isRemote is only forwarded to the related tool.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit


            Dim tToolRect As ObmeRel.vbVsToolRect
            Dim h, j As Integer
            Dim rOrient As Single
            Dim RetPt As New PointF()

            ' Once a run has finished, later calls return the stored flags until ClearLinks or a
            ' button handler clears isComplete. Like a full run's return, only the low 16 bits
            ' are returned.
            If isComplete Then

                Return oLastResult And &HFFFF

            Else

                ' CInt of a Boolean gives -1 for True and 0 for False, so iOpr(19) holds -1 or 0
                ' from the module-wide not-found setting.
                iOpr(19) = CInt(ModuleGlobal.vsResultOnNotFound = True)

            End If
            Dim oResult As VisionResult
            ' *****************************************
            ' First Create the Blob Tool Object
            ' *****************************************
            Try
                ' The previous finder is released before a new one is built from the current xPos,
                ' yPos, width and height. If construction throws, the error is logged and the run
                ' fails with -1.
                blobFinder.Dispose()

                ' A fresh rectangle with a two-element centre array is built because the
                ' Connectivity constructor takes the region at creation.
                tToolRect = New ObmeRel.vbVsToolRect

                ReDim tToolRect.dCenter(1)

                tToolRect.dCenter(0) = xPos
                tToolRect.dCenter(1) = yPos
                tToolRect.dHeight = height
                tToolRect.dWidth = width

                ' The limits passed here (iMaxBlobs, iMaxBlobTableSize, iMaxRuns) are the values
                ' InitTool set, 5000, 10000 and 20000.
                blobFinder = New ObmeRel.Connectivity(vsCamI.oCamImage, tToolRect, 1, iMaxBlobs, iMaxBlobTableSize, iMaxRuns)

            Catch ex As Exception

                LogFile.WriteLine("Connectivity.Doit: " & ex.Message)
                Return -1
            End Try

            ' *****************************************
            ' Now Set the Blob Tool Properties
            ' *****************************************
            Try
                Console.WriteLine("PV.Connectivity.Doit: Setting Tool Properties")

                ' A failure while applying properties is only logged; the search still runs with
                ' whatever settings the finder already has.
                SetToolProperties()

            Catch ex As Exception
                LogFile.WriteLine("Connectivity.Doit.SetToolProperties: " & ex.Message & ex.StackTrace)

            End Try
            ' *********************************************************
            ' Deal with Related Tool first
            ' *********************************************************
            If Not oRelTool Is Nothing Then
                ' Check of circular linking
                If oRelTool Is Me Then
                    LogFile.WriteLine("Circular Link Detected")
                    ' Exit Function returns the default 0 here, before any search, sorting or
                    ' setting of isComplete, so the next call runs again.
                    Exit Function
                Else


                    ' In edit mode the related tool is asked for one result, otherwise for all of
                    ' them. This decides how many times the loop below searches.
                    If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                        oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                    Else
                        oRelTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                    End If


                    ' The list is cleared only when the related tool produced something; the loop
                    ' then adds at most one entry per related result through setResults or the
                    ' failure branches.
                    If oRelTool.Results.ResultCount > 0 Then
                        Results.Results.Clear()
                        ' ********************
                        ' Loop thru the local results and do exactly the same steps as the reltool
                        ' ********************
                        Dim nIndex As Integer = 0
                        For h = 1 To oRelTool.Results.ResultCount

                            ' ResultSelect is 1-based, so h runs from 1 to ResultCount and selects
                            ' each related result before its fields are read.
                            oRelTool.Results.ResultSelect = h

                            ' The orientation adds sSize(7) to the selected result's Theta, and
                            ' RetPt comes from vsGetWorldPosition with the offsets sSize(5) and
                            ' sSize(6).
                            rOrient = CSng(oRelTool.Results.ResultSelected.Theta + sSize(7))
                            j = oRelTool.Results.ResultSelected.ObjectErrorCode
                            RetPt = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))
                            ' The region is reset to the tool's own position and size on every
                            ' pass, so each related result searches the same rectangle.
                            blobFinder.tToolRect.dCenter(0) = xPos
                            blobFinder.tToolRect.dCenter(1) = yPos
                            blobFinder.tToolRect.dWidth = width
                            blobFinder.tToolRect.dHeight = height


                            ' Graphics are switched on only when all results are wanted and the
                            ' overlay is on; every other combination passes 0.
                            If rMode = ObmeRelInterface.ReturnMode.VsReturnAll And vsToolOverlay = GraphicMode.GraphicOn Then
                                SetToolGraphics(oMode, 1)
                            Else
                                SetToolGraphics(oMode, 0)
                            End If
                            Try
                                If debugMode Then
                                    outputDebug()
                                End If

                                ' The return value of DoIt is not used on this path; the outcome
                                ' is read from iResultFlags just below, even after an exception.
                                blobFinder.DoIt()


                            Catch ex As Exception
                                LogFile.WriteLine("Connectivity.Doit.Execute: " & ex.Message)
                                outputDebug()

                            End Try

                            ' Unlike the path without a related tool, an exception here does not
                            ' force -1; oLastResult takes whatever flags the finder holds.
                            oLastResult = blobFinder.iResultFlags

                            ' Clearing oIsDrawComplete makes the next DrawResults repaint with the
                            ' new results.
                            oIsDrawComplete = False
                            ' Only the low 16 bits decide success. For example, flags of &H10000
                            ' mask to 0 and are handed to setResults, while &H0040 takes the
                            ' failure branch. nIndex stays 0 on every pass.
                            If oLastResult = 0 Or (oLastResult And &HFFFF) = 0 Then
                                setResults(rMode, iOpr(5), oLastResult, sIns(2), iIns(2), nIndex)


                            Else


                                ' When iIns(0) is nonzero, a failed search still yields an entry
                                ' at the tool's own position carrying the raw flags as its error
                                ' code and InspectStatus -1.
                                If iIns(0) <> 0 Then
                                    oResult = New VisionResult

                                    oResult.Xpos = xPos
                                    oResult.Ypos = yPos
                                    oResult.Theta = angle
                                    If Not oRelTool Is Nothing Then
                                        ' The entry keeps the related result's ObjectID and
                                        ' ObjectIndex so it can be matched to the result that
                                        ' placed the search.
                                        oResult.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                        oResult.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                                    End If
                                    ReDim oResult.sData(12)
                                    oResult.InspectStatus = -1
                                    oResult.ObjectErrorCode = CType(blobFinder.iResultFlags, Integer)
                                    oResult.ObjectErrorCodeString = blobFinder.iResultFlags.ToString
                                    Results.Results.Add(oResult)

                                ElseIf ResultOnNotFound Then
                                    oResult = New VisionResult
                                    oResult.Xpos = xPos
                                    oResult.Ypos = yPos
                                    oResult.Theta = angle
                                    If Not oRelTool Is Nothing Then
                                        oResult.ObjectID = oRelTool.Results.ResultSelected.ObjectID
                                        oResult.ObjectIndex = oRelTool.Results.ResultSelected.ObjectIndex
                                    End If
                                    ' sData gets 13 elements even though no values are filled in,
                                    ' so later code that indexes it, such as the sort on sData(3),
                                    ' does not go out of range.
                                    ReDim oResult.sData(12)
                                    oResult.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                                    oResult.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                                    oResult.InspectStatus = -1
                                    Results.Results.Add(oResult)
                                End If

                            End If

                        Next
                    Else
                        ' With no related results, no search is run on this path and the list is
                        ' emptied. The not-found step below may then add its single entry.
                        rOrient = 0
                        j = -1
                        Results.Results.Clear()

                    End If

                End If
            Else
                '******************************************************
                ' This is used if there is no RELATED Tool and/or if
                ' it is the last tool in the chain.
                '******************************************************

                Console.WriteLine("PV.Connectivity.Doit: Setting tToolRect")

                ' The existing finder's rectangle is overwritten with the current geometry before
                ' executing, matching what the constructor above received.
                blobFinder.tToolRect.dCenter(0) = xPos
                blobFinder.tToolRect.dCenter(1) = yPos
                blobFinder.tToolRect.dWidth = width
                blobFinder.tToolRect.dHeight = height

                If rMode = ObmeRelInterface.ReturnMode.VsReturnAll And vsToolOverlay = GraphicMode.GraphicOn Then
                    SetToolGraphics(oMode, 1)
                Else
                    SetToolGraphics(oMode, 0)

                End If


                ' *****************************************
                '  Now do an Execute ie Do the Vision Operation
                ' *****************************************

                If debugMode = True Then
                    outputDebug()
                End If


                Try

                    Console.WriteLine("PV.Connectivity.Doit: blobFinder.Doit")

                    ' Here the return of DoIt is the outcome, and an exception sets it to -1,
                    ' which the final mask turns into 65535.
                    oLastResult = blobFinder.DoIt()

                Catch ex As Exception
                    LogFile.WriteLine("Connectivity.Doit.Execute:" & ex.Message)
                    outputDebug()
                    oLastResult = -1

                End Try

                oIsDrawComplete = False

                ' The list is emptied before setResults so only this run's blobs are present;
                ' setResults receives index 0.
                Results.Results.Clear()

                ' ********************************************
                '  Set the Blob results 
                ' ********************************************

                setResults(rMode, iOpr(5), oLastResult, sIns(2), iIns(2), 0)
            End If


            ' This runs after either path. When ResultOnNotFound is set and nothing was added, one
            ' placeholder entry reports code 64, its name taken from the ResultFlags enum.
            If ResultOnNotFound AndAlso Results.Results.Count = 0 Then
                oResult = New VisionResult
                oResult.Xpos = xPos
                oResult.Ypos = yPos
                oResult.Theta = angle
                ReDim oResult.sData(12)
                oResult.InspectStatus = -1
                oResult.ObjectErrorCode = 64
                oResult.ObjectErrorCodeString = CType(64, ObmeRel.Connectivity.ResultFlags).ToString
                Results.Results.Add(oResult)
            End If
            ' iOpr(8) caps how many results survive sorting. A negative cap becomes 99999. A cap
            ' of 0 still keeps one result, because the count is checked only after the first one
            ' is moved.
            Dim ResultLimit As Integer = iOpr(8)
            If ResultLimit < 0 Then
                ResultLimit = 99999
            End If
            Dim ResultCount As Integer = 0

            ' *********************************************
            '  Now lets do some result sorting
            ' ********************************************
            Select Case ResultSort

                ' With no sorting, the cap from iOpr(8) is not applied and ObjectIndex values are
                ' left as they are.
                Case ResultSortType.SORT_NONE
                    ' *********************************************
                    '  Return non-sorted results
                    ' ********************************************

                Case ResultSortType.SORT_MAX_AREA
                    ' *********************************************
                    '  Return Biggest blob only
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim MaxResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' A selection sort: each pass finds the entry with the largest sData(3), gives
                    ' it the next ObjectIndex from 0 and moves it to sortList. For example, values
                    ' 5, 9 and 2 with a cap of 2 give 9 then 5, and the 2 is dropped.
                    While Results.Results.Count > 0
                        Dim MaxArea As Single = -1
                        For Each oResult In Results.Results

                            ' The comparison is strict, so among equal values the earliest entry
                            ' in the list wins.
                            If oResult.sData(3) > MaxArea Then
                                MaxResult = oResult
                                MaxArea = MaxResult.sData(3)
                            End If

                        Next
                        MaxResult.ObjectIndex = SortIndex
                        sortList.Add(MaxResult)
                        SortIndex += 1
                        Results.Results.Remove(MaxResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    ' Replacing the list with sortList discards every entry not moved before the
                    ' cap was reached.
                    Results.Results = CType(sortList.Clone(), ArrayList)

                Case ResultSortType.SORT_MIN_AREA

                    ' *********************************************
                    '  Return Smallest blob only
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim MinResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' The same selection sort as the largest case, picking the smallest sData(3)
                    ' each pass, starting from a very large sentinel.
                    While Results.Results.Count > 0
                        Dim MinArea As Single = 9.0E+34F
                        For Each oResult In Results.Results

                            If oResult.sData(3) < MinArea Then
                                MinResult = oResult
                                MinArea = MinResult.sData(3)
                            End If

                        Next
                        MinResult.ObjectIndex = SortIndex
                        sortList.Add(MinResult)
                        SortIndex += 1
                        Results.Results.Remove(MinResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)

                Case ResultSortType.SORT_CENTER_MOST

                    ' *********************************************
                    '  Return centermost blob 
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim CmResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' Each pass picks the entry nearest the tool centre (xPos, yPos) by
                    ' straight-line distance. For example, with the centre at (10,10), an entry at
                    ' (13,14) is 5 away and is taken before one at (20,10), which is 10 away.
                    While Results.Results.Count > 0
                        Dim MinDist As Single = 9.0E+34F
                        For Each oResult In Results.Results
                            If Distance(oResult.Xpos, oResult.Ypos, xPos, yPos) < MinDist Then
                                CmResult = oResult
                                MinDist = CType(Distance(oResult.Xpos, oResult.Ypos, xPos, yPos), Single)
                            End If

                        Next
                        CmResult.ObjectIndex = SortIndex
                        sortList.Add(CmResult)
                        SortIndex += 1
                        Results.Results.Remove(CmResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)

                Case ResultSortType.SORT_BOTTOM_MOST

                    ' *********************************************
                    '  Return Bottommost blob
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim bottomResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' Each pass picks the entry with the smallest Ypos, so results come out in
                    ' increasing Y order.
                    While Results.Results.Count > 0
                        Dim MinY As Single = 1.0E+38F
                        For Each oResult In Results.Results
                            If oResult.Ypos < MinY Then
                                bottomResult = oResult
                                MinY = CType(bottomResult.Ypos, Single)
                            End If
                        Next
                        bottomResult.ObjectIndex = SortIndex
                        sortList.Add(bottomResult)
                        SortIndex += 1
                        Results.Results.Remove(bottomResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)

                Case ResultSortType.SORT_LEFT_MOST

                    ' *********************************************
                    '  Return leftmost blob
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim leftResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' Each pass picks the entry with the smallest Xpos, giving increasing X order.
                    While Results.Results.Count > 0
                        Dim minX As Single = 1.0E+38F
                        For Each oResult In Results.Results
                            If oResult.Xpos < minX Then
                                leftResult = oResult
                                minX = CType(leftResult.Xpos, Single)
                            End If

                        Next
                        leftResult.ObjectIndex = SortIndex
                        sortList.Add(leftResult)
                        SortIndex += 1
                        Results.Results.Remove(leftResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)
                Case ResultSortType.SORT_RIGHT_MOST

                    ' *********************************************
                    '  Return rightmost blob
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim rightResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' Each pass picks the largest Xpos, starting from a sentinel of -1, giving
                    ' decreasing X order.
                    While Results.Results.Count > 0
                        Dim MaxX As Single = -1
                        For Each oResult In Results.Results
                            If oResult.Xpos > MaxX Then
                                rightResult = oResult
                                MaxX = CType(rightResult.Xpos, Single)
                            End If
                        Next
                        rightResult.ObjectIndex = SortIndex
                        sortList.Add(rightResult)
                        SortIndex += 1
                        Results.Results.Remove(rightResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)

                Case ResultSortType.SORT_TOP_MOST

                    ' *********************************************
                    '  Return topmost blob
                    ' ********************************************
                    Dim sortList As New ArrayList
                    Dim topResult As VisionResult = Nothing
                    Dim SortIndex As Integer = 0
                    ' Each pass picks the largest Ypos, starting from a sentinel of -1, giving
                    ' decreasing Y order.
                    While Results.Results.Count > 0
                        Dim MaxY As Single = -1
                        For Each oResult In Results.Results
                            If oResult.Ypos > MaxY Then
                                topResult = oResult
                                MaxY = CType(topResult.Ypos, Single)
                            End If
                        Next
                        topResult.ObjectIndex = SortIndex
                        sortList.Add(topResult)
                        SortIndex += 1
                        Results.Results.Remove(topResult)
                        ResultCount += 1
                        If ResultCount >= ResultLimit Then
                            Exit While
                        End If
                    End While

                    Results.Results = CType(sortList.Clone(), ArrayList)

            End Select
            ' The run is marked complete even when executing the finder threw, so later calls
            ' return the stored flags.
            isComplete = True

            ' The mask keeps the low 16 bits, so the return matches what a cached call returns at
            ' the top of Doit.
            Return oLastResult And &HFFFF

        End Function


        ''' <summary>
        ''' Euclidean distance between two points; for example, (0,0) and (3,4) give 5.
        ''' </summary>
        Public Function Distance(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double

            Distance = Math.Sqrt(((X2 - X1) * (X2 - X1)) + ((Y2 - Y1) * (Y2 - Y1)))

        End Function

        ''' <summary>
        ''' Clears this tool's cached-run and drawn flags so the next Doit searches again, and
        ''' returns the default 0.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks

            ' *************************************************
            ' clear the isComplete flags for RelTool and this tool
            ' *************************************************
            isComplete = False
            oIsDrawComplete = False

            ' With no related tool, only the two flags above change. In run mode the results and
            ' flags are also cleared and the clear is passed down the chain. In edit mode only the
            ' related tool's isComplete is reset.
            If Not oRelTool Is Nothing Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0

                        oRelTool.ClearLinks(Mode)

                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oRelTool.isComplete = False
                End Select

            End If

        End Function

        ''' <summary>
        ''' Drops the link only when the given tool is the one this tool relies on; any other tool
        ''' leaves the link unchanged.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oRelTool Then oRelTool = Nothing
        End Function

        ''' <summary>
        ''' With HandlesOnly, draws the region handles and current results without searching and
        ''' returns the default 0. Otherwise it runs an edit-mode search and returns its masked
        ''' flags.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw

            Dim Vector As PointF
            Dim InnerColor, fZero As Color
            Dim Distance As Single
            If HandlesOnly Then
                setToolHandles()
                Vector.X = xPos
                Vector.Y = yPos
                If oRelTool Is Nothing Then
                    ' The handle offset uses sSize(4) only for a tool without a related tool; a
                    ' linked tool draws with offset 0.
                    Distance = sSize(4)
                Else
                    Distance = 0.0
                End If


                fZero = Color.FromArgb(200, 200, 200, 255)
                InnerColor = Color.FromArgb(128, 0, 0, 255)

                vsDrawHandles2(eGraphic, vsCamI, Vector, Distance, width, height, InnerColor, fZero, False)

                ' DrawResults paints only if no draw has happened since the last search.
                DrawResults(oMode)

            Else
                ' ******************************************
                ' Now do the real Draw function
                ' ******************************************
                'Draw Overlay of Blob Tool
                ' ******************************************

                Dim iRet As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)

                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Lets the edit form process pending messages so the new overlay appears
                    ' before control returns.
                    Application.DoEvents()
                End If

                Return iRet

            End If
        End Function

        ''' <summary>
        ''' Paints results once per search and then numbers each result from 1 at its position
        ''' converted from vision to screen coordinates. It always returns 0.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            Dim showPt As PointF
            If Not oIsDrawComplete Then
                vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsCenter, oMode, oRelTool, Results, oIsDrawComplete, "")

                ' ******************************************
                ' Add multiblob indexing
                ' ******************************************

                showPt = New System.Drawing.PointF()

                ' Labels are 1-based to match ResultSelect, so the first result is marked "1" even
                ' though sorting gave it ObjectIndex 0.
                For i As Integer = 1 To Results.Results.Count
                    Results.ResultSelect = i
                    showPt = VisionToPC(Results.ResultXPos, Results.ResultYPos, 0, 0)
                    eGraphic.DrawString(CType(i, String), New Font("Verdana", 10), New SolidBrush(Color.Blue), showPt)
                Next

            End If


            Return 0

        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

            Return 0
        End Function


        ''' <summary>
        ''' Stores the graphics object first, so even a call with a Nothing path, which returns 0
        ''' before any other setup, leaves the tool able to draw.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj

            If Path Is Nothing Then
                Exit Function
            End If

            ' The handles are created here, and setToolHandles and vsDrawHandles2 are given them
            ' later when Draw is called with HandlesOnly.
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate

            Results.Results = New ArrayList

            ' ********************************************
            ' Initialize BlobTool variables here
            ' ********************************************
            Dim tToolRect As New ObmeRel.vbVsToolRect

            ReDim tToolRect.dCenter(1)

            tToolRect.dCenter(0) = xPos
            tToolRect.dCenter(1) = yPos
            tToolRect.dHeight = height
            tToolRect.dWidth = width

            ' These capacity limits are reused by every rebuild of the finder in Doit.
            iMaxBlobs = 5000
            iMaxBlobTableSize = 10000
            iMaxRuns = 20000

            ' iOpr is grown to 21 elements before indexes 15 and 16 are read, keeping existing
            ' values. sOpr must already hold at least two elements, because it is grown only
            ' further down.
            ReDim Preserve iOpr(20)
            ' sOpr(0) and sOpr(1) are filled from iOpr(15) and iOpr(16) only when they are zero,
            ' so saved nonzero values are kept.
            If sOpr(1) = 0 And iOpr(16) <> 0 Then sOpr(1) = iOpr(16)

            If sOpr(0) = 0 And iOpr(15) <> 0 Then sOpr(0) = iOpr(15)

            ' The finder is created from the camera image held in vsCamI, not from the camImage
            ' argument.
            blobFinder = New ObmeRel.Connectivity(vsCamI.oCamImage, tToolRect, 1, iMaxBlobs, iMaxBlobTableSize, iMaxRuns)
            InitButtons()

            ' ********************************************
            ' Reset default Blob Tool values
            ' ********************************************
            ReDim Preserve iOpr(20)

            ReDim Preserve sOpr(20)

            ' iOpr(15) is set to 20000 after being copied into sOpr(0) above, so that copy used
            ' the earlier value.
            iOpr(15) = 20000

            Return 0


        End Function

        ''' <summary>
        ''' Does not write anything and returns 0 whatever the path.
        ''' </summary>
        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool


            Return 0
        End Function

        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains

            ' Hit-testing uses the tool's centre and size, so a point counts only if it is within
            ' the current search rectangle.
            Contains = vsContains(Point, xPos, yPos, width, height)

        End Function

        ''' <summary>
        ''' Returns 0 when the finder was released and 1 if releasing it threw.
        ''' </summary>
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose

            Try
                blobFinder.Dispose()
                Return 0

            Catch ex As Exception

                Return 1
            End Try
        End Function

        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone


            ' The copy shares the camera and graphics objects. It gets settings and geometry but
            ' not results, cached flags or the related-tool reference, only RelativeToolName.
            Dim oTool As New FindBlob(vsCamI, eGraphic)


            With oTool
                .Background = Background
                .BlobFindMode = BlobFindMode
                .DisplayMode = DisplayMode
                .IgnoreClipped = IgnoreClipped
                .ResultMode = ResultMode
                .MaxRadiusLength = MaxRadiusLength

                .maxResults = maxResults
                .MinRadiusLength = MinRadiusLength
                .ResultSort = ResultSort
                .WhiteToBlack = WhiteToBlack

                .Name = Name
                .angle = angle
                .camera = camera
                .ObjectColor = ObjectColor
                .Threshold = Threshold
                .MinArea = MinArea
                .MaxArea = MaxArea
                .MinHoleArea = MinHoleArea
                .height = height
                .InspectLabel = InspectLabel
                .InspectType = InspectType
                .InspectMax = InspectMax
                .InspectMin = InspectMin
                .AngleOffset = AngleOffset
                .xOffset = xOffset
                .yOffset = yOffset
                .relAngle = relAngle
                .RelativeToolName = RelativeToolName
                .relXpos = relXpos
                .relYpos = relYpos

                .ShowResults = ShowResults
                .toolShape = toolShape

                .width = width

                .xPos = xPos
                .yPos = yPos

            End With

            Return oTool

        End Function

        ''' <summary>
        ''' Hands back the stored name and enabled arrays; the two colour arrays are left as the
        ''' caller passed them, and the return is the default 0.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled

        End Function

        ''' <summary>
        ''' Button 0 runs auto-thresholding and lets the user keep or undo it. Button 1 opens the
        ''' threshold dialog. Each clears isComplete before calling Doit, because otherwise Doit
        ''' would only return the cached flags.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim oldThreshold As Integer
                    Dim sMessage As String
                    ' The previous threshold is saved so that answering No can restore it and
                    ' rerun the search with it.
                    oldThreshold = Threshold

                    AutoThreshImage()

                    ' ******************************************
                    ' Now we need to do the real Draw function
                    ' ******************************************

                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    ' ******************************************
                    'Draw Overlay of Blob Tool
                    ' ******************************************

                    sMessage = "New Threshold = " & CType(Threshold, String) & Chr(13) & Chr(10)
                    sMessage = sMessage + "Keep this threshold?"

                    If MessageBox.Show(sMessage, "Keep Settings?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Threshold = oldThreshold

                        isComplete = False
                        Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                        ' ******************************************
                        'Draw Overlay of Blob Tool
                        ' ******************************************

                    End If


                Case 1
                    Dim dlgThreshd As New dlgThreshold

                    ' *************************************************
                    ' Set the ObjectColor & Threshold values for this
                    ' tool that need to be used to display threshold dialog.
                    ' *************************************************

                    dlgThreshd.PvCountWhite = Background

                    ' The dialog is started in binary mode with the current threshold, and which
                    ' side counts is taken from Background.
                    dlgThreshd.PvThreshOpr = dlgThreshold.PvtMode.Binary
                    dlgThreshd.PvThreshValue = Threshold

                    ' *************************************************
                    ' Call Threshold Dialog Initialization function
                    ' *************************************************

                    dlgThreshd.PvDoit()

                    ' The dialog is modal, so the threshold is read back only after it closes.
                    dlgThreshd.ShowDialog()

                    ' *************************************************
                    ' Update ObjectColor & Threshold values in
                    ' tool with returned value from dialog.
                    ' *************************************************

                    Threshold = dlgThreshd.PvThreshValue
                    ' Disposing the dialog after reading its value releases its resources; the
                    ' threshold already copied is kept.
                    dlgThreshd.Dispose()

                    ' ******************************************
                    ' Now we need to do the real Draw function
                    ' ******************************************

                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    ' ******************************************
                    'Draw Overlay of Blob Tool
                    ' ******************************************
            End Select
        End Function

        ''' <summary>
        ''' A Mode of 0 reads the named property into Value; any other mode writes it from Value.
        ''' Text that cannot be converted makes CInt, CSng or CBool throw out of this method.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery

            Dim ErrorCode As PVCOMM.VisionServer.ErrorCodes = PVCOMM.VisionServer.ErrorCodes.Success

            Select Case Name
                Case "autothresh"
                    ' Reading "autothresh" always reports "0", and writing sets AutoThresh to 1
                    ' whatever Value holds.
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(0)
                    Else
                        AutoThresh = 1
                    End If

                Case "threshold"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(Threshold)
                    Else
                        Threshold = CInt(Value)
                    End If

                Case "inspectmin"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(InspectMin)
                    Else
                        InspectMin = CSng(Value)
                    End If

                Case "inspectmax"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(InspectMax)
                    Else
                        InspectMax = CSng(Value)
                    End If

                Case "maxarea"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(MaxArea)
                    Else
                        MaxArea = CInt(Value)
                    End If

                Case "minarea"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(MinArea)
                    Else
                        MinArea = CInt(Value)
                    End If

                Case "minholearea"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(MinHoleArea)
                    Else
                        MinHoleArea = CInt(Value)
                    End If

                Case "objectcolor"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = ObjectColor.ToString
                    Else
                        ' Accepts either the number or the lower-case name. Anything else leaves
                        ' ObjectColor unchanged and reports InvalidArguments.
                        Select Case Value
                            Case "0", "light_object"
                                ObjectColor = ObjectType.LIGHT_OBJECT
                            Case "1", "dark_object"
                                ObjectColor = ObjectType.DARK_OBJECT
                            Case Else
                                ErrorCode = PVCOMM.VisionServer.ErrorCodes.InvalidArguments
                        End Select
                    End If

                Case "isdebugenabled"
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = CStr(isDebugEnabled)
                    Else
                        isDebugEnabled = CBool(Value)
                    End If

                ' An unknown name reports PropertyNotFound and neither reads nor changes anything.
                Case Else
                    ErrorCode = PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
            End Select

            Return ErrorCode

        End Function


    End Class
End Class
