' Applies one operation to this tool's rectangle in the current camera image. The operation can
' combine pixels arithmetically with a linked destination tool's camera buffer, copy the
' rectangle's pixels into that buffer at the destination tool's position, or save the rectangle as
' an image file numbered one past the highest number already in the target folder. Settings live
' in the indexed arrays iOpr and strVal, which the typed properties and the name-based
' PropertyQuery both read and write. RelativeToolName and DestinationToolName fill the two oVt
' slots from vsToolList. PerformOperation dispatches on Operation, and the save branch gets its
' number from GetNextIndex.
Imports ObmeRel
Imports ObmeRel.Tool
Imports ObmeRel.CamImage
Imports ObmeRel.EigenSearch
Imports ObmeRel.Histogram
Imports ObmeRel.ColMatch
Imports ObmeRel.Arithmetic
Imports ObmeRel.Filter
Imports ObmeRel.LoadStoreImage
Imports ObmeRel.StrRead
Imports System.Runtime.InteropServices
Imports ObmeRel.Match
Imports ObmeRel.Caliper
Imports ObmeRel.BlobFind
Imports ObmeRel.Ocr
Imports ObmeRel.CodeRead
Imports ObmeRel.ColorRecognition
Imports PVCOMM.VisionServer

Partial Public Class Vs

    Partial Public Class AreaOfInterest
        Implements ObmeRelInterface.IVisionTool

        ' Transient Data
        <NonSerialized()> Private oTopHandle As New GHandle
        ''' <summary>
        ''' The four edge handles and the rotation handle are placed by setToolHandles. They are
        ''' marked NonSerialized, so serialization skips them, unlike the permanent arrays below.
        ''' </summary>
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsDrawComplete As Boolean = False
        <NonSerialized()> Private oLastResult As Integer = 0
        <NonSerialized()> Private elapsedT As New ElapsedTime

        ' permanent
        Private oResult As New ResultObject
        ''' <summary>
        ''' Slot 0 holds the tool chosen by RelativeToolName and slot 1 the tool chosen by
        ''' DestinationToolName. PerformOperation needs slot 1 for every arithmetic and copy
        ''' operation.
        ''' </summary>
        Private oVt(1) As ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' Settings are kept by position rather than in named fields. The position must match
        ''' wherever the array is indexed directly, for example GetNextIndex reads strVal(0) and
        ''' strVal(1) instead of going through the properties.
        ''' </summary>
        Private sSize(15) As Single
        Private sIns(20) As Single
        ''' <summary>
        ''' In the shown code, iIns stays unused and only sIns(2) is written, in InspectionTest.
        ''' </summary>
        Private iIns(20) As Integer
        Private sOpr(20) As Single
        ''' <summary>
        ''' Known iOpr slots: 0 is the camera number taken at construction, 1 is Operation, 5 is
        ''' Extension, 6 is cleared by the constructor, and 8 is the JPEG quality used when saving.
        ''' </summary>
        Private iOpr(20) As Integer
        ''' <summary>
        ''' Slot 0 is FilePath and slot 1 is Prefix. The constructor sets all eleven entries to an
        ''' empty string, so code that reads Length never meets Nothing.
        ''' </summary>
        Private strVal(10) As String

        ''' <summary>
        ''' Only button index 0 does anything; it lets the user pick the load/store folder. The
        ''' function has no Return statement, so it always yields Integer's default of 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim fb As New System.Windows.Forms.FolderBrowserDialog
                    fb.Description = "Select path to load/store images."
                    ' The current folder is preselected only when one is set. An empty FilePath
                    ' leaves the dialog at its default starting location.
                    If FilePath.Length <> 0 Then
                        fb.SelectedPath = FilePath
                    End If
                    ' A cancelled dialog leaves FilePath unchanged.
                    If fb.ShowDialog(Owner) = Windows.Forms.DialogResult.OK Then
                        FilePath = fb.SelectedPath
                    End If
            End Select
        End Function


        ''' <summary>
        ''' One button name and one enabled flag are created, matching the single index that
        ''' SetToolButton handles.
        ''' </summary>
        Private Sub InitButtons()

            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)

            oButtonNames(0) = "Select Path"
            oButtonEnabled(0) = True

        End Sub

        ''' <summary>
        ''' Names are compared with lowercase literals, so callers must pass lowercase. For example,
        ''' "prefix" matches, but "Prefix" falls through to Case Else and returns
        ''' vserrInvalidGPLFunctionName. A matched name returns the zero value of ErrorCodes,
        ''' because nothing else is assigned.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PropertyAcess, ByVal Name As String, ByRef Value As String) As ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Select Case Name
                Case "Operation".ToLower
                    If Mode = PropertyAcess.ReadProperty Then
                        ' A read returns the enum member name in upper case, such as "MATH_ADD".
                        ' The write branch below only accepts the lowercase form.
                        Value = Operation.ToString
                    Else
                        ' Written values must also be lowercase. An unrecognised value leaves
                        ' Operation as it was, and the call still reports the zero error code.
                        Select Case Value
                            Case "COPY_TO_BUFFER".ToLower
                                Operation = oprMode.COPY_TO_BUFFER
                            Case "MATH_ADD".ToLower
                                Operation = oprMode.MATH_ADD
                            Case "MATH_AND".ToLower
                                Operation = oprMode.MATH_AND
                            Case "MATH_MAX".ToLower
                                Operation = oprMode.MATH_MAX
                            Case "MATH_MIN".ToLower
                                Operation = oprMode.MATH_MIN
                            Case "MATH_OR".ToLower
                                Operation = oprMode.MATH_OR
                            Case "MATH_SUBTRACT".ToLower
                                Operation = oprMode.MATH_SUBTRACT
                            Case "MATH_SUBTRACT_CLIP".ToLower
                                Operation = oprMode.MATH_SUBTRACT_CLIP
                            Case "MATH_XOR".ToLower
                                Operation = oprMode.MATH_XOR
                            Case "NONE".ToLower
                                Operation = oprMode.NONE
                            Case "SAVE_TO_DISK".ToLower
                                Operation = oprMode.SAVE_TO_DISK
                        End Select
                    End If
                Case "Prefix".ToLower
                    If Mode = PropertyAcess.ReadProperty Then
                        Value = Prefix
                    Else
                        Prefix = Value
                    End If
                Case "FilePath".ToLower
                    If Mode = PropertyAcess.ReadProperty Then
                        Value = FilePath
                    Else
                        FilePath = Value
                    End If
                Case Else
                    Return ErrorCodes.vserrInvalidGPLFunctionName
            End Select
        End Function

        Public Function GetResultList(ByRef ResultNames As String(), ByRef RIndex As Integer()) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList


        End Function

        ''' <summary>
        ''' The setting is stored in iOpr(1), so it is persisted with the permanent arrays. The
        ''' getter relies on the implicit conversion from Integer to oprMode.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Tool operating mode")> _
        Public Property Operation() As oprMode
            Get
                Return iOpr(1)
            End Get
            Set(ByVal Value As oprMode)
                iOpr(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' An empty path makes GetNextIndex fall back to vsAcquirePath. A path with no drive letter
        ''' and no "\\" or "//" is resolved under VsAppPath.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Tool File Path")> _
        Public Property FilePath() As String
            Get
                Return strVal(0)
            End Get
            Set(ByVal Value As String)
                strVal(0) = Value
            End Set
        End Property
        ''' <summary>
        ''' The same value picks the file mask in GetNextIndex and the format in the SAVE_TO_DISK
        ''' branch. PNG and JPG are tested explicitly, and every other value means BMP, so numbering
        ''' and saving stay on the same extension.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Tool File Extension")> _
        Public Property Extension() As Acquire.AcquireExt
            Get
                Return iOpr(5)
            End Get
            Set(ByVal Value As Acquire.AcquireExt)
                iOpr(5) = Value
            End Set
        End Property

        ''' <summary>
        ''' The prefix begins the file mask used to find existing numbered files. When it is empty,
        ''' vsAcquirePrefix is used instead.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), _
         System.ComponentModel.DefaultValue(0), _
         System.ComponentModel.Description("Tool Filename Prefix")> _
         Public Property Prefix() As String
            Get
                Return strVal(1)
            End Get
            Set(ByVal Value As String)
                strVal(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter reports "NONE" while slot 0 is empty. Otherwise it reports the linked tool's
        ''' name as produced by vsGetPropertyName.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
        System.ComponentModel.TypeConverter(GetType(ToolList)), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Category("3. Operation"), _
        System.ComponentModel.Description("Select a tool name from the defined vision tools.")> _
        Public Property RelativeToolName() As String
            Get
                Dim v As ObmeRelInterface.IVisionTool
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    v = oVt(0)
                    Return vsGetPropertyName(v)
                End If
            End Get
            Set(ByVal Value As String)
                ' The link is cleared before the search. A name that matches no tool, or that
                ' would create a circular link, therefore leaves the tool unlinked, and
                ' vsSelectedRelChanged is raised in every case.
                oVt(0) = Nothing
                vsSelectedRelChanged = True
                Dim v As ObmeRelInterface.IVisionTool
                Dim sX, sY, sA As Double
                For Each v In vsToolList
                    If (vsGetPropertyName(v) = Value) Then
                        ' The check is given this tool's own Name and Type. When a cycle is found,
                        ' the user is warned and the property exits with slot 0 still empty.
                        If vsCheckCircularLink(v, Name, Type) Then
                            System.Windows.Forms.MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        ' xPos, yPos and angle are captured before the link is stored and written
                        ' back afterwards, so the tool keeps the numbers it had before linking.
                        ' setToolHandles then rebuilds the handles from those numbers.
                        sX = xPos : sY = yPos : sA = angle
                        oVt(0) = v
                        xPos = sX : yPos = sY : angle = sA
                        setToolHandles()
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' The same pattern as RelativeToolName, but for slot 1. The description mentions copying
        ''' only, yet the arithmetic operations in PerformOperation also return UnknownTool when
        ''' this slot is empty.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
          System.ComponentModel.TypeConverter(GetType(ToolList)), _
          System.ComponentModel.DefaultValue(""), _
          System.ComponentModel.Description("Select a destination tool name from the defined vision tools (valid for copy to only operation)."), _
          System.ComponentModel.Category("3. Operation")> _
        Public Property DestinationToolName() As String
            Get
                If oVt(1) Is Nothing Then
                    Return "NONE"
                Else
                    Dim v As ObmeRelInterface.IVisionTool
                    v = oVt(1)
                    Return vsGetPropertyName(v)
                End If
            End Get
            Set(ByVal Value As String)
                oVt(1) = Nothing
                vsSelectedRelChanged = True
                Dim v As ObmeRelInterface.IVisionTool
                Dim sX, sY, sA As Double
                For Each v In vsToolList
                    If (vsGetPropertyName(v) = Value) Then
                        If vsCheckCircularLink(v, Name, Type) Then
                            System.Windows.Forms.MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        sX = xPos : sY = yPos : sA = angle
                        oVt(1) = v
                        xPos = sX : yPos = sY : angle = sA
                        setToolHandles()
                        Exit Property
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Hidden from the property grid. It forwards to Results, and the read-only ResultXPos,
        ''' ResultYPos and ResultAngle properties below report the entry chosen here.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), _
  System.ComponentModel.Description("Select Result"), _
  System.ComponentModel.Browsable(False), _
  System.ComponentModel.DefaultValue(0)> _
