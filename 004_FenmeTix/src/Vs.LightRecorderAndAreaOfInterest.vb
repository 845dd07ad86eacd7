' Two rectangle-based vision tools. LightRecorder.PerformOperation measures the gray level inside
' its rectangle again and again for RecordTime seconds, paces the samples to DesiredSampleRate,
' and packs value and elapsed-time pairs into one VisionResult. While it runs, ShowStatus keeps a
' status dialog open on a second thread until the shared vsToolAbort flag turns True.
' AreaOfInterest keeps its geometry and settings at fixed indices of sSize and iOpr, and can hold
' its position relative to a reference tool in oVt(0). Its Doit runs oVt(1) first when copying to
' a buffer, then runs oVt(0), and adds one result for each usable reference result, or a single
' result when there is no reference. Doit caches its outcome through isComplete until ClearLinks
' resets it, and Draw either paints the outline, handles and result boxes or runs Doit in edit
' mode.
Option Strict Off
Option Explicit On

Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports System.Threading

Partial Public Class Vs

#Region " VS Light Recorder "
    Partial Public Class LightRecorder
        Implements FenmeTix.ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' oRelTool is 0, the same index AreaOfInterest uses into oVt for its reference tool.
        ''' </summary>
        Public Enum oVisionTools
            oRelTool 'Tool used as a reference for roation and translation, first tool in list
        End Enum

        ''' <summary>
        ''' The order matches the literal sSize indices that AreaOfInterest uses: 0 and 1 for
        ''' position, 2 and 3 for size, 4 for angle, 5 to 7 for the relative values and 8 to 10 for
        ''' the offsets.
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
        ''' oInsStt is 2, the iIns slot that AreaOfInterest.Doit zeroes before each inspection.
        ''' </summary>
        Public Enum iInspect
            oInsType = 0 '0-FOUND
            oInsLabelType = 1 '0 NO LABEL
            oInsStt = 2 '0-(camera=0),1-(ToolOK)


        End Enum

        Public Enum sInspect
            oInsMin = 0 'Inspect Min Value
            oInsMax
            oInsActual 'returns the actual found position


        End Enum

        ''' <summary>
        ''' Values 0, 6 and 7 match the iOpr slots that AreaOfInterest reads for camera, ShowResults
        ''' and maxResults; slot 8, used for JpegQuality, has no member here.
        ''' </summary>
        Public Enum iOperate
            oCamera = 0

            oShowResults = 6
            oMaxResults '7
        End Enum

        Public Enum sOperate
            oTimeout 'Time to search for a find
            oDesiredSample
            oMode    '0 - MEAN, 1 - MAX, 2 - min
        End Enum

        ''' <summary>
        ''' sActualTime is 1, which is where PerformOperation puts the first sample's elapsed time,
        ''' since it writes times at odd sData indices.
        ''' </summary>
        Public Enum ResultIndex
            sActualTime = 1

        End Enum

        Public Enum SWInspectType
            NONE
        End Enum

#Region "Private Procedures"


        ''' <summary>
        ''' Returns 0 on success, -1 when a recording is already running, an ErrorCodes value on
        ''' acquire or processing failure or abort, and -999 on any exception. Each normal finish,
        ''' failures included, adds exactly one VisionResult to Results, whose sData alternates gray
        ''' value and sample duration.
        ''' </summary>
        Private Function PerformOperation() As Integer
            'Record the gray level of the tool area over time
            Dim ObjectErrorCode As Integer = 0
            Dim iResults As Integer
            ' Next free slot in sData. It is even at the top of each pass: the gray value goes at
            ' this index and the elapsed time at the next one.
            Dim iFirstTime As Integer
            Dim StartTime As Double
            Dim TActual As Double
            Dim PixelCount As Integer

            Try
                'Make Tool AOI
                If vsToolBusy Then
                    ' A call made while another recording runs returns -1 at once. It leaves the
                    ' busy and abort flags as the running call set them.
                    ObjectErrorCode = -1
                    Return ObjectErrorCode
                End If
                ' This is set before any work, so the exits that follow must clear it again; the
                ' end of the Try block and the Catch both do so.
                vsToolBusy = True
                vsToolAbort = False
                Dim vsTrec2 As New ObmeRel.vbVsToolRect
                vsTrec2.dCenter = New Double(1) {}
                vsTrec2.dCenter(0) = xPos
                vsTrec2.dCenter(1) = yPos
                vsTrec2.dWidth = width
                vsTrec2.dHeight = height
                ' The same x, y, width and height also go into vsTrec2, which is the rectangle
                ' that CountPixels measures.
                SetAOI(xPos, yPos, width, height)

                'Create a new result object
                Dim vsVisionResult As New VisionResult
                ' Indices 0 to 10000 give 10001 slots. The loop stops once iFirstTime passes 9999,
                ' so at most 5000 value and time pairs are written and index 10000 is never used.
                vsVisionResult.sData = New Single(10000) {}

                'Create a new pixel object based on specs
                Dim vsproc As ObmeRel.CountPixels = Nothing


                'Acquire an image from the camera
                If vsCamI.Acquire(ObmeRel.CamImage.Wait.WaitContVideo) Then
                    ' Any nonzero Acquire return counts as failure here. vsproc is still Nothing
                    ' on this path, which is why the Dispose near the end is guarded.
                    ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                    GoTo Recording_Complete
                End If


                ' The pixel counter is built once on the camera image. Each DoIt in the loop then
                ' measures the current frame inside vsTrec2.
                vsproc = New ObmeRel.CountPixels(vsCamI.oCamImage, ObmeRel.CountPixels.Mode.VsPixGray, 7, vsTrec2, -1)


                'Get an image
                StartTime = DateAndTime.Timer
                TActual = 0
                ' Only a negative return fails at this point, whereas the acquires before and
                ' inside the loop fail on any nonzero value.
                If vsCamI.Acquire(ObmeRel.CamImage.Wait.WaitContVideo) < 0 Then
                    ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                    GoTo Recording_Complete
                End If

                'Display the LightRecorder Status Thread
                Dim vsStatusThread As New Threading.Thread(AddressOf ShowStatus)
                ' The dialog runs on its own thread so the sampling loop never waits for it; the
                ' thread ends once vsToolAbort becomes True or the dialog reports done.
                vsStatusThread.Start()
                vsToolAbort = False 'allow the user to abort in the status box
                vsPixelCount = 0
                Console.WriteLine("Entering WHILE LOOP")
                ObjectErrorCode = 0
                iFirstTime = 0
                Dim SampleTime As Double
                Dim WaitTime As Double

                ' The time limit is checked only at the top of each pass, so the last sample and
                ' its wait can run past RecordTime.
                While DateAndTime.Timer - StartTime < RecordTime
                    ' SampleTime marks the start of this pass; both the pacing wait and the stored
                    ' duration are measured from it.
                    SampleTime = ElapsedTime.TimerValue()
                    'Acquire an image  Read the light level
                    If vsCamI.Acquire(ObmeRel.CamImage.Wait.WaitContVideo) Then
                        ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                        Exit While
                    End If
                    'Call Process
                    If vsproc.DoIt() <> 0 Then
                        ' A nonzero DoIt result ends the recording as Failed, and the samples
                        ' gathered so far are kept.
                        ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.Failed
                        Exit While
                    End If

                    ' Any GrayMode other than these three leaves the value slot at 0. CInt rounds
                    ' half to even, so a mean of 126.5 is stored as 126 and a mean of 127.5 as
                    ' 128.
                    Select Case GrayMode
                        Case oprMode.MAX
                            vsVisionResult.sData(iFirstTime) = vsproc.iMaxPixelVal
                        Case oprMode.LINEAR_AVERAGE
                            vsVisionResult.sData(iFirstTime) = CInt(vsproc.dMean)
                        Case oprMode.MIN
                            vsVisionResult.sData(iFirstTime) = vsproc.iMinPixelVal
                    End Select

                    'Test User Abort
                    If vsToolAbort Then
                        ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.Failed
                        Exit While
                    End If

                    'Determine if we are at the desired sample rate.
                    If DesiredSampleRate <> 0 Then
                        ' The wait repeats until the pass has lasted DesiredSampleRate. For
                        ' example, with a rate of 50 and 20 already spent acquiring and counting,
                        ' WaitTime is 30, and one sleep usually finishes the wait.
                        While ((ElapsedTime.TimerValue() - SampleTime) * 1000 < DesiredSampleRate)
                            WaitTime = DesiredSampleRate - (ElapsedTime.TimerValue() - SampleTime) * 1000
                            ' Thread.Sleep takes whole milliseconds, and with Option Strict Off
                            ' the Double is narrowed to Integer. A remaining 0.4 therefore rounds
                            ' to a zero sleep, and the loop spins again.
                            Thread.Sleep(WaitTime)
                            ' Sleep(0) gives up the rest of the time slice, so short remaining
                            ' waits do not hold the CPU in a tight loop.
                            System.Threading.Thread.Sleep(0)
                        End While
                    End If

                    ' The duration of the whole pass, wait included, is stored after the value.
                    ' With the 50 rate above this is about 50, and with DesiredSampleRate 0 it is
                    ' just the capture and count time.
                    vsVisionResult.sData(iFirstTime + 1) = CInt((ElapsedTime.TimerValue() - SampleTime) * 1000)

                    'Advance to the next sample
                    iFirstTime += 2
                    ' Reaching 10000 means the sData slots are used up, so recording ends even
                    ' though RecordTime has not passed.
                    If iFirstTime > 9999 Then GoTo Recording_Complete
                End While

' The label is reached at the end of the loop, through Exit While, and through GoTo from either
' failed first acquire. In every case the code below trims the array and publishes the result.
Recording_Complete:
                ' After three full samples iFirstTime is 6, so the array is cut to indices 0 to 5.
                ' With no samples it stays 0 and keeps one element.
                If iFirstTime > 1 Then iFirstTime = iFirstTime - 1
                ' At the sample cap iFirstTime is 10000 and becomes 9999, which keeps exactly 5000
                ' value and time pairs.
                ReDim Preserve vsVisionResult.sData(iFirstTime)

                vsEnv.Display(vsCamI.oCamImage, -1, -1)
                ' DoEvents lets pending window messages, including the status dialog's, be handled
                ' before the result is built.
                System.Windows.Forms.Application.DoEvents() 'PERMIT USER ABORT
                'Set Result Variables

                vsVisionResult.Xpos = xPos
                vsVisionResult.Ypos = yPos
                vsVisionResult.Theta = angle
                vsVisionResult.ObjectErrorCode = ObjectErrorCode
                ' The image is displayed again only for success and Failed; an acquire failure
                ' leaves the display as it was.
                Select Case ObjectErrorCode
                    Case 0
                        vsVisionResult.ObjectErrorCodeString = "Success"
                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    Case PVCOMM.VisionServer.ErrorCodes.Failed
                        vsVisionResult.ObjectErrorCodeString = "Operation Failed"
                        vsEnv.Display(vsCamI.oCamImage, -1, -1)
                    Case PVCOMM.VisionServer.ErrorCodes.AcquireFailed
                        vsVisionResult.ObjectErrorCodeString = "Acquire Failed"
                    Case Else
                        vsVisionResult.ObjectErrorCodeString = "Unknown Error"
                End Select
                Console.WriteLine(vsVisionResult.ObjectErrorCodeString)

                'Add the results to the array

                Results.Results.Add(vsVisionResult)

                ' vsproc is still Nothing when the first acquire failed, so Dispose is called only
                ' when the counter was created.
                If vsproc IsNot Nothing Then vsproc.Dispose()

                ' Setting the flag True is what ends ShowStatus's loop and closes the dialog; busy
                ' is cleared last so a new call cannot start while the flags are still being set.
                vsToolAbort = True
                vsToolBusy = False
                Console.WriteLine("Returning From Sense")
                Return ObjectErrorCode
            Catch ex As Exception
                ' The same two flags are reset here so that the dialog closes and later calls are
                ' not refused. The caller sees -999 and no result is added.
                vsToolAbort = True
                vsToolBusy = False
                Return -999
            End Try

        End Function

        ''' <summary>
        ''' Runs on the thread started by PerformOperation. It creates, shows and closes the dialog
        ''' on that thread and pumps its messages with DoEvents, because this thread has no message
        ''' loop of its own.
        ''' </summary>
        Private Sub ShowStatus()
            'Display a dialog until operation complete
            Dim WorkingBox As New dlgStatus2
            WorkingBox.SetStatus = vsMotionInfo
            WorkingBox.Show()
            WorkingBox.TopMost = True

            ' This polls continuously without sleeping until PerformOperation sets vsToolAbort or
            ' the dialog reports GplStatusDone.
            While vsToolAbort = False
                WorkingBox.GplSenseInfo = "Recording ... "
                WorkingBox.SetStatus = "Light Recorder"
                If WorkingBox.GplStatusDone Then Exit While
                System.Windows.Forms.Application.DoEvents()
            End While

            WorkingBox.Close()
        End Sub
