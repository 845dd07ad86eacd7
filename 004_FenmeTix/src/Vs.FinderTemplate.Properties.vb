' Wraps one FTemplate search template, held in d, as a vision tool that can be edited in a
' property grid and driven from tool buttons. Most settings live in the indexed arrays iOpr, sOpr
' and bOpr, addressed by the enums below. The property setters clamp values and mark the template
' as needing teaching or planning. SetToolButton uses those flags to choose between executing,
' undoing edits from the trained template and resetting defaults. The constructor builds the
' FTemplate from the camera image, pushes start values through the same setters and calls
' InitButtons last, so the button arrays exist before GetToolButtons reads them.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports Logging


Partial Class Vs
    ''' <summary>
    ''' Selects which image LoadImage restores; LoadOriginalImage always passes BackupImage.
    ''' </summary>
    Public Enum PVMode
        BackupImage
        RestoreImage
    End Enum
Partial Public Class FinderTemplate
    Implements ObmeRelInterface.IVisionTool

#Region "Enumerations"

    ' Enumerate Types for Arrays
    Enum iOperate
        oCamera
        oGain
        oAccuracy
        oResultCount
        oResultSelected
        oResultMode
        oShowResults
        oMaxResults
        oDepth
        oSpeed
        oOffset
        oCorType
        oInternalSpeed
        oAutoSetScore
        oAutoSetSpeed
        oAutoSetDepth
    End Enum
    ''' <summary>
    ''' Slot names for the single array sOpr; index 2 has no name here, so a new entry must not
    ''' assume the slots are contiguous.
    ''' </summary>
    Enum sOperate
        dMaxAngle = 0
        dMinAngle = 1
        oHighMinScore = 3
        oLowMinScore = 4
        oGain = 5
        oMaxScale = 6
        oMinScale = 7
    End Enum
    Enum oString
        ToolName
    End Enum
    ''' <summary>
    ''' Slot names for the Boolean array bOpr that carry the teach and plan flags read by
    ''' isTeachRequired, TeachRequired and isPlanRequired.
    ''' </summary>
    Enum bOperate
        oTeachRequired
        oPlanRequired
    End Enum
    ''' <summary>
    ''' Slot names for sSize; the constructor reads slots 0 to 4 by raw number, so the first five
    ''' entries must keep this order.
    ''' </summary>
    Enum eAsize
        oXpos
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
    ''' NO = 0, THIS_TIME_ONLY = 1 and YES = 2; the auto-set properties cast the stored integer back
    ''' to this type.
    ''' </summary>
    Public Enum AutoScoreMode As Integer
        NO
        THIS_TIME_ONLY
        YES
    End Enum
#End Region

