' Runs one image filter over a rectangular window and publishes one VisionResult for each place
' the window is set. The window sits either at the tool's own position or at each result of
' another linked tool, held in oVt(0). Parameters live in the iOpr, sSize and sIns arrays, indexed
' by ImageProcessData. tWindow, the Convolve object that does the processing, is built only by
' InitTool with a non-Nothing path, so that call must come first. In each cycle, ClearLinks resets
' the isComplete cache and then Doit places the window, filters, inspects and fills Results. Draw,
' DrawResults and the property editors read the same arrays and paint on the graphics object given
' to InitTool.
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports System.ComponentModel
Imports System.Drawing.Design

Partial Public Class Vs

    Partial Public Class ImageProcess
        Implements ObmeRelInterface.IVisionTool

#Region " Private Variables "
        '------------------------------------------------------------
        '-PRIVATE VISION SYSTEM MODULE OBJECT VARIABLES
        '  These variables are not serialized.
        '------------------------------------------------------------
        <NonSerialized()> Private tWindow As ObmeRel.Convolve
        ''' <summary>
        ''' eGraphic is the drawing surface passed to InitTool; Draw, DrawResults and the overlay
        ''' rectangles all paint on it, and Clone hands it to the copy. Like tWindow, it is
        ''' NonSerialized, so it must be supplied again after loading.
        ''' </summary>
        <NonSerialized()> Private eGraphic As System.Drawing.Graphics

        'Graphic Handles

        'GUI button data
        <NonSerialized()> Private oButtonNames() As String
        ''' <summary>
        ''' InitButtons fills oButtonNames and this array as parallel one-element arrays, and
        ''' GetToolButtons hands them out as they are.
        ''' </summary>
        <NonSerialized()> Private oButtonEnabled() As Boolean
        '------------------------------------------------------------
        '--OLE Serialized Variables (Only these variables are saved to file)
        '  TOOL PARAMETER ARRAYS
        '------------------------------------------------------------

#End Region

#Region " Placement Properties "

        '------------------------------------------------------------
        '-RELATIVE TOOL POSITIONS
        '------------------------------------------------------------
        <System.ComponentModel.Category("2. Placement / Size"), _
         Description("Relative Y Position"), _
         System.ComponentModel.DefaultValue(0)> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                ' Without a relative tool the relative Y reads as 0, whatever sSize(6) holds. With
                ' one, it returns sSize(6), which Doit passes as the Y offset to
                ' vsGetWorldPosition.
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(6)
                End If
            End Get
            Set(ByVal Value As Single)
                ' With no relative tool this setter stores 0, so relYpos keeps a value only once a
                ' link exists. Clone copies RelativeToolName before relYpos, so the copy's link is
                ' already in place when this runs.
                If oVt(0) Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = Value
                End If
                ' Each placement setter calls setToolHandles, so the drag handles follow the new
                ' value at once.
                setToolHandles()
            End Set
        End Property

        <System.ComponentModel.Category("2. Placement / Size"), _
             Description("Relative X Position"), _
             System.ComponentModel.DefaultValue(0)> _
        Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(5)
                End If
            End Get
            Set(ByVal Value As Single)
                ' Both branches store Value, so the relative X is kept even with no link, although
                ' the getter still returns 0 until a link exists.
                If oVt(0) Is Nothing Then
                    sSize(5) = Value
                Else
                    sSize(5) = Value
                End If
                setToolHandles()
            End Set
        End Property

        <System.ComponentModel.Category("2. Placement / Size"), _
            Description("Relative Angle"), _
            System.ComponentModel.DefaultValue(0)> _
        Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oVt(0) Is Nothing Then
                    Return 0
                Else
                    Return sSize(7)
                End If
            End Get
            Set(ByVal Value As Single)
                ' sSize(7) is the angle added to the relative tool's angle: the angle getter
                ' passes it to vsGetTotalAngle, and Draw does the same when linked.
                If oVt(0) Is Nothing Then
                    sSize(7) = Value
                Else
                    sSize(7) = Value
                End If
                setToolHandles()
            End Set
        End Property

        '------------------------------------------------------------
        '-ABSOLUTE TOOL POSITION (SET ONLY)
        '> This property does not set any local member variables
        '> Not saved to file
        '> Only available during runtime
        '------------------------------------------------------------
        <System.ComponentModel.Category("2. Placement / Size"), _
          Description("Angle"), _
          System.ComponentModel.DefaultValue(0)> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                ' With a relative tool, sSize(4) is recomputed on every read from that tool and
                ' sSize(7), so the absolute angle follows the linked tool. Without one, the last
                ' stored sSize(4) is returned.
                If oVt(0) Is Nothing Then
                Else
                    sSize(4) = vsGetTotalAngle(oVt(0), sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal Value As Single)
                If oVt(0) Is Nothing Then
                Else
                    ' The absolute angle is kept as a relative angle against oVt(0); sSize(4) is
                    ' rebuilt from it on the next read.
                    sSize(7) = vsGetRelativeAngle(oVt(0), Value)
                End If
                ' sSize(4) is also overwritten with the absolute value, so a read made while
                ' unlinked returns exactly what was set.
                sSize(4) = Value
                setToolHandles()
            End Set
        End Property
#End Region

#Region " Operation Properties "

        '------------------------------------------------------------
        '-AUTOMATIC CONFIGURATION
        '------------------------------------------------------------
        <System.ComponentModel.Category("3. Operation"), _
          Description("Automatically Set tool properties."), _
          System.ComponentModel.DefaultValue(False), _
          System.ComponentModel.Browsable(False)> _
        Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        '------------------------------------------------------------
        '-CAMERA NUMBER (READ ONLY)
        '------------------------------------------------------------
        <System.ComponentModel.Category("3. Operation"), _
          Description("Camera Number (1-6)"), _
          System.ComponentModel.DefaultValue(0)> _
        Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(ImageProcessData.CameraNumber)
            End Get
            Set(ByVal Value As Integer)
                ' Any value from 1 to 24 inclusive is accepted, whatever the description text
                ' says. Any other value, for example 0 or 30, shows an error box and stores camera
                ' 1 instead of leaving the old number.
                If Value > 0 And Value <= 24 Then
                    iOpr(ImageProcessData.CameraNumber) = Value
                Else
                    MessageBox.Show("Camera range is (1-" & 24.ToString & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(ImageProcessData.CameraNumber) = 1
                End If
            End Set
        End Property

        '------------------------------------------------------------
        '-TRAINING REQUIRED FLAG
        '------------------------------------------------------------
        <System.ComponentModel.Category("3. Operation"), _
          Description("Training Required"), _
          System.ComponentModel.DefaultValue(0), _
          System.ComponentModel.Browsable(False)> _
        ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                ' Always False, so this tool never reports that it needs training.
                Return False
            End Get
        End Property

#End Region

#Region " Inspection Properties "

        '------------------------------------------------------------
        '-INSPECTION LIMITS
        '------------------------------------------------------------
        <System.ComponentModel.Category("4. Inspection Settings"), _
        Description("Inspect Min Value"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Browsable(False)> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                ' The inspection limits are kept in sIns under the ImageProcessData indices;
                ' within this class only the getters and Clone read them back.
                Return sIns(ImageProcessData.InspectionMinimum)
            End Get
            Set(ByVal Value As Single)
                sIns(ImageProcessData.InspectionMinimum) = Value
            End Set
        End Property

        <System.ComponentModel.Category("4. Inspection Settings"), _
        Description("Inspect Max Value"), _
        System.ComponentModel.DefaultValue(0), _
        System.ComponentModel.Browsable(False)> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(ImageProcessData.InspectionMaximum)
            End Get
            Set(ByVal Value As Single)
                sIns(ImageProcessData.InspectionMaximum) = Value
            End Set
        End Property

#End Region

#Region " Result Properties "

        <System.ComponentModel.Category("5. Results Settings"), _
            Description("Show Result Graphics"), _
            System.ComponentModel.DefaultValue(0)> _
        Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                ' The enum is kept as an integer in iOpr; DrawResults passes it to vsDrawResults
                ' to choose which result graphics appear.
                Return iOpr(ImageProcessData.VsResultGraphicMode)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(ImageProcessData.VsResultGraphicMode) = Value
            End Set
        End Property
        ''' <summary>
        ''' Doit applies the three result offsets only when at least one of them is non-zero. In
        ''' that case the reported point comes from vsGetWorldPosition, starting at the window
        ''' centre, and AngleOffset is added to the angle.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), _
             Description("X offset applied to result"), _
             System.ComponentModel.DefaultValue(0)> _
        Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(ImageProcessData.ResultXOffSet)
            End Get
            Set(ByVal Value As Single)
                sSize(ImageProcessData.ResultXOffSet) = Value
            End Set
        End Property
        <System.ComponentModel.Category("5. Results Settings"), _
            Description("Y offset applied to result"), _
            System.ComponentModel.DefaultValue(0)> _
            Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(ImageProcessData.ResultYOffSet)
            End Get
            Set(ByVal Value As Single)
                sSize(ImageProcessData.ResultYOffSet) = Value
            End Set
        End Property

        <System.ComponentModel.Category("5. Results Settings"), _
            Description("Angle offset applied to result"), _
            System.ComponentModel.DefaultValue(0)> _
        Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(ImageProcessData.ResultAngleOffSet)
            End Get
            Set(ByVal Value As Single)
                sSize(ImageProcessData.ResultAngleOffSet) = Value
            End Set
        End Property

        ''' <summary>
        ''' This value is stored and copied by Clone, but Doit decides how many results it returns
        ''' from rMode and the relative tool's result count.
        ''' </summary>
        <System.ComponentModel.Category("5. Results Settings"), _
            Description("Maximum number of requested results"), _
            System.ComponentModel.DefaultValue(0), _
            System.ComponentModel.Browsable(False)> _
         Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(ImageProcessData.vsMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ImageProcessData.vsMaxResults) = Value
            End Set
        End Property
        <System.ComponentModel.Category("6. Results"), _
            Description("Result Type"), _
            System.ComponentModel.Browsable(False), _
            System.ComponentModel.DefaultValue(0)> _
        ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                ' Results of this tool are always reported as FRAME type.
                Return vsResultType.FRAME
            End Get
        End Property

        <System.ComponentModel.Category("6. Results"), _
            Description("Output result if not found"), _
            System.ComponentModel.Browsable(False), _
            System.ComponentModel.DefaultValue(0)> _
        ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                ' Always False; even so, Doit's relative branch publishes results that carry
                ' masked error flags.
                Return False
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                ' A new list is built on each call and holds at most one entry, the relative tool,
                ' so callers can walk the links without reaching into oVt.
                Dim tlist As New ArrayList
                If oVt(0) Is Nothing Then
                Else
                    tlist.Add(oVt(0))
                End If
                Return tlist
            End Get
        End Property
#End Region

#Region " Public Operations "

        ''' <summary>
        ''' Without a relative tool, Doit places the window at xPos/yPos with the trained angle.
        ''' With one, it first runs the relative tool and places one window for each of that tool's
        ''' results. It returns oLastResult, the last flag word, and the answer stays cached until
        ''' ClearLinks resets isComplete.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit

            'Temporary store the initial result of the tool
            Dim tAngle As Single
            Dim tError As Integer
            Dim tPos As PointF = New PointF
            Dim tRouting As ObmeRel.vbVsToolRect
            tRouting.dCenter = New Double(1) {}

            ' Repeat calls in the same cycle return the cached code without processing again. Only
            ' ClearLinks clears isComplete, so a caller that skips it keeps getting the first
            ' result.
            If isComplete Then
                Return oLastResult
            End If

            '----------------------------------------------------------
            'Update tool parameters
            '----------------------------------------------------------
            SetToolProperties()


            '----------------------------------------------------------
            '-EXECUTE IMAGE PROCESSING AS A FUNCTIN OF THE RELATIVE TOOL
            '----------------------------------------------------------

            'Get actual position of the tool.
            If oVt(0) Is Nothing Then

                'There is no relative tool
                tPos = New PointF(xPos, yPos)
                ' Absolute placement uses the trained angle stored in sSize, not the angle
                ' property.
                tAngle = sSize(ImageProcessData.AngleTrained)
                '----------------------------------------------------------
                'Set the tool properties
                '----------------------------------------------------------
                tWindow.tToolRect.dCenter(0) = tPos.X
                tWindow.tToolRect.dCenter(1) = tPos.Y
                ' The output centre is kept equal to the window centre.
                tWindow.dOutCenter(0) = tPos.X
                tWindow.dOutCenter(1) = tPos.Y
                tWindow.tToolRect.dAngle = tAngle
                ' The window size always comes from the trained width and height, in both the
                ' absolute and the relative branch.
                tWindow.tToolRect.dWidth = sSize(ImageProcessData.WidthTrained)
                tWindow.tToolRect.dHeight = sSize(ImageProcessData.HeightTrained)

                'Update Graphic
                SetToolGraphics(oMode, 0)

                '----------------------------------------------------------
                '-PERFORM THE IMAGE PROCESSING OPERATION
                '----------------------------------------------------------
                If (oMode = ObmeRelInterface.OperationMode.VsRunMode) Then
                    ' Here PerformOperation runs only in run mode. In edit mode oLastResult keeps
                    ' its earlier value, so the test below reuses what the last run or ClearLinks
                    ' left, for example 0 after a run-mode ClearLinks.
                    oLastResult = PerformOperation(False)
                End If
                ' Clearing oIsDrawComplete lets the next DrawResults repaint.
                oIsDrawComplete = False
                '----------------------------------------------------------
                '-PERFORM INSPECTION
                '----------------------------------------------------------
                iIns(ImageProcessData.InspectionResult) = ObmeRelInterface.VsInspectResult.InspectNotTested
                ' InspectionResult is reset to not-tested before InspectionTest, so no status from
                ' an earlier cycle carries into the new result.
                InspectionTest(iIns(ImageProcessData.InspectionResult))
                ' Results is emptied before the flag test, so a run whose flags all lie inside the
                ' mask leaves Results empty.
                Results.Results.Clear()
                ' A result is published when there are no flags at all, or when some set flag lies
                ' outside ObjectErrorBitsMask. If every set bit is inside the mask, nothing is
                ' added.
                If oLastResult = 0 Or (oLastResult And Not ResultMask.ObjectErrorBitsMask) <> 0 Then

                    Dim temp As New VisionResult
                    Dim temp2 As VisionResult
                    Dim tpos3 As PointF

                    'Convert Result Position to Frame Coordinates
                    If xOffset <> 0 Or yOffset <> 0 Or AngleOffset <> 0 Then
                        ' A temporary result holding the window centre and angle is passed to
                        ' vsGetWorldPosition with xOffset and yOffset. AngleOffset is added to the
                        ' angle, so an angle of 30 with an AngleOffset of 5 reports Theta 35.
                        temp2 = New VisionResult
                        temp2.Xpos = tWindow.tToolRect.dCenter(0)
                        temp2.Ypos = tWindow.tToolRect.dCenter(1)
                        temp2.Theta = tWindow.tToolRect.dAngle

                        tpos3 = vsGetWorldPosition(temp2, xOffset, yOffset)

                        temp.Xpos = tpos3.X
                        temp.Ypos = tpos3.Y
                        temp.Theta = tWindow.tToolRect.dAngle + AngleOffset
                    Else
                        temp.Xpos = tWindow.tToolRect.dCenter(0)
                        temp.Ypos = tWindow.tToolRect.dCenter(1)
                        temp.Theta = tWindow.tToolRect.dAngle
                    End If

                    ' sData gets seven slots (0 to 6), and iData gets enough slots to index
                    ' ImageProcessData.ResultError.
                    ReDim temp.sData(6)
                    ReDim temp.iData(ImageProcessData.ResultError)
                    temp.InspectStatus = iIns(ImageProcessData.InspectionResult)
                    ' The flag word is stored twice: raw, and as the text form of ToolErrorCode.
                    temp.ObjectErrorCodeString = CType(tWindow.iResultFlags, ToolErrorCode).ToString
                    temp.ObjectErrorCode = tWindow.iResultFlags
                    ' The vsTool fields record the window geometry used for this result.
                    ' DrawResults redraws each overlay rectangle from these fields, not from the
                    ' current properties.
                    temp.vsToolX = tPos.X
                    temp.vsToolY = tPos.Y
                    temp.vsToolWidth = width
                    temp.vsToolHeight = height
                    temp.vsToolAngle = tAngle
                    Results.Results.Add(temp)
                End If

            Else

                'Check for Gage r&r problem to avoid crash
                If oVt(0) Is Me Then
                    ' A tool linked to itself would call its own Doit without end. This exit
                    ' returns 0 without setting isComplete or changing Results.
                    Console.WriteLine("Circular Link Detected")
                    Exit Function
                End If
                '----------------------------------------------------------
                'Execute the relative tool ONLY 
                'just ONE result is intentional
                'only ONE result is required
                '----------------------------------------------------------

                'always use multiple to process, this is how we get the pointer to the parents results structure
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    ' Edit mode asks the relative tool for one result and run mode asks for all of
                    ' them; either way, that tool's Results then supply the placements for this
                    ' tool.
                    oVt(0).Doit(oMode, ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ReturnMode.VsReturnAll, isRemote)

                End If

                ' If the relative tool produced no results, this tool reports Failed and empties
                ' its own results.
                If oVt(0).Results.ResultCount > 0 Then

                    ' Results is cleared only once the relative tool has produced at least one
                    ' result.
                    Results.Results.Clear()
                    'loop through all results of the parent tool
                    For xx As Integer = 1 To oVt(0).Results.ResultCount

                        ' ResultSelect counts from 1. Setting it makes ResultSelected refer to
                        ' result xx for the lines that follow.
                        oVt(0).Results.ResultSelect = xx

                        '----------------------------------------------------------
                        'Get the theta and error code from the tool results
                        '----------------------------------------------------------

                        tAngle = CDbl(oVt(0).Results.ResultSelected.Theta) + sSize(ImageProcessData.AngleRelative)
                        ' tAngle is the selected result's Theta plus sSize(AngleRelative); for
                        ' example, 10 and 5 give 15. That result's error word is read next for the
                        ' fatal-flag test.
                        tError = oVt(0).Results.ResultSelected.ObjectErrorCode

                        'Check for Fatal Errors
                        If tError And ToolErrorCode.ImageAcqFail Or _
                            tError And ToolErrorCode.ImageAcqMode Or _
                            tError And ToolErrorCode.ImageAcqParam _
                             Then GoTo ErrorExit

                        '----------------------------------------------------------
                        'Calculate the tool position
                        '  Use the result from the relative tool
                        '----------------------------------------------------------
                        tPos = vsGetWorldPosition(oVt(0), sSize(5), sSize(6))

                        '----------------------------------------------------------
                        'Set the tool properties
                        '----------------------------------------------------------
                        tWindow.tToolRect.dCenter(0) = tPos.X
                        ' The window centre comes from vsGetWorldPosition, applied to the relative
                        ' tool with relXpos and relYpos (sSize(5) and sSize(6)) while result xx is
                        ' selected.
                        tWindow.tToolRect.dCenter(1) = tPos.Y
                        tWindow.dOutCenter(0) = tPos.X
                        tWindow.dOutCenter(1) = tPos.Y
                        tWindow.tToolRect.dAngle = tAngle
                        tWindow.tToolRect.dWidth = sSize(ImageProcessData.WidthTrained)
                        tWindow.tToolRect.dHeight = sSize(ImageProcessData.HeightTrained)

                        '----------------------------------------------------------
                        'Update Graphic
                        '----------------------------------------------------------
                        SetToolGraphics(oMode, xx)

                        '----------------------------------------------------------
                        '-PERFORM THE IMAGE PROCESSING OPERATION
                        '----------------------------------------------------------
                        PerformOperation(False)
                        ' Unlike the absolute branch, the filter runs in every mode here. The
                        ' return value of PerformOperation is not kept; the flag word is read back
                        ' from tWindow.iResultFlags.
                        oLastResult = tWindow.iResultFlags

                        '----------------------------------------------------------
                        '-PERFORM INSPECTION
                        '----------------------------------------------------------
                        iIns(ImageProcessData.InspectionResult) = ObmeRelInterface.VsInspectResult.InspectNotTested
                        InspectionTest(iIns(ImageProcessData.InspectionResult))
                        ' Clearing oIsDrawComplete lets the next DrawResults paint the new
                        ' results.
                        oIsDrawComplete = False
                        'Check if this result has an error   
                        If oLastResult = 0 Or (oLastResult And Not ResultMask.ObjectErrorBitsMask) <> 0 Then

                            '--
                            Dim temp As New VisionResult
                            ' This test is true when some bit outside ObjectErrorBitsMask is set;
                            ' the raw window centre and angle are then reported with no offsets.
                            ' Only a result whose flag word is 0 reaches the offset branch.
                            If oLastResult And Not ResultMask.ObjectErrorBitsMask Then
                                'Just report center of tool if no error
                                temp.Xpos = tWindow.tToolRect.dCenter(0)
                                temp.Ypos = tWindow.tToolRect.dCenter(1)
                                temp.Theta = tWindow.tToolRect.dAngle

                            ElseIf xOffset <> 0 Or yOffset <> 0 Or AngleOffset <> 0 Then
                                Dim t2 As New VisionResult
                                Dim tpos3 As PointF
                                t2.Xpos = tWindow.tToolRect.dCenter(0)
                                t2.Ypos = tWindow.tToolRect.dCenter(1)
                                t2.Theta = tWindow.tToolRect.dAngle
                                tpos3 = vsGetWorldPosition(t2, xOffset, yOffset)
                                temp.Xpos = tpos3.X
                                temp.Ypos = tpos3.Y
                                temp.Theta = tWindow.tToolRect.dAngle + AngleOffset
                            Else
                                temp.Xpos = tWindow.tToolRect.dCenter(0)
                                temp.Ypos = tWindow.tToolRect.dCenter(1)
                                temp.Theta = tWindow.tToolRect.dAngle
                            End If

                            ReDim temp.sData(6)
                            temp.InspectStatus = iIns(ImageProcessData.InspectionResult)
                            ' In this branch ObjectID and ObjectIndex come from the relative
                            ' tool's Results object; the masked-error branch takes them from its
                            ' selected result.
                            If oVt(0) Is Nothing Then
                            Else
                                temp.ObjectID = oVt(0).Results.ObjectID
                                temp.ObjectIndex = oVt(0).Results.ObjectIndex
                            End If
                            temp.ObjectErrorCodeString = CType(tWindow.iResultFlags, ToolErrorCode).ToString
                            temp.ObjectErrorCode = tWindow.iResultFlags
                            temp.vsToolX = tPos.X
                            temp.vsToolY = tPos.Y
                            temp.vsToolWidth = width
                            temp.vsToolHeight = height
                            temp.vsToolAngle = tAngle
                            Results.Results.Add(temp)

                            ' With ReturnOne, the loop stops after the first result published in
                            ' this branch. Results that land in the else branch do not stop the
                            ' loop.
                            If rMode = ReturnMode.VsReturnOne Then
                                Exit For
                            End If
                        Else

                            ' Results whose flags all lie inside ObjectErrorBitsMask are still
                            ' published here, at the raw window centre with no offsets, so the
                            ' caller sees the error code for each placement.
                            Dim temp As New VisionResult
                            temp.Xpos = tWindow.tToolRect.dCenter(0)
                            temp.Ypos = tWindow.tToolRect.dCenter(1)
                            temp.Theta = tWindow.tToolRect.dAngle
                            If oVt(0) Is Nothing Then
                            Else
                                temp.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                                temp.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                            End If
                            temp.ObjectErrorCodeString = CInt(tWindow.iResultFlags)
                            ReDim temp.sData(6)
                            ReDim temp.iData(ImageProcessData.ResultError)
                            temp.InspectStatus = iIns(ImageProcessData.InspectionResult)
                            temp.ObjectErrorCodeString = CType(tWindow.iResultFlags, ToolErrorCode).ToString
                            temp.ObjectErrorCode = tWindow.iResultFlags
                            temp.vsToolX = tPos.X
                            temp.vsToolY = tPos.Y
                            temp.vsToolWidth = width
                            temp.vsToolHeight = height
                            temp.vsToolAngle = tAngle
                            Results.Results.Add(temp)

                        End If
                        '---
                    Next
                Else
                    'Relative tool has reported not found, therefore CM does and error condition

                    tAngle = 0
                    ' Failed becomes the return value. tAngle and tError are local to Doit and are
                    ' not used after this point.
                    tError = CDbl(-1)
                    oLastResult = PVCOMM.VisionServer.ErrorCodes.Failed

                    Results.Results.Clear()
                End If

