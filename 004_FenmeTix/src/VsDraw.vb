' Draws measurement overlays onto a GDI+ Graphics from positions given in the camera's world
' units: crossing lines, an X mark, rotated rectangles with coloured or arrowed edges, circles,
' point marks, a rotated segment, an axis frame and text labels. Line, Cross, Rectangle,
' FindPoint, MidLine and the Frame arrows take a centre, an angle in degrees and sizes, and find
' endpoints with cos and sin. They pass each point through vsCamI.MMToPixel, add a half-pixel
' offset and multiply by VsFrameScale before drawing. The other shapes rotate points with a
' Drawing2D.Matrix and map them with VisionToPC. GetBufferArea turns the frame's pixel size into
' world size, which Line and Frame use to size their strokes, and vsCamI, VsFrameScale,
' VsFrameWidth, VsFrameHeight and VisionToPC come from outside the class. Frame and the label
' methods overwrite eGraphic.Transform to rotate text and then reset it to identity, so a
' transform the caller had set does not survive these calls.
Imports ObmeRel

''' <summary>
''' Holds no fields of its own. Each method works only from its arguments and the shared camera and
''' scale values, so the methods can be called in any order on any Graphics.
''' </summary>
Public Class VsDraw
    ' ========================================================================================================
    '   ObmeRel Coordinate has (0,0) at left top of the image template and move down for positive Y value
    '   like raster graphic in computer. This is the opposite of graphics that have (0, 0)
    '   at the center and move up for positive Y value.
    ' ========================================================================================================

    ' Draw a line for given angle and North point at clockwise from 0 to 180 degree next camera angle.
    ' Draw a second line at 90 degree to the first line.
    Sub Line(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, _
             ByVal Angle As Single, ByVal LineColor As Color)
        ' Line draws two perpendicular segments crossing at (X, Y). The first runs along Angle
        ' with a half-length of dMMw, the world width of the whole frame, so it reaches across the
        ' view from any centre. The second runs along Angle + 90 with a fixed half-length of 5
        ' world units.
        Dim dWorldUnit(,), dWorldCenter(), dxy(), dPoint() As Double
        Dim dMMw, D1, D2, o1ptx, o1pty, o2ptx, o2pty As Single
        Dim theta As Double

        Dim m_LineScaleFactor As Double
        Dim m_BufferPixelArea As Single
        ' GetBufferArea puts the frame's world width into dMMw and its height into
        ' m_BufferPixelArea, which goes no further here.
        GetBufferArea(vsCamI, dMMw, m_BufferPixelArea)
        ReDim dWorldCenter(1), dWorldUnit(1, 1), dxy(1), dPoint(1)

        ' Converts degrees to radians. For example, Angle 90 gives theta = pi/2, cos 0 and sin 1,
        ' so the two endpoints below become (X, Y + dMMw) and (X, Y - dMMw), a segment parallel to
        ' the Y axis.
        theta = (Angle + 0) * Math.PI / 180.0F  ' 0 - 180 degree, 360 not possible

        ' *** Calculation for first line segment angle
        dxy(0) = X + (dMMw * Math.Cos(theta))
        dxy(1) = (Y + (dMMw * Math.Sin(theta)))
        ' pixel value calculation
        vsCamI.MMToPixel(dxy, dxy)
        ' MMToPixel writes back into the same array it reads, and the 0.5 added here moves the
        ' result to the pixel centre.
        dxy(0) += 0.5
        dxy(1) += 0.5

        dPoint(0) = X - (dMMw * Math.Cos(theta))
        dPoint(1) = (Y - (dMMw * Math.Sin(theta)))
        vsCamI.MMToPixel(dPoint, dPoint)
        dPoint(0) += 0.5
        dPoint(1) += 0.5

        ' The first segment takes a further +0.5 in X and -0.5 in Y before scaling. A converted
        ' point of (100, 200) becomes (100.5, 200.5) and then draws at (101, 200) times
        ' VsFrameScale, while the second segment below keeps only the single 0.5.
        D1 = (dxy(0) + 0.5) * VsFrameScale
        D2 = (dxy(1) - 0.5) * VsFrameScale
        o1ptx = (dPoint(0) + 0.5) * VsFrameScale
        o1pty = (dPoint(1) - 0.5) * VsFrameScale
        ' A new pen is created and disposed for each segment, so the method holds no GDI+ object
        ' after it returns.
        Using linePen As New Pen(LineColor)
            eGraphic.DrawLine(linePen, D1, D2, o1ptx, o1pty)
        End Using

        ' *** Calculation for second line segment angle
        theta = (Angle + 90) * Math.PI / 180.0F  ' 90 - 180 + degree

        ' The perpendicular stroke always spans 10 world units whatever the frame size. With Angle
        ' 0, theta is pi/2 and the endpoints are (X, Y + 5) and (X, Y - 5).
        dxy(0) = X + (5 * Math.Cos(theta))
        dxy(1) = (Y + (5 * Math.Sin(theta)))
        vsCamI.MMToPixel(dxy, dxy)
        dxy(0) += 0.5
        dxy(1) += 0.5

        dPoint(0) = X - (5 * Math.Cos(theta))
        dPoint(1) = (Y - (5 * Math.Sin(theta)))
        vsCamI.MMToPixel(dPoint, dPoint)
        dPoint(0) += 0.5
        dPoint(1) += 0.5


        ' Unlike the first segment, no further adjustment is applied here: the pixel point plus
        ' 0.5 is scaled directly.
        D1 = dxy(0) * VsFrameScale
        D2 = dxy(1) * VsFrameScale
        o2ptx = dPoint(0) * VsFrameScale
        o2pty = dPoint(1) * VsFrameScale
        Using linePen As New Pen(LineColor)
            eGraphic.DrawLine(linePen, D1, D2, o2ptx, o2pty)
        End Using
    End Sub

    ''' <summary>
    ''' Cross draws an X of two arms at Angle + 45 and Angle - 45 through (X, Y). The arm length is
    ''' fixed through the camera's unit conversion rather than the frame width.
    ''' </summary>
    Sub Cross(ByVal eGraphic As Graphics, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal LineColor As Color)
        Dim dWorldUnit(), dConvertf() As Double
        Dim dWorldCenter(1) As Double
        Dim theta As Double
        Dim dConvert(1, 1) As Double
        Dim fWidth, fHeight As Single
        Dim index As Integer
        Dim dxy(1), dPoint(1) As Double

        index = 0
        ' theta = 0 To 180, 360 not possible
        theta = (Angle + 45) * Math.PI / 180.0    ' 45 - 225
        ReDim dWorldUnit(1), dConvertf(1)
        dWorldUnit(0) = 1.0
        dWorldUnit(1) = 1.0

        ' Converts a 1-by-1 world unit through PixelPerMM, and only the first component of the
        ' result is used.
        vsCamI.PixelPerMM(dWorldUnit, dConvertf)
        Dim D1, D2 As Single
        ' Width is 5 divided by that first component. If PixelPerMM returns 10, Width is 0.5 and
        ' each arm spans 1 world unit, about 10 pixels. A zero result makes Width infinite.
        Dim Width As Double = 5.0 / dConvertf(0)

        dxy(0) = X + (Width * Math.Cos(theta))
        dxy(1) = (Y + (Width * Math.Sin(theta)))
        vsCamI.MMToPixel(dxy, dxy)
        dxy(0) += 0.5
        dxy(1) += 0.5

        dPoint(0) = X - (Width * Math.Cos(theta))
        dPoint(1) = (Y - (Width * Math.Sin(theta)))
        vsCamI.MMToPixel(dPoint, dPoint)
        dPoint(0) += 0.5
        dPoint(1) += 0.5

        ' fWidth and fHeight are reused as the screen coordinates of the arm's far end, not as a
        ' size.
        D1 = dxy(0) * VsFrameScale
        D2 = dxy(1) * VsFrameScale
        fWidth = dPoint(0) * VsFrameScale
        fHeight = dPoint(1) * VsFrameScale
        Using crossPen As New Pen(LineColor)
            eGraphic.DrawLine(crossPen, D1, D2, fWidth, fHeight)
        End Using

        ' The second arm is 90 degrees from the first, so with Angle 0 its ends are (X +
        ' 0.707·Width, Y - 0.707·Width) and (X - 0.707·Width, Y + 0.707·Width), completing the X.
        theta = (Angle - 45) * Math.PI / 180.0
        dxy(0) = X + (Width * Math.Cos(theta))
        dxy(1) = (Y + (Width * Math.Sin(theta)))
        vsCamI.MMToPixel(dxy, dxy)
        dxy(0) += 0.5
        dxy(1) += 0.5
        dPoint(0) = X - (Width * Math.Cos(theta))
        dPoint(1) = (Y - (Width * Math.Sin(theta)))
        vsCamI.MMToPixel(dPoint, dPoint)
        dPoint(0) += 0.5
        dPoint(1) += 0.5

        D1 = dxy(0) * VsFrameScale
        D2 = dxy(1) * VsFrameScale
        fWidth = dPoint(0) * VsFrameScale
        fHeight = dPoint(1) * VsFrameScale
        Using crossPen As New Pen(LineColor)
            eGraphic.DrawLine(crossPen, D1, D2, fWidth, fHeight)
        End Using
    End Sub

    ' Draw a rectagle drawing with two color pen.
    Sub Rectangle(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, _
                  ByVal Width As Single, ByVal Height As Single, ByVal Angle As Single, _
                  ByVal LineColorX As Color, ByVal LineColorY As Color)
        ' Rectangle builds the four corners of a Width × Height box centred on (X, Y) and turned
        ' by Angle. Corner 1 is (+W/2, +H/2) in the box's own axes, corner 2 is (-W/2, +H/2),
        ' corner 3 is (-W/2, -H/2) and corner 4 is (+W/2, -H/2), so 1-2-3-4 walks round the box.
        Dim fWidth, fHeight As Single
        Dim nLine As Integer
        Dim fVector1(1), fVector2(1), fVector3(1), fVector4(1) As Single
        Dim dWidth(1), theta, theta2 As Double

        theta = (Angle) * Math.PI / 180.0
        theta2 = (Angle + 90) * Math.PI / 180.0
        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        ' Adding 1 to Y here and then subtracting 0.5 from it after the X offset leaves a net +0.5
        ' on both axes. A pixel corner at (100, 200) is therefore drawn at (100.5, 200.5) times
        ' VsFrameScale.
        dWidth(1) += 1
        fVector1(0) = ((dWidth(0) + 0.5D) * VsFrameScale)
        fVector1(1) = ((dWidth(1) - 0.5D) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(1) += 1
        fVector2(0) = ((dWidth(0) + 0.5D) * VsFrameScale)
        fVector2(1) = ((dWidth(1) - 0.5D) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(1) += 1
        fVector3(0) = ((dWidth(0) + 0.5D) * VsFrameScale)
        fVector3(1) = ((dWidth(1) - 0.5D) * VsFrameScale)

        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(1) += 1
        fVector4(0) = ((dWidth(0) + 0.5D) * VsFrameScale)
        fVector4(1) = ((dWidth(1) - 0.5D) * VsFrameScale)

        ' Edges 2-1 and 4-3 run along the Angle direction and get LineColorX. Edges 1-4 and 3-2
        ' run along Angle + 90 and get LineColorY.
        eGraphic.DrawLine(New Pen(LineColorX), fVector2(0), fVector2(1), fVector1(0), fVector1(1))
        eGraphic.DrawLine(New Pen(LineColorY), fVector1(0), fVector1(1), fVector4(0), fVector4(1))
        eGraphic.DrawLine(New Pen(LineColorX), fVector4(0), fVector4(1), fVector3(0), fVector3(1))
        eGraphic.DrawLine(New Pen(LineColorY), fVector3(0), fVector3(1), fVector2(0), fVector2(1))
    End Sub

    ' Draw a circle and avoid to use autoscale for pixel graphic base.
    Sub Circle(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, ByVal Size As Single, ByVal CircleColor As Color)
        ' Circle sizes the circle by converting Size · VsFrameScale through MMToPixel, so the
        ' scale is applied before conversion here rather than after as in the other shapes. The
        ' second input component stays 0.
        Dim dWorldUnit(1), dPixel(1) As Double
        Dim point, point2 As PointF
        Dim pointMatrix(0) As PointF
        Dim m_Matrix As New System.Drawing.Drawing2D.Matrix

        dWorldUnit(0) = Size * VsFrameScale
        vsCamI.MMToPixel(dWorldUnit, dPixel)
        dPixel(1) += 1

        ' VisionToPC supplies the top-left corner of the bounding square, not its centre.
        point = VisionToPC(X, Y, Size, Size)

        Dim rect1 As New RectangleF
        rect1.X = point.X
        rect1.Y = point.Y
        ' Width and height both take the first converted component, so the bounding box is square
        ' and the arc is a circle.
        rect1.Width = dPixel(0)
        rect1.Height = dPixel(0)

        ' A sweep from 0 to 360 degrees closes the arc into a full circle.
        eGraphic.DrawArc(New Pen(CircleColor), rect1, 0.0!, 360)

    End Sub

    Sub FindPoint(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, _
              ByVal Width As Single, ByVal Height As Single, ByVal Angle As Single, _
              ByVal LineColorX As Color, ByVal LineColorY As Color)
        ' FindPoint computes the same four corners as Rectangle, adding 0.5 to both axes after
        ' conversion, which gives the same net offset as Rectangle.
        Dim fVector1(1), fVector2(1), fVector3(1), fVector4(1) As Single
        Dim dWidth(1), theta As Double
        Dim myPen As Pen
        Dim theta2, X2, Y2 As Double

        theta = (Angle) * Math.PI / 180.0
        theta2 = (Angle + 90) * Math.PI / 180.0
        X2 = 0.5
        Y2 = 0.5

        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += X2
        dWidth(1) += Y2

        fVector1(0) = (dWidth(0) * VsFrameScale)
        fVector1(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += X2
        dWidth(1) += Y2

        fVector2(0) = (dWidth(0) * VsFrameScale)
        fVector2(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += X2
        dWidth(1) += Y2

        fVector3(0) = (dWidth(0) * VsFrameScale)
        fVector3(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += X2
        dWidth(1) += Y2

        fVector4(0) = (dWidth(0) * VsFrameScale)
        fVector4(1) = (dWidth(1) * VsFrameScale)

        ' Only the LineColorX pen gets the arrow cap: width 5, height 7, filled.
        myPen = New Pen(LineColorX, 1)
        Using arrowCap As New System.Drawing.Drawing2D.AdjustableArrowCap(5, 7, True)
            myPen.CustomEndCap = arrowCap
        End Using
        Using penY As New Pen(LineColorY)
            ' Both width-direction edges, 2 to 1 and 3 to 4, end at the +W/2 side. Both arrowheads
            ' therefore point along Angle and mark the box's X direction, while the LineColorY
            ' edges stay plain.
            eGraphic.DrawLine(myPen, fVector2(0), fVector2(1), fVector1(0), fVector1(1))
            eGraphic.DrawLine(penY, fVector1(0), fVector1(1), fVector4(0), fVector4(1))

            eGraphic.DrawLine(myPen, fVector3(0), fVector3(1), fVector4(0), fVector4(1))
            eGraphic.DrawLine(penY, fVector3(0), fVector3(1), fVector2(0), fVector2(1))
        End Using
        ' myPen is outside a Using block, so it is released here.
        myPen.Dispose()
    End Sub

    Sub MidLine(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal Angle As Single, _
             ByVal LineColorX As Color, ByVal LineColorY As Color, ByVal LineColorM As Color)
        ' MidLine draws the same rotated box with plain pens and adds a dash-dot centre line along
        ' the Angle + 90 axis, with arrowheads at both ends.
        Dim fVector1(1), fVector2(1), fVector3(1), fVector4(1) As Single
        Dim fVector5(1), fVector1a(1) As Integer
        Dim dWidth(1), theta As Double
        Dim myPen As Pen
        Dim theta2 As Double

        theta = (Angle) * Math.PI / 180.0
        theta2 = (Angle + 90) * Math.PI / 180.0

        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        fVector1(0) = (dWidth(0) * VsFrameScale)
        fVector1(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        fVector2(0) = (dWidth(0) * VsFrameScale)
        fVector2(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X - ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        fVector3(0) = (dWidth(0) * VsFrameScale)
        fVector3(1) = (dWidth(1) * VsFrameScale)

        dWidth(0) = X + ((Width / 2) * Math.Cos(theta)) - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Width / 2) * Math.Sin(theta)) - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        fVector4(0) = (dWidth(0) * VsFrameScale)
        fVector4(1) = (dWidth(1) * VsFrameScale)

        ' (X, Y) shifted by +H/2 along theta2 is the midpoint of edge 1-2. The point built after
        ' it, shifted by -H/2, is the midpoint of edge 3-4, so the centre line joins the middles
        ' of the two width-direction edges.
        dWidth(0) = X + ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y + ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        ' CInt rounds half to even, so 12.5 becomes 12 and 13.5 becomes 14. The centre line's ends
        ' can therefore sit up to half a pixel from the Single-valued box edges.
        fVector5(0) = CInt(dWidth(0) * VsFrameScale)
        fVector5(1) = CInt(dWidth(1) * VsFrameScale)

        dWidth(0) = X - ((Height / 2) * Math.Cos(theta2))
        dWidth(1) = (Y - ((Height / 2) * Math.Sin(theta2)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(0) += 0.5
        dWidth(1) += 0.5

        fVector1a(0) = CInt(dWidth(0) * VsFrameScale)
        fVector1a(1) = CInt(dWidth(1) * VsFrameScale)

        Using penX As New Pen(LineColorX), penY As New Pen(LineColorY)
            eGraphic.DrawLine(penX, fVector2(0), fVector2(1), fVector1(0), fVector1(1))
            eGraphic.DrawLine(penY, fVector1(0), fVector1(1), fVector4(0), fVector4(1))

            eGraphic.DrawLine(penX, fVector3(0), fVector3(1), fVector4(0), fVector4(1))
            eGraphic.DrawLine(penY, fVector3(0), fVector3(1), fVector2(0), fVector2(1))
        End Using

        myPen = New Pen(LineColorM, 1)
        Using arrowCap As New System.Drawing.Drawing2D.AdjustableArrowCap(5, 7, True)
            myPen.CustomEndCap = arrowCap
            ' The same cap is set on both ends, so arrowheads appear at both midpoints.
            myPen.CustomStartCap = arrowCap
        End Using
        myPen.DashStyle = Drawing2D.DashStyle.DashDot
        ' The line runs from the -H/2 midpoint to the +H/2 midpoint and uses the Integer DrawLine
        ' overload.
        eGraphic.DrawLine(myPen, fVector1a(0), fVector1a(1), fVector5(0), fVector5(1))
        myPen.Dispose()
    End Sub


    Sub Dot(ByVal eGraphic As Graphics, ByVal X As Single, ByVal Y As Single, ByVal DotColor As Color)
        Dim fWidth, fHeight As Single
        Dim pointMatrix(0) As PointF
        Dim m_Matrix As New System.Drawing.Drawing2D.Matrix
        Dim FieldWidth, FieldHeight As Single
        Dim Point3 As PointF

        GetBufferArea(vsCamI, FieldWidth, FieldHeight)

        pointMatrix(0).X = X - (2 * (FieldWidth / VsFrameWidth))
        pointMatrix(0).Y = Y + (2 * (FieldWidth / VsFrameWidth))

        ' Dot maps the point with VisionToPC and draws two 2-pixel diagonals around it. The mark
        ' has a fixed screen size and does not follow VsFrameScale or the camera conversion.
        Point3 = VisionToPC(X, Y, 0, 0)
        eGraphic.DrawLine(New Pen(DotColor), Point3.X - 1, Point3.Y - 1, Point3.X + 1, Point3.Y + 1)
        eGraphic.DrawLine(New Pen(DotColor), Point3.X - 1, Point3.Y + 1, Point3.X + 1, Point3.Y - 1)
    End Sub

    ''' <summary>
    ''' LineSegment draws a segment of Length world units starting at (Xstart, Ystart), turned by
    ''' Angle degrees about that start point, with both ends mapped through VisionToPC.
    ''' </summary>
    Sub LineSegment(ByVal eGraphic As Graphics, ByVal Xstart As Single, ByVal Ystart As Single, ByVal Angle As Single, ByVal Length As Single, ByVal LineColor As Color)
        Dim m_Matrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim point, point2 As PointF
        Dim FieldWidth As Single
        Dim FieldHeight As Single
        Dim result As Boolean
        Dim PathNode, PathLoc As Integer

        GetBufferArea(vsCamI, FieldWidth, FieldHeight)
        ' RotateAt uses x' = x·cos - y·sin and y' = x·sin + y·cos about the pivot, so with Y
        ' pointing down a positive Angle turns the segment clockwise on screen.
        m_Matrix.RotateAt(Angle, New System.Drawing.PointF(Xstart, Ystart), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(2)
        pointMatrix(0).X = Xstart
        pointMatrix(0).Y = Ystart
        pointMatrix(1).X = (Xstart + Length)
        pointMatrix(1).Y = Ystart
        ' The start point sits on the pivot and does not move. For a start of (10, 20), Length 5
        ' and Angle 90, the end (15, 20) turns to (10, 25).
        m_Matrix.TransformPoints(pointMatrix)

        point = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        point2 = VisionToPC(pointMatrix(1).X, pointMatrix(1).Y, 0, 0)
        eGraphic.DrawLine(New Pen(LineColor), point.X, point.Y, point2.X, point2.Y)

        ' Reset returns the matrix to identity.
        m_Matrix.Reset()
    End Sub

    ''' <summary>
    ''' Frame draws an axis frame at (X, Y). The X arrow is fieldWidth/6 long along Angle and the Y
    ''' arrow is fieldWidth/8 long along Angle + 90, both sized from the frame width, and each has
    ''' an "X" or "Y" label near its tip.
    ''' </summary>
    Sub Frame(ByVal eGraphic As Graphics, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal LineColor As Color)
        Dim fMatrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim LocaPoint As System.Drawing.PointF
        Dim point, pointY, XPoint As PointF
        Dim fieldWidth, fieldHeight As Single
        Dim vcolor, Vcolor2 As Color
        Dim ArrowPen As Pen
        Dim fPoint(), dWidth(), theta As Double
        Dim fPoint2(), dWidth2(), theta2 As Double
        Dim dConvert(,) As Double
        Dim fVectorX, fVectorY As Single

        GetBufferArea(vsCamI, fieldWidth, fieldHeight)
        ' Matrix works in Single, so the Double X and Y lose precision when they become the pivot
        ' and the PointF coordinates.
        fMatrix.RotateAt(Angle, New PointF(X, Y), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(2)
        pointMatrix(0).X = X ' - frame should be draw at x, y location
        pointMatrix(0).Y = Y
        ' pointMatrix(1) is the X-axis tip and pointMatrix(2) is the Y-axis tip. After mapping,
        ' pointY holds the X tip and XPoint holds the Y tip, the reverse of what their names
        ' suggest.
        pointMatrix(1).X = X + (fieldWidth / 6.0F)
        pointMatrix(1).Y = Y
        pointMatrix(2).X = X
        pointMatrix(2).Y = Y + (fieldWidth / 8.0F)
        fMatrix.TransformPoints(pointMatrix)
        point = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        pointY = VisionToPC(pointMatrix(1).X, pointMatrix(1).Y, 0, 0)
        XPoint = VisionToPC(pointMatrix(2).X, pointMatrix(2).Y, 0, 0)

        Dim cX, cY As Single
        ' Visual Basic names are not case sensitive, so this half-transparent colour (alpha 128)
        ' is the vcolor that ArrowPen uses below.
        Vcolor = Color.FromArgb(128, LineColor.R, LineColor.G, LineColor.B)
        '////  Rotate text angle case for V3.3.2009d.
        Dim rotateTran As New System.Drawing.Drawing2D.Matrix
        ' Turning by -Angle about the X tip rotates the label around its own anchor. Because
        ' eGraphic.Transform is replaced outright, the caller's transform is lost.
        rotateTran.RotateAt(-Angle, pointY, Drawing2D.MatrixOrder.Append)
        eGraphic.Transform = rotateTran
        ' The axis labels are always blue, whatever LineColor is.
        Using labelFont As New System.Drawing.Font("Verdana", 10), labelBrush As New System.Drawing.SolidBrush(Drawing.Color.Blue)
            eGraphic.DrawString("X", labelFont, labelBrush, New PointF(pointY.X, pointY.Y - 8))
        End Using
        ' Resetting to identity is needed before the next label, otherwise its rotation would
        ' compound with this one.
        eGraphic.ResetTransform()
        '////    End of rotate text case for V3.3.2009d.

        '////  For Rotate text angle case for V3.3.2009d.
        rotateTran.Dispose()
        rotateTran = New System.Drawing.Drawing2D.Matrix
        rotateTran.RotateAt(-Angle, XPoint, Drawing2D.MatrixOrder.Append)
        eGraphic.Transform = rotateTran
        Using labelFont As New System.Drawing.Font("Verdana", 10), labelBrush As New System.Drawing.SolidBrush(Drawing.Color.Blue)
            ' The Y label is shifted 8 left and 20 up from the Y tip so that it clears the
            ' arrowhead.
            eGraphic.DrawString("Y", labelFont, labelBrush, New PointF(XPoint.X - 8, XPoint.Y - 20))
        End Using
        eGraphic.ResetTransform()
        rotateTran.Dispose()

        ReDim dWidth2(1), dConvert(1, 1), fPoint(1), dWidth(1)
        ' The arrows are 3 pixels wide and use a cap 3 wide and 4 high.
        ArrowPen = New Pen(vcolor, 3)
        Using arrowCap As New System.Drawing.Drawing2D.AdjustableArrowCap(3, 4)
            ArrowPen.CustomEndCap = arrowCap
        End Using

        ' The arrows are drawn through MMToPixel and VsFrameScale, with +1 on Y, rather than
        ' through VisionToPC like the labels, so the two paths must agree for the labels to sit at
        ' the tips.
        theta = (Angle) * Math.PI / 180.0
        fPoint(0) = X
        fPoint(1) = Y
        vsCamI.MMToPixel(fPoint, fPoint)
        fPoint(1) += 1
        ' For example, with fieldWidth 60 and Angle 0 the X tip is at (X + 10, Y), and the Y tip
        ' computed below is at (X, Y + 7.5).
        dWidth(0) = X + ((fieldWidth / 6.0F) * Math.Cos(theta))
        dWidth(1) = (Y + ((fieldWidth / 6.0F) * Math.Sin(theta)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(1) += 1
        cX = (fPoint(0) * VsFrameScale)
        cY = (fPoint(1) * VsFrameScale)
        fVectorX = (dWidth(0) * VsFrameScale)
        fVectorY = (dWidth(1) * VsFrameScale)
        eGraphic.DrawLine(ArrowPen, cX, cY, fVectorX, fVectorY)

        ' For Y - line
        theta = (Angle + 90) * Math.PI / 180.0
        fPoint(0) = X
        fPoint(1) = Y
        vsCamI.MMToPixel(fPoint, fPoint)
        fPoint(1) += 1
        dWidth(0) = X + ((fieldWidth / 8.0F) * Math.Cos(theta))
        dWidth(1) = (Y + ((fieldWidth / 8.0F) * Math.Sin(theta)))
        vsCamI.MMToPixel(dWidth, dWidth)
        dWidth(1) += 1
        ' Adding and subtracting 0 leaves the values unchanged, so this point equals the X arrow's
        ' start.
        cX = ((fPoint(0) + 0) * VsFrameScale)
        cY = ((fPoint(1) - 0) * VsFrameScale)
        fVectorX = ((dWidth(0) + 0) * VsFrameScale)
        fVectorY = ((dWidth(1) - 0) * VsFrameScale)
        eGraphic.DrawLine(ArrowPen, cX, cY, fVectorX, fVectorY)
        ArrowPen.Dispose()
        fMatrix.Dispose()

    End Sub

    ''' <summary>
    ''' Label draws LabelName over a semi-transparent box, anchored at (X, Y) mapped through
    ''' VisionToPC and turned by -Angle about that anchor. The anchor is the label's left edge, or
    ''' its centre when isCenter is set.
    ''' </summary>
    Sub Label(ByVal eGraphic As Graphics, ByVal LabelName As String, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal isCenter As Boolean, _
                    ByVal BackColor As Color, ByVal LabelColor As Color)
        Dim fMatrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim pointX, BackgroundPoint As PointF
        Dim vcolor, Vcolor2 As Color
        Dim FieldWidth As Single
        Dim FieldHeight As Single
        Dim backgroundRectangle As Rectangle
        Dim Backbrush As Brush


        GetBufferArea(vsCamI, FieldWidth, FieldHeight)

        ' Draw the text at left top corner of 0, 0
        ' Rotate the text at angle in degree.             

        fMatrix.RotateAt(Angle, New PointF(X, Y), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(0)
        pointMatrix(0).X = X
        pointMatrix(0).Y = Y
        fMatrix.TransformPoints(pointMatrix)
        ' The LabelName should draw at the left top corner of boundary limit.
        pointX = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        backgroundRectangle = New Rectangle()
        ' Semi transparent backgound and text.
        Vcolor = Color.FromArgb(200, LabelColor.R, LabelColor.G, LabelColor.B)
        Vcolor2 = Color.FromArgb(150, BackColor.R, BackColor.G, BackColor.B)

        '////  For Rotate text angle case for V3.3.2009d.
        Dim rotateTran As New System.Drawing.Drawing2D.Matrix
        rotateTran.RotateAt(-Angle, pointX, Drawing2D.MatrixOrder.Append)
        eGraphic.Transform = rotateTran

        ' Adjustible the width for the label, height will depend on the language font?
        backgroundRectangle.Width = (LabelName.Length * 7) + 2
        backgroundRectangle.Height = 10
        backgroundRectangle.X = pointX.X
        If isCenter Then
            ' The / operator divides in floating point, and the result is rounded when it is
            ' stored in the Integer X. For a 3-character name the shift is 10.5, which rounds to
            ' 10.
            backgroundRectangle.X = backgroundRectangle.X - (((LabelName.Length * 7) / 2))
        End If
        ' The box top is 6 above the anchor while the text top is 8 above it, so the text starts 2
        ' pixels above the box.
        backgroundRectangle.Y = pointX.Y - 6     ' Minus for determine the label above the shape.

        ' Both gradient colours are the same, so the fill is uniform.
        Backbrush = New Drawing2D.LinearGradientBrush(backgroundRectangle, Vcolor2, Vcolor2, Drawing2D.LinearGradientMode.Vertical)

        eGraphic.Transform = rotateTran
        eGraphic.FillRectangle(Backbrush, backgroundRectangle)
        Backbrush.Dispose()

        Using labelFont As New System.Drawing.Font("Courier New", 8), labelBrush As New System.Drawing.SolidBrush(Vcolor)
            If isCenter Then
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF((pointX.X - ((7 * LabelName.Length) / 2)), pointX.Y - 8))
            Else
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF(pointX.X, pointX.Y - 8))
            End If
        End Using
        ' The transform is returned to identity so that later drawing on eGraphic is not rotated.
        eGraphic.ResetTransform()
        rotateTran.Dispose()
        fMatrix.Dispose()
        '////    End of rotate text case for V3.3.2009d.

    End Sub

    ''' <summary>
    ''' LabelBold works like Label with a larger 12-point font. Its box allows 12 pixels per
    ''' character plus 2, is 24 pixels high and has its top 12 pixels above the anchor.
    ''' </summary>
    Sub LabelBold(ByVal eGraphic As Graphics, ByVal LabelName As String, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal isCenter As Boolean, _
                    ByVal BackColor As Color, ByVal LabelColor As Color)
        Dim fMatrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim pointX, BackgroundPoint As PointF
        Dim vcolor, Vcolor2 As Color
        Dim FieldWidth As Single
        Dim FieldHeight As Single
        Dim backgroundRectangle As Rectangle
        Dim Backbrush As Brush


        GetBufferArea(vsCamI, FieldWidth, FieldHeight)

        ' Draw the text at left top corner of 0, 0
        ' Rotate the text at angle in degree.             

        fMatrix.RotateAt(Angle, New PointF(X, Y), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(0)
        pointMatrix(0).X = X
        pointMatrix(0).Y = Y
        fMatrix.TransformPoints(pointMatrix)
        pointX = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        backgroundRectangle = New Rectangle()

        ' Semi transparent backgound and text.
        Vcolor = Color.FromArgb(200, LabelColor.R, LabelColor.G, LabelColor.B)
        Vcolor2 = Color.FromArgb(150, BackColor.R, BackColor.G, BackColor.B)
        Dim rotateTran As New System.Drawing.Drawing2D.Matrix
        rotateTran.RotateAt(-Angle, pointX, Drawing2D.MatrixOrder.Append)
        eGraphic.Transform = rotateTran

        ' Adjustible the width for the label, height will depend on the language font?
        backgroundRectangle.Width = (LabelName.Length * 12) + 2
        backgroundRectangle.Height = 2 * (10 + 2)
        backgroundRectangle.X = pointX.X
        If isCenter Then
            ' The box is centred using 12 pixels per character, but the text below is centred
            ' using 11. For a 4-character name the box moves left 24 while the text moves left 22.
            backgroundRectangle.X = backgroundRectangle.X - (((LabelName.Length * 12) / 2))
        End If
        backgroundRectangle.Y = pointX.Y - 12     ' Minus for determine the label above the shape.

        Backbrush = New Drawing2D.LinearGradientBrush(backgroundRectangle, Vcolor2, Vcolor2, Drawing2D.LinearGradientMode.Vertical)

        eGraphic.Transform = rotateTran
        eGraphic.FillRectangle(Backbrush, backgroundRectangle)
        Backbrush.Dispose()

        Using labelFont As New System.Drawing.Font("Courier New", 12), labelBrush As New System.Drawing.SolidBrush(Vcolor)
            If isCenter Then
                ' The text top stays 8 above the anchor, as in Label, even though the box top is
                ' 12 above it.
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF((pointX.X - ((11 * LabelName.Length) / 2)), pointX.Y - 8))
            Else
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF(pointX.X, pointX.Y - 8))
            End If
        End Using
        eGraphic.ResetTransform()
        rotateTran.Dispose()
        fMatrix.Dispose()
        '////    End of rotate text case for V3.3.2009d.

    End Sub

    ''' <summary>
    ''' LabelNoBackground draws only the text, at alpha 200, with the same placement and rotation as
    ''' Label.
    ''' </summary>
    Sub LabelNoBackground(ByVal eGraphic As Graphics, ByVal LabelName As String, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal isCenter As Boolean, _
                    ByVal BackColor As Color, ByVal LabelColor As Color)
        Dim fMatrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim pointX, BackgroundPoint As PointF
        Dim vcolor, Vcolor2 As Color
        Dim FieldWidth As Single
        Dim FieldHeight As Single
        Dim backgroundRectangle As Rectangle


        GetBufferArea(vsCamI, FieldWidth, FieldHeight)

        ' Draw the text at left top corner of 0, 0
        ' Rotate the text at angle in degree.             

        fMatrix.RotateAt(Angle, New PointF(X, Y), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(0)
        pointMatrix(0).X = X
        pointMatrix(0).Y = Y
        fMatrix.TransformPoints(pointMatrix)
        pointX = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        backgroundRectangle = New Rectangle()

        ' Semi transparent backgound and text.
        Vcolor = Color.FromArgb(200, LabelColor.R, LabelColor.G, LabelColor.B)
        Vcolor2 = Color.FromArgb(150, BackColor.R, BackColor.G, BackColor.B)

        Dim rotateTran As New System.Drawing.Drawing2D.Matrix
        rotateTran.RotateAt(-Angle, pointX, Drawing2D.MatrixOrder.Append)
        ' The rotation about the mapped anchor turns the text around its own starting point, so
        ' the text keeps its place on the shape at any Angle.
        eGraphic.Transform = rotateTran

        ' Adjustible the width for the label, height will depend on the language font?
        backgroundRectangle.Width = (LabelName.Length * 7) + 2
        backgroundRectangle.Height = 10
        backgroundRectangle.X = pointX.X
        If isCenter Then
            backgroundRectangle.X = backgroundRectangle.X - (((LabelName.Length * 7) / 2))
        End If
        backgroundRectangle.Y = pointX.Y - 6     ' Minus for determine the label above the shape.

        eGraphic.Transform = rotateTran

        Using labelFont As New System.Drawing.Font("Courier New", 8), labelBrush As New System.Drawing.SolidBrush(Vcolor)
            If isCenter Then
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF((pointX.X - ((7 * LabelName.Length) / 2)), pointX.Y - 8))
            Else
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF(pointX.X, pointX.Y - 8))
            End If
        End Using
        ' ResetTransform restores identity but does not bring back a transform the caller had set
        ' before.
        eGraphic.ResetTransform()
        '////    End of rotate text case for V3.3.2009d.

    End Sub

    ''' <summary>
    ''' LabelNoBackFontSize draws bold text of FontSize points with no background, placed and
    ''' rotated like Label.
    ''' </summary>
    Sub LabelNoBackFontSize(ByVal eGraphic As Graphics, ByVal LabelName As String, ByVal X As Double, ByVal Y As Double, ByVal Angle As Single, ByVal isCenter As Boolean, _
               ByVal BackColor As Color, ByVal LabelColor As Color, ByVal FontSize As Integer)
        Dim fMatrix As New System.Drawing.Drawing2D.Matrix
        Dim pointMatrix() As PointF
        Dim pointX, BackgroundPoint As PointF
        Dim vcolor, Vcolor2 As Color
        Dim FieldWidth As Single
        Dim FieldHeight As Single
        Dim backgroundRectangle As Rectangle


        GetBufferArea(vsCamI, FieldWidth, FieldHeight)

        ' Draw the text at left top corner of 0, 0
        ' Rotate the text at angle in degree.             

        fMatrix.RotateAt(Angle, New PointF(X, Y), Drawing2D.MatrixOrder.Append)

        ReDim pointMatrix(0)
        pointMatrix(0).X = X
        pointMatrix(0).Y = Y
        fMatrix.TransformPoints(pointMatrix)
        pointX = VisionToPC(pointMatrix(0).X, pointMatrix(0).Y, 0, 0)
        backgroundRectangle = New Rectangle()

        ' Semi transparent backgound and text.
        Vcolor = Color.FromArgb(200, LabelColor.R, LabelColor.G, LabelColor.B)
        Vcolor2 = Color.FromArgb(150, BackColor.R, BackColor.G, BackColor.B)

        Dim rotateTran As New System.Drawing.Drawing2D.Matrix
        rotateTran.RotateAt(-Angle, pointX, Drawing2D.MatrixOrder.Append)
        eGraphic.Transform = rotateTran

        ' Adjustible the width for the label, height will depend on the language font?
        backgroundRectangle.Width = (LabelName.Length * 7) + 2
        backgroundRectangle.Height = 10
        backgroundRectangle.X = pointX.X
        If isCenter Then
            backgroundRectangle.X = backgroundRectangle.X - (((LabelName.Length * 7) / 2))
        End If
        backgroundRectangle.Y = pointX.Y - 6     ' Minus for determine the label above the shape.

        eGraphic.Transform = rotateTran

        Using labelFont As New System.Drawing.Font("Courier New", FontSize, FontStyle.Bold), labelBrush As New System.Drawing.SolidBrush(Vcolor)
            If isCenter Then
                ' Centring still assumes 7 pixels per character and an 8-pixel lift, whatever
                ' FontSize is, so larger fonts are not centred on the anchor.
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF((pointX.X - ((7 * LabelName.Length) / 2)), pointX.Y - 8))
            Else
                ' Without centring, the text top is FontSize pixels above the anchor. For example,
                ' FontSize 14 starts the text 14 pixels up.
                eGraphic.DrawString(LabelName, labelFont, labelBrush, New PointF(pointX.X, pointX.Y - FontSize))
            End If
        End Using
        eGraphic.ResetTransform()
        '//    End of rotate text case for V3.3.2009d.

    End Sub

    ''' <summary>
    ''' Converts the frame's pixel size (VsFrameWidth by VsFrameHeight) through the given camera's
    ''' PixelToMM and returns the width and height by reference, narrowed from Double to Single.
    ''' Every call in this class passes vsCamI.
    ''' </summary>
    Public Sub GetBufferArea(ByVal vsCam As CamImage, ByRef mmWidth As Single, ByRef mmHeight As Single)
        ' This function gives the size in mm of the Vision template, depending on the F.O.V of the image.
        Dim dxy(1), dxyV(1) As Double

        dxy(0) = VsFrameWidth
        dxy(1) = VsFrameHeight
        ' PixelToMM writes into a separate output array, so the input pixel size is left
        ' unchanged.
        vsCam.PixelToMM(dxy, dxyV)
        mmWidth = dxyV(0)
        mmHeight = dxyV(1)
    End Sub


End Class  ' BasicShapeDrawing.vb