#Region " Interface Implimentation "

    ''' <summary>
    ''' Writes the template to Path plus the lower-cased tool name with a ".tp" extension. A failed
    ''' save is logged and returned, and the bitmap copy below is still attempted.
    ''' </summary>
    Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        Dim Err As Integer
        ' Path is joined by plain concatenation, so it must already end with a separator: Path
        ' "data\" and tool name "Edge" give "data\edge.tp".
        Err = d.SaveFTemplate(Path & Me.oStr(Vs.FinderTemplate.oString.ToolName).ToLower & ".tp")
        If Err <> 0 Then LogFile.WriteLine("Template.SaveTool: " & d.ErrorString)
        'Copy file to save location if used
        Dim oStr As String = ""
        Dim nStr As String = ""
        Try
            ' The bitmap copy runs only when the project has changed since the last load or copy,
            ' so repeated saves in one project skip it.
            If lastLoadedProject = ModuleGlobal.VsCurrentProject Then
                ' Do Nothing - saving within project to same place
            Else
                ' Copy existing project template to IMAGE portion of project.
                If lastLoadedProject.Length = 0 Then
                    ' An empty lastLoadedProject means no project bitmap exists yet, so the source
                    ' is the application-level "tmplate_" bitmap for this tool.
                    oStr = ModuleGlobal.VsAppPath & "tmplate_" & Me.Name & ".bmp"
                    nStr = VsGlobal.GetPathFromFile(ModuleGlobal.VsCurrentProject) & VsGlobal.GetProjectPrefixFromFile(ModuleGlobal.VsCurrentProject) & "_" & Name & ".bmp"
                Else ' Copy new project to old one.
                    oStr = VsGlobal.GetPathFromFile(lastLoadedProject) & VsGlobal.GetProjectPrefixFromFile(lastLoadedProject) & "_" & Name & ".bmp"
                    nStr = VsGlobal.GetPathFromFile(ModuleGlobal.VsCurrentProject) & VsGlobal.GetProjectPrefixFromFile(ModuleGlobal.VsCurrentProject) & "_" & Name & ".bmp"
                End If
                ' Overwrite is on, so an existing bitmap in the current project is replaced.
                File.Copy(oStr, nStr, True)
                ' Updated only after a successful copy; if the copy throws, the next save tries it
                ' again.
                lastLoadedProject = ModuleGlobal.VsCurrentProject
            End If
        Catch e As Exception
            LogFile.WriteLine("Template.SaveTool: File Copy Operation Failed: Src:" & oStr & " Dest:" & nStr & " err:" & e.Message)
        End Try
        ' Only the template save result is returned; a failed bitmap copy is only logged.
        Return Err
    End Function

    Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
        ' Hit test against the tool rectangle stored in xPos, yPos, width and height, used to
        ' decide whether a point falls on this tool.
        If VsGlobal.vsContains(Point, xPos, yPos, width, height) = True Then
            Return True
        End If
        Return False
    End Function

    Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
        ' Any exception from disposing the template is swallowed and reported as 1; 0 means it
        ' disposed without error.
        Try
            d.Dispose()
        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function

    Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
        Return Nothing
    End Function

    Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
        ' Arrays are reference types, so the caller receives the same arrays that are updated
        ' below and sees slots 0 and 3 after the changes.
        ButtonNames = oButtonNames
        IsButtonEnabled = oButtonEnabled
        ButtonColor = oButtonColor
        ' Slots 0 and 3 depend on the teach flag. Untrained, slot 0 reads "Training Required" in
        ' yellow and slot 3 offers undo; trained, they read "Execute" and "Switch To Runtime
        ' Settings".
        If isTeachRequired Then
            oButtonEnabled(0) = True
            oButtonColor(0) = System.Drawing.Color.Yellow
            oButtonNames(0) = "Training Required"
            oButtonNames(3) = "Undo Changes"
            oButtonEnabled(3) = True
            oButtonColor(3) = System.Drawing.Color.LightBlue
        Else
            oButtonEnabled(0) = True
            oButtonColor(0) = System.Drawing.Color.LightBlue
            oButtonNames(0) = "Execute"
            oButtonNames(3) = "Switch To Runtime Settings"
            oButtonEnabled(3) = True
            oButtonColor(3) = System.Drawing.SystemColors.Control
        End If
    End Function

    Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
        Select Case ButtonIndex
            Case 1 ' Now Used for Original Button - straight to bitmap
                ' The LoadOriginalImage setter ignores the value it receives, so this assignment
                ' only triggers a reload of the backup image.
                Me.LoadOriginalImage = True
            Case 2 ' Reset Defaults - loads a new new template and gets defaults from the sub-template.
                ' Copies defaults from a freshly built template through the property setters, so
                ' the teach flag is raised and the view is asked to update.
                Call SetDefaultValues()
                vsCurrentToolUpdate = True ' issue a update since a new template as been loaded.
            ' Buttons 0, 3 and 4 need the owning Finder. It is found by matching the name of its
            ' first template to this tool's name, ignoring case, and made the current tool.
            Case 0, 3, 4 ' Execute, Switch to Runtime Editor or Undo Changes
                For Each vsT As ObmeRelInterface.IVisionTool In vsToolList
                    If vsT.Type = ObmeRelInterface.ToolType.VsFinder Then
                        Dim oT As Vs.Finder = vsT
                        Dim fT As Vs.FinderTemplate = oT.Templates(0)
                        If fT.Name.ToLower = Name.ToLower Then
                            vsCurrentTool = vsT
                            Select Case ButtonIndex
                                Case 0
                                    vsCurrentToolExecute = True
                                Case 3
                                    ' Any bit set in the low 16 bits of the result flags means
                                    ' there is no usable trained template to undo back to, so the
                                    ' user is told and nothing changes.
                                    If (d.iResultFlags And &HFFFF) <> 0 Then
                                        System.Windows.Forms.MessageBox.Show("Finder Template is not defined or trained." & vbCrLf & d.iResultFlags.ToString, "Cannot Undo", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
                                    ElseIf isTeachRequired Then
                                        ' Undo: each edited setting is reloaded from the values
                                        ' the trained template holds. The setters raise the teach
                                        ' flag again, so TeachRequired is cleared only after all
                                        ' of them.
                                        Accuracy = d.iAccuracy
                                        Depth = d.iDepth
                                        GainLimit = d.dGainFactor
                                        width = d.tToolRect.dWidth
                                        height = d.tToolRect.dHeight
                                        xPos = d.tToolRect.dCenter(0)
                                        yPos = d.tToolRect.dCenter(1)
                                        ScoreHiResMin = d.dHiResMinScore
                                        ScoreLoResMin = d.dLoResMinScore
                                        ' InternalSpeed and Speed share one slot. InternalSpeed
                                        ' stores the raw value; Speed then clamps it to 1..99 and
                                        ' raises the teach flag, which is cleared below.
                                        InternalSpeed = d.iSpeed
                                        Speed = d.iSpeed
                                        MinMaxAngle = d.dMaxAngle
                                        MinScale = d.dMinScale(0)
                                        MaxScale = d.dMaxScale(0)
                                        OffsetLimit = d.iOffsetValue
                                        TeachRequired = False
                                        Dim [oF] As Vs.Finder = vsT
                                        ' After the undo the Finder is returned to find mode and
                                        ' this template becomes the current tool to be redrawn.
                                        [oF].FinderMode = Vs.Finder.FOperationMode.FIND
                                        vsCurrentTool = Me
                                        vsCurrentToolRefresh = True
                                    Else
                                        ' Already trained, so slot 3 ("Switch To Runtime
                                        ' Settings") deselects this template and requests an
                                        ' update.
                                        IsSelected = False
                                        vsCurrentToolUpdate = True
                                    End If
                            End Select
                            Exit For
                        End If
                    End If
                Next
        End Select
    End Function

    Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements ObmeRelInterface.IVisionTool.PropertyQuery
        ' No properties are exposed by name; every query reports PropertyNotFound.
        Return PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
    End Function

    Public Function GetResultList(ByRef ResultNames() As String, ByRef ResultIndex() As Integer) As Integer Implements ObmeRelInterface.IVisionTool.GetResultList
        ' Always a single entry named "NONE" at index 0.
        ReDim ResultNames(0)
        ReDim ResultIndex(0)
        ResultNames(0) = "NONE"
        ResultIndex(0) = 0
    End Function

#End Region

#Region "Finder Template Properties"
    '-----------------------------------------------------------------------------

    <Description("Template high resolution search maximum score."), _
    Category("3. Operation"), DefaultValue(0)> _
    Public Property ScoreHiResMin() As Single

        Get
            ' Value used in the high-resolution search of the template.
            Return sOpr(Vs.FinderTemplate.sOperate.oHighMinScore)
        End Get
        Set(ByVal Value As Single)
            sOpr(Vs.FinderTemplate.sOperate.oHighMinScore) = Value
            ' Score changes set only the plan flag, not the teach flag, and do not enable
            ' training.
            bOpr(Vs.FinderTemplate.bOperate.oPlanRequired) = True
        End Set
    End Property

    <Description("Template low resolution search minimum score."), _
    Category("3. Operation"), DefaultValue(0)> _
    Public Property ScoreLoResMin() As Single
        Get
            Return sOpr(Vs.FinderTemplate.sOperate.oLowMinScore)
        End Get
        Set(ByVal Value As Single)
            sOpr(Vs.FinderTemplate.sOperate.oLowMinScore) = Value
            bOpr(Vs.FinderTemplate.bOperate.oPlanRequired) = True
        End Set
    End Property
    <Description("If 'TRUE' will automatically adjust the min score values during training.  Otherwise these values will not change between training."), _
    Category("3. Operation"), DefaultValue(0)> _
    Public Property ScoreAutoSetMin() As AutoScoreMode
        Get
            Return CType(iOpr(iOperate.oAutoSetScore), Vs.FinderTemplate.AutoScoreMode)
        End Get
        Set(ByVal Value As AutoScoreMode)
            ' The enum is stored as its integer value in the iOpr slot.
            iOpr(iOperate.oAutoSetScore) = Value
        End Set
    End Property

    <Description("Object Min/Max Angle (Value from 0 to 180"), _
    Category("3. Operation"), DefaultValue(0)> _
    Public Property MinMaxAngle() As Single

        Get
            Return sOpr(Vs.FinderTemplate.sOperate.dMaxAngle)
        End Get

        Set(ByVal Value As Single)
            ' Clamped to 0..180 and mirrored, so one value sets a symmetric range: 200 gives max
            ' 180 and min -180; -5 gives 0 and 0.
            If Value < CType(0, Single) Then Value = 0
            If Value > CType(180, Single) Then Value = 180

            sOpr(Vs.FinderTemplate.sOperate.dMaxAngle) = Value
            sOpr(Vs.FinderTemplate.sOperate.dMinAngle) = -Value
            ' Any angle change requests default training, requires a new teach and allows
            ' training.
            setDefaultTrain()
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("Object Maximum Angle"), _
    Category("3. Operation"), Browsable(False), DefaultValue(0)> _
    Public Property MaxAngle() As Single

        Get
            ' Alias for MinMaxAngle, so setting it also sets the minimum to the negated value.
            Return MinMaxAngle
        End Get

        Set(ByVal Value As Single)
            MinMaxAngle = Value
        End Set
    End Property

    <Description("Object Minimum Angle"), _
    Category("3. Operation"), Browsable(False), DefaultValue(0)> _
    Public Property MinAngle() As Single
        Get
            ' The minimum follows MinMaxAngle as its negation; the setter here stores nothing.
            Return sOpr(Vs.FinderTemplate.sOperate.dMinAngle)
        End Get

        Set(ByVal Value As Single)
        End Set
    End Property

    <Description("If 'TRUE' will automatically adjust the Speed during training.  Otherwise these values will not change between training."), _
    Category("3. Operation"), DefaultValue(0)> _
    Public Property SpeedAutoSet() As AutoScoreMode
        Get
            Return CType(iOpr(iOperate.oAutoSetSpeed), Vs.FinderTemplate.AutoScoreMode)
        End Get
        Set(ByVal Value As AutoScoreMode)
            iOpr(iOperate.oAutoSetSpeed) = Value
        End Set
    End Property
    <Description("Speed 1%-100%, 1% = max time"), _
    Category("3. Operation"), Browsable(True), DefaultValue(99)> _
    Public Property Speed() As Integer
        Get
            Return iOpr(iOperate.oSpeed)
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 1..99: 0 becomes 1 and 150 becomes 99. Every branch requires a new teach
            ' and allows training.
            Select Case Value
                Case Is < 1
                    iOpr(iOperate.oSpeed) = 1
                    bOpr(bOperate.oTeachRequired) = True
                    oIsTrainAllowed = True
                Case Is > 99
                    iOpr(iOperate.oSpeed) = 99
                    bOpr(bOperate.oTeachRequired) = True
                    oIsTrainAllowed = True
                Case Else
                    iOpr(iOperate.oSpeed) = Value
                    bOpr(bOperate.oTeachRequired) = True
                    oIsTrainAllowed = True
            End Select
        End Set
    End Property

    <Description("Object Max Search Scale. (Value Range from 1 to 4"), _
    Category("3A. Advanced Operation"), DefaultValue(0)> _
    Public Property MaxScale() As Single

        Get
            Return sOpr(Vs.FinderTemplate.sOperate.oMaxScale)
        End Get
        Set(ByVal Value As Single)
            ' Clamped to 1..4, so 0.5 becomes 1 and 6 becomes 4.
            If Value < 1 Then Value = 1
            If Value > 4 Then Value = 4

            sOpr(Vs.FinderTemplate.sOperate.oMaxScale) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("Object Min Search Scale. (Value range from .01 to 1)"), _
    Category("3A. Advanced Operation"), DefaultValue(0)> _
    Public Property MinScale() As Single

        Get
            Return sOpr(Vs.FinderTemplate.sOperate.oMinScale)
        End Get

        Set(ByVal Value As Single)
            ' Clamped to 0.01..1, so 0 becomes 0.01 and 2 becomes 1.
            If Value < 0.01 Then Value = 0.01
            If Value > 1 Then Value = 1

            sOpr(Vs.FinderTemplate.sOperate.oMinScale) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("Object Accuracy"), _
    Category("3A. Advanced Operation"), Browsable(True), DefaultValue(0)> _
    Public Property Accuracy() As Integer
        Get
            Return iOpr(iOperate.oAccuracy)
        End Get
        Set(ByVal Value As Integer)
            ' No range check; any integer is stored as is.
            iOpr(iOperate.oAccuracy) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("InternalSpeed used to allow setting speed to automatic using -1"), _
    Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0)> _
    Public Property InternalSpeed() As Integer
        Get
            ' Reads and writes the same slot as Speed, but without clamping or setting any flag,
            ' so a value such as -1 is kept as is.
            Return iOpr(iOperate.oSpeed)
        End Get
        Set(ByVal Value As Integer)
            ' Zero is ignored and the old speed stays.
            If Value <> 0 Then iOpr(iOperate.oSpeed) = Value
        End Set
    End Property

    <Description("Offset Default=64"), _
    Category("3A. Advanced Operation"), Browsable(True), DefaultValue(0)> _
    Public Property OffsetLimit() As Integer

        Get
            Return iOpr(iOperate.oOffset)
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 1..255: 0 or a negative value becomes 1 and 300 becomes 255.
            If Value > 255 Then Value = 255
            If Value <= 0 Then Value = 1
            iOpr(iOperate.oOffset) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("Correlation Type"), _
    Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0)> _
    Public Property CorType() As ObmeRel.FTemplate.CorrelationType
        Get
            Return CType(iOpr(iOperate.oCorType), ObmeRel.FTemplate.CorrelationType)
        End Get
        Set(ByVal Value As ObmeRel.FTemplate.CorrelationType)
            ' Requires a new teach but, unlike the other advanced settings, does not set
            ' oIsTrainAllowed.
            iOpr(iOperate.oCorType) = Value
            bOpr(bOperate.oTeachRequired) = True
        End Set
    End Property

    <Description("Search Depth"), _
    Category("3A. Advanced Operation"), DefaultValue(0)> _
    Public Property Depth() As Integer

        Get
            Return iOpr(iOperate.oDepth)
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 1..10, then default training is requested before the new depth is stored.
            If Value > 10 Then Value = 10
            If Value < 1 Then Value = 1
            setDefaultTrain()
            iOpr(iOperate.oDepth) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property
    <Description("If 'TRUE' will automatically adjust the Depth during training.  Otherwise these values will not change between training."), _
    Category("3A. Advanced Operation"), DefaultValue(0)> _
    Public Property DepthAutoSet() As AutoScoreMode
        Get
            Return CType(iOpr(iOperate.oAutoSetDepth), Vs.FinderTemplate.AutoScoreMode)
        End Get
        Set(ByVal Value As AutoScoreMode)
            iOpr(iOperate.oAutoSetDepth) = Value
        End Set
    End Property

    <Description("Show current template"), _
    Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0)> _
    Public Property ShowTemplate() As Boolean
        Get
            ' Always reads False, so the grid treats it as a trigger rather than a state.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Setting True calls Show; setting False does nothing.
            If Value = True Then Me.Show()
        End Set
    End Property

    <Description("Template Gain Factor"), _
    Category("3A. Advanced Operation"), DefaultValue(0)> _
    Public Property GainLimit() As Single

        Get
            Return sOpr(Vs.FinderTemplate.sOperate.oGain)
        End Get

        Set(ByVal Value As Single)
            ' Clamped to 1..4, so 0 becomes 1 and 10 becomes 4.
            If Value > 4 Then Value = 4
            If Value < 1 Then Value = 1

            sOpr(Vs.FinderTemplate.sOperate.oGain) = Value
            bOpr(bOperate.oTeachRequired) = True
            oIsTrainAllowed = True
        End Set
    End Property

    <Description("Allow Training to occure"), _
    Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0)> _
    Public Property IsTrainAllowed() As Boolean

        Get
            ' Checked by Teach; most setters that require a new teach also set this to True.
            Return oIsTrainAllowed
        End Get

        Set(ByVal Value As Boolean)
            oIsTrainAllowed = Value
        End Set
    End Property

    <Description("Load Original Image"), _
    Category("3A. Advanced Operation"), Browsable(False), DefaultValue(0)> _
    Public Property LoadOriginalImage() As Boolean

        Get
            ' Always reads False; any assignment, True or False, reloads the backup image.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            LoadImage(PVMode.BackupImage)
        End Set
    End Property


    <Description("Is teach required"), _
    Category("4. Training"), Browsable(False), DefaultValue(0)> _
    Public Property isTeachRequired() As Boolean
        Get
            ' Shares its flag slot with TeachRequired; the two properties are interchangeable.
            Return bOpr(bOperate.oTeachRequired)
        End Get
        Set(ByVal Value As Boolean)
            bOpr(bOperate.oTeachRequired) = Value
        End Set
    End Property
    <Description("Is planning required"), _
    Category("4. Training"), Browsable(False), DefaultValue(0)> _
    Public Property isPlanRequired() As Boolean
        Get
            Return bOpr(bOperate.oPlanRequired)
        End Get
        Set(ByVal Value As Boolean)
            bOpr(bOperate.oPlanRequired) = False
        End Set
    End Property

    Private Sub setDefaultTrain()
        ' Raises defaultTrain; MinMaxAngle and Depth call this whenever they change.
        defaultTrain = True
    End Sub

