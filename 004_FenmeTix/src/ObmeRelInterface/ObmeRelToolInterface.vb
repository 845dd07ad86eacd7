' Declares the shared vocabulary of a vision-tool system: enumerations for tool kinds, operating
' modes, alignment, shapes, result kinds and inspection outcomes, plus the IVisionTool contract.
' An implementation carries its own geometry, handles and results, and exposes lifecycle calls
' such as InitTool, Doit, Draw, SaveTool and Dispose. OperationMode is passed to Doit, ClearLinks,
' Draw and DrawResults, so one tool serves both edit and run states.
Namespace ObmeRelInterface

#Region "Enumerated Types"

    ''' <summary>
    ''' Members without explicit values count up from VsAcquisition = 0, so VsFinder is 1 and
    ''' VsAreaOfInterest is 26; inserting a member mid-list renumbers everything after it.
    ''' </summary>
    Public Enum ToolType
        VsAcquisition = 0
        VsFinder
        VsFinderTemplate
        VsBlobFinder
        VsLineFitter
        VsEdgeLocator
        VsArcFitter
        VsPixelWindow
        VsProcess
        VsToolFilter
        VsComputedLine
        VsLineLineFrame
        VsPointLineFrame
        VsClearGrip
        VsFixedFrame
        VsSensor
        VsPixelWindowColor
        VsInsFrame
        VsInsRegion
        VsFindPoint
        VsFindCenterLine
        VsImageProcess
        VsText
        VsInspectList
        VsBarcodeReader
        VsLightRecorder
        VsAreaOfInterest

        ''' <summary>
        ''' The explicit 30 leaves 27 to 29 unused and makes VsRobotCalibration 31; adding more than
        ''' three members before this line would give duplicate values.
        ''' </summary>
        VsAreaCalibration = 30
        VsRobotCalibration
    End Enum

    Public Enum OperationMode
        VsEditMode = 0
        VsRunMode = 1
        ''' <summary>
        ''' -1 sits outside the 0/1 edit/run pair.
        ''' </summary>
        VsNoMode = -1
    End Enum

    ''' <summary>
    ''' NONE, ALIGN_TOPLEFT and vsLeftJustify are aliases of VsNone, all equal to 0, so they compare
    ''' equal; only VsCenter differs, at -1.
    ''' </summary>
    Public Enum AlignType
        VsNone = 0
        VsCenter = -1
        NONE = VsNone
        ALIGN_TOPLEFT = VsNone
        vsLeftJustify = VsNone
    End Enum

    Public Enum Shape
        None = 0
        Rectangle = 1
        Squire = 2
        Circle = 3
        Line = 4
    End Enum

    Public Enum ReturnMode
        VsReturnOne = 0
        VsReturnAll
    End Enum

    ''' <summary>
    ''' Values are distinct powers of two, so a combination such as POINT Or LINE gives 3, which no
    ''' single member equals.
    ''' </summary>
    Public Enum VsResultType
        NONE = 0
        POINT = 1
        LINE = 2
        FRAME = 4
    End Enum

    Public Enum InspectLabelType
        NONE = 0
        PASS = 1
        FAIL = 2
        ''' <summary>
        ''' 3 equals PASS Or FAIL (1 Or 2); the two VALUE kinds follow at 4 and 5.
        ''' </summary>
        PASS_AND_FAIL = 3
        VALUE_REAL = 4
        VALUE_INTEGER = 5
    End Enum

    Public Enum InspectStatus
        ''' <summary>
        ''' Passing is 0 and failing is -1, the same encoding as InspectStatusType.
        ''' </summary>
        INSPECT_PASSED = 0
        INSPECT_FAILED = -1
    End Enum

    Public Enum InspectStatusType
        PASSED = 0
        FAIL = -1
    End Enum

    Public Enum VsInspectResult
        InspectNotTested = 0
    End Enum

#End Region
#Region "Vision Tool Interface"
    ''' <summary>
    ''' ResultType is read-only, while ShowResults takes the same VsResultType values and can be
    ''' set.
    ''' </summary>
    Public Interface IVisionTool
        Property Name() As String
        ReadOnly Property Type() As ToolType
        Property xPos() As Single
        Property yPos() As Single
        Property width() As Single
        Property height() As Single
        Property angle() As Single
        Property AngleOffset() As Single
        Property relXpos() As Single
        Property relYpos() As Single
        Property relAngle() As Single
        Property xOffset() As Single
        Property yOffset() As Single
        Property camera() As Integer
        Property toolShape() As Shape
        ReadOnly Property TrainingRequired() As Boolean
        ReadOnly Property HandleTop() As Vs.GHandle
        ReadOnly Property HandleBottom() As Vs.GHandle
        ReadOnly Property HandleLeft() As Vs.GHandle
        ReadOnly Property HandleRight() As Vs.GHandle
        ReadOnly Property HandleAngle() As Vs.GHandleRotate
        Property Results() As Vs.ResultObject
        ReadOnly Property ResultType() As VsResultType
        Property ShowResults() As VsResultType
        Property isComplete() As Boolean
        Property maxResults() As Integer
        ReadOnly Property RelateiveToolList() As System.Collections.ArrayList
        Property AutoSetTool() As Boolean

        Property InspectMax() As Single
        Property InspectMin() As Single
        ReadOnly Property ResultOnNotFound() As Boolean

        Function Dispose() As Integer
        Function Doit(ByVal OperateMode As OperationMode, ByVal RetMode As ReturnMode, ByVal isRemote As Boolean) As Integer
        Function ClearLinks(ByVal Mode As OperationMode) As Integer
        Function ClearRelTool(ByVal vsTool As IVisionTool) As Integer
        Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer
        Function DrawResults(ByVal oMode As OperationMode) As Integer
        Function Show() As Integer
        Function Contains(ByVal Point As System.Drawing.PointF) As Boolean
        Function InitTool(ByVal LoadPath As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObject As System.Drawing.Graphics) As Integer
        Function SaveTool(ByVal SavePath As String) As Integer
        Function Clone() As IVisionTool

        ''' <summary>
        ''' Arrays are passed ByRef, so the implementation can replace them with new arrays rather
        ''' than fill caller-sized ones.
        ''' </summary>
        Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer
        Function SetToolButton(ByRef owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer
        ''' <summary>
        ''' Value is ByRef, so a single call can either read into it or write from it, as chosen by
        ''' Mode.
        ''' </summary>
        Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal PropertyName As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes
        Function GetResultList(ByRef ResultNames() As String, ByRef ResultIndex() As Integer) As Integer
    End Interface
#End Region

End Namespace
