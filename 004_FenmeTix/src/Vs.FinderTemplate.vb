Imports System.ComponentModel

Partial Class Vs

    ''' <summary>
    ''' The IVisionTool side of a Finder template: the red window whose pixels a Finder is taught
    ''' to look for. Doit teaches the template from the image under the window; the template itself
    ''' is kept in a .tp file next to the project, and the image it was taught from in a bitmap.
    ''' </summary>
    <Serializable()> Partial Public Class FinderTemplate

#Region " Storage "

        <NonSerialized()> Private d As ObmeRel.FTemplate
        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private vsCameraImage As ObmeRel.CamImage
        <NonSerialized()> Private oTopHandle As New GHandle
        <NonSerialized()> Private oLeftHandle As New GHandle
        <NonSerialized()> Private oRightHandle As New GHandle
        <NonSerialized()> Private oBottomHandle As New GHandle
        <NonSerialized()> Private oAngleHandle As New GHandleRotate
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean
        <NonSerialized()> Private oButtonColor() As Color
        <NonSerialized()> Private oIsTrainAllowed As Boolean
        <NonSerialized()> Private lastLoadedProject As String = ""

        ''' <summary>
        ''' Set while the template is edited in place of its Finder.
        ''' </summary>
        <NonSerialized()> Public IsSelected As Boolean
        ''' <summary>
        ''' Set when the original image has been loaded for a retrain, so the next teach keeps the
        ''' stored image instead of replacing it.
        ''' </summary>
        <NonSerialized()> Public isRetrain As Boolean
        <NonSerialized()> Public IsImported As Boolean
        <NonSerialized()> Public ImportProjectPrefix As String

        Private defaultTrain As Boolean
        Private defHiResMinScore As Double
        Private defLoResMinScore As Double
        ''' <summary>
        ''' Kept with the template in its .tp file rather than in the project, which cannot hold a
        ''' two-dimensional array.
        ''' </summary>
        <NonSerialized()> Private templateMask(,) As Byte
        Private oResult As New ResultObject
        Private oStr(1) As String
        Private sSize(15) As Single
        Private sIns(10) As Single
        Private iIns(10) As Integer
        Private sOpr(10) As Single
        Private iOpr(15) As Integer
        Private bOpr(1) As Boolean

#End Region

#Region " IVisionTool Properties "

        <Category("1. Identity"), DefaultValue(0), Description("Vision Tool Name")> _
        Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(oString.ToolName)
            End Get
            Set(ByVal Value As String)
                oStr(oString.ToolName) = Value
            End Set
        End Property

        <Category("1. Identity"), DefaultValue(0), Browsable(True), Description("Vision Tool Type")> _
        Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsFinderTemplate
            End Get
        End Property

        <Browsable(False), Description("Tool Shape")> _
        Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)
            End Set
        End Property

        <Category("Status"), DefaultValue(0), Browsable(False), Description("Vision tool has been executed")> _
        Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        <Browsable(False)> Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Moving or resizing the window, like the other template settings, marks the template
        ''' for teaching.
        ''' </summary>
        <Category("2. Placement / Size"), DefaultValue(0), Description("Width of Tool")> _
        Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(eAsize.oWidth)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oWidth) = Value
                bOpr(bOperate.oTeachRequired) = True
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Height of Tool")> _
        Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(eAsize.oHeight)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oHeight) = Value
                bOpr(bOperate.oTeachRequired) = True
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("X Position")> _
        Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                Return sSize(eAsize.oXpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXpos) = Value
                bOpr(bOperate.oTeachRequired) = True
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Y Position")> _
        Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                Return sSize(eAsize.oYpos)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYpos) = Value
                bOpr(bOperate.oTeachRequired) = True
                setToolHandles()
            End Set
        End Property

        <Category("2. Placement / Size"), DefaultValue(0), Description("Angle")> _
        Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                Return sSize(eAsize.oAngle)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngle) = Value
                bOpr(bOperate.oTeachRequired) = True
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' A template is placed absolutely; it is never linked to another tool.
        ''' </summary>
        <Browsable(False), DefaultValue(0), Description("Relative X Position")> _
        Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Relative Angle")> _
        Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(False), Browsable(False), Description("Automatically Set tool properties.")> _
        Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Description("Camera Number (1-6)")> _
        Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(iOperate.oCamera)
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value <= 24 Then
                    iOpr(iOperate.oCamera) = Value
                Else
                    System.Windows.Forms.MessageBox.Show("Camera range is (1-" & (24).ToString & ").", "Invalid camera number", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    iOpr(iOperate.oCamera) = 1
                End If
            End Set
        End Property

        <Category("3. Operation"), DefaultValue(0), Browsable(False), Description("Training Required")> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return bOpr(bOperate.oTeachRequired)
            End Get
        End Property

        <Browsable(False), DefaultValue(0), Description("Inspect Min Value")> _
        Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal Value As Single)
                sIns(0) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Inspect Max Value")> _
        Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal Value As Single)
                sIns(1) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Show Result Graphics")> _
        Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(iOperate.oShowResults), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal Value As ObmeRelInterface.VsResultType)
                iOpr(iOperate.oShowResults) = CInt(Value)
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("X offset applied to result")> _
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(eAsize.oXoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oXoffset) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Y offset applied to result")> _
        Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(eAsize.oYoffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oYoffset) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Angle offset applied to result")> _
        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(eAsize.oAngleOffset)
            End Get
            Set(ByVal Value As Single)
                sSize(eAsize.oAngleOffset) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Maximum number of requested results")> _
        Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(iOperate.oMaxResults)
            End Get
            Set(ByVal Value As Integer)
                iOpr(iOperate.oMaxResults) = Value
            End Set
        End Property

        <Browsable(False), DefaultValue(0), Description("Output result if not found")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' A template gives no results of its own, so it is never offered as a relative tool.
        ''' </summary>
        <Browsable(False), DefaultValue(0), Description("Result Type")> _
        Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.NONE
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Return New ArrayList
            End Get
        End Property