' Control jumps here when the relative tool's result carries an image-acquisition failure, mode or
' parameter flag. And binds tighter than Or, so each flag is tested on its own. The loop stops,
' results already added stay in place, and the steps below still display the image and mark the
' call complete.
ErrorExit:

            End If

            If oMode = ObmeRelInterface.OperationMode.VsRunMode Then
                ' In run mode the camera image is displayed after processing, including after the
                ' fatal-flag jump and the not-found case.
                vsEnv.Display(vsCamI.oCamImage, 0, 0)
            End If
            ' Marks the cycle as done, so later calls return oLastResult from the check at the top
            ' of Doit.
            isComplete = True
            Return oLastResult

        End Function

#End Region

#Region " Graphics Support Functions "
        ''' <summary>
        ''' ClearLinks always clears both flags, but touches the relative tool only when one is
        ''' linked. In edit mode it just clears that tool's isComplete. In run mode it also empties
        ''' these results, zeroes oLastResult and calls ClearLinks on the linked tool, so the reset
        ''' runs down the whole chain.
        ''' </summary>
        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            'Reset the complete flag
            isComplete = False
            oIsDrawComplete = False

            'Clear the result object
            If oVt(0) Is Nothing Then
            Else
                Select Case Mode
                    Case OperationMode.VsEditMode
                        oVt(0).isComplete = False
                    Case OperationMode.VsRunMode
                        Results.Results.Clear()
                        oLastResult = 0
                        oVt(0).ClearLinks(Mode)
                End Select
            End If
        End Function
        ''' <summary>
        ''' The link is removed only when the given tool is the current relative tool; any other
        ''' tool is ignored and 0 is returned.
        ''' </summary>
        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then
                oVt(0) = Nothing
            End If
        End Function

        ''' <summary>
        ''' With HandlesOnly, Draw refreshes and paints the handles, the result graphics and the
        ''' tool box without processing, and returns 0. Otherwise it runs Doit in edit mode for one
        ''' result, paints the box, and returns Doit's code.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then

                '----------------------------------------------------------
                'Update the handle locations
                '----------------------------------------------------------

                setToolHandles()

                '----------------------------------------------------------
                'Actually draw handles to screen
                '----------------------------------------------------------
                Dim tPos As PointF = New PointF(xPos, yPos)
                Dim tAngle As Single
                Dim LineColor, FillColor As System.Drawing.Color
                If oVt(0) Is Nothing Then
                    tAngle = sSize(ImageProcessData.AngleTrained)
                Else
                    tAngle = vsGetTotalAngle(oVt(0), sSize(7))
                End If


                'DRAW A BOX NOT SHIFTED TO RELATIVE POSITION
                FillColor = System.Drawing.Color.FromArgb(200, 200, 200, 255)
                ' The handles are drawn at xPos/yPos with the angle property, which is the tool's
                ' own placement, not a position taken from a relative-tool result. The fill colour
                ' has alpha 200 and the line colour alpha 128.
                LineColor = System.Drawing.Color.FromArgb(128, 0, 0, 255)
                Dim PL1 As New PointF
                PL1.X = xPos
                PL1.Y = yPos
                vsDrawHandles2(eGraphic, vsCamI, PL1, angle, width, height, LineColor, FillColor, False)

                '--------------------------------------------------
                'DrawResults Graphic 
                '--------------------------------------------------
                DrawResults(oMode)

                ' The yellow rectangle outlines the tool's own box; DrawResults has already drawn
                ' the rectangles for each result.
                Dim f As New VsDraw
                f.Rectangle(eGraphic, _
                            xPos, _
                            yPos, _
                            width, _
                            height, _
                            angle, _
                            Color.Yellow, _
                            Color.Yellow)

            Else
                '----------------------------------------------------------
                'Make sure the graphic objects exist
                '----------------------------------------------------------
                Dim retCode As Integer = Me.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)

                '----------------------------------------------------------
                'Draw the graphic to the screen
                '----------------------------------------------------------

                Dim f As New VsDraw
                f.Rectangle(eGraphic, _
                            xPos, _
                            yPos, _
                            width, _
                            height, _
                            angle, _
                            Color.Yellow, _
                            Color.Yellow)

                ' In edit mode, DoEvents lets the form repaint and handle input before Draw
                ' returns.
                If oMode = OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If

                Return retCode

            End If

        End Function

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            ' oIsDrawComplete makes repeat calls return at once until Doit or ClearLinks clears
            ' it. The flag is also passed on to vsDrawResults.
            If oIsDrawComplete Then Exit Function

            VsGlobal.vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsNone, oMode, _
                            oVt(0), Results, oIsDrawComplete, "")
            ' The yellow rectangles for each result are drawn only when results exist and the
            ' global tool overlay is on.
            If Results.ResultCount > 0 And VsGlobal.vsToolOverlay = GraphicMode.GraphicOn Then

                Dim j As Integer
                Dim tresult As Integer
                ' The current selection is saved into tresult and tSelect before the loop moves
                ' ResultSelect from 1 to ResultCount.
                tresult = Results.ResultSelect
                Dim tSelect = Results.ResultSelect

                For j = 1 To Results.ResultCount
                    Results.ResultSelect = j
                    'draw Overlay graphic

                    '--------------------------------------------------
                    'Set the tool properties
                    '--------------------------------------------------
                    Dim tdrawX, tdrawy, tdrawwidth, tdrawheight, tdrawangle As Double


                    ' Each rectangle uses the geometry Doit stored in the result, so it shows
                    ' where the window sat for that placement even if the tool has moved since.
                    tdrawX = Results.ResultSelected.vsToolX
                    tdrawy = Results.ResultSelected.vsToolY
                    tdrawwidth = Results.ResultSelected.vsToolWidth
                    tdrawheight = Results.ResultSelected.vsToolHeight
                    tdrawangle = Results.ResultSelected.vsToolAngle

                    Dim f As New VsDraw
                    f.Rectangle(eGraphic, _
                                tdrawX, _
                                tdrawy, _
                                tdrawwidth, _
                                tdrawheight, _
                                tdrawangle, _
                                Color.Yellow, _
                                Color.Yellow)

                Next


            End If

        End Function
