' Defines the settings, host-interface members and source links of the inspection-region vision
' tool, a class nested in Vs. Its settings live in small index-addressed arrays (iOpr, iIns, sIns,
' oStr). The public properties only read and write those arrays, so the property grid,
' PropertyQuery and the threshold dialog all edit the same slots. The constructor fills the slots
' with defaults, allocates a 16-bit image buffer, builds a SelfInspectRegion on it and a
' Connectivity blob finder over an inset camera rectangle, and sets up the buttons last. Source
' tools are chosen by display name: FrameSource and PerimeterTool01 to PerimeterTool12 look the
' name up in vsToolList, reject circular links, and store the match in oSourceTool or oInsSources.
Option Strict Off
Option Explicit On
Imports FenmeTix.ObmeRelInterface
Imports System.ComponentModel

Partial Public Class Vs
    ' ****************************************************************************************
    '                                   Inspection Region
    '                                   Module Variables
    ' ****************************************************************************************
    Partial Public Class InspectRegion
        Implements IVisionTool

        ''' <summary>
        ''' Fields marked NonSerialized, here and below, are left out when an instance is
        ''' serialized, so they carry no saved state between sessions.
        ''' </summary>
        <NonSerialized()> Private oResults As New ArrayList

        ''' <summary>
        ''' The constructor leaves these at 0, 0 and False.
        ''' </summary>
        <NonSerialized()> Private oResultCount As Integer = 0
        <NonSerialized()> Private oResultSelected As Integer = 0
        <NonSerialized()> Private oIsDrawComplete As Boolean = False

        ' Global Vision Tool Variables.
        <NonSerialized()> Private oTopHandle As New GHandle
        ''' <summary>
        ''' Four GHandle instances and one GHandleRotate, all created with the tool and never
        ''' persisted.
        ''' </summary>
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate

        ' PV Operation Variables.
        <NonSerialized()> Private oInspectEval As String = "N/A"  ' Inspection status
        ''' <summary>
        ''' Unlike the fields around it, oResult has no NonSerialized mark, so it is saved along
        ''' with the tool.
        ''' </summary>
        Private oResult As New Vs.ResultObject      ' Result object

        ' Non-serialized global vision tool variables.
#Region " IVision Interface  Parameters Storage"
        ' Vision tool Results
        ' Allocate space for the results if you are returning more than expected.
        ''' <summary>
        ''' Holds 51 entries (indexes 0 to 50), but only indexes 0 to 11 are bound, through
        ''' PerimeterTool01 to PerimeterTool12.
        ''' </summary>
        Public oInsSources(50) As ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Settings storage: every setting property below is a view over one of these arrays, so
        ''' persisting the arrays persists the settings. oStr(1) backs InspectString; index 0 is not
        ''' read by these members.
        ''' </summary>
        Private oStr(1) As String
        ''' <summary>
        ''' Holds 21 entries (0 to 20); none of the properties here maps onto it.
        ''' </summary>
        Private sSize(20) As Single
        ''' <summary>
        ''' sIns(2) backs InspectActual, out of 11 entries.
        ''' </summary>
        Private sIns(10) As Single
        ''' <summary>
        ''' iIns(0) backs InspectType, and iIns(2) is the flag behind InspectPassed, where 0 means
        ''' Pass.
        ''' </summary>
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        ''' <summary>
        ''' Index map: 0 camera number, 1 ProcessMode, 2 SetThreshold, 3 SetMinBlobArea, 4
        ''' SetNumOfErosions, 8 ShowPerimeterTools, 9 CopyPermiterTools, 10 ImageMode. A new setting
        ''' needs an index outside these among the 21 slots, or it overwrites an existing one.
        ''' </summary>
        Private iOpr(20) As Integer
        Private bOpr(2) As Boolean
#End Region


#Region " IVision Interface Implementation"

        ' Required. Custom buttons for each vision tool.
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            ' Button 0 is re-enabled on every query, before the arrays are handed back.
            oButtonEnabled(0) = True
            ' Array assignment passes references, so the caller gets the tool's own name and
            ' enable arrays rather than copies, and edits on the caller's side change them.
            ' ButtonColor and ButtonFontColor are left as passed in, and the return value is
            ' always 0.
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
            Return 0
        End Function

        ''' <summary>
        ''' Runs the action for a clicked tool button. Only index 0 has an action; any other index
        ''' falls through the Select Case and does nothing.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton

            Select Case ButtonIndex
                Case 0
                    ' Button Actions are executed here.
                    ' Clicked the thershold setup button
                    Dim dlgThresh As New FenmeTix.dlgThreshold
                    ' The dialog is configured entirely from this tool's current settings before
                    ' it is shown.
                    dlgThresh.PvCountWhite = True
                    ' ImageMode picks the dialog's operation: Binary maps to Binary and EdgeLevel
                    ' maps to Edge. Any other ToolMode value leaves PvThreshOpr at whatever the
                    ' dialog starts with.
                    Select Case ImageMode
                        Case ToolMode.Binary
                            dlgThresh.PvThreshOpr = FenmeTix.dlgThreshold.PvtMode.Binary
                        Case ToolMode.EdgeLevel
                            dlgThresh.PvThreshOpr = FenmeTix.dlgThreshold.PvtMode.Edge
                    End Select
                    ' Seeds the dialog with iOpr(2), so it opens on the stored threshold.
                    dlgThresh.PvThreshValue = SetThreshold
                    ' PvDoit is called after all Pv settings are assigned and before the modal
                    ' ShowDialog.
                    dlgThresh.PvDoit()
                    dlgThresh.ShowDialog()
                    ' ShowDialog returns only once the dialog closes, and its result is not
                    ' checked, so the threshold is copied back however the dialog was closed. For
                    ' example, a dialog opened at 40 and left untouched writes 40 back unchanged.
                    SetThreshold = dlgThresh.PvThreshValue
                    ' Disposed explicitly, since a form shown with ShowDialog is not disposed when
                    ' it closes.
                    dlgThresh.Dispose()
                    ' Execute the visionR2_4 function that displays any results.
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
            End Select

        End Function
        ' Optional.  To write extended properties.
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            ' The function name doubles as the return variable: every matched name returns 0, and
            ' only an unknown name returns early with NameIsNotAnExtendedProperty.
            PropertyQuery = 0

            ' Each case label is lowered with ToLower, so Name must arrive in lower case. Under
            ' binary string comparison, "setthreshold" matches while "SetThreshold" falls to Case
            ' Else.
            Select Case Name
                ' The following propert correspond to parameters
                ' that can only be called through the extended
                ' properites call.
                ' This will be unnecessary in converted applicaitons.
                Case "SetNumOfErosions".ToLower
                    ' Only GetExtendedProperty reads; every other Mode value is treated as a
                    ' write.
                    If Mode = PVCOMM.VisionServer.PropertyAcess.GetExtendedProperty Then
                        Value = Me.SetNumOfErosions.ToString
                    Else
                        ' CInt rounds a decimal string to the nearest integer, with halves going
                        ' to even (so "2.5" becomes 2), and throws on text that is not numeric.
                        SetNumOfErosions = CInt(Value)
                    End If
                Case "SetThreshold".ToLower
                    If Mode = PVCOMM.VisionServer.PropertyAcess.GetExtendedProperty Then
                        Value = Me.SetThreshold.ToString
                    Else
                        ' Goes through the SetThreshold property, so the value lands in iOpr(2),
                        ' the same slot the threshold dialog edits.
                        SetThreshold = CInt(Value)
                    End If
                Case "SetMinBlobArea".ToLower
                    If Mode = PVCOMM.VisionServer.PropertyAcess.GetExtendedProperty Then
                        Value = Me.SetMinBlobArea.ToString
                    Else
                        ' Lands in iOpr(3) with no range check.
                        SetMinBlobArea = CInt(Value)
                    End If
                Case "InspectString".ToLower
                    If Mode = PVCOMM.VisionServer.PropertyAcess.GetExtendedProperty Then
                        Value = InspectString
                    Else
                        ' Stored unchanged in oStr(1); no conversion is applied to text values.
                        InspectString = Value
                    End If
                Case Else
                    Return PVCOMM.VisionServer.ErrorCodes.NameIsNotAnExtendedProperty
            End Select

        End Function
        ' Optional to interface
        ' Use filters to improve efficiency!
        ' This function should be called by your vision tool to filter out the unnecessary
        ' data from the original result array.
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

            ' Retrieve a list of results.
            ' Vision tools can select specific results from this array that can
            ' be used as sources for other vision tools!

        End Function
