' Defines two vision tools, an arc fitter and a blob finder, that implement IVisionTool and keep
' most of their settings in indexed arrays (sSize, sIns, iIns, sOpr, iOpr), with the enums below
' naming each slot. ArcFitter wraps an ObmeRel.ArcFitter: the constructor copies that component's
' defaults into the tool's own properties, SetToolProperties writes them back before a run,
' SetToolGraphics picks its display mode and InspectionTest compares one of its results against
' the min and max limits. FindBlob exposes the IVisionTool properties, storing each position both
' as world coordinates and relative to an optional reference tool, oRelTool. Setting a position or
' size calls setToolHandles so the sizing handles follow the rectangle.
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Vs
#Region " Vision Objects "
    'This class contains all of the user interface for the Vision Tools
    'Winform control are drawn by the user controls through the use of the 
    '"DrawOnForm"There is an instance of a COM object created for each vision tool
    'In "GlobalDefinitons"

#Region "Arc Fitter"
    ''' <summary>
    ''' Tool used to locate arcs on edges
    ''' </summary>
    Partial Public Class ArcFitter
        Implements ObmeRelInterface.IVisionTool

        'The following variables are common to all vision tools

        <NonSerialized()> Private oTopHandle As New GHandle
        ''' <summary>
        ''' The handles and the draw, result and button fields are marked NonSerialized, so the Soap
        ''' and Binary formatters imported above leave them out; setToolHandles recomputes handle
        ''' positions from position and size.
        ''' </summary>
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0
        ''' <summary>
        ''' Starts with one element; InitButtons re-dimensions both button arrays to two.
        ''' </summary>
        <NonSerialized()> Private oButtonNames(0) As String
        <NonSerialized()> Private oButtonEnabled(0) As Boolean
        ''' <summary>
        ''' Unlike the fields above, oResult carries no NonSerialized mark, so it is kept when the
        ''' tool is serialized.
        ''' </summary>
        Private oResult As New ResultObject

        ''' <summary>
        ''' Holds one element, at index oVisionTools.oRelTool (0).
        ''' </summary>
        Private oVt(0) As FenmeTix.ObmeRelInterface.IVisionTool

        Enum oVisionTools
            oRelTool
        End Enum

        ''' <summary>
        ''' InspectionTest matches these values against the integer in iIns(iInspect.oInsType); NONE
        ''' (0) skips inspection.
        ''' </summary>
        Enum AFInspectType
            NONE
            RESULT_RMS
            RESULT_RADIUS
            RESULT_NUM_EDGES_FOUND
            RESULT_NUM_EDGES_USED
        End Enum

        ''' <summary>
        ''' Order matters: SetToolGraphics treats any Index above iNumEdgesFound (1), that is
        ''' iNumEdgesUsed (2) or sRadiusFound (3), as needing display mode 101.
        ''' </summary>
        Enum ResultIndex
            sRMS
            iNumEdgesFound
            iNumEdgesUsed
            sRadiusFound
        End Enum
        ''' <summary>
        ''' Names integer slots in iOpr; oCamera is slot 0 and oShowResults slot 6.
        ''' </summary>
        Enum iOperate
            oCamera
            oEdgeThresh
            oMaxEdgePoints
            oMaxIterations
            oUseWhichEdge
            oBiasFilter
            oShowResults
            oMaxResults
            oBrightCircle
            oSearchType
            oFindWhat
            oDisplayPoints
            oResultOnNotFound
        End Enum
        ''' <summary>
        ''' Names single-precision slots in sOpr.
        ''' </summary>
        Enum sOperate
            oSigmaFilter
            oMinFilterDist
            oSearchRadius
            oMaxAngle
            oMinAngle
        End Enum
        ''' <summary>
        ''' Names slots in sSize: world position 0-1, size 2-3, angle 4, relative position and angle
        ''' 5-7, result offsets 8-10. FindBlob's offset properties read sSize(8), sSize(9) and
        ''' sSize(10) by number, matching oXoffset, oYoffset and oAngleOffset.
        ''' </summary>
        Enum eAsize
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
        ''' oInsMin (0) and oInsMax (1) match the sIns(0) and sIns(1) used by InspectMin and
        ''' InspectMax; oInsActual (2) receives the measured value.
        ''' </summary>
        Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' VB array bounds are upper indexes, so sSize has 16 slots (0-15) of which eAsize names
        ''' 0-10, and iOpr has 21 slots (0-20).
        ''' </summary>
        Private sSize(15) As Single
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        Private iOpr(20) As Integer
        ''' <summary>
        ''' Order matters here: the ObmeRel.ArcFitter must be created on the camera image before any
        ''' of its defaults are read back into the tool.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            ' Seeds the camera slot from the global camera number and turns result graphics off
            ' (0).
            iOpr(iOperate.oCamera) = VsGlobal.vsCamNum
            iOpr(iOperate.oShowResults) = 0
            eGraphic = Graphics
            Me.arcFitter = New ObmeRel.ArcFitter(camImage.oCamImage)
            arcFitter.eDisplayMode = 100                'set display mode
            ' ALL_EDGES is forced on the component first, so the UseWhichEdge value copied on the
            ' next line reflects that choice.
            arcFitter.sUseWhichEdges = ObmeRel.ArcFitter.UseWhichEdges.ALL_EDGES 'where possible to simplify code by only using functions that are same with both old and new components
            Me.UseWhichEdge = Me.arcFitter.sUseWhichEdges
            ' Each setting is copied from the component into the tool's own property;
            ' SetToolProperties later writes these back, so the component's defaults become the
            ' tool's starting values.
            Me.MaxEdgePoints = Me.arcFitter.sMaxEdgePoints
            Me.MaxIterations = Me.arcFitter.sMaxIterations
            Me.SigmaFilter = Me.arcFitter.dSigmaFilter
            Me.EdgeThreshold = Me.arcFitter.sThresh
            Me.MinFilterDistance = Me.arcFitter.dMinFilterDist
            Me.DarkOutside = Me.arcFitter.yBrightCircle
            Me.FindWhat = Me.arcFitter.sFindWhat
            Me.SearchRadiusRange = Me.arcFitter.dSearchRadiusRange
            ' 360 makes SetToolProperties send zero for both the minimum and maximum search angle.
            Me.AngularSize = 360
            Me.InspectType = Vs.ArcFitter.AFInspectType.NONE
            Me.InspectLabel = FenmeTix.ObmeRelInterface.InspectLabelType.NONE

            ' Runs last, once every property has a value.
            InitButtons()
        End Sub
        ''' <summary>
        ''' Puts the four side handles on the midpoints of the rectangle's edges and the rotate
        ''' handle on one corner. Example: xPos 100, yPos 50, width 40, height 20 gives top
        ''' (100,60), bottom (100,40), left (80,50), right (120,50) and angle (80,40).
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + (height / 2)
            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - (height / 2)
            oLeftHandle.XPos = xPos - (width / 2)
            oLeftHandle.Ypos = yPos
            oRightHandle.XPos = xPos + (width / 2)
            oRightHandle.Ypos = yPos
            oAngleHandle.XPos = xPos - (width / 2)
            oAngleHandle.YPos = yPos - (height / 2)
        End Sub
        ''' <summary>
        ''' Reads one measurement from the component, chosen by iIns(oInsType), stores it as the
        ''' actual value and sets InspectionResult to -1 when it lies outside
        ''' InspectMin..InspectMax; both bounds count as passing. A passing value leaves
        ''' InspectionResult exactly as the caller passed it, so the caller must preset it.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                ' Cleared first, so NONE or an unmatched type reports an actual value of 0.
                sIns(sInspect.oInsActual) = 0
                Select Case iIns(iInspect.oInsType)
                    Case Vs.ArcFitter.AFInspectType.NONE
                        Exit Sub
                    Case Vs.ArcFitter.AFInspectType.RESULT_RADIUS
                        Dim xx As Single = Me.arcFitter.dFoundRadius
                        sIns(sInspect.oInsActual) = xx
                        ' Example: min 10, max 20 and a found radius of 25 store 25 and give -1,
                        ' while a radius of exactly 20 passes.
                        If xx < InspectMin Or xx > InspectMax Then
                            InspectionResult = -1
                            Exit Sub
                        End If
                    Case Vs.ArcFitter.AFInspectType.RESULT_NUM_EDGES_FOUND
                        ' Edge counts are integers but are stored in the Single array sIns.
                        Dim xx As Integer = Me.arcFitter.sNumEdgesFound
                        sIns(sInspect.oInsActual) = xx
                        If xx < InspectMin Or xx > InspectMax Then
                            InspectionResult = -1
                            Exit Sub
                        End If
                    Case Vs.ArcFitter.AFInspectType.RESULT_NUM_EDGES_USED
                        Dim xx As Integer = Me.arcFitter.sNumEdgesUsed
                        sIns(sInspect.oInsActual) = xx
                        If xx < InspectMin Or xx > InspectMax Then
                            InspectionResult = -1
                            Exit Sub
                        End If

                    Case Vs.ArcFitter.AFInspectType.RESULT_RMS
                        Dim xx As Single = Me.arcFitter.dRMS
                        sIns(sInspect.oInsActual) = xx
                        If xx < InspectMin Or xx > InspectMax Then
                            InspectionResult = -1
                        End If
                End Select
            Catch ex As Exception
                ' An exception is only shown to the user; InspectionResult is not changed, so a
                ' failed read does not by itself mark the inspection as failed.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Chooses the component's display mode from the operation mode, the global overlay setting
        ''' and the result index. In run mode GraphicOff gives 0, and an overlay value that matches
        ''' no case leaves the previous mode in place. Outside run mode the overlay setting is
        ''' ignored.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal Index As Integer)
            'Basically the user can override the Grahics  behavior
            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                Select Case VsGlobal.vsToolOverlay
                    Case VsGlobal.GraphicMode.GraphicAutomatic 'Keep default
                        arcFitter.eDisplayMode = 100  'set display mode
                        ' Example: Index 3 (sRadiusFound) gives 101, while Index 1
                        ' (iNumEdgesFound) keeps 100.
                        If Index > ResultIndex.iNumEdgesFound Then
                            arcFitter.eDisplayMode = 101 'set display mode
                        End If
                    Case VsGlobal.GraphicMode.GraphicOff
                        arcFitter.eDisplayMode = 0  'set display mode

                    Case VsGlobal.GraphicMode.GraphicOn
                        arcFitter.eDisplayMode = 100  'set display mode
                        If Index > ResultIndex.iNumEdgesFound Then
                            arcFitter.eDisplayMode = 101 'set display mode
                        End If

                End Select
            Else
                arcFitter.eDisplayMode = 100  'set display mode
                If Index > ResultIndex.iNumEdgesFound Then
                    arcFitter.eDisplayMode = 101 'set display mode
                End If
            End If  'Specialized classes may override the vision tool pictures
        End Sub
        ''' <summary>
        ''' Must run before the component is executed, so that edits made to the tool's properties
        ''' reach it; lDesiredAlg is set to BOTH every time, whatever was there before.
        ''' </summary>
        Private Sub SetToolProperties()
            'Put control values into tool Dlls.
            arcFitter.sMaxEdgePoints = MaxEdgePoints
            arcFitter.sMaxIterations = MaxIterations
            arcFitter.sThresh = EdgeThreshold
            arcFitter.sUseWhichEdges = UseWhichEdge
            arcFitter.lDesiredAlg = ObmeRel.ArcFitter.DesiredAlg.BOTH
            arcFitter.sFindWhat = FindWhat
            arcFitter.yBrightCircle = DarkOutside
            arcFitter.dSearchRadiusRange = SearchRadiusRange
            ' An AngularSize of 360 or more means the full circle, and both limits go out as 0.
            If AngularSize >= 360 Then
                arcFitter.dSearchMaxAngle = 0
                arcFitter.dSearchMinAngle = 0
            Else
                ' Otherwise the limits are offsets from the tool angle. Example: angle 30,
                ' MinimumAngle -45 and MaximumAngle 45 send -15 and 75.
                arcFitter.dSearchMinAngle = angle + MinimumAngle
                arcFitter.dSearchMaxAngle = angle + MaximumAngle
            End If
            ' The nominal radius and the draw-points flag are also sent on every call.
            arcFitter.dNominalRadius = Radius
            'For debugging only, remove line below to stop drawing points on screen
            arcFitter.eDrawEdgePoints = DrawEdgePoints
        End Sub


        ''' <summary>
        ''' ReDim without Preserve discards the earlier contents and leaves two buttons at indexes 0
        ''' and 1, both enabled.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(1)
            ReDim oButtonEnabled(1)
            oButtonNames(0) = "Auto Size / Position"
            oButtonEnabled(0) = True
            oButtonNames(1) = "Adjust Edge Threshold"
            oButtonEnabled(1) = True
        End Sub


    End Class
