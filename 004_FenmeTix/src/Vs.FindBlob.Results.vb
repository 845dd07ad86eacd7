' Turns the blobs found by a connectivity search into VisionResult entries and logs the search
' state when that step fails. setResults walks the finder's blob tree, starting at the first
' top-level blob and moving through siblings, and steps into each blob's children when holes are
' wanted. Each kept blob goes through the same radius and clipping filters before its centroid,
' angle and feature values are stored and InspectionTest runs on it. In perimeter mode the border
' chain of each blob is sampled into points instead, and each point's angle is then set toward the
' next point. The enums name the slots of the iOpr, iIns, sSize and sData arrays that this code
' shares with the rest of the class.
Option Strict Off
Option Explicit On

Imports ObmeRel
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles
Imports System.Security
Imports System.Runtime.Serialization.Formatters.Binary
Imports Logging

Partial Public Class Vs


    Partial Class FindBlob
        Implements ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Connectivity engine that setResults walks with FindConnectivityBlob and queries for
        ''' features. It is marked NonSerialized, so binary serialization leaves it out and it is
        ''' Nothing after deserialization until it is created again.
        ''' </summary>
        <NonSerialized()> Private blobFinder As Connectivity

        ''' <summary>
        ''' Which measurement an inspection checks, such as the blob count, a radius, an axis angle
        ''' or length, the area or the perimeter.
        ''' </summary>
        Public Enum ToolInspectType
            NONE
            NUM_BLOB_FOUND
            MAX_RADIUS
            MIN_RADIUS
            MAX_RADIUS_ANGLE
            MIN_RADIUS_ANGLE
            MAJOR_AXIS_ANGLE
            MINOR_AXIS_ANGLE
            BLOB_AREA
            MAJOR_LENGTH
            MINOR_LENGTH
            PERIM_LENGTH
        End Enum
        ''' <summary>
        ''' Stored values for the object colour setting: DARK_OBJECT is 255 and LIGHT_OBJECT is 0.
        ''' </summary>
        Enum ObjectType
            DARK_OBJECT = 255
            LIGHT_OBJECT = 0
        End Enum
        ''' <summary>
        ''' Slots of sSize. setResults reads the last three, oXoffset, oYoffset and oAngleOffset,
        ''' and if any of them is nonzero each centroid goes through the world-position transform.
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
        ''' Slots of iIns. setResults clears oInsStt to 0 before each InspectionTest call.
        ''' </summary>
        Enum iInspect
            oInsType = 0
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Slots of iOpr. setResults reads oMaxResults here to cap how many blobs it returns.
        ''' </summary>
        Enum iOperate
            oCamera = 0
            oMinArea
            oMaxArea
            oMinHoleArea
            oBlobReturnType
            oResultMode
            oShowOptions
            oShowResults
            oMaxResults
            oBlackToWhite
            oBackground
            oSampleRate
            oWhiteToBlack
            oObjectColor
            oMaxHoleArea
            oMaxRadLength
            oMinRadLength
            oIgnoreClip
            oSortMode
            oResultOnNotFound
        End Enum
        ''' <summary>
        ''' Slots of each result's sData array. The numbering is not in declaration order:
        ''' iMaxNumBlobs is 2, between iArea at 1 and iBlobArea at 3. setResults sizes sData up to
        ''' iBlobPerimLength, which gives 13 slots numbered 0 to 12, and it never writes iArea.
        ''' </summary>
        Enum ResultIndex
            iObjectIdx = 0
            iArea = 1
            iBlobArea = 3
            iMinRadiusAngle = 4
            iMinRadiusLength = 5
            iMaxRadiusAngle = 6
            iMaxRadiusLength = 7
            iMajorAxisAngle = 8
            iMajorAxisLength = 9
            iMinorAxisAngle = 10
            iMinorAxisLength = 11
            iMaxNumBlobs = 2
            iBlobPerimLength = 12
        End Enum
        ''' <summary>
        ''' Slots of sIns: the lower limit, the upper limit and the measured value of an inspection.
        ''' </summary>
        Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        ''' <summary>
        ''' Slot names for the radius-length limits kept in a second operation array.
        ''' </summary>
        Enum sOperate
            oMaxRadLength
            oMinRadLength
        End Enum

        ''' <summary>
        ''' Names for the iOperate slots. Scan direction, grayscale input and threshold mode only
        ''' record the constructor's settings, which nothing reads back, so they sit in the slots
        ''' no other setting uses.
        ''' </summary>
        Enum ToolOpr
            ''' <summary>
            ''' Each name has the same numeric value as the iOperate slot it aliases, so the two
            ''' enums can be used in place of each other when indexing iOpr.
            ''' </summary>
            TOOL_CAM_NUM = iOperate.oCamera
            TOOL_MIN_BLOB_AREA = iOperate.oMinArea
            TOOL_MAX_BLOB_AREA = iOperate.oMaxArea
            TOOL_MIN_HOLE_AREA = iOperate.oMinHoleArea
            TOOL_FIND_MODE = iOperate.oBlobReturnType
            TOOL_BW_THRESHOLD = iOperate.oBlackToWhite
            TOOL_BACKGROUND = iOperate.oBackground
            TOOL_PERIMETER_SAMPLE_RATE = iOperate.oSampleRate
            TOOL_WB_THRESHOLD = iOperate.oWhiteToBlack
            TOOL_BLOB_COLOR = iOperate.oObjectColor
            TOOL_MAX_HOLE_AREA = iOperate.oMaxHoleArea
            TOOL_IGNORE_CLIPPED_BLOBS = iOperate.oIgnoreClip
            TOOL_SCAN_DIRECTION = iOperate.oShowOptions
            TOOL_GRAYSCALE_INPUT = 20
            TOOL_THRESHOLD_MODE = 20
        End Enum

        ''' <summary>
        ''' Names for the iIns and sIns slots: TOOL_INSPECT_RESULT is the status in iIns and the
        ''' measured value in sIns.
        ''' </summary>
        Enum ToolIns
            TOOL_INSPECT_TYPE = iInspect.oInsType
            TOOL_INSPECT_LABEL = iInspect.oInsLabelType
            TOOL_INSPECT_RESULT = iInspect.oInsStt
        End Enum

        ''' <summary>
        ''' Names for the ResultIndex slots of VisionResult.sData.
        ''' </summary>
        Enum ResultIdx
            ''' <summary>
            ''' Each name has the same value as its ResultIndex slot, so RESULT_NUM_BLOBS reads the
            ''' blob count that perimeter mode writes at slot 2.
            ''' </summary>
            RESULT_NUM_BLOBS = ResultIndex.iMaxNumBlobs
            RESULT_BLOB_AREA = ResultIndex.iBlobArea
            RESULT_BLOB_MIN_RADIUS_ANGLE = ResultIndex.iMinRadiusAngle
            RESULT_BLOB_MIN_RADIUS_LENGTH = ResultIndex.iMinRadiusLength
            RESULT_BLOB_MAX_RADIUS_ANGLE = ResultIndex.iMaxRadiusAngle
            RESULT_BLOB_MAX_RADIUS_LENGTH = ResultIndex.iMaxRadiusLength
            RESULT_BLOB_MAJOR_AXIS_ANGLE = ResultIndex.iMajorAxisAngle
            RESULT_BLOB_MAJOR_AXIS_LENGTH = ResultIndex.iMajorAxisLength
            RESULT_BLOB_MINOR_AXIS_ANGLE = ResultIndex.iMinorAxisAngle
            RESULT_BLOB_MINOR_AXIS_LENGTH = ResultIndex.iMinorAxisLength
            RESULT_PERIM_LENGTH = ResultIndex.iBlobPerimLength
        End Enum

        ''' <summary>
        ''' The only horizontal search direction defined here has the value 0.
        ''' </summary>
        Enum SearchDirectionHorizontal
            SEARCH_HORZ_RIGHT = 0
        End Enum


        ''' <summary>
        ''' Chooses what setResults reports. BLOBS_ONLY and BLOBS_AND_HOLES turn on the top-level
        ''' blob block, and HOLES_ONLY and BLOBS_AND_HOLES turn on the walk into each blob's
        ''' children.
        ''' </summary>
        Public Enum ReturnType
            BLOBS_ONLY
            BLOBS_AND_HOLES
            HOLES_ONLY
        End Enum

        ''' <summary>
        ''' In the non-perimeter modes, any value other than SORT_NONE makes setResults collect up
        ''' to 9999 blobs and ignore the oMaxResults cap.
        ''' </summary>
        Public Enum ResultSortType
            SORT_NONE
            SORT_MAX_AREA
            SORT_MIN_AREA
            SORT_CENTER_MOST
            SORT_LEFT_MOST
            SORT_RIGHT_MOST
            SORT_TOP_MOST
            SORT_BOTTOM_MOST
        End Enum
        ''' <summary>
        ''' Chooses which blob angle becomes Theta. RESULT_BLOB_CENTER gives 0.
        ''' RESULT_BLOB_PERIMETER takes a separate path that emits border points instead of one
        ''' result per blob.
        ''' </summary>
        Public Enum ResultModeType
            RESULT_BLOB_CENTER
            RESULT_BLOB_MAX_RADIUS
            RESULT_BLOB_MIN_RADIUS
            RESULT_BLOB_MAJOR_AXIS
            RESULT_BLOB_MINOR_AXIS
            RESULT_BLOB_PERIMETER
        End Enum

        ''' <summary>
        ''' Appends one VisionResult per kept blob or hole to Results.Results, or sampled border
        ''' points in perimeter mode. The cap comes from iOpr(oMaxResults): a negative value means
        ''' 9999 and 0 returns nothing. For example, oMaxResults 3 with SORT_NONE stops after the
        ''' third accepted blob. Index is ByRef and grows with each accepted result, so the caller
        ''' can carry numbering across calls. A nonzero inspectResult is copied onto every result.
        ''' VsReturnOne stops at the first result whose ObjectErrorCode is 0. Exceptions inside the
        ''' walk are logged, and exceptions anywhere else raise a message box.
        ''' </summary>
        Private Sub setResults(ByVal rMode As ObmeRelInterface.ReturnMode, ByVal resultMode As ResultModeType, ByVal toolFlags As Connectivity.ResultFlags, ByVal inspectActual As Single, ByVal inspectResult As Integer, ByRef Index As Integer)
            Dim showToolSearchArea As Boolean = False
            Dim pointChain() As Connectivity.ChainDirections
            Dim startPt() As Double
            Dim dArea As Single
            Dim BlobParams As ObmeRel.CamImage.CamImageInfo
            Dim oldFlags As Connectivity.ResultFlags

            ' Copies toolFlags, but the walk below reads the finder's own iResultFlags instead.
            oldFlags = toolFlags
            ' Reads the calibration of the tool's camera image so that feature areas can be
            ' divided by the area of one pixel.
            BlobParams = New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
            BlobParams.Inq()
            ' Area of a single pixel from the calibrated sizes. With a pixel size of 0.5 by 0.5
            ' this is 0.25, so an AREA feature of 10 is stored as 40.
            dArea = BlobParams.dXPixelSize * BlobParams.dYPixelSize
            ' Buffer that GetConnectivityBorderChain fills. ReDim takes the upper bound, so it has
            ' iMaxRuns * 2 + 1 entries. startPt holds two entries, x and y, for the chain's
            ' starting point.
            ReDim pointChain(iMaxRuns * 2)
            ReDim startPt(1)

            Try
                Dim EdgeCount As Integer = 0            ' Number of valid blob to be processed
                Dim j As Integer = 0    ' Number of valid blob returned
                ' Reused for every blob and hole and set by the resultMode switch before each use,
                ' so no value carries over from the previous blob.
                Dim oneRadAngle As Single = 0.0F             ' Blob angle

                Try
                    Select Case resultMode
                        Case ResultModeType.RESULT_BLOB_CENTER, ResultModeType.RESULT_BLOB_MAX_RADIUS, ResultModeType.RESULT_BLOB_MIN_RADIUS, ResultModeType.RESULT_BLOB_MAJOR_AXIS, ResultModeType.RESULT_BLOB_MINOR_AXIS
                            ' When sorting is on, every blob is gathered, up to 9999, so that the
                            ' sort sees all candidates and not only the first oMaxResults found.
                            If iOpr(iOperate.oMaxResults) < 0 Or ResultSort <> ResultSortType.SORT_NONE Then
                                EdgeCount = 9999
                            Else
                                EdgeCount = iOpr(iOperate.oMaxResults)
                            End If
                            If EdgeCount = 0 Then
                                Exit Select
                            End If
                            ' A FINISHED flag from NEXT means a first blob exists. Any other flag
                            ' takes the not-found branch, which handles the search-area and
                            ' ResultOnNotFound results.
                            If (blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.NEXT) = ObmeRel.Connectivity.ResultFlags.FINISHED) Then
                                Dim tRes As VisionResult
                                Do
                                    tRes = New VisionResult
                                    ' This block handles the top-level blob and is skipped in
                                    ' HOLES_ONLY mode. Each Continue Do below jumps to the outer
                                    ' loop's NEXT_SIBLING test, so a filtered blob's holes are
                                    ' never visited either.
                                    If (Me.BlobFindMode = ReturnType.BLOBS_AND_HOLES) Or (Me.BlobFindMode = ReturnType.BLOBS_ONLY) Then
                                        ' A radius limit of 0 turns that filter off. Otherwise
                                        ' blobs whose longest radius exceeds MaxRadiusLength are
                                        ' dropped.
                                        If Me.MaxRadiusLength <> 0 AndAlso blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_LENGTH) > Me.MaxRadiusLength Then
                                            Continue Do
                                        End If

                                        ' Drops blobs whose shortest radius is below
                                        ' MinRadiusLength. A limit of 0 turns this filter off.
                                        If Me.MinRadiusLength <> 0 AndAlso blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_LENGTH) < Me.MinRadiusLength Then
                                            Continue Do
                                        End If

                                        ' When IgnoreClipped is set, a nonzero IS_CLIPPED feature
                                        ' drops the blob.
                                        If Me.IgnoreClipped AndAlso blobFinder.GetConnectivityLongFeature(Connectivity.Feature.IS_CLIPPED) <> 0 Then
                                            Continue Do
                                        End If

                                        ' Picks the feature that becomes Theta. Any other mode
                                        ' leaves the value from the previous blob, but only the
                                        ' five modes listed in the outer Case reach this point.
                                        Select Case resultMode
                                            Case ResultModeType.RESULT_BLOB_MAJOR_AXIS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_ANGLE))
                                            Case ResultModeType.RESULT_BLOB_MAX_RADIUS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_ANGLE))
                                            Case ResultModeType.RESULT_BLOB_MIN_RADIUS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_ANGLE))
                                            Case ResultModeType.RESULT_BLOB_CENTER : oneRadAngle = 0
                                            Case ResultModeType.RESULT_BLOB_MINOR_AXIS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_ANGLE))
                                        End Select

                                        ' ObjectID takes the relative tool's ObjectIndex. The
                                        ' ObjectIndex set here is then replaced by the running
                                        ' Index on the next line.
                                        If Not (oRelTool Is Nothing) Then
                                            If Not (oRelTool.Results Is Nothing) Then
                                                tRes.ObjectID = oRelTool.Results.ObjectIndex
                                                tRes.ObjectIndex = oRelTool.Results.ObjectIndex
                                            End If
                                        End If
                                        tRes.ObjectIndex = Index
                                        'check to see if object offset should be used.
                                        If sSize(eAsize.oXoffset) <> 0 Or sSize(eAsize.oYoffset) <> 0 Or sSize(eAsize.oAngleOffset) <> 0 Then
                                            ' At least one offset slot is nonzero, so the centroid
                                            ' goes through vsGetWorldPosition with xOffset and
                                            ' yOffset, and AngleOffset is added to the chosen
                                            ' angle.
                                            Dim newres As VisionResult
                                            newres = New VisionResult
                                            newres.Xpos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.X_CENTROID)
                                            newres.Ypos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.Y_CENTROID)
                                            newres.Theta = tRes.Theta
                                            Dim worldPt As PointF = vsGetWorldPosition(newres, xOffset, yOffset)

                                            tRes.Xpos = worldPt.X
                                            tRes.Ypos = worldPt.Y

                                            tRes.Theta = oneRadAngle + AngleOffset
                                        Else
                                            ' With no offsets, the raw centroid features and the
                                            ' chosen angle are stored as they are.
                                            tRes.Xpos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.X_CENTROID)
                                            tRes.Ypos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.Y_CENTROID)
                                            tRes.Theta = oneRadAngle
                                        End If

                                        ' One slot for each ResultIndex value up to
                                        ' iBlobPerimLength. Slots that are not written below stay
                                        ' at 0.
                                        tRes.sData = New Single(ResultIndex.iBlobPerimLength) {}
                                        tRes.iData = New Integer(0) {}
                                        ' Only a nonzero status is copied, so a 0 leaves whatever
                                        ' InspectStatus the new VisionResult starts with.
                                        If Not inspectResult = 0 Then
                                            tRes.InspectStatus = inspectResult
                                        End If
                                        tRes.sData(ResultIndex.iMajorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_ANGLE))
                                        tRes.sData(ResultIndex.iMajorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_LENGTH))
                                        tRes.sData(ResultIndex.iMinorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_ANGLE))
                                        tRes.sData(ResultIndex.iMinorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_LENGTH))
                                        tRes.sData(ResultIndex.iMaxRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_ANGLE))
                                        tRes.sData(ResultIndex.iMaxRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_LENGTH))
                                        tRes.sData(ResultIndex.iMinRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_ANGLE))
                                        tRes.sData(ResultIndex.iMinRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_LENGTH))
                                        ' Stores the area divided by the pixel area worked out
                                        ' before the loop.
                                        tRes.sData(ResultIndex.iBlobArea) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.AREA) / dArea)
                                        ' The chain call returns its step count, and that count is
                                        ' stored as the perimeter length. The call also refills
                                        ' pointChain and startPt for this blob.
                                        tRes.sData(ResultIndex.iBlobPerimLength) = CSng(blobFinder.GetConnectivityBorderChain(pointChain, startPt))

                                        Results.Results.Add(tRes)

                                        ' Clears the status slot so that InspectionTest judges
                                        ' this blob on its own.
                                        iIns(iInspect.oInsStt) = 0
                                        InspectionTest(tRes)
                                        ' Identifiers in VB ignore case, so InspectActual here is
                                        ' the inspectActual argument, not a member.
                                        tRes.InspectActual = InspectActual
                                        tRes.ObjectErrorCodeString = (blobFinder.iResultFlags).ToString
                                        ' With VsReturnOne, the first result whose ObjectErrorCode
                                        ' is 0 ends the whole walk, and no holes or siblings are
                                        ' visited after it.
                                        If tRes.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                            Exit Do
                                        End If
                                        Index += 1
                                        j += 1
                                        ' j counts blobs and holes together, so in BLOBS_AND_HOLES
                                        ' mode holes use up the oMaxResults budget as well.
                                        If j >= EdgeCount Then
                                            Exit Do
                                        End If
                                    End If
                                    ' Moves down to the current blob's first child. A FINISHED
                                    ' flag means at least one hole exists, and the inner loop then
                                    ' walks the holes as siblings.
                                    If (Me.BlobFindMode = ReturnType.HOLES_ONLY Or Me.BlobFindMode = ReturnType.BLOBS_AND_HOLES) AndAlso blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.FIRST_CHILD) = ObmeRel.Connectivity.ResultFlags.FINISHED Then
                                        Do
                                            ' A hole larger than MaxHoleArea, measured in the same
                                            ' pixel-area units, takes this empty branch and is
                                            ' skipped like the filtered cases below.
                                            If blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.AREA) / dArea > Me.MaxHoleArea Then
                                            ElseIf Me.MaxRadiusLength <> 0 AndAlso blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_LENGTH) > Me.MaxRadiusLength Then
                                                ' Continue Do here jumps to the inner loop's
                                                ' NEXT_SIBLING test and moves on to the next hole.
                                                Continue Do
                                            ElseIf Me.MinRadiusLength <> 0 AndAlso blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_LENGTH) < Me.MinRadiusLength Then
                                                Continue Do
                                            ElseIf Me.IgnoreClipped AndAlso blobFinder.GetConnectivityLongFeature(Connectivity.Feature.IS_CLIPPED) <> 0 Then
                                                Continue Do
                                            Else
                                                ' The hole result is built the same way as the blob
                                                ' result above, with the same angle choice, offset
                                                ' handling and sData layout.
                                                tRes = New VisionResult

                                                Select Case resultMode
                                                    Case ResultModeType.RESULT_BLOB_MAJOR_AXIS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_ANGLE))
                                                    Case ResultModeType.RESULT_BLOB_MAX_RADIUS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_ANGLE))
                                                    Case ResultModeType.RESULT_BLOB_MIN_RADIUS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_ANGLE))
                                                    Case ResultModeType.RESULT_BLOB_CENTER : oneRadAngle = 0
                                                    Case ResultModeType.RESULT_BLOB_MINOR_AXIS : oneRadAngle = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_ANGLE))
                                                End Select
                                                If Not (oRelTool Is Nothing) Then
                                                    If Not (oRelTool.Results Is Nothing) Then
                                                        tRes.ObjectID = oRelTool.Results.ObjectIndex
                                                        tRes.ObjectIndex = oRelTool.Results.ObjectIndex
                                                    End If
                                                End If
                                                tRes.ObjectIndex = Index
                                                'check to see if object offset should be used.
                                                If sSize(eAsize.oXoffset) <> 0 Or sSize(eAsize.oYoffset) <> 0 Or sSize(eAsize.oAngleOffset) <> 0 Then
                                                    Dim newres = New VisionResult
                                                    newres.Xpos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.X_CENTROID)
                                                    newres.Ypos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.Y_CENTROID)
                                                    newres.Theta = tRes.Theta
                                                    Dim worldPt As PointF = vsGetWorldPosition(newres, xOffset, yOffset)
                                                    tRes.Xpos = worldPt.X
                                                    tRes.Ypos = worldPt.Y
                                                    tRes.Theta = oneRadAngle + AngleOffset
                                                Else
                                                    tRes.Xpos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.X_CENTROID)
                                                    tRes.Ypos = blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.Y_CENTROID)
                                                    tRes.Theta = oneRadAngle
                                                End If
                                                tRes.sData = New Single(ResultIndex.iBlobPerimLength) {}
                                                tRes.iData = New Integer(0) {}
                                                If Not inspectResult = 0 Then
                                                    tRes.InspectStatus = inspectResult
                                                End If
                                                tRes.sData(ResultIndex.iMajorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_ANGLE))
                                                tRes.sData(ResultIndex.iMajorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_LENGTH))
                                                tRes.sData(ResultIndex.iMinorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_ANGLE))
                                                tRes.sData(ResultIndex.iMinorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_LENGTH))
                                                tRes.sData(ResultIndex.iMaxRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_ANGLE))
                                                tRes.sData(ResultIndex.iMaxRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_LENGTH))
                                                tRes.sData(ResultIndex.iMinRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_ANGLE))
                                                tRes.sData(ResultIndex.iMinRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_LENGTH))
                                                tRes.sData(ResultIndex.iBlobArea) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.AREA) / dArea)
                                                tRes.sData(ResultIndex.iBlobPerimLength) = CSng(blobFinder.GetConnectivityBorderChain(pointChain, startPt))

                                                Results.Results.Add(tRes)

                                                iIns(iInspect.oInsStt) = 0
                                                InspectionTest(tRes)
                                                tRes.InspectActual = InspectActual
                                                tRes.ObjectErrorCodeString = (blobFinder.iResultFlags).ToString
                                                If tRes.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                                    ' Exit Select leaves the whole resultMode Select, so
                                                    ' both loops end at once and the PARENT step below
                                                    ' is skipped.
                                                    Exit Select
                                                End If
                                                Index += 1
                                                j += 1
                                                If j >= EdgeCount Then
                                                    ' When the cap is reached inside the hole walk, the
                                                    ' whole Select is left, which also stops the outer
                                                    ' blob loop.
                                                    Exit Select
                                                End If
                                            End If

                                        Loop While blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.NEXT_SIBLING) = ObmeRel.Connectivity.ResultFlags.FINISHED
                                        ' Climbs back to the parent blob so that the outer loop's
                                        ' NEXT_SIBLING moves to the next top-level blob and not to
                                        ' the next hole.
                                        blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.PARENT)
                                    End If


                                Loop While blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.NEXT_SIBLING) = ObmeRel.Connectivity.ResultFlags.FINISHED
                            Else
                                ' Set only when the search found no blob at all. Together with a
                                ' nonzero inspectResult, it triggers the search-area result after
                                ' the Select.
                                showToolSearchArea = True
                                ' Adds a placeholder at the tool's own position and angle, with
                                ' InspectStatus -1 and the LINE_TOO_SHORT flag as its error code.
                                If Me.ResultOnNotFound Then
                                    Dim fVR As New VisionResult
                                    fVR.Xpos = xPos
                                    fVR.Ypos = yPos
                                    fVR.Theta = angle
                                    fVR.InspectStatus = -1
                                    fVR.ObjectErrorCode = ObmeRel.Connectivity.ResultFlags.LINE_TOO_SHORT
                                    fVR.ObjectErrorCodeString = ObmeRel.Connectivity.ResultFlags.LINE_TOO_SHORT.ToString
                                    Results.Results.Add(fVR)
                                End If
                            End If

                        ' Perimeter mode applies oMaxResults whatever the sort setting, with a
                        ' negative value meaning 9999 and 0 returning nothing. Here the cap counts
                        ' whole blobs, not points.
                        Case ResultModeType.RESULT_BLOB_PERIMETER
                            If iOpr(iOperate.oMaxResults) < 0 Then
                                EdgeCount = 9999
                            Else
                                EdgeCount = iOpr(iOperate.oMaxResults)
                            End If
                            If EdgeCount = 0 Then
                                Exit Select
                            End If
                            j = 0
                            Dim count As Integer = 0
                            ' Unit steps indexed by the numeric chain direction: rows 1 to 4 add
                            ' +x, +y, -x and -y, and row 0 stays all zero. A start of (10,20)
                            ' followed by directions 1, 1, 2 visits (11,20), (12,20) and (12,21).
                            Dim offset(4, 2) As Double
                            Dim pPos(1) As Double
                            Dim wPos(1) As Double
                            offset(1, 0) = 1 : offset(1, 1) = 0
                            offset(2, 0) = 0 : offset(2, 1) = 1
                            offset(3, 0) = -1 : offset(3, 1) = 0
                            offset(4, 0) = 0 : offset(4, 1) = -1

                            If (blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.NEXT) = ObmeRel.Connectivity.ResultFlags.FINISHED) Then
                                ' curCount sets the sampling phase and is not reset for each blob,
                                ' so the phase carries from one blob's border into the next.
                                ' count2 numbers the emitted points.
                                Dim curCount As Integer = 0
                                Dim count2 As Integer = 0
                                Dim tRes As VisionResult
                                Do
                                    ' Fills pointChain with this blob's border steps and startPt
                                    ' with the starting pixel, and returns the number of steps.
                                    count = blobFinder.GetConnectivityBorderChain(pointChain, startPt)
                                    pPos(0) = startPt(0)   'initial edge position
                                    pPos(1) = startPt(1)   'initial edge position
                                    For k As Integer = 0 To count - 1
                                        pPos(0) += offset(pointChain(k), 0)
                                        pPos(1) += offset(pointChain(k), 1)
                                        ' A point is emitted whenever curCount is 0. The first
                                        ' emitted point is one step past startPt, because the
                                        ' position is advanced before this check.
                                        If curCount = 0 Then
                                            tRes = New VisionResult
                                            If Not (oRelTool Is Nothing) Then
                                                If Not (oRelTool.Results Is Nothing) Then
                                                    tRes.ObjectID = oRelTool.Results.ObjectID
                                                    tRes.ObjectIndex = oRelTool.Results.ObjectIndex
                                                End If
                                            Else
                                                ' With no relative tool, ObjectIndex is the running
                                                ' point number and ObjectID is the 0-based blob
                                                ' number j.
                                                tRes.ObjectIndex = count2
                                                tRes.ObjectID = j
                                            End If
                                            count2 += 1

                                            Index += 1
                                            ' Converts the walked pixel position into calibrated
                                            ' coordinates for Xpos and Ypos.
                                            vsCamI.PixelToMM(pPos, wPos)
                                            tRes.Xpos = wPos(0)
                                            tRes.Ypos = wPos(1)
                                            tRes.sData = New Single(ResultIndex.iBlobPerimLength) {}
                                            tRes.iData = New Integer(0) {}
                                            tRes.InspectActual = InspectActual
                                            tRes.ObjectErrorCodeString = (blobFinder.iResultFlags).ToString
                                            tRes.sData(ResultIndex.iMajorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_ANGLE))
                                            tRes.sData(ResultIndex.iMajorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAJOR_AXIS_LENGTH))
                                            tRes.sData(ResultIndex.iMinorAxisAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_ANGLE))
                                            tRes.sData(ResultIndex.iMinorAxisLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MINOR_AXIS_LENGTH))
                                            tRes.sData(ResultIndex.iMaxRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_ANGLE))
                                            tRes.sData(ResultIndex.iMaxRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MAX_RADIUS_LENGTH))
                                            tRes.sData(ResultIndex.iMinRadiusAngle) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_ANGLE))
                                            tRes.sData(ResultIndex.iMinRadiusLength) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.MIN_RADIUS_LENGTH))
                                            tRes.sData(ResultIndex.iBlobArea) = CSng(blobFinder.GetConnectivityDoubleFeature(Connectivity.Feature.AREA) / dArea)

                                            ' Stores the 1-based blob number in slot 0.
                                            tRes.sData(ResultIndex.iObjectIdx) = j + 1
                                            tRes.sData(ResultIndex.iBlobPerimLength) = CSng(blobFinder.GetConnectivityBorderChain(pointChain, startPt))

                                            iIns(iInspect.oInsStt) = 0
                                            InspectionTest(tRes)

                                            Results.Results.Add(tRes)
                                            If tRes.ObjectErrorCode = 0 And rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then
                                                ' Jumps straight to the angle pass. The current blob
                                                ' has not yet been added to j, so an exit during the
                                                ' first blob leaves j at 0.
                                                GoTo FinishBlob
                                            End If
                                        End If
                                        curCount += 1
                                        ' curCount runs from 0 to SampleRate and then wraps, so
                                        ' one point is kept every SampleRate + 1 steps. With
                                        ' SampleRate 3, points are taken at steps 0, 4, 8 and
                                        ' onward.
                                        If curCount > Me.SampleRate Then curCount = 0
                                    Next
                                    j += 1
                                    Index += 1
                                    ' The cap is reached after j whole blobs have been walked.
                                    If j >= EdgeCount Then
                                        Exit Do    ' Get enough valid blobs
                                    End If
                                    ' Any flag other than FINISHED from NEXT_SIBLING means no
                                    ' further top-level blob, which ends the walk.
                                    If (blobFinder.FindConnectivityBlob(ObmeRel.Connectivity.Relation.NEXT_SIBLING) <> ObmeRel.Connectivity.ResultFlags.FINISHED) Then
                                        Exit Do    ' No more blob returned
                                    End If

                                Loop
FinishBlob:
                                Dim ThetaX As Single
                                Dim ThetaY As Single
                                Dim NextX As Single
                                Dim NextY As Single
                                Dim res As VisionResult

                                ' Runs over every entry in Results.Results. Each point's Theta
                                ' becomes the direction in degrees toward the next entry, and the
                                ' last entry points back to the first. A step from (0,0) to (1,1)
                                ' gives 45. The last point of one blob therefore points at the
                                ' first point of the next blob.
                                For i As Integer = 0 To Results.Results.Count - 1

                                    If i < Results.Results.Count - 1 Then
                                        res = CType(Results.Results.Item(i + 1), VisionResult)
                                        NextX = CSng(res.Xpos)
                                        NextY = CSng(res.Ypos)
                                        res = CType(Results.Results.Item(i), VisionResult)
                                        ThetaX = CSng(res.Xpos)
                                        ThetaY = CSng(res.Ypos)
                                    Else
                                        res = CType(Results.Results.Item(0), VisionResult)
                                        NextX = CSng(res.Xpos)
                                        NextY = CSng(res.Ypos)
                                        res = CType(Results.Results.Item(i), VisionResult)

                                        ThetaX = CSng(res.Xpos)
                                        ThetaY = CSng(res.Ypos)
                                    End If
                                    res.Theta = Math.Atan2(NextY - ThetaY, NextX - ThetaX) * (180.0# / Math.PI)
                                    ' Each point also records j, the number of blobs fully walked.
                                    res.sData(ResultIndex.iMaxNumBlobs) = j
                                Next
                            End If
                    End Select
                Catch ex As Exception
                    ' The log line and the state dump record the failure. Results added before the
                    ' exception stay in the list.
                    LogFile.WriteLine("Connectivity.SetResults: " & ex.Message)
                    outputDebug()
                End Try
                ' Adds one result at the tool's position with a zero angle, so that a failed
                ' search still reports its inspection status.
                If showToolSearchArea And Not (inspectResult = 0) Then
                    Dim tRes As VisionResult
                    tRes = New VisionResult
                    tRes.Xpos = xPos
                    tRes.Ypos = yPos
                    tRes.Theta = 0.0#
                    tRes.InspectStatus = inspectResult
                    tRes.ObjectErrorCodeString = (blobFinder.iResultFlags).ToString
                    ' Copies the relative tool's IDs only when that tool has at least one result.
                    If Not (oRelTool Is Nothing) AndAlso oRelTool.Results.ResultCount > 0 Then
                        tRes.ObjectID = oRelTool.Results.ObjectID
                        tRes.ObjectIndex = oRelTool.Results.ObjectIndex
                    End If
                    Results.Results.Add(tRes)
                End If
            Catch ex As Exception
                ' Any failure outside the inner handler is shown to the user in a dialog and not
                ' logged.
                MessageBox.Show(ex.Message, "Error setting results", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Writes the connectivity tool's name, blob counts, thresholds, drawing switches and
        ''' search rectangle to the log, one value per line, for diagnosing a failed setResults.
        ''' </summary>
        Private Sub outputDebug()
            LogFile.WriteLine("Connectivity.Name:" & Me.Name)
            LogFile.WriteLine("blobFinder.iNumTopLevelBlobs:" & blobFinder.iNumTopLevelBlobs)
            LogFile.WriteLine("blobFinder.iNumTotalBlobs:" & blobFinder.iNumTotalBlobs)
            LogFile.WriteLine("blobFinder.iResultFlags:" & blobFinder.iResultFlags)
            LogFile.WriteLine("blobFinder.lBlackToWhite:" & blobFinder.lBlackToWhite)
            LogFile.WriteLine("blobFinder.lMaxArea:" & blobFinder.lMaxArea)
            LogFile.WriteLine("blobFinder.lMinArea:" & blobFinder.lMinArea)
            LogFile.WriteLine("blobFinder.lMinHoleArea:" & blobFinder.lMinHoleArea)
            LogFile.WriteLine("blobFinder.lWhiteToBlack:" & blobFinder.lWhiteToBlack)
            LogFile.WriteLine("blobFinder.sBackground:" & blobFinder.sBackground)
            LogFile.WriteLine("blobFinder.sBitPlane:" & blobFinder.sBitPlane)
            LogFile.WriteLine("blobFinder.sEncoderPerLine:" & blobFinder.sEncoderPerLine)
            LogFile.WriteLine("blobFinder.yBlobDiscarded:" & blobFinder.yBlobDiscarded)
            LogFile.WriteLine("blobFinder.yDrawBestEllipse:" & blobFinder.yDrawBestEllipse)
            LogFile.WriteLine("blobFinder.yDrawBoundary:" & blobFinder.yDrawBoundary)
            LogFile.WriteLine("blobFinder.yDrawBoundingBox:" & blobFinder.yDrawBoundingBox)
            LogFile.WriteLine("blobFinder.yDrawCentroid:" & blobFinder.yDrawCentroid)
            LogFile.WriteLine("blobFinder.yDrawRadii:" & blobFinder.yDrawRadii)
            LogFile.WriteLine("blobFinder.yFirstMoments:" & blobFinder.yFirstMoments)
            LogFile.WriteLine("blobFinder.yGPRLInput:" & blobFinder.yGPRLInput)
            LogFile.WriteLine("blobFinder.yGrayscaleInput:" & blobFinder.yGrayscaleInput)
            LogFile.WriteLine("blobFinder.ySecondMoments:" & blobFinder.ySecondMoments)
            LogFile.WriteLine("blobFinder.ySenseLineCount:" & blobFinder.ySenseLineCount)
            LogFile.WriteLine("blobFinder.yThreshold:" & blobFinder.yThreshold)
            LogFile.WriteLine("blobFinder.tToolRect.dCenter(0):" & blobFinder.tToolRect.dCenter(0))
            LogFile.WriteLine("blobFinder.tToolRect.dCenter(1):" & blobFinder.tToolRect.dCenter(1))
            LogFile.WriteLine("blobFinder.tToolRect.dHeight:" & blobFinder.tToolRect.dHeight)
            LogFile.WriteLine("blobFinder.tToolRect.dWidth.:" & blobFinder.tToolRect.dWidth)
        End Sub
        ''' <summary>
        ''' Sets up two button labels, both enabled. Each label at an index is paired with the
        ''' enabled flag at the same index, so the two arrays must stay the same length.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(1)
            ReDim oButtonEnabled(1)

            oButtonNames(0) = "Automatic Threshold"
            oButtonEnabled(0) = True

            oButtonNames(1) = "Adjust Threshold"
            oButtonEnabled(1) = True

        End Sub

    End Class
    ' =============================================================================
    <Serializable()> _
    Partial Public Class PixelWindow
        Implements ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' These runtime objects are marked NonSerialized, so binary serialization skips them.
        ''' After deserialization the objects are Nothing and oIsComplete is False until they are
        ''' set again.
        ''' </summary>
        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <NonSerialized()> Private oPixelWindow As ObmeRel.CountRotPixels
        <NonSerialized()> Private eGraphic As Drawing.Graphics
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean

        ''' <summary>
        ''' Unlike the fields above, the tool name is kept when the tool is serialized.
        ''' </summary>
        Private ToolName As String

        ''' <summary>
        ''' Always reports a rectangle. The setter ignores any value it is given.
        ''' </summary>
        <Description("Tool Shape"), Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)

            End Set
        End Property
    End Class
    ' =============================================================================

End Class
