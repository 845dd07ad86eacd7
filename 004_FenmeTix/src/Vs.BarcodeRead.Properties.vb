' Holds the settings side of a barcode-reading vision tool: a Softek BarcodeReader plus the
' options, code-type switches and result fields the tool reads from and reports to. Almost every
' public property keeps its value in one slot of the small indexed arrays declared below, and its
' Category, Description and Browsable attributes control how it appears in a property grid.
' PropertyQuery lets a caller read or write part of those settings by name as strings, going
' through the same properties. The constructor must run first: it creates the reader, sets its
' license and deskew mode, copies several of the reader's own values into the properties, and
' enables the default code types and search directions before InitButtons is called.
' RelativeToolName links this tool to another tool from vsToolList, refusing circular links.
Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports System.ComponentModel.Design
Imports SoftekBarcodeNet
Imports edtFTPnet
Imports PVCOMM
Imports ActiproSoftware.Shared
Imports ActiproSoftware.Shared.Windows.Forms
Imports ActiproSoftware.Shared.Windows.Forms.PropertyGridEx
Imports ActiproSoftware.Shared.Windows.Forms.PropertyGridEx.Tools
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface

Imports Logging

Partial Public Class Vs

    Partial Public Class BarcodeRead
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' Runtime-only objects (the reader, the drawing surface and the ROI drag handles) are
        ''' marked NonSerialized so the binary and SOAP formatters skip them. Those formatters do
        ''' not run constructors or field initializers when deserializing, so after a load these
        ''' fields are Nothing until something rebuilds them.
        ''' </summary>
        <NonSerialized()> Dim barcode As SoftekBarcodeNet.BarcodeReader
        <NonSerialized()> Dim eGraphic As Graphics
        <NonSerialized()> Dim oTopHandle As New Vs.GHandle
        <NonSerialized()> Dim oLeftHandle As New Vs.GHandle
        <NonSerialized()> Dim oRightHandle As New Vs.GHandle
        <NonSerialized()> Dim oBottomHandle As New Vs.GHandle
        <NonSerialized()> Dim oAngleHandle As New Vs.GHandleRotate

        ''' <summary>
        ''' Per-run drawing and result state, also left out of serialization; on a deserialized
        ''' instance they come back as False, 0, Nothing and Nothing rather than the initial values
        ''' written here.
        ''' </summary>
        <NonSerialized()> Dim oIsDrawComplete As Boolean = False
        <NonSerialized()> Dim oLastResult As Integer = 0
        <NonSerialized()> Dim oResult As New Vs.ResultObject
        <NonSerialized()> Dim tmpResult As String = ""

        ''' <summary>
        ''' One-element array (index 0 only) holding the tool this one is positioned relative to;
        ''' Nothing means no link, which RelativeToolName reports as "NONE".
        ''' </summary>
        Dim oVt(0) As FenmeTix.ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' The arrays below are serialized, so each property's meaning is tied to a fixed index.
        ''' Moving a property to another slot would make previously saved settings load into the
        ''' wrong property. Each array declared with (20) has 21 slots, 0 to 20.
        ''' </summary>
        Dim sSize(15) As Single
        Dim sIns(20) As Single
        ''' <summary>
        ''' Index 1 holds InspectLabel as an integer.
        ''' </summary>
        Dim iIns(20) As Integer
        Dim sOpr(20) As Single
        ''' <summary>
        ''' Integer options: index 0 is the camera number set in the constructor, 1 to 10 back
        ''' NoiseReduction through MaxLength, and index 19 is zeroed in the constructor.
        ''' </summary>
        Dim iOpr(20) As Integer
        ''' <summary>
        ''' Boolean options at indices 0 to 11, from MedianFilter (0) to ShowResultValue (11); the
        ''' search directions sit at 2 to 5.
        ''' </summary>
        Dim bOpr(20) As Boolean
        ''' <summary>
        ''' Result text: index 0 is the code value, 1 the code type and 2 the direction. Elements
        ''' start as Nothing, so the result properties return Nothing until they are filled.
        ''' </summary>
        Dim strOpr(20) As String
        ''' <summary>
        ''' One flag per barcode symbology. The indices are not in declaration order; for example,
        ''' Code93 uses 19 while Code39Extended uses 1.
        ''' </summary>
        Dim bCodes(20) As Boolean


        ''' <summary>
        ''' Reads or writes one setting by name. Returns 0 when the name matches and
        ''' PropertyNotFound otherwise. Only the eighteen names listed here are reachable this way;
        ''' the code-type flags, Right_To_Left, Top_To_Bottom, MedianFilter and the other properties
        ''' are not.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery
            PropertyQuery = CType(0, VisionServer.ErrorCodes)
            ' Each Case compares Name against a lowercased literal, so the caller must pass the
            ' name already in lowercase. For example, "LineJump" falls through to Case Else, while
            ' "linejump" matches. The keys are the literals exactly as written, so AllowDuplicates
            ' is reached with "allowdupliciates" and ProcessLevel with "colorproclevel".
            Select Case Name
                Case "AllowDupliciates".ToLower
                    ' Mode 0 is a read: the property value is converted to its string form (for
                    ' example, True becomes "True" and 4 becomes "4") and returned through Value.
                    ' Any other mode is a write.
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = AllowDuplicates
                    Else
                        ' Writes parse the string with CType. Text that cannot convert, such as
                        ' "yes" for a Boolean or "abc" for an Integer, throws InvalidCastException
                        ' instead of returning an error code.
                        AllowDuplicates = CType(Value, Boolean)
                    End If
                Case "Bottom_To_Top".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = Bottom_To_Top
                    Else
                        Bottom_To_Top = CType(Value, Boolean)
                    End If
                Case "ColorProcLevel".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = ProcessLevel
                    Else
                        ProcessLevel = CType(Value, Integer)
                    End If
                Case "GammaCorrection".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = GammaCorrection
                    Else
                        GammaCorrection = CType(Value, Integer)
                    End If
                Case "ShowResultType".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = ShowResultType
                    Else
                        ShowResultType = CType(Value, Boolean)
                    End If
                Case "Left_To_Right".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = Left_To_Right
                    Else
                        Left_To_Right = CType(Value, Boolean)
                    End If
                Case "LineJump".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = LineJump
                    Else
                        ' The write goes through the property setter, so the LineJump clamp
                        ' applies here too: writing "0" stores 1.
                        LineJump = CType(Value, Integer)
                    End If
                Case "MaxLength".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = MaxLength
                    Else
                        MaxLength = CType(Value, Integer)
                    End If
                Case "MinLength".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = MinLength
                    Else
                        MinLength = CType(Value, Integer)
                    End If
                Case "MinSpaceWidth".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = MinSpaceWidth
                    Else
                        MinSpaceWidth = CType(Value, Integer)
                    End If
                Case "NoiseReduction".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = NoiseReduction
                    Else
                        NoiseReduction = CType(Value, Integer)
                    End If
                Case "NumericBarcode".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = NumericBarcode
                    Else
                        NumericBarcode = CType(Value, Boolean)
                    End If
                Case "QuiteZone".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = QuiteZone
                    Else
                        QuiteZone = CType(Value, Integer)
                    End If
                Case "ShowCheckDigits".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = ShowCheckDigits
                    Else
                        ShowCheckDigits = CType(Value, Boolean)
                    End If
                Case "ShowResultValue".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = ShowResultValue
                    Else
                        ShowResultValue = CType(Value, Boolean)
                    End If
                Case "SkewLineJump".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = SkewLineJump
                    Else
                        SkewLineJump = CType(Value, Integer)
                    End If
                Case "SkewTolerance".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = SkewTolerance
                    Else
                        SkewTolerance = CType(Value, Integer)
                    End If
                ' Matched as "useoversampling", but it reads and writes the UseOversampling
                ' property, which sits at bOpr index 1.
                Case "UseOverSampling".ToLower
                    If Mode = CType(0, PVCOMM.VisionServer.PropertyAcess) Then
                        Value = UseOversampling
                    Else
                        UseOversampling = CType(Value, Boolean)
                    End If
                ' The function result was preset to 0 before the Select, so it is replaced only
                ' when no name matched; a setting that matched keeps the success code.
                Case Else
                    PropertyQuery = PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
            End Select
        End Function

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetResultList

        End Function


        <Category("3. Operation"), Description("Use noise reduction on images where the lines touch."), DefaultValue(0), Browsable(False)> _
        Public Property NoiseReduction() As Integer
            Get
                Return iOpr(1)
            End Get
            Set(ByVal Value As Integer)
                iOpr(1) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("The frequency at which lines are samples"), DefaultValue(0), Browsable(False)> _
        Public Property LineJump() As Integer
            Get
                Return iOpr(2)
            End Get
            Set(ByVal Value As Integer)
                ' Keeps the sampling step at 1 or more. For example, 0 or -5 is stored as 1, and 3
                ' is stored as 3.
                If Value <= 0 Then Value = 1
                iOpr(2) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("If barcode is at an angle then increase this value"), DefaultValue(0), Browsable(True)> _
        Public Property SkewTolerance() As Integer
            Get
                Return iOpr(3)
            End Get
            Set(ByVal Value As Integer)
                iOpr(3) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("Skew Line Jump. Default=9"), DefaultValue(0), Browsable(True)> _
        Public Property SkewLineJump() As Integer
            Get
                Return iOpr(4)
            End Get
            Set(ByVal Value As Integer)
                ' The lower bound here is 1 as well, so any value of 1 or less, such as 0 or -2,
                ' is stored as 1.
                If Value <= 1 Then Value = 1
                iOpr(4) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("Minimum size in pixels of white area around code. 0=auto"), DefaultValue(0), Browsable(False)> _
        Public Property QuiteZone() As Integer
            Get
                Return iOpr(5)
            End Get
            Set(ByVal Value As Integer)
                iOpr(5) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("How much time to process color images. default=2"), DefaultValue(0), Browsable(True)> _
        Public Property ProcessLevel() As Integer
            Get
                Return iOpr(6)
            End Get
            Set(ByVal Value As Integer)
                iOpr(6) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("Used for codes that have white spots on them."), DefaultValue(0), Browsable(False)> _
        Public Property MinSpaceWidth() As Integer
            Get
                Return iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                iOpr(7) = Value
            End Set
        End Property

        <Category("3. Operation"), Description("Gamma Correction. Default=100"), DefaultValue(100), Browsable(False)> _
        Public Property GammaCorrection() As Integer
            Get
                Return iOpr(8)
            End Get
            Set(ByVal Value As Integer)
                iOpr(8) = Value
            End Set
        End Property

        ''' <summary>
        ''' The TypeConverter gives the grid its list of tool names. The chosen name is resolved
        ''' against vsToolList in the setter, and only the tool reference is kept, not the text.
        ''' </summary>
        <Category("3. Operation"), Description("Select a tool name from the defined vision tools."), DefaultValue(""), TypeConverter(GetType(ToolList))> _
        Public Property RelativeToolName() As String
            Get
                ' When no tool is linked, the getter shows the fixed text "NONE"; otherwise it
                ' shows the name the linked tool reports through vsGetPropertyName.
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    Return vsGetPropertyName(CType(oVt(0), FenmeTix.ObmeRelInterface.IVisionTool))
                End If
            End Get
            Set(ByVal Value As String)
                Dim x As FenmeTix.ObmeRelInterface.IVisionTool
                ' The link is cleared and vsSelectedRelChanged is raised before the search. A name
                ' that matches no tool, including "NONE", therefore leaves the tool unlinked, and
                ' so does a rejected circular link.
                oVt(0) = Nothing
                vsSelectedRelChanged = True
                ' The first tool whose name matches wins, because both branches leave with Exit
                ' Property.
                For Each x In vsToolList
                    If vsGetPropertyName(x) = Value Then
                        ' This tool's own Name and Type are passed so vsCheckCircularLink can test
                        ' whether linking to x would lead back to this tool. If it would, an error
                        ' box is shown and the link stays cleared.
                        If vsCheckCircularLink(x, Name, CType(Type, Integer)) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        Else
                            ' The position and angle are read while oVt(0) is still unset and are
                            ' written back through the xPos, yPos and angle setters once the new
                            ' tool is stored. That way the values read before the change are
                            ' reapplied with the new link in place.
                            Dim ix, iy, an As Double
                            ix = xPos
                            iy = yPos
                            an = angle
                            oVt(0) = x
                            xPos = CSng(ix)
                            yPos = CSng(iy)
                            angle = CSng(an)
                            ' The handles are repositioned last so they reflect the restored
                            ' position under the new link.
                            setToolHandles()

                            Exit Property
                        End If
                    End If
                Next
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Converstion option"), DefaultValue(0), Browsable(False)> _
        Public Property Convert_UPCE_TO_EAN13() As Boolean
            Get
                Return bOpr(6)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(6) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Allow duplicate barcods inside same ROI"), DefaultValue(0)> _
        Public Property AllowDuplicates() As Boolean
            Get
                Return bOpr(7)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(7) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Use if code is a numeric only type."), DefaultValue(0), Browsable(False)> _
        Public Property NumericBarcode() As Boolean
            Get
                Return bOpr(8)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(8) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Return check digits with barcode read."), DefaultValue(0), Browsable(False)> _
        Public Property ShowCheckDigits() As Boolean
            Get
                Return bOpr(9)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(9) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Minimum number of characters in barcode."), DefaultValue(0), Browsable(False)> _
        Public Property MinLength() As Integer
            Get
                Return iOpr(9)
            End Get
            Set(ByVal Value As Integer)
                iOpr(9) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Maximum number of characters in barcode."), DefaultValue(0), Browsable(False)> _
        Public Property MaxLength() As Integer
            Get
                Return iOpr(10)
            End Get
            Set(ByVal Value As Integer)
                iOpr(10) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Use on high resolution images to reduce noise"), DefaultValue(0), Browsable(False)> _
        Public Property MedianFilter() As Boolean
            Get
                Return bOpr(0)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(0) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Search from Left to Right"), DefaultValue(0)> _
        Public Property Left_To_Right() As Boolean
            Get
                Return bOpr(2)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(2) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Search from Right To Left"), DefaultValue(0)> _
        Public Property Right_To_Left() As Boolean
            Get
                Return bOpr(4)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(4) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Search from Top To Bottom"), DefaultValue(0)> _
        Public Property Top_To_Bottom() As Boolean
            Get
                Return bOpr(3)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(3) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Search from Bottom To Top"), DefaultValue(0)> _
        Public Property Bottom_To_Top() As Boolean
            Get
                Return bOpr(5)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(5) = Value
            End Set
        End Property

        <Category("3A. Advanced Operation"), Description("Oversample image to reduce noise."), DefaultValue(0), Browsable(False)> _
        Public Property UseOversampling() As Boolean
            Get
                Return bOpr(1)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(1) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect Label Type"), DefaultValue(0), Browsable(False)> _
        Public Property InspectLabel() As FenmeTix.ObmeRelInterface.InspectLabelType
            Get
                Return CType(iIns(1), FenmeTix.ObmeRelInterface.InspectLabelType)
            End Get
            Set(ByVal Value As FenmeTix.ObmeRelInterface.InspectLabelType)
                iIns(1) = CInt(Value)
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 39"), DefaultValue(0), Browsable(False)> _
        Public Property Code39() As Boolean
            Get
                Return bCodes(0)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(0) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 93"), DefaultValue(0), Browsable(False)> _
        Public Property Code93() As Boolean
            Get
                Return bCodes(19)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(19) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 128"), DefaultValue(0), Browsable(False)> _
        Public Property Code128() As Boolean
            Get
                Return bCodes(2)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(2) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 25 Interleaved"), DefaultValue(0), Browsable(False)> _
        Public Property Code25Interleaved() As Boolean
            Get
                Return bCodes(4)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(4) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 25 Non-interleaved"), DefaultValue(0), Browsable(False)> _
        Public Property Code25NonInterleaved() As Boolean
            Get
                Return bCodes(5)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(5) = Value
            End Set
        End Property


        <Category("4. Inspection Settings"), Description("Inspect for Code 39 Extended"), DefaultValue(0), Browsable(False)> _
        Public Property Code39Extended() As Boolean
            Get
                Return bCodes(1)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(1) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 128 short"), DefaultValue(0), Browsable(False)> _
        Public Property Code128Short() As Boolean
            Get
                Return bCodes(3)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(3) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Codebar"), DefaultValue(0), Browsable(False)> _
        Public Property Codabar() As Boolean
            Get
                Return bCodes(6)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(6) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for EAN-8"), DefaultValue(0), Browsable(False)> _
        Public Property EAN_8() As Boolean
            Get
                Return bCodes(7)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(7) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for EAN-13"), DefaultValue(0), Browsable(False)> _
        Public Property EAN_13() As Boolean
            Get
                Return bCodes(8)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(8) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for UPC-E"), DefaultValue(0), Browsable(False)> _
        Public Property UPC_E() As Boolean
            Get
                Return bCodes(9)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(9) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for UPC-A"), DefaultValue(0), Browsable(False)> _
        Public Property UPC_A() As Boolean
            Get
                Return bCodes(10)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(10) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for PDF-417"), DefaultValue(0), Browsable(False)> _
        Public Property PDF_417() As Boolean
            Get
                Return bCodes(11)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(11) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for PDF-417 Micro"), DefaultValue(0), Browsable(False)> _
        Public Property PDF_417_Micro() As Boolean
            Get
                Return bCodes(12)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(12) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Data Matrix"), DefaultValue(0), Browsable(False)> _
        Public Property DataMatrix() As Boolean
            Get
                Return bCodes(13)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(13) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Databar"), DefaultValue(0), Browsable(False)> _
        Public Property Databar() As Boolean
            Get
                Return bCodes(14)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(14) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Patch Codes"), DefaultValue(0), Browsable(False)> _
        Public Property PatchCodes() As Boolean
            Get
                Return bCodes(15)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(15) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 39 Checksum"), DefaultValue(0), Browsable(False)> _
        Public Property Code39Checksum() As Boolean
            Get
                Return bCodes(16)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(16) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 39 Start/Stop"), DefaultValue(0), Browsable(False)> _
        Public Property Code39StartStop() As Boolean
            Get
                Return bCodes(17)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(17) = Value
            End Set
        End Property

        <Category("4. Inspection Settings"), Description("Inspect for Code 25 Checksum"), DefaultValue(0), Browsable(False)> _
        Public Property Code25Checksum() As Boolean
            Get
                Return bCodes(18)
            End Get
            Set(ByVal Value As Boolean)
                bCodes(18) = Value
            End Set
        End Property


        ''' <summary>
        ''' This property and the result properties below delegate to the Results object instead of
        ''' the local arrays.
        ''' </summary>
        <Category("5. Results Settings"), Description("Select Result"), DefaultValue(0), Browsable(False)> _
        Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property


        <Category("5. Results Settings"), Description("Display results on image."), DefaultValue(0), Browsable(True)> _
        Public Property ShowResultValue() As Boolean
            Get
                Return bOpr(11)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(11) = Value
            End Set
        End Property

        <Category("5. Results Settings"), Description("Include Code Type in Result"), DefaultValue(0), Browsable(True)> _
        Public Property ShowResultType() As Boolean
            Get
                Return bOpr(10)
            End Get
            Set(ByVal Value As Boolean)
                bOpr(10) = Value
            End Set
        End Property

        <Category("6. Results"), Description("X position of selected result"), DefaultValue(0)> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get
        End Property

        <Category("6. Results"), Description("Y position of selected result"), DefaultValue(0)> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get
        End Property

        <Category("6. Results"), Description("Angle of selected result"), DefaultValue(0)> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get
        End Property

        <Category("6. Results"), Description("Tool Error Code"), DefaultValue(0)> _
        Public ReadOnly Property ResultErrorCode() As String
            Get
                ' With no results, the error code is the text "0", and the enum conversions below
                ' are skipped.
                If Results.ResultCount = 0 Then Return CStr(0)
                ' The no-results code is reported by its own enum name.
                If Results.ResultErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS Then
                    Return PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                Else
                    ' Other codes are reinterpreted as CountRotPixels.ResultFlags, so the text is
                    ' that enum's member name, or the plain number when no member matches.
                    Return CType(Results.ResultErrorCode, ObmeRel.CountRotPixels.ResultFlags).ToString
                End If
            End Get
        End Property

        <Category("6. Results"), Description("Code Type"), DefaultValue(0)> _
        Public ReadOnly Property ResultCode() As String
            Get
                ' The three code properties only read strOpr; they show whatever the last read
                ' wrote into indices 1, 0 and 2.
                Return strOpr(1)
            End Get

        End Property

        <Category("6. Results"), Description("Code Value"), DefaultValue(0)> _
        Public ReadOnly Property ResultCodeValue() As String
            Get
                Return strOpr(0)
            End Get

        End Property

        <Category("6. Results"), Description("Code Direction"), DefaultValue(0)> _
        Public ReadOnly Property ResultCodeDirection() As String
            Get
                Return strOpr(2)
            End Get
        End Property

        <Category("Display"), Description("Tool display mode"), DefaultValue(0), Browsable(False)> _
        Public Property DisplayMode() As ObmeRel.DisplayMode
            Get
                Return CType(100, ObmeRel.DisplayMode)
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)

            End Set
        End Property


        ''' <summary>
        ''' Builds the reader and sets every default; the tool is usable only after this completes.
        ''' The camImage argument is not used by the code shown here.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef Graphics As Graphics)
            ' The camera number is fixed at creation time in iOpr slot 0.
            iOpr(0) = vsCamNum
            iOpr(19) = 0
            eGraphic = Graphics
            barcode = New BarcodeReader()

            ' Never pass in a value. It must be set in code
            barcode.LicenseKey = BARCODE_LICENSE
            ' The license key is set on the reader before any other reader setting is touched.
            barcode.DeskewMode = 0
            Dim t As New ObmeRel.vbVsToolRect
            With t
                .dCenter = New Double(2) {}
                .dCenter(0) = 100
                .dCenter(1) = 100
                .dAngle = 0
                .dHeight = 100
                .dWidth = 100
            End With

            ' These eight options start from the reader's own values so that a new tool matches
            ' the library. They go through the property setters, so LineJump and SkewLineJump are
            ' clamped to 1 or more even if the reader reports a lower value.
            NoiseReduction = barcode.NoiseReduction
            LineJump = barcode.LineJump
            SkewTolerance = barcode.SkewTolerance
            SkewLineJump = barcode.SkewLineJump
            QuiteZone = barcode.QuietZoneSize
            ProcessLevel = barcode.ColorProcessingLevel
            MinSpaceWidth = barcode.MinSpaceBarWidth
            GammaCorrection = barcode.GammaCorrection
            Convert_UPCE_TO_EAN13 = False
            AllowDuplicates = True
            NumericBarcode = False
            ShowCheckDigits = True
            ' A new tool accepts codes from 4 to 999 characters long and reports check digits and
            ' duplicates.
            MinLength = 4
            MaxLength = 999

            ' Most symbologies start enabled. PatchCodes and Code25Checksum are explicitly off,
            ' and Code39Extended, Code128Short, PDF_417_Micro and Code39Checksum are never set
            ' here, so they keep the Boolean default of False.
            Code39 = True
            Code128 = True
            Code25Interleaved = True
            Code25NonInterleaved = True
            Codabar = True
            EAN_8 = True
            EAN_13 = True
            UPC_E = True
            UPC_A = True
            PDF_417 = True
            DataMatrix = True
            Databar = True
            PatchCodes = False
            Code39StartStop = True
            Code25Checksum = False
            Code93 = True
            ' All four search directions start on. MedianFilter and UseOversampling are not set,
            ' so they stay False.
            Right_To_Left = True
            Left_To_Right = True
            Top_To_Bottom = True
            Bottom_To_Top = True
            ShowResultValue = True
            ShowResultType = True
            ' No label inspection by default.
            InspectLabel = FenmeTix.ObmeRelInterface.InspectLabelType.NONE
            maxResults = -1
            ' InitButtons is called only after all settings and defaults are in place.
            InitButtons()
        End Sub
    End Class
End Class