#End Region

    End Class
#End Region

#Region " Area of Interest "
    <Serializable()> _
    Partial Public Class AreaOfInterest
        Implements FenmeTix.ObmeRelInterface.IVisionTool
#Region "IVisionTool variables"
        '	Handle-defined collision zone for this vision tool
        <NonSerialized()> Dim trec As vbVsToolRect
        ''' <summary>
        ''' InitTool is the only shown place that sets this. As a NonSerialized field it is Nothing
        ''' after deserialization until InitTool runs again.
        ''' </summary>
        <NonSerialized()> Dim eGraphic As System.Drawing.Graphics

        ''' <summary>
        ''' Not serialized, so a deserialized tool starts with isComplete False and runs on its
        ''' first Doit.
        ''' </summary>
        <NonSerialized()> Dim oIsComplete As Boolean
        ''' <summary>
        ''' Button names and enabled flags are handed out as they are by GetToolButtons; InitTool
        ''' fills them through InitButtons.
        ''' </summary>
        <NonSerialized()> Dim oButtonNames() As String
        <NonSerialized()> Dim oButtonEnabled() As Boolean
        <NonSerialized()> Dim oCurrentFile As String
#End Region

#Region "private variables"

        'Tool Results

        'Tool Name
        Private ToolName As String


        'Vision Tools used in operation

        'Vision Tools Inspection Values

        'Vision Tools string values and inspection responses