Public Property ResultSelect() As Integer
            Get
                Return Results.ResultSelect
            End Get
            Set(ByVal Value As Integer)
                Results.ResultSelect = Value
            End Set
        End Property

        <System.ComponentModel.Category("6. Results"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Description("X position of selected result")> _
        Public ReadOnly Property ResultXPos() As Double
            Get
                Return Results.ResultXPos
            End Get

        End Property

        <System.ComponentModel.Category("6. Results"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Description("Y position of selected result")> _
        Public ReadOnly Property ResultYPos() As Double
            Get
                Return Results.ResultYPos
            End Get

        End Property
        <System.ComponentModel.Category("6. Results"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Description("Angle of selected result")> _
        Public ReadOnly Property ResultAngle() As Double
            Get
                Return Results.ResultAngle
            End Get

        End Property

        <System.ComponentModel.Category("6. Results"), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.Description("Number of results available"), _
        System.ComponentModel.DefaultValue(0)> _
        Public ReadOnly Property ResultCount() As Integer
            Get
                Return Results.ResultCount
            End Get
        End Property
        <System.ComponentModel.Category("6. Results"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Description("Tool Error Code")> _
        Public ReadOnly Property ResultErrorCode() As Integer
            Get
                ' With no results, 0 is reported instead of reading from an empty result set.
                If Results.ResultCount = 0 Then Return 0
                Return Results.ResultErrorCode
            End Get
        End Property


        <System.ComponentModel.Category("6. Results"), _
         System.ComponentModel.Browsable(False), _
         System.ComponentModel.Description("Tool Error String"), _
         System.ComponentModel.DefaultValue(0)> _
       Public ReadOnly Property ResultErrorString() As String
            Get
                ' Unlike ResultErrorCode, this reads ResultSelected with no result-count check.
                Return Results.ResultSelected.ObjectErrorCodeString
            End Get
        End Property

        ''' <summary>
        ''' Stores the current camera number in iOpr(0), clears iOpr(6), keeps the graphics surface
        ''' and builds the single button. It also blanks strVal so later Length checks work.
        ''' </summary>
        Public Sub New(ByRef camImage As CamImage, ByRef Graphics As System.Drawing.Graphics)

            iOpr(0) = vsCamNum
            iOpr(6) = 0


            eGraphic = Graphics

            Dim t As Integer
            Dim X As New vbVsToolRect
            ReDim X.dCenter(1)

            InitButtons()

            ' strVal is declared with upper bound 10, so this loop runs over eleven entries.
            For t = 0 To strVal.Length - 1
                strVal(t) = ""
            Next
        End Sub

        ''' <summary>
        ''' Places a handle at the middle of each edge and the rotation handle at one corner; angle
        ''' is not used. For example, with xPos 10, yPos 20, width 4 and height 6, the handles are
        ''' top (10,23), bottom (10,17), left (8,20), right (12,20) and angle (8,17).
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
            oAngleHandle.XPos = xPos - width / 2
            oAngleHandle.YPos = yPos - height / 2
        End Sub
        ''' <summary>
        ''' Only sIns(2) is reset. InspectionResult is never assigned, and any exception is shown in
        ''' a message box before returning.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            ' This function will test the Tool to see if the InspectionResult 
            Try
                sIns(2) = 0.0F     ' Maxmium Width

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try


        End Sub
        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
            If (oMode = ObmeRelInterface.OperationMode.VsRunMode) Then
                Select Case vsToolOverlay
                    Case GraphicMode.GraphicOn
                        Exit Sub
                    Case GraphicMode.GraphicAutomatic
                        Exit Sub
                    Case GraphicMode.GraphicOff
                        Exit Sub
                End Select
            End If

        End Sub
        Private Sub SetToolProperties()


        End Sub

        Private Sub SetAOI(ByVal vtXpos As Single, ByVal vtYpos As Single, ByVal vtWidth As Single, ByVal vtHeight As Single)
            Dim sRect As New vbVsToolRect
            ReDim sRect.dCenter(1)
            sRect.dCenter(0) = vtXpos
            sRect.dCenter(1) = vtYpos
            sRect.dWidth = vtWidth
            sRect.dHeight = vtHeight


        End Sub
        ''' <summary>
        ''' Returns 0 after a completed arithmetic or copy operation, and ErrorCodes.UnknownTool
        ''' when no destination tool is linked. For a save it returns the SaveImageData result. The
        ''' resultIndex argument is not read.
        ''' </summary>
        Private Function PerformOperation(ByVal resultIndex As Integer) As Integer
            Dim ipp As Integer
            Dim X As Integer
            Try

                ' Operations not listed below, including NONE, return 0. Any exception is caught
                ' and returned as -1.
                PerformOperation = 0

                Select Case Operation

                    Case oprMode.MATH_SUBTRACT, _
                        oprMode.MATH_ADD, _
                        oprMode.MATH_MAX, _
                        oprMode.MATH_MIN, _
                        oprMode.MATH_AND, _
                        oprMode.MATH_OR, _
                        oprMode.MATH_XOR, _
                        oprMode.MATH_SUBTRACT_CLIP

                        ' Arithmetic needs the destination tool, because that tool's camera buffer
                        ' is both an operand and the output.
                        If (oVt(1) Is Nothing) Then
                            PerformOperation = ErrorCodes.UnknownTool
                            Exit Function

                        End If

                        Dim vsMath As Arithmetic
                        Dim DestRect As New vbVsToolRect
                        ReDim DestRect.dCenter(1)
                        Dim Op1, Op2 As CamImage

                        Dim srcRect As New vbVsToolRect

                        ReDim srcRect.dCenter(1)

                        ' The destination region is centred on the destination tool but uses this
                        ' tool's width and height, so both regions are the same size.
                        Op2 = vsCamBuffer(oVt(1).camera)
                        srcRect.dCenter(0) = oVt(1).xPos
                        srcRect.dCenter(1) = oVt(1).yPos
                        srcRect.dWidth = width
                        srcRect.dHeight = height

                        ' The enclosing case admits only these eight modes, so ipp is always set
                        ' before it is used below.
                        Select Case Operation
                            Case oprMode.MATH_ADD
                                ipp = Arithmetic.Operation.ADD
                            Case oprMode.MATH_AND
                                ipp = Arithmetic.Operation.AND
                            Case oprMode.MATH_MAX
                                ipp = Arithmetic.Operation.MAX
                            Case oprMode.MATH_MIN
                                ipp = Arithmetic.Operation.MIN
                            Case oprMode.MATH_OR
                                ipp = Arithmetic.Operation.OR
                            Case oprMode.MATH_SUBTRACT
                                ipp = Arithmetic.Operation.SUBTRACT
                            Case oprMode.MATH_SUBTRACT_CLIP
                                ipp = Arithmetic.Operation.SUBTRACT_CLIP
                            Case oprMode.MATH_XOR
                                ipp = Arithmetic.Operation.XOR
                        End Select

                        ' Op2 is passed both as the first operand and as the output, so the
                        ' destination buffer is changed in place. srcRect carries the destination
                        ' tool's centre, while dCenterB is set to this tool's own centre.
                        vsMath = New Arithmetic(Op2.oCamImage, vsCamI.oCamImage, srcRect, ipp, Op2.oCamImage)
                        vsMath.dCenterB(0) = xPos
                        vsMath.dCenterB(1) = yPos
                        ' A failed DoIt is only written to the console. The destination is still
                        ' displayed and 0 is returned.
                        If (vsMath.DoIt <> 0) Then
                            Console.WriteLine("Arithmetic failed")
                            Console.WriteLine(vsMath.ErrorString)
                        End If

                        vsEnv.Display(Op2.oCamImage, -1, -1)
                        Return 0


                    ' Copying uses the same guard as arithmetic, because the pixels are written
                    ' into the destination tool's camera buffer.
                    Case oprMode.COPY_TO_BUFFER
                        If (oVt(1) Is Nothing) Then
                            PerformOperation = ErrorCodes.UnknownTool
                            Exit Function

                        End If
                        Dim Pw1, Ph1, Ph2, Pw2, pY2, pX2, pY1, pX1 As Integer
                        Dim vtI, vtT As vbVsToolRect
                        Dim Pa, Pb, Pc, Pd As vbVsImRect
                        Dim vtTemp As New vbVsToolRect
                        Dim vtOriginal As New vbVsToolRect
                        ReDim vtTemp.dCenter(1)
                        ReDim vtOriginal.dCenter(1)
                        Pa = New vbVsImRect
                        Pb = New vbVsImRect

                        ' vtTemp is this tool's rectangle in millimetres. vtOriginal has the same
                        ' size but sits at the destination tool's position, so the source and
                        ' target pixel rectangles match in size.
                        vtTemp.dWidth = width
                        vtTemp.dHeight = height
                        vtTemp.dCenter(0) = xPos
                        vtTemp.dCenter(1) = yPos

                        vtOriginal.dWidth = width
                        vtOriginal.dHeight = height
                        vtOriginal.dCenter(0) = oVt(1).xPos
                        vtOriginal.dCenter(1) = oVt(1).yPos

                        ' The source rectangle is converted with this camera's calibration. Pa
                        ' then gives the pixel corner and size.
                        vsCamI.ConvertRect(CamImage.ConvType.MM_TO_PIX, vtTemp, Pa)
                        Pw1 = Pa.iWidth : Ph1 = Pa.iHeight

                        vtI = New ObmeRel.vbVsToolRect
                        ReDim vtI.dCenter(1)
                        ' The pixel centre is the corner plus half the size, minus 0.5. For
                        ' example, iX 100 and width 40 give 100 + 20 - 0.5 = 119.5, the midpoint
                        ' of pixels 100 to 139.
                        vtI.dCenter(0) = Pa.iX + (Pw1 / 2) - 0.5
                        vtI.dCenter(1) = Pa.iY + (Ph1 / 2) - 0.5
                        ' The angle is forced to 0, so the copy is always an axis-aligned block
                        ' whatever the tool's angle.
                        vtI.dAngle = 0
                        vtI.dWidth = Pw1
                        vtI.dHeight = Ph1

                        ' For colour cameras the red, green, blue and combined planes are copied
                        ' one by one. The colour path returns before the single-plane code below
                        ' runs.
                        If IsCameraColor(vsCamI) Then

                            ' A VB array bound is the upper index, so each buffer holds Pw1*Ph1+1
                            ' bytes; a 40 by 30 region gives 1201 bytes.
                            Dim iTempR As Byte() = New Byte(Pw1 * Ph1) {}
                            Dim iTempG As Byte() = New Byte(Pw1 * Ph1) {}
                            Dim iTempB As Byte() = New Byte(Pw1 * Ph1) {}
                            Dim iTempRGB As Byte() = New Byte(Pw1 * Ph1) {}
                            Dim vsCam2 As CamImage
                            Dim Pb1 As New vbVsImRect

                            vsCam2 = vsCamBuffer(oVt(1).camera)

                            ' The target rectangle is converted with the destination camera's
                            ' calibration, so its pixel position follows that camera even if its
                            ' scale differs.
                            vsCam2.ConvertRect(CamImage.ConvType.MM_TO_PIX, vtOriginal, Pb)

                            ' the image will have the same w/h.. only pos change.
                            If vsCamI.ReadColorRect(vsCamI.oRedImage, vtI, 1, iTempR) Then 'New
                                ' A True return from ReadColorRect is treated as failure. It is
                                ' only logged, and the copy goes on with whatever the buffer
                                ' holds.
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oGreenImage, vtI, 1, iTempG) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oBlueImage, vtI, 1, iTempB) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oCamImage, vtI, 1, iTempRGB) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If

                            ' vtI is reused and only its centre is moved to the destination pixel
                            ' centre. The width and height stay at the source's Pw1 by Ph1,
                            ' matching the buffer size.
                            vtI.dCenter(0) = Pb.iX + (Pb.iWidth / 2) - 0.5
                            vtI.dCenter(1) = Pb.iY + (Pb.iHeight / 2) - 0.5
                            vsCam2.WriteColorRect(vsCam2.oRedImage, vtI, iTempR)
                            vsCam2.WriteColorRect(vsCam2.oGreenImage, vtI, iTempG)
                            vsCam2.WriteColorRect(vsCam2.oBlueImage, vtI, iTempB)
                            vsCam2.WriteColorRect(vsCam2.oCamImage, vtI, iTempRGB)


                            ' Shows the updated destination buffer and returns 0, skipping the
                            ' single-plane path.
                            vsEnv.Display(vsCam2.oCamImage, -1, -1)
                            Return 0
                        End If

                        Dim iTemp As Byte() = New Byte(Pw1 * Ph1) {}
                        Dim vsCam As CamImage

                        ' iTemp is filled here and then filled again by ReadColorRect below from
                        ' the same rectangle. The contents from that second read are what get
                        ' written.
                        If vsCamI.ReadRect(vtI, 1, iTemp) Then 'New
                            Console.WriteLine("ReadRect failed")
                        End If


                        vsCam = vsCamBuffer(oVt(1).camera)

                        ' As in the colour path, the destination rectangle is converted by the
                        ' destination camera, and only Pb's position is used afterwards.
                        vsCam.ConvertRect(CamImage.ConvType.MM_TO_PIX, vtOriginal, Pb)


                        ' the image will have the same w/h.. only pos change.
                        If vsCamI.ReadColorRect(vsCamI.oCamImage, vtI, 1, iTemp) Then 'New
                            Console.WriteLine("ReadRect failed")
                        End If

                        ' The centre moves to the destination's pixel position; the size stays
                        ' that of the source region.
                        vtI.dCenter(0) = Pb.iX + (Pb.iWidth / 2) - 0.5
                        vtI.dCenter(1) = Pb.iY + (Pb.iHeight / 2) - 0.5

                        'New
                        vsCam.WriteColorRect(vsCam.oCamImage, vtI, iTemp)

                        vsEnv.Display(vsCam.oCamImage, -1, -1)

                        Return 0

                    Case oprMode.SAVE_TO_DISK
                        Dim pw, ph As Integer
                        Dim fName As String
                        Dim vsCam As CamImage
                        ' The index is worked out from the files on disk before anything is
                        ' written. If the folder does not exist, Directory.GetFiles throws, and
                        ' the Catch below turns that into -1.
                        Dim nextIndex As Integer = GetNextIndex()
                        Dim fileNameRoot As String = getFileName(nextIndex)


                        Dim Pb As vbVsImRect
                        Dim vtTemp As New vbVsToolRect
                        Dim vtI2 As New vbVsToolRect
                        ReDim vtTemp.dCenter(1)
                        ReDim vtI2.dCenter(1)
                        Pb = New vbVsImRect
                        Dim loadImg As New LoadStoreImage

                        'vtTemp=Tool Obj


                        loadImg.pcFileName = fileNameRoot

                        ' The format choice mirrors the mask chosen in GetNextIndex. Only JPEG
                        ' takes a quality setting, read from iOpr(8).
                        If Extension = Acquire.AcquireExt.PNG Then
                            loadImg.eFileType = LoadStoreImage.FileType.ePNG
                        ElseIf Extension = Acquire.AcquireExt.JPG Then
                            loadImg.eFileType = LoadStoreImage.FileType.eJPEG
                            loadImg.quality = iOpr(8)
                        Else
                            loadImg.eFileType = LoadStoreImage.FileType.eBMP
                        End If

                        'vtTemp currently holds the original Obj Info
                        vtTemp.dWidth = width
                        vtTemp.dHeight = height
                        vtTemp.dCenter(0) = xPos
                        vtTemp.dCenter(1) = yPos

                        ' Converts this tool's millimetre rectangle to pixels with the source
                        ' camera. Pb supplies the corner and the pw by ph size.
                        vsCamI.ConvertRect(CamImage.ConvType.MM_TO_PIX, vtTemp, Pb)
                        pw = Pb.iWidth : ph = Pb.iHeight

                        '  vtI2 holds the tool rect in pixels
                        vtI2.dCenter(0) = Pb.iX + (pw / 2) - 0.5
                        vtI2.dCenter(1) = Pb.iY + (ph / 2) - 0.5
                        vtI2.dAngle = 0
                        vtI2.dWidth = pw
                        vtI2.dHeight = ph


                        ' Colour images are copied plane by plane into a 3-plane temporary image
                        ' exactly as large as the region, and that image is saved.
                        If IsCameraColor(vsCamI) Then

                            Dim iTempR As Byte() = New Byte(pw * ph) {}
                            Dim iTempG As Byte() = New Byte(pw * ph) {}
                            Dim iTempB As Byte() = New Byte(pw * ph) {}
                            Dim iTempRGB As Byte() = New Byte(pw * ph) {}

                            '  the image size will be the same as the 
                            ' resized tool obj.
                            Dim VsTmpImg As New ObmeRel.CamImage(vsEnv.oVisionEnv, 0, 0, pw, ph, 3, 65536, -1)

                            ' the image will have the same w/h.. only pos change.
                            If vsCamI.ReadColorRect(vsCamI.oRedImage, vtI2, 1, iTempR) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oGreenImage, vtI2, 1, iTempG) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oBlueImage, vtI2, 1, iTempB) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If
                            If vsCamI.ReadColorRect(vsCamI.oCamImage, vtI2, 1, iTempRGB) Then 'New
                                Console.WriteLine("ReadRect failed")
                            End If

                            'set the Center of our temp images rect pos
                            ' the width of the image size.. instead of the objs width
                            vtI2.dCenter(0) = (pw / 2) - 0.5
                            vtI2.dCenter(1) = (ph / 2) - 0.5

                            'Write our temp images rect  pos with our temp data
                            'to our temp img.
                            VsTmpImg.WriteColorRect(VsTmpImg.oRedImage, vtI2, iTempR)
                            VsTmpImg.WriteColorRect(VsTmpImg.oGreenImage, vtI2, iTempG)
                            VsTmpImg.WriteColorRect(VsTmpImg.oBlueImage, vtI2, iTempB)
                            VsTmpImg.WriteColorRect(VsTmpImg.oCamImage, vtI2, iTempRGB)


                            ' The save result becomes the return value. The temporary image is
                            ' disposed afterwards in this branch only when SaveImageData returns
                            ' normally.
                            PerformOperation = loadImg.SaveImageData(VsTmpImg.oCamImage)
                            VsTmpImg.Dispose()
                        Else

                            ' Single-plane images use one buffer and a 1-plane temporary image of
                            ' the same pw by ph size.
                            Dim iTemp As Byte() = New Byte(pw * ph) {}

                            If vsCamI.ReadRect(vtI2, 1, iTemp) Then
                                Console.WriteLine("ReadRect failed")
                            End If

                            '  the image size will be the same as the 
                            ' resized tool obj.
                            Dim VsTmpImg As New ObmeRel.CamImage(vsEnv.oVisionEnv, 0, 0, pw, ph, 1, 65536, -1)

                            ' As in the colour path, the block is written centred in the temporary
                            ' image so it covers it exactly.
                            vtI2.dCenter(0) = (pw / 2) - 0.5
                            vtI2.dCenter(1) = (ph / 2) - 0.5
                            VsTmpImg.WriteRect(vtI2, iTemp)

                            PerformOperation = loadImg.SaveImageData(VsTmpImg.oCamImage)
                            VsTmpImg.Dispose()
                        End If

                        ' Leaves at once, keeping the SaveImageData result as the return value.
                        Exit Function
                End Select

            Catch ex As Exception
                ' Any exception from the operations above, including a missing folder, is reported
                ' as -1.
                PerformOperation = -1
            Finally

            End Try


        End Function


        ''Below displays the dialog for the GUI process
        Private Sub ShowStatus()


            ' Shows a status dialog and keeps it responsive by calling DoEvents in a loop. The
            ' loop ends when vsToolAbort becomes True or the dialog reports GplStatusDone, and the
            ' dialog is then closed.
            Dim frmDisplay As New dlgStatus2
            frmDisplay.SetStatus = vsMotionInfo
            frmDisplay.Show()
            frmDisplay.TopMost = True
            ' The status text is reset on every pass, so it stays fixed while the loop runs.
            Do Until vsToolAbort = True
                frmDisplay.GplSenseInfo = "Recording ... "
                frmDisplay.SetStatus = "Light Recorder"
                If frmDisplay.GplStatusDone = True Then
                    Exit Do
                End If
                Application.DoEvents()
            Loop
            frmDisplay.Close()
        End Sub
        ''' <summary>
        ''' Scans the target folder for files matching prefix plus "*" plus extension and returns
        ''' one more than the largest number found just before the extension. Gaps in the numbering
        ''' are not reused.
        ''' </summary>
        Private Function GetNextIndex() As Integer
            Dim fileType, fn, strPath As String
            Dim i, resultIndex, max As Integer

            max = 0

            ' FilePath wins when set; otherwise the acquire path is used. In both cases a trailing
            ' backslash is ensured so the mask can be appended.
            If strVal(0).Length > 0 Then
                strPath = strVal(0)
                ' Make sure that this path is ready to add part of
                If strPath.Substring(strPath.Length - 1, 1) <> "\" Then
                    strPath = strPath & "\"
                End If
                ' is this a relative path
                If InStr(strPath, "\\") = 0 And InStr(strPath, "//") = 0 Then
                    ' A path with no "\\", "//" or ":" is taken as relative and prefixed with
                    ' VsAppPath. For example, "images" becomes "images\" and then VsAppPath &
                    ' "images\".
                    If InStr(strPath, ":") = 0 Then
                        strPath.TrimStart("\")
                        strPath = VsAppPath & strPath
                    End If
                End If
            Else
                ' The fallback path only has the trailing backslash added and is not checked for
                ' being relative.
                If (vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) <> "\") Then
                    strPath = vsAcquirePath & "\"
                Else
                    strPath = vsAcquirePath
                End If
            End If
            If (Extension = Acquire.AcquireExt.PNG) Then
                fileType = "*.png"
            ElseIf (Extension = Acquire.AcquireExt.JPG) Then
                fileType = "*.jpg"
            Else
                fileType = "*.bmp"
            End If
            Dim filename As String
            ' The mask is the prefix followed by the wildcard pattern. For example, prefix "img"
            ' with PNG gives "img*.png".
            If (strVal(1).Length > 0) Then
                filename = strVal(1) + fileType
            Else
                filename = vsAcquirePrefix + fileType
            End If
            For Each fn In IO.Directory.GetFiles(strPath, filename)
                Dim s(2) As Char
                s(0) = "_"c
                s(1) = "."c
                Dim s2 As String = GetFileFromPath(fn)
                ' The name is split on "_" and ".", and the token just before the extension is the
                ' number. For example, "img_12.png" gives {"img","12","png"}, so 12 is the
                ' candidate.
                Dim s4 As String() = s2.Split(s)
                ' A name with fewer than three tokens, such as "img.png", or whose token before the
                ' extension is not a number, is skipped.
                If (s4.Length > 2) AndAlso IsNumeric(s4(s4.Length - 2)) Then
                    ' Only a larger number replaces max, so the highest one wins regardless of the
                    ' order GetFiles returns.
                    If (CInt(s4(s4.Length - 2)) > max) Then max = CInt(s4(s4.Length - 2))
                End If

            Next
            ' An empty folder or no numbered files gives 1. A highest number of 12 gives 13.
            Return max + 1
        End Function

    End Class
End Class
