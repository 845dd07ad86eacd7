' Sets up a blob-finding vision tool and holds its settings and results. Its settings live in the
' integer and single arrays iOpr, sOpr, iIns and sIns, indexed by ToolOpr and ToolIns values, and
' the property-grid properties read and write those slots. The constructor builds a Connectivity
' finder over the whole camera frame. Before a run, SetToolProperties copies the stored settings
' into that finder and SetToolGraphics picks its overlays. After a run, InspectionTest checks one
' measurement against InspectMin and InspectMax, and the Result properties read values back from
' Results.
Imports System.ComponentModel
Imports System.Math
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface

Partial Public Class Vs

    Partial Public Class FindBlob
        Implements IVisionTool


        ''' <summary>
        ''' These are the four edge handles and the rotation handle that setToolHandles places
        ''' around the tool rectangle. NonSerialized keeps them out of the saved tool state, so they
        ''' must be set again after loading.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0

        ''' <summary>
        ''' These are capacity limits for the Connectivity finder. New overwrites them with 5000,
        ''' 10000 and 20000 before building the finder, so on that path these initial values never
        ''' reach it.
        ''' </summary>
        <System.NonSerialized()> Private iMaxBlobs As Integer = 300
        <System.NonSerialized()> Private iMaxBlobTableSize As Integer = 5000
        <System.NonSerialized()> Private iMaxRuns As Integer = 10000

        ''' <summary>
        ''' This is the backing field for isDebugEnabled.
        ''' </summary>
        <NonSerialized()> Private debugMode As Boolean = False


        Private oResult As New ResultObject
        ''' <summary>
        ''' These arrays are the tool's saved parameters. Each property below reads or writes one
        ''' slot, so every ToolOpr or ToolIns index used must stay within 0 to 20, or 0 to 15 for
        ''' sSize.
        ''' </summary>
        Private sSize(15) As Single
        Private sIns(20) As Single
        Private iIns(20) As Integer
        Private sOpr(20) As Single
        Private iOpr(20) As Integer

        Private oVt(0) As IVisionTool

        ''' <summary>
        ''' Builds two parallel arrays that pair each result name with its index in ResultsData,
        ''' matched by position. ReDim replaces whatever arrays the caller passed in, leaving twelve
        ''' entries numbered 0 to 11.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList
            'This function enables special result for a vision tool to be available
            'on this tool
            ReDim ResultNames(11)
            ReDim RIndex(11)
            ResultNames(0) = "ResultBlobArea"
            RIndex(0) = ResultIdx.RESULT_BLOB_AREA

            ResultNames(1) = "ResultPerimLength"
            RIndex(1) = ResultIdx.RESULT_PERIM_LENGTH

            ResultNames(2) = "ResultMajorAxisAngle"
            RIndex(2) = ResultIdx.RESULT_BLOB_MAJOR_AXIS_ANGLE

            ResultNames(3) = "ResultMajorAxisLength"
            RIndex(3) = ResultIdx.RESULT_BLOB_MAJOR_AXIS_LENGTH

            ResultNames(4) = "ResultMaxNumBlobs"
            RIndex(4) = ResultIdx.RESULT_NUM_BLOBS

            ResultNames(5) = "ResultMaxRadiusAngle"
            RIndex(5) = ResultIdx.RESULT_BLOB_MAX_RADIUS_ANGLE

            ResultNames(6) = "ResultRadiusLength"
            RIndex(6) = ResultIdx.RESULT_BLOB_MAX_RADIUS_LENGTH

            ResultNames(7) = "ResultMinorAxisAngle"
            RIndex(7) = ResultIdx.RESULT_BLOB_MINOR_AXIS_ANGLE

            ResultNames(8) = "ResultMinorAxisLength"
            RIndex(8) = ResultIdx.RESULT_BLOB_MINOR_AXIS_LENGTH

            ResultNames(9) = "ResultMinRadiusAngle"
            RIndex(9) = ResultIdx.RESULT_BLOB_MIN_RADIUS_ANGLE

            ResultNames(10) = "ResultMinRadiusLength"
            RIndex(10) = ResultIdx.RESULT_BLOB_MIN_RADIUS_LENGTH

            ' ResultObjectIdx is paired with index 0, the same slot that the ResultObjectIdx
            ' property reads.
            ResultNames(11) = "ResultObjectIdx"
            RIndex(11) = 0
        End Function

#Region "Tool Properties"

#Region "Input Properties"
        ''' <summary>
        ''' The getter shows "NONE" when no reference tool is linked. The setter links the first
        ''' tool in the global list whose property name equals the value.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.Description("Select a tool name from the defined vision tools."), System.ComponentModel.TypeConverter(GetType(Vs.ToolList)), System.ComponentModel.DefaultValue("")> Public Property RelativeToolName() As String
            Get
                If oRelTool Is Nothing Then
                    Return "NONE"
                End If
                Return VsGlobal.vsGetPropertyName(oRelTool)
            End Get
            Set(ByVal Value As String)
                ' The link is cleared before the search, so a name that matches nothing, such as
                ' "NONE", leaves the tool unlinked.
                oRelTool = Nothing
                VsGlobal.vsSelectedRelChanged = True
                Dim oT As IVisionTool

                For Each oT In VsGlobal.vsToolList
                    If (VsGlobal.vsGetPropertyName(oT) = Value) Then
                        ' The circular-link check runs before assignment. On a loop it shows an
                        ' error and returns with oRelTool still Nothing.
                        If (VsGlobal.vsCheckCircularLink(oT, Me.Name, Me.Type) = True) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        ' xPos, yPos and angle are read before the reference changes and written
                        ' back after it. Whatever they gave under the old reference is then
                        ' reassigned under the new one.
                        Dim tempx As Double = xPos
                        Dim tempy As Double = yPos
                        Dim tempa As Double = angle

                        oRelTool = oT

                        xPos = tempx
                        yPos = tempy
                        angle = tempa

                        ' Handles are moved to match the restored position, and the first match
                        ' ends the search, so a duplicate name links to the earlier tool.
                        setToolHandles()
                        Return
                    End If
                Next

            End Set
        End Property

        ''' <summary>
        ''' New starts this at the full frame area. For example, a 640 by 480 frame gives 307200.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Max Area"), DefaultValue(100000)> Public Property MaxArea() As Integer
            Get
                MaxArea = iOpr(ToolOpr.TOOL_MAX_BLOB_AREA)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_MAX_BLOB_AREA) = Value
            End Set
        End Property

        <CategoryAttribute("3. Operation"), DescriptionAttribute("Min Area"), DefaultValue(10)> Public Property MinArea() As Integer
            Get
                MinArea = iOpr(ToolOpr.TOOL_MIN_BLOB_AREA)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_MIN_BLOB_AREA) = Value
            End Set
        End Property


        ''' <summary>
        ''' This is the black-to-white threshold. AutoThreshImage overwrites it, and
        ''' SetToolProperties passes it to lBlackToWhite.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Image Threshold"), DefaultValue(30)> Public Property Threshold() As Integer
            'Black to White Threshold
            Get
                Threshold = iOpr(ToolOpr.TOOL_BW_THRESHOLD)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_BW_THRESHOLD) = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid. ObjectColor forces it to 255 each time the color is set.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DescriptionAttribute("White to Black Threshold"), DefaultValue(30), Browsable(False)> Public Property WhiteToBlack() As Integer
            Get
                WhiteToBlack = iOpr(ToolOpr.TOOL_WB_THRESHOLD)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_WB_THRESHOLD) = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting the color also sets WhiteToBlack to 255 and Background to 255 for dark objects
        ''' or 0 otherwise. Changing the color therefore overwrites any earlier value in either of
        ''' those.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Object Color (Dark or Light)"), DefaultValue(False)> Public Property ObjectColor() As ObjectType
            Get
                ObjectColor = iOpr(ToolOpr.TOOL_BLOB_COLOR)
            End Get
            Set(ByVal Value As ObjectType)
                iOpr(ToolOpr.TOOL_BLOB_COLOR) = Value
                WhiteToBlack = 255
                If (Value = ObjectType.DARK_OBJECT) Then
                    Background = 255
                Else
                    Background = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid, and normally driven by ObjectColor rather than set directly.
        ''' </summary>
        <CategoryAttribute("3. Operation"), DescriptionAttribute("Background Brightness"), DefaultValue(False), Browsable(False)> Public Property Background() As Integer
            Get
                Background = iOpr(ToolOpr.TOOL_BACKGROUND)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_BACKGROUND) = Value
            End Set
        End Property

        <CategoryAttribute("3. Operation"), DescriptionAttribute("Tool Return Mode"), DefaultValue(0), Browsable(True)> Public Property BlobFindMode() As ReturnType
            Get
                BlobFindMode = iOpr(ToolOpr.TOOL_FIND_MODE)
            End Get
            Set(ByVal Value As ReturnType)
                iOpr(ToolOpr.TOOL_FIND_MODE) = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter always returns 0, so the grid shows 0 after each use. Any assignment,
        ''' including 0, runs AutoThreshImage and then one edit-mode Doit; the assigned value itself
        ''' is never examined.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Auto Thresh (set to none zero to trigger"), DefaultValue(10)> Public Property AutoThresh() As Integer
            Get
                Return 0
            End Get

            Set(ByVal Value As Integer)
                'Supposed to run the auto threshold
                AutoThreshImage()
                Call Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

            End Set


        End Property


        ''' <summary>
        ''' SetToolProperties passes this to the finder as lMinHoleArea. New starts it at 100.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Min Hole Area"), DefaultValue(10)> Public Property MinHoleArea() As Integer
            Get
                MinHoleArea = iOpr(ToolOpr.TOOL_MIN_HOLE_AREA)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_MIN_HOLE_AREA) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored in its own iOpr slot. New starts it at 500.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Max Hole Area"), DefaultValue(10)> Public Property MaxHoleArea() As Integer
            Get
                MaxHoleArea = iOpr(ToolOpr.TOOL_MAX_HOLE_AREA)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_MAX_HOLE_AREA) = Value
            End Set
        End Property


        ''' <summary>
        ''' Keeps the exact Single in sOpr(0) and a rounded Integer copy in iOpr(15). CInt rounds
        ''' halves to even, so 2.5 stores 2 and 3.5 stores 4. The getter returns the unrounded
        ''' Single.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Max Radius Length (0 = disabled)"), DefaultValue(0)> Public Property MaxRadiusLength() As Single
            Get
                MaxRadiusLength = sOpr(0)
            End Get
            Set(ByVal Value As Single)
                sOpr(0) = Value
                iOpr(15) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as MaxRadiusLength, using sOpr(1) and iOpr(16).
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Min  Radius Length (0=disabled)"), DefaultValue(0)> Public Property MinRadiusLength() As Single
            Get
                MinRadiusLength = sOpr(1)
            End Get
            Set(ByVal Value As Single)
                sOpr(1) = Value
                iOpr(16) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' True is stored as &amp;HFFFFFFFF, which as an Integer is -1 with all bits set. The
        ''' getter treats any nonzero slot as True.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Ignore Clipped Blobs"), DefaultValue(0)> Public Property IgnoreClipped() As Boolean
            Get
                IgnoreClipped = (iOpr(ToolOpr.TOOL_IGNORE_CLIPPED_BLOBS) <> 0)
            End Get
            Set(ByVal Value As Boolean)
                If (Value = True) Then iOpr(ToolOpr.TOOL_IGNORE_CLIPPED_BLOBS) = &HFFFFFFFF Else iOpr(ToolOpr.TOOL_IGNORE_CLIPPED_BLOBS) = 0
            End Set
        End Property
        ''' <summary>
        ''' New starts this at 20.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Perimeter Sample Rate"), DefaultValue(1)> Public Property SampleRate() As Integer
            Get
                SampleRate = iOpr(ToolOpr.TOOL_PERIMETER_SAMPLE_RATE)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ToolOpr.TOOL_PERIMETER_SAMPLE_RATE) = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid. It only toggles debugMode.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), DescriptionAttribute("Log if object settings if enabled."), DefaultValue(False), Browsable(False)> Public Property isDebugEnabled() As Boolean
            Get
                Return debugMode
            End Get
            Set(ByVal Value As Boolean)
                debugMode = Value
            End Set
        End Property
#End Region

#Region "Inspection Setting"
        ''' <summary>
        ''' A value of 0, which New sets as NONE, turns inspection off, and InspectPassed then
        ''' reports N/A.
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Type"), DefaultValue(0)> Public Property InspectType() As ToolInspectType
            Get

                InspectType = iIns(ToolIns.TOOL_INSPECT_TYPE)
            End Get
            Set(ByVal Value As ToolInspectType)
                iIns(ToolIns.TOOL_INSPECT_TYPE) = Value
            End Set
        End Property

        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Label Type"), DefaultValue(0)> Public Property InspectLabel() As InspectLabelType
            Get
                InspectLabel = iIns(ToolIns.TOOL_INSPECT_LABEL)
            End Get
            Set(ByVal Value As InspectLabelType)
                iIns(ToolIns.TOOL_INSPECT_LABEL) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reports Pass only when the integer result slot is 0. Any other value reports Fail, and
        ''' N/A takes priority whenever inspection is off.
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Status"), DefaultValue(0)> Public ReadOnly Property InspectPassed() As String
            Get
                If iIns(ToolIns.TOOL_INSPECT_TYPE) = 0 Then Return "N/A"
                If iIns(ToolIns.TOOL_INSPECT_RESULT) = 0 Then Return "Pass" Else Return "Fail"
            End Get
        End Property

        ''' <summary>
        ''' Shows the last value InspectionTest stored. This is either the measured value or, when
        ''' the finder flagged an error, its low 16 flag bits.
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), DescriptionAttribute("Inspect Actual Result"), DefaultValue(0)> Public ReadOnly Property InspectActual() As String
            Get
                InspectActual = CStr(sIns(ToolIns.TOOL_INSPECT_RESULT))
            End Get
        End Property

