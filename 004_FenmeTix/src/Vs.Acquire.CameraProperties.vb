' Sets up and drives the image-acquisition tool: the constructor snapshots the camera's exposure
' and gain values, loads property values for DirectShow or uEye cameras, allocates a 16-bit
' flat-field image and places a default AOI. The Ds and uEye getters copy values out of the shared
' ModuleGlobal.vsEnvInfo property slots, one slot index per property, and DsSetProperties writes
' them back and commits them with Set. makeFlatField captures a frame into vsCamFlatField and
' normalises it, and applyFlatField then adds that stored image to the live camera image.
' applyFlatField relies on makeFlatField having run, which in turn relies on the constructor
' having allocated vsCamFlatField.
Partial Public Class Vs
    Partial Public Class Acquire
        Implements FenmeTix.ObmeRelInterface.IVisionTool

#Region " Variables "
        'local
        'graphic object for ui
        'output
        'user results array set and get properties 
        <NonSerialized()> Private oResults As New ArrayList
        'tracks the number of results for this tool
        <NonSerialized()> Private oResultCount As Integer = 0
        'current selected result
        <NonSerialized()> Private oResultSelected As Integer = 0
        'file name of arriving/departing parts with this vision configuration
        <NonSerialized()> Private oCurrentFile As String = ""
        ''' <summary>
        ''' The results, selection, file, error, button, flat-field and ring fields are all
        ''' NonSerialized, so they are runtime state and are left out when the tool is serialized.
        ''' </summary>
        <NonSerialized()> Private oIsError As Boolean = False
        ''' <summary>
        ''' Button arrays start with one element each.
        ''' </summary>
        <NonSerialized()> Private oButtonNames(0) As String
        <NonSerialized()> Private oButtonEnabled(0) As Boolean
        'CamImage
        <NonSerialized()> Private vsFlatFieldLoaded As Boolean = False
        'ring
        <NonSerialized()> Private oRingCounter As Integer = 0
        'acquire
#End Region

#Region " Tool Properties "

        ''' <summary>
        ''' oStrings, sOpr and iOpr have no NonSerialized attribute, unlike the fields above, so
        ''' they are serialized with the tool's settings.
        ''' </summary>
        Private oStrings(3) As String
        Dim sOpr(40) As Single
        Dim iOpr(60) As Integer

        ''' <summary>
        ''' Hidden from property-grid browsing and fixed at False.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property ResultOnNotFound() As Boolean Implements FenmeTix.ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
                Return False
            End Get
        End Property

#End Region

#Region " Constructor "

        ''' <summary>
        ''' The ordering matters: camera values are read before InitButtons and setAoiDefault run,
        ''' and the AOI conversion needs VsCamI to be usable already.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As Drawing.Graphics)
            eGraphic = GraphicObj
            iOpr(0) = vsCamNum
            Dim c As Integer
            ' Builds an info object over the global camera image, and Inq fills its fields before
            ' they are read.
            Dim camInfo As ObmeRel.CamImage.CamImageInfo = New ObmeRel.CamImage.CamImageInfo(VsGlobal.vsCamI.oCamImage)
            camInfo.Inq()
            ' Exposure, gain, offset and the red, green and blue gains are narrowed from Double to
            ' Single and stored in sOpr slots 1 to 6, and slot 0 is left unset.
            sOpr(1) = CSng(camInfo.dExposureTime)
            sOpr(2) = CSng(camInfo.dGain)
            sOpr(3) = CSng(camInfo.dOffset)
            sOpr(4) = CSng(camInfo.dGainRed)
            sOpr(5) = CSng(camInfo.dGainGreen)
            sOpr(6) = CSng(camInfo.dGainBlue)
            ' Once its values are copied, the info object is released.
            camInfo = Nothing
            ' Every oStrings element is set to an empty string rather than Nothing.
            For c = 0 To oStrings.Length - 1
                oStrings(c) = ""
            Next
            iOpr(4) = 5
            iOpr(5) = 0
            iOpr(6) = -1
            ' Only the DirectShow and uEye hardware types load property values. For any other
            ' camera type the properties keep the values they already had.
            If ModuleGlobal.vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.DirectShow Then
                DsGetProperties()
            End If
            If ModuleGlobal.vsCameraType = ObmeRel.VisionEnviron.AcquireHardware.uEye Then
                uEyeGetProperties()
            End If
            Try
                ' Colour cameras get a three-plane flat-field image and monochrome cameras get a
                ' single plane, both at the full frame size with 16-bit pixels.
                If IsCameraColor(VsGlobal.vsCamI) Then
                    vsCamFlatField = New ObmeRel.CamImage(VsGlobal.vsEnv.oVisionEnv, VsGlobal.vsCamI.oCamImage, 0, VsGlobal.vsFrameWidth, VsGlobal.vsFrameHeight, 3, ObmeRel.CamImage.ImagePixelSize._16, -1)
                Else
                    vsCamFlatField = New ObmeRel.CamImage(VsGlobal.vsEnv.oVisionEnv, VsGlobal.vsCamI.oCamImage, 0, VsGlobal.vsFrameWidth, VsGlobal.vsFrameHeight, 1, ObmeRel.CamImage.ImagePixelSize._16, -1)
                End If
            Catch ex As Exception
                ' If allocation fails, the error is logged and construction carries on, so
                ' vsCamFlatField is not assigned by this call.
                Logging.LogFile.WriteLine("VsToolWrapper.Acquire.New: " + ex.Message)
            End Try
            InitButtons()
            setAoiDefault()
        End Sub

        ''' <summary>
        ''' Places the default AOI at the centre of the whole frame in tool coordinates. Both
        ''' AoiWidth and AoiHeight are set to one sixth of the converted width, and all four values
        ''' are stored as strings.
        ''' </summary>
        Private Sub setAoiDefault()
            Dim fullImage As ObmeRel.vbVsImRect
            Dim rectST As New ObmeRel.vbVsToolRect
            rectST.dCenter = New Double(1) {}
            'Define the full image
            fullImage = New ObmeRel.vbVsImRect
            fullImage.iX = 0
            fullImage.iY = 0
            ' The rectangle holds the frame size minus one. A 640x480 frame, for example, gives
            ' iWidth 639 and iHeight 479.
            fullImage.iHeight = VsFrameHeight - 1
            fullImage.iWidth = VsFrameWidth - 1
            'Convert the image rectangle
            VsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CamImageToTool, rectST, fullImage)
            AoiXpos = CStr(rectST.dCenter(0))
            AoiYpos = CStr(rectST.dCenter(1))
            AoiWidth = CStr(rectST.dWidth / 6.0)
            AoiHeight = CStr(rectST.dWidth / 6.0)
        End Sub

#End Region

#Region " Set Camera (DirectShow) Methods "

#Region " Direct Show "

        ''' <summary>
        ''' Loads the twelve DirectShow property slots, indices 0 to 11, into the tool's properties
        ''' in a fixed order. The slot order must match the indices used in DsSetProperties.
        ''' </summary>
        Private Sub DsGetProperties()
            Brightness = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(0).lCurrentValue
            Contrast = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(1).lCurrentValue
            Hue = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(2).lCurrentValue
            Saturation = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(3).lCurrentValue
            Sharpness = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(4).lCurrentValue
            Gamma = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(5).lCurrentValue
            ColorEnable = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(6).lCurrentValue
            WhiteBalance = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(7).lCurrentValue
            BacklightCompensation = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(8).lCurrentValue
            Gain = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(9).lCurrentValue
            Exposure = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(10).lCurrentValue
            PixelClock = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(11).lCurrentValue
        End Sub

        ''' <summary>
        ''' Snapshot overload: resizes the caller's array to 15 strings. Slots 0 to 11 hold the raw
        ''' property values, and any slot whose read throws becomes an empty string instead of
        ''' aborting the loop.
        ''' </summary>
        Private Sub DsGetProperties(ByRef save() As String)
            ReDim save(14)
            For c As Integer = 0 To 11
                Try
                    save(c) = ModuleGlobal.vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(c).lCurrentValue
                Catch ex As Exception
                    save(c) = ""
                End Try
            Next
            ' Entries 12 to 14 hold GainRed, GainBlue and GainGreen, in that order, so code that
            ' restores from this array must use the same order.
            save(12) = GainRed
            save(13) = GainBlue
            save(14) = GainGreen
        End Sub