#End Region


#Region " Vision Tool Constructors"

        ' Main Constructor function
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As System.Drawing.Graphics)
            ' Order matters: settings defaults come first, then the image buffer and the
            ' self-inspection object built on it, then the blob finder, and the buttons last.
            ' camImage is used only as the source for the buffer.
            eGraphic = GraphicObj                   ' Set graphics pointer

            ' Initialize the maximum number of result display to -1 -> unlimited
            maxResults = -1
            ' Setting to frame results implies that this vision tool has sub tools.
            ShowResults = VsResultType.FRAME

            'Force minimum nessary for proper operation.
            InspectString = ""

            ' Default Vision tool operation mode
            iOpr(0) = vsCamNum
            ' With these values a new tool reads ProcessMode as Normal and SetNumOfErosions as 3.
            iOpr(1) = ProcessOpr.Normal
            iOpr(4) = 3

            ' Setting up the defaults.
            iOpr(3) = 10                  ' Set default minimum blob size
            ' SetThreshold starts at 40 and SetMinBlobArea at 10, but both properties declare 0 as
            ' their default value, so the property grid shows them as changed from the default.
            iOpr(2) = 40                   ' Set default threshold for 12X12 vision area
            ' -1 is CInt(True) in Visual Basic, so ShowPerimeterTools starts as True.
            iOpr(8) = -1

            Dim rCamRect As ObmeRel.vbVsImRect
            Dim rRect As ObmeRel.vbVsToolRect
            Dim iWidth As Integer
            Dim iHeight As Integer
            ' ImageMode starts at 0, whichever ToolMode member that is.
            iOpr(10) = 0
            ' The buffer size comes from vsCamInfo for the current camera number, the same number
            ' stored in iOpr(0).
            iWidth = VsGlobal.vsCamInfo(VsGlobal.vsCamNum).FrameWidth
            iHeight = VsGlobal.vsCamInfo(VsGlobal.vsCamNum).FrameHeight

            ' vsCamImageB is a buffer.  Special case condition as always used for blob detection in
            ' inspection regions.
            vsCamImageB = New ObmeRel.CamImage(VsGlobal.vsEnv.oVisionEnv, camImage.oCamImage, 0, iWidth, iHeight, ObmeRel.CamImage.ImageBufType.vcImageBuffer, ObmeRel.CamImage.ImagePixelSize.vcImageSixteenBit)

            ' Vision tool results / inspection results

            SelfInspect = New ObmeRel.SelfInspectRegion(vsCamImageB.oCamImage, VsGlobal.vsCamI.oCamImage)

            ' Set up initial default parameters for blob finding.
            rRect = New ObmeRel.vbVsToolRect
            ' dCenter is sized to two elements, indexes 0 and 1, before ConvertRect fills rRect.
            ReDim rRect.dCenter(1)

            ' The search area is the whole frame inset by one pixel on every side. For a 640 by
            ' 480 frame it starts at (1, 1) and is 638 wide and 478 high.
            rCamRect = New ObmeRel.vbVsImRect
            rCamRect.iX = 1
            rCamRect.iY = 1
            rCamRect.iHeight = VsGlobal.vsFrameHeight - 2
            rCamRect.iWidth = VsGlobal.vsFrameWidth - 2

            ' Need to convert the blob rectangle to the camera's coordinate
            ' system units in order to find blobs in a region.
            VsGlobal.vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CtToTool, rRect, rCamRect)
            ' The converted rRect, now in tool units, becomes the blob finder's region over
            ' vsCamI. The other numeric arguments are literals and do not follow SetMinBlobArea or
            ' any other iOpr setting.
            blobFinder = New ObmeRel.Connectivity(VsGlobal.vsCamI.oCamImage, rRect, 1, 9999, 10000, 50000)

            ' Init the buttons for this vision tool.
            InitButtons()

        End Sub
