' Supplies property-grid drop-down lists of finder template names, a screen-space edge test
' between a parent and a child tool, and a vision tool that clears, grabs, saves, restores or
' replays the camera image. The two converters rebuild their string arrays on every
' GetStandardValues call, from vsToolList or from the current Finder's templates. Boundary
' converts both tools' rectangles through VsGlobal.vsCamI before comparing edges. Acquire
' implements IVisionTool mostly with fixed or ignored properties. Its Doit dispatches on
' AcquireMode: it configures the driver for the active hardware, grabs, and may save the frame and
' copy it into the per-camera vsCamBufferLast buffer that RESTORE_ORIGINAL reads back.
Option Strict On
Option Explicit On
Imports ObmeRel
Imports System.ComponentModel

Partial Public Class Vs
    Partial Public Class GlobalTemplateList
        Inherits System.ComponentModel.StringConverter
        'Create constant array of toolname instances
        'the best way to do this Is to derive from 
        'System.ComponentModel.StringConverter, And call
        'TypeConverter.StandardValuesCollection 
        'in the GetStandardValues override. 
        'Key override.  StandardValuesCollection will contain our constant list of tool names.
        Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            ' ToolNames is rebuilt from scratch on each call, so the drop-down always reflects the
            ' current vsToolList; slot 0 holds the "New Template" entry.
            ReDim ToolNames(0)
            ToolNames(0) = "New Template"

            Dim I As Integer = 1
            Dim aTool As FenmeTix.ObmeRelInterface.IVisionTool

            ' Null entries and every tool whose Type is not VsFinderTemplate are skipped, so only
            ' finder templates join the list.
            For Each aTool In vsToolList
                If aTool IsNot Nothing Then
                    If aTool.Type = FenmeTix.ObmeRelInterface.ToolType.VsFinderTemplate Then
                        ' ReDim Preserve grows the array by one element and keeps the earlier
                        ' names; with three matching tools the array ends with four entries,
                        ' indices 0 to 3.
                        ReDim Preserve ToolNames(0 To I)
                        ' Each entry is the tool name followed by its type description in
                        ' parentheses, the same format LocalTemplateList produces.
                        ToolNames(I) = aTool.Name & " (" & VsToolTypeDescription(CInt(aTool.Type)) & ")"
                        I = I + 1
                    End If
                End If
            Next
            ' Sorting orders the whole array, so "New Template" lands in alphabetical position
            ' among the tool names rather than staying first.
            Array.Sort(ToolNames)

            ' The collection wraps the sorted array as the values the property grid offers.
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(ToolNames)
        End Function
        ''' <summary>
        ''' True tells the property grid to show a drop-down for properties that use this converter.
        ''' </summary>
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' False makes the list non-exclusive, so the grid also accepts a typed value that is not
        ''' in the list.
        ''' </summary>
        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class 'ToolList
    '
    'used to enumerate tools available to a finder tool
    Public Class LocalTemplateList
        Inherits System.ComponentModel.StringConverter
        'Create constant array of toolname instances
        'the best way to do this Is to derive From 
        'System.ComponentModel.StringConverter, And call
        'TypeConverter.StandardValuesCollection 
        'in the GetStandardValues override. 
        Private ToolNames() As String = {"one", "two", "three", "four"}
        'Key override.  StandardValuesCollection will contain our constant list of tool names.
        Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim oTemplate As FinderTemplate
            Dim oFinder As Finder

            ' The four placeholder names from the field initializer are discarded here; each call
            ' rebuilds the list from the current Finder's templates.
            ReDim ToolNames(0)

            ' The current tool must be a Finder: CType throws InvalidCastException for any other
            ' tool type, and a Nothing vsCurrentTool makes the Templates loop fail.
            oFinder = CType(vsCurrentTool, Finder)
            ' There is no fixed first entry here, so filling starts at index 0 and the first
            ' template takes the slot that ReDim just created.
            Dim I As Integer = 0
            For Each oTemplate In oFinder.Templates
                If oTemplate IsNot Nothing Then
                    ' If the Finder has no non-null templates, the array keeps its single Nothing
                    ' element and that is what the drop-down receives.
                    ReDim Preserve ToolNames(0 To I)
                    ToolNames(I) = oTemplate.Name & " (" & VsToolTypeDescription(CInt(oTemplate.Type)) & ")"
                    I = I + 1
                End If
            Next
            ' Sorting gives the grid an alphabetical list regardless of the template order inside
            ' the Finder.
            Array.Sort(ToolNames)

            Return New StandardValuesCollection(ToolNames)
        End Function
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class 'ToolList

    '
    ' used to determine if a child tool extends beyond a Parent tool's maximum area (width X height)
    '
    Public Class Boundary
        ''' <summary>
        ''' The class holds no state, so each check depends only on its two arguments and the
        ''' current image conversion in VsGlobal.vsCamI.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Returns True when the child's screen rectangle touches or passes any edge of the
        ''' parent's; False only when it lies strictly inside on all four sides.
        ''' </summary>
        Public Function CheckChildBoundary(ByVal Parent As FenmeTix.ObmeRelInterface.IVisionTool, _
        ByVal Child As FenmeTix.ObmeRelInterface.IVisionTool) As Boolean
            ' Perform basic rectangular intersect test; if outside -> return true (beyond boundary)
            ' Convert to image rect
            Dim vsParentRect As vbVsToolRect
            Dim vsParentImRect As vbVsImRect
            ' dCenter must be allocated as a two-element array, index 0 for X and index 1 for Y,
            ' before it is filled; the structure's array field starts as Nothing.
            vsParentRect.dCenter = New Double(1) {}
            vsParentRect.dCenter(0) = Parent.xPos
            vsParentRect.dCenter(1) = Parent.yPos
            vsParentRect.dWidth = Parent.width
            vsParentRect.dHeight = Parent.height

            ' ConvertRect reads the tool rectangle as a center plus width and height and fills
            ' vsParentImRect, which is read below as an integer corner (iX, iY) plus iWidth and
            ' iHeight.
            VsGlobal.vsCamI.ConvertRect(CamImage.ConvType.ConvToScreen, vsParentRect, vsParentImRect)

            Dim vsChildRect As vbVsToolRect
            Dim vsChildImRect As vbVsImRect
            vsChildRect.dCenter = New Double(1) {}
            vsChildRect.dCenter(0) = Child.xPos
            vsChildRect.dCenter(1) = Child.yPos
            vsChildRect.dWidth = Child.width
            vsChildRect.dHeight = Child.height

            ' The child is converted the same way so both rectangles are compared in one
            ' coordinate space.
            VsGlobal.vsCamI.ConvertRect(CamImage.ConvType.ConvToScreen, vsChildRect, vsChildImRect)

            Dim pX, pY, pXE, pYE As Integer
            Dim iX, iY, iXE, iYE As Integer

            iX = vsChildImRect.iX
            pX = vsParentImRect.iX
            iY = vsChildImRect.iY
            pY = vsParentImRect.iY
            ' The E values are the right and bottom edges: a rectangle at iX 100 with iWidth 50
            ' ends at 150.
            iXE = iX + vsChildImRect.iWidth
            pXE = pX + vsParentImRect.iWidth
            iYE = iY + vsChildImRect.iHeight
            pYE = pY + vsParentImRect.iHeight

            ' The result starts as inside; any of the four edge tests below can set True, and no
            ' later test resets it.
            CheckChildBoundary = False
            ' The tests are inclusive, so a child sharing an edge with its parent counts as
            ' outside. Example: parent spans X 10 to 110 and child X 10 to 60; iX = pX = 10 makes
            ' the result True.
            If iX <= pX Then
                CheckChildBoundary = True
            End If
            If iXE >= pXE Then
                CheckChildBoundary = True
            End If
            ' The vertical tests mirror the horizontal ones, using the top edge and the bottom
            ' edge.
            If iY <= pY Then
                CheckChildBoundary = True
            End If
            If iYE >= pYE Then
                CheckChildBoundary = True
            End If

        End Function 'CheckChildBoundary
    End Class 'Boundary
    ' Acquire object definition
    <Serializable()> _
    Partial Public Class Acquire
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Graphics context that Draw and DrawResults paint on; like the other NonSerialized fields
        ''' it is not written when the tool is serialized and holds its default after
        ''' deserialization.
        ''' </summary>
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics ' current active graphics device context - where to draw graphics primitives
        ''' <summary>
        ''' Backing field for isComplete; ClearLinks resets it to False.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private vsCamFlatField As ObmeRel.CamImage
        <NonSerialized()> Private lastLoadedProject As String


        ''' <summary>
        ''' Earliest time at which the next ACQUIRE_AND_SAVE frame may be saved; it starts at
        ''' DateTime.MinValue, so the first save is never held back.
        ''' </summary>
        <NonSerialized()> Dim oNextAcquireSaveTime As DateTime
        ''' <summary>
        ''' Time of the latest grab that was not retried; Doit compares it with
        ''' oNextAcquireSaveTime.
        ''' </summary>
        <NonSerialized()> Dim oLastAcquireTime As DateTime
        '
        '
        ' Public interface to Acquire Class
        '
        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' A new empty list is returned on every read, so this tool reports no related
                ' tools, and anything added to the returned list is discarded.
                Dim oList As New ArrayList
                Return oList
            End Get
        End Property
        '
        ' AutoSetTool  (property - hide from visibility in Edit window controls)
        '
        <Description("Automatically Set tool properties."), _
        Browsable(False), DefaultValue(False), Category("3. Operation")> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                'return false, autoSet is not applicable
            End Get
            Set(ByVal Value As Boolean)
                'no set action
            End Set
        End Property

        ''' <summary>
        ''' Always False, so this tool never asks for a training step.
        ''' </summary>
        <DefaultValue(0), Description("Training Required"), Browsable(False), Category("3. Operation")> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                TrainingRequired = False
            End Get
        End Property
        '
        'Finder Tool properties (specific properties for this tool)
        '
        <Description("Camera Number (1-6)"), Category("3. Operation"), DefaultValue(0)> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                ' The camera index lives in slot 0 of iOpr; Doit reads it through this property to
                ' index vsCamBin, vsCamInfo and vsCamBufferLast.
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' With DS hardware the index cannot be changed after creation: the new value is
                ' discarded and a message says to pick the camera before creating the Acquire
                ' object.
                If vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_DS Then
                    MessageBox.Show("Cannot change camera index.  " & _
                                    "Select desired camera first and then create new Acquire object.", "Not Allowed.", _
                                     MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf Value > 0 And Value <= 24 Then
                    ' Values from 1 to 24 inclusive are stored unchanged.
                    iOpr(0) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Out-of-range input such as 0 or 25 is not simply rejected: after the error
                    ' message the index is reset to camera 1.
                    iOpr(0) = 1
                End If
            End Set
        End Property
        <Description("Camera Name"), Category("1. Identity"), DefaultValue(0)> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                ' The name is held in slot 0 of oStrings.
                Return oStrings(0)
            End Get
            Set(ByVal Value As String)
                oStrings(0) = Value
            End Set
        End Property
        <Description("Vision Tool Type"), Category("1. Identity"), DefaultValue(0)> ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                ' Fixed at VsAcquisition, so GlobalTemplateList, which keeps only VsFinderTemplate
                ' tools, never lists an Acquire tool.
                Return ObmeRelInterface.ToolType.VsAcquisition
            End Get
        End Property
        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                ' Callers reading Results from this tool always get Nothing and must allow for it.
                Return Nothing 'no results produced by this tool

            End Get
            Set(ByVal Value As ResultObject)
                'Null Set, Results not changeable.
            End Set
        End Property
        <Browsable(False), Description("Tool Shape")> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.None
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)
                'null set, value not to be used.
            End Set
        End Property
        <Category("Size"), Description("Width of Tool"), DefaultValue(0), Browsable(False)> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                ' Reports the full frame width from vsFrameWidth; the setter ignores input, so the
                ' size always follows the current frame.
                Return vsFrameWidth
            End Get
            Set(ByVal Value As Single)
                'Null Set, Not used.
            End Set
        End Property
        <Browsable(False), Description("Height of Tool"), DefaultValue(0), Category("Size")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                ' Reports the full frame height from vsFrameHeight, likewise unaffected by the
                ' setter.
                Return vsFrameHeight
            End Get
            Set(ByVal Value As Single)
                'Null Set, Not used.
            End Set
        End Property
        ''' <summary>
        ''' The empty getter yields 0, the Single default, and the setter ignores input, so the
        ''' position stays at the origin.
        ''' </summary>
        <Description("X Position"), DefaultValue(0), Category("Size"), Browsable(False)> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get

            End Get
            Set(ByVal Value As Single)
                'Null Set, not used
            End Set
        End Property
        <Browsable(False), Description("Y Position"), DefaultValue(0), Category("Size")> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get

            End Get
            Set(ByVal Value As Single)
                'Null Set, not used
            End Set
        End Property
        <Browsable(False), Description("Angle"), DefaultValue(0), Category("Size")> Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' Assigning to the property name inside the getter sets its return value; the
                ' angle is always 0.
                Angle = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, angle Not used
                Return
            End Set
        End Property
        <Browsable(False), Description("Relative Y Position"), Category("Size"), DefaultValue(0)> Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Relative position and angle properties all return 0 and ignore writes, as this
                ' tool is never placed relative to another.
                relYpos = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, relYpos Not used
                Return
            End Set
        End Property
        <Browsable(False), Description("Relative X Position"), Category("Size"), DefaultValue(0)> Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                relXpos = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, relXpos Not used
                Return
            End Set
        End Property
        <Browsable(False), Description("Relative Angle"), Category("Size"), DefaultValue(0)> Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                relAngle = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, relAngle Not used
                Return
            End Set
        End Property

        ''' <summary>
        ''' The result offsets are fixed at 0 because this tool produces no results to offset.
        ''' </summary>
        <Browsable(False), Description("X offset applied to result"), Category("Settings"), DefaultValue(0)> Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                xOffset = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, not used
            End Set
        End Property
        <Browsable(False), Description("Y offset applied to result"), Category("Settings"), DefaultValue(0)> Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                yOffset = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, not used
            End Set
        End Property
        <Browsable(False), Description("Angle offset applied to result"), Category("Settings"), DefaultValue(0)> Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                AngleOffset = 0
            End Get
            Set(ByVal Value As Single)
                'Null Set, not used
            End Set
        End Property
        <Description("Result Type"), Category("6. Results"), DefaultValue(0), Browsable(False)> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                ' NONE matches Results returning Nothing.
                Return ObmeRelInterface.VsResultType.NONE   'Null Result
            End Get
        End Property
        <Category("Settings"), Browsable(False), Description("Show Result Graphics"), DefaultValue(0)> Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' Always NONE; the setter returns without storing anything, so result graphics can
                ' never be turned on for this tool.
                ShowResults = ObmeRelInterface.VsResultType.NONE
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                'null set, value not used
                Return 'no user changes allowed
            End Set
        End Property


        ''' <summary>
        ''' Plain read/write flag backed by oIsComplete; as that field is not serialized, a
        ''' deserialized tool starts as not complete.
        ''' </summary>
        <Description("Vision tool has been executed"), _
         Browsable(False), Category("Status"), DefaultValue(0)> _
            Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property
        ''' <summary>
        ''' The empty getter returns 0 and writes are ignored, since no results are produced.
        ''' </summary>
        <Description("Maximum number of requested results"), _
        Browsable(False), Category("Results"), DefaultValue(0)> _
            Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get

            End Get
            Set(ByVal Value As Integer)
                'null set, not used.
            End Set
        End Property

        ''' <summary>
        ''' The inspection limits likewise read as 0 and ignore writes.
        ''' </summary>
        <Description(""), _
               Browsable(False), DefaultValue(0), Category("Inspect")> _
            Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get

            End Get
            Set(ByVal Value As Single)
                'Null Set, Not used.
            End Set
        End Property

        <Description(""), Category("Inspect"), DefaultValue(0), _
             Browsable(False)> _
        Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get

            End Get
            Set(ByVal Value As Single)
                'Null Set, Not used.
            End Set
        End Property
        '
        '   Perform an Acquire and Display
        '
        Public Function Doit(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal rMode As FenmeTix.ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Doit
            ' iRet collects status codes; cases that reach the end of the Select without a Return
            ' give the function's default result of 0 rather than iRet.
            Dim iRet As Integer

            ' The error flag is cleared at the start of every run, so each call reports only its
            ' own failure.
            oIsError = False

            Select Case AcquireMode
                ' Color cameras have the composite image and each of the three color planes filled
                ' with AcquireFillGrayLevel; monochrome cameras fill the single image.
                Case AcquireModeEnum.CLEAR_BUFFER
                    'Fill with black - then display this (now blank) image.
                    If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                        VsGlobal.vsCamI.FillColor(vsCamI.oCamImage, AcquireFillGrayLevel)
                        VsGlobal.vsCamI.FillColor(vsCamI.oGreenImage, AcquireFillGrayLevel)
                        VsGlobal.vsCamI.FillColor(vsCamI.oRedImage, AcquireFillGrayLevel)
                        VsGlobal.vsCamI.FillColor(vsCamI.oBlueImage, AcquireFillGrayLevel)
                    Else
                        vsCamI.Fill(AcquireFillGrayLevel)
                    End If
                    vsEnv.Display(vsCamI.oCamImage, -1, -1)
                ' This mode neither grabs nor displays; it only writes the current image to disk.
                Case AcquireModeEnum.SAVE_ONLY
                    'used with live video - only save the image.
                    Dim sCounter As Integer
                    Dim iStatus As Integer
                    ' A negative AcquireMaxSaveImages means no limit, and the index comes from
                    ' GetNextIndex; otherwise oRingCounter cycles through 0 to
                    ' AcquireMaxSaveImages inclusive. Example: with a limit of 3 the indices run
                    ' 0, 1, 2, 3, 0, 1.
                    If AcquireMaxSaveImages < 0 Then
                        sCounter = GetNextIndex()
                    Else
                        If oRingCounter > AcquireMaxSaveImages Then oRingCounter = 0
                        sCounter = oRingCounter : oRingCounter += 1
                    End If
                    ' The save status is returned directly to the caller.
                    iStatus = SaveImage(sCounter)
                    Return iStatus
                ' Both modes grab and display a frame; only ACQUIRE_AND_SAVE then saves it.
                Case AcquireModeEnum.NORMAL_ACQUIRE, AcquireModeEnum.ACQUIRE_AND_SAVE
                    oIsError = False
                    'Normal Test acquire
                    ' set environmental settings (binning, etc.)
                    Select Case vsCameraType
                        Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_TVG
                            '
                            '   update acquire params for acquisition (meteor)
                            '
                            Dim ii As Integer
                            ' Current driver settings are read with Inq first, so Set writes the
                            ' other fields back unchanged and replaces only exposure, gain,
                            ' offset, color gains and binning.
                            Dim vsAcquireInfo As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
                            vsAcquireInfo.Inq()
                            vsAcquireInfo.dExposureTime = CDbl(Exposure)
                            vsAcquireInfo.dGain = CDbl(Gain)
                            vsAcquireInfo.dOffset = CDbl(Offset)
                            Dim vsEnvInfo As New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                            ii = vsEnvInfo.Inq()
                            If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                                vsAcquireInfo.dGainRed = CDbl(GainRed)
                                vsAcquireInfo.dGainBlue = CDbl(GainBlue)
                                vsAcquireInfo.dGainGreen = CDbl(GainGreen)
                            End If

                            ' vsCamBin(camera) picks binning per camera: 1 on both axes when it is
                            ' True, 0 otherwise.
                            If vsCamBin(camera) Then
                                vsAcquireInfo.yBinX = 1
                                vsAcquireInfo.yBinY = 1
                            Else
                                vsAcquireInfo.yBinX = 0
                                vsAcquireInfo.yBinY = 0
                            End If
                            ' Set pushes the modified settings to the driver before the grab loop
                            ' below.
                            vsAcquireInfo.Set()
                        ' For DS hardware only the color gains, on color cameras, and the capture
                        ' AOI flag are changed here; exposure, gain and offset are not set in this
                        ' block.
                        Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_DS
                            If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                                Dim ii As Integer
                                Dim vsAcquireInfo As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
                                vsAcquireInfo.Inq()
                                Dim vsEnvInfo As New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                                ii = vsEnvInfo.Inq()
                                vsAcquireInfo.dGainRed = CDbl(GainRed)
                                vsAcquireInfo.dGainBlue = CDbl(GainBlue)
                                vsAcquireInfo.dGainGreen = CDbl(GainGreen)
                                ' With AoiAcquire off, capture AOI is switched off in the driver;
                                ' with it on, the field keeps its current value and SetAOI below
                                ' applies the configured area.
                                If AoiAcquire = False Then
                                    vsAcquireInfo.yEnableCaptureAOI = 0
                                End If
                                vsAcquireInfo.Set()
                            Else
                                Dim ii As Integer
                                Dim vsAcquireInfo As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
                                vsAcquireInfo.Inq()
                                Dim vsEnvInfo As New ObmeRel.VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                                ii = vsEnvInfo.Inq()
                                If AoiAcquire = False Then
                                    vsAcquireInfo.yEnableCaptureAOI = 0
                                End If
                                vsAcquireInfo.Set()
                            End If
                            If AoiAcquire Then VsGlobal.SetAOI(CSng(AoiXpos), CSng(AoiYpos), CSng(AoiWidth), CSng(AoiHeight))
                        ' uEye settings are applied inside the grab loop by uEyeSetProperties.
                        Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_UEYE
                            '   do nothing
                    End Select
                    Dim ctr As Integer
                    Dim dlgTriggerStatus As dlgStatus
                    Dim D As CamImage.CamImageInfo
                    ' ctr counts grab attempts and limits the retry further down.
                    ctr = 0
                    ' The loop body normally runs once and leaves by Exit Do; it repeats only
                    ' through the Continue Do retry after a failed first grab.
                    Do
                        'Start Live Video (if Needed)
                        dlgTriggerStatus = New dlgStatus
                        D = New CamImage.CamImageInfo(vsCamI.oCamImage)
                        Select Case vsCameraType
                            Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_TVG
                                D.Inq()
                                If TriggerEnable = True Then
                                    ' Triggered grabs set asynchronous triggering to -1 and wait
                                    ' up to TriggerTimeout; the status text is set and DoEvents
                                    ' lets the window process pending messages before the blocking
                                    ' acquire.
                                    D.yAsyncTriggered = -1
                                    D.dTimeout = TriggerTimeout
                                    D.Set()
                                    dlgTriggerStatus.Owner = VsGlobal.vsVisionWindowForm.Owner
                                    dlgTriggerStatus.SetStatus = "Waiting for trigger..."
                                    Application.DoEvents()
                                Else
                                    D.yAsyncTriggered = 0
                                    D.Set()
                                End If
                            Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_DS
                                'override meteor settings if necessary
                                DsSetProperties()
                                'get acquire info from camera driver
                                D.Inq()
                                ' DS hardware also takes the trigger edge polarity from
                                ' TriggerActive.
                                If TriggerEnable = True Then
                                    D.yAsyncTriggered = -1
                                    D.iHWTriggerEdgePolarity = TriggerActive
                                    D.dTimeout = TriggerTimeout
                                    D.Set()
                                    dlgTriggerStatus.Owner = VsGlobal.vsVisionWindowForm.Owner
                                    dlgTriggerStatus.SetStatus = "Waiting for trigger..."
                                    Application.DoEvents()
                                Else
                                    ' Untriggered DS grabs use a timeout of 1.
                                    D.dTimeout = 1
                                    D.yAsyncTriggered = 0
                                    D.Set()
                                End If
                            Case ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_UEYE
                                uEyeSetProperties()
                        End Select
                        ' A disabled camera is not grabbed; iRet -1 sends the run to the failure
                        ' path after the loop.
                        If vsCamInfo(camera).IsEnabled = False Then 'make sure camera is active
                            iRet = -1
                        Else
                            ' On a local run with the trigger on, the user may switch to
                            ' free-running for this test: settings are re-read and written back
                            ' untriggered with a timeout of 1. Choosing No keeps triggered mode,
                            ' and the grab waits for the trigger.
                            If TriggerEnable = True And isRemote = False Then
                                If MessageBox.Show("Disable Trigger for testing?", "Local Execute Mode", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    D.Inq()
                                    D.yAsyncTriggered = 0
                                    D.dTimeout = 1
                                    D.Set()
                                Else
                                    Application.DoEvents()
                                End If
                            End If
                            ' Acquire blocks for up to WAIT_MAX_TIME; a negative result means the
                            ' grab failed.
                            iRet = VsGlobal.vsCamI.Acquire(CamImage.Wait.WAIT_MAX_TIME)
                            ctr += 1
                            ' On non-DS hardware with the trigger off, a failed first attempt (ctr
                            ' = 1) is repeated once; a second failure (ctr = 2) falls through. DS
                            ' grabs and triggered grabs are never retried.
                            If vsCameraType <> ObmeRel.VisionEnviron.AcquireHardware.ACQ_HARDWARE_DS Then
                                If iRet < 0 And ctr < 2 And TriggerEnable = False Then dlgTriggerStatus.Dispose() : Continue Do
                            End If
                            ' Recorded after every grab that is not retried, whether it succeeded
                            ' or not; ACQUIRE_AND_SAVE spacing is measured from this time.
                            oLastAcquireTime = DateAndTime.Now
                        End If
                        Exit Do
                    Loop
                    dlgTriggerStatus.Dispose()
                    ' Any grab leaves the tool out of live video, clearing isLiveVideo.
                    isLiveVideo = False

                    If iRet < 0 Then  ' acquisition problem... save message and return; don't display
                        Dim msg As String
                        msg = vsCamI.ErrorString
                        ' An empty driver message is replaced by a fixed text so the message box
                        ' is never blank.
                        If msg.Length = 0 Then msg = "No response data"
                        ' Message boxes appear only on local runs; remote callers get the negative
                        ' code and oIsError.
                        If isRemote = False Then MessageBox.Show(msg, "Acquire Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        oIsError = True
                        Return iRet
                    End If
                    ' Flat-field correction runs before display, saving and buffering, so all
                    ' three see the corrected image.
                    If FlatFieldEnabled Then applyFlatField()

                    'display acquired image   (cant display to "default" device because this form hasnt destructed....)
                    iRet = VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, 0, -1)  'display immediately ( and for entire life of process)
                    ' A display failure is reported on local runs but does not stop the run.
                    If iRet < 0 And isRemote = False Then MessageBox.Show(vsEnv.ErrorString, "Display Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Erasing tool graphics removes overlays that earlier tools left on the image.
                    VsGlobal.vsCamI.EraseToolGraphics(vsCamI.oCamImage)

                    ' For color cameras the layer chosen by ActiveLayer is passed to
                    ' CopyLayerToMonochrome; Monochrome leaves the image as it is.
                    If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                        Select Case Me.ActiveLayer
                            Case ActiveColor.BlueLayer
                                CopyLayerToMonochrome(LayerType.Blue)
                            Case ActiveColor.GreenLayer
                                CopyLayerToMonochrome(LayerType.Green)
                            Case ActiveColor.Monochrome
                                'Do nothing
                            Case ActiveColor.RedLayer
                                CopyLayerToMonochrome(LayerType.Red)
                        End Select
                    End If
                    If Me.AcquireMode = Vs.Acquire.AcquireModeEnum.ACQUIRE_AND_SAVE Then
                        'save this image
                        Dim sCounter As Integer
                        ' With AcquireSaveImageTime in milliseconds, a frame is saved only once
                        ' its grab time has reached oNextAcquireSaveTime. Example with 500: a grab
                        ' at 0 ms saves and sets the next time to 500; a grab at 300 ms returns 0
                        ' unsaved; a grab at 600 ms saves and moves it to 1100.
                        If AcquireSaveImageTime > 0 Then
                            If Me.oNextAcquireSaveTime > Me.oLastAcquireTime Then
                                ' This early return also skips the AcquireBufferImage copy below
                                ' for this frame.
                                Return 0 'too early to save another image, quit.
                            Else
                                Me.oNextAcquireSaveTime = Me.oLastAcquireTime.AddMilliseconds(AcquireSaveImageTime)
                            End If
                        End If
                        ' Same index choice as SAVE_ONLY: GetNextIndex when unlimited, otherwise
                        ' the counter cycling from 0 to AcquireMaxSaveImages.
                        If AcquireMaxSaveImages < 0 Then
                            sCounter = GetNextIndex()
                        Else
                            If oRingCounter > AcquireMaxSaveImages Then oRingCounter = 0
                            sCounter = oRingCounter : oRingCounter += 1
                        End If
                        iRet = SaveImage(sCounter)
                        ' A nonzero save status ends the run before the buffer copy.
                        If iRet <> 0 Then Return iRet
                    End If

                    If AcquireBufferImage Then
                        'save this image in vsCamBufferLast 
                        Dim cpyRect1 As New vbVsToolRect
                        ' The copy rectangle spans the whole frame: its center is the middle pixel
                        ' coordinate and its size is the frame size. Example for 640 by 480:
                        ' center (319.5, 239.5), width 640, height 480.
                        cpyRect1.dCenter = New Double(1) {}
                        cpyRect1.dCenter(0) = (vsFrameWidth - 1) / 2.0
                        cpyRect1.dCenter(1) = (vsFrameHeight - 1) / 2.0
                        cpyRect1.dHeight = vsFrameHeight
                        cpyRect1.dWidth = vsFrameWidth

                        ' The frame goes into this camera's vsCamBufferLast slot, which
                        ' RESTORE_ORIGINAL copies back.
                        Dim vsCopy4 As New Copy(vsCamI.oCamImage, 0, cpyRect1, 0, _
                        VsGlobal.vsCamBufferLast(camera).oCamImage)
                        vsCopy4.DoIt()
                        iRet = CInt(vsCopy4.iResultFlags)
                        vsCopy4.Dispose()
                    End If

                Case AcquireModeEnum.RESTORE_ORIGINAL
                    '
                    'restore vsCamI.oCamImage to what was in the buffer (vsCamBufferLast)
                    Try
                        ' The same full-frame rectangle is used in the opposite direction, from
                        ' this camera's buffer into the live image, which is then redisplayed.
                        Dim cpyRect As New vbVsToolRect
                        cpyRect.dCenter = New Double(1) {}
                        cpyRect.dCenter(0) = (vsFrameWidth - 1) / 2.0
                        cpyRect.dCenter(1) = (vsFrameHeight - 1) / 2.0
                        cpyRect.dHeight = vsFrameHeight
                        cpyRect.dWidth = vsFrameWidth

                        Dim vsCopy3 As New Copy(VsCamBufferLast(camera).oCamImage, 0, cpyRect, 0, vsCamI.oCamImage)
                        vsCopy3.DoIt()
                        vsCopy3.Dispose()

                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    Catch ex As Exception
                        ' Any exception during the restore returns the fixed code 262144 instead
                        ' of propagating.
                        Return 262144
                    End Try
                    '   
                Case AcquireModeEnum.PLAY_FROM_DISK
                    If oIsError Then Exit Select   'cant continue with this error, go home.
                    Dim nextFile As String
                    ' GetNextFile picks the file after oCurrentFile; oCurrentFile advances even
                    ' when loading fails, so the next run moves past a file that would not load.
                    nextFile = GetNextFile(oCurrentFile)
                    iRet = LoadImage(nextFile)
                    oCurrentFile = nextFile
                    ' A load failure sets oIsError, but the layer copy and buffering below still
                    ' run.
                    If iRet <> 0 Then oIsError = True

                    ' The layer selection matches the acquire path, so replayed color images are
                    ' handled like live ones.
                    If VsGlobal.IsCameraColor(VsGlobal.vsCamI) Then
                        Select Case Me.ActiveLayer
                            Case ActiveColor.BlueLayer
                                CopyLayerToMonochrome(LayerType.Blue)
                            Case ActiveColor.GreenLayer
                                CopyLayerToMonochrome(LayerType.Green)
                            Case ActiveColor.Monochrome
                                'Do nothing
                            Case ActiveColor.RedLayer
                                CopyLayerToMonochrome(LayerType.Red)
                        End Select
                    End If

                    If AcquireBufferImage Then
                        'save this image in vsCamBufferLast 
                        Dim cpyRect1 As New vbVsToolRect
                        cpyRect1.dCenter = New Double(1) {}
                        cpyRect1.dCenter(0) = (vsFrameWidth - 1) / 2.0
                        cpyRect1.dCenter(1) = (vsFrameHeight - 1) / 2.0
                        cpyRect1.dHeight = vsFrameHeight
                        cpyRect1.dWidth = vsFrameWidth

                        Dim vsCopy4 As New Copy(vsCamI.oCamImage, 0, cpyRect1, 0, _
                        VsCamBufferLast(camera).oCamImage)
                        vsCopy4.DoIt()
                        ' With buffering on, iRet takes the copy's result flags, so the returned
                        ' value reflects the copy rather than the load.
                        iRet = CInt(vsCopy4.iResultFlags)
                        vsCopy4.Dispose()
                    End If

                    Return iRet
                Case AcquireModeEnum.LIVE_VIDEO
                    ' Live video is started through LiveVideo(True), and Doit then returns 0.
                    LiveVideo(True)
            End Select
        End Function
        ''' <summary>
        ''' Resets the completion and error flags so the tool is ready to run again; returns 0.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsError = False
        End Function
        ''' <summary>
        ''' Does nothing and returns 0, as this tool keeps no related tools.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As FenmeTix.ObmeRelInterface.IVisionTool) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.ClearRelTool
        End Function
        ''' <summary>
        ''' With AoiAcquire set, draws the acquisition area as a green rectangle on eGraphic; oMode
        ''' and HandlesOnly are not used, and the result is 0.
        ''' </summary>
        Public Function Draw(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Draw
            'draw the acquisition area of interest
            If AoiAcquire Then
                Dim oDraw As VsDraw = New VsDraw
                oDraw.Rectangle(eGraphic, CSng(AoiXpos), CSng(AoiYpos), CSng(AoiWidth), CSng(AoiHeight), 0, Color.Green, Color.Green)
            End If
        End Function
        ''' <summary>
        ''' Draws the same AOI rectangle as Draw, since this tool has no results of its own.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As FenmeTix.ObmeRelInterface.OperationMode) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.DrawResults
            'draw the acquisition area of interest
            If AoiAcquire Then
                Dim oDraw As VsDraw = New VsDraw
                oDraw.Rectangle(eGraphic, CSng(AoiXpos), CSng(AoiYpos), CSng(AoiWidth), CSng(AoiHeight), 0, Color.Green, Color.Green)
            End If
        End Function
        ''' <summary>
        ''' Returning Nothing from an Integer function yields 0.
        ''' </summary>
        Public Function Show() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Show
            Return Nothing
        End Function

    End Class 'Acquire

End Class
