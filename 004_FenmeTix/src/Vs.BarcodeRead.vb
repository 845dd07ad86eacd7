Partial Public Class Vs

    ''' <summary>
    ''' The IVisionTool functions of the barcode reader: each run scans the tool window once per
    ''' result of the linked tool (or once at its own place) and adds one result per code read,
    ''' carrying the code text in vsStringData.
    ''' </summary>
    Partial Public Class BarcodeRead

        ''' <summary>
        ''' Later calls return the cached code until ClearLinks. The code is the reader's count of
        ''' the last scan when it is negative, 0 otherwise.
        ''' </summary>
        Public Function Doit(ByVal oMode As ObmeRelInterface.OperationMode, ByVal rMode As ObmeRelInterface.ReturnMode, ByVal isRemote As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Doit
            If isComplete Then Return oLastResult
            iOpr(iOperate.oResultOnNotFound) = CInt(vsResultOnNotFound)
            oLastResult = 0
            SetToolProperties()
            Results.Results.Clear()
            If oVt(0) IsNot Nothing Then
                If oVt(0) Is Me Then Exit Function
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnOne, isRemote)
                Else
                    oVt(0).Doit(oMode, ObmeRelInterface.ReturnMode.VsReturnAll, isRemote)
                End If
                For i As Integer = 1 To oVt(0).Results.ResultCount
                    ' The window follows the selected result through xPos and yPos.
                    oVt(0).Results.ResultSelect = i
                    ScanCodes(oMode, i)
                Next
            Else
                ScanCodes(oMode, 0)
            End If

            If ResultOnNotFound AndAlso Results.Results.Count = 0 Then
                Dim notFound As New VisionResult
                notFound.Xpos = xPos
                notFound.Ypos = yPos
                notFound.Theta = angle
                notFound.sData = New Single(2) {}
                notFound.iData = New Integer(2) {}
                notFound.InspectStatus = -1
                notFound.ObjectErrorCode = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
                notFound.ObjectErrorCodeString = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS.ToString
                Results.Results.Add(notFound)
            End If

            oIsDrawComplete = False
            isComplete = True
            Return oLastResult
        End Function

        ''' <summary>
        ''' Scans the window where it stands now and adds a result for each code, up to
        ''' maxResults when that is not negative. The first code's text is kept for the result
        ''' properties.
        ''' </summary>
        Private Sub ScanCodes(ByVal oMode As ObmeRelInterface.OperationMode, ByVal index As Integer)
            SetToolGraphics(oMode, index)
            Dim count As Integer = PerformOperation(False, index)
            If count < 0 Then
                oLastResult = count
                count = 0
            End If
            If maxResults >= 0 And count > maxResults Then count = maxResults
            iIns(iInspect.oInsStt) = 0
            InspectionTest(iIns(iInspect.oInsStt))
            For k As Integer = 1 To count
                Dim result As New VisionResult
                result.Xpos = xPos
                result.Ypos = yPos
                result.Theta = angle
                result.sData = New Single(2) {}
                result.iData = New Integer(2) {}
                result.vsStringData = barcode.GetBarString(k)
                result.InspectStatus = iIns(iInspect.oInsStt)
                result.InspectActual = sIns(sInspect.oInsActual)
                If oVt(0) IsNot Nothing Then
                    result.ObjectID = oVt(0).Results.ResultSelected.ObjectID
                    result.ObjectIndex = oVt(0).Results.ResultSelected.ObjectIndex
                Else
                    result.ObjectIndex = k - 1
                End If
                Results.Results.Add(result)
                If k = 1 Then
                    strOpr(sOperate.ResultCodeValue) = result.vsStringData
                    WriteResult(result.vsStringData)
                End If
            Next
        End Sub

        Public Function ClearLinks(ByVal Mode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.ClearLinks
            isComplete = False
            oIsDrawComplete = False
            If oVt(0) IsNot Nothing Then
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

        Public Function ClearRelTool(ByVal vsTool As ObmeRelInterface.IVisionTool) As Integer Implements ObmeRelInterface.IVisionTool.ClearRelTool
            If vsTool Is oVt(0) Then oVt(0) = Nothing
        End Function

        Public Function Draw(ByVal oMode As ObmeRelInterface.OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements ObmeRelInterface.IVisionTool.Draw
            If HandlesOnly Then
                setToolHandles()
                Dim rectDraw As New VsDraw
                rectDraw.Rectangle(eGraphic, xPos, yPos, width, height, angle, Color.Orange, Color.Blue)
                vsDrawHandles2(eGraphic, vsCamI, New PointF(xPos, yPos), angle, width, height, Color.FromArgb(128, 0, 0, 255), Color.FromArgb(200, 200, 200, 255), False)
                DrawResults(oMode)
            Else
                Dim ret As Integer = Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                If oMode = ObmeRelInterface.OperationMode.VsEditMode Then
                    Application.DoEvents()
                End If
                Return ret
            End If
        End Function

        ''' <summary>
        ''' Draws the results and, with ShowResultValue, the text of each code at its result.
        ''' </summary>
        Public Function DrawResults(ByVal oMode As ObmeRelInterface.OperationMode) As Integer Implements ObmeRelInterface.IVisionTool.DrawResults
            If oIsDrawComplete Then Exit Function
            vsDrawResults(eGraphic, ShowResults, InspectLabel, ObmeRelInterface.AlignType.VsCenter, oMode, oVt(0), Results, oIsDrawComplete, "")
            If ShowResultValue Then
                Dim labelDraw As New VsDraw
                For Each result As VisionResult In Results.Results
                    If result.vsStringData IsNot Nothing Then
                        labelDraw.Label(eGraphic, result.vsStringData, result.Xpos, result.Ypos, 0, True, Color.Blue, Color.White)
                    End If
                Next
            End If
        End Function

        Public Function Show() As Integer Implements ObmeRelInterface.IVisionTool.Show
        End Function

        ''' <summary>
        ''' Without a path only the graphics target and buttons are set. With one, the parts that
        ''' are not saved with the project (reader, handles, results) are built again.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As Graphics) As Integer Implements ObmeRelInterface.IVisionTool.InitTool
            eGraphic = GraphicObj
            InitButtons()
            If Path Is Nothing Then Exit Function
            oTopHandle = New GHandle
            oBottomHandle = New GHandle
            oLeftHandle = New GHandle
            oRightHandle = New GHandle
            oAngleHandle = New GHandleRotate
            oResult = New ResultObject
            barcode = New SoftekBarcodeNet.BarcodeReader()
            barcode.LicenseKey = BARCODE_LICENSE
            barcode.DeskewMode = 0
        End Function

        Public Function SaveTool(ByVal Path As String) As Integer Implements ObmeRelInterface.IVisionTool.SaveTool
        End Function

        Public Function Contains(ByVal Point As PointF) As Boolean Implements ObmeRelInterface.IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        Public Function Dispose() As Integer Implements ObmeRelInterface.IVisionTool.Dispose
            barcode = Nothing
            Return 0
        End Function

        Public Function Clone() As ObmeRelInterface.IVisionTool Implements ObmeRelInterface.IVisionTool.Clone
            Dim copy As New BarcodeRead(vsCamI, eGraphic)
            With copy
                .Name = Name
                .camera = camera
                .width = width
                .height = height
                .xPos = xPos
                .yPos = yPos
                .RelativeToolName = RelativeToolName
                .NoiseReduction = NoiseReduction
                .LineJump = LineJump
                .SkewTolerance = SkewTolerance
                .SkewLineJump = SkewLineJump
                .QuiteZone = QuiteZone
                .ProcessLevel = ProcessLevel
                .MinSpaceWidth = MinSpaceWidth
                .GammaCorrection = GammaCorrection
                .Convert_UPCE_TO_EAN13 = Convert_UPCE_TO_EAN13
                .AllowDuplicates = AllowDuplicates
                .NumericBarcode = NumericBarcode
                .ShowCheckDigits = ShowCheckDigits
                .MinLength = MinLength
                .MaxLength = MaxLength
                .MedianFilter = MedianFilter
                .UseOversampling = UseOversampling
                .Left_To_Right = Left_To_Right
                .Right_To_Left = Right_To_Left
                .Top_To_Bottom = Top_To_Bottom
                .Bottom_To_Top = Bottom_To_Top
                .Code39 = Code39
                .Code39Extended = Code39Extended
                .Code39Checksum = Code39Checksum
                .Code39StartStop = Code39StartStop
                .Code93 = Code93
                .Code128 = Code128
                .Code128Short = Code128Short
                .Code25Interleaved = Code25Interleaved
                .Code25NonInterleaved = Code25NonInterleaved
                .Code25Checksum = Code25Checksum
                .Codabar = Codabar
                .EAN_8 = EAN_8
                .EAN_13 = EAN_13
                .UPC_E = UPC_E
                .UPC_A = UPC_A
                .PDF_417 = PDF_417
                .PDF_417_Micro = PDF_417_Micro
                .DataMatrix = DataMatrix
                .Databar = Databar
                .PatchCodes = PatchCodes
                .ShowResultValue = ShowResultValue
                .ShowResultType = ShowResultType
                .ShowResults = ShowResults
                .InspectLabel = InspectLabel
                .maxResults = maxResults
                .xOffset = xOffset
                .yOffset = yOffset
                .AngleOffset = AngleOffset
            End With
            Return copy
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As Color, ByRef ButtonFontColor() As Color) As Integer Implements ObmeRelInterface.IVisionTool.GetToolButtons
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled
        End Function

        ''' <summary>
        ''' Button 0 opens the symbology selection and runs the tool again with the new choice.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As Form, ByVal ButtonIndex As Integer) As Integer Implements ObmeRelInterface.IVisionTool.SetToolButton
            Select Case ButtonIndex
                Case 0
                    Dim dlg As New dlgSelectCodes
                    dlg.PV_InitForm(Me)
                    dlg.ShowDialog()
                    isComplete = False
                    Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
            End Select
        End Function

        Private Sub InitButtons()
            ReDim oButtonNames(0)
            ReDim oButtonEnabled(0)
            oButtonNames(0) = "Select Bar Codes"
            oButtonEnabled(0) = True
        End Sub

    End Class

End Class
