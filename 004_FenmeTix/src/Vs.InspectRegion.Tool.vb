' Runs a region inspection tool that, for each result of a linked source tool, builds a closed
' boundary from up to twelve linked line or arc tools, runs a self inspection of that region and
' then counts the connected blobs left in the image. Doit drives the whole path: it runs the
' source and perimeter tools, sets up SelfInspect from the image mode, feeds it one segment per
' perimeter tool, runs it, counts blobs and appends one VisionResult per inspected frame to
' Results. InitTool must run with a camera image first, because Doit and Dispose use the
' vsCamImageB, SelfInspect and blobFinder objects it creates. The isComplete and oIsDrawComplete
' flags stop Doit and DrawResults from repeating their work until ClearLinks resets them. The
' property section maps settings onto slots of the shared iOpr, sIns and sSize arrays.
Imports System.ComponentModel
Imports ObmeRel


Partial Public Class Vs

#Region "Classes for Vision Tools"

#Region "Inspection Tool"

    Partial Public Class InspectRegion
        Implements ObmeRelInterface.IVisionTool

#Region "Create Object"
        '--------------------------------------------------------------------------'
        ' Name: Doit Function                                                      '
        ' Inputs:  oMode - specifies the operational mode (Self-Inspection mode    '
        '                    or run mode) of the tool.                            '
        '          rMode - returns one or all results.                            '
        ' Outputs: error code of the last inspection                              '
        ' Desc: Runs the self inspection of the region bounded by the linked      '
        '           perimeter tools for each result of the source tool and        '
        '           counts the blobs found in that region.                        '
        '--------------------------------------------------------------------------'
        Public Shadows Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, _
                                     ByVal rMode As ObmeRelInterface.ReturnMode, _
                                     ByVal isRemote As Boolean) As Integer _
                                     Implements ObmeRelInterface.IVisionTool.Doit
            Dim i As Integer
            Dim i2 As Integer
            Dim xRtn As Integer
            Dim sTemp As Single
            Dim iTemp As Integer
            Dim pTemp As New System.Drawing.PointF

            pTemp = Nothing
            iTemp = 0
            xRtn = 0

            Dim code As String = ""

            ' Once the tool has run in this cycle, Doit returns at once with the Integer default
            ' 0; ClearLinks clears isComplete so the next cycle runs again.
            If isComplete Then
                Exit Function
            End If
            'get inspection data from source tool
            If Not oSourceTool Is Nothing Then
                'If oSourceTool.Results is nothing make sure its doit is called
                If oSourceTool Is Me Then
                    ' A tool linked to itself would re-enter this Doit without end, because
                    ' isComplete is not set yet, so it stops here and returns 0.
                    Console.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                ' The source tool is asked for all its results so every found frame is available
                ' to the loop below.
                oSourceTool.Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)

                'now performing inline inspections to get min clearace,
                'if any, before the link inspection that gives the minimum results for that link.
                For i = 0 To 11
                    If Not oInsSources(i) Is Nothing Then
                        ' Clearing isComplete forces each linked perimeter tool to run again
                        ' against the current image, even if it already ran in this cycle; slots 0
                        ' to 11 are checked and empty ones are skipped.
                        oInsSources(i).isComplete = False
                        oInsSources(i).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                    End If
                Next

                ' Existing tool graphics are erased from the camera image unless
                ' ShowPerimeterTools is set.
                If Not ShowPerimeterTools Then
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                End If

                'process number of found frames
                If oSourceTool.Results.ResultCount > 0 Then
                    ' Old results are dropped only after the source is known to have found
                    ' something; the Else branch clears them for the no-find case.
                    Results.Results.Clear()
                    Dim totResults As Integer
                    Dim Resultsindex As Integer

                    totResults = oSourceTool.Results.ResultCount
                    Resultsindex = 0
                    oIsDrawComplete = False
                    ' The cap applies only for 0 to totResults. For example, with 5 frames found,
                    ' maxResults 3 inspects 3, while 8 or -1 inspects all 5; a value of 0 leaves
                    ' the loop without passes.
                    If maxResults >= 0 And maxResults <= totResults Then
                        totResults = maxResults
                    End If

                    ' Keeps a copy of the camera image in vsCamImageB, the buffer SelfInspect was
                    ' built on in InitTool; in Normal mode the copy is put back after blob
                    ' counting.
                    CopyBuffer(vsCamI, vsCamImageB)

                    ' The sequence is reset once before the result loop; boundary segments are
                    ' then added for each result inside it.
                    SelfInspect.ResetSelfInspectSequence()
                    ' Binary mode thresholds the image by grey level with edge processing off,
                    ' while the other mode uses an edge threshold with edge processing on; -1 and
                    ' 0 are VB's numeric True and False.
                    If ImageMode = Vs.InspectRegion.ToolMode.Binary Then
                        SelfInspect.iBlackToWhite = SetThreshold
                        SelfInspect.iWhiteToBlack = 255
                        SelfInspect.yEdgeProcessing = 0
                    Else
                        SelfInspect.iEdgeThreshold = SetThreshold
                        SelfInspect.yEdgeProcessing = -1
                    End If
                    ' The erosion count applies to both image modes.
                    SelfInspect.iNumErosions = SetNumOfErosions

                    For totResultsIndex As Integer = 1 To totResults

                        ' ResultSelect counts from 1, so the source's ResultXPos, ResultYPos and
                        ' ResultAngle read below refer to this frame.
                        oSourceTool.Results.ResultSelect = totResultsIndex

                        ' When CopyPermiterTools is set, the segment calls are also written out as
                        ' VB script text; code is not cleared between results, so each clipboard
                        ' copy holds the text for every result so far.
                        If CopyPermiterTools Then
                            code &= "Dim dCenter(1) as double" & vbCrLf
                            code &= "Dim dAngle, dRadius, dMinAng, dMaxAng as double" & vbCrLf & vbCrLf
                        End If

                        For i = 0 To 11 'get inline inspection for current link
                            If Not oInsSources(i) Is Nothing Then
                                ' A perimeter tool with as many results as frames being inspected
                                ' follows the current frame; otherwise its first result is used.
                                ' With 4 frames, a tool with 4 results gives result k for frame k,
                                ' and a tool with 1 result gives result 1 every time.
                                If oInsSources(i).Results.ResultCount = totResults Then
                                    oInsSources(i).Results.ResultSelect = totResultsIndex
                                Else
                                    oInsSources(i).Results.ResultSelect = 1
                                End If

                                Try
                                    ' A nonzero low 16 bits in the perimeter tool's error code
                                    ' skips the remaining segments and the self inspection for
                                    ' this frame, carrying that code into Err_Handler.
                                    If oInsSources(i).Results.ResultErrorCode And &HFFFF Then
                                        iTemp = oInsSources(i).Results.ResultErrorCode
                                        GoTo Err_Handler
                                    End If
                                Catch ex As Exception
                                    ' Failing to read the error code at all is reported as the
                                    ' fixed code &H20.
                                    iTemp = &H20
                                    GoTo Err_Handler
                                End Try


                                Dim dTemp() As Double = Nothing
                                ' Two elements hold the segment's X and Y centre in the order that
                                ' AddArcToSelfInspect and AddLineToSelfInspect take them.
                                ReDim dTemp(1)
                                ' Arc fitters add an arc from their found centre and radius over
                                ' their search angle range; every other tool type adds a straight
                                ' line through its selected result position at its result angle.
                                If oInsSources(i).Type = ObmeRelInterface.ToolType.VsArcFitter Then
                                    Dim ArcFitter As Vs.ArcFitter = oInsSources(i)

                                    dTemp(0) = ArcFitter.arcFitter.dFoundCenter(0)
                                    dTemp(1) = ArcFitter.arcFitter.dFoundCenter(1)

                                    Dim dRadius As Double = ArcFitter.arcFitter.dFoundRadius
                                    Dim dMinAng As Double = ArcFitter.arcFitter.dSearchMinAngle
                                    Dim dMaxAng As Double = ArcFitter.arcFitter.dSearchMaxAngle
                                    iTemp = SelfInspect.AddArcToSelfInspect(dTemp, dRadius, dMinAng, dMaxAng)
                                    If CopyPermiterTools Then
                                        code &= "' --- Add Arc Segment ---" & vbCrLf
                                        ' The leading quote makes this a comment line in the
                                        ' generated text, recording the raw arc values in one
                                        ' comma-separated row.
                                        code &= "'arc," & dTemp(0) & "," & dTemp(1) & "," & dRadius & "," & dMinAng & "," & dMaxAng & vbCrLf
                                        code &= "dCenter(0) = " & dTemp(0) & vbCrLf
                                        code &= "dCenter(1) = " & dTemp(1) & vbCrLf
                                        code &= "dRadius = " & dRadius & vbCrLf
                                        code &= "dMinAng = " & dMinAng & vbCrLf
                                        code &= "dMaxAng = " & dMaxAng & vbCrLf
                                        code &= "iRtn = tSelfInspect.AddArcToSelfInspect(dCenter,dRadius,dMinAng,dMaxAng)" & vbCrLf & vbCrLf
                                    End If
                                Else
                                    dTemp(0) = oInsSources(i).Results.ResultXPos
                                    dTemp(1) = oInsSources(i).Results.ResultYPos
                                    Dim dAngle As Double = oInsSources(i).Results.ResultAngle
                                    iTemp = SelfInspect.AddLineToSelfInspect(dTemp, dAngle)
                                    If CopyPermiterTools Then
                                        code &= "' --- Add Line Segment ---" & vbCrLf
                                        ' As for arcs, a commented row records the raw line values
                                        ' before the statements that rebuild the segment.
                                        code &= "'line," & dTemp(0) & "," & dTemp(1) & "," & dAngle & vbCrLf
                                        code &= "dCenter(0) = " & dTemp(0) & vbCrLf
                                        code &= "dCenter(1) = " & dTemp(1) & vbCrLf
                                        code &= "dAngle = " & dAngle & vbCrLf
                                        code &= "iRtn = tSelfInspect.AddLineToSelfInspect(dCenter,dAngle)" & vbCrLf & vbCrLf
                                    End If
                                End If

                                ' A segment that SelfInspect rejects, with nonzero low 16 bits,
                                ' ends boundary building for this frame with that return code.
                                If iTemp And &HFFFF Then GoTo Err_Handler
                            End If
                        Next 'done getting inline inspections for current link
                        If CopyPermiterTools Then
                            Clipboard.SetDataObject(code)
                        End If

                        'do the self inspection now
                        Select Case ProcessMode
                            ' The five stage modes pass ProcessMode's own value to iShowStage,
                            ' while ANDED_IMAGE_WITH_BLOB and Normal map to named ShowOptions
                            ' values.
                            Case Vs.InspectRegion.ProcessOpr.LINE_ARC_BOUNDARY
                                SelfInspect.iShowStage = ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.FLOODED_REGION
                                SelfInspect.iShowStage = ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.ERODED_IMAGE
                                SelfInspect.iShowStage = ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.EDGE_IMAGE
                                SelfInspect.iShowStage = ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.ANDED_IMAGE
                                SelfInspect.iShowStage = ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.ANDED_IMAGE_WITH_BLOB
                                SelfInspect.iShowStage = ObmeRel.SelfInspectRegion.ShowOptions.ANDED_IMAGE_WITH_BLOB
                            Case Vs.InspectRegion.ProcessOpr.Normal
                                SelfInspect.iShowStage = ObmeRel.SelfInspectRegion.ShowOptions.NOT_SET
                        End Select
                        ' A nonzero return is only logged with the result flags; blob counting
                        ' still runs and iTemp keeps this code unless blobs are found.
                        iTemp = SelfInspect.DoIt()
                        If iTemp <> 0 Then
                            Console.WriteLine(iTemp & CStr(SelfInspect.iResultFlags))
                        End If