#End Region

#Region "IVisionTool Properties"
        ''' <summary>
        ''' While this is True, Doit returns oLastResult without running again. Doit sets it at its
        ''' end and ClearLinks clears it.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Vision tool has been executed"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.Category("Status")> Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        ''' <summary>
        ''' InitTool creates the handle objects only when it is given a non-Nothing path; until then
        ''' these return whatever the fields hold.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        ''' <summary>
        ''' Doit clears and refills Results.Results on each real run, and InitTool replaces the list
        ''' when given a path.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

#End Region

#Region "Public Properties"
        ''' <summary>
        ''' The shape is always Rectangle, and values passed to the setter are discarded.
        ''' </summary>
        <System.ComponentModel.Description("Tool Shape"), _
        System.ComponentModel.Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property
#Region "1 Identity"
        <System.ComponentModel.Description("Vision Tool Name"), _
        System.ComponentModel.Category("1. Identity"), _
        System.ComponentModel.DefaultValue(0)> Public Property Name() As String Implements IVisionTool.Name
            Get
                Return ToolName
            End Get
            Set(ByVal Value As String)
                ToolName = Value
            End Set
        End Property

        <System.ComponentModel.Description("Vision Tool Type"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Category("1. Identity")> Public ReadOnly Property Type() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsAreaOfInterest
            End Get
        End Property
#End Region

#Region "2 Placement / Size"
        ''' <summary>
        ''' Each size change calls setToolHandles so the drag handles follow the new rectangle.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.Description("Width of Tool"), _
        System.ComponentModel.DefaultValue(0)> Public Property width() As Single Implements IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal Value As Single)
                sSize(2) = Value
                setToolHandles()
            End Set
        End Property

        <System.ComponentModel.Category("2. Placement / Size"), _
         System.ComponentModel.Description("Height of Tool"), _
        System.ComponentModel.DefaultValue(0)> Public Property height() As Single Implements IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal Value As Single)
                sSize(3) = Value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' With a reference tool, the absolute position is derived from the relative offsets in
        ''' sSize(5) and sSize(6) each time it is read. Without one, the stored sSize(0) is
        ''' returned.
        ''' </summary>
        <System.ComponentModel.Description("X Position"), _
         System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property xPos() As Single Implements IVisionTool.xPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim pointf2 As New PointF
                    ' Both cached coordinates are refreshed here, so reading xPos also updates the
                    ' stored y that the yPos setter later uses.
                    pointf2 = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(0) = pointf2.X
                    sSize(1) = pointf2.Y
                    Return pointf2.X
                Else
                    Return (sSize(0))
                End If
            End Get
            Set(ByVal Value As Single)
                ' The new x and the stored y are turned into relative offsets against oVt(0).
                ' Setting x and then y updates the offsets twice, and the second time both values
                ' are current.
                sSize(0) = Value
                Dim pointf2 As New PointF
                pointf2 = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = pointf2.X
                sSize(6) = pointf2.Y
                setToolHandles()
            End Set
        End Property


        <System.ComponentModel.Description("Y Position"), _
         System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property yPos() As Single Implements IVisionTool.yPos
            Get
                If oVt(0) IsNot Nothing Then
                    Dim pointf2 As New PointF
                    pointf2 = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))
                    sSize(1) = pointf2.Y
                    sSize(0) = pointf2.X
                    Return pointf2.Y
                Else
                    Return (sSize(1))
                End If
            End Get
            Set(ByVal Value As Single)
                sSize(1) = Value
                Dim pointf2 As New PointF
                pointf2 = vsGetRelativePosition(oVt(0), sSize(0), sSize(1))
                sSize(5) = pointf2.X
                sSize(6) = pointf2.Y
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Without a reference tool this reads 0 and the setter stores 0, so a relative y is kept
        ''' only while a reference exists.
        ''' </summary>
        <System.ComponentModel.Description("Relative Y Position"), _
         System.ComponentModel.Browsable(True), _
        System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property relYpos() As Single Implements IVisionTool.relYpos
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
        ''' The setter stores the value whether or not a reference exists, but the getter still
        ''' reads 0 while there is none.
        ''' </summary>
        <System.ComponentModel.Description("Relative X Position"), _
         System.ComponentModel.Browsable(True), _
        System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property relXpos() As Single Implements IVisionTool.relXpos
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
        ''' The getter always returns 0, while the setter's sSize(7) is what Doit adds to each
        ''' reference result's Theta.
        ''' </summary>
        <System.ComponentModel.Description("Relative Angle"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property relAngle() As Single Implements IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return 0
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
        ''' Whatever value is passed, sSize(4) ends at 0, so the drawn rectangle stays axis-aligned.
        ''' With a reference tool the passed angle is first turned into a relative angle in
        ''' sSize(7).
        ''' </summary>
        <System.ComponentModel.Description("Angle"), _
         System.ComponentModel.Browsable(False), _
        System.ComponentModel.Category("2. Placement / Size"), _
        System.ComponentModel.DefaultValue(0)> Public Property angle() As Single Implements IVisionTool.angle
            Get
                If oVt(0) Is Nothing Then
                Else
                    ' With a reference tool the stored angle is forced to 0 on every read, so only
                    ' the standalone tool can report a nonzero sSize(4).
                    sSize(4) = 0
                End If
                Return (sSize(4))
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                Else
                    sSize(7) = vsGetRelativeAngle(oVt(0), Value)
                End If
                sSize(4) = 0
                setToolHandles()
            End Set
        End Property

#End Region

#Region "3 Operation"
        ''' <summary>
        ''' The getter has no body and so returns False, and the setter ignores its value.
        ''' </summary>
        <System.ComponentModel.Description("Automatically Set tool properties."), _
         System.ComponentModel.Browsable(False), _
         System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(False)> Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Camera Number (1-6)")> Public Property camera() As Integer Implements IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal Value As Integer)
                ' Only 1 to 24 is accepted. Any other value, such as 0 or 25, shows a modal
                ' message box and stores camera 1, so this setter can raise UI from wherever it is
                ' called.
                If Value > 0 And Value <= 24 Then iOpr(0) = Value _
                Else System.Windows.Forms.MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", _
                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand) : iOpr(0) = 1
            End Set
        End Property

        <System.ComponentModel.Category("3. Operation"), _
       System.ComponentModel.DefaultValue(90), _
       System.ComponentModel.Description("Image quality for JPEG (.jpg) file save, from 0 to 100")> Public Property JpegQuality() As Integer
            Get
                Return iOpr(8)
            End Get

            Set(ByVal value As Integer)
                ' The value is clamped to 0 to 100: 150 is stored as 100 and -5 as 0.
                value = Math.Min(value, 100)
                value = Math.Max(0, value)
                iOpr(8) = value
            End Set
        End Property

        ''' <summary>
        ''' Always False, so no training step is required before Doit.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.Description("Training Required")> Public ReadOnly Property TrainingRequired() As Boolean Implements IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property