#End Region

        ''' <summary>
        ''' Text-valued link to the tool that supplies this tool's frame. The ToolList converter
        ''' offers the choices, and the getter reports "NONE" when no tool is linked.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList)), _
        System.ComponentModel.Description("Select a source tool used that returns a frame from the defined vision tools.")> _
        Public Property FrameSource() As String
            Get
                If oSourceTool Is Nothing Then
                    Return "NONE"
                Else
                    ' Names come from vsGetPropertyName, the same function the setter matches
                    ' against, so a name read here selects the same tool when it is written back.
                    Return vsGetPropertyName(oSourceTool)
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                ' The old link is dropped and vsSelectedRelChanged is raised before the search. So
                ' an unmatched name such as "NONE", or a link rejected as circular, leaves no
                ' source selected.
                oSourceTool = Nothing
                vsSelectedRelChanged = True

                ' The first tool whose name matches exactly is taken; later tools with the same
                ' name are never reached.
                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        ' Checked before assigning: a link that vsCheckCircularLink flags is never
                        ' stored. The user sees a message box and the property stays empty.
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oSourceTool = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Binds oInsSources(0). Each PerimeterToolNN property works like FrameSource on slot NN
        ''' minus 1; for example, PerimeterTool12 uses oInsSources(11).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool01() As String
            Get
                If oInsSources(0) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(0))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                ' Clearing first means choosing "NONE", or any name not in vsToolList, unlinks
                ' this slot.
                oInsSources(0) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        ' On a circular link this slot stays Nothing after the message.
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(0) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as PerimeterTool01, on oInsSources(1).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool02() As String
            Get
                If oInsSources(1) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(1))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                ' The slot is cleared and vsSelectedRelChanged raised even when the same tool is
                ' chosen again.
                oInsSources(1) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(1) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(2).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool03() As String
            Get
                If oInsSources(2) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(2))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(2) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(2) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(3).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool04() As String
            Get
                If oInsSources(3) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(3))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(3) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(3) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(4).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool05() As String
            Get
                If oInsSources(4) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(4))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(4) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(4) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(5).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool06() As String
            Get
                If oInsSources(5) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(5))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(5) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(5) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(6).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool07() As String
            Get
                If oInsSources(6) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(6))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(6) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(6) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(7).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
           System.ComponentModel.DefaultValueAttribute(""), _
           System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
           System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool08() As String
            Get
                If oInsSources(7) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(7))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(7) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(7) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(8).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool09() As String
            Get
                If oInsSources(8) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(8))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(8) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(8) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(9).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool10() As String
            Get
                If oInsSources(9) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(9))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(9) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(9) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same pattern, on oInsSources(10).
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool11() As String
            Get
                If oInsSources(10) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(10))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(10) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(10) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Last bound slot, oInsSources(11). Indexes 12 to 50 of the array have no property.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("Select region perimeter tool (arc or line)."), _
        System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        Public Property PerimeterTool12() As String
            Get
                If oInsSources(11) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(oInsSources(11))
                End If
            End Get
            Set(ByVal Value As String)
                Dim Tool As ObmeRelInterface.IVisionTool
                oInsSources(11) = Nothing
                vsSelectedRelChanged = True

                For Each Tool In vsToolList
                    If vsGetPropertyName(Tool) = Value Then
                        If vsCheckCircularLink(Tool, Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        oInsSources(11) = Tool
                        Exit Property
                    End If
                Next
            End Set
        End Property

#Region " Selection Property Pages"

        ''' <summary>
        ''' Plain view over iOpr(3). There is no range check, so zero or negative values are stored
        ''' as given.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Minimal Blob Area in Pixels")> _
        Public Property SetMinBlobArea() As Integer
            Get
                Return iOpr(3)
            End Get
            Set(ByVal Value As Integer)
                iOpr(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' View over iOpr(2), shared with the threshold dialog in SetToolButton and with
        ''' PropertyQuery.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Image Threshold, Used for both Binary and Edge level modes.")> _
        Public Property SetThreshold() As Integer
            Get
                Return iOpr(2)
            End Get
            Set(ByVal Value As Integer)
                iOpr(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' View over iOpr(4), which the constructor sets to 3.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Number of erosion operations")> _
        Public Property SetNumOfErosions() As Integer
            Get
                Return iOpr(4)
            End Get
            Set(ByVal Value As Integer)
                iOpr(4) = Value
            End Set
        End Property


        ''' <summary>
        ''' Stored as an Integer in iOpr(1) and converted back to ProcessOpr on read, which Option
        ''' Strict Off allows without a cast.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Process mode. Allows stopping process at intermediate steps.")> _
        Public Property ProcessMode() As ProcessOpr
            Get
                Return iOpr(1)
            End Get
            Set(ByVal Value As ProcessOpr)
                iOpr(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' iOpr(10); SetToolButton reads it to choose the dialog's threshold mode.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Tool Mode. Tool can operate in Binary Threshold or Edge Level Mode.")> _
        Public Property ImageMode() As ToolMode
            Get
                Return iOpr(10)
            End Get
            Set(ByVal Value As ToolMode)
                iOpr(10) = Value
            End Set
        End Property

        ''' <summary>
        ''' Backed by the Integer iOpr(8): True stores -1 and False stores 0. On read, 0 becomes
        ''' False and any other value becomes True.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Show child tools.  Displays the source tools during execution.")> _
        Public Property ShowPerimeterTools() As Boolean
            Get
                Return iOpr(8)
            End Get
            Set(ByVal Value As Boolean)

                iOpr(8) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid by Browsable(False). It is stored in iOpr(9) the same way
        ''' as ShowPerimeterTools, and the constructor leaves it at 0, which reads as False.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
          System.ComponentModel.Browsable(False), _
          System.ComponentModel.DefaultValueAttribute(0), _
          System.ComponentModel.Description("Copy Permiter Tool Info.  Copies tool information to clipboard.")> _
        Public Property CopyPermiterTools() As Boolean
            Get
                Return iOpr(9)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(9) = CInt(Value)
            End Set
        End Property

#End Region

#Region " Inspection Property"

        ''' <summary>
        ''' Hidden from the grid; iIns(0) holds the FInspectType value as an Integer.
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Inspect Type"), _
        System.ComponentModel.Browsable(False)> _
        Public Property InspectType() As FInspectType
            Get
                Return iIns(0)
            End Get
            Set(ByVal Value As FInspectType)
                iIns(0) = Value
            End Set
        End Property
        ''' <summary>
        ''' oStr(1), which the constructor sets to an empty string. PropertyQuery reads and writes
        ''' it under the name "inspectstring".
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Inspect label displayed on result coordinates if defined.")> _
        Public Property InspectString() As String
            Get
                Return oStr(1)
            End Get
            Set(ByVal Value As String)
                oStr(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' Derived from iIns(2): 0 gives "Pass", and any other value, such as 1 or -1, gives
        ''' "Fail".
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Inspect Status")> _
        Public ReadOnly Property InspectPassed() As String
            Get
                Dim temp As String
                If iIns(2) = 0 Then
                    temp = "Pass"
                Else
                    temp = "Fail"
                End If
                Return temp
            End Get
        End Property

        ''' <summary>
        ''' sIns(2) is a Single turned into a String implicitly under Option Strict Off; for
        ''' example, 3 becomes "3".
        ''' </summary>
        <CategoryAttribute("4. Inspection Settings"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Inspect Actual Result, number of defects found.")> _
        Public ReadOnly Property InspectActual() As String
            Get
                Return sIns(2)
            End Get
        End Property

#End Region

    End Class

End Class
