' Applies image operations to a region of a camera image and exposes the settings and results of
' vision tools to a property grid. ImageProcess runs the convolution filters through its Convolve
' window tWindow, which uses the same camera image as source and destination, so the image is
' filtered in place. Thresholding, edge thresholding and binary morphology each build a
' short-lived ObmeRel operator on a rectangle rebuilt from the tool's current geometry. That
' operator reads and writes vsCamI's grayscale plane and is disposed after one run. The tool keeps
' its settings in flat arrays indexed by the enums below: geometry in sSize, inspection values in
' sIns and iIns, and operation settings in iOpr. The BarcodeRead properties store world and
' relative placement in sSize, resolve the world position against the tool in oVt(0) when one is
' set, and re-place the handles after each geometry change.
Imports System.Drawing.Drawing2D
Imports ObmeRel

Partial Public Class Vs

    Partial Public Class ImageProcess
        Implements ObmeRelInterface.IVisionTool

        'Tool Specific Constants
        Public Enum oVisionTools
            ''' <summary>
            ''' The only tool slot, index 0, which is also the only index that oVt's one-element
            ''' array has.
            ''' </summary>
            oRelTool = 0
        End Enum
        ''' <summary>
        ''' Slots in iIns (and, for oInsStt, in sIns): InspectLabel stores its label type in iIns
        ''' slot 1, and InspectionTest writes its pass/error status to sIns slot 2, the same slot
        ''' that sInspect.oInsActual names.
        ''' </summary>
        Public Enum iInspect
            oInsType = 0
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Slots in sIns, which match BarcodeRead's InspectMin at sIns(0) and InspectMax at
        ''' sIns(1).
        ''' </summary>
        Public Enum sInspect
            oInsMin = 0
            oInsMax
            oInsActual
        End Enum
        ''' <summary>
        ''' Slots in iOpr, from 0 to 8; camera at slot 0 is what BarcodeRead's camera property reads
        ''' and writes.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0                             'Camera #
            oWindowMode                             'Get from image
            oBitPlane                               'Get from image
            oIterations
            oThreshold
            oBinaryInvert
            oShowResults
            oMaxResults
            oKernelRadius
        End Enum
        Public Enum sOperate
            none = 0
        End Enum
        ''' <summary>
        ''' Slot names across the tool's arrays: iOpr settings, sSize geometry (the trained window
        ''' is the tool's own absolute geometry), sIns and iIns inspection, and the error slot of a
        ''' result's iData.
        ''' </summary>
        Enum ImageProcessData
            ''' <summary>
            ''' Members take their values from different enums, so several share a number:
            ''' CameraNumber, XTrained, InspectionMinimum and ResultError are all 0. Only the array
            ''' being indexed decides which meaning a value has.
            ''' </summary>
            CameraNumber = iOperate.oCamera
            Iterations = iOperate.oIterations
            LowerLimit = iOperate.oThreshold
            InvertBinary = iOperate.oBinaryInvert
            VsResultGraphicMode = iOperate.oShowResults
            vsMaxResults = iOperate.oMaxResults
            KernelSize = iOperate.oKernelRadius
            ''' <summary>
            ''' 9 is the first number after oKernelRadius (8), so the operation setting takes the
            ''' next free iOpr slot.
            ''' </summary>
            Operation = 9
            ''' <summary>
            ''' The eAsize values put these in sSize slots 0 to 10. For example, ResultXOffSet is 8,
            ''' the slot BarcodeRead's xOffset uses.
            ''' </summary>
            XTrained = eAsize.oXpos
            YTrained = eAsize.oYpos
            WidthTrained = eAsize.oWidth
            HeightTrained = eAsize.oHeight
            AngleTrained = eAsize.oAngle
            AngleRelative = eAsize.oRelAngle
            ResultXOffSet = eAsize.oXoffset
            ResultYOffSet = eAsize.oYoffset
            ResultAngleOffSet = eAsize.oAngleOffset
            InspectionMinimum = sInspect.oInsMin
            InspectionMaximum = sInspect.oInsMax
            ''' <summary>
            ''' Resolves to 2, the status slot that InspectionTest writes.
            ''' </summary>
            InspectionResult = iInspect.oInsStt
            ResultError = 0
        End Enum
        ''' <summary>
        ''' The low 16 bits of the filter flags are errors; bits above them are warnings.
        ''' </summary>
        Enum ResultMask
            ''' <summary>
            ''' 65535 keeps only bits 0 to 15. For example, flags &amp;H10005 give error value 5,
            ''' while the bit at 16 is a warning and is dropped; ResultErrorCode uses the same mask.
            ''' </summary>
            ObjectErrorBitsMask = &HFFFF
        End Enum
        ''' <summary>
        ''' Slots in sSize: 0 and 1 hold the world X and Y, 2 and 3 the width and height, 4 the
        ''' absolute angle, 5 to 7 the position and angle relative to the reference tool, and 8 to
        ''' 10 the result offsets, which is the layout BarcodeRead's placement properties use.
        ''' </summary>
        Public Enum eAsize
            oXpos = 0                           'World Coordinate
            oYpos                               'World Coordinate
            oWidth                               'Get
            oHeight                              'Get
            oAngle                             'World Angle
            oRelXpos                            'Relative Coordinate
            oRelYpos                            'Relative Coordinate
            oRelAngle
            oXoffset
            oYoffset
            oAngleOffset
        End Enum

        'Tool OnScreen Graphics Drawing Objects
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0

        'Image Process Tool Objects
        Private oResult As New ResultObject
        ''' <summary>
        ''' One-element array, so only index 0 is valid.
        ''' </summary>
        Private oVt(0) As ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' 16 slots, of which eAsize names 0 to 10.
        ''' </summary>
        Private sSize(15) As Single
        ''' <summary>
        ''' sIns, iIns, sOpr, iOpr and strOpr each have 21 slots, 0 to 20.
        ''' </summary>
        Private sIns(20) As Single
        Private iIns(20) As Integer
        Private sOpr(20) As Single
        Private iOpr(20) As Integer
        Private strOpr(20) As String

        ''' <summary>
        ''' Values 1 to 9, 14 and 15 are convolution filters run by tWindow. Value 10 runs the edge
        ''' threshold, and 11 to 13 binarize the image, with 12 and 13 then applying morphology;
        ''' PerformOperation branches on these groups.
        ''' </summary>
        Enum OperateMode As Integer
            BINARY_ERODE = 12
            BINARY_DILATE = 13
            BINARY_THRESH = 11
            CONV_FILTER_EDGE_DL = 1
            CONV_FILTER_EDGE_DR = 2
            CONV_FILTER_EDGE_H = 3
            CONV_FILTER_EDGE_V = 4
            CONV_FILTER_GAUSSIAN = 5
            CONV_FILTER_LAPLACIAN = 6
            CONV_FILTER_LAPLACIAN_GAUSSIAN = 7
            CONV_FILTER_LOWPASS = 8
            CONV_FILTER_LOWPASS_H = 14
            CONV_FILTER_LOWPASS_V = 15
            CONV_FILTER_SHARP = 9
            EDGE_THRESH = 10
        End Enum

        ''' <summary>
        ''' Stored as a radius, so the kernel side is 2 * value + 1: 1 gives 3 and 2 gives 5.
        ''' </summary>
        Enum KernelRadius As Integer
            SIZE_3x3 = 1
            SIZE_5X5 = 2
        End Enum

        ''' <summary>
        ''' Kept as an integer in iIns slot 1 and converted to and from the label enum on each
        ''' access.
        ''' </summary>
        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Inspect Label Type")> Public Property InspectLabel() As ObmeRelInterface.InspectLabelType
            Get
                Return [iIns](iInspect.oInsLabelType)
            End Get
            Set(ByVal Value As ObmeRelInterface.InspectLabelType)
                [iIns](iInspect.oInsLabelType) = Value
            End Set
        End Property
        ''' <summary>
        ''' Passes straight through to the Results object, which decides which result the three
        ''' properties below report.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Select Result")> Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("X position of selected result")> ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Y position of selected result")> ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Angle of selected result")> ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property
        ''' <summary>
        ''' Once there are results, the code maps to a name. The no-results code becomes the
        ''' NoResultFound name, and any other code is shown as a CountRotPixels.ResultFlags value.
        ''' Without results, the convolution window's raw flags are cut to their low 16 error bits
        ''' and the number is returned as text; for example, &amp;H10005 gives "5".
        ''' </summary>
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Tool Error Code")> ReadOnly Property ResultErrorCode() As String
            Get
                If (Results.ResultCount <> 0) Then
                    If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then
                        Return PVCOMM.VisionServer.ErrorCodes.NoResultFound.ToString
                    Else
                        Dim x As ObmeRel.CountRotPixels.ResultFlags = Results.ResultErrorCode
                        Return x.ToString
                    End If
                Else
                    Return (CInt(tWindow.iResultFlags) And &HFFFF)
                End If
            End Get
        End Property
        ''' <summary>
        ''' The getter reports the input display mode, and the setter writes both the input and
        ''' output modes so the two stay equal.
        ''' </summary>
        <System.ComponentModel.Category("Display"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Tool display mode")> Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                Return tWindow.eInDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                tWindow.eInDisplayMode = Value
                tWindow.eOutDisplayMode = Value
            End Set
        End Property

        'Constructor
        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As Graphics)
            MyBase.New()
            ' The camera slot takes the current vsCamNum.
            iOpr(ObmeRel.Convolve.PdkVision1Operate.Camera) = vsCamNum
            iOpr(ObmeRel.Convolve.PdkVision1Operate.Iterations) = 0
            eGraphic = Graphics

            Dim toolRect As New ObmeRel.vbVsToolRect
            ' Three centre slots are allocated, and only the X and Y positions are filled below.
            toolRect.dCenter = New Double(2) {}
            Me.ProcessMode = OperateMode.CONV_FILTER_LOWPASS
            Me.Threshold = 128
            Me.InvertBinary = False
            Me.Iterations = 1

            toolRect.dCenter(ObmeRel.vbVsToolRect.RectComponent.eXPosition) = 100
            toolRect.dCenter(ObmeRel.vbVsToolRect.RectComponent.eYPosition) = 100
            toolRect.dAngle = 0
            toolRect.dHeight = 100
            toolRect.dWidth = 100

            ' Source and destination are the same camera image and grayscale plane, so each DoIt
            ' overwrites the pixels it filtered.
            tWindow = New Convolve(camImage.oCamImage, PdkVisionSrcBitPlane.GrayScale, toolRect, camImage.oCamImage)

            tWindow.eInDisplayMode = DisplayMode.NORMAL
            tWindow.eOutDisplayMode = DisplayMode.NORMAL
            ' Seeds the filter type with the raw ProcessMode value, whereas SetToolProperties
            ' assigns the named Convolve.FilterType for each mode.
            tWindow.vbFilterType = ProcessMode
            Me.ConvolutionSize = ConvolutionSize.SIZE_3x3
            Me.InspectLabel = ObmeRelInterface.InspectLabelType.NONE
            InitButtons()
        End Sub

        'Private Functions
        Private Sub setToolHandles()
            oTopHandle.XPos = Me.xPos
            oTopHandle.Ypos = Me.yPos + Me.height / 2
            oBottomHandle.XPos = Me.xPos
            oBottomHandle.Ypos = Me.yPos - Me.height / 2
            oLeftHandle.XPos = Me.xPos - Me.width / 2
            oLeftHandle.Ypos = Me.yPos
            oRightHandle.XPos = Me.xPos + Me.width / 2
            oRightHandle.Ypos = Me.yPos
            oAngleHandle.XPos = Me.xPos - Me.width / 2
            oAngleHandle.YPos = Me.yPos - Me.height / 2
        End Sub
        ''' <summary>
        ''' Writes 0 (pass) to sIns status slot 2 first. Any nonzero flag value from the convolution
        ''' window, including bits above the low 16, changes the status to 1 and copies the raw
        ''' flags into InspectionResult. On a pass, InspectionResult keeps whatever the caller
        ''' passed in. Exceptions are shown in a message box and are not rethrown.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                [sIns](iInspect.oInsStt) = 0 'Pass
                If tWindow.iResultFlags <> 0 Then           'Error occurred set to error
                    [sIns](iInspect.oInsStt) = 1 'Error
                    InspectionResult = tWindow.iResultFlags 'Error defined in PrecisionVision
                    Exit Sub
                End If
            Catch exc As Exception
                MessageBox.Show(exc.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Hides both the input and output overlays of the convolution window.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            tWindow.eInDisplayMode = DisplayMode.INVISIBLE
            tWindow.eOutDisplayMode = DisplayMode.INVISIBLE
        End Sub
        ''' <summary>
        ''' Maps each convolution mode to its Convolve filter type and copies the kernel radius into
        ''' tWindow. Threshold and morphology modes (10 to 13) match no case, so they leave tWindow
        ''' unchanged.
        ''' </summary>
        Private Sub SetToolProperties()
            Select Case ProcessMode
                Case OperateMode.CONV_FILTER_EDGE_DL
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterEdgeDL
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_EDGE_DR
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterEdgeDR
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_GAUSSIAN
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterGaussian
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_EDGE_H
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterEdgeH
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_LAPLACIAN
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterLaplacian
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_LAPLACIAN_GAUSSIAN
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterLaplacGaussian
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_LOWPASS
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterLowpass
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_SHARP
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterSharp
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_EDGE_V
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterEdgeV
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_LOWPASS_H
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterLowPassH
                    tWindow.iKernelRadius = ConvolutionSize
                Case OperateMode.CONV_FILTER_LOWPASS_V
                    tWindow.vbFilterType = ObmeRel.Convolve.FilterType.vbFilterLowPassV
                    tWindow.iKernelRadius = ConvolutionSize
            End Select
        End Sub
        ''' <summary>
        ''' For convolution modes, tWindow.DoIt runs Iterations times on the in-place image, so each
        ''' pass filters the output of the previous pass; for example, 3 iterations of lowpass
        ''' smooth three times. The result of the last DoIt is returned. Other modes and an
        ''' iteration count below 1 return 0.
        ''' </summary>
        Private Function PerformOperation(ByVal Prompt As Boolean) As Integer
            Dim i As Integer
            Dim tResult As Integer = 0

            Select Case ProcessMode
                Case OperateMode.CONV_FILTER_EDGE_DL, OperateMode.CONV_FILTER_EDGE_DR, OperateMode.CONV_FILTER_EDGE_H, OperateMode.CONV_FILTER_EDGE_V, OperateMode.CONV_FILTER_GAUSSIAN, OperateMode.CONV_FILTER_LAPLACIAN, OperateMode.CONV_FILTER_LAPLACIAN_GAUSSIAN, OperateMode.CONV_FILTER_LOWPASS, OperateMode.CONV_FILTER_SHARP, OperateMode.CONV_FILTER_LOWPASS_H, OperateMode.CONV_FILTER_LOWPASS_V
                    For i = 1 To Iterations
                        tResult = tWindow.DoIt
                    Next i
                Case OperateMode.BINARY_THRESH
                    ' The rectangle is rebuilt from the current position and size with the angle
                    ' forced to 0, so these operations ignore any rotation. Its centre array has
                    ' two slots, X and Y.
                    Dim tRec As New vbVsToolRect
                    ReDim tRec.dCenter(1)
                    tRec.dCenter(0) = Me.xPos
                    tRec.dCenter(1) = Me.yPos
                    tRec.dAngle = 0
                    tRec.dHeight = Me.height
                    tRec.dWidth = Me.width
                    ' Without inversion, the band passed to Threshold is Threshold to 255; with
                    ' inversion, it is 0 to Threshold. For example, 128 gives 128 to 255 or 0 to
                    ' 128.
                    If Not Me.InvertBinary Then
                        ThresholdImage(tRec, Me.Threshold, 255)
                    Else
                        ThresholdImage(tRec, 0, Me.Threshold)
                    End If
                Case OperateMode.EDGE_THRESH
                    Dim tRec As New vbVsToolRect
                    ReDim tRec.dCenter(1)
                    tRec.dCenter(0) = Me.xPos
                    tRec.dCenter(1) = Me.yPos
                    tRec.dAngle = 0
                    tRec.dHeight = Me.height
                    tRec.dWidth = Me.width
                    ' Uses the back-difference edge method with the same threshold value.
                    EdgeThresholdImage(tRec, Me.Threshold)
                Case OperateMode.BINARY_ERODE
                    Dim tRec As New vbVsToolRect
                    ReDim tRec.dCenter(1)
                    tRec.dCenter(0) = Me.xPos
                    tRec.dCenter(1) = Me.yPos
                    tRec.dAngle = 0
                    tRec.dHeight = Me.height
                    tRec.dWidth = Me.width
                    ' The image is binarized with the same band as BINARY_THRESH before eroding,
                    ' so erosion works on the thresholded pixels.
                    If Not Me.InvertBinary Then
                        ThresholdImage(tRec, Me.Threshold, 255)
                    Else
                        ThresholdImage(tRec, 0, Me.Threshold)
                    End If
                    ' Each erosion reads the output of the previous one, because the operator
                    ' writes back into the image it reads.
                    For i = 1 To Iterations
                        BMorphErode(tRec)
                    Next
                Case OperateMode.BINARY_DILATE
                    Dim tRec As New vbVsToolRect
                    ReDim tRec.dCenter(1)
                    tRec.dCenter(0) = Me.xPos
                    tRec.dCenter(1) = Me.yPos
                    tRec.dAngle = 0
                    tRec.dHeight = Me.height
                    tRec.dWidth = Me.width
                    ' The same binarization step comes first, so dilation works on the thresholded
                    ' image.
                    If Not Me.InvertBinary Then
                        ThresholdImage(tRec, Me.Threshold, 255)
                    Else
                        ThresholdImage(tRec, 0, Me.Threshold)
                    End If
                    ' Repeated dilation grows regions by one step per pass, because each pass
                    ' reads the previous output.
                    For i = 1 To Iterations
                        BMorphDilate(tRec)
                    Next
            End Select
            Return tResult
        End Function
        ''' <summary>
        ''' Creates a Threshold operator that reads and writes vsCamI's grayscale plane within tRec,
        ''' runs it once and disposes it, so no operator outlives the call.
        ''' </summary>
        Private Sub ThresholdImage(ByVal tRec As vbVsToolRect, ByVal LowerThresh As Integer, ByVal UpperThresh As Integer)
            Dim t As New ObmeRel.Threshold(vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, LowerThresh, UpperThresh, tRec, vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, 0)
            t.DoIt()
            t.Dispose()
        End Sub
        Private Sub EdgeThresholdImage(ByVal tRec As vbVsToolRect, ByVal Thresh As Integer)
            ' The threshold is passed to the constructor and also set on iThreshold before DoIt
            ' runs.
            Dim t As New ObmeRel.EdgeFilter(vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, tRec, ObmeRel.EdgeFilter.Method.BACK_DIFF, Thresh, vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, 0)
            t.iThreshold = Thresh
            t.DoIt()
            t.Dispose()
        End Sub
        ''' <summary>
        ''' A one-shot dilation on vsCamI's grayscale plane within tRec, run in place and then
        ''' disposed.
        ''' </summary>
        Private Sub BMorphDilate(ByVal tRec As vbVsToolRect)
            Dim t As New ObmeRel.BMorph(vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, tRec, ObmeRel.BMorph.Operation.DIALATE, vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, 0)
            t.DoIt()
            t.Dispose()
        End Sub
        ''' <summary>
        ''' A one-shot erosion on vsCamI's grayscale plane within tRec, run in place and then
        ''' disposed.
        ''' </summary>
        Private Sub BMorphErode(ByVal tRec As vbVsToolRect)
            Dim t As New ObmeRel.BMorph(vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, tRec, ObmeRel.BMorph.Operation.ERODE, vsCamI.oCamImage, PdkVisionSrcBitPlane.GrayScale, 0)
            t.DoIt()
            t.Dispose()
        End Sub

    End Class

    <Serializable()> Partial Public Class BarcodeRead
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        'Tool Specific
        <NonSerialized()> Private Const BARCODE_LICENSE As String = "YOUR_BARCODE_LICENSE_KEY"

        ''' <summary>
        ''' Neither this flag nor the button arrays are serialized, so they start at their default
        ''' values after deserialization.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames As String()
        <NonSerialized()> Private oButtonEnabled As Boolean()

        'Image Process Tool Objects

        'Public Properties
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Tool Shape")> Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property
        <System.ComponentModel.Category("Status"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Vision tool has been executed")> Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property
        ''' <summary>
        ''' Each handle property returns the same object that setToolHandles repositions, so callers
        ''' see the updated positions.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleTop() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleBottom() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleLeft() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleRight() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> ReadOnly Property HandleAngle() As Vs.GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public Property Results() As Vs.ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As Vs.ResultObject)
                oResult = Value
            End Set
        End Property
        <System.ComponentModel.Category("1. Identity"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Vision Tool Name")> Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property
        <System.ComponentModel.Category("1. Identity"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(True), System.ComponentModel.Description("Vision Tool Type")> ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsBarcodeReader
            End Get
        End Property

        'Placement / Size
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Width of Tool")> Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal Value As Single)
                sSize(2) = Value
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Height is kept in sSize(3), and setting it moves the handles.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Height of Tool")> Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal Value As Single)
                sSize(3) = Value
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' With a reference tool set, the world position is computed from the stored relative
        ''' offsets in sSize(5) and (6). Both world coordinates are cached in sSize(0) and (1), so
        ''' reading X also refreshes the stored Y.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("X Position")> Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim tPoint As New PointF
                    tPoint = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = tPoint.X
                    sSize(1) = tPoint.Y
                    Return tPoint.X
                Else
                    Return sSize(0)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Stores world X, then recomputes both relative offsets from the world pair. The Y
                ' used is whatever sSize(1) holds at that moment, so setting yPos afterwards
                ' recomputes the offsets again.
                sSize(0) = Value
                Dim tPoint As New PointF
                tPoint = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = tPoint.X
                sSize(6) = tPoint.Y
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Mirrors xPos: reading Y with a reference tool also refreshes the cached X in sSize(0).
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Y Position")> Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim tPoint As New PointF
                    tPoint = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(1) = tPoint.Y
                    sSize(0) = tPoint.X
                    Return tPoint.Y
                Else
                    Return sSize(1)
                End If
            End Get
            Set(ByVal Value As Single)
                sSize(1) = Value
                Dim tPoint As New PointF
                tPoint = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = tPoint.X
                sSize(6) = tPoint.Y
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Without a reference tool the getter reports 0 and the setter stores 0, so relative Y
        ''' stays at 0 until a reference tool exists.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Relative Y Position")> Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(6)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' The getter reports 0 without a reference tool. The setter stores the value in either
        ''' case, so sSize(5) can hold a nonzero value while the getter still returns 0.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Relative X Position")> Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(5)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(5) = Value
                Else
                    sSize(5) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' Same pattern for the relative angle in sSize(7): the getter reports 0 without a
        ''' reference tool, and the setter always stores the value.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Relative Angle")> Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(7)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                    sSize(7) = Value
                Else
                    sSize(7) = Value
                End If
                setToolHandles()
            End Set
        End Property
        ''' <summary>
        ''' The getter always returns 0, and with a reference tool it also resets sSize(4). The
        ''' setter turns a world angle into a relative angle in sSize(7) only when a reference tool
        ''' exists. In every case, it leaves the absolute angle at 0.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Angle")> Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If oVt(0) IsNot Nothing Then
                    sSize(4) = 0
                    Return sSize(4)
                Else
                    Return sSize(4)
                End If
            End Get
            Set(ByVal Value As Single)
                If oVt(0) IsNot Nothing Then
                    sSize(7) = vsGetRelativeAngle(oVt(0), Value)
                End If
                sSize(4) = 0
                setToolHandles()
            End Set
        End Property

        'Operation
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("Automatically Set tool properties."), System.ComponentModel.Browsable(False)> Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property
        ''' <summary>
        ''' Accepts values from 1 to 24. Any other value shows an error box and falls back to camera
        ''' 1; for example, 0 and 25 both become 1.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Camera Number (1-6)")> Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                If (Value > 0) And (Value <= 24) Then
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Training Required")> ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        'Inspection Properties
        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Inspect Min Value")> Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property
        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Inspect Max Value")> Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

        'Results Properties
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Show Result Graphics")> Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return iOpr(19)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(19) = Value
            End Set
        End Property
        ''' <summary>
        ''' sSize slots 8, 9 and 10 hold the X, Y and angle offsets, matching eAsize.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("X offset applied to result")> Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Y offset applied to result")> Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Angle offset applied to result")> Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Description("Maximum number of requested results")> Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(20)
            End Get
            Set(ByVal Value As Integer)
                iOpr(20) = Value
            End Set
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Result Type")> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property
        ''' <summary>
        ''' True when iOpr(12) is nonzero; this property offers no setter.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(CType(0, Integer)), System.ComponentModel.Browsable(True), System.ComponentModel.Description("Output result if not found")> ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return iOpr(12) <> 0
            End Get
        End Property
        ''' <summary>
        ''' Builds a new list on each call, holding either nothing or the single reference tool.
        ''' Changing the returned list does not change oVt.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim icArr As New System.Collections.ArrayList
                If oVt(0) IsNot Nothing Then icArr.Add(oVt(0))
                Return icArr
            End Get
        End Property

    End Class

End Class
