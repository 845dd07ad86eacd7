Imports ObmeRel
Imports PVCOMM
Imports PVCOMM.VisionServer
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Vs


    Partial Public Class ClearGrip
        Implements ObmeRelInterface.IVisionTool
        <NonSerialized()> Private clearGrip As ObmeRel.ClearGrip

        ''' <summary>
        ''' NONE performs no inspection. EDGE_COUNT compares the found edge count with the limits.
        ''' </summary>
        Public Enum CGInspectType
            NONE = 0
            EDGE_COUNT
        End Enum

        ''' <summary>
        ''' Index names for sSize, using the same layout as the arc tool.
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
            oInsType
            oInsLabelType
            oInsStt
        End Enum

        ''' <summary>
        ''' oShowFootPrint is pinned to 5, so indices 3 and 4 are unused and the members after it
        ''' take the values 6 to 9.
        ''' </summary>
        Public Enum iOperate
            oCamera
            oEdgeThresh
            oTeachRequired
            oShowFootPrint = 5
            oShowOptions
            oShowResults
            oMaxResults
            oResultOnNotFound
        End Enum
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Public Enum sOperate
            none
        End Enum
        Public Enum ResultIndex
            iEdgeCount
            iArea
            iResultFlag
        End Enum



#Region "Vision Specific Methods"

        ''' <summary>
        ''' InspectionResult is written only on failure, so the caller must preset it to 0. Any flag
        ''' in the low 16 bits becomes the result and sets the actual value to 0. For EDGE_COUNT the
        ''' limits are inclusive: with a minimum of 3 and a maximum of 5, a count of 5 passes and a
        ''' count of 6 gives -1. Type NONE leaves the result untouched.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            'Test to see if the currently measured values are within
            ' preset range. If not all results
            Try
                Dim iResult As Integer

                sIns(2) = 0.0!

                If ((clearGrip.iResultFlags And &HFFFF) = 0) Then
                Else
                    sIns(2) = 0.0!
                    InspectionResult = clearGrip.iResultFlags And &HFFFF
                    GoTo InspectionEnd
                End If

                Select Case iIns(0)
                    Case CGInspectType.EDGE_COUNT
                        iResult = clearGrip.iEdgeCount
                        sIns(2) = iResult
                        If iResult < InspectMin Or iResult > InspectMax Then
                            InspectionResult = -1
                        End If
                End Select
InspectionEnd:
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        ''' <summary>
        ''' The buffer upper bound is width times height, which gives one spare byte. For a 640 by
        ''' 480 frame that is 307201 bytes.
        ''' </summary>
        Private Sub SetToolMask()
            Dim tempMask(VsGlobal.vsFrameWidth * VsGlobal.vsFrameHeight) As Byte
            Dim tempRect, tempMaskRect As vbVsToolRect
            Dim tempOverallImage As vbVsImRect, tempInterimImage As vbVsToolRect

            tempRect.dCenter = New Double(1) {}
            tempMaskRect.dCenter = New Double(1) {}

            ' Set the Image Tool Rectangle
            tempRect.dCenter(0) = VsGlobal.vsFrameWidth / 2.0# - 0.5#
            ' The frame rectangle is centered on pixel centers. For a width of 640 the center is
            ' at 319.5, midway between pixels 319 and 320.
            tempRect.dCenter(1) = VsGlobal.vsFrameHeight / 2.0# - 0.5#
            tempRect.dAngle = 0
            tempRect.dWidth = VsGlobal.vsFrameWidth
            tempRect.dHeight = VsGlobal.vsFrameHeight

            ' Set the Mask Tool Rectangle
            tempMaskRect.dCenter(0) = xPos
            tempMaskRect.dCenter(1) = yPos
            ' The mask rectangle is always axis-aligned, so the tool angle does not rotate it.
            tempMaskRect.dAngle = 0
            tempMaskRect.dWidth = sSize(2)
            tempMaskRect.dHeight = sSize(3)

            ' Remove current link, LinkStatus is Disabled
            If clearGrip IsNot Nothing Then clearGrip.Dispose()

            ' The mask rectangle goes through two conversions in order: camera to image pixels,
            ' then image pixels to mask-relative coordinates. Drawing needs the second form.
            tempOverallImage = New vbVsImRect
            tempInterimImage = New vbVsToolRect
            tempInterimImage.dCenter = New Double(1) {}

            ' Create a Mask
            ' Convert the Mask Tool Rectangle into the Image Tool Rectangle, 
            ' as temporary pixel co-ordinates held in the tempOverallImage object. 
            VsGlobal.vsCamI.ConvertRect(CamImage.ConvType.vsCtoI, tempMaskRect, tempOverallImage)

            ' Convert the temporary pixel co-ordinates held in tempOverallImage (above), 
            ' into the Mask Frames Relative Points, as temporary coordinates
            ' held in the tempInterimImage object
            VsGlobal.vsCamMask.ConvertRect(CamImage.ConvType.vsItoR, tempInterimImage, tempOverallImage)

            ' Add a WHITE rectangle to the Mask
            ' (The Mask is black at this point)
            VsGlobal.vsCamMask.DrawRectangle(tempInterimImage, VsIO.GreyLevel.vsWhite, VsIO.RectType.vsFillRect, CamImage.vsProcess.vsDefault, 0)

            ' Query the Vision System to read the Mask Data
            ' Save the current Mask to tempMask
            VsGlobal.vsCamMask.ReadRect(tempRect, True, tempMask)

            ' Setup the new ClearGrip link and set ClearGrips ROI properties
            clearGrip = New ObmeRel.ClearGrip(VsGlobal.vsCamI.oCamImage, tempMask, xPos, yPos)
        End Sub

        ''' <summary>
        ''' Results after the first one (Index above 1) are always drawn with vsDrawAll. Stage
        ''' display follows the show options only when graphics are on or outside run mode.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                Select Case VsGlobal.vsToolOverlay
                    Case VsGlobal.GraphicMode.GraphicAutomatic
                        clearGrip.eDisplayMode = DisplayMode
                        clearGrip.yShowBox = 255
                        clearGrip.iFootPrintShow = 4 'Show the Tool footprint
                        clearGrip.iShowStage = 0
                        If Index > 1 Then clearGrip.eDisplayMode = DisplayMode.vsDrawAll
                    Case VsGlobal.GraphicMode.GraphicOff
                        clearGrip.eDisplayMode = DisplayMode.vsDrawNone
                        clearGrip.yShowBox = 0 'Don't show the mask box
                        clearGrip.iFootPrintShow = 0
                        clearGrip.iShowStage = 0
                    Case VsGlobal.GraphicMode.GraphicOn
                        clearGrip.eDisplayMode = DisplayMode
                        clearGrip.yShowBox = 255 'Set to 0 to not show the mask box
                        clearGrip.iFootPrintShow = 4 'Show the Tool footprint
                        clearGrip.iShowStage = CType(iOpr(iOperate.oShowOptions), ObmeRel.ClearGrip.ShowOptions)
                        If Index > 1 Then clearGrip.eDisplayMode = DisplayMode.vsDrawAll
                End Select
            Else
                clearGrip.eDisplayMode = DisplayMode
                clearGrip.yShowBox = 255 'Set to 0 to not show the mask box
                clearGrip.iFootPrintShow = 4 'Set to 0 to not show the Tool footprint
                clearGrip.iShowStage = CType(iOpr(iOperate.oShowOptions), ObmeRel.ClearGrip.ShowOptions)
                If Index > 1 Then clearGrip.eDisplayMode = DisplayMode.vsDrawAll
            End If
        End Sub

#End Region

    End Class

End Class