#End Region

#Region " IVisionTool Functions "

        ''' <summary>
        ''' Teaches the template from the image under the window, while training is allowed. The
        ''' image is first kept as the template's original, unless a retrain has just loaded it.
        ''' Returns the low 16 bits of the template's flags.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If IsTrainAllowed Then
                If Not isRetrain Then
                    Dim store As New ObmeRel.LoadStoreImage
                    store.pcFileName = OriginalImageFile()
                    If store.SaveImageData(vsCameraImage.oCamImage) <> 0 Then Logging.LogFile.WriteLine("Template.Doit: image not kept in " & store.pcFileName)
                End If
                isRetrain = False

                Dim rect As New ObmeRel.vbVsToolRect
                rect.dCenter = New Double(1) {xPos, yPos}
                rect.dWidth = width
                rect.dHeight = height
                rect.dAngle = angle
                Dim scaleMin() As Double = {MinScale, MinScale}
                Dim scaleMax() As Double = {MaxScale, MaxScale}
                Dim t As New ObmeRel.FTemplate(vsCameraImage.oCamImage, rect, Depth, MinAngle, MaxAngle, scaleMin, scaleMax)
                t.iAccuracy = Accuracy
                t.dGainFactor = GainLimit
                t.iOffsetValue = OffsetLimit
                t.iCorrelationType = CorType
                t.iSpeed = InternalSpeed
                t.dHiResMinScore = ScoreHiResMin
                t.dLoResMinScore = ScoreLoResMin
                ' An edited mask is kept while the template keeps its size.
                If templateMask IsNot Nothing AndAlso t.pbMask IsNot Nothing AndAlso templateMask.GetLength(0) = t.pbMask.GetLength(0) AndAlso templateMask.GetLength(1) = t.pbMask.GetLength(1) Then
                    t.pbMask = templateMask
                Else
                    templateMask = t.pbMask
                End If
                If d IsNot Nothing Then d.Dispose()
                d = t
                isComplete = True
            End If
            If d Is Nothing Then Return 0
            Return CInt(d.iResultFlags) And &HFFFF
        End Function

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
        End Function

        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
        End Function

        ''' <summary>
        ''' With HandlesOnly the red window and its handles are drawn; otherwise the template is
        ''' taught, as Doit does.
        ''' </summary>
        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                Dim rectDraw As New VsDraw
                rectDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Red, Color.Red)
                vsDrawHandles2(eGraphic, vsCamI, New PointF(xPos, yPos), angle, width, height, Color.FromArgb(128, 0, 0, 255), Color.FromArgb(200, 200, 200, 255), False)
            Else
                Return Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End If
        End Function

        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
        End Function

        ''' <summary>
        ''' Draws the taught template into the camera image and shows it.
        ''' </summary>
        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
            Show = d.ShowFTemplate()
            vsEnv.Display(vsCamI.oCamImage, 0, -1)
        End Function

        ''' <summary>
        ''' Path is the project folder and prefix, as SaveTool gets it. A template that was not
        ''' kept in memory is read back from the file SaveTool wrote.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            InitButtons()
            If Path Is Nothing Then Exit Function
            vsCameraImage = camImage
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            Results.Results = New ArrayList
            If d Is Nothing Then
                d = New ObmeRel.FTemplate(camImage.oCamImage, Path & Name.ToLower & ".tp")
                templateMask = d.pbMask
            End If
            lastLoadedProject = ModuleGlobal.VsCurrentProject
        End Function

#End Region

#Region " Original Image "

        ''' <summary>
        ''' The bitmap the template was taught from: in the application folder until the project is
        ''' saved, then beside the project, as SaveTool copies it.
        ''' </summary>
        Private Function OriginalImageFile() As String
            If lastLoadedProject.Length = 0 Then Return ModuleGlobal.VsAppPath & "tmplate_" & Name & ".bmp"
            Return VsGlobal.GetPathFromFile(lastLoadedProject) & VsGlobal.GetProjectPrefixFromFile(lastLoadedProject) & "_" & Name & ".bmp"
        End Function

        ''' <summary>
        ''' BackupImage loads the template's original image into the camera image and shows it.
        ''' </summary>
        Private Sub LoadImage(ByVal Mode As PVMode)
            If Mode <> PVMode.BackupImage Then Exit Sub
            Dim store As New ObmeRel.LoadStoreImage
            store.pcFileName = OriginalImageFile()
            If store.LoadImageData(vsCamI.oCamImage) <> 0 Then
                System.Windows.Forms.MessageBox.Show("Failed to load image file " & store.pcFileName, "Error Loading File", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Else
                vsEnv.Display(vsCamI.oCamImage, -1, -1)
            End If
        End Sub

#End Region

    End Class

End Class