#End Region

#Region " File Support Functions "
        '------------------------------------------------------------
        '- SHOW THE TOOL WINDOW (UNKNOWN USE FOR THIS FUNCTION)
        '------------------------------------------------------------
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        '------------------------------------------------------------
        '- INIT LOCATE TOOL ON LOAD FROM FILE
        '------------------------------------------------------------
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            ' The graphics object is kept even when Path is Nothing. In that case the method
            ' returns 0 at once and creates no handles, no window and no result list.
            eGraphic = GraphicObj
            If Path Is Nothing Then
                Return 0
            Else
                '--------------------------------------------------------
                'Init Graphic Handle Class Variables
                '--------------------------------------------------------
                oTopHandle = New GHandle
                oBottomHandle = New GHandle
                oLeftHandle = New GHandle
                oRightHandle = New GHandle
                oAngleHandle = New GHandleRotate

                'Initialize the Locate Window
                Dim tRang As New ObmeRel.vbVsToolRect
                ' The Convolve window is first built with a 100 by 100 rectangle centred at (100,
                ' 100). That rectangle is then overwritten with the trained placement stored in
                ' sSize.
                tRang.dCenter = New Double(1) {}
                tRang.dCenter(0) = 100
                tRang.dCenter(1) = 100
                tRang.dWidth = 100
                tRang.dHeight = 100
                ' The same camera image is passed as both the source and the destination of the
                ' Convolve window.
                tWindow = New ObmeRel.Convolve(camImage.oCamImage, PdkVisionSrcBitPlane.GrayScale, tRang, camImage.oCamImage)

                '----------------------------------------------------------
                'Restore TOOL SIZE (ABSOLUTE COORDINATES)
                '----------------------------------------------------------
                tWindow.tToolRect.dCenter(0) = sSize(ImageProcessData.XTrained)
                tWindow.tToolRect.dCenter(1) = sSize(ImageProcessData.YTrained)
                tWindow.tToolRect.dWidth = sSize(ImageProcessData.WidthTrained)
                tWindow.tToolRect.dHeight = sSize(ImageProcessData.HeightTrained)
                tWindow.tToolRect.dAngle = sSize(ImageProcessData.AngleTrained)
                '----------------------------------------------------------
                'RESTORE IMAGE PROCESSING OPERATION PARAMETERS
                '----------------------------------------------------------
                tWindow.vbFilterType = ProcessMode
                ' Both display modes start at -1, and SA_DisplayMode reads that value back until
                ' it is changed.
                tWindow.eInDisplayMode = -1
                tWindow.eOutDisplayMode = -1
                ' A kernel size of 0, as in a new tool, is replaced by SIZE_3x3.
                If ConvolutionSize = 0 Then ConvolutionSize = KernelRadius.SIZE_3x3

                '---------------------------------------------------------
                'Init Results Object
                '---------------------------------------------------------
                Results.Results = New ArrayList
                ' InitButtons runs last, so the button enable state matches the restored
                ' ProcessMode.
                InitButtons()

            End If
        End Function

        '-SAVE
        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function