#End Region

#Region "Finder Template Public Functions"

    <Description("Teaching is required"), _
     Category("4. Training"), Browsable(False), DefaultValue(0)> _
     Public Property TeachRequired() As Boolean

        Get
            Return bOpr(bOperate.oTeachRequired)
        End Get
        Set(ByVal Value As Boolean)
            bOpr(bOperate.oTeachRequired) = Value
        End Set
    End Property

    <Description("True = perform Teach"), _
    Category("4. Training"), Browsable(False), DefaultValue(0)> _
    Public Property Teach() As Boolean
        Get
            ' Nothing converts to False for a Boolean, so reading Teach always gives False.
            Return Nothing
        End Get
        Set(ByVal Value As Boolean)
            ' Teaching runs only while training is allowed, and only when True is assigned; it
            ' runs Doit in run mode returning all results.
            If IsTrainAllowed = False Then Exit Property
            If Value = True Then
                Doit(ObmeRelInterface.OperationMode.VsRunMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)
            End If
        End Set
    End Property

    Private Sub GetDefaultTrain()
        ' Records the template's own minimum scores as defaults right after it is created.
        defHiResMinScore = d.dHiResMinScore
        defLoResMinScore = d.dLoResMinScore
    End Sub

#End Region

#Region "Finder Template Readonly Properties"

    <Description("Number Found of this template."), _
      Category("6. Results"), Browsable(False), DefaultValue(0)> _
      Public ReadOnly Property NumFound() As Integer
        Get
            ' Count of result points from the template's last run.
            Return d.iNumResultPoints
        End Get
    End Property
