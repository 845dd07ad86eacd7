' Hosts a vision image panel where the tools in a display list are drawn, selected and edited with
' the mouse, and where toolbox items can be dropped. Hovering and MouseDown hit-test the handles
' and bodies of the tools in vsCurrentDisplayList and record the chosen tool, the part that was
' hit and the grab offsets in shared fields. A left-button MouseMove then passes the converted
' point to the rectangular or linear adjust routine, which rewrites the tool's position, size or
' angle before vsDisplayTool redraws every listed tool. VsZoomFactor sets the panel size,
' vsPanel_SizeChanged derives vsFrameScale from that size, and mouse coordinates are divided by
' the scale to read gray values. VsActivateControl has to run first, because it connects the
' display once and creates the Graphics that OnPaint uses for the result frame.
Option Explicit On

Imports System.IO
Imports Logging

Public Class VisionWindow

    ''' <summary>
    ''' InitVision turns on double buffering straight after the designer setup, before the control
    ''' is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Call InitVision()
    End Sub

    '*****************************************************************************
    '* Module/Window specific variables
    '* 
    '*****************************************************************************

    Public fudgeWidth As Integer = 0
    ''' <summary>
    ''' Pixel amounts taken off the zoomed frame size when VsZoomFactor sizes the panel.
    ''' vsPanel_SizeChanged adds fudgeWidth back, so with Zoom 1, a 640-pixel frame and fudgeWidth 8
    ''' the panel is 632 wide and vsFrameScale is (632 + 8) / 640 = 1.
    ''' </summary>
    Public fudgeheight As Integer = 0

    '*****************************************************************************
    '* Public subroutines called by the expecting System
    '* 
    '*****************************************************************************

    Public Sub VsActivateControl(ByVal VisEnvironment As ObmeRel.VisionEnviron)
        ' Connects the display only on the first call. vsEnvInit is set even when ConnectDisplay
        ' returns nonzero and the error box appears, so later calls do not connect again.
        If Not vsEnvInit Then
            If vsEnv.ConnectDisplay(CLng(vsPanel.Handle), vsCamI.oCamImage, vsFrameWidth, vsFrameHeight) <> 0 Then
                MessageBox.Show(vsEnv.ErrorString, "Vision Window Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            vsEnv.Display(vsCamI.oCamImage, 0, -1)
            ' The Graphics created below is the one OnPaint uses to draw the last result frame, so
            ' this must run before a paint that has a positive vsLastDisplayResultX.
            vsEnvInit = True
            'Note:initialized once per vision window component
            'It shouldn't matter which control uses it
            vsGraphics = vsPanel.CreateGraphics()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing, and the connection made in VsActivateControl stays in place.
    ''' </summary>
    Public Sub VsDeactivateControl()
    End Sub

    ' Set the zoom factor for displaying the window in the scroll box
    ' Currently the same zoom factor is used for both X and Y

    Public Sub VsZoomFactor(ByVal Zoom As Single)
        ' Live video is stopped while the panel is resized and is restarted only if it was on when
        ' the call began.
        Dim isOn As Boolean = isLiveVideo
        If isLiveVideo Then
            LiveVideo(False)
        End If
        Me.AutoScrollPosition = New Point(0, 0)
        Try
            vsPanel.BorderStyle = BorderStyle.None
            ' Each side is the zoomed frame size minus the zoomed fudge, with a floor of 10. A
            ' 640x480 frame at Zoom 0.5 with no fudge gives a 320x240 panel, and the size change
            ' raises vsPanel_SizeChanged, which recomputes vsFrameScale.
            vsPanel.Width = CInt(Math.Max((((vsFrameWidth * Zoom) - (fudgeWidth * Zoom))), 10))
            vsPanel.Height = CInt(Math.Max((((vsFrameHeight * Zoom) - (fudgeheight * Zoom))), 10))
        Catch ex As Exception
            ' A failure while sizing is only logged, and live video is still restored below.
            LogFile.WriteLine("VisionWindow.VsZoomFactor: " + ex.Message)
        End Try
        If isOn Then
            LiveVideo(True)
        End If
    End Sub

    '*****************************************************************************
    '* Public events presented by this component
    '* This component should only generate events, not call public
    '* events in other components!!
    '*****************************************************************************
    Public Event VsMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' Raised from vsPanel_DragDrop with the node text (empty for a root node) and the node's Tag
    ''' as the tool type.
    ''' </summary>
    Public Event VsToolDropped(ByVal ToolName As String, ByVal ToolType As Integer, ByVal noPrompt As Boolean)

    ''' <summary>
    ''' Raised after each left-button drag step that has a current tool, once the tools have been
    ''' redrawn.
    ''' </summary>
    Public Event VsModified()

    ''' <summary>
    ''' Raised on every mouse move while live video is off, with the converted point and the gray
    ''' value read at the unscaled image pixel.
    ''' </summary>
    Public Event VsMouseMove(ByRef mousePoint As PointF, ByRef GrayValue As Integer)

    ''' <summary>
    ''' Raised in place of a selection or a drop whenever isLocked is set.
    ''' </summary>
    Public Event VsIsLocked()

    Public Sub VsRefreshVision()
        vsPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Redraws every tool in the display list in edit mode, not only vsTool. vsTool only has to be
    ''' non-null, and live video has to be off.
    ''' </summary>
    Public Sub VsUpdateToolDisplay(ByVal vsTool As FenmeTix.ObmeRelInterface.IVisionTool)
        'create a way to update
        vsDisplayTool(vsTool)
    End Sub

    '*****************************************************************************
    '* Private (Friend) subroutines used in this module
    '* 
    '*****************************************************************************

    'control double redrawing
    Private Sub InitVision()
        ' Double buffering paints the form off-screen first, which cuts flicker from the frequent
        ' repaints while a tool is dragged.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    'vsAdjustRectangularTool
    'Purpose: To set the size of a rectangular tool based on its relative orientation.
    Private Sub vsAdjustRectangularTool(ByRef visionTool As FenmeTix.ObmeRelInterface.IVisionTool, ByVal newPoint As System.Drawing.Point, ByVal isModified As Boolean)
        'find orthogonal x and y
        Dim vsTransMatrix As New Drawing2D.Matrix
        ' Translate to rotation origin
        vsTransMatrix.RotateAt(-vsCurrentTool.angle, New PointF(vsCurrentTool.xPos, vsCurrentTool.yPos), Drawing2D.MatrixOrder.Append)
        ' Integer-point form of the PointF overload below. The cursor is rotated by minus the tool
        ' angle about the tool's centre so that handle distances are measured along the tool's own
        ' axes, and the result stays in whole pixels.
        Dim vsPointF As Point() = {newPoint}
        vsTransMatrix.TransformPoints(vsPointF)

        Dim vsPoint As New Point
        ' We just want the offset, not the distance value
        vsPoint = vsPointF(0)
        ' Main moves the tool by the stored grab offset. In this overload a Left or Up size below
        ' 2 becomes 1.
        Select Case vsObjectSelected
            Case vsShapeType.Main
                vsCurrentTool.xPos = CSng(newPoint.X - vsCurrentXoffset)
                vsCurrentTool.yPos = CSng(newPoint.Y - vsCurrentYoffset)
            Case vsShapeType.Left
                Dim width As Single = ((vsCurrentTool.xPos - vsPoint.X) * 2)
                If width < 2 Then
                    vsCurrentTool.width = 1
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Right
                Dim width As Single = ((vsPoint.X - vsCurrentTool.xPos) * 2)
                If width > vsFrameWidth Then
                    vsCurrentTool.width = 10
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Up
                Dim height As Single = ((vsPoint.Y - vsCurrentTool.yPos) * 2)
                If height < 2 Then
                    vsCurrentTool.height = 1
                Else
                    vsCurrentTool.height = height
                End If
            Case vsShapeType.Down
                Dim height As Single = ((vsCurrentTool.yPos - vsPoint.Y) * 2)
                If height > vsFrameHeight Then
                    vsCurrentTool.height = vsFrameHeight
                Else
                    vsCurrentTool.height = height
                End If
            Case vsShapeType.Angle
                Dim angle As Single
                Dim vsDeltaX As Single = vsCurrentTool.xPos - newPoint.X
                Dim vsDeltaY As Single = vsCurrentTool.yPos - newPoint.Y
                angle = CSng(Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
                If (Not Single.IsNaN(angle)) Then
                    vsCurrentTool.angle = -angle + vsCurrentAngleOffset
                End If
            Case Else
                isModified = False
        End Select
    End Sub

    ''' <summary>
    ''' Works in the tool's own axes: the cursor is rotated by minus the tool angle about (xPos,
    ''' yPos), and a size is twice the rotated point's distance from that centre along the dragged
    ''' handle's axis. For example, a tool at (100,100) with angle 90 and the cursor at (100,130)
    ''' rotates to (130,100), so dragging Right gives a width of (130-100)*2 = 60.
    ''' </summary>
    Private Sub vsAdjustRectangularTool(ByRef visionTool As FenmeTix.ObmeRelInterface.IVisionTool, ByVal newPoint As System.Drawing.PointF, ByVal isModified As Boolean)
        'find orthogonal x and y
        Dim vsTransMatrix As New Drawing2D.Matrix
        ' Translate to rotation origin
        vsTransMatrix.RotateAt(-vsCurrentTool.angle, New PointF(vsCurrentTool.xPos, vsCurrentTool.yPos), Drawing2D.MatrixOrder.Append)
        Dim vsPointF As PointF() = {newPoint}
        vsTransMatrix.TransformPoints(vsPointF)
        ' Every size has a lower limit of the handle size. Dragging Left past the centre, for
        ' example, produces a negative width, which is replaced by this value.
        Dim val As Single = getHandleSize()
        Dim vsPoint As New PointF
        ' We just want the offset, not the distance value
        vsPoint = vsPointF(0)
        Select Case vsObjectSelected
            Case vsShapeType.Main
                ' The offset for Main is set in vsPanel_MouseDown from an unrotated point, so the
                ' unrotated cursor is used here as well, which keeps the grabbed spot under the
                ' cursor.
                vsCurrentTool.xPos = CSng(newPoint.X - vsCurrentXoffset)
                vsCurrentTool.yPos = CSng(newPoint.Y - vsCurrentYoffset)
            Case vsShapeType.Left
                Dim width As Single = ((vsCurrentTool.xPos - vsPoint.X) * 2)
                If width < val Then
                    vsCurrentTool.width = val
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Right
                Dim width As Single = ((vsPoint.X - vsCurrentTool.xPos) * 2)
                If width < val Then
                    vsCurrentTool.width = val
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Up
                Dim height As Single = ((vsPoint.Y - vsCurrentTool.yPos) * 2)
                If height < val Then
                    vsCurrentTool.height = val
                Else
                    vsCurrentTool.height = height
                End If
            Case vsShapeType.Down
                Dim height As Single = ((vsCurrentTool.yPos - vsPoint.Y) * 2)
                If height < val Then
                    vsCurrentTool.height = val
                Else
                    vsCurrentTool.height = height
                End If
            Case vsShapeType.Angle
                Dim angle As Single
                Dim vsDeltaX As Single = vsCurrentTool.xPos - newPoint.X
                Dim vsDeltaY As Single = vsCurrentTool.yPos - newPoint.Y
                ' Atan2 of the centre minus the cursor gives 0 degrees with the cursor straight
                ' above the centre and -90 with it to the right, so the negated value increases
                ' clockwise on screen. Adding vsCurrentAngleOffset makes the rotation continue
                ' from where the handle was grabbed rather than jump.
                angle = CSng(Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
                ' Atan2 returns NaN only for NaN input, and in that case the angle keeps its old
                ' value.
                If (Not Single.IsNaN(angle)) Then
                    vsCurrentTool.angle = -angle + vsCurrentAngleOffset
                End If
            Case Else
                isModified = False
        End Select
    End Sub

    'vsAdjustLinearTool
    'Purpose: to set the length of a Linear tool based on its relative orientation
    Private Sub vsAdjustLinearTool(ByRef visionTool As FenmeTix.ObmeRelInterface.IVisionTool, ByVal newPoint As System.Drawing.Point, ByVal isModified As Boolean)
        'find orthogonal x and y
        Dim vsTransMatrix As New Drawing2D.Matrix

        ' Translate to rotation origin
        vsTransMatrix.RotateAt(-vsCurrentTool.angle, New PointF(vsCurrentTool.xPos, vsCurrentTool.yPos), Drawing2D.MatrixOrder.Append)
        Dim vsPointF As Point() = {newPoint}
        vsTransMatrix.TransformPoints(vsPointF)

        Dim vsPoint As New Point
        ' We just want the offset, not the distance value
        vsPoint = vsPointF(0)

        ' reset the matrix so we can use it next time
        vsTransMatrix.Reset()

        ' Linear tools respond only to the body, the Left handle and the angle handle. Here the
        ' Left width is at least 10.
        Select Case vsObjectSelected
            Case vsShapeType.Main
                vsCurrentTool.xPos = CSng(newPoint.X - vsCurrentXoffset)
                vsCurrentTool.yPos = CSng(newPoint.Y - vsCurrentYoffset)
            Case vsShapeType.Left
                Dim width As Single = ((vsCurrentTool.xPos - vsPoint.X) * 2)
                If width < 10 Then
                    vsCurrentTool.width = 10
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Angle
                Dim angle As Single
                Dim vsDeltaX As Single = vsCurrentTool.xPos - newPoint.X
                Dim vsDeltaY As Single = vsCurrentTool.yPos - newPoint.Y
                angle = CSng(Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
                If (Not Single.IsNaN(angle)) Then
                    vsCurrentTool.angle = -angle + vsCurrentAngleOffset
                End If
            Case Else
                isModified = False
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same rotation as the rectangular variant, but only the length along the tool's x
    ''' axis (width) can be dragged, through the Left handle, with the handle size as its floor. A
    ''' tool centred at x 50 with the rotated cursor at x 20 gets width (50-20)*2 = 60.
    ''' </summary>
    Private Sub vsAdjustLinearTool(ByRef visionTool As FenmeTix.ObmeRelInterface.IVisionTool, ByVal newPoint As System.Drawing.PointF, ByVal isModified As Boolean)
        'find orthogonal x and y
        Dim vsTransMatrix As New Drawing2D.Matrix

        ' Translate to rotation origin
        vsTransMatrix.RotateAt(-vsCurrentTool.angle, New PointF(vsCurrentTool.xPos, vsCurrentTool.yPos), Drawing2D.MatrixOrder.Append)
        Dim vsPointF As PointF() = {newPoint}
        vsTransMatrix.TransformPoints(vsPointF)

        Dim vsPoint As New PointF
        ' We just want the offset, not the distance value
        vsPoint = vsPointF(0)

        vsTransMatrix.Reset()

        Dim val As Single = getHandleSize()

        Select Case vsObjectSelected
            Case vsShapeType.Main
                vsCurrentTool.xPos = CSng(newPoint.X - vsCurrentXoffset)
                vsCurrentTool.yPos = CSng(newPoint.Y - vsCurrentYoffset)
            Case vsShapeType.Left
                Dim width As Single = ((vsCurrentTool.xPos - vsPoint.X) * 2)
                If width < val Then
                    vsCurrentTool.width = val
                Else
                    vsCurrentTool.width = width
                End If
            Case vsShapeType.Angle
                Dim angle As Single
                Dim vsDeltaX As Single = vsCurrentTool.xPos - newPoint.X
                Dim vsDeltaY As Single = vsCurrentTool.yPos - newPoint.Y
                angle = CSng(Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
                If (Not Single.IsNaN(angle)) Then
                    vsCurrentTool.angle = -angle + vsCurrentAngleOffset
                End If
            Case Else
                isModified = False
        End Select
    End Sub

    ''' <summary>
    ''' Does up to three things in turn. A left-button drag reshapes the current tool. A move with
    ''' no button hit-tests the display list to choose the cursor. With live video off, every move
    ''' reports the gray value under the cursor.
    ''' </summary>
    Private Sub vsPanel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vsPanel.MouseMove
        If e.Button = MouseButtons.Left Then
            ' A drag that began off every tool leaves vsCurrentTool empty, so nothing is edited.
            If vsCurrentTool Is Nothing Then
                Exit Sub
            End If
            Dim vsPoint As New PointF
            vsPoint = PCtoVisionF(e.X, e.Y)
            ' Modified goes to the adjust routines ByVal and stays True here, so VsModified is
            ' raised on every drag step that has a current tool.
            Dim Modified As Boolean = True
            Select Case vsCurrentTool.toolShape
                Case ObmeRelInterface.Shape.Rectangle
                    vsAdjustRectangularTool(vsCurrentTool, vsPoint, Modified)
                Case ObmeRelInterface.Shape.Line
                    vsAdjustLinearTool(vsCurrentTool, vsPoint, Modified)
                Case ObmeRelInterface.Shape.None
                Case Else
            End Select
            vsDisplayTool(vsCurrentTool)
            If Modified Then
                RaiseEvent VsModified()
                Modified = Not Modified
            End If
        ElseIf e.Button = MouseButtons.None Then


            Dim vsPoint As New PointF
            vsPoint = PCtoVisionF(e.X, e.Y)
            'Find which tool is selected this time
            Dim vsTool As FenmeTix.ObmeRelInterface.IVisionTool
            Dim isFound As Boolean
            If Not vsCurrentDisplayList Is Nothing Then
                isFound = False
                ' The offset routines set vsCurrentTool, vsObjectSelected and the offsets whenever
                ' a handle is under the cursor, so hovering also changes the selection a later
                ' drag uses. The loop stops at the first tool whose handle matches.
                For Each vsTool In vsCurrentDisplayList
                    Select Case vsTool.toolShape
                        Case ObmeRelInterface.Shape.Rectangle
                            vsSetRectangleToolOffset(vsTool, vsPoint, isFound)

                        Case ObmeRelInterface.Shape.Line
                            vsSetLinearToolOffset(vsTool, vsPoint, isFound)
                    End Select
                    If isFound Then Exit For
                Next
                If isFound Then
                    'Find out which shape 
                    Me.Cursor = Cursors.Hand

                Else
                    If Not isFound Then
                        Dim ImageSize As Integer = vsFrameWidth * vsFrameHeight
                        ' When no handle is hit, each tool body is tested in its own rotated
                        ' frame. The first tool that contains the point gives the move cursor, and
                        ' otherwise the default cursor comes back. A body hit while hovering does
                        ' not change the selection.
                        For Each vsTool In vsCurrentDisplayList
                            Dim m As New Drawing2D.Matrix()
                            ' Translate to rotation origin
                            m.RotateAt(-vsTool.angle, New PointF(vsTool.xPos, vsTool.yPos), Drawing2D.MatrixOrder.Append)
                            Dim rp As PointF() = {vsPoint}
                            m.TransformPoints(rp)
                            ' reset the matrix so we can use it next time
                            m.Reset()
                            If vsTool.Contains(rp(0)) Then
                                isFound = True
                                Me.Cursor = Cursors.SizeAll
                                Exit For
                            End If
                        Next
                        If Not isFound Then
                            Me.Cursor = Cursors.Default
                        End If
                    End If
                End If
            End If
        End If
        ' This runs for every button state, including during a drag.
        If Not isLiveVideo Then
            Dim grayV As Integer
            ' The panel position is divided by vsFrameScale to reach the image pixel. At scale 2,
            ' e.X = 101 gives 50.5, which CInt rounds to even as 50.
            grayV = vsCamI.ReadPoint(CInt(e.X / vsFrameScale), CInt(e.Y / vsFrameScale))
            Dim vsPoint As New PointF
            vsPoint = PCtoVisionF(e.X, e.Y)
            RaiseEvent VsMouseMove(vsPoint, grayV)
        End If
    End Sub

    'vsSetRectangularToolOffset
    ' Determines which part of the shape has been selected
    Private Sub vsSetRectangleToolOffset(ByVal vTool As ObmeRelInterface.IVisionTool, ByVal vcPoint As PointF, ByRef isFound As Boolean)
        If vTool.toolShape = ObmeRelInterface.Shape.None Then
            Exit Sub
        End If
        ' Handles are tested against the cursor rotated into the tool's unrotated frame, in the
        ' order top, bottom, left, right, angle. The first handle that contains the point wins for
        ' this tool, and only the offset along that handle's axis is stored.
        Dim m As New Drawing2D.Matrix()
        ' Translate to rotation origin
        m.RotateAt(-vTool.angle, New PointF(vTool.xPos, vTool.yPos), Drawing2D.MatrixOrder.Append)
        Dim rp As PointF() = {vcPoint}
        m.TransformPoints(rp)

        Dim vcPointConverted As New PointF
        ' We just want the offset, not the distance value
        vcPointConverted = rp(0)
     
        If vTool.HandleTop.Contains(vcPointConverted) Then
            vsCurrentYoffset = vcPointConverted.Y - vTool.yPos
            vsCurrentHeight = vTool.height
            vsObjectSelected = vsShapeType.Up
            vsCurrentTool = vTool
            isFound = True
        ElseIf vTool.HandleBottom.Contains(vcPointConverted) Then
            vsCurrentYoffset = vcPointConverted.Y - vTool.yPos
            vsCurrentHeight = vTool.height
            vsObjectSelected = vsShapeType.Down
            vsCurrentTool = vTool
            isFound = True
        ElseIf vTool.HandleLeft.Contains(vcPointConverted) Then
            vsCurrentXoffset = vcPointConverted.X - vTool.xPos
            vsCurrentWidth = vTool.width
            vsObjectSelected = vsShapeType.Left
            vsCurrentTool = vTool
            isFound = True
        ElseIf vTool.HandleRight.Contains(vcPointConverted) Then
            vsCurrentXoffset = vcPointConverted.X - vTool.xPos
            vsCurrentWidth = vTool.width
            vsObjectSelected = vsShapeType.Right
            vsCurrentTool = vTool
            isFound = True
        ElseIf vTool.HandleAngle.Contains(vcPointConverted) Then
            vsCurrentXoffset = vcPointConverted.X - vTool.xPos
            vsCurrentWidth = vTool.width
            vsObjectSelected = vsShapeType.Angle
            vsCurrentTool = vTool
            'hijack the angle portion to get the offset
            Dim vsDeltaX As Single = vsCurrentTool.xPos - vcPoint.X
            Dim vsDeltaY As Single = vsCurrentTool.yPos - vcPoint.Y
            ' The offset is the current angle plus the cursor's Atan2 angle, so the adjust
            ' routine's -Atan2 + offset begins equal to the tool angle and then changes only by
            ' how far the cursor turns. A tool at 30 grabbed at 10 degrees gives 40, and moving to
            ' -20 degrees sets the angle to 20 + 40 = 60.
            vsCurrentAngleOffset = (vsCurrentTool.angle + Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
            isFound = True
        End If
    End Sub

    'vsSetLinearToolOffset
    'Purpose: todetermine which part of the linear tool has been selected.
    Private Sub vsSetLinearToolOffset(ByRef vTool As ObmeRelInterface.IVisionTool, ByVal vcPoint As PointF, ByRef isFound As Boolean)
        Dim m As New Drawing2D.Matrix()

        ' Translate to rotation origin
        m.RotateAt(-vTool.angle, New PointF(vTool.xPos, vTool.yPos), Drawing2D.MatrixOrder.Append)
        Dim rp As PointF() = {vcPoint}
        m.TransformPoints(rp)

        m.Reset()
        Dim vcPointConverted As New PointF
        ' We just want the offset, not the distance value
        vcPointConverted = rp(0)

        ' A linear tool has only the Left handle and the angle handle, checked in that order.
        ' isFound is set to True here and never cleared.
        If vTool.HandleLeft.Contains(vcPointConverted) Then
            vsCurrentXoffset = vcPointConverted.X - vTool.xPos
            vsCurrentWidth = vTool.width
            vsObjectSelected = vsShapeType.Left
            vsCurrentTool = vTool
            isFound = True
        ElseIf vTool.HandleAngle.Contains(vcPointConverted) Then
            vsCurrentXoffset = vcPointConverted.X - vTool.xPos
            vsCurrentWidth = vTool.width
            vsObjectSelected = vsShapeType.Angle
            vsCurrentTool = vTool
            'hijack the angle portion to get the offset
            Dim vsDeltaX As Single = vsCurrentTool.xPos - vcPoint.X
            Dim vsDeltaY As Single = vsCurrentTool.yPos - vcPoint.Y
            vsCurrentAngleOffset = (vsCurrentTool.angle + Math.Atan2(vsDeltaX, vsDeltaY) * (180 / Math.PI))
            isFound = True
        End If
    End Sub

#Region " Moved from ObmeRel_Events "

    ''' <summary>
    ''' A left-button press picks the tool to edit: first any tool's handle, and if no handle is
    ''' hit, the smallest tool whose body contains the point. A locked window only raises
    ''' VsIsLocked.
    ''' </summary>
    Private Sub vsPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vsPanel.MouseDown


        ' Find out which shape the mouse is depressed over.
        'If it is left mouse button then it will handle the drawing process
        'If it is not (LEFT) then the PopupMenu has already been shown and we don't want to
        'handle the drawing process
        Dim isFound As Boolean = False
        ' Only the left button selects. Other buttons do nothing here.
        If e.Button = MouseButtons.Left Then

            If isLocked Then
                RaiseEvent VsIsLocked()
            Else
                'first, locate which shape it is

                'Find which tool is selected this time
                Dim vsTool As FenmeTix.ObmeRelInterface.IVisionTool


                Dim vsPoint As New PointF
                vsPoint = PCtoVisionF(e.X, e.Y)
                If Not vsCurrentDisplayList Is Nothing Then
                    vsTool = Nothing
                    ' The loop does not stop at a match, so when the handles of several tools
                    ' contain the point, the last such tool in the list sets the selection.
                    For Each vsTool In vsCurrentDisplayList
                        Select Case vsTool.toolShape
                            Case ObmeRelInterface.Shape.Rectangle
                                vsSetRectangleToolOffset(vsTool, vsPoint, isFound)

                            Case ObmeRelInterface.Shape.Line
                                vsSetLinearToolOffset(vsTool, vsPoint, isFound)
                        End Select
                    Next
                    If vsTool Is Nothing Then Exit Sub
                    'begin check linear part when the handles are not selected


                    'The smaller the TA one is, the first we check in the for loop
                    'when we return the object, we like the Toolset tool
                    'The reason is that the vision tool is added by the Toolset.

                    'By default it is taenv.imagewidth*taenv.imageheigth, 
                    'It has to be in the loop since it will change everytime

                    Dim dimInch() As Double = New Double(1) {1, 1}
                    Dim dimPixel() As Double = New Double(1) {}
                    ' MMPerPixel fills dimPixel from dimInch, and the product of the two converted
                    ' frame sides is the starting area limit. A tool is picked by its body only if
                    ' its width*height is below that limit.
                    vsCamI.MMPerPixel(dimInch, dimPixel)
                    Dim taPix As Integer = CInt(Math.Abs(dimPixel(0) * vsFrameWidth * (dimPixel(1) * vsFrameHeight)))

                
                    If Not isFound Then

                        ' Among the tools whose body contains the point, the one with the smallest
                        ' width*height wins, whatever its position in the list. With areas of 5000
                        ' and 600, both under the limit, the 600 tool is chosen.
                        For Each vsTool In vsCurrentDisplayList

                            Dim m As New Drawing2D.Matrix()
                            ' Translate to rotation origin
                            m.RotateAt(-vsTool.angle, New PointF(vsTool.xPos, vsTool.yPos), Drawing2D.MatrixOrder.Append)
                            Dim rp As PointF() = {vsPoint}
                            m.TransformPoints(rp)
                            If vsTool.Contains(rp(0)) Then
                                'check if the new ta is smaller then the current ta
                                Dim newta As Integer = CInt(vsTool.width * vsTool.height)
                                If newta < taPix Then
                                    taPix = newta
                                 
                                    Dim vsPointTemp As PointF = PCtoVision(e.X, e.Y)
                                    ' The body offsets come from PCtoVision in unrotated
                                    ' coordinates, and Main dragging subtracts them from the
                                    ' unrotated cursor.
                                    vsCurrentXoffset = vsPointTemp.X - vsTool.xPos
                                    vsCurrentYoffset = vsPointTemp.Y - vsTool.yPos
                                    vsObjectSelected = vsShapeType.Main
                                    vsCurrentTool = vsTool
                                    isFound = True
                                End If
                            End If
                        Next
                        'erase graphics in case a different shape was chosen.
                        If isFound Then
                            ' Tool graphics are erased first so that a previously selected shape
                            ' does not keep its edit drawing.
                            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                            vsDisplayTool(vsCurrentTool)
                        End If
                    End If
                Else
                    Exit Sub
                End If

                ' Clicking on empty space clears the selection and leaves the tools themselves
                ' unchanged.
                If Not isFound Then
                    'maintain tool info but unselect
                    vsCurrentTool = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub vsPanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsPanel.SizeChanged
        vsPanel.Location = New Point(10, 10)
        ' vsFrameScale maps panel pixels to image pixels for the gray-value readout. Adding
        ' fudgeWidth back cancels the amount VsZoomFactor took off.
        vsFrameScale = (vsPanel.Width + fudgeWidth) / vsFrameWidth
        If vsCurrentTool Is Nothing Then
            Exit Sub
        Else
            Me.vsPanel.Refresh()
            ' DoEvents lets pending paint messages run so the current tool's edit drawing lands on
            ' top of the repainted image. Other queued handlers may also run at this point, and one
            ' may leave no current tool.
            Application.DoEvents()
            If vsCurrentTool IsNot Nothing Then vsCurrentTool.Draw(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode, False)
        End If
    End Sub

#End Region

    'vsDisplayTool
    'Purpose: This function displays the current tool and all related tools
    Private Sub vsDisplayTool(ByVal vsTool As Object, Optional ByVal HandlesOnly As Boolean = False)
        ' Nothing is drawn when there is no tool or when live video is on, because live frames
        ' only get the LIVE label.
        If vsTool Is Nothing Then Exit Sub
        If isLiveVideo Then Exit Sub
        Try

            ' A value that does not implement IVisionTool fails this CType, and the outer Catch
            ' shows it in a message box with its stack trace.
            Dim vcTool As FenmeTix.ObmeRelInterface.IVisionTool = CType(vsTool, FenmeTix.ObmeRelInterface.IVisionTool)
            If vcTool Is Nothing Then
                Exit Sub
            Else
                'refresh without erasing screen
                Me.vsPanel.Refresh()

                Dim vsTempTool As FenmeTix.ObmeRelInterface.IVisionTool
                Try
                    'check this after we refreshed the screen
                    For Each vsTempTool In vsCurrentDisplayList
                        ' Every tool in the display list has its links cleared and is redrawn in
                        ' edit mode after the refresh, so the tool passed in only decides whether
                        ' any drawing happens.
                        If vsTempTool Is vcTool Then
                            vsTempTool.ClearLinks(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode)
                            vsTempTool.Draw(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode, HandlesOnly)
                        Else
                            vsTempTool.ClearLinks(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode)
                            vsTempTool.Draw(FenmeTix.ObmeRelInterface.OperationMode.VsEditMode, HandlesOnly)
                        End If
                    Next
                    Exit Sub
                Catch ex As Exception
                    ' Errors raised while drawing the list are only written to the console.
                    Console.WriteLine(ex.Message)
                End Try
            End If
        Catch e As Exception
            MessageBox.Show((e.Message + (vbCrLf + e.StackTrace)), "Display Tool Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region " Moved from ObmeRel_Events "

    Private Sub vsPanel_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles vsPanel.DragOver

        ' Only data offered in the vsToolBoxItem format gets the copy effect. Any other data
        ' leaves Effect unchanged.
        If e.Data.GetDataPresent("vsToolBoxItem", False) Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    Private Sub vsPanel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles vsPanel.DragDrop
        If e.Data.GetDataPresent("vsToolBoxItem", False) Then
            If isLocked Then
                RaiseEvent VsIsLocked()
            Else
                
                ' The dropped data is expected to be a TreeNode whose Tag holds the tool type.
                Dim ToolNode As TreeNode = CType(e.Data.GetData("vsToolBoxItem"), TreeNode)
                'New Tool ToolName on the Toolbar
                'ToolName is Full Path
                Dim vsToolType As ObmeRelInterface.ToolType = CType(ToolNode.Tag, ObmeRelInterface.ToolType)
                'even if the full name is the same the last part may not be the same
                Dim ToolPath As String = ""
                ' A root node sends an empty tool path, and a child node sends its own Text rather
                ' than a full path.
                If ToolNode.Parent Is Nothing Then
                    ToolPath = ""
                Else
                    ToolPath = ToolNode.Text
                End If
                ' noPrompt is always False for a drop.
                RaiseEvent VsToolDropped(ToolPath, CInt(ToolNode.Tag), False)
            End If
        End If
    End Sub

    Private Sub vsPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vsPanel.MouseUp
        ' Passes the panel event straight through. No selection state changes here.
        RaiseEvent VsMouseUp(sender, e)
    End Sub

#End Region

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Dim xoffset As Integer = 2
        Dim yoffset As Integer = 2
        If Me.Height > vsFrameHeight Then
            yoffset = CInt((Me.Height - vsFrameHeight) / 2)
        End If
        If Me.Width > vsFrameWidth Then
            xoffset = CInt((Me.Width - vsFrameWidth) / 2)
        End If
        ' The panel stays at (10,10), the same place vsPanel_SizeChanged puts it.
        vsPanel.Location = New Point(10, 10)
    End Sub

    Private Sub vsPanel_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsPanel.LocationChanged
        ' Moving the panel refreshes it and redraws the tools. vsDisplayTool returns at once when
        ' there is no current tool.
        vsDisplayTool(vsCurrentTool)
    End Sub

    Private Sub vsDisplayLive()
        Dim defaultColor As Color = Color.LightBlue
        Dim vsGProperty As Graphics = vsPanel.CreateGraphics
        ' An alpha of 200 out of 255 makes the LIVE label slightly see-through over the video. A
        ' new Graphics, font and brush are created on every call.
        Dim DrawColor As Color = Color.FromArgb(200, defaultColor.R, defaultColor.G, defaultColor.B)
        vsGProperty.DrawString("LIVE", _
                                          New Font("Courier New", 20), _
                                          New SolidBrush(DrawColor), _
                                          New PointF(10, 10))
    End Sub

    'OnPaint
    'Purpose: Handling Paint events.
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' While vsToolBusy is set, or while live video is on, paint returns early. That also skips
        ' the result frame and leaves the overlay flag set for a later paint.
        If vsToolBusy Then
            Exit Sub
        Else
            If isLiveVideo Then
                vsDisplayLive()
                Exit Sub
            End If
            ' Updating the panel first lets its pending paint finish before results or tools are
            ' drawn over it.
            Me.vsPanel.Update()
            Dim vsToolbar As ObmeRelInterface.IVisionTool
            Dim resultsDrawn As Boolean = False
            If vsProcessOverlayFlag Then
                ' Process names are compared without regard to case. The first matching process
                ' that has a tool list draws its run-mode results, and a match with no list lets
                ' the search go on.
                For Each vsTempProcess As VsProcess In vsProcessList
                    'force lower case for string compare
                    Dim templist As String = (vsTempProcess.ProcessName).ToLower
                    Dim filename As String = (vsProcessOverlayName).ToLower

                    If templist = filename Then
                        If vsTempProcess.VisionToolList Is Nothing Then
                        Else
                            For Each vsToolbar In vsTempProcess.VisionToolList
                                vsToolbar.DrawResults(ObmeRelInterface.OperationMode.VsRunMode)
                            Next
                            resultsDrawn = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If Not resultsDrawn Then
                ' vsOnPaintBusy alternates. One paint without results redraws the tool handles and
                ' sets the flag, and the next paint only clears it and returns early, skipping the
                ' frame and the flag reset below.
                If vsOnPaintBusy Then
                    vsOnPaintBusy = False
                    Exit Sub
                Else
                    vsOnPaintBusy = True
                    Me.vsDisplayTool(vsCurrentTool, True)
                End If
            End If
        End If
        ' The last result frame is drawn through the vsGraphics created in VsActivateControl, and
        ' only when its X is positive.
        If vsLastDisplayResultX > 0 Then
            Dim draw As New VsDraw
            draw.Frame(vsGraphics, vsLastDisplayResultX, vsLastDisplayResultY, vsLastDisplayResultAngle, Color.Blue)
        End If
        'clear process overlay flag
        vsProcessOverlayName = ""
        ' This paint consumes the overlay request, so results appear again only after the flag is
        ' set once more.
        vsProcessOverlayFlag = False
    End Sub

End Class