' Reached both after a normal self inspection and by GoTo after a segment error, so in the two
' blob modes blobs are counted in either case.
Err_Handler:
                        If ProcessMode = ProcessOpr.Normal Or ProcessMode = ProcessOpr.ANDED_IMAGE_WITH_BLOB Then
                            ' The blob finder is disposed and rebuilt for every frame, which
                            ' relies on InitTool having created the first one.
                            blobFinder.Dispose()
                            Dim vsTool As New vbVsToolRect
                            vsTool.dCenter = New Double(1) {}
                            Dim vsImageRect As New vbVsImRect
                            ' The search rectangle covers the whole frame minus a one-pixel
                            ' border; a 640 by 480 frame gives a rectangle at (1,1) of 638 by 478
                            ' pixels, converted to tool coordinates.
                            vsImageRect.iX = 1
                            vsImageRect.iY = 1
                            vsImageRect.iHeight = vsFrameHeight - 2
                            vsImageRect.iWidth = vsFrameWidth - 2
                            vsCamI.ConvertRect(CamImage.ConvType.VsToolToImage, vsTool, vsImageRect)
                            blobFinder = New Connectivity(vsCamI.oCamImage, vsTool, 1, 9999, 10000, 50000)
                            blobFinder.yGrayscaleInput = -1
                            blobFinder.lBlackToWhite = 2
                            blobFinder.lWhiteToBlack = 255
                            blobFinder.sBackground = 0
                            ' The maximum area is the full frame, so a blob is never too large to
                            ' count, for example 640 * 480 = 307200 pixels; only SetMinBlobArea
                            ' filters small blobs.
                            blobFinder.lMaxArea = vsFrameWidth * vsFrameHeight
                            blobFinder.lMinArea = SetMinBlobArea
                            blobFinder.lMinHoleArea = 20
                            If ProcessMode = Vs.InspectRegion.ProcessOpr.ANDED_IMAGE_WITH_BLOB Then
                                ' In ANDED_IMAGE_WITH_BLOB mode older graphics are erased so only
                                ' the blob outlines drawn next remain on the processed image.
                                vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                            End If

                            ' Only blob boundaries and bounding boxes are drawn; centroids,
                            ' ellipses and radii are turned off.
                            blobFinder.yDrawBoundary = -1
                            blobFinder.yDrawBoundingBox = -1
                            blobFinder.yDrawCentroid = 0
                            blobFinder.yDrawBestEllipse = 0
                            blobFinder.yDrawRadii = 0
                            blobFinder.eDisplayMode = CType(101, ObmeRel.DisplayMode)

                            blobFinder.DoIt()
                            Dim iblob As Integer = 0
                            ' FindConnectivityBlob returns 0 while it finds a blob, so the count
                            ' is the number of successful finds. With 3 blobs: First gives 1, Next
                            ' gives 2 and then 3, and the fourth call fails, leaving 3.
                            If blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.First) = 0 Then
                                Do
                                    iblob += 1
                                Loop While blobFinder.FindConnectivityBlob(Connectivity.Relation.Next) = 0
                                ' The blob cursor is moved back to the first blob after counting.
                                blobFinder.FindConnectivityBlob(Connectivity.Relation.First)
                            End If

                            If iblob > 0 Then
                                ' Any blob found marks the frame failed with code 2, replacing
                                ' whatever the self inspection returned.
                                iTemp = 2
                            End If
                            ' sIns(2) holds the blob count, next to InspectMin and InspectMax in
                            ' sIns(0) and sIns(1).
                            sIns(2) = iblob

                            If ProcessMode = Vs.InspectRegion.ProcessOpr.Normal Then
                                ' Putting back the image saved before the self inspection leaves
                                ' the original frame in the camera image for display.
                                CopyBuffer(vsCamImageB, vsCamI)
                            End If

                        Else
                            ' Stage display modes skip blob counting and report 0 blobs, so the
                            ' frame's code comes only from the self inspection.
                            sIns(2) = 0
                        End If

                        Select Case ProcessMode
                            Case Vs.InspectRegion.ProcessOpr.Normal
                                ' Only Normal mode sends the camera image to the display here;
                                ' ANDED_IMAGE_WITH_BLOB leaves the processed image as it is.
                                vsEnv.Display(vsCamI.oCamImage, -1, -1)
                            Case Vs.InspectRegion.ProcessOpr.ANDED_IMAGE_WITH_BLOB
                        End Select

                        'convert a target resolution in mm to pixels.
                        Dim mmt(1) As Double
                        Dim pixels(1) As Double

                        mmt(0) = 320.0
                        mmt(1) = 240.0
                        vsCamImageB.PixelPerMM(mmt, pixels)

                        ' oLastResult, and so the return value of Doit, holds the code of the last
                        ' frame processed; with 3 frames coded 0, 2, 0, Doit returns 0.
                        oLastResult = iTemp

                        xRtn = iTemp
                        ' Any nonzero frame code becomes inspection status -1, and 0 means the
                        ' frame passed.
                        If xRtn <> 0 Then
                            iIns(2) = -1
                        Else
                            iIns(2) = 0
                        End If
                        Dim calibrate As Boolean = False
                        Dim vstmp As Vs.VisionResult
                        vstmp = New Vs.VisionResult()
                        vstmp.InspectStatus = iIns(2)
                        vstmp.InspectActual = sIns(2)
                        If calibrate Then
                            Dim vsTmp1 As New Vs.VisionResult()

                            vsTmp1.Xpos = oSourceTool.Results.ResultXPos

                            vsTmp1.Ypos = oSourceTool.Results.ResultYPos
                            vsTmp1.Theta = oSourceTool.Results.ResultAngle
                            Dim vspt As System.Drawing.PointF = vsGetWorldPosition(vsTmp1, xOffset, yOffset)

                            vstmp.Xpos = vspt.X
                            vstmp.Ypos = vspt.Y
                            vstmp.Theta = vsTmp1.Theta + AngleOffset

                        Else
                            ' The pose comes from the source tool's currently selected result, so
                            ' each VisionResult sits on the frame its region was built for.
                            vstmp.Xpos = oSourceTool.Results.ResultXPos : vstmp.Ypos = oSourceTool.Results.ResultYPos : vstmp.Theta = oSourceTool.Results.ResultAngle

                        End If
                        vstmp.sData = New Single(10) {}
                        vstmp.iData = New Integer(10) {}
                        ' ObjectIndex counts from 0 while ResultSelect counts from 1, so the third
                        ' frame has ResultSelect 3 and ObjectIndex 2.
                        vstmp.ObjectIndex = Resultsindex
                        vstmp.ObjectID = oSourceTool.Results.ObjectID
                        ' sData is taken from the source tool's ResultsData for this frame.
                        vstmp.sData = oSourceTool.Results.ResultsData
                        ' Each VisionResult carries its own frame's code in ObjectErrorCode.
                        vstmp.ObjectErrorCode = oLastResult
                        Results.Results.Add(vstmp)
                        Resultsindex += 1
                        ' VsReturnOne stops after the first frame, leaving a single entry in
                        ' Results.
                        If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                    Next
                Else
                    ' No parts found stores -1 in oLastResult, and that value is returned.
                    sTemp = 0
                    iTemp = -1
                    oLastResult = iTemp
                    Results.Results.Clear()
                End If
            Else
                'No Source Tool
                oIsDrawComplete = False
                ' With no source tool the results are cleared and oLastResult keeps its previous
                ' value, which Doit then returns.
                Results.Results.Clear()
            End If

            ' Marks the run done so later Doit calls in the same cycle return at once.
            isComplete = True

            Return oLastResult
        End Function