#End Region

#Region " Contains Function "
        'Used by Gage R&R Functionality
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            ' Hit-testing passes only position and size; the angle is not given to vsContains.
            Return vsContains(Point, xPos, yPos, width, height)

        End Function
#End Region

#Region "Dispose Function"
        'Used by Gage R&R Functionality
        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            ' Any exception raised while disposing tWindow, including when no window was ever
            ' created, becomes Fail instead of propagating.
            Try
                tWindow.Dispose()
                Return Interop.ReturnCode.Success
            Catch ex As Exception
                Return Interop.ReturnCode.Fail
            End Try
        End Function
#End Region

#Region " Clone "
        'Used by Gage R&R Functionality
        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            ' The copy is filled through the public setters, so the order matters. angle is set
            ' while the copy has no link and is stored as given. RelativeToolName then links the
            ' copy and writes its position and angle back through the setters. Only after that are
            ' relXpos and relYpos stored; relYpos needs this order because it stores 0 while
            ' unlinked.
            Dim tTool As ImageProcess = New ImageProcess(vsCamI, eGraphic)

            tTool.maxResults = maxResults
            tTool.Iterations = Iterations
            tTool.Name = Name
            tTool.angle = angle
            tTool.camera = camera
            tTool.DisplayMode = DisplayMode
            tTool.height = height
            tTool.InspectLabel = InspectLabel
            tTool.InspectMax = InspectMax
            tTool.InspectMin = InspectMin
            tTool.AngleOffset = AngleOffset
            tTool.xOffset = xOffset
            tTool.yOffset = yOffset
            tTool.relAngle = relAngle
            tTool.RelativeToolName = RelativeToolName
            tTool.relXpos = relXpos
            tTool.relYpos = relYpos
            tTool.ShowResults = ShowResults
            tTool.toolShape = toolShape
            tTool.width = width
            tTool.xPos = xPos
            tTool.yPos = yPos
            CType(tTool, ImageProcess).ProcessMode = ProcessMode
            CType(tTool, ImageProcess).Threshold = Threshold
            CType(tTool, ImageProcess).InvertBinary = InvertBinary
            Return tTool
        End Function
