' Exposes a rectangular vision tool to a host through the IVisionTool interface, with attributes
' that control how each member appears in a property grid. Geometry lives in the shared sSize
' array. Indices 0 and 1 hold the image x and y, 2 and 3 the width and height, and 5 and 6 the
' offset relative to oRelTool. Setters for size and x write into sSize and then call
' setToolHandles, so the handles follow the new geometry. The handle, result and status properties
' pass straight through to their backing fields.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Class Vs
<Serializable()> _
Partial Public Class ClearGrip
    Implements ObmeRelInterface.IVisionTool

    ''' <summary>
    ''' Fields marked NonSerialized are not written when the tool is serialized and come back as
    ''' Nothing, False or zero. Handles, graphics and the grip object must be set up again after
    ''' loading.
    ''' </summary>
    <NonSerialized()> Dim trec As ObmeRel.vbVsToolRect
    <NonSerialized()> Private eGraphic As System.Drawing.Graphics
    <NonSerialized()> Private oIsComplete As Boolean
    ''' <summary>
    ''' ObjectName is the only field declared here without NonSerialized, so the tool's name
    ''' survives saving and loading while the completion flag and button arrays do not.
    ''' </summary>
    Private ObjectName As String
    <NonSerialized()> Private oButtonNames() As String
    <NonSerialized()> Private oButtonEnabled() As Boolean

#Region "Vision Tool Interface Implementation"


    ''' <summary>
    ''' Always a rectangle, and assignments are ignored.
    ''' </summary>
    <Browsable(False), Description("Tool Shape")> _
     Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
        Get
            Return ObmeRelInterface.Shape.Rectangle
        End Get
        Set(ByVal Value As ObmeRelInterface.Shape)
        End Set
    End Property

    ''' <summary>
    ''' Because oIsComplete is NonSerialized, a deserialized tool reports False until the host sets
    ''' this again.
    ''' </summary>
    <Browsable(False), Description("Vision tool has been executed"), _
     Category("Status"), DefaultValue(0)> _
     Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
        Get
            Return oIsComplete
        End Get
        Set(ByVal Value As Boolean)
            oIsComplete = Value
        End Set
    End Property

    <Browsable(False)> _
     Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
        Get
            Return oTopHandle
        End Get
    End Property

    <Browsable(False)> _
     Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
        Get
            Return oBottomHandle
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
        Get
            Return oLeftHandle
        End Get
    End Property

    <Browsable(False)> _
     Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
        Get
            Return oRightHandle
        End Get
    End Property

    <Browsable(False)> _
     Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
        Get
            Return oAngleHandle
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces oResult outright rather than merging into it.
    ''' </summary>
    <Browsable(False)> _
     Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
        Get
            Return oResult
        End Get
        Set(ByVal Value As ResultObject)
            oResult = Value
        End Set
    End Property

    <Description("Vision Tool Name"), _
    Category("1. Identity"), DefaultValue(0)> _
    Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
        Get
            Return ObjectName
        End Get
        Set(ByVal Value As String)
            ObjectName = Value
        End Set
    End Property

    <Description("Vision Tool Type"), _
    Category("1. Identity"), Browsable(True), DefaultValue(0)> _
    Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
        Get
            ' The value is fixed, so a host can tell this tool apart from other IVisionTool
            ' implementations whatever its Name is.
            Return ObmeRelInterface.ToolType.VsClearGrip
        End Get
    End Property

#End Region

#Region "Property Interface Implementation"
    ''' <summary>
    ''' Any size change moves the handles and resets iOpr(2) to -1.
    ''' </summary>
    <Description("Width of Tool"), _
         Category("2. Placement / Size"), DefaultValue(0)> _
         Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
        Get
            ' Width is read straight from index 2, with none of the relative-position conversion
            ' that xPos applies.
            Return sSize(2)
        End Get
        Set(ByVal Value As Single)
            sSize(2) = Value
            setToolHandles()
            ' The reset comes after setToolHandles, so setToolHandles still sees the previous
            ' iOpr(2) value.
            iOpr(2) = -1
        End Set
    End Property

    <Description("Height of Tool"), _
    Category("2. Placement / Size"), DefaultValue(0)> _
    Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
        Get
            Return sSize(3)
        End Get
        Set(ByVal Value As Single)
            ' Height uses index 3 and follows the same write, move and reset order as width.
            sSize(3) = Value
            setToolHandles()
            iOpr(2) = -1
        End Set
    End Property

    <Description("X Position"), _
     Category("2. Placement / Size"), DefaultValue(0)> _
     Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos

        Get
            ' With a related tool, the stored relative position is converted to image coordinates
            ' on every read, and both x and y are cached into sSize(0) and sSize(1).
            If Not oRelTool Is Nothing Then
                Dim p As PointF
                p = New PointF
                p = VsGlobal.vsGetWorldPosition(oRelTool, sSize(5), sSize(6))
                ' Caching y along with x keeps sSize(1) in step with the relative offset after any
                ' xPos read.
                sSize(0) = p.X
                sSize(1) = p.Y
                Return p.X
            Else
                ' Without a related tool, sSize(0) is the absolute x and is returned as stored.
                Return sSize(0)
            End If
        End Get

        Set(ByVal Value As Single)
            ' sSize(0) is written before the conversion, so the new x, not the old one, feeds the
            ' relative offset.
            sSize(0) = Value
            Dim p As PointF
            p = New PointF
            ' The relative offset is recomputed from the new x and the current y.
            p = VsGlobal.vsGetRelativePosition(oRelTool, sSize(0), sSize(1))
            ' The offsets are stored so that later reads with a related tool rebuild the image
            ' position from them.
            sSize(5) = p.X
            sSize(6) = p.Y
            ' The handles move only after the absolute and relative positions have both been
            ' updated.
            setToolHandles()

        End Set
    End Property
#End Region


End Class 'End ClearGrip
End Class
