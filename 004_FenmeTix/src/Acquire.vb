' Acquisition tool for the vision pipeline: it sets up camera and flat-field state, saves the flat
' field, drives the camera-settings dialogs and exposes its settings by name. InitTool fills
' default operator values and gains, creates a colour or mono flat-field buffer sized to the
' frame, and loads the bitmap into it. SaveTool writes that same buffer back under the same naming
' rule, and Dispose releases it, so InitTool must create vsCamFlatField before SaveTool, Dispose
' or flat-field button 3 can use it. SetToolButton and PropertyQuery read and write the same tool
' properties. Option Strict Off lets these methods move values between strings and numbers with
' implicit conversion.
Option Strict Off
Option Explicit On

Imports PVCOMM.VisionServer
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports Logging

Partial Public Class Vs
#Region " Acquire "
    ''' <summary>
    ''' Acquire tool
    ''' </summary>
    Partial Public Class Acquire
        Implements IVisionTool

#Region "IVisionTool Interface"

        ''' <summary>
        ''' Nothing is returned explicitly, so the result is always 0. Path is the folder used for
        ''' the flat-field bitmap when FlatFieldFilename holds no backslash.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As CamImage, ByVal GraphicObj As Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj

            ' In VB, "= Nothing" on a string is true both for Nothing and for "", so a missing
            ' value becomes an empty string here.
            If oCurrentFile = Nothing Then
                oCurrentFile = ""
            End If


            ' ReDim Preserve sets upper bounds of 40 and 60 (41 and 61 elements) and keeps the
            ' existing values, so the indexes read below exist even on a first run.
            ReDim Preserve sOpr(40)
            ReDim Preserve iOpr(60)

            ' A zero first operator value becomes 25. If the check throws, the catch sets -10.
            Try
                If (sOpr(1) = 0) Then
                    sOpr(1) = 25
                End If
            Catch ex As System.Exception
                sOpr(1) = -10
            End Try

            ' A zero second operator value becomes 1. Unlike the check above, this one has no
            ' exception handler.
            If (sOpr(2) = 0) Then
                sOpr(2) = 1
            End If

            ' AndAlso skips the CDbl calls when GainRed contains "N/A". Otherwise, if all three
            ' channel gains parse to zero they are reset to 1: "0","0","0" becomes 1,1,1, while
            ' "0","1.5","0" is left unchanged.
            If ((GainRed.IndexOf("N/A") < 0) AndAlso (CDbl(GainRed) = 0 And CDbl(GainGreen) = 0 And CDbl(GainBlue) = 0)) Then
                GainRed = 1
                GainGreen = 1
                GainBlue = 1
            End If

            'Flat Field Acquire
            Try
                ' The flag is cleared first, so every failure path below leaves it False.
                vsFlatFieldLoaded = False
                Try
                    ' The buffer matches the camera: COLOR24 for colour and MONO8 otherwise, at
                    ' frame width by height. A creation error is only logged. If the buffer then
                    ' does not exist, the LoadImageData call throws and the outer catch keeps the
                    ' flag False.
                    If (IsCameraColor(vsCamI)) Then
                        vsCamFlatField = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.COLOR24)
                    Else
                        vsCamFlatField = New ObmeRel.CamImage(vsEnv.oVisionEnv, vsCamI.oCamImage, 0, vsFrameWidth, vsFrameHeight, ObmeRel.CamImage.ImageBufType.MONO8)
                    End If
                Catch ex As System.Exception
                    LogFile.WriteLine("Acquire.InitTool " & ex.Message)
                End Try

                Dim vsLoadStoreImage As New LoadStoreImage
                vsLoadStoreImage.eFileType = LoadStoreImage.FileType.BITMAP
                ' Without a backslash, the name is built from Path, the tool Name and ".bmp", e.g.
                ' "D:\Job\" and "Acquire1" give "D:\Job\Acquire1.bmp". Path is joined as is, so it
                ' needs its trailing separator. With a backslash, FlatFieldFilename is used as the
                ' whole path.
                If (FlatFieldFilename.IndexOf("\") < 0) Then
                    vsLoadStoreImage.pcFileName = Path & Name & ".bmp"
                Else
                    vsLoadStoreImage.pcFileName = FlatFieldFilename
                End If
                ' Only a zero return from LoadImageData counts as a successful load. Any other
                ' code leaves the flat field marked as not loaded.
                If (vsLoadStoreImage.LoadImageData(vsCamFlatField.oCamImage) <> 0) Then
                    vsFlatFieldLoaded = False
                    'Flat Field not found.
                Else
                    vsFlatFieldLoaded = True
                End If
            Catch ex As System.Exception
                vsFlatFieldLoaded = False
            End Try

            ' InitButtons runs whatever the flat-field step did.
            InitButtons()

            'AOI settings for AVT cameras.
            If (vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.AVT) Then
                ' For AVT cameras, a zero AOI width or height replaces the AOI with defaults
                ' through setAoiDefault.
                If ((CDbl(AoiWidth) = 0) Or (CDbl(AoiHeight) = 0)) Then
                    setAoiDefault()
                End If

                Try
                    ' A PixelClock of "N/A" is skipped without parsing. A zero clock calls
                    ' DsGetProperties. Any exception is logged and InitTool still completes.
                    If ((PixelClock <> "N/A") AndAlso (CDbl(PixelClock) = 0)) Then
                        DsGetProperties()
                    End If
                Catch ex As Exception
                    LogFile.WriteLine("Acquire.InitTool, DsGetProperties: " & ex.Message)
                End Try
            End If

        End Function

        Public Function SaveTool(ByVal path As String) As Integer Implements IVisionTool.SaveTool
            ' The bitmap is written only when the flat field is enabled. It uses the same naming
            ' rule as InitTool, so a later InitTool with the same path loads this file.
            If (FlatFieldEnabled = True) Then
                Dim vsLoadStoreImage As New LoadStoreImage
                vsLoadStoreImage.eFileType = LoadStoreImage.FileType.BITMAP
                If (FlatFieldFilename.IndexOf("\") < 0) Then
                    vsLoadStoreImage.pcFileName = path & Name & ".bmp"
                Else
                    vsLoadStoreImage.pcFileName = FlatFieldFilename
                End If
                ' No Try surrounds this call, so an exception here, for example when
                ' vsCamFlatField was never created, reaches the caller.
                Dim iSaveResult As Integer = vsLoadStoreImage.SaveImageData(vsCamFlatField.oCamImage)
                ' Only a negative save code is returned. Success or a non-negative code falls off
                ' the end and returns 0.
                If (iSaveResult < 0) Then
                    'Flat Field not saved.
                    Return iSaveResult
                End If
            End If
        End Function

        ' Handle
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleTop() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleTop
            Get
                ' None of the five handle properties gives a handle; each returns Nothing.
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleBottom() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleLeft() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleRight() As GHandle Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleAngle() As GHandleRotate Implements FenmeTix.ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The body is empty, so Contains always returns False.
        ''' </summary>
        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.Contains
        End Function

        ''' <summary>
        ''' Returns 0 when the flat-field buffer is disposed and 1 when Dispose throws, e.g. if
        ''' vsCamFlatField is Nothing because InitTool never created it.
        ''' </summary>
        Public Function Dispose() As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.Dispose
            Try
                vsCamFlatField.Dispose()
                Dispose = 0
            Catch ex As Exception
                Dispose = 1
            End Try

        End Function

        Public Function Clone() As IVisionTool Implements FenmeTix.ObmeRelInterface.IVisionTool.Clone
            ' The copy shares the camera image and graphics object, then gets each listed
            ' property. vsCamFlatField, sOpr and iOpr are not assigned here, so the clone holds
            ' whatever its constructor sets.
            Dim acq As New Acquire(vsCamI, eGraphic)

            acq.AcquireBufferImage = Me.AcquireBufferImage
            acq.AcquireExtension = Me.AcquireExtension
            acq.AcquireFillGrayLevel = Me.AcquireFillGrayLevel
            acq.AcquireMaxCurrentCount = Me.AcquireMaxCurrentCount
            acq.AcquireMaxSaveImages = Me.AcquireMaxSaveImages
            acq.AcquireSaveImageTime = Me.AcquireSaveImageTime
            acq.AcquireMode = Me.AcquireMode
            acq.AcquirePath = Me.AcquirePath
            acq.AcquirePrefix = Me.AcquirePrefix
            acq.ActiveLayer = Me.ActiveLayer
            acq.angle = Me.angle
            acq.AngleOffset = Me.AngleOffset
            acq.AoiAcquire = Me.AoiAcquire
            acq.AoiHeight = Me.AoiHeight
            acq.AoiWidth = Me.AoiWidth
            acq.AoiXpos = Me.AoiXpos
            acq.AoiYpos = Me.AoiYpos
            acq.AutoSetTool = Me.AutoSetTool
            acq.BacklightCompensation = Me.BacklightCompensation
            acq.Brightness = Me.Brightness
            acq.camera = Me.camera
            acq.ColorEnable = Me.ColorEnable
            acq.Contrast = Me.Contrast
            acq.DsGainBlue = Me.DsGainBlue
            acq.DsGainGreen = Me.DsGainGreen
            acq.DsGainRed = Me.DsGainRed
            acq.Exposure = Me.Exposure
            acq.FlatFieldEnabled = Me.FlatFieldEnabled
            acq.FlatFieldFilename = Me.FlatFieldFilename
            acq.Focus = Me.Focus
            acq.Gain = Me.Gain
            acq.GainBlue = Me.GainBlue
            acq.GainBoost = Me.GainBoost
            acq.GainGreen = Me.GainGreen
            acq.GainRed = Me.GainRed
            acq.Gamma = Me.Gamma
            acq.Hue = Me.Hue
            acq.JpegQuality = Me.JpegQuality
            acq.Name = Me.Name
            acq.Offset = Me.Offset
            acq.PixelClock = Me.PixelClock
            acq.Saturation = Me.Saturation
            acq.Sharpness = Me.Sharpness
            acq.TriggerActive = Me.TriggerActive
            acq.TriggerEnable = Me.TriggerEnable
            acq.TriggerTimeout = Me.TriggerTimeout
            acq.WhiteBalance = Me.WhiteBalance
            acq.Zoom = Me.Zoom

            Return acq
        End Function

        ' VISION TOOLS BUTTON FUNCTIONS
        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.GetToolButtons
            ' Arrays are reference types, so the caller gets the oButtonNames and oButtonEnabled
            ' arrays themselves. Setting entries 2 and 3 below also changes oButtonEnabled.
            ' ButtonColor and ButtonFontColor are left untouched, and the function returns 0.
            ButtonNames = oButtonNames
            IsButtonEnabled = oButtonEnabled

            'Flat field buttons are enabled only when flat field is enabled.
            If (FlatFieldEnabled = True) Then
                ' Entries 2 and 3 match the train and show flat-field cases in SetToolButton.
                IsButtonEnabled(2) = True
                IsButtonEnabled(3) = True
            Else
                IsButtonEnabled(2) = False
                IsButtonEnabled(3) = False
            End If

        End Function

        ''' <summary>
        ''' Returns 1 only when the Properties dialog changed a captured setting. Every other button
        ''' and camera path returns 0.
        ''' </summary>
        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements FenmeTix.ObmeRelInterface.IVisionTool.SetToolButton
            Dim intreturn As Integer = 0 'Ok to quit
            Dim OrigDsArray(), VsDsArray() As String
            ' Both snapshots start as Nothing. COHU and unmatched camera types never fill
            ' VsDsArray, so the comparison below is skipped for them.
            OrigDsArray = Nothing : VsDsArray = Nothing

            Select Case ButtonIndex
                Case 0 ' Properties
                    Select Case vsCameraType
                        Case VisionEnviron.AcquireHardware.COHU
                            ' For colour cameras, Inq reads the current info first so that Set
                            ' writes the stored channel gains without losing the other fields.
                            Dim tmpCamImageInfo As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)
                            If (IsCameraColor(vsCamI)) Then
                                tmpCamImageInfo.Inq()
                                tmpCamImageInfo.dGainRed = CDbl(GainRed)
                                tmpCamImageInfo.dGainBlue = CDbl(GainBlue)
                                tmpCamImageInfo.dGainGreen = CDbl(GainGreen)
                                tmpCamImageInfo.Set()
                            End If

                            Dim productionbox As New dlgShowImage
                            productionbox.Owner = Owner.Owner
                            productionbox.Location = New System.Drawing.Point(Owner.Location.X, Owner.Location.Y)
                            productionbox.ShowDialog(Owner)

                            ' Inq runs again after the modal dialog closes so that gains, offset
                            ' and exposure changed in it are copied back into the tool.
                            tmpCamImageInfo.Inq()
                            If (IsCameraColor(vsCamI)) Then
                                GainRed = tmpCamImageInfo.dGainRed
                                GainBlue = tmpCamImageInfo.dGainBlue
                                GainGreen = tmpCamImageInfo.dGainGreen
                            End If

                            Gain = tmpCamImageInfo.dGain
                            Offset = tmpCamImageInfo.dOffset
                            Exposure = tmpCamImageInfo.dExposureTime

                        Case VisionEnviron.AcquireHardware.AVT
                            Dim tmpCamImageInfo As New ObmeRel.CamImage.CamImageInfo(vsCamI.oCamImage)

                            ' The tool's settings go to the camera first and only then is
                            ' OrigDsArray captured. The before/after comparison therefore reflects
                            ' only what the dialog changed.
                            DsSetProperties()
                            DsGetProperties(OrigDsArray)

                            If (IsCameraColor(vsCamI)) Then
                                tmpCamImageInfo.Inq()
                                tmpCamImageInfo.dGainRed = CDbl(GainRed)
                                tmpCamImageInfo.dGainBlue = CDbl(GainBlue)
                                tmpCamImageInfo.dGainGreen = CDbl(GainGreen)
                                tmpCamImageInfo.Set()
                            End If

                            Dim productionbox As New UsbCameraSettings
                            productionbox.Owner = Owner.Owner
                            productionbox.Location = New System.Drawing.Point(Owner.Location.X, Owner.Location.Y)
                            productionbox.ShowDialog(Owner)

                            ' DsGetProperties refreshes the tool's properties from the camera
                            ' before VsDsArray is captured for comparison.
                            DsGetProperties()

                            If (IsCameraColor(vsCamI)) Then
                                tmpCamImageInfo.Inq()
                                GainRed = tmpCamImageInfo.dGainRed
                                GainBlue = tmpCamImageInfo.dGainBlue
                                GainGreen = tmpCamImageInfo.dGainGreen
                            End If

                            DsGetProperties(VsDsArray)

                        Case VisionEnviron.AcquireHardware.UEYE_USB

                            ' Same order as the AVT path: push settings, snapshot, show the
                            ' dialog, read the settings back, snapshot again.
                            uEyeSetProperties()
                            uEyeGetProperties(OrigDsArray)

                            Dim productionbox As New UeyeUsbCameraSettings
                            productionbox.Owner = Owner.Owner
                            productionbox.Location = New System.Drawing.Point(Owner.Location.X, Owner.Location.Y)
                            productionbox.ShowDialog(Owner)

                            uEyeGetProperties()

                            uEyeGetProperties(VsDsArray)

                    End Select

                    ' The snapshots are compared element by element, and the first difference
                    ' returns 1. For example, {"10","20"} against {"10","25"} gives 1. OrigDsArray
                    ' must be at least as long as VsDsArray or indexing throws.
                    If Not (VsDsArray Is Nothing) Then
                        For i As Integer = 0 To VsDsArray.Length - 1
                            If (VsDsArray(i) <> OrigDsArray(i)) Then
                                intreturn = 1
                                Exit For
                            End If
                        Next
                    End If

                    ' Doit runs in edit mode after the Properties dialog for every camera type,
                    ' including ones no case matched.
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)

                Case 1 ' Acquire Folder
                    Dim fbrowser As New System.Windows.Forms.FolderBrowserDialog()
                    fbrowser.Description = "Select folder to load/store images."
                    ' An existing path is preselected only when it is not empty. Cancelling the
                    ' dialog leaves AcquirePath unchanged.
                    If AcquirePath.Length <> 0 Then
                        fbrowser.SelectedPath = AcquirePath
                    End If

                    If fbrowser.ShowDialog(Owner) = Windows.Forms.DialogResult.OK Then
                        AcquirePath = fbrowser.SelectedPath
                    End If

                Case 2
                    ' makeFlatField runs only when the user confirms with OK.
                    If MessageBox.Show("Place even background in camera FOV.", "Click OK to Train", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                        makeFlatField()
                    End If

                Case 3
                    ' The flat field stays on screen while the modal message box is open. After it
                    ' closes, the camera image is displayed again.
                    vsEnv.Display(vsCamFlatField.oCamImage, 0, 0)
                    MessageBox.Show("Flat Field", "Flat Field Image", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    vsEnv.Display(vsCamI.oCamImage, 0, 0)

            End Select

            Return intreturn
        End Function

#End Region

        ''' <summary>
        ''' Get or Set the value of a specific property
        ''' </summary>
        ''' <param name="Mode">PVCOMM.VisionServer.PropertyAcess</param>
        ''' <param name="Name">Property Name</param>
        ''' <param name="Value">Property Value (String)</param>
        ''' <returns>PVCOMM.VisionServer.ErrorCodes</returns>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements FenmeTix.ObmeRelInterface.IVisionTool.PropertyQuery

            ' The result stays NO_ERRORS unless one of the early returns gives INVALID_MODE or
            ' INVALID_PROPERTY. Name is lowercased, so property names match in any case.
            PropertyQuery = ErrorCodes.NO_ERRORS

            Select Case Name.ToLower
                ' With Option Strict Off, these reads and writes convert implicitly between Value
                ' and the property's type. A write that cannot convert throws to the caller.
                Case "triggerenable"
                    If Mode = PropertyAcess.Read Then
                        Value = TriggerEnable
                    Else
                        TriggerEnable = Value
                    End If

                Case "triggertimeout"
                    If Mode = PropertyAcess.Read Then
                        Value = TriggerTimeout
                    Else
                        TriggerTimeout = Value
                    End If

                Case "acquirepath"
                    If Mode = PropertyAcess.Read Then
                        Value = AcquirePath
                    Else
                        AcquirePath = Value
                    End If

                Case "acquiremode"
                    If Mode = PropertyAcess.Read Then
                        ' A read returns the enum member name, e.g. "NORMAL_ACQUIRE".
                        Value = AcquireMode.ToString()
                    Else
                        ' Value is matched as given, not lowercased, so only a digit 0–6 or the
                        ' lowercase name matches. Anything else goes through CInt: "7" stores 7,
                        ' while non-numeric text such as "NORMAL_ACQUIRE" throws.
                        Select Case Value
                            Case "0", "normal_acquire"
                                AcquireMode = Acquire.AcquireModeEnum.NORMAL_ACQUIRE

                            Case "1", "acquire_and_save"
                                AcquireMode = Acquire.AcquireModeEnum.ACQUIRE_AND_SAVE

                            Case "2", "play_from_disk"
                                AcquireMode = Acquire.AcquireModeEnum.PLAY_FROM_DISK

                            Case "3", "live_video"
                                AcquireMode = Acquire.AcquireModeEnum.LIVE_VIDEO

                            Case "4", "save_only"
                                AcquireMode = Acquire.AcquireModeEnum.SAVE_ONLY

                            Case "5", "restore_original"
                                AcquireMode = Acquire.AcquireModeEnum.RESTORE_ORIGINAL
                            Case "6", "clear_buffer"
                                AcquireMode = Acquire.AcquireModeEnum.CLEAR_BUFFER

                            Case Else
                                AcquireMode = CInt(Value)
                        End Select
                    End If

                Case "acquireprefix"
                    If Mode = PropertyAcess.Read Then
                        Value = AcquirePrefix
                    Else
                        AcquirePrefix = Value
                    End If

                Case "acquiremaxsaveimages"
                    If Mode = PropertyAcess.Read Then
                        Value = AcquireMaxSaveImages
                    Else
                        ' CInt rounds to the nearest even integer on halves: "12.5" stores 12 and
                        ' "13.5" stores 14. Non-numeric text throws with no handler here.
                        AcquireMaxSaveImages = CInt(Value)
                    End If

                Case "acquiresaveimagetime"
                    If Mode = PropertyAcess.Read Then
                        Value = AcquireSaveImageTime
                    Else
                        AcquireSaveImageTime = CInt(Value)
                    End If

                Case "acquiremaxcurrentcount"
                    If Mode = PropertyAcess.Read Then
                        Value = AcquireMaxCurrentCount
                    Else
                        AcquireMaxCurrentCount = CInt(Value)
                    End If

                Case "acquireextension"
                    If Mode = PropertyAcess.Read Then
                        ' A read reports "png" or "jpg", and any other extension as "bmp". A write
                        ' is case-insensitive and maps unknown text to BMP, so "TIFF" stores BMP.
                        If AcquireExtension = AcquireExt.PNG Then
                            Value = "png"
                        ElseIf AcquireExtension = AcquireExt.JPG Then
                            Value = "jpg"
                        Else
                            Value = "bmp"
                        End If
                    Else
                        If Value.ToLower = "png" Then
                            AcquireExtension = AcquireExt.PNG
                        ElseIf Value.ToLower = "jpg" Then
                            AcquireExtension = AcquireExt.JPG
                        Else
                            AcquireExtension = AcquireExt.BMP
                        End If
                    End If

                ' The image file is read-only; a write returns INVALID_MODE and leaves it
                ' unchanged.
                Case "imagefile"
                    If Mode = PropertyAcess.Read Then
                        Value = ImageFile
                    Else
                        Return ErrorCodes.INVALID_MODE
                    End If

                ' Several aliases map to one property, e.g. "videooffset", "dsoffset" and "offset"
                ' all reach Offset.
                Case "videooffset", "dsoffset", "offset"
                    If Mode = PropertyAcess.Read Then
                        Value = Offset
                    Else
                        Offset = Value
                    End If

                Case "gainred"
                    If Mode = PropertyAcess.Read Then
                        Value = GainRed
                    Else
                        GainRed = Value
                    End If

                Case "gaingreen"
                    If Mode = PropertyAcess.Read Then
                        Value = GainGreen
                    Else
                        GainGreen = Value
                    End If

                Case "gainblue"
                    If Mode = PropertyAcess.Read Then
                        Value = GainBlue
                    Else
                        GainBlue = Value
                    End If

                Case "dsbacklightcompensation", "backlightcompensation"
                    If Mode = PropertyAcess.Read Then
                        Value = BacklightCompensation
                    Else
                        BacklightCompensation = Value
                    End If

                Case "dsbrightness", "brightness"
                    If Mode = PropertyAcess.Read Then
                        Value = Brightness
                    Else
                        Brightness = Value
                    End If

                Case "dscontrast", "contrast"
                    If Mode = PropertyAcess.Read Then
                        Value = Contrast
                    Else
                        Contrast = Value
                    End If

                Case "dsexposure", "exposure", "exposuretime"
                    If Mode = PropertyAcess.Read Then
                        Value = Exposure
                    Else
                        Exposure = Value
                    End If

                Case "dsgain", "gain", "videogain"
                    If Mode = PropertyAcess.Read Then
                        Value = Gain
                    Else
                        Gain = Value
                    End If

                Case "dsgamma", "gamma"
                    If Mode = PropertyAcess.Read Then
                        Value = Gamma
                    Else
                        Gamma = Value
                    End If

                Case "dshue", "hue"
                    If Mode = PropertyAcess.Read Then
                        Value = Hue
                    Else
                        Hue = Value
                    End If

                Case "dssaturation", "saturation"
                    If Mode = PropertyAcess.Read Then
                        Value = Saturation
                    Else
                        Saturation = Value
                    End If

                Case "dssharpness", "sharpness"
                    If Mode = PropertyAcess.Read Then
                        Value = Sharpness
                    Else
                        Sharpness = Value
                    End If

                Case "dswhitebalance", "whitebalance"
                    If Mode = PropertyAcess.Read Then
                        Value = WhiteBalance
                    Else
                        WhiteBalance = Value
                    End If

                Case "dspixelclock", "pixelclock"
                    If Mode = PropertyAcess.Read Then
                        Value = PixelClock
                    Else
                        PixelClock = Value
                    End If

                Case "focus"
                    If Mode = PropertyAcess.Read Then
                        Value = Focus
                    Else
                        Focus = Value
                    End If

                Case "flatfieldenabled"
                    If Mode = PropertyAcess.Read Then
                        ' A read gives "True" or "False". CBool on a write accepts those words or
                        ' a number, where any nonzero value is True, e.g. "0" gives False.
                        Value = CStr(FlatFieldEnabled)
                    Else
                        FlatFieldEnabled = CBool(Value)
                    End If

                ' Writing any nonzero number trains a new flat field, and "0" does nothing.
                ' Non-numeric text makes CInt throw. Reading returns INVALID_MODE.
                Case "flatfieldtrain"
                    If Mode = PropertyAcess.Read Then
                        Return ErrorCodes.INVALID_MODE
                    Else
                        If (CInt(Value) <> 0) Then
                            makeFlatField()
                        End If
                    End If

                Case "zoom"
                    If Mode = PropertyAcess.Read Then
                        Value = Zoom
                    Else
                        Zoom = Value
                    End If

                Case "jpegquality"
                    If Mode = PropertyAcess.Read Then
                        Value = JpegQuality
                    Else
                        JpegQuality = CInt(Value)
                    End If

                ' An unknown name returns INVALID_PROPERTY and leaves Value untouched.
                Case Else

                    ' Unidentified property
                    Return ErrorCodes.INVALID_PROPERTY

            End Select

        End Function

        ' START VISION TOOLS

        Public Function GetResultList(ByRef ResultNames() As String, ByRef RIndex() As Integer) As Integer Implements IVisionTool.GetResultList


        End Function

    End Class ' Acquire
#End Region

End Class ' Vs
