' Defines the InspectList vision tool, which links a frame source and up to twelve other vision
' tools and reports a pass flag and a value for each linked tool. Setup works through string
' properties. Each setter looks the tool up by name in vsToolList, rejects circular links, and
' stores the result in a fixed slot of oInsSources. Settings are packed into small indexed arrays,
' and the properties read and write fixed slots in them. Clone rebuilds a copy through those same
' properties. SetToolButton opens the setup dialog and then re-runs the tool in edit mode, and
' GetResultList publishes 24 result names, two per linked tool.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports FenmeTix.ObmeRelInterface
Imports PVCOMM.VisionServer

Partial Public Class Vs

    Partial Public Class InspectList
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' These runtime fields are marked NonSerialized, so they are left out when the tool is
        ''' serialized and start again from their initializers after deserialization.
        ''' </summary>
        <NonSerialized()> Private oResults As New ArrayList
        <NonSerialized()> Private oResultCount As Integer = 0
        <NonSerialized()> Private oResultSelected As Integer = 0
        <NonSerialized()> Private oIsDrawComplete As Boolean = False

        ''' <summary>
        ''' Handle objects for the four sides and the angle are created per instance and, like the
        ''' result state above, are not serialized.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate

        ''' <summary>
        ''' The evaluation text starts as "N/A". Clone copies it directly rather than through a
        ''' property.
        ''' </summary>
        <NonSerialized()> Private oInspectEval As String = "N/A"
        ''' <summary>
        ''' isPassed and isActual each have 12 elements (indices 0 to 11), the same count as the
        ''' InspectTool01 to InspectTool12 slots.
        ''' </summary>
        <NonSerialized()> Private isPassed(11) As Integer
        <NonSerialized()> Private isActual(11) As Single

        Private oResult As New ResultObject

        ''' <summary>
        ''' The array has 51 slots (0 to 50), but only indices 0 to 11 are assigned by the
        ''' InspectTool properties, one slot per property.
        ''' </summary>
        Public oInsSources(50) As IVisionTool


        ''' <summary>
        ''' Settings are kept in indexed arrays rather than named fields. The properties below map
        ''' oStr(1) to InspectString, iIns(0) to InspectType, iIns(2) to the pass flag, sIns(2) to
        ''' the actual value, and iOpr(8) to ShowInspectTools. The constructor stores vsCamNum in
        ''' iOpr(0). None of these arrays is marked NonSerialized.
        ''' </summary>
        Private oStr(1) As String
        Private sSize(20) As Single
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        Private iOpr(20) As Integer
        Private bOpr(2) As Boolean

        ''' <summary>
        ''' ilResultIndex, ilResultMin and ilResultMax have 21 entries each, and ilResultEnable has
        ''' 25. Clone copies all four element by element so the copy can be edited independently.
        ''' </summary>
        Public ilResultIndex(20) As Integer
        Public ilResultMin(20) As Single
        Public ilResultMax(20) As Single
        Public ilResultEnable(24) As Boolean

        Public Function Contains(ByVal Point As PointF) As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.Contains
        End Function
        Public Function Dispose() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Dispose
            Try
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Builds a new tool and copies settings mostly through public properties. Each tool-link
        ''' property therefore goes through its setter's name lookup and circular-link check instead
        ''' of copying references directly.
        ''' </summary>
        Public Function Clone() As FenmeTix.ObmeRelInterface.IVisionTool Implements FenmeTix.ObmeRelInterface.IVisionTool.Clone
            ' The copy is given the same vsCamI and eGraphic as this instance.
            Dim oIns As New InspectList(vsCamI, eGraphic)
            oIns.InspectString = Me.InspectString
            ' Name is assigned before the FrameSource and InspectTool copies below, so the
            ' circular-link check in those setters receives the clone's own Name.
            oIns.Name = Me.Name
            oIns.angle = Me.angle
            oIns.camera = Me.camera
            oIns.height = Me.height
            oIns.InspectType = Me.InspectType
            oIns.InspectMax = Me.InspectMax
            oIns.InspectMin = Me.InspectMin


            oIns.AngleOffset = Me.AngleOffset
            oIns.xOffset = Me.xOffset
            oIns.yOffset = Me.yOffset
            oIns.relAngle = Me.relAngle

            oIns.oInspectEval = Me.oInspectEval
            oIns.ShowInspectTools = Me.ShowInspectTools
            ' The getters return a tool's property name, or "NONE" when unset. The clone's setters
            ' then search vsToolList for that name, so a link is restored only if a matching tool
            ' is present in that list.
            oIns.FrameSource = Me.FrameSource
            oIns.InspectTool01 = Me.InspectTool01
            oIns.InspectTool02 = Me.InspectTool02
            oIns.InspectTool03 = Me.InspectTool03
            oIns.InspectTool04 = Me.InspectTool04
            oIns.InspectTool05 = Me.InspectTool05
            oIns.InspectTool06 = Me.InspectTool06
            oIns.InspectTool07 = Me.InspectTool07
            oIns.InspectTool08 = Me.InspectTool08
            oIns.InspectTool09 = Me.InspectTool09
            oIns.InspectTool10 = Me.InspectTool10
            oIns.InspectTool11 = Me.InspectTool11
            oIns.InspectTool12 = Me.InspectTool12

            oIns.relXpos = Me.relXpos
            oIns.relYpos = Me.relYpos

            oIns.ShowResults = Me.ShowResults

            oIns.toolShape = Me.toolShape

            oIns.width = Me.width
            oIns.xPos = Me.xPos
            oIns.yPos = Me.yPos
            ' Array.Clone of these value-type arrays yields new arrays. Changing a limit on the
            ' clone does not change the original, and the reverse holds too.
            oIns.ilResultIndex = CType(Me.ilResultIndex.Clone(), Integer())
            oIns.ilResultMin = CType(Me.ilResultMin.Clone(), Single())
            oIns.ilResultMax = CType(Me.ilResultMax.Clone(), Single())
            oIns.ilResultEnable = CType(Me.ilResultEnable.Clone(), Boolean())
            Return oIns

        End Function
        ''' <summary>
        ''' Hands back the very arrays that InitButtons filled rather than copies, so the caller
        ''' receives the single "Setup Inspection List" entry and its enabled flag. The color arrays
        ''' are not assigned here.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = Me.oButtonNames
            IsButtonEnabled = Me.oButtonEnabled
        End Function
        ''' <summary>
        ''' Button index 0 is the only case handled, which matches the single button created by
        ''' InitButtons. Any other index does nothing.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    ' The dialog is given this instance through initForm, so changes made in it
                    ' apply directly to this tool.
                    Dim dlgIL As New dlgVsInspectListSetup

                    dlgIL.initForm(Me)
                    ' ShowDialog is modal, so the next lines run only after the dialog closes. A
                    ' form shown modally is not disposed on close, which is why Dispose is called
                    ' explicitly.
                    dlgIL.ShowDialog()
                    dlgIL.Dispose()
                    ' Re-runs the tool in edit mode with a single return, so results reflect
                    ' whatever was changed in the dialog.
                    Me.Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
            End Select

        End Function

        ''' <summary>
        ''' Gives string-based access to two properties. Mode 0 reads the property into Value, and
        ''' any other Mode writes Value into it.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements IVisionTool.PropertyQuery
            Dim RetCode As ErrorCodes
            ' The case labels are lowercased literals and Name itself is not lowercased. A caller
            ' must pass "inspectstring" or "inspecttype" exactly, and "InspectType" would fall to
            ' Case Else.
            Select Case Name
                Case "InspectString".ToLower
                    If Mode = 0 Then
                        Value = InspectString
                    Else
                        InspectString = Value
                    End If
                Case "InspectType".ToLower
                    If Mode = 0 Then
                        Value = InspectType.ToString
                    Else
                        ' Only Value is lowercased here, so a write accepts the enum name in any
                        ' case or the digits "1", "2" and "0". For example, "Inspect_Max_Pixel"
                        ' becomes "inspect_max_pixel" and matches the second case. An unmatched
                        ' value leaves InspectType unchanged and still returns the handled-name
                        ' code.
                        Select Case Value.ToLower
                            Case "INSPECT_MAX_BLOB".ToLower, "1"
                                InspectType = FInspectType.INSPECT_MAX_BLOB
                            Case "INSPECT_MAX_PIXEL".ToLower, "2"
                                InspectType = FInspectType.INSPECT_MAX_PIXEL
                            Case "NONE".ToLower, "0"
                                InspectType = FInspectType.NONE
                        End Select
                    End If
                ' Only unknown names set PropertyNotFound. Both handled names return RetCode's
                ' default value.
                Case Else
                    RetCode = ErrorCodes.PropertyNotFound
            End Select
            Return RetCode

        End Function
        ''' <summary>
        ''' Fills 24 names, a Pass entry and a Value entry for each of 12 sources, with RIndex equal
        ''' to each entry's position.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList
            ReDim ResultNames(2 * 12 - 1)
            ReDim RIndex((2 * 12 - 1))

            Dim i As Integer = 0
            Dim j As Integer = 0
            ' j advances by 2 and i by 1 on each pass, so there are 12 passes. For example, at i =
            ' 0 and j = 0 the loop writes "ResultSource1Pass" at 0 and "ResultSource1Value" at 1.
            ' At i = 11 and j = 22 it writes "ResultSource12Pass" at 22 and "ResultSource12Value"
            ' at 23.
            While j < (2 * 12)

                ' Addition binds tighter than &, so i + 1 is computed before concatenation. With i
                ' = 0 this yields "ResultSource1Pass", not "ResultSource01Pass".
                ResultNames(j) = "ResultSource" & i + 1 & "Pass"
                RIndex(j) = j
                ResultNames(j + 1) = ("ResultSource" & (i + 1) & "Value")
                RIndex(j + 1) = (j + 1)
                i = i + 1
                j += 2
            End While
        End Function
        ''' <summary>
        ''' Stores the graphics object and sets defaults: maxResults -1, FRAME result display, and
        ''' an empty InspectString.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Graphics)
            eGraphic = GraphicObj
            maxResults = -1
            ShowResults = VsResultType.FRAME


            InspectString = ""

            iOpr(0) = vsCamNum
            ' With Option Strict Off, iOpr(8) is read back as a Boolean by ShowInspectTools. -1
            ' converts to True, so child tools are shown by default.
            iOpr(8) = -1
            ' Builds the button arrays here so that GetToolButtons and SetToolButton have an entry
            ' at index 0 from the start.
            InitButtons()

        End Sub


        ''' <summary>
        ''' The property grid shows the linked frame tool by its property name through the ToolList
        ''' converter, and "NONE" when no tool is linked.
        ''' </summary>
        <TypeConverter(GetType(ToolList)), Category("3. Operation"), DefaultValue(""), Description("Select a source tool used that returns a frame from the defined vision tools.")> _
        Public Property FrameSource() As String
            Get
                If oSourceTool Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oSourceTool)
            End Get
            Set(ByVal value As String)
                ' The link is cleared before searching. A name with no match in vsToolList, or a
                ' rejected circular link, leaves the frame source empty rather than keeping the
                ' old tool.
                oSourceTool = Nothing
                vsSelectedRelChanged = True
                ' Returns on the first tool whose property name matches, so if names repeat, the
                ' earliest tool in vsToolList wins.
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        ' Linking a tool that would lead back to this one is refused with a
                        ' message box. Because the slot was already cleared, the property reads
                        ' "NONE" afterwards.
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oSourceTool = iTool
                        Return
                    End If

                Next iTool
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid (Browsable False). The twelve InspectTool properties are
        ''' set from code such as the setup dialog and Clone, and each one owns exactly one
        ''' oInsSources slot, here slot 0.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
       <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
       Public Property InspectTool01() As String

            Get


                If oInsSources(0) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(oInsSources(0))
            End Get
            Set(ByVal value As String)
                ' The same clear, look up, check and assign sequence as FrameSource, applied to
                ' slot 0. Every setter also sets vsSelectedRelChanged, even when no tool matches.
                oInsSources(0) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(0) = iTool
                        Return
                    End If
                Next iTool
            End Set

        End Property
        ''' <summary>
        ''' Slot 1, with the same lookup and circular-link rule as InspectTool01. The getter reads
        ''' the slot through Me, which refers to the same array.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
       <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
       Public Property InspectTool02() As String

            Get


                If oInsSources(1) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(1))
            End Get
            Set(ByVal value As String)
                oInsSources(1) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(1) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 2. The property number is always the slot index plus one.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
        <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
        Public Property InspectTool03() As String

            Get


                If oInsSources(2) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(2))
            End Get
            Set(ByVal value As String)
                oInsSources(2) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(2) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 3, with lookup and rejection behavior identical to the other InspectTool
        ''' properties.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
        <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
        Public Property InspectTool04() As String

            Get


                If oInsSources(3) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(3))
            End Get
            Set(ByVal value As String)
                oInsSources(3) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(3) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 4. A rejected or unmatched name leaves this slot Nothing, so the getter returns
        ''' "NONE".
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
      <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
      Public Property InspectTool05() As String

            Get


                If oInsSources(4) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(4))
            End Get
            Set(ByVal value As String)
                oInsSources(4) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(4) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 5, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
 <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
 Public Property InspectTool06() As String

            Get


                If oInsSources(5) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(5))
            End Get
            Set(ByVal value As String)
                oInsSources(5) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(5) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 6, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
 <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
 Public Property InspectTool07() As String

            Get


                If oInsSources(6) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(6))
            End Get
            Set(ByVal value As String)
                oInsSources(6) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(6) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 7, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
       <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
       Public Property InspectTool08() As String

            Get


                If oInsSources(7) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(7))
            End Get
            Set(ByVal value As String)
                oInsSources(7) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(7) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 8, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
       <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
       Public Property InspectTool09() As String

            Get


                If oInsSources(8) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(8))
            End Get
            Set(ByVal value As String)
                oInsSources(8) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(8) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 9, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
 <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
 Public Property InspectTool10() As String

            Get


                If oInsSources(9) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(9))
            End Get
            Set(ByVal value As String)
                oInsSources(9) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(9) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 10, with the same rules as above.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
      <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
      Public Property InspectTool11() As String

            Get


                If oInsSources(10) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(10))
            End Get
            Set(ByVal value As String)
                oInsSources(10) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(10) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property
        ''' <summary>
        ''' Slot 11, the last slot any property reaches. This is also the last index of isPassed and
        ''' isActual.
        ''' </summary>
        <TypeConverter(GetType(ToolList))> _
  <Category("3. Operation"), Browsable(False), DefaultValue(""), Description("Select inspection tools")> _
  Public Property InspectTool12() As String

            Get


                If oInsSources(11) Is Nothing Then
                    Return "NONE"
                End If
                Return vsGetPropertyName(Me.oInsSources(11))
            End Get
            Set(ByVal value As String)
                oInsSources(11) = Nothing
                vsSelectedRelChanged = True
                For Each iTool As IVisionTool In vsToolList
                    If vsGetPropertyName(iTool) = value Then
                        If (vsCheckCircularLink(iTool, Name, CInt(Type))) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        oInsSources(11) = iTool
                        Return
                    End If
                Next iTool

            End Set
        End Property



        ''' <summary>
        ''' The value is stored as an Integer in iOpr(8). With Option Strict Off, True is stored as
        ''' -1 and any nonzero value reads back as True.
        ''' </summary>
        <Category("3A. Advanced Operation"), DefaultValue(0), Description("Show child tools.  Displays the source tools during execution.")> _
        Public Property ShowInspectTools() As Boolean
            Get
                Return iOpr(8)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(8) = Value
            End Set
        End Property

        ''' <summary>
        ''' The value is stored as an Integer in iIns(0) and converted implicitly to and from
        ''' FInspectType. PropertyQuery offers a string route to the same slot.
        ''' </summary>
        <Browsable(False), Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Type")> _
        Public Property InspectType() As FInspectType
            Get
                Return iIns(0)
            End Get
            Set(ByVal Value As FInspectType)
                iIns(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' The value is kept in oStr(1). The constructor sets it to an empty string, and Clone and
        ''' PropertyQuery both go through this property.
        ''' </summary>
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect label displayed on result coordinates if defined.")> _
        Public Property InspectString() As String
            Get
                Return oStr(1)
            End Get
            Set(ByVal Value As String)
                oStr(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads iIns(2): zero reports "Pass" and any other value reports "Fail". Nothing shown
        ''' here sets iIns(2), so a new instance reports "Pass".
        ''' </summary>
        <Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Status")> _
        Public ReadOnly Property InspectPassed() As String

            Get

                If iIns(2) = 0 Then
                    Return "Pass"
                Else
                    Return "Fail"
                End If
            End Get

        End Property
        ''' <summary>
        ''' Returns sIns(2) converted to text with CStr, which uses the current culture's number
        ''' format.
        ''' </summary>
        <Browsable(False), Category("4. Inspection Settings"), DefaultValue(0), Description("Inspect Actual Result, number of defects found.")> _
      Public ReadOnly Property InspectActual() As String
            Get
                Return CStr(sIns(2))
            End Get
        End Property


        ''' <summary>
        ''' Creates exactly one button, index 0, enabled. Its index matches the only case
        ''' SetToolButton handles, so adding a button requires a matching case there.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            Me.oButtonNames(0) = "Setup Inspection List"
            Me.oButtonEnabled(0) = True
        End Sub
    End Class

End Class