#End Region

#Region " GUI Data Functions "
        ''' <summary>
        ''' The cached arrays built by InitButtons are returned, so the buttons need not be rebuilt
        ''' on each call. ButtonColor and ButtonFontColor are not written, and the result is 0.
        ''' </summary>
        Public Function GetToolButtons(ByRef ButtonNames() As String, _
                                        ByRef IsButtonEnabled() As Boolean, _
                                        ByRef ButtonColor() As System.Drawing.Color, _
                                        ByRef ButtonFontColor() As System.Drawing.Color _
                                        ) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons

            'Cached tool button settings to reduce flicker
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Button index 0 or 1 opens the threshold dialog: in binary mode for the three binary
        ''' operations, or in edge mode for EDGE_THRESH. It then stores the chosen value and
        ''' reprocesses in edit mode for one result. Other indexes and other operations do nothing.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0, 1 'single left click or right click
                    Select Case ProcessMode
                        Case OperateMode.BINARY_THRESH _
                            , OperateMode.BINARY_ERODE _
                            , OperateMode.BINARY_DILATE
                            Dim tForm As New dlgThreshold
                            tForm.PvThreshOpr = dlgThreshold.PvtMode.Binary
                            tForm.PvThreshValue = Threshold
                            tForm.PvDoit()
                            tForm.ShowDialog()

                            ' The threshold is read back after the dialog closes, however it was
                            ' closed, and the form is disposed afterwards.
                            Threshold = tForm.PvThreshValue
                            tForm.Dispose()
                            ' This Doit call is subject to the isComplete check at the top of
                            ' Doit.
                            Doit(OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                        Case OperateMode.EDGE_THRESH 'Threshold Mode
                            Dim tForm As New dlgThreshold
                            tForm.PvThreshOpr = dlgThreshold.PvtMode.Edge
                            tForm.PvThreshValue = Threshold
                            tForm.PvDoit()
                            tForm.ShowDialog()

                            Threshold = tForm.PvThreshValue
                            tForm.Dispose()
                            Doit(OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                    End Select
            End Select
        End Function
        ''' <summary>
        ''' Builds a single button, "Adjust Threshold", enabled only for the four threshold-based
        ''' operations. The ProcessMode setter calls this again, so the enable state follows the
        ''' mode.
        ''' </summary>
        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Adjust Threshold"

            '- Only Enable Thresholding buttons if one of the Thresholing Filter is selected
            Select Case ProcessMode
                Case OperateMode.EDGE_THRESH, _
                    OperateMode.BINARY_THRESH, _
                    OperateMode.BINARY_ERODE, _
                    OperateMode.BINARY_DILATE
                    oButtonEnabled(0) = True
                Case Else
                    oButtonEnabled(0) = False
            End Select
        End Sub
#End Region

#Region " Internal Methods "
        ''' <summary>
        ''' Properties are read or written by lowercase name, as written in the cases. Values pass
        ''' as strings and VB converts them, so "128" sets Threshold to 128, while a non-numeric
        ''' string raises a conversion exception. An unknown name returns ErrorInvalidPropertyName
        ''' and leaves Value untouched.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
            Dim ret As PVCOMM.VisionServer.ErrorCodes = PVCOMM.VisionServer.ErrorCodes.NoErrors

            Select Case Name
                Case "processmode"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.pvGetProperty Then
                        Value = ProcessMode
                    Else
                        ' Setting the operation through its property also rebuilds the buttons.
                        ProcessMode = Value
                    End If
                Case "invertbinary"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.pvGetProperty Then
                        Value = InvertBinary
                    Else
                        InvertBinary = Value
                    End If
                Case "threshold"
                    If Mode = PVCOMM.VisionServer.PropertyAcess.pvGetProperty Then
                        Value = Threshold
                    Else
                        Threshold = Value
                    End If
                Case Else
                    ret = PVCOMM.VisionServer.ErrorCodes.ErrorInvalidPropertyName
            End Select
            Return ret
        End Function
        ''' <summary>
        ''' Returns 0 without filling either array.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList

        End Function
#End Region

#Region " User Interface Properties "

        <System.ComponentModel.Category("3. Operation"), _
            Description("Operating Mode"), _
            System.ComponentModel.DefaultValue(0)> _
        Property ProcessMode() As OperateMode
            Get
                ' The operation is kept as an integer in iOpr.
                Return iOpr(ImageProcessData.Operation)
            End Get
            Set(ByVal Value As OperateMode)
                iOpr(ImageProcessData.Operation) = Value
                'Update the Button Names Acording to the Operation Mode
                InitButtons()
            End Set
        End Property
        <System.ComponentModel.Category("3. Operation"), _
            Description("Tool operating mode"), _
            System.ComponentModel.DefaultValue(0)> _
        Public Property Threshold() As Integer
            Get
                ' If the stored threshold is 0 or less, reading it rewrites it as 1 and returns 1,
                ' so the getter never reports a value below 1.
                If iOpr(ImageProcessData.LowerLimit) <= 0 Then
                    iOpr(ImageProcessData.LowerLimit) = 1
                End If
                Return iOpr(ImageProcessData.LowerLimit)

            End Get
            Set(ByVal Value As Integer)
                If iOpr(ImageProcessData.LowerLimit) <= 0 Then
                    iOpr(ImageProcessData.LowerLimit) = 1
                End If
                If iOpr(ImageProcessData.LowerLimit) >= 255 Then
                    iOpr(ImageProcessData.LowerLimit) = 255
                End If

                iOpr(ImageProcessData.LowerLimit) = Value
            End Set
        End Property
        <System.ComponentModel.Category("3. Operation"), _
             Description("Number of Iterations"), _
             System.ComponentModel.DefaultValue(0)> _
        Property Iterations() As Integer
            Get
                ' Iterations is only stored and copied by Clone; its only reader in this class is
                ' Clone.
                Return iOpr(ImageProcessData.Iterations)
            End Get
            Set(ByVal Value As Integer)
                iOpr(ImageProcessData.Iterations) = Value
            End Set
        End Property
        <System.ComponentModel.Category("3. Operation"), _
            Description("Invert Binary Threshold"), _
            System.ComponentModel.DefaultValue(0)> _
        Property InvertBinary() As Boolean
            Get
                ' The Boolean is stored with CInt, so True becomes -1 and False becomes 0. Any
                ' non-zero stored value reads back as True.
                Return iOpr(ImageProcessData.InvertBinary)
            End Get
            Set(ByVal Value As Boolean)
                iOpr(ImageProcessData.InvertBinary) = CInt(Value)
            End Set
        End Property

        <System.ComponentModel.TypeConverterAttribute(GetType(ToolList))> _
        <System.ComponentModel.Category("3. Operation")> _
        <System.ComponentModel.Description("Select a tool name from the defined vision tools.")> _
        <System.ComponentModel.DefaultValue("")> _
        Property RelativeToolName() As String
            Get
                ' Returns "NONE" when unlinked, otherwise the name vsGetPropertyName gives for the
                ' linked tool. The ToolList converter supplies the choices in the property grid.
                If oVt(0) Is Nothing Then
                    Return "NONE"
                Else
                    Return VsGlobal.vsGetPropertyName(oVt(0))
                End If
            End Get
            Set(ByVal Value As String)
                'free records of any link to old relative tool
                oVt(0) = Nothing
                ' The old link is dropped before the search, so a name with no match, "NONE"
                ' included, leaves the tool unlinked. vsSelectedRelChanged is raised in every
                ' case.
                vsSelectedRelChanged = True

                'Save Current Position of this object so it don't Move
                Dim oT As ObmeRelInterface.IVisionTool
                Dim tX, tY, tAngle As Double
                For Each oT In VsGlobal.vsToolList
                    If VsGlobal.vsGetPropertyName(oT) = Value Then
                        ' A circular link shows an error and exits with the link still cleared.
                        If VsGlobal.vsCheckCircularLink(oT, Me.Name, Me.Type) Then
                            MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Property
                        End If
                        ' Position and angle are read while unlinked, so angle returns the stored
                        ' absolute sSize(4). After linking they are written back through the
                        ' setters, and the angle setter turns the saved absolute angle into a
                        ' relative one against the new tool.
                        tX = xPos
                        tY = yPos
                        tAngle = angle
                        oVt(0) = oT
                        xPos = tX
                        yPos = tY
                        angle = tAngle
                        setToolHandles()
                        ' The first tool whose name matches wins.
                        Exit For
                    End If
                Next

            End Set
        End Property

#Region " Advanced Properites"

        <System.ComponentModel.Category("3A. Advanced Operation"), _
          Description("Convolution Size"), _
          System.ComponentModel.DefaultValue(0)> _
        Property ConvolutionSize() As KernelRadius
            Get
                ' Only the stored iOpr value changes here; InitTool is where 0 becomes SIZE_3x3.
                Return iOpr(ImageProcessData.KernelSize)

            End Get
            Set(ByVal Value As KernelRadius)
                iOpr(ImageProcessData.KernelSize) = Value
            End Set
        End Property

        <System.ComponentModel.Category("3B. Super Advanced"), _
         Description("InputDisplayMode"), _
         System.ComponentModel.DefaultValue(128), _
         System.ComponentModel.Browsable(False)> _
         Property SA_DisplayMode() As ObmeRel.DisplayMode
            Get
                ' Reads and writes go straight to tWindow, so they need a tool initialised with a
                ' path. The value is not kept in iOpr, and InitTool sets it back to -1 on each
                ' load.
                Return tWindow.eInDisplayMode
            End Get
            Set(ByVal Value As ObmeRel.DisplayMode)
                tWindow.eInDisplayMode = Value
            End Set
        End Property
#End Region


#End Region


    End Class

End Class