#End Region

    <Browsable(False)> _
    Public Property VisionTemplate() As ObmeRel.FTemplate
        Get
            Return d
        End Get
        Set(ByVal Value As ObmeRel.FTemplate)
            ' Replaces the template directly; the settings arrays, mask and teach flags are not
            ' updated to match.
            d = Value
        End Set
    End Property

    Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Graphics)
        Dim iNew() As Double
        Dim tmpR As ObmeRel.vbVsToolRect
        vsCameraImage = camImage
        camera = vsCamNum
        ' -1 is stored as the starting maximum result count.
        maxResults = -1
        iOpr(iOperate.oResultCount) = 0
        ' Set before the template exists; it is overwritten below by the template's own accuracy.
        Accuracy = 10
        ShowResults = ObmeRelInterface.VsResultType.NONE ' TRUE Puts Boxes Around Found Objects 
        Depth = 5
        ' Default tool rectangle: 10 by 10 centred at (10, 10) with no rotation, copied into tmpR
        ' below.
        sSize(Vs.FinderTemplate.eAsize.oXpos) = 10    'TEMPLATE 1, Xpos
        sSize(Vs.FinderTemplate.eAsize.oYpos) = 10    'TEMPLATE 1, Ypos
        sSize(Vs.FinderTemplate.eAsize.oWidth) = 10
        sSize(Vs.FinderTemplate.eAsize.oHeight) = 10
        sSize(Vs.FinderTemplate.eAsize.oAngle) = 0   'TEMPLATE 1, Angle
        ReDim iNew(1)
        Dim iMax() As Double
        ReDim iMax(1)
        ReDim tmpR.dCenter(2)
        ' Raw indexes 0 to 4 match oXpos, oYpos, oWidth, oHeight and oAngle in eAsize.
        tmpR.dCenter(0) = sSize(0)
        tmpR.dCenter(1) = sSize(1)
        tmpR.dWidth = sSize(2)
        tmpR.dHeight = sSize(3)
        tmpR.dAngle = sSize(4)
        ' Two-element arrays of 1, passed to the FTemplate constructor along with the rectangle.
        iNew(0) = 1
        iNew(1) = 1
        iMax(0) = 1
        iMax(1) = 1
        'CREATE A VALUE FOR THE NEW FINDER TEMPLATE FROM SSIZE() AND INEW()
        Me.sOpr(Vs.FinderTemplate.sOperate.dMaxAngle) = 180
        Me.sOpr(Vs.FinderTemplate.sOperate.dMinAngle) = -180
        Try
            d = New ObmeRel.FTemplate(camImage.oCamImage, tmpR, Me.iOpr(Vs.FinderTemplate.iOperate.oDepth), Me.sOpr(Vs.FinderTemplate.sOperate.dMinAngle), Me.sOpr(Vs.FinderTemplate.sOperate.dMaxAngle), iNew, iMax)
            Me.GetDefaultTrain()
            ' The mask is taken from the new template, so GPLGetBMask returns it until GPLSetBMask
            ' replaces it.
            Me.templateMask = d.pbMask
            lastLoadedProject = ModuleGlobal.VsCurrentProject
        Catch ex As Exception
            ' The error is shown and the exception rethrown, so no instance is returned when the
            ' template cannot be created.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            ' Without its template the finder can't be built, so the failure is passed on.
            Throw
        End Try
        d.iDepth = 5
        Me.ScoreAutoSetMin = AutoScoreMode.YES
        Me.SpeedAutoSet = AutoScoreMode.YES
        Me.DepthAutoSet = AutoScoreMode.YES
        ' Written directly to the slot, so the Speed setter's clamp and flags are not applied.
        Me.iOpr(iOperate.oSpeed) = 50 ' Initially set speed to 50% does not seem to affect tool size that much
        Me.GainLimit = 4
        ' The score minimums start from the template's defaults; their setters mark planning as
        ' required.
        Me.ScoreHiResMin = Me.d.dHiResMinScore
        Me.ScoreLoResMin = Me.d.dLoResMinScore
        Me.MaxAngle = 180
        Me.MinAngle = -180
        Me.MaxScale = 1
        Me.MinScale = 1
        ' Depth and accuracy are read back from the template after its depth was forced to 5, so
        ' Depth ends at 5.
        Me.Depth = Me.d.iDepth
        Me.Accuracy = Me.d.iAccuracy
        Me.OffsetLimit = 255
        Me.CorType = d.iCorrelationType
        Me.d.tToolRect.dAngle = 0
        Me.eGraphic = GraphicObj
        ' Set explicitly so a new template always starts needing training, with training allowed.
        Me.bOpr(Vs.FinderTemplate.bOperate.oTeachRequired) = True
        Me.oIsTrainAllowed = True
        ' Called last so the button arrays exist before GetToolButtons or SetToolButton use them.
        InitButtons()
    End Sub
    Public Sub GPLSetBMask(ByVal mask(,) As Byte)
        ' Arrays are reference types, so this keeps the caller's array itself, not a copy.
        templateMask = mask
    End Sub

    Public Sub GPLGetBMask(ByRef mask(,) As Byte)
        ' Hands out the stored array itself, so changes made by the caller change the stored mask.
        mask = templateMask
    End Sub