#End Region

#Region " uEye "

        ''' <summary>
        ''' The uEye layout differs from DirectShow: slot 8 is Offset, slot 9 GainBoost, slots 11 to
        ''' 13 the per-channel gains, 14 PixelClock and 15 Exposure. The camera index still comes
        ''' from DirectShowCameraIndex.
        ''' </summary>
        Private Sub uEyeGetProperties()
            Brightness = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(0).lCurrentValue
            Contrast = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(1).lCurrentValue
            Hue = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(2).lCurrentValue
            Saturation = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(3).lCurrentValue
            Sharpness = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(4).lCurrentValue
            Gamma = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(5).lCurrentValue
            ColorEnable = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(6).lCurrentValue
            WhiteBalance = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(7).lCurrentValue
            Offset = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(8).lCurrentValue
            GainBoost = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(9).lCurrentValue
            Gain = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(10).lCurrentValue
            DsGainRed = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(11).lCurrentValue
            DsGainGreen = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(12).lCurrentValue
            DsGainBlue = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(13).lCurrentValue
            PixelClock = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(14).lCurrentValue
            Exposure = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(15).lCurrentValue
            ' Focus and Zoom each sit in their own Try, so an exception on slot 16 or 17 is
            ' written to the console and the values loaded before it are kept.
            Try
                Focus = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(16).lCurrentValue
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            Try
                Zoom = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(17).lCurrentValue
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Snapshot overload for uEye: resizes the array to 18 strings, slots 0 to 17, and stores
        ''' an empty string for any slot whose read throws.
        ''' </summary>
        Private Sub uEyeGetProperties(ByRef save() As String)
            ReDim save(17)
            For c As Integer = 0 To 17
                Try
                    save(c) = ModuleGlobal.vsEnvInfo.UEyeCameras(vsUsbCamera.DirectShowCameraIndex(camera)).tProperties(c).lCurrentValue
                Catch ex As Exception
                    save(c) = ""
                End Try
            Next

        End Sub

#End Region

        ''' <summary>
        ''' Pushes the tool's property values back to a DirectShow camera, but only for properties
        ''' that DsIsPropertyActive reports as active.
        ''' </summary>
        Private Sub DsSetProperties()
            Try
                Dim cam As Integer = vsUsbCamera.DirectShowCameraIndex(camera)
                ' Inq re-reads the environment first. Slots that are skipped below then keep the
                ' values just read when Set writes everything back.
                ModuleGlobal.vsEnvInfo.Inq()
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Brightness) Then
                    ' CInt throws on a non-numeric or out-of-range value. The outer Catch then
                    ' logs the error, and Set is never called, so none of the assignments made so
                    ' far are committed.
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(0).lCurrentValue = CInt(Brightness)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Contrast) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(1).lCurrentValue = CInt(Contrast)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Hue) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(2).lCurrentValue = CInt(Hue)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Saturation) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(3).lCurrentValue = CInt(Saturation)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Sharpness) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(4).lCurrentValue = CInt(Sharpness)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Gamma) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(5).lCurrentValue = CInt(Gamma)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.ColorEnable) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(6).lCurrentValue = CInt(ColorEnable)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.WhiteBalance) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(7).lCurrentValue = CInt(WhiteBalance)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.BacklightCompensation) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(8).lCurrentValue = CInt(BacklightCompensation)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Gain) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(9).lCurrentValue = CInt(Gain)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.PixelClock) Then
                    ' PixelClock is written before Exposure, but each still goes to the same slot
                    ' that DsGetProperties reads it from: 11 and 10.
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(11).lCurrentValue = CInt(PixelClock)
                End If
                If DsIsPropertyActive(VsGlobal.DsPropertyList.Exposure) Then
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).tProperties(10).lCurrentValue = CInt(Exposure)
                End If
                ' The resolution assignment has its own Try, so if it fails the error is logged
                ' and the property changes are still committed by Set.
                Try
                    ModuleGlobal.vsEnvInfo.DirectShowCameras(cam).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(vsCamNum)
                Catch ex As Exception
                    Logging.LogFile.WriteLine("DirectShowCameras.iSelectedResolution Failed" + ex.Message)
                End Try
                Dim err As Integer = ModuleGlobal.vsEnvInfo.Set()
            Catch ex As Exception
                Logging.LogFile.WriteLine("VsToolWrapper.DsSetProperties: " + ex.Message)
            End Try
        End Sub

#End Region

#Region " Make Flat Field "

        ''' <summary>
        ''' Builds the flat-field correction in vsCamFlatField. The steps are to acquire a frame,
        ''' subtract a constant image, find the lowest remaining pixel value in the full-frame
        ''' region, and subtract that value again. The result is shifted so its minimum pixel sits
        ''' at zero.
        ''' </summary>
        Private Sub makeFlatField()
            '1.Take a picture. This serves as our flat field.
            'Throw the picture into CamImage 4.
            vsCamFlatField.Acquire(ObmeRel.CamImage.Wait.Full)
            '2.Subtract the picture from a new blank image (dark).
            'Do not alter CamImage 4, as it is called the flat field in code later.
            Dim blankImage As ObmeRel.CamImage = New ObmeRel.CamImage(VsGlobal.vsEnv.oVisionEnv, VsGlobal.vsCamI.oCamImage, 0, VsGlobal.vsFrameWidth, VsGlobal.vsFrameHeight, 1, ObmeRel.CamImage.ImagePixelSize._16, -1)
            '3.Get the lowest value pixel from (flat - dark) by only looking at the start and end radii(s)
            blankImage.Fill(255)
            ' rectImage is allocated but is not passed to any of the operations below.
            Dim rectImage As New ObmeRel.vbVsToolRect
            rectImage.dCenter = New Double(1) {}
            Dim rectST As New ObmeRel.vbVsToolRect
            rectST.dCenter = New Double(1) {}
            'Define the full image
            Dim fullImage As New ObmeRel.vbVsImRect
            fullImage.iX = 0
            fullImage.iY = 0
            fullImage.iHeight = VsFrameHeight - 1
            fullImage.iWidth = VsFrameWidth - 1
            'Convert the image rectangle
            VsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CamImageToTool, rectST, fullImage)

            ' Each Arithmetic call writes its result back into the flat-field image itself, so
            ' every step works on the output of the step before it.
            Dim arOP As New ObmeRel.Arithmetic(vsCamFlatField.oCamImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oCamImage)
            arOP.dCenterB(0) = rectST.dCenter(0)
            arOP.dCenterB(1) = rectST.dCenter(1)
            ' Failure is only printed to the console, and the method continues with the flat field
            ' in whatever state the operation left it.
            If arOP.DoIt() <> ObmeRel.Arithmetic.eRetCodes.Success Then
                Console.WriteLine("Arithmetic failed")
                Console.WriteLine(arOP.ErrorString())
            End If
            ' For colour cameras the same subtraction is repeated on the red, green and blue
            ' planes, using the one single-plane blank image. Their return codes are not checked.
            If IsCameraColor(VsCamI) Then
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oRedImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oRedImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oGreenImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oGreenImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oBlueImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oBlueImage)
                arOP.DoIt()
            End If

            ''Retrieve the Min-Val
            Dim cntP As New ObmeRel.CountPixels(vsCamFlatField.oCamImage, ObmeRel.CountPixels.Mode.LookUpTable, 7, rectST, 0)
            ' iMinPixelVal is taken from the combined image only, and the per-channel planes are
            ' shifted by that same value.
            Dim retCode As Integer = cntP.DoIt()
            Dim vValue As Integer = cntP.iMinPixelVal
            'Mod to avoid flatfield max of zero problem 11/01/2006
            '4.Fill a blank image with the value of the lowest pixel.
            blankImage.Fill(vValue) 'fill returns void naturally, you will not get a return value, it only fills the image with 'vValue'

            '5.Subtract blank image unit from each pixel of (flat - dark).
            arOP = New ObmeRel.Arithmetic(vsCamFlatField.oCamImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oCamImage)
            ' After this subtraction the minimum pixel is zero. For example, if the lowest value
            ' left after step 2 was 20, the blank is filled with 20 and that pixel becomes 0.
            arOP.DoIt()
            If IsCameraColor(VsCamI) Then
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oRedImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oRedImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oGreenImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oGreenImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(vsCamFlatField.oBlueImage, blankImage.oCamImage, rectST, ObmeRel.Arithmetic.Operation.subtraction, vsCamFlatField.oBlueImage)
                arOP.DoIt()
            End If
            '6.Now the CamImage 4 is at the desired flat field.
            'The next picture taken is combined with this to yield the mosaic effect.

            'Dispose
            blankImage.Dispose()
            ' Disposes the Arithmetic object created last, along with the blank image.
            arOP.Dispose()
        End Sub

        ''' <summary>
        ''' Adds the stored flat field pixel by pixel onto the live camera image over the full
        ''' frame. The result is written back into VsCamI, so each call changes that image in place.
        ''' </summary>
        Private Sub applyFlatField()
            'Note that at this point, the flat field should have alread been made.
            '1.Define the full image region.
            '2.Add the flat-field CamImage to the current image.
            Dim rectST As New ObmeRel.vbVsToolRect
            ' The region is rebuilt the same way as in makeFlatField, so both methods cover the
            ' same full-frame area in tool coordinates.
            rectST.dCenter = New Double(1) {}
            'Define the full image
            Dim fullImage As New ObmeRel.vbVsImRect
            fullImage.iX = 0
            fullImage.iY = 0
            fullImage.iHeight = VsFrameHeight - 1
            fullImage.iWidth = VsFrameWidth - 1
            'Convert the image rectangle
            VsCamI.ConvertRect(ObmeRel.CamImage.ConvType.CamImageToTool, rectST, fullImage)
            ''Declare, initialize, and action that ARITHMETIC
            Dim arOP As New ObmeRel.Arithmetic(VsCamI.oCamImage, vsCamFlatField.oCamImage, rectST, ObmeRel.Arithmetic.Operation.addition, VsCamI.oCamImage)
            ' The second operand's centre is aligned with the region centre, matching the
            ' alignment used when the flat field was built.
            arOP.dCenterB(0) = rectST.dCenter(0)
            arOP.dCenterB(1) = rectST.dCenter(1)
            ' A failed addition is only printed, and for colour cameras the per-channel additions
            ' still run afterwards.
            If arOP.DoIt() <> ObmeRel.Arithmetic.eRetCodes.Success Then
                Console.WriteLine("Arithmetic failed")
                Console.WriteLine(arOP.ErrorString())
            End If

            ' Each colour plane of the live image gets the matching plane of the flat field. This
            ' needs vsCamFlatField to have been created with three planes, as the constructor does
            ' for colour cameras.
            If IsCameraColor(VsCamI) Then
                arOP = New ObmeRel.Arithmetic(VsCamI.oRedImage, vsCamFlatField.oRedImage, rectST, ObmeRel.Arithmetic.Operation.addition, VsCamI.oRedImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(VsCamI.oGreenImage, vsCamFlatField.oGreenImage, rectST, ObmeRel.Arithmetic.Operation.addition, VsCamI.oGreenImage)
                arOP.DoIt()
                arOP = New ObmeRel.Arithmetic(VsCamI.oBlueImage, vsCamFlatField.oBlueImage, rectST, ObmeRel.Arithmetic.Operation.addition, VsCamI.oBlueImage)
                arOP.DoIt()
            End If
            ' Only the last Arithmetic object created here is disposed.
            arOP.Dispose()
        End Sub
#End Region

    End Class
End Class