#End Region

#Region "Draw And Process Functions"
        '--------------------------------------------------------------------------'
        ' Name: Draw Function                                                      '
        ' Inputs:  Mode - specifies the operational mode (Self-Inspection mode     '
        '                 or run mode) of the tool.                                '
        '          HandlesOnly - only draws the results when true.                 '
        ' Outputs: none                                                            '
        ' Calls:   DrawResults, Doit                                               '
        ' Desc: This function draws the results of the tool, or runs the tool     '
        '         in edit mode.                                                   '
        '--------------------------------------------------------------------------'
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw

            ' HandlesOnly redraws the stored results without inspecting again; otherwise the tool
            ' runs in edit mode, which itself returns at once if it already ran in this cycle.
            If HandlesOnly Then

                DrawResults(oMode)

            Else
                Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)
                If (oMode = ObmeRelInterface.OperationMode.VsEditMode) Then
                    ' In edit mode pending window messages are processed so the display can
                    ' repaint after the run.
                    Application.DoEvents()
                End If
            End If

        End Function 'Draw

        ''' <summary>
        ''' Places the angle handle to the right of the tool at the same Y. With a 640 pixel wide
        ''' frame, 640 / 6 - 20 = 86.67, multiplied by the scale factor returned in pixels(0).
        ''' </summary>
        Private Sub setToolHandles()

            Dim mmt(1) As Double
            Dim pixels(1) As Double
            Dim fRWidth As Single
            mmt(0) = 0
            mmt(1) = 0

            vsCamI.MMPerPixel(mmt, pixels)

            fRWidth = ((vsFrameWidth / 6) - 20) * pixels(0)

            oAngleHandle.XPos = xPos + fRWidth
            oAngleHandle.YPos = yPos
        End Sub

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults

            ' Drawing happens once per cycle; ClearLinks and Doit clear oIsDrawComplete so the
            ' next results are drawn.
            If oIsDrawComplete Then
                Exit Function
            End If

            ' Call Drawing function with selected properties
            vsDrawResults(eGraphic, ShowResults, ObmeRelInterface.InspectLabelType.NONE, ObmeRelInterface.AlignType.VsNone, oMode, Nothing, Results, oIsDrawComplete, "")

            ' Text labels and perimeter tool graphics are added only while the graphic overlay is
            ' on.
            If vsGraphicOverlay <> VsGlobal.GraphicMode.GraphicOff Then

                If InspectString.Length > 0 Then
                    If Results.ResultCount > 0 Then
                        ' The caller's selected result is saved and put back, so labelling every
                        ' result does not change which one is selected.
                        Dim ResultSelectHolder As Integer = Results.ResultSelect
                        For CurrentResult As Integer = 1 To Results.ResultCount
                            Results.ResultSelect = CurrentResult

                            Dim oDraw As New VsDraw

                            ' The InspectString label is drawn at each result's position and
                            ' angle.
                            oDraw.Label(eGraphic, InspectString, Results.ResultXPos, Results.ResultYPos, Results.ResultAngle, True, Color.Blue, Color.White)

                        Next
                        Results.ResultSelect = ResultSelectHolder
                    End If
                End If

                Dim i As Integer
                For i = 0 To 11

                    If Not oInsSources(i) Is Nothing Then
                        Dim tool As ObmeRelInterface.IVisionTool = oInsSources(i)
                        Dim oDraw As New VsDraw
                        ' Each linked perimeter tool is labelled with its slot number plus one, 1
                        ' to 12, at the tool's position.
                        oDraw.Label(eGraphic, CStr(i + 1), tool.xPos, tool.yPos, 0, True, Color.DarkBlue, Color.White)

                        If ShowPerimeterTools Then
                            Try
                                Dim IsD As Boolean = False
                                ' The listed tool types draw nothing extra; any other linked type
                                ' has its first result drawn as a line.
                                Select Case tool.Type
                                    Case ObmeRelInterface.ToolType.VsFinder, ObmeRelInterface.ToolType.VsFinderTemplate, _
                                    ObmeRelInterface.ToolType.VsArcFitter, ObmeRelInterface.ToolType.VsLineFitter, _
                                    ObmeRelInterface.ToolType.VsPixelWindow, ObmeRelInterface.ToolType.VsToolFilter, _
                                    ObmeRelInterface.ToolType.VsClearGrip, ObmeRelInterface.ToolType.VsSensor, _
                                    ObmeRelInterface.ToolType.VsPixelWindowColor, ObmeRelInterface.ToolType.VsImageProcess, _
                                    ObmeRelInterface.ToolType.VsText
                                        'Do nothing at this time

                                    Case Else
                                        tool.Results.ResultSelect = 1
                                        ' The IsD flag is local and is not read afterwards.
                                        vsDrawResults(eGraphic, ObmeRelInterface.VsResultType.LINE, ObmeRelInterface.InspectLabelType.NONE, ObmeRelInterface.AlignType.VsNone, ObmeRelInterface.OperationMode.VsRunMode, tool, tool.Results, IsD, "")
                                End Select
                            Catch ex As Exception
                                'Do nothing
                            End Try
                        End If
                    End If
                Next
            End If

            oIsDrawComplete = True

        End Function