#End Region

#Region "4 Inspection Settings"
        ''' <summary>
        ''' Reads 0 and ignores writes, as does InspectMax below.
        ''' </summary>
        <System.ComponentModel.Description("Inspect Min Value"), _
           System.ComponentModel.Category("4. Inspection Settings"), _
           System.ComponentModel.Browsable(False), _
        System.ComponentModel.DefaultValue(0)> Public Property InspectMin() As Single Implements IVisionTool.InspectMin
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.Description("Inspect Max Value"), _
         System.ComponentModel.DefaultValue(0), _
           System.ComponentModel.Category("4. Inspection Settings")> Public Property InspectMax() As Single Implements IVisionTool.InspectMax
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

#End Region

#Region "5 Results Settings"
        ''' <summary>
        ''' Stored in iOpr(6) and passed to vsDrawResults on each redraw.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), _
         System.ComponentModel.Description("Show Result Graphics"), _
         System.ComponentModel.Category("5. Results Settings")> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements IVisionTool.ShowResults
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' The three offsets are plain storage in sSize(8) to sSize(10); no shown code in this
        ''' class applies them.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Browsable(False), _
         System.ComponentModel.Description("X offset applied to result"), _
           System.ComponentModel.Category("5. Results Settings")> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal Value As Single)
                sSize(8) = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(0), _
         System.ComponentModel.Browsable(False), _
         System.ComponentModel.Description("Y offset applied to result"), _
           System.ComponentModel.Category("5. Results Settings")> Public Property yOffset() As Single Implements IVisionTool.yOffset
            Get
                Return (sSize(9))
            End Get
            Set(ByVal Value As Single)
                sSize(9) = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Browsable(False), _
         System.ComponentModel.Description("Angle offset applied to result"), _
           System.ComponentModel.Category("5. Results Settings")> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return (sSize(10))
            End Get
            Set(ByVal Value As Single)
                sSize(10) = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored in iOpr(7). Doit's own result count is limited by rMode and the reference
        ''' results, not by this value.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), _
       System.ComponentModel.Browsable(False), _
         System.ComponentModel.Description("Maximum number of requested results"), _
           System.ComponentModel.Category("5. Results Settings")> Public Property maxResults() As Integer Implements IVisionTool.maxResults
            Get
                Return (iOpr(7))
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

#End Region

#Region "6 Results"
        ''' <summary>
        ''' Always FRAME, and ResultOnNotFound below is always False.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Result Type"), _
         System.ComponentModel.Browsable(False), _
           System.ComponentModel.Category("6. Results")> ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <System.ComponentModel.Description("Output result if not found"), _
         System.ComponentModel.DefaultValue(0), _
          System.ComponentModel.Browsable(False), _
           System.ComponentModel.Category("6. Results")> ReadOnly Property ResultOnNotFound() As Boolean Implements IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property
#End Region


#End Region

#Region "Public Methods"

        ''' <summary>
        ''' A new list is built on each call and skips empty slots, so it holds zero, one or two
        ''' tools, and changing it does not affect oVt.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements IVisionTool.RelateiveToolList
            Get
                Dim templist As New System.Collections.ArrayList
                If oVt(0) IsNot Nothing Then templist.Add(oVt(0))
                If oVt(1) IsNot Nothing Then templist.Add(oVt(1))
                Return templist
            End Get
        End Property

        ''' <summary>
        ''' Returns oLastResult. An early exit for a self-linked tool returns 0 and leaves
        ''' isComplete False, so the next call checks the link again.
        ''' </summary>
        Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            'Check Cyclical Tool Status
            If isComplete Then Doit = oLastResult : Exit Function
            Dim fAngle As Single
            Dim iErrorCode As Integer = 0
            Dim bFound As Boolean
            Dim oChildResults As VisionResult
            'Do any pre-run functions
            SetToolProperties()

            'Perform Operation
            If Operation = AreaOfInterest.oprMode.COPY_TO_BUFFER And Not (oVt(1) Is Nothing) Then
                ' A tool that names itself as its copy source stops here, before it could recurse
                ' into itself.
                If oVt(1) Is Me Then Exit Function
                ' Edit mode asks linked tools for one result, and any other mode asks for all; the
                ' same rule applies to oVt(0) below.
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then oVt(1).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote) Else oVt(1).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
            End If

            If Not (oVt(0) Is Nothing) Then
                ' Only direct self-reference is caught; oVt(0) is run just after this, so its own
                ' Doit handles any links further on.
                If oVt(0) Is Me Then ' Circular Link Detected
                    Console.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote) Else oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)

                ' With no reference results the else branch clears this tool's results, so the
                ' tool produces nothing that cycle.
                bFound = (oVt(0).Results.ResultCount > 0)

                If bFound Then
                    'Need to reset this results array so the relative tool can't push it over its max based on our data. 
                    Results.Results.Clear()
                    Dim i As Integer
                    Dim ResultCount As Integer
                    Dim ResultIndex As Integer

                    ' Results are selected by a 1-based index, so the loop runs from 1 to
                    ' ResultCount.
                    ResultCount = oVt(0).Results.ResultCount
                    ResultIndex = 0

                    'Record the total number of results
                    For i = 1 To ResultCount
                        oVt(0).Results.ResultSelect = i
                        ' This relative angle sSize(7) plus the reference's Theta is computed for
                        ' each reference result; the child result still stores Theta 0.
                        fAngle = oVt(0).Results.ResultSelected.Theta + sSize(7)
                        iErrorCode = oVt(0).Results.ResultSelected.ObjectErrorCode
                        ' Only the low 16 bits decide success, so an error code of 65536 gives 0
                        ' after the mask and counts as found.
                        If ((iErrorCode And 65535) = 0) Then
                            '''''''''''''''''''''''''''''''
                            'Assign Tool Operation Here
                            SetToolGraphics(oMode, i)
                            If oMode <> ObmeRelInterface.OperationMode.VsEditMode Then
                                ' In edit mode graphics are set but no measurement runs, and the
                                ' return value of this call is not kept.
                                PerformOperation(i)
                            End If

                            '''''''''''''''''''''''''''''''
                            iIns(2) = 0
                            ' iIns(2) is zeroed just before the test, so InspectionTest always
                            ' receives 0 here.
                            InspectionTest(iIns(2))
                            oIsDrawComplete = False
                            ' The same 16-bit mask decides whether this reference result adds a
                            ' child result.
                            If ((oLastResult And 65535) = 0) Then
                                oChildResults = New VisionResult
                                ReDim oChildResults.sData(0)
                                ReDim oChildResults.iData(0)
                                oChildResults.InspectStatus = 0
                                oChildResults.ObjectErrorCode = 0
                                Dim pRec As New ObmeRel.vbVsToolRect
                                Dim bRect As New ObmeRel.vbVsImRect
                                pRec.dCenter = New Double(1) {}
                                oChildResults.Xpos = xPos
                                oChildResults.Ypos = yPos
                                oChildResults.Theta = 0
                                oChildResults.vsToolX = xPos
                                oChildResults.vsToolY = yPos
                                oChildResults.vsToolWidth = width
                                oChildResults.vsToolHeight = height
                                oChildResults.vsToolAngle = 0
                                ' Only added child results advance the index. With three reference
                                ' results where the second has an error, the list becomes child 0,
                                ' the reference's own second result, and child 1.
                                oChildResults.ObjectIndex = ResultIndex
                                ResultIndex += 1
                                'Add the results to the array
                                Results.Results.Add(oChildResults)
                                'Get only one or all
                                If rMode = ObmeRelInterface.ReturnMode.VsReturnOne Then Exit For
                            End If
                        Else
                            ' A failed reference result is passed through as the same object from
                            ' the reference's list, so the failure shows in this tool's results.
                            Dim vsChildResults As VisionResult
                            vsChildResults = New VisionResult
                            vsChildResults = oVt(0).Results.ResultSelected
                            Results.Results.Add(vsChildResults)
                        End If
                    Next
                Else
                    ' No Tools
                    fAngle = 0
                    ' iErrorCode is set to Failed, but Doit still returns oLastResult, which is
                    ' not changed on this path.
                    iErrorCode = PVCOMM.VisionServer.ErrorCodes.Failed
                    Results.Results.Clear()
                End If ' has relative tool found a result
            Else
                ' No relative tool do your tool
                fAngle = sSize(4)

                '''''''''''''''''''''''''''''''
                'Assign Tool Operation Here
                SetToolGraphics(oMode, 0)
                ' The results are cleared before the operation, so the list ends with exactly one
                ' entry for the standalone tool.
                Results.Results.Clear()
                If oMode <> ObmeRelInterface.OperationMode.VsEditMode Then

                    ' Only outside edit mode is oLastResult refreshed; in edit mode the previous
                    ' value is returned.
                    oLastResult = PerformOperation(0)

                End If
                '''''''''''''''''''''''''''''''


                oChildResults = New VisionResult
                ' The single result is added with ObjectErrorCode 0 whatever PerformOperation
                ' returned, so the result list alone does not show a failed measurement.
                ReDim oChildResults.sData(0)
                ReDim oChildResults.iData(0)
                oChildResults.InspectStatus = 0
                oChildResults.ObjectErrorCode = 0
                Dim pRec As New ObmeRel.vbVsToolRect
                Dim bRect As New ObmeRel.vbVsImRect
                pRec.dCenter = New Double(1) {}
                oChildResults.Xpos = xPos
                oChildResults.Ypos = yPos
                oChildResults.Theta = 0
                oChildResults.vsToolX = xPos
                oChildResults.vsToolY = yPos
                oChildResults.vsToolWidth = width
                oChildResults.vsToolHeight = height
                oChildResults.vsToolAngle = 0
                oChildResults.ObjectIndex = 0
                'Add the results to the array
                Results.Results.Add(oChildResults)

                oIsDrawComplete = False   'Make sure the results draw since they can change based on inputs.

                iIns(2) = 0
            End If

            ' This stays True until ClearLinks is called, so every later Doit returns the cached
            ' oLastResult.
            isComplete = True ' Set to true to avoid multiple solves 
            Doit = oLastResult
        End Function


        ''' <summary>
        ''' Always makes this tool run and redraw again. In run mode it also clears results and
        ''' walks down the reference chain; in edit mode it only marks the direct reference as not
        ''' complete. Without a reference, results are left for Doit to clear.
        ''' </summary>
        Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If Not (oVt(0) Is Nothing) Then
                Select Case Mode
                    Case ObmeRelInterface.OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oVt(0).ClearLinks(Mode)
                    Case ObmeRelInterface.OperationMode.VsEditMode
                        oVt(0).isComplete = False
                End Select
            End If
        End Function

        ''' <summary>
        ''' Only oVt(0) is compared and cleared; oVt(1) is left as it is.
        ''' </summary>
        Function ClearRelTool(ByVal vsTool As IVisionTool) As Integer Implements IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then oVt(0) = Nothing
        End Function

        ''' <summary>
        ''' With HandlesOnly it draws the outline, handles and results and returns 0. Otherwise it
        ''' runs Doit in edit mode with one result and returns that code, which is cached once
        ''' isComplete is True.
        ''' </summary>
        Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then

                Dim DisplayColor As System.Drawing.Color = System.Drawing.Color.LightGreen
                Dim xp As New VsDraw
                xp.Rectangle(eGraphic, xPos, yPos, width, height, angle, DisplayColor, DisplayColor)


                setToolHandles()
                Dim pFL As New PointF(xPos, yPos)
                Dim angen As Single
                Dim FillColor As System.Drawing.Color
                Dim OutlineColor As System.Drawing.Color
                ' Handles are drawn with the stored angle only when standalone, matching the angle
                ' getter, which forces 0 under a reference.
                If oVt(0) Is Nothing Then
                    angen = sSize(4)
                Else
                    angen = 0
                End If
                ' Both colors are partly transparent: alpha 200 for the fill and alpha 128 for the
                ' outline, out of 255.
                FillColor = System.Drawing.Color.FromArgb(200, 200, 200, 255)
                OutlineColor = System.Drawing.Color.FromArgb(128, 0, 0, 255)
                vsDrawHandles2(eGraphic, vsCamI, pFL, angen, width, height, OutlineColor, FillColor, False)
                DrawResults(oMode)
            Else
                Dim RetVal As Integer
                ' Edit mode skips PerformOperation inside Doit, so this only updates graphics and
                ' results without measuring.
                RetVal = Me.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    System.Windows.Forms.Application.DoEvents()
                End If
                Return RetVal
            End If
        End Function

        ''' <summary>
        ''' Skips all drawing once oIsDrawComplete is True; Doit clears that flag whenever new
        ''' results are made.
        ''' </summary>
        Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete Then
                Exit Function
            End If

            vsDrawResults(eGraphic, ShowResults, InspectLabelType.NONE, AlignType.VsNone, oMode, oVt(0), Me.Results, oIsDrawComplete, "")
            ' Yellow boxes are drawn only while the global overlay is on and there is at least one
            ' result.
            If Results.ResultCount > 0 And vsToolOverlay = GraphicMode.GraphicOn Then
                Dim i As Integer
                Dim OldResult As Integer
                OldResult = Results.ResultSelect
                Dim ResultIndex As Integer = Results.ResultSelect
                For i = 1 To Results.ResultCount
                    Results.ResultSelect = i
                    Dim xp As New VsDraw
                    Dim swidth As Double
                    Dim sHeight As Double
                    Dim xCen As Double
                    Dim yCen As Double
                    xCen = Results.ResultSelected.vsToolX
                    yCen = Results.ResultSelected.vsToolY
                    swidth = Results.ResultSelected.vsToolWidth
                    sHeight = Results.ResultSelected.vsToolHeight
                    ' Only results with error code 0 get a box. Passed-through failed reference
                    ' results are skipped, and boxes are drawn at angle 0.
                    If Results.ResultErrorCode = 0 Then
                        xp.Rectangle(eGraphic, xCen, yCen, swidth, sHeight, 0, Color.Yellow, Color.Yellow)
                    End If
                Next
                ' The caller's selected result is restored, because the loop changes ResultSelect.
                Results.ResultSelect = OldResult
            End If
        End Function


        ''' <summary>
        ''' No body, so this returns 0 and shows nothing.
        ''' </summary>
        Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        ''' <summary>
        ''' Returns 0. It is the shown place where eGraphic is set, which also restores it after
        ''' deserialization.
        ''' </summary>
        Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            ' With a Nothing path, only the graphics object is stored; the handles, result list
            ' and buttons are not created.
            If Path Is Nothing Then Exit Function 'Create a new tool.......
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate

            '	Create a fixed handle or each new tool
            Dim toolRect As New ObmeRel.vbVsToolRect
            toolRect.dCenter = New Double(1) {}
            ' A fresh list replaces any earlier results.
            Results.Results = New ArrayList
            InitButtons()
        End Function

        ''' <summary>
        ''' Returns 0 and writes nothing to Path.
        ''' </summary>
        Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        ''' <summary>
        ''' Hit testing uses only position and size, which fits the rectangle being kept at angle 0.
        ''' </summary>
        Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Always returns 0; the Try block has no statement that can fail.
        ''' </summary>
        Function Dispose() As Integer Implements IVisionTool.Dispose
            Try
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' The copy is a SensorWindow built on the same camera image and graphics, with this tool's
        ''' settings copied into it.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Dim vsSenseWindow As New SensorWindow(vsCamI, eGraphic)
            vsSenseWindow.Name = Name

            vsSenseWindow.angle = angle

            vsSenseWindow.camera = camera

            vsSenseWindow.height = height

            vsSenseWindow.AngleOffset = AngleOffset

            vsSenseWindow.xOffset = xOffset
            vsSenseWindow.yOffset = yOffset
            ' sSize(7) is read directly because the relAngle getter always returns 0.
            vsSenseWindow.relAngle = sSize(7)
            ' Only the reference tool's name is copied, not the oVt objects.
            vsSenseWindow.RelativeToolName = RelativeToolName
            vsSenseWindow.relXpos = relXpos
            vsSenseWindow.relYpos = relYpos
            vsSenseWindow.ShowResults = ShowResults
            vsSenseWindow.toolShape = toolShape
            vsSenseWindow.width = width
            vsSenseWindow.xPos = xPos
            vsSenseWindow.yPos = yPos
            Return vsSenseWindow
        End Function

        ''' <summary>
        ''' The caller receives this tool's own arrays, not copies, so changes made through them
        ''' change the tool. The two color arrays are left untouched and 0 is returned.
        ''' </summary>
        Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function
#End Region

    End Class
#End Region

End Class