#End Region

#Region "FindBlob"
    ''' <summary>
    ''' The FindBlob vision tool separates out objects that are home by differing brightness values
    ''' creating a representation of the ant in a binary state, white or black objects.  This tool
    ''' segregates the objects according to that differntiation and determines the bounding box or perimeter
    ''' of the object, With various options to define "the object"
    ''' </summary>
    ''' 
    <System.Serializable()> Partial Public Class FindBlob
        Implements ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' The drawing rectangle and Graphics object are runtime-only and are excluded from
        ''' serialization.
        ''' </summary>
        <System.NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <System.NonSerialized()> Private eGraphic As System.Drawing.Graphics
        'The following properties are common to all vision tools. See IVisionTool for explanation.
        <System.NonSerialized()> Private oIsComplete As Boolean
        <System.NonSerialized()> Private oButtonNames() As String
        <System.NonSerialized()> Private oButtonEnabled() As Boolean


        Private ObjectName As String
        ''' <summary>
        ''' When set, positions are held relative to this tool. It is not marked NonSerialized, so
        ''' it is serialized along with this tool.
        ''' </summary>
        Public oRelTool As ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Always reports Rectangle; the setter discards any value given.
        ''' </summary>
        <Description("Tool Shape"), Browsable(False)> Public Property toolShape() _
                As FenmeTix.ObmeRelInterface.Shape Implements FenmeTix.ObmeRelInterface.IVisionTool.toolShape
            Get
                Return FenmeTix.ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As FenmeTix.ObmeRelInterface.Shape)
            End Set


        End Property
        <Category("Status"), Description("Vision tool has been executed"), Browsable(False), DefaultValue(0)> Public Property isComplete() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property
        ' Sizing Handles for drawing grahpics on the enclosing rectangle
        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ' Result of object
        <Browsable(False)> Public Property Results() As Vs.ResultObject Implements FenmeTix.ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As Vs.ResultObject)
                oResult = Value
            End Set
        End Property
        <Description("Vision Tool Name"), Category("1. Identity"), DefaultValue(0)> Public Property Name() As String Implements FenmeTix.ObmeRelInterface.IVisionTool.Name
            Get
                Return ObjectName
            End Get
            Set(ByVal Value As String)
                ObjectName = Value
            End Set
        End Property
        <Description("Vision Tool Type"), Category("1. Identity"), DefaultValue(0), Browsable(True)> Public ReadOnly Property Type() As FenmeTix.ObmeRelInterface.ToolType Implements FenmeTix.ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsBlobFinder
            End Get
        End Property
        ''' <summary>
        ''' Changing the size re-places the handles at once.
        ''' </summary>
        <Description("Width of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Public Property width() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                setToolHandles()
            End Set
        End Property
        <Description("Height of Tool"), Category("2. Placement / Size"), DefaultValue(0)> Public Property height() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' With a reference tool, reading xPos recomputes the world point from the stored relative
        ''' offsets and caches both X and Y, so reading xPos also refreshes the cached yPos. Without
        ''' one, it returns the stored world value.
        ''' </summary>
        <Description("X Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property xPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.xPos
            Get
                If Not (oRelTool Is Nothing) Then
                    Dim pt As New PointF
                    pt = VsGlobal.vsGetWorldPosition(oRelTool, sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oXpos) = pt.X
                    sSize(eAsize.oYpos) = pt.Y
                    Return pt.X
                Else
                    Return sSize(eAsize.oXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                ' The new world X is stored first, so the conversion uses it together with the
                ' current Y; the relative offsets are then refreshed to keep both forms in step.
                sSize(eAsize.oXpos) = Value
                Dim pt As New PointF
                pt = VsGlobal.vsGetRelativePosition(oRelTool, sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = pt.X
                sSize(eAsize.oRelYpos) = pt.Y
                setToolHandles()
            End Set
        End Property
        <Description("Y Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property yPos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yPos
            Get
                ' Mirrors xPos: the recomputed point refreshes both cached coordinates, but Y is
                ' returned.
                If Not (oRelTool Is Nothing) Then         'Means that this object is releative to another object
                    Dim pt As New PointF
                    pt = VsGlobal.vsGetWorldPosition(oRelTool, sSize(eAsize.oRelXpos), sSize(eAsize.oRelYpos))
                    sSize(eAsize.oYpos) = pt.Y
                    sSize(eAsize.oXpos) = pt.X
                    Return pt.Y
                Else
                    Return sSize(eAsize.oYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYpos) = Value
                Dim pt As New PointF
                ' Conversion uses the new Y with the cached X.
                pt = VsGlobal.vsGetRelativePosition(oRelTool, sSize(eAsize.oXpos), sSize(eAsize.oYpos))
                sSize(eAsize.oRelXpos) = pt.X
                sSize(eAsize.oRelYpos) = pt.Y
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Reads 0 when there is no reference tool; in that case the setter also stores 0 whatever
        ''' value is given.
        ''' </summary>
        <Description("Relative Y Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property relYpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relYpos
            Get
                If oRelTool Is Nothing Then
                    Return 0
                Else
                    Return sSize(eAsize.oRelYpos)
                End If
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(eAsize.oRelYpos) = 0
                Else
                    sSize(eAsize.oRelYpos) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Unlike relYpos, the setter stores the given value whether or not a reference tool
        ''' exists, though the getter still reads 0 without one.
        ''' </summary>
        <Description("Relative X Position"), Category("2. Placement / Size"), DefaultValue(0)> Public Property relXpos() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relXpos
            Get
                If oRelTool Is Nothing Then
                    Return 0
                Else
                    Return sSize(eAsize.oRelXpos)
                End If
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(eAsize.oRelXpos) = Value
                Else
                    sSize(eAsize.oRelXpos) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Always reads 0 and always stores 0 whatever value is given.
        ''' </summary>
        <Description("Relative Angle"), Category("2. Placement / Size"), DefaultValue(0)> Public Property relAngle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.relAngle
            Get
                If oRelTool Is Nothing Then
                    Return 0
                Else
                    Return 0 'not implemented
                End If
            End Get
            Set(ByVal Value As Single)
                If oRelTool Is Nothing Then
                    sSize(eAsize.oRelAngle) = 0
                Else
                    sSize(eAsize.oRelAngle) = 0 'not implemented
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' The stored angle always ends up 0: the getter clears it when a reference tool exists and
        ''' the setter discards the value.
        ''' </summary>
        <Description("Angle"), Category("2. Placement / Size"), DefaultValue(0)> Public Property angle() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.angle
            Get
                If Not (oRelTool Is Nothing) Then         'Means that this object is releative to another object
                    sSize(eAsize.oAngle) = 0
                End If
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                If Not (oRelTool Is Nothing) Then
                    sSize(eAsize.oRelAngle) = 0 'not implemented
                End If
                sSize(eAsize.oAngle) = 0 'not implemented
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the Boolean default, False; the setter discards its value.
        ''' </summary>
        <Category("3. Operation"), Description("Automatically Set tool properties."), Browsable(False), DefaultValue(False)> Public Property AutoSetTool() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Dim ret As Boolean
                Return ret
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' Accepts 1 through 24 inclusive. Example: 25 or 0 shows an error message and sets camera
        ''' 1.
        ''' </summary>
        <Category("3. Operation"), Description("Camera Number (1-6)"), DefaultValue(0)> Public Property camera() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property
        <Description("Training Required"), Browsable(False), Category("3. Operation"), DefaultValue(0)> Public ReadOnly Property TrainingRequired() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get

        End Property
        <Description("Inspect Min Value"), Category("4. Inspection Settings"), DefaultValue(0)> Public Property InspectMin() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property
        <Category("4. Inspection Settings"), Description("Inspect Max Value"), DefaultValue(0)> Public Property InspectMax() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' Kept in iOpr slot 18 as the enum's integer value.
        ''' </summary>
        <Description("Result Sort"), DefaultValue(0), Category("5. Results Settings")> Public Property ResultSort() As Vs.FindBlob.ResultSortType
            Get
                Return CType(iOpr(18), Vs.FindBlob.ResultSortType)
            End Get
            Set(ByVal Value As Vs.FindBlob.ResultSortType)
                iOpr(18) = CInt(Value)
            End Set
        End Property
        ''' <summary>
        ''' Setting ResultMode also overwrites ShowResults, with POINT for blob perimeter and FRAME
        ''' for all other modes. Set ShowResults after ResultMode to keep a different choice.
        ''' </summary>
        <Category("5. Results Settings"), DefaultValue(0), Description("Result Mode")> Public Property ResultMode() As Vs.FindBlob.ResultModeType
            Get
                Return CType(iOpr(5), Vs.FindBlob.ResultModeType)
            End Get
            Set(ByVal Value As Vs.FindBlob.ResultModeType)
                iOpr(5) = CInt(Value)
                If Value = Vs.FindBlob.ResultModeType.RESULT_BLOB_PERIMETER Then
                    ShowResults = FenmeTix.ObmeRelInterface.VsResultType.POINT
                Else
                    ShowResults = FenmeTix.ObmeRelInterface.VsResultType.FRAME
                End If
            End Set
        End Property
        <DefaultValue(0), Category("5. Results Settings"), Description("Show Result Graphics")> Public Property ShowResults() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(7), FenmeTix.ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As FenmeTix.ObmeRelInterface.VsResultType)
                iOpr(7) = CInt(Value)
            End Set
        End Property
        <Description("X offset applied to result"), Browsable(True), DefaultValue(0), Category("5. Results Settings")> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property
        <Browsable(True), DefaultValue(0), Category("5. Results Settings"), Description("Y offset applied to result")> Public Property yOffset() As Single Implements FenmeTix.ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property
        <Description("Angle offset applied to result"), Browsable(True), Category("5. Results Settings"), DefaultValue(0)> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property
        ''' <summary>
        ''' No range check is made, so zero or negative values are stored as given.
        ''' </summary>
        <DefaultValue(0), Browsable(True), Category("5. Results Settings"), Description("Maximum number of requested results")> Public Property maxResults() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(8)
            End Get
            Set(ByVal Value As Integer)
                iOpr(8) = Value
            End Set
        End Property
        ''' <summary>
        ''' True when iOpr slot 19 is nonzero; it is read-only, so it changes only through that
        ''' slot.
        ''' </summary>
        <DefaultValue(0), Description("Output result if not found"), Browsable(True), Category("5. Results Settings")> Public ReadOnly Property ResultOnNotFound() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(19) <> 0
            End Get
        End Property
        ''' <summary>
        ''' Always FRAME, whatever ResultMode is.
        ''' </summary>
        <Description("Result Type"), DefaultValue(0), Browsable(False), Category("6. Results")> Public ReadOnly Property ResultType() As FenmeTix.ObmeRelInterface.VsResultType Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultType
            Get
                Return FenmeTix.ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property
        ''' <summary>
        ''' Builds a new list on each call, holding either no entries or just the reference tool.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements FenmeTix.ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim toolList As New ArrayList
                If Not (oRelTool Is Nothing) Then
                    toolList.Add(oRelTool)
                End If
                Return toolList
            End Get
        End Property
    End Class
#End Region
#End Region

End Class