#End Region

#Region "Create User Interface"
        '--------------------------------------------------------------------------'
        ' Name: Show Function                                                      '
        ' Inputs:  none                                                            '
        ' Outputs: 0                                                               '
        ' Desc: This tool has no user interface of its own.                       '
        '--------------------------------------------------------------------------'
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show

        End Function

#End Region

#Region "File Functions"

        '--------------------------------------------------------------------------'
        ' Name: InitTool Function                                                  '
        ' Inputs:  Path - the path the tool is loaded from.                        '
        '          camImage - the camera image the tool works on.                 '
        '          GraphicObj - the graphics object used for drawing.             '
        ' Outputs: 0                                                               '
        '--------------------------------------------------------------------------'
        Public Shadows Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool

            ' The graphics object is stored for all later drawing; a non-null path also gives
            ' Results a fresh, empty collection.
            eGraphic = GraphicObj
            If Path Is Nothing Then

            Else
                Results.Results = New Collections.ArrayList
            End If

            ' iOpr grows to 21 slots and keeps its current values; the properties use slots 0, 6
            ' and 7.
            ReDim Preserve iOpr(20)
            Dim w As Integer = vsCamInfo(vsCamNum).FrameWidth
            Dim h As Integer = vsCamInfo(vsCamNum).FrameHeight
            If Not camImage Is Nothing Then

                ' The second buffer is sized to the current camera's frame width and height and
                ' becomes the first image that SelfInspect works on.
                vsCamImageB = New ObmeRel.CamImage(vsEnv.oVisionEnv, camImage.oCamImage, 0, CLng(w), CLng(h), ObmeRel.CamImage.ImageBufType.VsFrameBuffer, ObmeRel.CamImage.ImagePixelSize.VsPixel8, -1)
                SelfInspect = New ObmeRel.SelfInspectRegion(vsCamImageB.oCamImage, vsCamI.oCamImage)
                Dim vsImageRect As New vbVsImRect
                Dim vsTool As New vbVsToolRect
                vsTool.dCenter = New Double(1) {}
                vsImageRect.iX = 1
                vsImageRect.iY = 1
                vsImageRect.iHeight = vsFrameHeight - 2
                vsImageRect.iWidth = vsFrameWidth - 2
                vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.VsToolToImage, vsTool, vsImageRect)
                ' This first blob finder exists so Doit can dispose it before building its own for
                ' each frame; without a camera image none of these objects is created.
                blobFinder = New Connectivity(vsCamI.oCamImage, vsTool, 1, 9999, 10000, 50000)

            End If

            InitButtons()

            Return 0

        End Function


        Public Function SaveTool(ByVal path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool

        End Function

#End Region

#Region "Developer Functions"

        '--------------------------------------------------------------------------'
        ' Name: Contains Function                                                  '
        ' Inputs:  Point - the point to be tested.                                 '
        ' Outputs: always false, the tool has no handles to hit.                   '
        '--------------------------------------------------------------------------'
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains

        End Function 'Contains


        '--------------------------------------------------------------------------'
        ' Name: Dispose Function                                                   '
        ' Inputs:  none                                                            '
        ' Outputs: 0 if successful, 1 otherwise                                    '
        ' Desc: This function releases the self inspection, image buffer and      '
        '          blob finder objects of the tool.                               '
        '--------------------------------------------------------------------------'
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose

            ' Releases the three objects in order; an exception from any of them, including one
            ' that was never created, skips the rest and returns 1.
            Try
                SelfInspect.Dispose()
                vsCamImageB.Dispose()
                blobFinder.Dispose()

                Return 0
            Catch ex As Exception
                Return 1
            End Try

        End Function



        '--------------------------------------------------------------------------'
        ' Name: Clone Function                                                     '
        ' Inputs:  none                                                            '
        ' Outputs: the new tool                                                    '
        ' Calls:   none                                                            '
        ' Desc: This function allocates and returns a copy of this tool.          '
        '--------------------------------------------------------------------------'
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone

            Dim xcopy As InspectRegion
            ' The copy shares the camera image and graphics object, and each setting goes through
            ' its property, so setters run again; for example, a camera value outside 1 to 24
            ' shows the error box and becomes 1 on the copy.
            xcopy = New InspectRegion(vsCamI, eGraphic)

            xcopy.Name = Name
            xcopy.angle = angle
            xcopy.camera = camera
            xcopy.height = height
            xcopy.InspectType = InspectType
            xcopy.InspectMax = InspectMax
            xcopy.InspectMin = InspectMin
            xcopy.maxResults = maxResults
            xcopy.ProcessMode = ProcessMode
            xcopy.ImageMode = ImageMode
            xcopy.SetThreshold = SetThreshold
            xcopy.SetNumOfErosions = SetNumOfErosions
            xcopy.SetMinBlobArea = SetMinBlobArea
            xcopy.AngleOffset = AngleOffset
            xcopy.xOffset = xOffset
            xcopy.yOffset = yOffset
            xcopy.relAngle = relAngle
            xcopy.FrameSource = FrameSource
            ' The links to the twelve perimeter tools are copied through their properties, along
            ' with FrameSource before them.
            xcopy.PerimeterTool01 = PerimeterTool01
            xcopy.PerimeterTool02 = PerimeterTool02
            xcopy.PerimeterTool03 = PerimeterTool03
            xcopy.PerimeterTool04 = PerimeterTool04
            xcopy.PerimeterTool05 = PerimeterTool05
            xcopy.PerimeterTool06 = PerimeterTool06
            xcopy.PerimeterTool07 = PerimeterTool07
            xcopy.PerimeterTool08 = PerimeterTool08
            xcopy.PerimeterTool09 = PerimeterTool09
            xcopy.PerimeterTool10 = PerimeterTool10
            xcopy.PerimeterTool11 = PerimeterTool11
            xcopy.PerimeterTool12 = PerimeterTool12
            xcopy.relXpos = relXpos
            xcopy.relYpos = relYpos
            xcopy.ShowResults = ShowResults
            xcopy.toolShape = toolShape
            xcopy.width = width
            xcopy.xPos = xPos
            xcopy.yPos = yPos
            Return xcopy

        End Function

#End Region

    End Class

#End Region

#Region "Region Properties"

    Partial Public Class InspectRegion

#Region "Camera"
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Camera Number (1-6)"), DefaultValueAttribute(0)> _
        Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                ' The camera number lives in iOpr(0).
                camera = iOpr(0)

            End Get
            Set(ByVal Value As Integer)
                'retrieve the current video format
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" + CType(24, Integer).ToString + ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1

                End If

            End Set
        End Property

#End Region

#Region "Links Functions"
        Public Overloads Function ClearLinks(ByVal mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            ' Both completion flags are reset even when no source tool is linked, so the next Doit
            ' and DrawResults calls run again.
            isComplete = False
            oIsDrawComplete = False
            If Not oSourceTool Is Nothing Then
                Select Case mode
                    ' Run mode also clears the results, resets oLastResult to 0 and passes the
                    ' clear on to the source tool and every linked perimeter tool.
                    Case ObmeRelInterface.OperationMode.VsRunMode

                        Results.Results.Clear()
                        oLastResult = 0
                        oSourceTool.ClearLinks(mode)

                        For i As Integer = 0 To oInsSources.Length - 1
                            If Not oInsSources(i) Is Nothing Then
                                oInsSources(i).ClearLinks(mode)
                            End If
                        Next
                    Case ObmeRelInterface.OperationMode.VsEditMode

                        ' Edit mode only marks the source tool as not complete, so it runs again
                        ' on the next Doit while this tool's results stay in place.
                        oSourceTool.isComplete = False
                End Select
            End If
        End Function

        Public Overloads Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            ' Called when a tool is removed, this drops every reference to it, whether as the
            ' source tool or in any of the perimeter slots.
            If vsTool Is oSourceTool Then
                oSourceTool = Nothing
            End If
            For i As Integer = 0 To oInsSources.Length - 1
                If Not oInsSources Is Nothing Then
                    If vsTool Is oInsSources(i) Then
                        oInsSources(i) = Nothing

                    End If
                End If

            Next

        End Function
#End Region

#Region "3. Operation"
#Region "Training Required"
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Training Required"), BrowsableAttribute(False), DefaultValueAttribute(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property
#End Region
#End Region

#Region "4. Inspection Settings"
#Region "Inspect Min Value"
        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Min Value"), DefaultValueAttribute(0), BrowsableAttribute(False)> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                ' The inspection minimum is kept in sIns(0).
                InspectMin = sIns(0)
            End Get

            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property
#End Region

#Region "Inspect Max Value"
        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Max Value"), DefaultValueAttribute(0), BrowsableAttribute(False)> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                ' The inspection maximum is kept in sIns(1).
                InspectMax = sIns(1)
            End Get

            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property
#End Region


#End Region

#Region "5. Results Settings"
#Region "Result Offset"

#Region "X offset applied to result"
        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("X offset applied to result"), DefaultValueAttribute(0)> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                ' The X offset is kept in sSize(8).
                xOffset = sSize(8)
            End Get

            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property
#End Region


#Region "Y offset applied to result"
        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("Y offset applied to result"), DefaultValueAttribute(0)> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                ' The Y offset is kept in sSize(9).
                yOffset = sSize(9)
            End Get

            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property
#End Region


#End Region

#Region "Angle offset applied to result"
        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("Angle offset applied to result"), DefaultValueAttribute(0)> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                ' The angle offset is kept in sSize(10).
                AngleOffset = sSize(10)
            End Get

            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property
#End Region

#Region "Show Result Graphics"
        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("Show Result Graphics"), DefaultValueAttribute(0)> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' The value in iOpr(6) is the result graphic type that DrawResults passes to
                ' vsDrawResults.
                ShowResults = CType(iOpr(6), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property
#End Region

#Region "Maximum results"
        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("Maximum number of requested results"), DefaultValueAttribute(0)> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                ' The value in iOpr(7) is the cap that Doit applies to the number of source frames
                ' inspected.
                maxResults = iOpr(7)
            End Get

            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property
#End Region

        <CategoryAttribute("5. Results Settings"), DescriptionAttribute("Select Result"), DefaultValueAttribute(0)> _
        Public Property ResultSelect() As Integer
            Get
                ' Forwards to Results, so the selection counts from 1 as in Doit.
                Return Me.Results.ResultSelect

            End Get

            Set(ByVal Value As Integer)
                Me.Results.ResultSelect = Value

            End Set
        End Property
#End Region

#Region "6. Results"
#Region "Result Type"
        <CategoryAttribute("6. Results"), DescriptionAttribute("Result Type"), DefaultValueAttribute(0), BrowsableAttribute(False)> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                ' The tool always reports frame-type results.
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property
#End Region

#Region "Output result if not found"
        <CategoryAttribute("6. Results"), DescriptionAttribute("Output result if not found"), DefaultValueAttribute(0), BrowsableAttribute(False)> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Result"
        <CategoryAttribute("6. Results"), DescriptionAttribute("X position of selected result"), DefaultValueAttribute(0)> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <CategoryAttribute("6. Results"), DescriptionAttribute("Y position of selected result"), DefaultValueAttribute(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <CategoryAttribute("6. Results"), DescriptionAttribute("Angle of selected result"), DefaultValueAttribute(0)> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property


        <CategoryAttribute("6. Results"), DescriptionAttribute("Number of results available"), BrowsableAttribute(True), DefaultValueAttribute(0)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                ' Counts the VisionResult entries that Doit appended in the last run.
                Return Me.Results.ResultCount

            End Get

        End Property
        <CategoryAttribute("6. Results"), DescriptionAttribute("Result Flags"), DefaultValueAttribute(0)> _
        Public ReadOnly Property ResultErrorCode() As ObmeRel.SelfInspectRegion.ResultFlags
            Get
                ' Returns the code of the selected result, typed as self inspection result flags.
                Return Results.ResultErrorCode
            End Get
        End Property

#End Region
#End Region
    End Class

#End Region

#End Region

End Class