#End Region

#Region "Result Properties"
        ''' <summary>
        ''' The Result properties read from Results, which holds the currently selected result. Each
        ''' is a direct view with no caching.
        ''' </summary>
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("X position of selected result"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultXPos() As Single
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Y position of selected result"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultYPos() As Single
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Angle of selected result"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultAngle() As Single
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Blob Area"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultBlobArea() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_AREA)
            End Get
        End Property
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Major Axis Angle"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMajorAxisAngle() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MAJOR_AXIS_ANGLE)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Minor Axis Angle, -360 to 360"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMinorAxisAngle() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MINOR_AXIS_ANGLE)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Min Radius Angle, -360 to 360"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMinRadiusAngle() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MIN_RADIUS_ANGLE)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Max Radius Angle, -360 to 360"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMaxRadiusAngle() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MAX_RADIUS_ANGLE)
            End Get
        End Property

        ''' <summary>
        ''' The blob count is held as a Single in ResultsData and converted with CInt for display.
        ''' </summary>
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Max Number of Blobs, 0-n"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultNumPerBlobs() As Integer
            Get
                Return CInt(Results.ResultsData(ResultIdx.RESULT_NUM_BLOBS))
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 0, the index that GetResultList pairs with ResultObjectIdx.
        ''' </summary>
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Blob Index"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultObjectIdx() As Integer
            Get
                Return CInt(Results.ResultsData(0))
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Major Axis Length, mm"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMajorAxisLength() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MAJOR_AXIS_LENGTH)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Minor Axis Length, mm"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMinorAxisLength() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MINOR_AXIS_LENGTH)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Max Radius Length, mm"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMaxRadiusLength() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MAX_RADIUS_LENGTH)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Min Radius Length, mm"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultMinRadiusLength() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_BLOB_MIN_RADIUS_LENGTH)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Perimeter Length, pixels"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultPerimeterLength() As Single
            Get
                Return Results.ResultsData(ResultIdx.RESULT_PERIM_LENGTH)
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Number of results available"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultCount() As Integer
            Get
                ResultCount = Results.ResultCount
            End Get
        End Property


        ''' <summary>
        ''' Results.ResultCount is used as a Boolean here, so any nonzero count takes the first
        ''' branch. An angle-out-of-range code is named from the vision server's enum, and any other
        ''' code is named as a Connectivity.ResultFlags value.
        ''' </summary>
        <System.ComponentModel.Category("6. Results"), System.ComponentModel.Description("Tool Error"), System.ComponentModel.DefaultValue(0)> Public ReadOnly Property ResultErrorCode() As String
            Get
                If Results.ResultCount Then
                    If (Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.PATTERN_ANGLE_OUT_OF_RANGE) Then
                        ResultErrorCode = CType(PVCOMM.VisionServer.ErrorCodes.PATTERN_ANGLE_OUT_OF_RANGE, PVCOMM.VisionServer.ErrorCodes).ToString
                    Else
                        ResultErrorCode = CType(Results.ResultErrorCode, Connectivity.ResultFlags).ToString
                    End If
                Else
                    ' With no results, the low 16 bits of the finder's flags are shown as decimal
                    ' text. For example, flags &H10003 display as "3".
                    ResultErrorCode = CStr(CInt(blobFinder.iResultFlags) And &HFFFF)
                End If
            End Get
        End Property
#End Region

#Region "Display Properties"

        ''' <summary>
        ''' Has no backing field here; it reads and writes the finder directly, so blobFinder must
        ''' already exist, which New ensures.
        ''' </summary>
        <CategoryAttribute("Display"), DescriptionAttribute("Tool display mode"), DefaultValue(0), Browsable(False)> Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                DisplayMode = Me.blobFinder.eDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                Me.blobFinder.eDisplayMode = Value
            End Set
        End Property

#End Region

#End Region

        ''' <summary>
        ''' Order matters here. Settings are defaulted first, then a full-frame region is converted
        ''' to millimetres, then the finder is built with that region and the raised capacities, and
        ''' only then is InitButtons called. Camera data comes from VsGlobal.vsCamI.
        ''' </summary>
        Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Drawing.Graphics)

            iOpr(ToolOpr.TOOL_CAM_NUM) = VsGlobal.vsCamNum
            iOpr(ToolOpr.TOOL_SCAN_DIRECTION) = SearchDirectionHorizontal.SEARCH_HORZ_RIGHT

            iOpr(ToolOpr.TOOL_MIN_BLOB_AREA) = 100
            iOpr(ToolOpr.TOOL_MIN_HOLE_AREA) = 100
            iOpr(ToolOpr.TOOL_MAX_HOLE_AREA) = 500

            ' The largest allowed blob is the whole frame, so no area cap applies by default.
            iOpr(ToolOpr.TOOL_MAX_BLOB_AREA) = VsGlobal.vsFrameWidth * VsGlobal.vsFrameHeight
            iOpr(ToolOpr.TOOL_BW_THRESHOLD) = 128
            iOpr(ToolOpr.TOOL_BLOB_COLOR) = ObjectType.LIGHT_OBJECT
            ' Throughout this tool, -1 and 0 serve as on/off flag values, matching VB's True (-1)
            ' and False (0).
            iOpr(ToolOpr.TOOL_GRAYSCALE_INPUT) = -1
            iOpr(ToolOpr.TOOL_THRESHOLD_MODE) = 1
            iOpr(ToolOpr.TOOL_PERIMETER_SAMPLE_RATE) = 20

            eGraphic = Graphics

            iIns(ToolIns.TOOL_INSPECT_LABEL) = InspectLabelType.NONE
            iIns(ToolIns.TOOL_INSPECT_TYPE) = ToolInspectType.NONE
            ' Only InspectMax is set here, to 100. InspectMin keeps whatever value it already has.
            InspectMax = 100

            'Initialize with a random VsToolRect Structure
            Dim tempRect As vbVsImRect
            Dim tempToolRect As vbVsToolRect
            tempToolRect = New vbVsToolRect
            ' dCenter has to exist with two elements, x and y, before ConvertRect or the finder
            ' uses it; ReDim(1) gives indices 0 and 1.
            ReDim tempToolRect.dCenter(1)


            'Initialize with a random VsImRect Structure
            tempRect = New vbVsImRect
            ' The pixel rectangle spans the whole frame with inclusive extents. A 640 by 480 frame
            ' gives iWidth 639 and iHeight 479. ConvertRect then fills tempToolRect in millimetres
            ' from it, so the first search region is the entire image.
            tempRect.iX = 0
            tempRect.iY = 0
            tempRect.iHeight = VsGlobal.vsFrameHeight - 1
            tempRect.iWidth = VsGlobal.vsFrameWidth - 1
            VsGlobal.vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.IMAGE_TO_MM, tempToolRect, tempRect)

            ' These overwrite the field initializers so the finder is built with the larger
            ' tables.
            iMaxBlobs = 5000
            iMaxBlobTableSize = 10000
            iMaxRuns = 20000

            ' The finder starts on the global camera image with the full-frame region and shows
            ' labels with operation results.
            blobFinder = New Connectivity(VsGlobal.vsCamI.oCamImage, tempToolRect, ObmeRel.DisplayMode.LABEL_OPERATION_RESULT, iMaxBlobs, iMaxBlobTableSize, iMaxRuns)
            blobFinder.yGrayscaleInput = -1
            Call InitButtons()

        End Sub

        ''' <summary>
        ''' Builds a tool rectangle from the tool's current center and size and runs AutoThreshold
        ''' on the current camera image. A DoIt return of 0 or more counts as success, and the first
        ''' computed threshold becomes Threshold; a negative return leaves Threshold unchanged. The
        ''' finder is not rerun here, which is why the AutoThresh setter calls Doit afterward.
        ''' </summary>
        Public Sub AutoThreshImage()
            Dim myAuto As New CamImage.AutoThreshold
            Dim tempToolRect As vbVsToolRect
            tempToolRect = New vbVsToolRect
            ReDim tempToolRect.dCenter(1)
            tempToolRect.dCenter(0) = xPos
            tempToolRect.dCenter(1) = yPos
            tempToolRect.dWidth = width
            tempToolRect.dHeight = height
            myAuto.oCamImage = VsGlobal.vsCamI.oCamImage
            myAuto.tToolRect = tempToolRect

            If myAuto.DoIt >= 0 Then
                Threshold = myAuto.iThresholds(0)
            End If


        End Sub

        ''' <summary>
        ''' Positions use only the center, width and height, not angle, with larger y treated as the
        ''' top. For example, center (10,20), width 4 and height 6 give top (10,23), bottom (10,17),
        ''' left (8,20), right (12,20) and the angle handle at (8,17).
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + height / 2

            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - height / 2

            oLeftHandle.XPos = xPos - width / 2
            oLeftHandle.Ypos = yPos

            oRightHandle.XPos = xPos + width / 2
            oRightHandle.Ypos = yPos

            oAngleHandle.xPos = xPos - width / 2
            oAngleHandle.yPos = yPos - height / 2
        End Sub

        ''' <summary>
        ''' Compares one measurement, chosen by InspectType, against InspectMin and InspectMax with
        ''' inclusive bounds. With min 10 and max 100, an area of 100 passes and 100.5 fails. A
        ''' failure sets InspectStatus to -1. Nothing here sets a passing status, so the value the
        ''' caller put in InspectStatus stands when the check passes.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As VisionResult)
            Try

                Dim lVal As Integer
                Dim sVal As Single

                ' The stored actual value is reset so that an unmatched inspect type, such as
                ' NONE, leaves 0.
                sIns(ToolIns.TOOL_INSPECT_RESULT) = 0


                ' Any nonzero flag value counts as flagged. The masked flags become the actual
                ' value, and the sub returns without touching InspectStatus.
                If blobFinder.iResultFlags Then  'if result was flagged
                    sIns(ToolIns.TOOL_INSPECT_RESULT) = CInt(blobFinder.iResultFlags) And &HFFFF
                    InspectionResult.InspectActual = sIns(ToolIns.TOOL_INSPECT_RESULT)
                    Exit Sub
                End If

                Select Case CType(iIns(ToolIns.TOOL_INSPECT_TYPE), ToolInspectType)
                    ' The blob count comes from the finder's total count rather than from
                    ' InspectionResult.sData.
                    Case ToolInspectType.NUM_BLOB_FOUND
                        lVal = blobFinder.iNumTotalBlobs
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = lVal
                        If (lVal < InspectMin) Or (lVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    ' Area, and each case after it, reads the selected result's value from sData
                    ' at its ResultIdx slot.
                    Case ToolInspectType.BLOB_AREA
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_AREA)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    ' From here on, each case also copies the measured value into
                    ' InspectionResult.InspectActual before the range check.
                    Case ToolInspectType.MAJOR_AXIS_ANGLE 'BLOB_MAJOR_AXIS_ANGLE
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MAJOR_AXIS_ANGLE)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MAJOR_LENGTH 'BLOB_MAJOR_AXIS_LENGTH
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MAJOR_AXIS_LENGTH)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MAX_RADIUS 'BLOB_MAX_RADIUS_LENGTH
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MAX_RADIUS_LENGTH)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MAX_RADIUS_ANGLE 'BLOB_MAX_RADIUS_ANGLE
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MAX_RADIUS_ANGLE)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MINOR_AXIS_ANGLE 'BLOB_MINOR_AXIS_ANGLE
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MINOR_AXIS_ANGLE)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MINOR_LENGTH 'BLOB_MINOR_AXIS_LENGTH
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MINOR_AXIS_LENGTH)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MIN_RADIUS_ANGLE 'RESULT_BLOB_MIN_RADIUS_ANGLE (NOT AVG RADIUS DEGREES)
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MIN_RADIUS_ANGLE)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    Case ToolInspectType.MIN_RADIUS  'RESULT_BLOB_MIN_RADIUS_LENGTH (NOT AVG RADIUS LENGTH)
                        sVal = InspectionResult.sData(ResultIdx.RESULT_BLOB_MIN_RADIUS_LENGTH)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                            Exit Sub
                        End If

                    ' This is the last case, so it needs no Exit Sub; reaching End Select has the
                    ' same effect.
                    Case ToolInspectType.PERIM_LENGTH 'BLOB_PERIMETER_LENGTH
                        sVal = InspectionResult.sData(ResultIdx.RESULT_PERIM_LENGTH)
                        sIns(ToolIns.TOOL_INSPECT_RESULT) = sVal
                        InspectionResult.InspectActual = sVal
                        If (sVal < InspectMin) Or (sVal > InspectMax) Then
                            InspectionResult.InspectStatus = -1
                        End If

                End Select

            Catch ex As Exception
                ' Errors are shown in a message box and not rethrown, so the caller continues with
                ' whatever InspectStatus holds.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Boundary and centroid drawing are on for every listed ResultMode. The axis modes add the
        ''' best-fit ellipse, and the radius modes add radii. A ResultMode not listed leaves the
        ''' draw flags as they were.
        ''' </summary>
        Private Sub SetToolGraphics(ByVal oMode As OperationMode, ByVal Index As Integer)

            Select Case ResultMode
                Case ResultModeType.RESULT_BLOB_CENTER
                    blobFinder.yDrawBoundary = -1
                    blobFinder.yDrawBoundingBox = 0
                    blobFinder.yDrawCentroid = -1
                    blobFinder.yDrawBestEllipse = 0
                    blobFinder.yDrawRadii = 0
                Case ResultModeType.RESULT_BLOB_MAJOR_AXIS, ResultModeType.RESULT_BLOB_MINOR_AXIS
                    blobFinder.yDrawBoundary = -1
                    blobFinder.yDrawBoundingBox = 0
                    blobFinder.yDrawCentroid = -1
                    blobFinder.yDrawBestEllipse = -1
                    blobFinder.yDrawRadii = 0
                Case ResultModeType.RESULT_BLOB_MAX_RADIUS, ResultModeType.RESULT_BLOB_MIN_RADIUS
                    blobFinder.yDrawBoundary = -1
                    blobFinder.yDrawBoundingBox = 0
                    blobFinder.yDrawCentroid = -1
                    blobFinder.yDrawBestEllipse = 0
                    blobFinder.yDrawRadii = -1
                Case ResultModeType.RESULT_BLOB_PERIMETER
                    blobFinder.yDrawBoundary = -1
                    blobFinder.yDrawBoundingBox = 0
                    blobFinder.yDrawCentroid = -1
                    blobFinder.yDrawBestEllipse = 0
                    blobFinder.yDrawRadii = 0
            End Select

            ' In run mode, the global overlay setting decides the label mode. In edit mode, the
            ' rule is the same as GraphicOn.
            If (oMode = OperationMode.VsRunMode) Then
                Select Case VsGlobal.vsToolOverlay
                    Case VsGlobal.GraphicMode.GraphicAutomatic
                        Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_AUTOMATIC

                        ' A positive Index switches to the operation label, and otherwise the
                        ' automatic label is used. GraphicOff turns labels off whatever the Index.
                        If Index > 0 Then Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_OPERATION
                    Case VsGlobal.GraphicMode.GraphicOff
                        Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_OFF
                    Case VsGlobal.GraphicMode.GraphicOn
                        If (Index > 0) Then Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_OPERATION Else Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_AUTOMATIC

                End Select
            Else
                If (Index > 0) Then Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_OPERATION Else Me.blobFinder.eDisplayMode = ObmeRel.DisplayMode.LABEL_AUTOMATIC
            End If

        End Sub

        ''' <summary>
        ''' Copies the saved settings into the finder, so it must run before the finder is used, or
        ''' the finder keeps its earlier values. sBackground receives the ObjectColor enum value,
        ''' and yThreshold is set to 1 each time.
        ''' </summary>
        Private Sub SetToolProperties()
            'Set the properties with saved settings

            blobFinder.yGrayscaleInput = -1
            blobFinder.yThreshold = 1
            blobFinder.lBlackToWhite = Me.Threshold
            blobFinder.lWhiteToBlack = WhiteToBlack
            blobFinder.sBackground = Me.ObjectColor
            blobFinder.lMaxArea = MaxArea
            blobFinder.lMinArea = MinArea
            blobFinder.lMinHoleArea = MinHoleArea

        End Sub

    End Class

End Class