#Region "Tool Buttons"
    Private Sub InitButtons()
        ' ReDim with an upper bound of 3 gives four slots, 0 to 3, matching the buttons handled in
        ' GetToolButtons and SetToolButton.
        ReDim oButtonNames(3)
        ReDim oButtonEnabled(3)
        ReDim oButtonColor(3)
        oButtonNames(0) = "Training Required"
        oButtonEnabled(0) = True
        oButtonColor(0) = System.Drawing.SystemColors.Control
        oButtonNames(1) = "Load Original Image"
        oButtonEnabled(1) = True
        oButtonColor(1) = System.Drawing.SystemColors.Control
        oButtonNames(2) = "Reset Template Defaults"
        oButtonEnabled(2) = True
        oButtonColor(2) = System.Drawing.SystemColors.Control
        oButtonNames(3) = "Switch To Runtime Settings"
        oButtonEnabled(3) = True
        oButtonColor(3) = System.Drawing.SystemColors.Control
    End Sub
    Private Sub setToolHandles()
        ' Places the handles at the edge midpoints of a rectangle centred on xPos, yPos: centre
        ' (100, 50), width 40, height 20 puts top at (100, 60), bottom (100, 40), left (80, 50)
        ' and right (120, 50).
        oTopHandle.XPos = xPos
        oTopHandle.Ypos = yPos + height / 2
        oBottomHandle.XPos = xPos
        oBottomHandle.Ypos = yPos - height / 2
        oLeftHandle.XPos = xPos - width / 2
        oLeftHandle.Ypos = yPos
        oRightHandle.XPos = xPos + width / 2
        oRightHandle.Ypos = yPos
    End Sub
    Private Sub SetDefaultValues()
        ' Builds a complete temporary template only to read its start values, which its
        ' constructor sets.
        Dim temp As New Vs.FinderTemplate(vsCamI, eGraphic)
        ' Values go through this tool's setters, so clamping applies and the teach flag is raised
        ' for each.
        Me.Accuracy = temp.Accuracy
        Me.Depth = temp.Depth
        Me.GainLimit = temp.GainLimit
        Me.ScoreHiResMin = temp.ScoreHiResMin
        Me.ScoreLoResMin = temp.ScoreLoResMin
        ' InternalSpeed and Speed write the same slot; Speed runs later, so the copied value is
        ' clamped to 1..99.
        Me.InternalSpeed = temp.InternalSpeed
        Me.MinMaxAngle = temp.MinMaxAngle
        Me.MaxScale = temp.MaxScale
        Me.MinScale = temp.MinScale
        Me.OffsetLimit = temp.OffsetLimit
        Me.Speed = temp.Speed
        ' The temporary template is disposed once its values are copied.
        temp.Dispose()
    End Sub

#End Region

End Class 'End FinderTemplate
End Class
