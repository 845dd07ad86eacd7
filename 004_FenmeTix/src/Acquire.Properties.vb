' Exposes the Acquire tool's settings as property-grid properties (category, description and
' default attributes) and pushes video settings to IDS uEye cameras. Almost every property reads
' and writes a fixed slot of the shared iOpr, sOpr or oStrings arrays, or the oRingCounter,
' oCurrentFile and DsGain fields. Camera-dependent properties check vsCameraType, and for gains
' and the active layer IsCameraColor(vsCamI); when the setting does not apply they return "N/A"
' and ignore writes. uEyeSetProperties reads the stored video values back through these
' properties, gated by uEyeIsPropertyActive. It writes them into vsEnvInfo's uEye camera entry
' between Inq and Set.
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports Logging
Imports System.Runtime.Serialization.Formatters.Soap
Imports ObmeRel
Imports ObmeRel.VisionEnviron
Imports ObmeRel.ScreenBuffer
Imports FenmeTix.ObmeRelInterface
Imports System.ComponentModel

Partial Public Class Vs

    Partial Public Class Acquire
        Implements IVisionTool

        ''' <summary>
        ''' Copies the tool's video settings into vsEnvInfo.UEyeCameras for this camera, one
        ''' tProperties slot per setting, then applies them with Set. A property is written only
        ''' when uEyeIsPropertyActive reports its ySupported flag non-zero, so unsupported slots
        ''' keep whatever Inq loaded. Any exception outside the two inner Try blocks is logged, and
        ''' every later write and the Set call are skipped.
        ''' </summary>
        Private Sub uEyeSetProperties()
            Try
                Dim i As Integer
                ' The same DirectShowCameraIndex(camera) lookup picks the uEye entry both here and
                ' in uEyeIsPropertyActive, so the support check and the write always address the
                ' same array element.
                i = vsUsbCamera.DirectShowCameraIndex(camera)
                ' Inq runs before any slot is assigned and Set runs after the last, so the edits
                ' land on the entry Inq just filled.
                vsEnvInfo.Inq()
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Brightness) Then
                    ' The values come from the String properties below and pass through CInt. If
                    ' one returns "N/A", CInt throws and the outer Catch ends the whole update.
                    ' For a uEye camera this cannot happen for Brightness, Contrast, Hue or
                    ' Saturation, because their getters return numbers under the same
                    ' uEyeIsPropertyActive test used here.
                    vsEnvInfo.UEyeCameras(i).tProperties(0).lCurrentValue = CInt(Brightness)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Contrast) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(1).lCurrentValue = CInt(Contrast)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Hue) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(2).lCurrentValue = CInt(Hue)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Saturation) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(3).lCurrentValue = CInt(Saturation)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Sharpness) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(4).lCurrentValue = CInt(Sharpness)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Gamma) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(5).lCurrentValue = CInt(Gamma)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.ColorEnable) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(6).lCurrentValue = CInt(ColorEnable)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.WhiteBalance) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(7).lCurrentValue = CInt(WhiteBalance)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.WhiteBalance) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(7).lCurrentValue = CInt(WhiteBalance)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Offset) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(8).lCurrentValue = CInt(Offset)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GainBoost) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(9).lCurrentValue = CInt(GainBoost)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.MasterGain) Then
                    ' The MasterGain slot (10) takes Gain. Slots 11 to 13 take the DsGainRed,
                    ' DsGainGreen and DsGainBlue fields, which are the same fields GainRed,
                    ' GainGreen and GainBlue read and write when the camera type is IDS_uEye.
                    vsEnvInfo.UEyeCameras(i).tProperties(10).lCurrentValue = CInt(Gain)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.RedGain) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(11).lCurrentValue = CInt(DsGainRed)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GreenGain) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(12).lCurrentValue = CInt(DsGainGreen)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.BlueGain) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(13).lCurrentValue = CInt(DsGainBlue)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.PixelClock) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(14).lCurrentValue = CInt(PixelClock)
                End If
                If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Exposure) Then
                    vsEnvInfo.UEyeCameras(i).tProperties(15).lCurrentValue = CInt(Exposure)
                End If
                ' Focus and Zoom (slots 16 and 17) have their own Try. A failure in either is only
                ' logged, and the resolution step and Set still run.
                Try
                    If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Focus) Then
                        vsEnvInfo.UEyeCameras(i).tProperties(16).lCurrentValue = CInt(Focus)
                    End If
                    If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Zoom) Then
                        vsEnvInfo.UEyeCameras(i).tProperties(17).lCurrentValue = CInt(Zoom)
                    End If
                Catch ex As Exception
                    LogFile.WriteLine("VsToolWrapper.uEyeProperties: " & ex.Message)
                End Try

                Try
                    ' Sets the selected resolution from DirectShowCameraMode(vsCamNum). A failure
                    ' here is logged separately and does not stop the Set call that follows.
                    vsEnvInfo.UEyeCameras(i).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(vsCamNum)
                Catch ex As Exception
                    LogFile.WriteLine("DirectShowCameras.iSelectedResolution Failed" & ex.Message)
                End Try
                Dim iRet As Integer
                iRet = vsEnvInfo.Set
            Catch ex As Exception
                LogFile.WriteLine("VsToolWrapper.uEyeProperties: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the DirectShow camera entry's tProperties flag for the given property
        ''' is non-zero. The enum value is used directly as the tProperties index. Unlike
        ''' uEyeIsPropertyActive there is no Try, so a bad index or missing camera entry raises to
        ''' the caller.
        ''' </summary>
        Private Function DsIsPropertyActive(ByVal PropertyList As VsGlobal.DsPropertyList) As Boolean
            If vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(PropertyList).ySupported <> 0 Then
                DsIsPropertyActive = True
            Else
                DsIsPropertyActive = False
            End If
        End Function

        ''' <summary>
        ''' Returns True when the uEye camera entry's tProperties flag for the given property is
        ''' non-zero, using the enum value directly as the index.
        ''' </summary>
        Private Function uEyeIsPropertyActive(ByVal PropertyList As VsGlobal.uEyePropertyList) As Boolean
            Try
                If vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(PropertyList).ySupported <> 0 Then
                    uEyeIsPropertyActive = True
                Else
                    uEyeIsPropertyActive = False
                End If
            Catch ex As Exception
                ' Any lookup failure, for example no uEye entry at that index, counts as not
                ' supported. Callers then treat the property as unavailable instead of failing.
                uEyeIsPropertyActive = False
            End Try
        End Function


        ''' <summary>
        ''' Fills the four tool button captions and their enabled flags. Buttons 0 and 1 are always
        ''' enabled.
        ''' </summary>
        Private Sub InitButtons()
            ' ReDim with upper bound 3 gives four elements, indices 0 to 3, matching the four
            ' buttons set below.
            ReDim oButtonNames(3)
            ReDim oButtonEnabled(3)
            oButtonEnabled(0) = True        'ADJUST_VIDEO_PROPERTIES
            oButtonNames(0) = "Adjust Video Properties"
            oButtonEnabled(1) = True       'Select Acquirepath
            oButtonNames(1) = "Select Acquire Path"

            oButtonNames(2) = "Train Flat Field"
            ' Both flat-field buttons follow FlatFieldEnabled at the moment this runs. The
            ' FlatFieldEnabled setter does not call back here, so a later change shows only after
            ' InitButtons runs again.
            If FlatFieldEnabled() = True Then
                oButtonEnabled(2) = True
            Else
                oButtonEnabled(2) = False
            End If

            oButtonNames(3) = "Show Flat Field"
            If FlatFieldEnabled() = True Then
                oButtonEnabled(3) = True
            Else
                oButtonEnabled(3) = False
            End If
        End Sub

        ''' <summary>
        ''' Red gain for the camera. For Dalsa Genie and DirectShow it is stored as a Single in
        ''' sOpr(4) and is only meaningful on a color camera. For IDS uEye it is kept as text in
        ''' DsGainRed, which uEyeSetProperties later writes to slot 11.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
         DefaultValueAttribute(0), _
         Description("Color Red Gain (0-12) -1 =not color")> _
        Public Property GainRed() As String
            Get
                ' Dalsa Genie and DirectShow share the same color check. A monochrome camera and
                ' any other hardware type show "N/A" instead of the stored value.
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(4))
                        Else
                            Return "N/A"
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(4))
                        Else
                            Return "N/A"
                        End If

                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        ' The uEye branch returns the stored string without a color check or
                        ' conversion.
                        Return DsGainRed
                    Case Else
                        Return "N/A"
                End Select

            End Get
            Set(ByVal Value As String)
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        ' On a monochrome camera the write is dropped, so sOpr(4) keeps its
                        ' previous value.
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        ' Out-of-range input is reset to 0, not clamped. "7.5" stores 7.5, "12"
                        ' stores 12, and "13" or "-1" store 0. A non-numeric string makes CDbl
                        ' throw, and VB And evaluates both comparisons.
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(4) = CSng(Value)
                        Else
                            sOpr(4) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(4) = CSng(Value)
                        Else
                            sOpr(4) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        ' Stored without a range check; any numeric problem surfaces only when
                        ' uEyeSetProperties applies CInt to it.
                        DsGainRed = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Green gain, following the same rules as GainRed but using sOpr(5) for Dalsa Genie and
        ''' DirectShow, and DsGainGreen (uEye slot 12) for IDS uEye.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
         DefaultValueAttribute(0), _
         Description("Color Green Gain (0-12) -1=not color")> _
        Public Property GainGreen() As String
            Get
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(5))
                        Else
                            Return "N/A"
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(5))
                        Else
                            Return "N/A"
                        End If

                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        Return DsGainGreen
                    Case Else
                        Return "N/A"
                End Select
            End Get
            Set(ByVal Value As String)
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(5) = CSng(Value)
                        Else
                            sOpr(5) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(5) = CSng(Value)
                        Else
                            sOpr(5) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        DsGainGreen = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Blue gain, following the same rules as GainRed but using sOpr(6) for Dalsa Genie and
        ''' DirectShow, and DsGainBlue (uEye slot 13) for IDS uEye.
        ''' </summary>
        <CategoryAttribute("3. Operation"), _
         DefaultValueAttribute(0), _
         Description("Color Blue Gain (0-12) -1=not color")> _
        Public Property GainBlue() As String
            Get
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(6))
                        Else
                            Return "N/A"
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) Then
                            Return CStr(sOpr(6))
                        Else
                            Return "N/A"
                        End If

                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        Return DsGainBlue
                    Case Else
                        Return "N/A"
                End Select
            End Get
            Set(ByVal Value As String)
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(6) = CSng(Value)
                        Else
                            sOpr(6) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.DirectShow
                        If IsCameraColor(vsCamI) = False Then
                            Exit Property
                        End If
                        If CDbl(Value) >= 0 And CDbl(Value) <= 12 Then
                            sOpr(6) = CSng(Value)
                        Else
                            sOpr(6) = 0
                        End If
                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        DsGainBlue = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Gray level kept in iOpr(7), used to fill the buffer in the ClearBuffer operation.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire fill gray lvel (0-255), used with ClearBuffer operation")> _
        Public Property AcquireFillGrayLevel() As Integer
            Get
                AcquireFillGrayLevel = iOpr(7)
            End Get
            Set(ByVal Value As Integer)
                ' Values outside 0 to 255 are reset to 0 rather than clamped: 300 stores 0, -1
                ' stores 0, and 128 is kept.
                If Value < 0 Or Value > 255 Then
                    iOpr(7) = 0
                Else
                    iOpr(7) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as the integer value of the enum in iOpr(1). There is no range check, so any
        ''' integer round-trips through CType. LoadFirstImage reads this to detect playback mode.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Mode")> _
        Public Property AcquireMode() As AcquireModeEnum
            Get
                Return CType(iOpr(1), AcquireModeEnum)
            End Get
            Set(ByVal Value As AcquireModeEnum)
                iOpr(1) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Flat-field file path, kept in oStrings(3). Browsable(False) hides it from the property
        ''' grid, so it is only set from code.
        ''' </summary>
        <Description("Flat Field Filename (loading and saving)"), _
         CategoryAttribute("3A. Advanced Operation"), _
         Browsable(False), _
         DefaultValueAttribute(1)> _
        Public Property FlatFieldFilename() As String
            Get
                Return oStrings(3)
            End Get
            Set(ByVal Value As String)
                oStrings(3) = Value
            End Set
        End Property


        ''' <summary>
        ''' Flag in iOpr(8), read through CBool, so any non-zero slot value counts as enabled.
        ''' InitButtons uses it to enable the two flat-field buttons.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Flat Field Enabled (flattens background of image after acquire)")> _
        Public Property FlatFieldEnabled() As Boolean
            Get
                Return CBool(iOpr(8))
            End Get
            Set(ByVal value As Boolean)
                ' CInt(True) is -1 in VB, so an enabled flag is stored as -1 and a disabled one as
                ' 0.
                iOpr(8) = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' Kept in iOpr(6) without validation, so negative values such as -1 are stored as given.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Max Images (-1 = infinite)")> _
        Public Property AcquireMaxSaveImages() As Integer
            Get
                AcquireMaxSaveImages = iOpr(6)
            End Get
            Set(ByVal Value As Integer)
                iOpr(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the oRingCounter field directly rather than an iOpr slot.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Max Images Current Count)")> _
        Public Property AcquireMaxCurrentCount() As Integer
            Get
                AcquireMaxCurrentCount = oRingCounter
            End Get
            Set(ByVal Value As Integer)
                ' Negative counts are reset to 0, so -3 stores 0 and 5 stores 5.
                If Value >= 0 Then
                    oRingCounter = Value
                Else
                    oRingCounter = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interval in iOpr(9), stored without range checks.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(0), _
         Description("Time between image saves during acquire, milliseconds.")> _
        Public Property AcquireSaveImageTime() As Integer
            Get
                AcquireSaveImageTime = iOpr(9)
            End Get
            Set(ByVal Value As Integer)
                iOpr(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' Folder for record and playback, kept in oStrings(1). AcquirePrefix uses oStrings(2), and
        ''' AcquireExtension uses iOpr(30).
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Path (Playback and Record mode only)")> _
        Public Property AcquirePath() As String
            Get
                Return oStrings(1)
            End Get
            Set(ByVal Value As String)
                oStrings(1) = Value
            End Set
        End Property

        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Prefix (Playback and Record mode only)")> _
        Public Property AcquirePrefix() As String
            Get
                Return oStrings(2)
            End Get
            Set(ByVal Value As String)
                oStrings(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' The enum's integer value is stored in iOpr(30) and cast back on read, with no range
        ''' check.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Acquire Extension (Playback and Record mode only)")> _
        Public Property AcquireExtension() As AcquireExt
            Get
                Return CType(iOpr(30), AcquireExt)
            End Get
            Set(ByVal Value As AcquireExt)
                iOpr(30) = CInt(Value)
            End Set
        End Property


        ''' <summary>
        ''' JPEG quality in iOpr(38), clamped to 0 to 100 on write.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(90), _
         Description("Image quality for JPEG (.jpg) file save, from 0 to 100")> _
        Public Property JpegQuality() As Integer
            Get
                Return iOpr(38)
            End Get
            Set(ByVal Value As Integer)
                ' Min and then Max clamp the value: 150 becomes 100, -5 becomes 0, and 75 stays
                ' 75.
                Value = Math.Min(Value, 100)
                Value = Math.Max(0, Value)
                iOpr(38) = Value
            End Set
        End Property

        ''' <summary>
        ''' Acts as a command rather than a stored setting. The setter ignores Value, so writing
        ''' either True or False triggers the reset. The empty getter returns Boolean's default,
        ''' False.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Reset image back to first one on the list (for playback mode only)")> _
        Public Property LoadFirstImage() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
                ' Clearing oCurrentFile comes before Doit, so the Doit run starts with no current
                ' file recorded. ImageFile then shows an empty name unless Doit sets a new one.
                oCurrentFile = ""
                If AcquireMode = AcquireModeEnum.PLAY_FROM_DISK Then
                    ' In playback mode, runs the tool once with edit-mode and return-one
                    ' arguments. In other acquire modes only the file name is cleared.
                    Doit(OperationMode.VsEditMode, ReturnMode.VsReturnOne, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only view of oCurrentFile, the image file name tracked in playback mode.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
         DefaultValueAttribute(1), _
         Description("Image File Name (for playback mode only)")> _
        Public ReadOnly Property ImageFile() As String
            Get
                Return oCurrentFile
            End Get
        End Property


        ''' <summary>
        ''' Color layer choice stored as an integer in iOpr(2). The getter casts it back without
        ''' checking the camera.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("Active Color, For color camera use specified layer for subsequent vision tools.")> _
        Public Property ActiveLayer() As ActiveColor
            Get
                Return CType(iOpr(2), ActiveColor)
            End Get
            Set(ByVal Value As ActiveColor)
                ' The color check happens only when the value is written. If the camera is later
                ' swapped for a monochrome one, a previously stored layer is still returned.
                If IsCameraColor(vsCamI) = True Then
                    iOpr(2) = CInt(Value)
                Else
                    'BWCam have no color layers, so default back to gray scale
                    iOpr(2) = 0
                End If

            End Set
        End Property

        ''' <summary>
        ''' Flag in iOpr(5). As with the other Boolean slots, True is stored as -1 and any non-zero
        ''' value reads back as True.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("Buffer Image, used with RESTORE_ORIGINAL mode and image processing objects.")> _
        Public Property AcquireBufferImage() As Boolean
            Get
                AcquireBufferImage = CBool(iOpr(5))
            End Get
            Set(ByVal Value As Boolean)
                iOpr(5) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Area-of-interest acquire flag in iOpr(25), honored only for DirectShow cameras. Other
        ''' camera types read False and their writes are discarded.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("AOI_AcquireEnabled, available for DirectShow cameras only.")> _
        Public Property AoiAcquire() As Boolean
            Get
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    ' Reading the flag has a side effect. When the stored width or height is zero,
                    ' setAoiDefault runs before the flag is returned, so the AOI size is filled in
                    ' the first time the grid shows it. The strings are compared numerically with
                    ' 0.
                    If AoiWidth = 0 Or AoiHeight = 0 Then
                        setAoiDefault()
                    End If
                    AoiAcquire = CBool(iOpr(25))
                Else
                    AoiAcquire = False
                End If

            End Get
            Set(ByVal Value As Boolean)
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    iOpr(25) = CInt(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' AOI left edge as a Single in sOpr(17), DirectShow only. AoiYpos, AoiWidth and AoiHeight
        ''' use sOpr(18), sOpr(19) and sOpr(20) in the same way.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("AOI X position")> _
        Public Property AoiXpos() As String
            Get
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    Return CStr(sOpr(17))
                Else
                    Return "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    ' CSng throws on non-numeric text, so a value such as "N/A" cannot be written
                    ' back. Non-DirectShow types skip the conversion entirely.
                    sOpr(17) = CSng(Value)
                End If
            End Set
        End Property

        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("AOI Y position")> _
        Public Property AoiYpos() As String
            Get
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    Return CStr(sOpr(18))
                Else
                    Return "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    sOpr(18) = CSng(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' AoiAcquire's getter reads this width as a string and compares it with 0 to decide
        ''' whether to call setAoiDefault.
        ''' </summary>
        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("AOI Width")> _
        Public Property AoiWidth() As String
            Get
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    Return CStr(sOpr(19))
                Else
                    Return "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    sOpr(19) = CSng(Value)
                End If
            End Set
        End Property

        <CategoryAttribute("3A. Advanced Operation"), _
        DefaultValueAttribute(1), _
        Description("AOI Height")> _
        Public Property AoiHeight() As String
            Get
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    Return CStr(sOpr(20))
                Else
                    Return "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If vsCameraType = VisionEnviron.AcquireHardware.DirectShow Then
                    sOpr(20) = CSng(Value)
                End If
            End Set
        End Property


        ''' <summary>
        ''' Hardware trigger flag in iOpr(3). True is stored as -1 and any non-zero value reads as
        ''' True.
        ''' </summary>
        <CategoryAttribute("3B. Trigger"), _
         DefaultValueAttribute(1), _
         Description("Trigger Camera using Camera Input #1")> _
        Public Property TriggerEnable() As Boolean
            Get
                TriggerEnable = CBool(iOpr(3))
            End Get
            Set(ByVal Value As Boolean)
                iOpr(3) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Trigger type kept as its enum integer in iOpr(29), with no range check.
        ''' </summary>
        <CategoryAttribute("3B. Trigger"), _
         DefaultValueAttribute(1), _
         Description("Trigger Active Type")> _
        Public Property TriggerActive() As sTriggerType
            Get
                Return CType(iOpr(29), sTriggerType)
            End Get
            Set(ByVal Value As sTriggerType)
                iOpr(29) = CInt(Value)
            End Set
        End Property

        ''' <summary>
        ''' Timeout in iOpr(4), stored without validation, so zero or negative values pass through
        ''' unchanged.
        ''' </summary>
        <CategoryAttribute("3B. Trigger"), _
         DefaultValueAttribute(1), _
         Description("Trigger Camera Timeout (in seconds)")> _
        Public Property TriggerTimeout() As Integer
            Get
                TriggerTimeout = iOpr(4)
            End Get
            Set(ByVal Value As Integer)
                iOpr(4) = Value
            End Set
        End Property


        ''' <summary>
        ''' Display-only text for vsCameraType. Any enum value not listed falls to "Unknown Camera
        ''' Type".
        ''' </summary>
        <CategoryAttribute("4. Video Properties"), _
         DefaultValueAttribute(1), _
         Description("Camera Type")> _
        Public ReadOnly Property _Type() As String
            Get
                Select Case vsCameraType
                    Case VisionEnviron.AcquireHardware.DirectShow
                        Return "DirectShow"
                    Case VisionEnviron.AcquireHardware.Dalsa_Genie
                        Return "Dalsa Genie"
                    Case VisionEnviron.AcquireHardware.IDS_uEye
                        Return "IDS uEye"
                    Case VisionEnviron.AcquireHardware.None
                        Return "No Hardware"
                    Case Else
                        Return "Unknown Camera Type"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Brightness in iOpr(10). It is shown and writable only when the camera is DirectShow or
        ''' IDS uEye and that camera's entry reports the property as supported; otherwise it shows
        ''' "N/A" and writes are dropped. uEyeSetProperties copies it to uEye slot 0.
        ''' </summary>
        <CategoryAttribute("4. Video Properties"), _
         DefaultValueAttribute(1), _
         Description("Brightness")> _
        Public Property Brightness() As String
            Get
                ' VB And and Or do not short-circuit. Both DsIsPropertyActive and
                ' uEyeIsPropertyActive run whatever the camera type, and the type comparison in
                ' each pair decides which result counts.
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Brightness)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Brightness)) Then
                    Brightness = CStr(iOpr(10))
                Else
                    Brightness = "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Brightness)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Brightness)) Then
                    ' CInt rounds numeric text to the nearest integer, banker's style, so "2.5"
                    ' stores 2. Non-numeric text such as "N/A" throws.
                    iOpr(10) = CInt(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Contrast in iOpr(11), gated and converted exactly like Brightness. uEyeSetProperties
        ''' copies it to uEye slot 1.
        ''' </summary>
        <CategoryAttribute("4. Video Properties"), _
         DefaultValueAttribute(1), _
         Description("Contrast")> _
        Public Property Contrast() As String
            Get
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Contrast)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Contrast)) Then
                    Contrast = CStr(iOpr(11))
                Else
                    Contrast = "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Contrast)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Contrast)) Then
                    iOpr(11) = CInt(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hue in iOpr(12), gated and converted exactly like Brightness. uEyeSetProperties copies
        ''' it to uEye slot 2.
        ''' </summary>
        <CategoryAttribute("4. Video Properties"), _
         DefaultValueAttribute(1), _
         Description("Hue")> _
        Public Property Hue() As String
            Get
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Hue)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Hue)) Then
                    Hue = CStr(iOpr(12))
                Else
                    Hue = "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Hue)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Hue)) Then
                    iOpr(12) = CInt(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Saturation in iOpr(13), gated and converted exactly like Brightness. uEyeSetProperties
        ''' copies it to uEye slot 3.
        ''' </summary>
        <CategoryAttribute("4. Video Properties"), _
         DefaultValueAttribute(1), _
         Description("Saturation")> _
        Public Property Saturation() As String
            Get
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Saturation)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Saturation)) Then
                    Saturation = CStr(iOpr(13))
                Else
                    Saturation = "N/A"
                End If
            End Get
            Set(ByVal Value As String)
                If (vsCameraType = VisionEnviron.AcquireHardware.DirectShow And Me.DsIsPropertyActive(VsGlobal.DsPropertyList.Saturation)) Or _
                    (vsCameraType = VisionEnviron.AcquireHardware.IDS_uEye And Me.uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Saturation)) Then
                    iOpr(13) = CInt(Value)
                End If
            End Set
        End Property

    End Class

End Class
