' Holds the application-wide vision state (current camera image, per-camera buffers and
' calibrations, tool and process lists, display scale) and the helpers that work on it:
' conversions between window pixels, image pixels and tool units, handle and result drawing,
' camera-map loading and hardware checks, and SOAP saving and loading of projects, templates and
' calibrations. Most routines read vsCamI and vsFrameScale, so SelectCamera or SelectBuffer must
' point vsCamI at the right buffer before any converting, drawing or robot calibration building.
' Camera maps flow from file into vsUsbCamera or vsCamInfo, are reconciled against the cameras the
' environment reports, and are pushed back with EnvironInfo.Set. Most loaders report failure
' through return values, Stt flags or message boxes rather than exceptions; LoadOldProject
' rethrows only for remote callers.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO
Imports System.Math
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface

Module VsGlobal

    ''' <summary>
    ''' Upper bound of vsCamInfo as declared, so the array starts with 25 slots, 0 to 24;
    ''' InitCameraMap and the GigE branch of LoadCameraMap loop up to this bound.
    ''' </summary>
    Public Const vsMaxCamera As Integer = 24
    Public Const vsMaxActive As Integer = 6
    ''' <summary>
    ''' Project version text; LoadProjectVersion overwrites it from the version file and
    ''' SaveProjectVersion writes it back, substituting a default text when it is empty.
    ''' </summary>
    Public vsVersion As String = "1.0.0"
    Public vsVersionInfo As String = ""
    Public vsVersionLastUpdated As String = ""
    Public vsProcessIsRunning As Boolean = False
    Public vsMotionInfo As String
    Public vsFrameWidthArr() As Integer
    Public vsFrameHeightArr() As Integer

    ''' <summary>
    ''' Process whose tools UpdateVisionProcessDisplay draws in run mode; while it is Nothing that
    ''' routine does nothing.
    ''' </summary>
    Public vsCurrentProcess As VsProcess

    ''' <summary>
    ''' Tool under edit; VsSetFinderMode and UpdateVisionToolDisplay return at once while it is
    ''' Nothing.
    ''' </summary>
    Public vsCurrentTool As IVisionTool
    Public vsObjectSelected As vsShapeType
    ''' <summary>
    ''' Full-frame size in image pixels; CopyLayerToMonochrome and CopyBuffer build their copy
    ''' rectangle from it, so it has to match the frame of the image being copied.
    ''' </summary>
    Public vsFrameWidth As Integer
    Public vsFrameHeight As Integer
    Public vsVisionWindowForm As Windows.Forms.Form
    ''' <summary>
    ''' All vision tools of the project; GetVisionToolRef, VsCheckForToolType and SetZoomFactor scan
    ''' it in list order, so the first match in this order wins.
    ''' </summary>
    Public vsToolList As New ArrayList()
    ''' <summary>
    ''' All processes of the project, searched by name without regard to case in GetProcessRef.
    ''' </summary>
    Public vsProcessList As New ArrayList()
    ''' <summary>
    ''' Vision environment used to display images and to create the EnvironInfo objects through
    ''' which camera settings are inquired and set.
    ''' </summary>
    Public vsEnv As VisionEnviron
    Public vsCamMask As CamImage
    ''' <summary>
    ''' Currently selected camera image, set by SelectCamera and cleared on an illegal selection;
    ''' nearly every conversion and drawing helper in this module reads it, so it decides which
    ''' camera's calibration turns pixels into tool units.
    ''' </summary>
    Public vsCamI As CamImage
    Public vsGraphics As Graphics
    Public vsToolBusy As Boolean = False
    Public vsToolAbort As Boolean = False
    Public vsPixelCount As Integer = 0
    Public vscamimage(1) As CamImage
    Public vsProcessOverlayFlag As Boolean = False
    Public vsProcessOverlayName As String = ""
    Public vsProcessLastName As String = ""
    Public vsNoPaintRefresh As Boolean = True
    ''' <summary>
    ''' Display names indexed by ToolType value and filled by InitVsGlobal; vsGetPropertyName reads
    ''' it, so InitVsGlobal must have run before any property name is built.
    ''' </summary>
    Public VsToolTypeDescription() As String
    Public VsToolHelpLink() As String
    ''' <summary>
    ''' Tools drawn in edit mode by UpdateVisionToolDisplay; VsSetFinderMode treats entry 0 as the
    ''' Finder under edit.
    ''' </summary>
    Public vsCurrentDisplayList As New ArrayList
    ''' <summary>
    ''' Window pixels per image pixel. Window-to-image conversions divide by it and image-to-window
    ''' conversions multiply by it: at 2.0 a 640-pixel-wide frame spans 1280 window pixels.
    ''' </summary>
    Public vsFrameScale As Double = 1.0#
    ''' <summary>
    ''' Zoom factor that SetZoomFactor passes to the window; that routine reads it from here rather
    ''' than from its own argument.
    ''' </summary>
    Public vsZoomFactor As Single = 1.0
    Public vsZoomLock As Boolean = False
    Public vsCurrentXoffset As Double = 0
    Public vsCurrentYoffset As Double = 0
    Public vsCurrentHeight As Double = 0
    Public vsCurrentWidth As Double = 0
    Public vsCurrentAngleOffset As Double = 0
    Public vsCurrentToolUpdate As Boolean = False
    Public vsCurrentToolExecute As Boolean = False
    Public vsCurrentToolBusy As Boolean = False
    Public vsCurrentToolRefresh As Boolean = False
    ''' <summary>
    ''' Calibration file name for each camera 0 to 6; VsResetCalibration stores an empty string and
    ''' the calibration loaders store the name they used.
    ''' </summary>
    Public vsCurrentCalFile(6) As String
    Public vsSelectedRelChanged As Boolean = False
    Public vsFinderStateChanged As Boolean = False
    Public vsIsFinderWizard As Boolean = False
    Public vsInsertTemplate As Boolean = False
    ''' <summary>
    ''' Handle edge length in window pixels; getHandleSize turns it into tool units for the current
    ''' camera and scale.
    ''' </summary>
    Public HandleSize As Double = 7
    Public HandleColor As System.Drawing.Color = Drawing.Color.LightGreen

    '----------------[ Support multiple cameras ]--------------
    Public vsEnvInit As Boolean = False
    ''' <summary>
    ''' One image per camera number 0 to 6; SelectCamera accepts only indices inside this array and
    ''' points vsCamI at the chosen entry.
    ''' </summary>
    Public vsCamBuffer(6) As CamImage
    Public vsCamBufferLast(6) As CamImage
    Public vsIsColor(6) As Boolean
    ''' <summary>
    ''' Written to the environment by vsSetColorDisplayMode through CInt, which gives -1 for True
    ''' and 0 for False.
    ''' </summary>
    Public vsIsColorDisplayMode As Boolean = True
    ''' <summary>
    ''' Per-slot camera map. Its size changes at run time: LoadCameraMap re-dimensions it to slots 0
    ''' to 6 for the two USB camera types and grows it again to vsMaxCamera for GigE, and
    ''' GenieLoadMap replaces it with whatever array the map file holds.
    ''' </summary>
    Public vsCamInfo(vsMaxCamera) As CameraInfo
    ''' <summary>
    ''' Per-camera binning wish that SetCameraBinMode applies to the selected image.
    ''' </summary>
    Public vsCamBin(6) As Boolean
    ''' <summary>
    ''' Map of USB cameras for the DirectShow-camera type and the UEyeCameras type; LoadCameraMap
    ''' replaces it with the deserialized file, DsAutoMap and UeyeAutoMap fill it from detected
    ''' cameras, and SaveCameraMap writes it.
    ''' </summary>
    Public vsUsbCamera As New VsDirectShowCameras
    '----------------------------------------------------------
    Public vsCamNum As Integer = 1
    Public vsOnPaintBusy As Boolean = False
    ''' <summary>
    ''' Per-camera robot calibration points, next to the matching computed RobotVisionCalib and the
    ''' calibration kind in VsCalType; the calibration loaders and VsResetCalibration update the
    ''' three together for one camera.
    ''' </summary>
    Public vsRobTransI(6) As RobotTranslation
    Public vsRobotCalibI(6) As ObmeRel.RobotVisionCalib
    Public VsCalType(6) As VsCalTypes
    ''' <summary>
    ''' When GraphicOff, the result drawing routines skip drawing in run mode but still mark the
    ''' draw complete; in edit mode they do not test it.
    ''' </summary>
    Public vsGraphicOverlay As GraphicMode = GraphicMode.GraphicOn
    Public vsToolOverlay As GraphicMode = GraphicMode.GraphicOn
    Public tFileIO As New LoadStoreImage

    Public vsUsbHardwareChanged As Boolean = False

    Public vsCommCounter As Integer = 0

    Public isFirstMaximize As Boolean = False

    Public vsAutoLive As Boolean = False

    ' this function calculates percentage accuracy between the original dimension with the current dimension
    Public Function ComputePercentageAccuracy(ByVal Original As Single, ByVal Current As Single) As Single
        Dim Percent As Single

        ' Relative error as a percentage taken from 100: Original 50 and Current 45 give 100 -
        ' 5/50*100 = 90. An error above 100 % would go negative and is clamped to 0, as is
        ' Original 0 with a nonzero Current, whose Single division yields infinity.
        Percent = 100.0 - Abs(Original - Current) / Original * 100.0
        If (Percent < 0.0) Then Percent = 0.0

        Return Percent
    End Function
    ''' <summary>
    ''' Copies one colour plane of vsCamI over the whole frame into its main image and displays it,
    ''' returning the copy's result flags. For Monochrome or any other value no Copy is made, 0 is
    ''' returned, and the current main image is still displayed. The frame rectangle is built in
    ''' image pixels from vsFrameWidth and vsFrameHeight and converted to a tool rectangle because
    ''' Copy takes tool coordinates.
    ''' </summary>
    Public Function CopyLayerToMonochrome(ByVal Layer As LayerType) As Integer
        'Copy RED Layer into Output image defined as Mono
        Dim FlagReturn As Integer = 0
        Dim rc As Integer
        Dim imrect As New vbVsImRect
        Dim torect As New vbVsToolRect
        ' dCenter has to be allocated as a two-element array before ConvertRect writes the centre
        ' into it; each conversion helper in this module allocates it the same way.
        torect.dCenter = New Double(1) {}
        imrect.iX = 0 : imrect.iY = 0
        imrect.iHeight = vsFrameHeight : imrect.iWidth = vsFrameWidth
        vsCamI.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, imrect)
        Dim copyobject As Copy = Nothing
        Select Case Layer
            Case LayerType.Blue
                ' Each colour case copies its plane into vsCamI.oCamImage, overwriting the image
                ' that is displayed afterwards.
                copyobject = New Copy(vsCamI.oBlueImage, -1, torect, 0, vsCamI.oCamImage)
            Case LayerType.Green
                copyobject = New Copy(vsCamI.oGreenImage, -1, torect, 0, vsCamI.oCamImage)
            Case LayerType.Monochrome

            Case LayerType.Red
                copyobject = New Copy(vsCamI.oRedImage, -1, torect, 0, vsCamI.oCamImage)
            Case Else

        End Select
        ' Only a created Copy is run; the result flags are read from it before Dispose.
        If (Not copyobject Is Nothing) Then
            rc = copyobject.DoIt()
            FlagReturn = copyobject.iResultFlags
            copyobject.Dispose()
        End If

        'Display Monochrome 
        rc = vsEnv.Display(vsCamI.oCamImage, 0, -1)
        Return FlagReturn
    End Function
    ''' <summary>
    ''' Copies the whole main image of inputCam into outputCam, using a full-frame rectangle sized
    ''' from vsFrameWidth and vsFrameHeight and converted through inputCam's calibration, and
    ''' returns the copy's result flags.
    ''' </summary>
    Public Function CopyBuffer(ByVal inputCam As CamImage, ByVal outputCam As CamImage) As Integer
        Dim FlagReturn As Integer = 0
        Dim imrect As New vbVsImRect
        Dim torect As New vbVsToolRect
        torect.dCenter = New Double(1) {}
        imrect.iX = 0 : imrect.iY = 0
        imrect.iHeight = vsFrameHeight : imrect.iWidth = vsFrameWidth

        inputCam.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, imrect)

        Dim copyobject As Copy = New Copy(inputCam.oCamImage, -1, torect, 0, outputCam.oCamImage)

        copyobject.DoIt()
        copyobject.Dispose()
        FlagReturn = copyobject.iResultFlags
        Return FlagReturn
    End Function
    ''' <summary>
    ''' Inquires the image information and reports colour whenever yColorImage is nonzero.
    ''' </summary>
    Public Function IsCameraColor(ByVal vsCam As CamImage) As Boolean
        Dim camInfo As New CamImage.CamImageInfo(vsCam.oCamImage)
        camInfo.Inq()
        If (camInfo.yColorImage <> 0) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Writes vsIsColorDisplayMode into the environment's colour display setting and redisplays
    ''' vsCamI, then disables in the environment every GigE camera whose MAC matches a vsCamInfo
    ''' entry at index 7 or above, showing an error box for each release the environment rejects.
    ''' Entries 0 to 6, the slots the camera map loaders fill, are not touched.
    ''' </summary>
    Public Sub vsSetColorDisplayMode()
        Dim vsTempEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
        Dim rc As Integer = vsTempEnvInfo.Inq
        ' Inq loads the current settings into the info object first, so the colour flag is the
        ' only field changed when Set writes it back.
        vsTempEnvInfo.yDisplayColorImages = CInt(vsIsColorDisplayMode)
        vsTempEnvInfo.Set()
        Dim rcDisplay As Integer = vsEnv.Display(vsCamI.oCamImage, -1, -1)
        Dim err As String

        ' Starting at 7 skips the mapped slots; when LoadCameraMap has cut vsCamInfo down to 0 to
        ' 6 the loop runs zero times.
        For ix As Integer = 7 To vsCamInfo.Length - 1
            If (vsCamInfo(ix).MacAddress.Length > 0) Then
                For i As Integer = 0 To vsTempEnvInfo.GenieCameras.Length - 1
                    ' MAC names are compared without regard to case, and Exit For stops after the
                    ' first matching environment camera.
                    If (vsCamInfo(ix).MacAddress.ToLower = vsTempEnvInfo.GenieCameras(i).MACname.ToLower) Then


                        vsTempEnvInfo.GenieCameras(i).yEnabled = 0
                        rc = vsTempEnvInfo.Set()

                        If (rc <> 0) Then
                            err = "Could Not Release Camera: "
                            err += vsCamInfo(ix).MacAddress
                            MessageBox.Show(err, "Error Releasing Camera", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Counterpart of vsSetColorDisplayMode that forces monochrome display and redisplays vsCamI
    ''' without changing any camera's enabled state.
    ''' </summary>
    Public Sub VsSetMonoDisplay()
        Dim vsTempEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
        Dim rc As Integer = vsTempEnvInfo.Inq
        vsTempEnvInfo.yDisplayColorImages = 0
        vsTempEnvInfo.Set()
        Dim rcDisplay As Integer = vsEnv.Display(vsCamI.oCamImage, -1, -1)

    End Sub
    ''' <summary>
    ''' Clears calibration for one camera: runs Calibrate on that camera's buffer, replaces its
    ''' robot points with a zeroed RobotTranslation, rebuilds the RobotVisionCalib from them, blanks
    ''' the file name and sets the kind to VsNone. SetRobotTranslationMatrix builds against vsCamI
    ''' rather than cameraNum's buffer, so the rebuilt object belongs to whichever camera is
    ''' selected at call time.
    ''' </summary>
    Public Sub VsResetCalibration(ByVal cameraNum As Integer)
        'clears current calibration in camera

        Dim vsCalibrate As New Calibrate(vsCamBuffer(cameraNum).oCamImage, 0)

        vsCalibrate.DoIt()

        ' A new RobotTranslation holds all-zero points, so the rebuilt RobotVisionCalib is
        ' computed from zero points.
        vsRobTransI(cameraNum) = New RobotTranslation

        vsRobotCalibI(cameraNum) = SetRobotTranslationMatrix(vsRobTransI(cameraNum))
        vsCurrentCalFile(cameraNum) = "" 'reset to no calibration

        VsCalType(cameraNum) = VsCalTypes.VsNone

    End Sub
    Public Sub InitVsZoom()



    End Sub
    ''' <summary>
    ''' Drops the last path element and rejoins the rest with backslashes: C:/jobs/cell.pvp becomes
    ''' C:\jobs\ and a bare cell.pvp gives an empty string. A trailing separator makes an empty last
    ''' element, so C:\jobs\ comes back unchanged.
    ''' </summary>
    Public Function GetPathFromFile(ByVal FileWithPath As String) As String
        Dim tString As String = FileWithPath
        Dim strArr() As String
        Dim delim() As Char = {"\"c, "/"c}
        Dim admin As String
        Dim count As Integer

        strArr = tString.Split(delim)

        admin = ""
        For count = 0 To strArr.Length - 2
            admin = admin & strArr(count) & "\"
        Next

        Return admin

    End Function
    ''' <summary>
    ''' Returns the file name up to its first dot after dropping any folders: C:\jobs\cell.v2.pvp
    ''' gives cell, a name without a dot comes back whole, and a name starting with a dot gives an
    ''' empty string.
    ''' </summary>
    Public Function GetProjectPrefixFromFile(ByVal FileWithPath As String) As String
        Dim tString As String = FileWithPath
        Dim strArr() As String
        Dim delim() As Char = {"\"c, "/"c}
        Dim admin As String

        strArr = tString.Split(delim)

        admin = ""
        Dim NameWithExtension As String = strArr(strArr.Length - 1)

        delim = New Char(0) {}
        delim(0) = "."c

        strArr = NameWithExtension.Split(delim)


        Return strArr(0)

    End Function
    ''' <summary>
    ''' Returns a new array with upper bounds newW and newH, so newW+1 by newH+1 elements, holding
    ''' the overlapping corner of Arr; cells beyond Arr stay 0. For Arr bounds (3, 2) with newW 1
    ''' and newH 5 the result is 2 by 6 with x 0 to 1 and y 0 to 2 copied. Any exception is
    ''' swallowed and the partly filled array returned; Arr is not written despite ByRef.
    ''' </summary>
    Public Function ResizeByteArray(ByRef Arr(,) As Byte, ByVal newW As Integer, ByVal newH As Integer) As Byte(,)
        Dim tmpArr(newW, newH) As Byte

        Try

            For x As Integer = 0 To Arr.GetLength(0) - 1
                ' Both tests compare an index with an upper bound, hence >= rather than >.
                If (newW >= x) Then
                    For y As Integer = 0 To Arr.GetLength(1) - 1
                        If (newH >= y) Then
                            tmpArr(x, y) = Arr(x, y)
                        End If
                    Next
                End If

            Next


        Catch ex As Exception

        End Try

        Return tmpArr
    End Function
    ''' <summary>
    ''' Fills the description and help-page tables indexed by ToolType value. Both arrays get
    ''' VsAreaOfInterest as their upper bound, so any ToolType value above it has no slot; an index
    ''' in range that is not assigned below stays Nothing, which vsGetPropertyName would join as
    ''' empty text.
    ''' </summary>
    Public Sub InitVsGlobal()

        'Initialize Appropriate strings according to Tool Enumeration Value

        '------------------------------------------------------------------
        '
        '             Help page described by string given the Tool Type
        '
        '       Tool String index follows ToolType (An Enumeration)
        '       EXAMPLE:
        '               VsToolTypeDescription(ToolType.VsClearGrip) = "CLEAR GRIP"
        '
        '------------------------------------------------------------------
        ReDim VsToolTypeDescription(ToolType.VsAreaOfInterest)
        ReDim VsToolHelpLink(ToolType.VsAreaOfInterest)

        VsToolTypeDescription(ToolType.VsAcquisition) = "Acquisition"
        VsToolHelpLink(ToolType.VsAcquisition) = "ObmeRel/Vision_Toolkit/acquire.htm"

        VsToolTypeDescription(ToolType.VsFinder) = "Finder"
        VsToolHelpLink(ToolType.VsFinder) = "ObmeRel/Vision_Toolkit/finder.htm"

        ' Finder and Finder Template share one help page, as do the two pixel window types.
        VsToolTypeDescription(ToolType.VsFinderTemplate) = "Finder Template"
        VsToolHelpLink(ToolType.VsFinderTemplate) = "ObmeRel/Vision_Toolkit/finder.htm"

        VsToolTypeDescription(ToolType.VsBlobFinder) = "Connectivity"
        VsToolHelpLink(ToolType.VsBlobFinder) = "ObmeRel/Vision_Toolkit/connectivity.htm"

        VsToolTypeDescription(ToolType.VsLineFitter) = "Line Fitter"
        VsToolHelpLink(ToolType.VsLineFitter) = "ObmeRel/Vision_Toolkit/line_fitter.htm"

        VsToolTypeDescription(ToolType.VsEdgelocator) = "Edge Locator"
        VsToolHelpLink(ToolType.VsEdgelocator) = "ObmeRel/Vision_Toolkit/edge_locator.htm"

        VsToolTypeDescription(ToolType.VsArcFitter) = "Arc Fitter"
        VsToolHelpLink(ToolType.VsArcFitter) = "ObmeRel/Vision_Toolkit/arc_fitter.htm"

        VsToolTypeDescription(ToolType.VsPixelWindow) = "Pixel Window"
        VsToolHelpLink(ToolType.VsPixelWindow) = "ObmeRel/Vision_Toolkit/pixel_window.htm"

        VsToolTypeDescription(ToolType.VsProcess) = "Process"
        VsToolHelpLink(ToolType.VsProcess) = "ObmeRel/PV_User_Interface/pv_proc_mgr.htm"

        VsToolTypeDescription(ToolType.vsToolFilter) = "Tool Filter"
        VsToolHelpLink(ToolType.vsToolFilter) = "ObmeRel/Vision_Toolkit/tool_filter.htm"

        VsToolTypeDescription(ToolType.VsComputedLine) = "Point-Point Line"
        VsToolHelpLink(ToolType.VsComputedLine) = "ObmeRel/Vision_Toolkit/twopoints.htm"

        VsToolTypeDescription(ToolType.VsLineLineFrame) = "Line-Line Frame"
        VsToolHelpLink(ToolType.VsLineLineFrame) = "ObmeRel/Vision_Toolkit/lineandline.htm"

        VsToolTypeDescription(ToolType.VsPointLineFrame) = "Point-Line Frame"
        VsToolHelpLink(ToolType.VsPointLineFrame) = "ObmeRel/Vision_Toolkit/pointandline.htm"

        VsToolTypeDescription(ToolType.VsClearGrip) = "Clear Grip"
        VsToolHelpLink(ToolType.VsClearGrip) = "ObmeRel/Vision_Toolkit/clear_grip.htm"

        VsToolTypeDescription(ToolType.VsFixedFrame) = "Fixed Frame"
        VsToolHelpLink(ToolType.VsFixedFrame) = "ObmeRel/Vision_Toolkit/fixed_frame.htm"

        VsToolTypeDescription(ToolType.VsSensor) = "Sensor Window"
        VsToolHelpLink(ToolType.VsSensor) = "ObmeRel/Vision_Toolkit/sensor_tool.htm"

        VsToolTypeDescription(ToolType.VsPixelWindowColor) = "Color Pixel Window"
        VsToolHelpLink(ToolType.VsPixelWindowColor) = "ObmeRel/Vision_Toolkit/pixel_window.htm"

        VsToolTypeDescription(ToolType.VsInsFrame) = "Inspect Frame"
        VsToolHelpLink(ToolType.VsInsFrame) = "ObmeRel/Vision_Toolkit/inspect_frame.htm"

        VsToolTypeDescription(ToolType.VsInsRegion) = "Inspect Region"
        VsToolHelpLink(ToolType.VsInsRegion) = "ObmeRel/Vision_Toolkit/inspect_region.htm"

        VsToolTypeDescription(ToolType.VsFindPoint) = "Find Point"
        VsToolHelpLink(ToolType.VsFindPoint) = "ObmeRel/Vision_Toolkit/find_point.htm"

        VsToolTypeDescription(ToolType.VsFindCenterLine) = "Find CenterLine"
        VsToolHelpLink(ToolType.VsFindCenterLine) = "ObmeRel/Vision_Toolkit/find_centerline.htm"

        VsToolTypeDescription(ToolType.VsImageProcess) = "Image Process"
        VsToolHelpLink(ToolType.VsImageProcess) = "ObmeRel/Vision_Toolkit/image_process.htm"

        VsToolTypeDescription(ToolType.VsText) = "Text Label"
        VsToolHelpLink(ToolType.VsText) = "ObmeRel/Vision_Toolkit/text_label.htm"

        VsToolTypeDescription(ToolType.VsInspectList) = "Inspect List"
        VsToolHelpLink(ToolType.VsInspectList) = "ObmeRel/Vision_Toolkit/inspect_list.htm"

        VsToolTypeDescription(ToolType.VsBarcodeReader) = "Barcode Reader"
        VsToolHelpLink(ToolType.VsBarcodeReader) = "ObmeRel/Vision_Toolkit/barcode_reader.htm"

        VsToolTypeDescription(ToolType.VsLightRecorder) = "Light Recorder"
        VsToolHelpLink(ToolType.VsLightRecorder) = "ObmeRel/Vision_Toolkit/light_record.htm"

        VsToolTypeDescription(ToolType.VsAreaOfInterest) = "Area Of Interest"
        VsToolHelpLink(ToolType.VsAreaOfInterest) = "ObmeRel/Vision_Toolkit/area_of_interest.htm"
    End Sub

    ' Checks if a tool with given type exists in vsToolList
    Public Function VsCheckForToolType(ByVal toolType As ToolType) As Boolean

        ' Look for given type in vision tool list
        For Each tool As IVisionTool In vsToolList
            ' Linear scan that ends at the first tool of a matching type, so the answer says
            ' nothing about how many such tools exist.
            If (tool.Type = toolType) Then
                Return True
            End If
        Next tool

        ' Nothing found
        Return False
    End Function

    ' Returns the handle size in millimeters for the current camera and zoom
    Public Function getHandleSize() As Double
        Dim mmPoint(1) As Double
        Dim mmPerPix(1) As Double
        Dim retryCount As Integer = 0

        ' MMPerPixel is asked at an almost-zero point; the query runs at most five times in all
        ' while it reports under 0.00001 mm per pixel, letting pending window messages run between
        ' tries. After the fifth failure the tiny value is logged and used anyway.
        Do
            mmPoint(0) = 1.0E-20
            mmPoint(1) = 1.0E-20
            vsCamI.MMPerPixel(mmPoint, mmPerPix)
            mmPerPix(1) += 1.0
            If Not (mmPerPix(0) < 0.00001) Then
                Exit Do
            End If

            retryCount += 1
            If (retryCount >= 5) Then
                Logging.LogFile.WriteLine("failed handle size")
                Logging.LogFile.WriteLine("mmPerPix = " & CStr(mmPerPix(0)))
                Exit Do
            End If
            Application.DoEvents()
        Loop

        ' Handle size in window pixels becomes tool units: 7 px times 0.1 mm per pixel divided by
        ' frame scale 2 gives 0.35 mm, since one window pixel covers 1/vsFrameScale image pixels.
        Return HandleSize * mmPerPix(0) / vsFrameScale
    End Function

    ' Returns true if the given tool or any tool it is relative to has the given name and type
    Public Function vsCheckCircularLink(ByRef vsTool As IVisionTool, ByVal toolName As String, ByVal toolType As Integer) As Boolean
        ' Depth-first walk from vsTool through RelateiveToolList: returns True as soon as the tool
        ' itself, or any tool it depends on directly or through a chain, has both the given name
        ' and the given type. The name test uses the = operator, unlike the lower-cased comparison
        ' in GetVisionToolRef.
        If (vsTool.Name = toolName And vsTool.Type = toolType) Then
            Return True
        End If

        For Each relTool As IVisionTool In vsTool.RelateiveToolList
            If (vsCheckCircularLink(relTool, toolName, toolType)) Then
                Return True
            End If
        Next relTool

        Return False
    End Function

    ' Returns the display name "Name (Tool Type)" of a tool
    Public Function vsGetPropertyName(ByVal vsTool As IVisionTool) As String
        ' Builds text such as Blob1 (Connectivity) from the tool name and its InitVsGlobal
        ' description; vsGetNameFromProperty takes it apart again.
        Return vsTool.Name & " (" & VsToolTypeDescription(vsTool.Type) & ")"
    End Function

    ' Returns the tool name from a display name "Name (Tool Type)"
    Public Function vsGetNameFromProperty(ByVal vsPropertyName As String) As String
        Dim tString As String = vsPropertyName
        Dim strArr() As String
        Dim delim() As Char = New Char(0) {}

        delim(0) = "("c
        strArr = tString.Split(delim)

        ' Keeps everything before the first '(' with trailing spaces removed, so Blob1
        ' (Connectivity) gives Blob1; a tool name that itself contains '(' is cut at that point.
        Return strArr(0).TrimEnd()
    End Function


    ''' <summary>
    ''' Draws every tool of the current process in run mode, in list order. The first Nothing entry
    ''' ends the whole routine, so tools listed after it are not drawn.
    ''' </summary>
    Public Sub UpdateVisionProcessDisplay()
        ' Check for NULL vsCurrentProcess
        If (vsCurrentProcess Is Nothing) Then
            Return
        End If

        If (vsCurrentProcess.VisionToolList IsNot Nothing) Then
            Dim vTool As IVisionTool

            ' Update display for all tools in the display list
            For Each vTool In vsCurrentProcess.VisionToolList
                ' Exit if tool was not created
                If (vTool Is Nothing) Then
                    Return
                End If

                vTool.Draw(OperationMode.VsRunMode, False)
            Next
        End If
    End Sub

    ' Redraws tool in vsCurrentDisplayList
    Public Sub UpdateVisionToolDisplay()
        ' Edit-mode counterpart of UpdateVisionProcessDisplay over vsCurrentDisplayList; it runs
        ' only while vsCurrentTool is set even though it draws the display list, and the first
        ' Nothing entry ends it.
        Dim vTool As IVisionTool

        ' Check for NULL vsCurrentTool
        If (vsCurrentTool Is Nothing) Then
            Return
        End If

        ' Check for NULL vsCurrentDisplayList
        If (vsCurrentDisplayList Is Nothing) Then
            Return
        End If

        ' Update display for all tools in the display list
        For Each vTool In vsCurrentDisplayList
            ' Exit if tool was not created
            If (vTool Is Nothing) Then
                Return
            End If

            vTool.Draw(OperationMode.VsEditMode, False)
        Next
    End Sub

    ' Returns coordinates (After transformation to tool coordinates)
    ' for point given on clients window
    Public Function PCtoVision(ByVal winX As Integer, ByVal winy As Integer) As PointF
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        ' Window pixels become image pixels by dividing by vsFrameScale and rounding with CInt,
        ' which rounds halves to even: at scale 2, window x 301 gives 150.5 and so 150. A
        ' zero-size rectangle is converted, so its tool-space centre is the converted point.
        fromrect.iX = CInt(winX / vsFrameScale)
        fromrect.iY = CInt(winy / vsFrameScale)
        fromrect.iHeight = 0 : fromrect.iWidth = 0

        vsCamI.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, fromrect)

        Return New PointF() With {.X = CSng(torect.dCenter(0)), .Y = CSng(torect.dCenter(1))}

    End Function

    ''' <summary>
    ''' Same computation as PCtoVision, including the integer rounding of the image pixel before
    ''' conversion.
    ''' </summary>
    Public Function PCtoVisionF(ByVal winX As Integer, ByVal winy As Integer) As PointF


        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        fromrect.iX = CInt(winX / vsFrameScale)
        fromrect.iY = CInt(winy / vsFrameScale)
        fromrect.iHeight = 0 : fromrect.iWidth = 0

        vsCamI.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, fromrect)

        Return New PointF() With {.X = CSng(torect.dCenter(0)), .Y = CSng(torect.dCenter(1))}


    End Function

    ' Converts rectangle values in client coordinates to
    ' Vision tool coordinates
    Public Function RectanglePCtoVis(ByVal Rect As Rectangle) As Rectangle
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        ' Scales the window rectangle into image pixels and converts it; the returned X and Y are
        ' the tool rectangle's centre, not its corner, with width and height in tool units, all
        ' rounded by CInt.
        fromrect.iX = CInt(Rect.X / vsFrameScale)
        fromrect.iY = CInt(Rect.Y / vsFrameScale)
        fromrect.iHeight = CInt(Rect.Height / vsFrameScale)
        fromrect.iWidth = CInt(Rect.Width / vsFrameScale)

        vsCamI.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, fromrect)

        Return New Rectangle() With {.X = CInt(torect.dCenter(0)), .Y = CInt(torect.dCenter(1)), _
                                     .Width = CInt(torect.dWidth), .Height = CInt(torect.dHeight)}

    End Function
    ''' <summary>
    ''' Like RectanglePCtoVis but the input is taken as already in image pixels, so vsFrameScale is
    ''' not applied.
    ''' </summary>
    Public Function RectanglePCtoVisIgnoreScale(ByVal Rect As Rectangle) As Rectangle
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        fromrect.iX = Rect.X
        fromrect.iY = Rect.Y
        fromrect.iHeight = Rect.Height
        fromrect.iWidth = Rect.Width

        vsCamI.ConvertRect(CamImage.ConvType.USER_TO_TOOL, torect, fromrect)

        Return New Rectangle() With {.X = CInt(torect.dCenter(0)), .Y = CInt(torect.dCenter(1)), _
                                     .Width = CInt(torect.dWidth), .Height = CInt(torect.dHeight)}

    End Function

    ' Vision to position on PixlCam client window
    Public Function VisionToPC(ByVal vsXpos As Double, ByVal vsYpos As Double, ByVal vsWidth As Double, ByVal vsHeight As Double) As PointF
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        torect.dCenter(0) = vsXpos : torect.dCenter(1) = vsYpos
        torect.dWidth = vsWidth : torect.dHeight = vsHeight

        ' ConvertRect fills fromrect with the image-pixel rectangle for the tool rectangle; only
        ' its X and Y are used here.
        vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, torect, fromrect)

        ' The position moves back one image pixel before scaling to the window: iX 101 at scale 2
        ' gives window x 200.
        Return New PointF() With {.X = CSng((fromrect.iX - 1) * vsFrameScale), _
                            .Y = CSng((fromrect.iY - 1) * vsFrameScale)}



    End Function
    ' Vision to position on PixlCam client window (point value)
    Public Function VisionToPCPoint(ByVal vsXpos As Double, ByVal vsYpos As Double, ByVal vsWidth As Double, ByVal vsHeight As Double) As Point
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        torect.dCenter(0) = vsXpos : torect.dCenter(1) = vsYpos
        torect.dWidth = vsWidth : torect.dHeight = vsHeight

        vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, torect, fromrect)

        ' Same as VisionToPC but rounded to whole window pixels with CInt.
        Return New Point() With {.X = CInt((fromrect.iX - 1) * vsFrameScale), _
                                 .Y = CInt((fromrect.iY - 1) * vsFrameScale)}


    End Function


    ' Returns true if (Layer) point is in (Layer) rectangle
    Public Function vsContains(ByVal VisPoint As PointF, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
        Dim LayerPoint As Point
        Dim LayerRect As New Rectangle()

        ' Rectangle and point go through the same tool-to-window path, so the test is made in
        ' window pixels; Rectangle.Contains excludes the right and bottom edges.
        LayerRect = RectangleVis2PC(X, Y, CType(Width, Double), CType(Height, Double))

        LayerPoint = VisionToPCPoint(VisPoint.X, VisPoint.Y, 0.0#, 0.0#)

        Return LayerRect.Contains(LayerPoint)
    End Function

    ' Vision to position on PixlCam client window (rectangle version)
    Public Function RectangleVis2PC(ByVal vsXpos As Double, ByVal vsYpos As Double, ByVal vsWidth As Double, ByVal vsHeight As Double) As Rectangle
        Dim pos As Point
        Dim winpos As Size
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        torect.dCenter(0) = vsXpos : torect.dCenter(1) = vsYpos
        torect.dWidth = vsWidth : torect.dHeight = vsHeight

        fromrect.iX = 123 : fromrect.iY = 456
        fromrect.iWidth = 789 : fromrect.iHeight = 101112
        ' Window rectangle from a tool rectangle: corner from (iX - 1, iY - 1) and size from
        ' iWidth and iHeight, all times vsFrameScale. For iX 11, iY 21 and size 10 by 5 at scale 2
        ' this gives corner (20, 40) and size 20 by 10. The handle drawing overloads that take
        ' GHandle objects place every handle through this routine.
        vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, torect, fromrect)

        pos = New Point()
        pos.X = CInt((fromrect.iX - 1) * vsFrameScale)
        pos.Y = CInt((fromrect.iY - 1) * vsFrameScale)

        winpos = New Size(CInt(fromrect.iWidth * vsFrameScale), CInt(fromrect.iHeight * vsFrameScale))

        Dim rval As New Rectangle(pos, winpos)

        Return rval

    End Function
    ''' <summary>
    ''' Variant whose corner is offset by +0.5 image pixel instead of -1: iX 11 at scale 2 gives
    ''' window x 23 rather than 20; the size is computed as in RectangleVis2PC.
    ''' </summary>
    Public Function RectangleVis2PCv2(ByVal vsXpos As Double, ByVal vsYpos As Double, ByVal vsWidth As Double, ByVal vsHeight As Double) As Rectangle
        Dim pos As Point
        Dim winpos As Size
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        torect.dCenter(0) = vsXpos : torect.dCenter(1) = vsYpos
        torect.dWidth = vsWidth : torect.dHeight = vsHeight

        vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, torect, fromrect)

        pos = New Point()
        pos.X = CInt((fromrect.iX + 0.5) * vsFrameScale)
        pos.Y = CInt((fromrect.iY + 0.5) * vsFrameScale)

        winpos = New Size(CInt(fromrect.iWidth * vsFrameScale), CInt(fromrect.iHeight * vsFrameScale))

        Dim rval As New Rectangle(pos, winpos)

        Return rval

    End Function

    ' Vision to position on PixlCam client window (rectangle version)
    Public Function RectangleVis2PCIgnoreScale(ByVal vsXpos As Double, ByVal vsYpos As Double, ByVal vsWidth As Double, ByVal vsHeight As Double) As Rectangle
        Dim pos As Point
        Dim winpos As Size
        Dim torect As New vbVsToolRect()
        Dim fromrect As New vbVsImRect()
        torect.dCenter = New Double(1) {}

        torect.dCenter(0) = vsXpos : torect.dCenter(1) = vsYpos
        torect.dWidth = vsWidth : torect.dHeight = vsHeight

        vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, torect, fromrect)

        ' The result stays in image pixels: corner (iX - 1, iY - 1) and the converted size,
        ' without vsFrameScale.
        pos = New Point()
        pos.X = fromrect.iX - 1
        pos.Y = fromrect.iY - 1

        winpos = New Size(fromrect.iWidth, fromrect.iHeight)

        Dim rval As New Rectangle(pos, winpos)

        Return rval

    End Function

    ' Retrieves reference to the associated visiontool given name
    ' and ToolType
    Public Function GetVisionToolRef(ByRef vsToolName As String, ByVal vsToolType As ToolType) As IVisionTool

        ' get vision tool list
        For Each tool As IVisionTool In vsToolList
            ' The type must match exactly while the name matches without regard to case; the first
            ' hit in vsToolList wins and Nothing means no tool qualifies. vsToolName is ByRef but
            ' not written.
            If (tool.Type = vsToolType AndAlso tool.Name.ToLower = vsToolName.ToLower) Then
                Return tool
            End If
        Next tool

        Return Nothing

    End Function

    ' Retrieves reference to the associated process given name
    Public Function GetProcessRef(ByRef vsProcessName As String) As VsProcess

        ' get process list
        For Each tmp As VsProcess In vsProcessList
            ' Name lookup without regard to case over vsProcessList, returning the first match or
            ' Nothing.
            If (tmp.ProcessName.ToLower = vsProcessName.ToLower) Then
                Return tmp
            End If
        Next tmp

        Return Nothing
    End Function

    ' SaveRobotCalibration - Saves three point robot calibration to file
    '   use standard serialized format
    Public Sub SaveRobotCalibration(ByVal CalObject As ToCam, ByVal FileName As String)

        ' Writes CalObject in SOAP form, replacing any existing file; LoadToCam reads this form
        ' back. Errors are shown in a message box rather than thrown.
        Try
            Dim CalStream As New FileStream(FileName, FileMode.Create)
            Dim binFormatter As New SoapFormatter()

            binFormatter.Serialize(CalStream, CalObject)
            CalStream.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Storing Robot Calibration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ' Attempt to Load a robot calibration with the CalFile option (CalFile is a full path)
    '   If CalFile is empty, will create a Windows File Load Dialog to open
    Public Function FileLoadRobotCalibration(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal Projectfile As String, ByVal CalFile As String, _
                                             ByVal Camera As Integer, ByVal AutoPrompt As Boolean, ByVal NoRobDataOK As Boolean, ByVal IsRemote As Boolean) As Integer
        ' Loads the camera calibration file for one camera and its companion .tmx robot data,
        ' returning the calibration loader's code; 0 comes back unchanged when CalFile is empty
        ' and AutoPrompt is off. With CalFile given, that file is loaded and the user may browse
        ' for another on failure; with CalFile empty and AutoPrompt set, a dialog picks the file.
        ' Robot points, computed calibration, file name and kind are updated for the camera, or
        ' cleared through VsResetCalibration.
        Dim OpenFile As New OpenFileDialog()
        Dim rc As Integer = 0
        Dim CalStt As Boolean


        Try
            If (CalFile.Length > 0) Then
                Dim cal As New CalibLoadStore
                Dim DatFile As String
                '
                'Test to see if its relative to working dir with NO path names
                '
                If (InStr(CalFile, ":") = 0 And InStr(1, CalFile, "/") <> 1 And InStr(1, CalFile, "\") <> 1) Then
                    If (InStr(1, CalFile, "/") = 0) And (InStr(1, CalFile, "\") = 0) Then
                        Dim projPath As String = getFileNamePath(Projectfile)

                        DatFile = projPath & CalFile
                    Else
                        DatFile = VsAppPath & CalFile
                    End If
                Else
                    DatFile = CalFile
                End If

                Dim fName As String = Nothing, ext As String = Nothing, path As String = Nothing
' Retry point: after the user browses to another file the load starts again here, so the loop ends
' only on success, on a refusal of the browse offer, or on a cancelled dialog.
TryCalibAgain:
                GetPathFileInfo(DatFile, path, fName, ext)
                ' The kind is cleared before loading, so a failed load leaves this camera marked
                ' uncalibrated.
                VsCalType(Camera) = VsCalTypes.VsNone
                If (Camera >= 0 And Camera <= vsCamBuffer.Length - 1) Then

                    ' LoadCalib writes the calibration into this camera's buffer image; a nonzero
                    ' code means it was not accepted, and cal.ErrorString supplies the prompt's
                    ' title.
                    rc = cal.LoadCalib(vsCamBuffer(Camera).oCamImage, DatFile)

                    ' If Calibration is not valid
                    If (rc <> 0 And Not IsRemote) Then
                        Dim msgStr As String = "The file: " & DatFile & " could not be loaded." + vbCrLf + vbCrLf
                        msgStr += "Would you like to browse and load the calibration file?"

                        ' Refusing the browse offer, like cancelling the dialog below, resets this
                        ' camera's calibration and leaves through Exit Try, so the nonzero rc is
                        ' returned.
                        If (MessageBox.Show(msgStr, cal.ErrorString(), MessageBoxButtons.YesNo, MessageBoxIcon.Error) <> Windows.Forms.DialogResult.Yes) Then
                            MessageBox.Show("Calibration data reset", "Calibration not loaded", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            VsResetCalibration(Camera)
                            Exit Try
                        End If

                        Dim dlgOpenCalibrationFile As New OpenFileDialog
                        dlgOpenCalibrationFile.Title = "Load Camera Calibration File: " & DatFile
                        dlgOpenCalibrationFile.RestoreDirectory = True

                        ' Set initial directory to path where project file is located
                        If (Projectfile.Length <> 0) Then
                            ' The browse dialog opens in the project file's folder whenever a
                            ' project name is known.
                            dlgOpenCalibrationFile.InitialDirectory = ModuleFTP.GetPathFromName(Projectfile)
                        End If

                        dlgOpenCalibrationFile.FileName = ""
                        ' Flagged as modified because the browsed name replaces CalFile and is
                        ' recorded in vsCurrentCalFile below.
                        VsProjectModified = True
                        dlgOpenCalibrationFile.Filter = "Precise Camera Calibration File (*.dat)|*.dat| All Files(*.*)|*.*"

                        ' Allow user to open calibration file
                        If (dlgOpenCalibrationFile.ShowDialog() <> DialogResult.OK) Then
                            MessageBox.Show("Calibration data reset", "Calibration not loaded", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            VsResetCalibration(Camera)
                            Exit Try
                        End If

                        DatFile = dlgOpenCalibrationFile.FileName
                        ' CalFile takes the full browsed path, so the recorded name is absolute
                        ' from then on.
                        CalFile = dlgOpenCalibrationFile.FileName

                        GoTo TryCalibAgain

                    End If
                Else
                    Return rc
                End If


                ' The camera part is in place; the kind is raised further only if robot data is
                ' read from the .tmx file.
                VsCalType(Camera) = VsCalTypes.VsCameraOnly

                Try
                    Dim Camdata As ToCam

                    ' The .tmx file shares the calibration file's folder and base name, built from
                    ' what GetPathFileInfo returned. A failed read comes back with CalStt False
                    ' and is turned into an exception to reach the fallback.
                    Camdata = LoadToCam(path & fName & ".tmx", NoRobDataOK, CalStt)
                    If (Not CalStt) Then
                        Throw New Exception
                    End If

                    ' Robot points, computed calibration, file name and calibration kind are
                    ' updated together for this camera.
                    vsRobTransI(Camera) = Camdata.RobTrans
                    vsRobotCalibI(Camera) = SetRobotTranslationMatrix(vsRobTransI(Camera))
                    vsCurrentCalFile(Camera) = CalFile
                    VsCalType(Camera) = Camdata.CalType

                Catch ex As Exception
                    ' Added to support old Calibration File with no camera data
                    vsRobTransI(Camera) = LoadRobotCalibration(path & fName & ".tmx", NoRobDataOK, CalStt)
                    ' Fallback for a .tmx holding a bare RobotTranslation instead of a ToCam: its
                    ' points are used either way, but the kind becomes VsArea only if that read
                    ' succeeded, otherwise it stays VsCameraOnly. With NoRobDataOK False each
                    ' failed read shows its own message box, so a missing file can produce two.
                    vsRobotCalibI(Camera) = SetRobotTranslationMatrix(vsRobTransI(Camera))
                    vsCurrentCalFile(Camera) = CalFile
                    If (CalStt) Then
                        VsCalType(Camera) = VsCalTypes.VsArea
                    End If
                End Try

                Return rc
            End If


            ' CalFile is empty here: with AutoPrompt the user picks the file, and without it
            ' nothing changes and 0 is returned.
            If (AutoPrompt) Then
                ' Set Open Filename Dialog options
                OpenFile.Title = "Load robot camera calibration file:"
                OpenFile.FileName = ""
                OpenFile.Filter = "Robot Calibration File (*.dat)|*.dat|All Files (*.*)|*.*"

                ' The kind is cleared before the dialog, so cancelling it leaves this camera
                ' marked uncalibrated while its other calibration state stays as it was.
                VsCalType(Camera) = VsCalTypes.VsNone

                ' Check if load was successful
                If (OpenFile.ShowDialog() = DialogResult.OK) Then
                    Dim path As String = OpenFile.FileName
                    Dim fName As String = Nothing, ext As String = Nothing, projectPath As String = Nothing
                    GetPathFileInfo(path, projectPath, fName, ext)

                    ' un-serialize data
                    Dim CalObj As New CalibLoadStore

                    ' Update array with current camera file name etc.
                    vsCurrentCalFile(Camera) = path
                    ' The name is stored before the load; on failure VsResetCalibration clears it
                    ' again.
                    rc = CalObj.LoadCalib(vsCamBuffer(Camera).oCamImage, path)

                    If (rc <> 0) Then ' Check for camera load error
                        Dim err As String = CalObj.ErrorString() + vbCrLf
                        err += "The calibration data has been reset"

                        MessageBox.Show(err, "Calibration Load Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        VsResetCalibration(Camera)
                    Else

                        VsCalType(Camera) = VsCalTypes.VsCameraOnly

                        ' Attempt to load world (transformation) calibration
                        Try
                            Dim Camdata As ToCam

                            ' Same ToCam-then-RobotTranslation sequence as the direct path,
                            ' reading the .tmx file beside the chosen calibration file.
                            Camdata = LoadToCam(projectPath & fName & ".tmx", NoRobDataOK, CalStt)


                            If (Not CalStt) Then
                                Throw New Exception
                            End If

                            vsRobTransI(Camera) = Camdata.RobTrans
                            vsRobotCalibI(Camera) = SetRobotTranslationMatrix(vsRobTransI(Camera))
                            ' The kind stored in the ToCam replaces VsCameraOnly.
                            VsCalType(Camera) = Camdata.CalType


                        Catch ex As Exception
                            ' Old style calibration cal buffer with no camera data
                            vsRobTransI(Camera) = LoadRobotCalibration(projectPath & fName & ".tmx", NoRobDataOK, CalStt)
                            vsRobotCalibI(Camera) = SetRobotTranslationMatrix(vsRobTransI(Camera))
                            If (CalStt) Then
                                VsCalType(Camera) = VsCalTypes.VsArea
                            End If
                        End Try

                        ' must be done within try to avoid crash over old project bug
                        SelectCamera(Camera)
                    End If

                End If
            End If

            Return rc

        Catch ex As Exception

            ' Unexpected errors are shown to the user and the rc value reached so far is returned.
            MessageBox.Show(ex.Message, "Load Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return rc
        End Try

        Return rc

    End Function

    ''' <summary>
    ''' Same folder extraction as GetPathFromFile; a Nothing input fails inside the Try and is
    ''' returned as it came in.
    ''' </summary>
    Public Function getFileNamePath(ByVal inputStr As String) As String
        Dim delim() As Char = {"\"c, "/"c}
        Dim reStr As String = ""

        Try

            Dim strs As String() = inputStr.Split(delim)
            Dim i As Integer
            For i = 0 To strs.Length - 2
                reStr += strs(i) & "\"
            Next
            Return reStr
        Catch ex As Exception
            Return (inputStr)

        End Try

    End Function
    ''' <summary>
    ''' Reads a SOAP-serialized RobotTranslation. On success Stt is True and the arrays are reshaped
    ''' by ExpandTo3D; on failure the stream is closed, a message is shown unless NoDataOk, Stt is
    ''' False and a zeroed RobotTranslation is returned, so callers receive an object in both cases.
    ''' </summary>
    Public Function LoadRobotCalibration(ByVal FileName As String, ByVal NoDataOk As Boolean, ByRef Stt As Boolean) As RobotTranslation
        Stt = False
        Dim CalStream As FileStream = Nothing
        Try
            CalStream = New FileStream(FileName, FileMode.Open)
            Dim RobCal As RobotTranslation
            Dim binFormatter As New SoapFormatter()
            RobCal = New RobotTranslation
            RobCal = CType(binFormatter.Deserialize(CalStream), RobotTranslation)
            CalStream.Close()
            Stt = True
            RobCal.ExpandTo3D()
            Return RobCal
        Catch ex As Exception

            If Not CalStream Is Nothing Then
                CalStream.Close()
            End If
            If Not NoDataOk Then
                MessageBox.Show(ex.Message, "Error Loading Robot Calibration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Dim CalObj As New RobotTranslation
            Stt = False
            Return CalObj
        End Try

    End Function
    ''' <summary>
    ''' Same contract as LoadRobotCalibration for a whole ToCam; the embedded RobTrans is reshaped
    ''' after loading and a new empty ToCam is returned on failure.
    ''' </summary>
    Public Function LoadToCam(ByVal FileName As String, ByVal NoDataOk As Boolean, ByRef Stt As Boolean) As ToCam
        Stt = False
        Dim CalStream As FileStream = Nothing
        Try
            CalStream = New FileStream(FileName, FileMode.Open)
            Dim binFormatter As New SoapFormatter()
            Dim CamData As New ToCam
            CamData = CType(binFormatter.Deserialize(CalStream), ToCam)
            CalStream.Close()
            Stt = True
            CamData.RobTrans.ExpandTo3D()
            Return CamData
        Catch ex As Exception
            If Not CalStream Is Nothing Then
                CalStream.Close()
            End If
            If Not NoDataOk Then
                MessageBox.Show(ex.Message, "Error Loading Robot Calibration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Dim CamData As New ToCam
            Stt = False
            Return CamData
        End Try

    End Function
    ''' <summary>
    ''' Serializes the project in SOAP form, replacing the file, then writes the companion version
    ''' file; the version file is written only when the project write got through without an
    ''' exception.
    ''' </summary>
    Public Sub SaveProject(ByVal ProjectDef As ProjectDefinitionV2, ByVal FileName As String)

        Dim ProjectStream As FileStream = Nothing
        Try
            ProjectStream = New FileStream(FileName, FileMode.Create)
            Dim binFormatter As New SoapFormatter()

            binFormatter.Serialize(ProjectStream, ProjectDef)
            ProjectStream.Close()

            'Save Version of the project
            SaveProjectVersion(FileName)
        Catch ex As Exception
            If Not ProjectStream Is Nothing Then
                ProjectStream.Close()
            End If
            MessageBox.Show(ex.Message, "Error Storing Project File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads name_version.pvv beside the project. Only lines starting with '*' count: each is split
    ''' at commas and its first field, in any case, selects version, info or lastupdated, whose
    ''' value is the second field. A value containing a comma keeps only the text before it. A
    ''' missing file, or a starred line without a comma, ends reading silently and keeps what was
    ''' read so far.
    ''' </summary>
    Public Sub LoadProjectVersion(ByVal filePath As String)
        'Read version and other info from the project version file (x_version.pvv), x=Project name
        'Save on global variables

        Dim PrjVersionStream As StreamReader = Nothing
        Dim sText As String
        Dim sName As String = ""
        Dim sPath As String = ""
        Dim sExt As String = ""

        GetPathFileInfo(filePath, sPath, sName, sExt)

        ' Extra instances read their own file: with vsMultiInstanceIndex 1, project cell reads
        ' cell2_version.pvv.
        If (vsMultiInstanceIndex > 0) Then
            sName &= (vsMultiInstanceIndex + 1)
        End If

        Try
            Console.WriteLine("Loading Preference " & sName)
            PrjVersionStream = New StreamReader(sPath & sName & "_version.pvv")
            sText = ""
            Dim strArr() As String
            Console.WriteLine("Version Read:")
            Do While (PrjVersionStream.Peek <> -1)

                sText = PrjVersionStream.ReadLine
                If (sText.Length > 0) Then

                    If (sText.Substring(0, 1) = "*") Then

                        sText = sText.TrimStart("*"c)

                        strArr = sText.Split(","c)

                        Console.WriteLine(" --- " & sText)
                        Select Case strArr(0).ToLower
                            Case "version"
                                vsVersion = strArr(1)
                            Case "info"
                                vsVersionInfo = strArr(1)
                            Case "lastupdated"
                                vsVersionLastUpdated = strArr(1)
                            Case Else
                        End Select
                    End If
                End If
            Loop
            If (PrjVersionStream IsNot Nothing) Then
                PrjVersionStream.Close()
            End If
        Catch
            If (PrjVersionStream IsNot Nothing) Then
                PrjVersionStream.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Rewrites name_version.pvv beside the given path with three starred key,value lines in the
    ''' form LoadProjectVersion parses, and records the write time in vsVersionLastUpdated. Failures
    ''' are swallowed.
    ''' </summary>
    Public Sub SaveProjectVersion(ByVal filePath As String)
        'Save project version file. 
        'File name Example: "x_version.pvv", x=Project Name
        'Save information like version number, info and date of modification

        Const VERSION As String = "version"
        Const INFO As String = "info"
        Const LAST_UPDATED As String = "lastupdated"

        Dim PrjVersionStream As StreamWriter = Nothing
        Dim sText As String
        Dim sName As String = ""
        Dim sPath As String = ""
        Dim sExt As String = ""
        Dim sDate As String
        ' Date.Now.ToString follows the current culture, so the stored time text depends on the
        ' machine's regional settings.
        sDate = Date.Now.ToString
        GetPathFileInfo(filePath, sPath, sName, sExt)

        Try
            Console.WriteLine("Saving Project Version " & sName)
            PrjVersionStream = New StreamWriter(sPath & sName & "_version.pvv")
            sText = ""

            ' An empty version is replaced by a default text so the version line is never blank.
            If (vsVersion.Length = 0) Then vsVersion = "Version 1.0"
            PrjVersionStream.WriteLine("*" & LAST_UPDATED & "," & sDate)
            PrjVersionStream.WriteLine("*" & VERSION & "," & vsVersion)
            PrjVersionStream.WriteLine("*" & INFO & "," & vsVersionInfo)

            vsVersionLastUpdated = sDate

            PrjVersionStream.Close()

        Catch
            If (PrjVersionStream IsNot Nothing) Then
                PrjVersionStream.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Loads a project file. Files ending in .pvr are decoded into memory by DoUnprotectGPL and
    ''' deserialized as protected; other files are deserialized directly. The version file is read
    ''' after either. Any exception falls back to LoadOldProject, whose result is copied field by
    ''' field into a new ProjectDefinitionV2.
    ''' </summary>
    Public Function LoadProject(ByVal FileName As String, ByVal isRemote As Boolean, ByVal protectOkay As Boolean) As ProjectDefinitionV2

        Dim ProjectStream As FileStream = Nothing
        Dim ftype As String
        Dim projectResult As ProjectDefinitionV2 = Nothing
        Dim ms As MemoryStream = Nothing

        ' GetExtension returns the extension with its dot, or an empty string when there is none,
        ' and the comparison below lower-cases it, so CELL.PVR also takes the protected path.
        ftype = Path.GetExtension(FileName)

        Dim password As String = ""
        Dim nstring As String = ""
        Try

            ProjectStream = New FileStream(FileName, FileMode.Open)
            If (ftype.ToLower() = ".pvr") Then
                ' Protected project file

                If (Not protectOkay) Then ' Special case for standalone runtime user
                    ' Without protectOkay a protected file is closed at once and Nothing is
                    ' returned, the same value a failed load gives.
                    ProjectStream.Close()

                    ProjectStream = Nothing
                    Return Nothing

                End If

                ' load pvr


                ms = New MemoryStream


                DoUnprotectGPL(ProjectStream, ms, False, password, nstring)

                ProjectStream.Close()
                ProjectStream = Nothing


                ' The decoded stream is rewound so deserialization starts at its beginning.
                ms.Position = 0

                Dim binFormatter As New SoapFormatter()
                projectResult = CType(binFormatter.Deserialize(ms), ProjectDefinitionV2)
                ' bProtected and Password are not serialized, so they are set here after each
                ' load.
                projectResult.bProtected = True
                projectResult.Password = password

                ms.Close()
                ms = Nothing

                ' The version file is read after deserialization, so its values replace whatever
                ' the version globals held before.
                LoadProjectVersion(FileName)

            Else


                Dim binFormatter As New SoapFormatter()
                projectResult = CType(binFormatter.Deserialize(ProjectStream), ProjectDefinitionV2)
                projectResult.bProtected = False
                projectResult.Password = ""
                ProjectStream.Close()
                ProjectStream = Nothing
                'Read version from version file
                LoadProjectVersion(FileName)
            End If
            Return projectResult

        Catch ex As Exception
            If Not ProjectStream Is Nothing Then
                ProjectStream.Close()
            End If

            If Not ms Is Nothing Then
                ms.Close()
            End If

            ' Fallback: only the process list, tool list and calibration file names carry over;
            ' the V2 fields stay empty, bProtected is False, and the version file is not read.
            Dim result As New ProjectDefinition

            result = LoadOldProject(FileName, isRemote)
            If Not result Is Nothing Then
                Dim nresult As New ProjectDefinitionV2

                nresult.ProcessList = result.ProcessList
                nresult.VisionToolList = result.VisionToolList
                nresult.CalFileNameList = result.CalFileNameList

                Return nresult
            Else

                Return Nothing
            End If

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Reads the older ProjectDefinition layout. On failure remote callers get the exception
    ''' rethrown, while local callers see a message box and receive Nothing.
    ''' </summary>
    Public Function LoadOldProject(ByVal FileName As String, ByVal isRemote As Boolean) As ProjectDefinition

        Dim ProjectStream As FileStream = Nothing

        Try

            ProjectStream = New FileStream(FileName, FileMode.Open)

            Dim binFormatter As New SoapFormatter()
            Dim proj As ProjectDefinition
            proj = CType(binFormatter.Deserialize(ProjectStream), ProjectDefinition)
            proj.bProtected = False
            proj.Password = ""
            ProjectStream.Close()


            Return proj

        Catch ex As Exception
            If Not ProjectStream Is Nothing Then
                ProjectStream.Close()
            End If

            If (isRemote = True) Then
                Throw ex
            Else
                MessageBox.Show(ex.Message, "Error Loading Project", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return Nothing
            End If


        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' SOAP-deserializes a template; any error shows a message and returns Nothing.
    ''' </summary>
    Public Function LoadTemplate(ByVal FileName As String) As TemplateDefinition
        Try
            Dim TemplateStream As New FileStream(FileName, FileMode.Open)
            Dim binFormatter As New SoapFormatter()
            Dim template As New TemplateDefinition
            template = CType(binFormatter.Deserialize(TemplateStream), TemplateDefinition)
            TemplateStream.Close()

            Return template

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error Loading Template Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' SOAP-serializes a template, replacing the file; errors close the stream and are shown rather
    ''' than thrown.
    ''' </summary>
    Public Sub SaveTemplate(ByVal TemplateDef As TemplateDefinition, ByVal FileName As String)

        Dim TemplateStream As FileStream = Nothing
        Try
            TemplateStream = New FileStream(FileName, FileMode.Create)
            Dim binFormatter As New SoapFormatter()

            binFormatter.Serialize(TemplateStream, TemplateDef)
            TemplateStream.Close()

        Catch ex As Exception
            If Not TemplateStream Is Nothing Then
                TemplateStream.Close()
            End If
            MessageBox.Show(ex.Message, "Error Storing Template File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a camera map file without applying it and lists the names stored for slots 1 to 6 as
    ''' one string such as &lt;a&gt;&lt;c&gt;, skipping empty slots. Camera types other than the two
    ''' USB types give an empty string, and an unreadable file gives whatever was gathered before
    ''' the error. Unlike LoadCameraMap it leaves vsUsbCamera untouched.
    ''' </summary>
    Public Function GetConfiguredCameras(ByVal FileName As String) As String
        Dim vsTmpCamera As VsDirectShowCameras

        Dim retVal As String = ""

        Dim FileStream As FileStream = Nothing
        Dim i As Integer
        ' Don't record hardware changed flag here... this is a raw inquiry
        Dim fileDecryptor As New SoapFormatter()
        ' Only the two USB camera types store a VsDirectShowCameras map.
        Select Case vsCameraType
            Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK
            Case VisionEnviron.AcquireHardware.QV_PULSESTEAK_500

            Case Else
                Return retVal
        End Select

        Try
            FileStream = New FileStream(FileName, FileMode.Open)

            vsTmpCamera = CType(fileDecryptor.Deserialize(FileStream), VsDirectShowCameras)

            ' Slot 0 is not listed; only slots 1 to 6 are read.
            For i = 1 To 6
                Dim MacAddr As String = vsTmpCamera.UserStrData(i)
                If Not MacAddr Is Nothing AndAlso MacAddr.Length > 0 Then
                    retVal = retVal + "<" + MacAddr + ">"
                End If

            Next
        Catch ex As Exception
        End Try

        If Not FileStream Is Nothing Then FileStream.Close()
        Return retVal
    End Function
    ''' <summary>
    ''' Loads the camera map for the configured hardware and reconciles it with the detected
    ''' cameras. The two USB types read a VsDirectShowCameras map into vsUsbCamera, rebuild
    ''' vsCamInfo slots 1 to 6, enable and configure each mapped camera that is present, and apply
    ''' everything with one EnvironInfo.Set. The GigE type reads a CameraInfo array and saves the
    ''' map again when CheckCameraMap reports a change, rebuilding it on any failure. ESP300Plus,
    ''' DIRECT_SHOW and DO_NOTHING take no action; other types call InitCameraMap.
    ''' </summary>
    Public Function LoadCameraMap(ByVal FileName As String, ByRef HwChanged As Boolean) As Boolean

        Dim FileStream As FileStream = Nothing
        Dim i As Integer
        ' HwChanged starts False and is raised only inside the two USB branches; the GigE branch
        ' reports changes by saving the map instead.
        HwChanged = False ' No change yet
        Dim fileDecryptor As New SoapFormatter

        Select Case vsCameraType
            Case VisionEnviron.AcquireHardware.ESP300Plus

            Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK

                ' Added to recover from old Soap format file (unknown bug)
                '   Only occurs for bad configuration of the setup PC
                Dim iRetry As Integer = 2

' Up to three attempts, the first plus two retries: any exception below, including the deliberate
' rethrows, lands in the outer Catch and jumps back here while iRetry is above 0.
Top1:
                Try
                    Try
                        FileStream = New FileStream(FileName, FileMode.Open)
                    Catch exLoadCameraMap As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.Exception " & exLoadCameraMap.Message & " : " & exLoadCameraMap.Source)
                        ' A file that cannot be opened is replaced by an automatic map of the
                        ' detected cameras saved under FileName; the rethrow then sends control to
                        ' the retry, which reads the new file.
                        DsAutoMap()
                        SaveCameraMap(FileName)
                        Throw exLoadCameraMap
                    End Try

                    fileDecryptor = New SoapFormatter
                    Try
                        ' The map is deserialized straight into the shared vsUsbCamera, so a
                        ' successful read replaces the previous map even if a later step fails.
                        vsUsbCamera = CType(fileDecryptor.Deserialize(FileStream), VsDirectShowCameras)
                    Catch exDeserialize As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.VsUsbCamera.Deserialize: " & exDeserialize.Message)
                        Throw exDeserialize
                    End Try
                    FileStream.Close()
                    ' Re-dimensioned without Preserve: slots 0 to 6 only, slot 0 left Nothing, and
                    ' slots 1 to 6 reset to disabled placeholders whose MacAddress is the slot
                    ' number as text.
                    ReDim vsCamInfo(6)
                    Try


                        For i = 1 To 6
                            vsCamInfo(i) = New CameraInfo
                            vsCamInfo(i).FrameWidth = 0
                            vsCamInfo(i).FrameHeight = 0
                            vsCamInfo(i).IsEnabled = False
                            vsCamInfo(i).PhysicalCamera = 0
                            vsCamInfo(i).MacAddress = CStr(i)
                        Next
                    Catch ex As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.vsCamInfo(): Error Setting " + ex.Message)
                    End Try
                    ' A fresh EnvironInfo is inquired here, separate from the shared vsEnvInfo
                    ' that the auto-map routines use.
                    Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                    Dim Stt As Integer = vsEnvInfo.Inq
                    If (vsEnvInfo.iNumDSCamsDetected > 0) Then


                        ' Any detected camera sets HwChanged at once, so the flag is True whenever
                        ' at least one camera of this type is present.
                        HwChanged = True
                        For i = 0 To vsEnvInfo.iNumDSCamsDetected - 1
                            ' Each detected camera starts disabled; only those matched to an
                            ' enabled map slot are switched back on below.
                            vsEnvInfo.DirectShowCameras(i).yEnabled = 0

                        Next
                        Try
                            For i = 1 To 6
                                Dim found As Boolean = False
                                ' Slots above the map's upper bound are skipped; the constructor
                                ' gives each array entries 0 to 6.
                                If (i <= vsUsbCamera.CameraIsEnabled.GetUpperBound(0)) Then

                                    If (vsUsbCamera.CameraIsEnabled(i)) Then
                                        Dim j As Integer
                                        For j = 0 To vsEnvInfo.iNumDSCamsDetected - 1

                                            ' Matching is by the stored device name; after Exit
                                            ' For, j still indexes the matched camera.
                                            If (vsEnvInfo.DirectShowCameras(j).DeviceName = vsUsbCamera.UserStrData(i)) Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                        ' An enabled map slot whose camera is gone stays disabled,
                                        ' with PhysicalCamera -1, zero size and MacAddress
                                        ' Unknown.
                                        If Not found Then
                                            HwChanged = True
                                            vsCamInfo(i).PhysicalCamera = -1
                                            vsCamInfo(i).FrameHeight = 0
                                            vsCamInfo(i).FrameWidth = 0
                                            vsCamInfo(i).IsEnabled = False
                                            vsCamInfo(i).MacAddress = "Unknown"
                                        Else
                                            ' The slot's physical camera becomes the environment's
                                            ' virtual camera number for the matched device.
                                            vsCamInfo(i).PhysicalCamera = vsEnvInfo.DirectShowCameras(j).iVirtualCamNum
                                            vsCamInfo(i).FrameHeight = vsUsbCamera.FrameHeight(i)
                                            vsCamInfo(i).FrameWidth = vsUsbCamera.FrameWidth(i)

                                            vsCamInfo(i).IsEnabled = True
                                            vsCamInfo(i).MacAddress = vsUsbCamera.UserStrData(i)
                                            ' Bit 0 of UserIntData carries the reverse-order
                                            ' option: UserIntData 3 sets it, 2 clears it.
                                            vsCamInfo(i).IsReversed = If((vsUsbCamera.UserIntData(i) And 1) = 1, True, False)

                                            ' When the environment now numbers the camera
                                            ' differently, the map's index is updated in memory;
                                            ' this routine does not save it.
                                            If (vsCamInfo(i).PhysicalCamera <> vsUsbCamera.DirectShowCameraIndex(i)) Then
                                                Logging.LogFile.WriteLine("DS index changed but corrected: New:" & vsCamInfo(i).PhysicalCamera & " Original:" & vsUsbCamera.DirectShowCameraIndex(i))
                                                vsUsbCamera.DirectShowCameraIndex(i) = vsCamInfo(i).PhysicalCamera


                                            End If
                                            ' From here the environment's camera array is
                                            ' addressed by the virtual camera number, not by the
                                            ' search index j.
                                            Dim j1 As Integer = vsCamInfo(i).PhysicalCamera
                                            'Don't select color resolution
                                            vsEnvInfo.DirectShowCameras(j1).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(i)
                                            ' Stored resolution index, frame size, streaming,
                                            ' enable and reverse order go into the environment's
                                            ' entry and take effect at the Set below.
                                            vsEnvInfo.DirectShowCameras(j1).iWidth = vsUsbCamera.FrameWidth(i)
                                            vsEnvInfo.DirectShowCameras(j1).iHeight = vsUsbCamera.FrameHeight(i)
                                            vsEnvInfo.DirectShowCameras(j1).yStreaming = -1
                                            vsEnvInfo.DirectShowCameras(j1).yEnabled = -1
                                            vsEnvInfo.DirectShowCameras(j1).yReverseOrder = If((vsUsbCamera.UserIntData(i) And 1) = 1, VisionEnviron.STATE.ON, VisionEnviron.STATE.OFF)
                                            Logging.LogFile.WriteLine("LoadCameraMap.Camera " & j1 & " yReverse = " & vsEnvInfo.DirectShowCameras(j1).yReverseOrder)


                                            Try


                                                If (vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Gain).ySupported) Then


                                                    ' Gain and exposure start at the middle of each
                                                    ' supported range: a range of 0 to 200 gives 100. A
                                                    ' property the camera does not support keeps its
                                                    ' current value.
                                                    Dim lmin1 As Double = vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Gain).lMin
                                                    Dim lmax1 As Double = vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Gain).lMax
                                                    Dim cntr As Double = lmin1 + (lmax1 - lmin1) / 2.0
                                                    vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Gain).lCurrentValue = cntr


                                                End If

                                                If (vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Exposure).ySupported) Then

                                                    Dim lmin1 As Double = vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Exposure).lMin
                                                    Dim lmax1 As Double = vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Exposure).lMax
                                                    Dim cntr As Double = lmin1 + (lmax1 - lmin1) / 2.0
                                                    vsEnvInfo.DirectShowCameras(j1).tProperties(VisionEnviron.DsPropertyList.Exposure).lCurrentValue = cntr

                                                End If
                                            Catch ex As Exception
                                                Logging.LogFile.Write("LoadCameraMap.set default gain/exposure rates. Exception: " & ex.Message & " : " & ex.Source)
                                            End Try
                                            ' Compared again through the virtual-number index, so
                                            ' a different device at that index also sets
                                            ' HwChanged.
                                            If vsEnvInfo.DirectShowCameras(j1).DeviceName <> vsCamInfo(i).MacAddress Then
                                                HwChanged = True
                                            End If

                                        End If
                                    End If ' ufound
                                End If
                            Next
                        Catch ex As Exception
                            Logging.LogFile.WriteLine("LoadCameraMap.vsEnvInfo.Init: " & ex.Message & " : " & ex.Source)
                            Throw ex ' Try and recover
                        End Try
                    End If
                    Try
                        ' One Set applies every enable, size, mode, reverse and property change
                        ' made above; a failure is rethrown so the outer Catch can retry.
                        vsEnvInfo.Set()

                    Catch ex As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.vsEnvInfo.Set:" + ex.Message + " " + ex.Source)
                        Throw ex
                    End Try
                Catch exRetry As Exception
                    Logging.LogFile.WriteLine("LoadCameraMap.Exception " & exRetry.Message & " " & exRetry.Source)
                    If (iRetry > 0) Then
                        Logging.LogFile.WriteLine("LoadCameraMap.Exception.Retry")
                        iRetry -= 1
                        GoTo Top1
                    End If
                End Try
            ' Same load, retry and auto-map sequence for the UEyeCameras type, matching cameras by
            ' cameraID and setting only frame size and enabled state.
            Case VisionEnviron.AcquireHardware.QV_PULSESTEAK_500
                Dim iRetry As Integer = 2
                Dim iFailedFlag As Boolean = False
TopU:
                Try
                    Try
                        FileStream = New FileStream(FileName, FileMode.Open)
                    Catch exLoadCameraMap As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.Exception " & exLoadCameraMap.Message & " : " & exLoadCameraMap.Source)
                        ' UeyeAutoMap builds the replacement map for this type before it is saved
                        ' and the load retried.
                        UeyeAutoMap()
                        SaveCameraMap(FileName)
                        Throw exLoadCameraMap
                    End Try

                    fileDecryptor = New SoapFormatter
                    Try
                        vsUsbCamera = CType(fileDecryptor.Deserialize(FileStream), VsDirectShowCameras)
                    Catch exDeserialize As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.VsUsbCamera.Deserialize: " & exDeserialize.Message)
                        Throw exDeserialize
                    End Try
                    FileStream.Close()
                    ReDim vsCamInfo(6)
                    Try


                        For i = 1 To 6
                            vsCamInfo(i) = New CameraInfo
                            vsCamInfo(i).FrameWidth = 0
                            vsCamInfo(i).FrameHeight = 0
                            vsCamInfo(i).IsEnabled = False
                            vsCamInfo(i).PhysicalCamera = 0
                            vsCamInfo(i).MacAddress = CStr(i)
                        Next
                    Catch ex As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.vsCamInfo(): Error Setting " + ex.Message)
                    End Try
                    Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                    Dim Stt As Integer = vsEnvInfo.Inq
                    If (vsEnvInfo.iNumUEyeCamsDetected > 0) Then


                        HwChanged = True
                        For i = 0 To vsEnvInfo.iNumUEyeCamsDetected - 1
                            vsEnvInfo.UEyeCameras(i).yEnabled = 0

                        Next
                        Try
                            For i = 1 To 6
                                Dim found As Boolean = False
                                If (i <= vsUsbCamera.CameraIsEnabled.GetUpperBound(0)) Then

                                    If (vsUsbCamera.CameraIsEnabled(i)) Then
                                        Dim j As Integer
                                        For j = 0 To vsEnvInfo.iNumUEyeCamsDetected - 1

                                            ' UEyeCameras entries are matched by cameraID against
                                            ' the name stored in the map slot.
                                            If (vsEnvInfo.UEyeCameras(j).cameraID = vsUsbCamera.UserStrData(i)) Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                        If Not found Then
                                            HwChanged = True
                                            vsCamInfo(i).PhysicalCamera = -1
                                            vsCamInfo(i).FrameHeight = 0
                                            vsCamInfo(i).FrameWidth = 0
                                            vsCamInfo(i).IsEnabled = False
                                            vsCamInfo(i).MacAddress = "Unknown"
                                        Else
                                            vsCamInfo(i).PhysicalCamera = vsEnvInfo.UEyeCameras(j).iVirtualCamNum
                                            vsCamInfo(i).FrameHeight = vsUsbCamera.FrameHeight(i)
                                            vsCamInfo(i).FrameWidth = vsUsbCamera.FrameWidth(i)

                                            vsCamInfo(i).IsEnabled = True
                                            vsCamInfo(i).MacAddress = vsUsbCamera.UserStrData(i)
                                            vsCamInfo(i).IsReversed = If((vsUsbCamera.UserIntData(i) And 1) = 1, True, False)

                                            If (vsCamInfo(i).PhysicalCamera <> vsUsbCamera.DirectShowCameraIndex(i)) Then
                                                Logging.LogFile.WriteLine("uEye index changed but corrected: New:" & vsCamInfo(i).PhysicalCamera & " Original:" & vsUsbCamera.DirectShowCameraIndex(i))
                                                vsUsbCamera.DirectShowCameraIndex(i) = vsCamInfo(i).PhysicalCamera


                                            End If
                                            Dim j1 As Integer = vsCamInfo(i).PhysicalCamera
                                            ' Only width, height and the enabled state are written
                                            ' for this type; no resolution mode, reverse order or
                                            ' gain and exposure defaults are set.
                                            vsEnvInfo.UEyeCameras(j1).iWidth = vsUsbCamera.FrameWidth(i)
                                            vsEnvInfo.UEyeCameras(j1).iHeight = vsUsbCamera.FrameHeight(i)
                                            vsEnvInfo.UEyeCameras(j1).yEnabled = -1

                                            Logging.LogFile.WriteLine("LoadCameraMap.Camera " & j1 & " yReverse = " & vsEnvInfo.DirectShowCameras(j1).yReverseOrder)


                                            Try


                                            Catch ex As Exception
                                                Logging.LogFile.Write("LoadCameraMap.set default gain/exposure rates. Exception: " & ex.Message & " : " & ex.Source)
                                            End Try
                                            If vsEnvInfo.UEyeCameras(j1).cameraID <> vsCamInfo(i).MacAddress Then
                                                HwChanged = True
                                            End If

                                        End If
                                    End If ' ufound
                                End If
                            Next
                        Catch ex As Exception
                            Logging.LogFile.WriteLine("LoadCameraMap.vsEnvInfo.Init: " & ex.Message & " : " & ex.Source)
                            Throw ex ' Try and recover
                        End Try
                    End If
                    Try
                        vsEnvInfo.Set()

                    Catch ex As Exception
                        Logging.LogFile.WriteLine("LoadCameraMap.vsEnvInfo.Set:" + ex.Message + " " + ex.Source)
                        Throw ex
                    End Try
                Catch exRetry As Exception
                    Logging.LogFile.WriteLine("LoadCameraMap.Exception " & exRetry.Message & " " & exRetry.Source)
                    If (iRetry > 0) Then
                        Logging.LogFile.WriteLine("LoadCameraMap.Exception.Retry")
                        iRetry -= 1
                        GoTo TopU
                    End If
                End Try
            ' DIRECT_SHOW takes no action here; a Case with an empty body does not fall through to
            ' the next Case.
            Case VisionEnviron.AcquireHardware.DIRECT_SHOW
            Case VisionEnviron.AcquireHardware.AVT_GIGE

                Dim vsTmpInfo() As CameraInfo

                Dim FileStream1 As FileStream = Nothing

                Dim fileDecryptor1 As New SoapFormatter()
                Dim vsTmp As ProjectDefinitionV2
                Dim cameraMapChanged As Boolean
                Try
                    FileStream1 = New FileStream(FileName, FileMode.Open)

                    fileDecryptor1 = New SoapFormatter()
                    vsTmp = New ProjectDefinitionV2


                    ' The file holds a CameraInfo array, deserialized here into vsTmpInfo.
                    vsTmpInfo = CType(fileDecryptor1.Deserialize(FileStream1), CameraInfo())
                    FileStream1.Close()

                    'CheckCameraMap checks the actual avt cameras attached with Camera Map. If they are different(cameras are plugged or unplugged) true flag is returned
                    cameraMapChanged = False
                    ' CheckCameraMap reconciles the in-memory vsCamInfo with the detected GigE
                    ' cameras and reports whether any slot changed.
                    cameraMapChanged = CheckCameraMap()
                    If (cameraMapChanged = True) Then
                        ' The map file is rewritten only when a slot changed.
                        SaveCameraMap(FileName)
                    End If

                    ' A map with fewer than vsMaxCamera slots is grown to 0 to vsMaxCamera with
                    ' Preserve, and new CameraInfo objects are placed from slot 6 upward.
                    If (UBound(vsCamInfo) < vsMaxCamera) Then
                        ReDim Preserve vsCamInfo(vsMaxCamera)
                        For IX As Integer = 6 To vsMaxCamera
                            vsCamInfo(IX) = New CameraInfo
                        Next
                    End If

                Catch ex As Exception


                    MessageBox.Show(ex.Message, "Incompatible Camera Map File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Logging.LogFile.WriteLine("LoadCameraMap Failed: " & ex.Message)
                    Try
                        If Not FileStream1 Is Nothing Then
                            FileStream1.Close()
                        End If
                    Catch exClose As Exception

                    End Try

                    ' On any failure the map is rebuilt from the detected cameras and saved over
                    ' the unreadable file.
                    InitCameraMap()

                    SaveCameraMap(FileName)


                End Try

            Case VisionEnviron.AcquireHardware.DO_NOTHING

            Case Else
                ' Camera types not listed get a freshly initialized map, which is not saved.
                InitCameraMap()

        End Select

    End Function

    ' Loads the GigE camera map file
    Public Function GenieLoadMap(ByVal filename As String) As Integer

        ' Replaces vsCamInfo with the CameraInfo array held in the file. Returns CInt(Failed): 0
        ' on success and -1 on failure, after logging and a message box; a caller storing the
        ' result in a Boolean reads -1 as True.
        Dim FileStream1 As FileStream
        Dim Failed As Boolean = False
        FileStream1 = Nothing
        Try
            FileStream1 = New FileStream(filename, FileMode.Open)

            ' Open camera config file
            Dim fileDecryptor1 As New SoapFormatter()
            Dim vsTmp As New ProjectDefinitionV2

            vsCamInfo = CType(fileDecryptor1.Deserialize(FileStream1), CameraInfo())
            FileStream1.Close()

        Catch ex As Exception
            Failed = True
            Logging.LogFile.WriteLine("GenieLoadMap: " & ex.Message)
            MessageBox.Show(ex.Message, "Failed to Load Camera Map", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                If Not FileStream1 Is Nothing Then
                    FileStream1.Close()
                End If
            Catch exClose As Exception
            End Try

        End Try
        Return CInt(Failed)

    End Function
    ''' <summary>
    ''' Builds vsUsbCamera from the cameras reported by the shared vsEnvInfo: detected camera i goes
    ''' to map slot i + 1 with its own frame size, mode 0, enabled, marked colour, and its cameraID
    ''' as the stored name. It stops once the slot would pass the map's upper bound of 6, and does
    ''' nothing when the inquiry fails.
    ''' </summary>
    Public Sub UeyeAutoMap()


        Dim Rc As Integer = vsEnvInfo.Inq
        If (Rc = 0) Then


            For i As Integer = 0 To vsEnvInfo.iNumUEyeCamsDetected - 1 'will do up to 6 as per Vs.Global.vsMaxCameras
                If (i + 1 > vsUsbCamera.CameraIsEnabled.GetUpperBound(0)) Then
                    Exit For
                End If
                ' Slot i + 1 records detected camera i, so slot 1 is the first camera the
                ' environment reports.
                vsUsbCamera.DirectShowCameraIndex(i + 1) = i
                Dim iWidth As Integer = 320
                Dim iResolutionSetting As Integer = 0


                'Determine Resolution
                If (iWidth < vsEnvInfo.UEyeCameras(i).iWidth) Then
                    iWidth = vsEnvInfo.UEyeCameras(i).iWidth
                End If


                vsUsbCamera.DirectShowCameraMode(i + 1) = iResolutionSetting
                vsUsbCamera.FrameWidth(i + 1) = vsEnvInfo.UEyeCameras(i).iWidth
                vsUsbCamera.FrameHeight(i + 1) = vsEnvInfo.UEyeCameras(i).iHeight

                vsUsbCamera.CameraIsEnabled(i + 1) = True
                vsUsbCamera.UserStrData(i + 1) = vsEnvInfo.UEyeCameras(i).cameraID
                Logging.LogFile.WriteLine("DsAutomap.Camera: " & i & " Name:" & vsEnvInfo.UEyeCameras(i).cameraID)


                vsUsbCamera.CameraIsColor(i + 1) = True '  DsCameraColor


            Next
        End If
    End Sub
    ''' <summary>
    ''' DirectShow counterpart of UeyeAutoMap that also chooses a resolution for each detected
    ''' camera and stores its device name as the slot's name.
    ''' </summary>
    Public Sub DsAutoMap()


        Dim Rc As Integer = vsEnvInfo.Inq
        If (Rc = 0) Then


            For i As Integer = 0 To vsEnvInfo.iNumDSCamsDetected - 1 'will do up to 6 as per Vs.Global.vsMaxCameras
                If (i + 1 > vsUsbCamera.CameraIsEnabled.GetUpperBound(0)) Then
                    Exit For
                End If
                ' Slot i + 1 records detected camera i, the same numbering as UeyeAutoMap.
                vsUsbCamera.DirectShowCameraIndex(i + 1) = i
                Dim iWidth As Integer = 320
                Dim iResolutionSetting As Integer = 0

                ' Keeps the first resolution with the largest width above 320: widths 320, 640,
                ' 1280, 1280 select index 2. If no width exceeds 320, index 0 is used whatever its
                ' size.
                Dim cnt As Integer
                'Determine Resolution
                For cnt = 0 To vsEnvInfo.DirectShowCameras(i).iNumResolutions - 1
                    If (iWidth < vsEnvInfo.DirectShowCameras(i).tResolutions(cnt).iMaxSizeX) Then
                        iResolutionSetting = cnt
                        iWidth = vsEnvInfo.DirectShowCameras(i).tResolutions(cnt).iMaxSizeX
                    End If
                Next

                vsUsbCamera.DirectShowCameraMode(i + 1) = iResolutionSetting
                ' The frame size is the chosen resolution's maximum size.
                vsUsbCamera.FrameWidth(i + 1) = vsEnvInfo.DirectShowCameras(i).tResolutions(iResolutionSetting).iMaxSizeX
                vsUsbCamera.FrameHeight(i + 1) = vsEnvInfo.DirectShowCameras(i).tResolutions(iResolutionSetting).iMaxSizeY

                vsUsbCamera.CameraIsEnabled(i + 1) = True
                ' The device name stored here is what LoadCameraMap later matches against
                ' DirectShowCameras entries.
                vsUsbCamera.UserStrData(i + 1) = vsEnvInfo.DirectShowCameras(i).DeviceName
                Logging.LogFile.WriteLine("DsAutomap.Camera: " & i & " Name:" & vsEnvInfo.DirectShowCameras(i).DeviceName)

                Dim srsubtype As String = vsEnvInfo.DirectShowCameras(i).tResolutions(iResolutionSetting).SubType
                vsUsbCamera.CameraIsColor(i + 1) = True '  DsCameraColor


            Next
        End If
    End Sub
    ''' <summary>
    ''' Switches binning of vsCamI to the wish in vsCamBin(CameraNum), writing only when yBinX
    ''' disagrees and always setting X and Y together. It acts on the selected image, so camera
    ''' CameraNum must already be selected.
    ''' </summary>
    Public Sub SetCameraBinMode(ByVal CameraNum As Integer)
        Dim tCamData As New CamImage.CamImageInfo(vsCamI.oCamImage)


        Dim rc As Integer = tCamData.Inq()
        If (vsCamBin(CameraNum)) Then
            If (tCamData.yBinX = 0) Then ' Set to binned mode
                tCamData.yBinX = 1
                tCamData.yBinY = 1
                tCamData.Set()
            End If
        Else
            If (tCamData.yBinX = 1) Then ' Set to Not Binned mode
                tCamData.yBinX = 0
                tCamData.yBinY = 0
                tCamData.Set()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes the camera map in SOAP form: vsUsbCamera for the two USB types, vsCamInfo for the
    ''' GigE type. For any other type the file is still created and left empty. Errors are logged
    ''' and shown, not thrown.
    ''' </summary>
    Public Sub SaveCameraMap(ByVal FileName As String)

        Dim FileStream1 As FileStream = Nothing
        Try
            Logging.LogFile.WriteLine("SaveCameraMap." & FileName)
            ' FileMode.Create truncates an existing map before anything is written.
            FileStream1 = New FileStream(FileName, FileMode.Create)
            Dim fileCrpyt1 As New SoapFormatter()

            Select Case vsCameraType
                Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK
                    fileCrpyt1.Serialize(FileStream1, vsUsbCamera)
                Case VisionEnviron.AcquireHardware.QV_PULSESTEAK_500
                    fileCrpyt1.Serialize(FileStream1, vsUsbCamera)

                Case VisionEnviron.AcquireHardware.AVT_GIGE
                    fileCrpyt1.Serialize(FileStream1, vsCamInfo)


            End Select

            FileStream1.Close()

        Catch ex As Exception
            Logging.LogFile.WriteLine("SaveCameraMap.Exception: " & ex.Message & " : " & ex.Source)
            If Not FileStream1 Is Nothing Then
                Try
                    FileStream1.Close()
                Catch exClose As Exception

                End Try
            End If
            MessageBox.Show(ex.Message, "Error Storing Camera Map File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reconciles vsCamInfo with the enabled GigE cameras the environment reports and returns True
    ''' if any slot changed. Slots from 1 are first disabled; a camera whose MAC is already in a
    ''' slot re-enables it and updates its physical number if that moved, and an unknown camera
    ''' takes the first disabled slot with an empty MAC. With slots 1 and 2 holding MACs A and B and
    ''' only B plus a new C present, slot 1 stays disabled, slot 2 is enabled and C takes slot 3 if
    ''' its MAC is empty.
    ''' </summary>
    Public Function CheckCameraMap() As Boolean
        Dim cameraMapChanged As Boolean = False
        Dim vsEnvInfo As VisionEnviron.EnvironInfo
        Dim Rc As Integer
        Dim IsDetected As Boolean
        Dim j As Integer

        Try
            vsEnvInfo = New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
            IsDetected = False
            Rc = vsEnvInfo.Inq()
            If Rc <> 0 Then
                Return cameraMapChanged  ' return false
            End If

            For i As Integer = 1 To vsCamInfo.Length - 1
                vsCamInfo(i).IsEnabled = False
            Next

            If vsEnvInfo.iNumGenieCamsDetected > 0 Then
                For i As Integer = 0 To vsEnvInfo.iNumGenieCamsDetected - 1
                    If vsEnvInfo.GenieCameras(i).yEnabled <> 0 Then
                        IsDetected = False
                        For j = 1 To vsCamInfo.Length - 1
                            If vsCamInfo(j).MacAddress = vsEnvInfo.GenieCameras(i).MACname Then
                                IsDetected = True
                                vsCamInfo(j).IsEnabled = True
                                If vsCamInfo(j).PhysicalCamera <> vsEnvInfo.GenieCameras(i).iVirtualCamNum Then
                                    cameraMapChanged = True
                                    vsCamInfo(j).PhysicalCamera = vsEnvInfo.GenieCameras(i).iVirtualCamNum
                                End If
                            End If
                        Next

                        If IsDetected = False Then
                            For j = 1 To vsCamInfo.Length - 1
                                If vsCamInfo(j).IsEnabled = False And vsCamInfo(j).MacAddress.Length = 0 Then

                                    vsCamInfo(j).FrameHeight = vsEnvInfo.GenieCameras(i).iHeight
                                    vsCamInfo(j).FrameWidth = vsEnvInfo.GenieCameras(i).iWidth
                                    vsCamInfo(j).IpAddress = ""

                                    vsCamInfo(j).IsEnabled = True
                                    vsCamInfo(j).MacAddress = vsEnvInfo.GenieCameras(i).MACname
                                    vsCamInfo(j).PhysicalCamera = vsEnvInfo.GenieCameras(i).iVirtualCamNum
                                    cameraMapChanged = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch exErr As Exception
        End Try

        Return cameraMapChanged

    End Function
    ''' <summary>
    ''' After a successful inquiry it clears IsEnabled on every slot from 1 up; the detection loop
    ''' changes no slot, and the result is False in every path.
    ''' </summary>
    Public Function CheckCameraMapDS() As Boolean
        Dim cameraMapChanged As Boolean = False
        Dim vsEnvInfo As VisionEnviron.EnvironInfo
        Dim Rc As Integer
        Dim IsDetected As Boolean

        Try
            vsEnvInfo = New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
            IsDetected = False
            Rc = vsEnvInfo.Inq()
            If Rc <> 0 Then
                Return cameraMapChanged  ' return false
            End If


            For i As Integer = 1 To vsCamInfo.Length - 1
                vsCamInfo(i).IsEnabled = False
            Next

            If vsEnvInfo.iNumDSCamsDetected > 0 Then
                For i As Integer = 0 To vsEnvInfo.iNumDSCamsDetected - 1
                    If vsEnvInfo.DirectShowCameras(i).yEnabled = 0 Then
                        IsDetected = False
                    End If

                Next


            End If
        Catch exErr As Exception
        End Try

        Return cameraMapChanged


    End Function
    ''' <summary>
    ''' Reports whether the hardware the configured camera type needs is present. DO_NOTHING passes,
    ''' ESP300Plus needs either port connected, the two USB types need at least one detected camera,
    ''' and GigE needs the map file to load and each configured slot 1 to 6 to match an enabled
    ''' camera. camName ends as the MAC of the last configured GigE camera not found, or empty.
    ''' Other types, and any exception, give False.
    ''' </summary>
    Public Function VsCheckHardware(ByRef camName As String) As Boolean


        Dim result As Boolean = False
        camName = ""
        Dim succeeded As Boolean
        Dim Rc As Integer
        Try
            Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
            Rc = vsEnvInfo.Inq()
            Select Case vsCameraType
                Case VisionEnviron.AcquireHardware.DO_NOTHING
                    result = True ' Process specifies that no hardware is required
                Case VisionEnviron.AcquireHardware.ESP300Plus

                    If (Rc = 0) Then

                        If (vsEnvInfo.iPortDevice(0).iIPort2Connected > 0) Then
                            result = True
                        End If
                        If (vsEnvInfo.iPortDevice(0).iIPort6Connected > 0) Then
                            result = True
                        End If
                    End If
                Case VisionEnviron.AcquireHardware.AVT_GIGE

                    ' The GigE check starts only when at least one GigE camera is detected; with
                    ' none the result stays False.
                    If (vsEnvInfo.iNumGenieCamsDetected > 0) Then
                        Dim CameraMapFileName As String = ""
                        Select Case vsCameraType
                            Case VisionEnviron.AcquireHardware.AVT_GIGE
                                CameraMapFileName = VsAppPath & VsCameraMapFile
                        End Select
                        ' Extra instances use their own map file: with vsMultiInstanceIndex 2 the
                        ' file name gets a trailing 3.
                        If (vsMultiInstanceIndex > 0) Then
                            CameraMapFileName &= (vsMultiInstanceIndex + 1)
                        End If

                        ' GenieLoadMap replaces vsCamInfo with the file's contents before the
                        ' slots are checked.
                        result = GenieLoadMap(CameraMapFileName)
                        If result Then
                            ' A nonzero return is a map that failed to load.
                            result = False
                            Exit Try
                        End If
                        ' Check if all the configured cameras listed in the camera map were discovered.
                        '   If not return false so require camera map to be reset

                        succeeded = True
                        For ix As Integer = 1 To 6
                            ' The Integer length converts to Boolean, so any non-empty MAC counts
                            ' as a configured slot.
                            If (vsCamInfo(ix).MacAddress.Length) Then
                                Dim found As Boolean = False
                                For i As Integer = 0 To vsEnvInfo.iNumGenieCamsDetected - 1


                                    ' A camera counts only when its MAC matches without regard to
                                    ' case and the environment reports yEnabled exactly 1.
                                    If vsEnvInfo.GenieCameras(i).MACname.ToLower = vsCamInfo(ix).MacAddress.ToLower AndAlso vsEnvInfo.GenieCameras(i).yEnabled = 1 Then
                                        found = True
                                        Exit For
                                    End If
                                Next

                                If Not found Then
                                    camName = vsCamInfo(ix).MacAddress
                                    succeeded = False
                                End If

                            End If

                        Next
                        result = succeeded
                    End If
                Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK
                    ' The USB types need only one detected camera; the map itself is not checked
                    ' here.
                    If (vsEnvInfo.iNumDSCamsDetected <= 0) Then Exit Try
                    result = True

                Case VisionEnviron.AcquireHardware.QV_PULSESTEAK_500
                    If (vsEnvInfo.iNumUEyeCamsDetected <= 0) Then Exit Try
                    result = True

            End Select
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Builds a default vsCamInfo from the hardware without reading any file. It writes into
    ''' existing slot objects, so vsCamInfo must already hold objects up to the highest slot
    ''' touched: vsMaxCamera for DO_NOTHING and the DirectShow-camera and GigE types, 6 for
    ''' ESP300Plus. The DirectShow-camera and GigE branches return True when at least one camera was
    ''' detected and mapped.
    ''' </summary>
    Public Function InitCameraMap() As Boolean
        Dim iCnt As Integer
        Dim returnval As Boolean = False


        Logging.LogFile.WriteLine("InitCameraMap." & vsCameraType.ToString())
        Select Case vsCameraType
            Case VisionEnviron.AcquireHardware.DO_NOTHING
                ' DO_NOTHING clears all slots up to vsMaxCamera: no addresses, disabled, physical
                ' camera 0, sizes taken from vsFrameWidth and vsFrameHeight.
                For iCnt = 1 To vsMaxCamera
                    vsCamInfo(iCnt).FrameHeight = vsFrameWidth
                    vsCamInfo(iCnt).FrameWidth = vsFrameHeight
                    vsCamInfo(iCnt).IpAddress = ""
                    vsCamInfo(iCnt).IsEnabled = False
                    vsCamInfo(iCnt).MacAddress = ""
                    vsCamInfo(iCnt).PhysicalCamera = 0
                Next
                returnval = True
            Case VisionEnviron.AcquireHardware.ESP300Plus
                Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                Dim Rc As Integer = vsEnvInfo.Inq()
                If (Rc <> 0) Then

                    Return False
                End If
                ' Init port 2
                If (vsEnvInfo.iPortDevice(0).iIPort2Connected > 0) Then
                    ' Port 2 fills slots 1 to 6 with the port's addresses and physical cameras 0
                    ' to 5, and enables only slots 1 and 3.
                    returnval = True
                    For iCnt = 1 To 6
                        vsCamInfo(iCnt).FrameHeight = 640
                        vsCamInfo(iCnt).FrameWidth = 480
                        vsCamInfo(iCnt).IpAddress = vsEnvInfo.iPortDevice(0).IPname
                        vsCamInfo(iCnt).IsEnabled = False
                        vsCamInfo(iCnt).MacAddress = vsEnvInfo.iPortDevice(0).MACname
                        vsCamInfo(iCnt).PhysicalCamera = iCnt - 1
                    Next

                    vsCamInfo(1).IsEnabled = True
                    vsCamInfo(3).IsEnabled = True

                End If

                ' Init port 6
                If (vsEnvInfo.iPortDevice(0).iIPort6Connected > 0) Then
                    ' Port 6 enables all six slots; when both ports are connected this block runs
                    ' last and its settings win.
                    returnval = True
                    For iCnt = 1 To 6
                        vsCamInfo(iCnt).FrameHeight = 640
                        vsCamInfo(iCnt).FrameWidth = 480
                        vsCamInfo(iCnt).IpAddress = vsEnvInfo.iPortDevice(0).IPname
                        vsCamInfo(iCnt).IsEnabled = True
                        vsCamInfo(iCnt).MacAddress = vsEnvInfo.iPortDevice(0).MACname
                        vsCamInfo(iCnt).PhysicalCamera = iCnt - 1
                    Next
                End If

            Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK
                '*****DirectShow Camera Support
                Try

                    Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                    Dim rcDs As Integer = vsEnvInfo.Inq()
                    If (rcDs <> 0) Then
                        returnval = False
                        Exit Try
                    End If

                    If vsEnvInfo.iNumDSCamsDetected > 0 Then
                        returnval = True
                        ' The first two DirectShow cameras are set to resolution index 1 at 640 by
                        ' 480 and applied before the slots are filled from the environment's
                        ' entries.
                        vsEnvInfo.DirectShowCameras(0).iSelectedResolution = 1
                        vsEnvInfo.DirectShowCameras(0).iWidth = 640
                        vsEnvInfo.DirectShowCameras(0).iHeight = 480
                        vsEnvInfo.DirectShowCameras(1).iSelectedResolution = 1
                        vsEnvInfo.DirectShowCameras(1).iWidth = 640
                        vsEnvInfo.DirectShowCameras(1).iHeight = 480
                        vsEnvInfo.Set()

                        For iCnt = 1 To vsEnvInfo.iNumDSCamsDetected
                            ' At most vsMaxCamera cameras are mapped; further detected cameras are
                            ' ignored.
                            If (iCnt > vsMaxCamera) Then Exit For
                            vsCamInfo(iCnt).FrameHeight = vsEnvInfo.DirectShowCameras(iCnt - 1).iHeight
                            vsCamInfo(iCnt).FrameWidth = vsEnvInfo.DirectShowCameras(iCnt - 1).iWidth
                            vsCamInfo(iCnt).IsEnabled = True
                            ' These cameras have no MAC, so the slot number is stored as the name,
                            ' the same placeholder LoadCameraMap uses.
                            vsCamInfo(iCnt).MacAddress = CStr(iCnt)
                            vsCamInfo(iCnt).PhysicalCamera = vsEnvInfo.DirectShowCameras(iCnt - 1).iVirtualCamNum
                        Next

                        ' Slots after the detected count, up to vsMaxCamera, are disabled.
                        For iCnt = vsEnvInfo.iNumDSCamsDetected + 1 To vsMaxCamera
                            vsCamInfo(iCnt).IsEnabled = False
                        Next

                    End If
                Catch ex As Exception
                    Logging.LogFile.WriteLine("InitCameraMap.Exception: " & ex.Message & " : " & ex.Source)
                    returnval = False
                End Try

                Return returnval

            Case VisionEnviron.AcquireHardware.AVT_GIGE
                '*****GenieCamera Support
                Try

                    Dim vsEnvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                    Dim rcGenie As Integer = vsEnvInfo.Inq()
                    If (rcGenie <> 0) Then
                        returnval = False
                        Exit Try
                    End If

                    Dim i As Integer
                    If vsEnvInfo.iNumGenieCamsDetected > 0 Then
                        returnval = True
                        For i = 1 To vsEnvInfo.iNumGenieCamsDetected
                            If (i > vsMaxCamera) Then Exit For
                            vsCamInfo(i).FrameHeight = vsEnvInfo.GenieCameras(i - 1).iHeight
                            vsCamInfo(i).FrameWidth = vsEnvInfo.GenieCameras(i - 1).iWidth
                            vsCamInfo(i).IsEnabled = True
                            ' GigE slots are keyed by MAC name, which CheckCameraMap and
                            ' VsCheckHardware match against later.
                            vsCamInfo(i).MacAddress = vsEnvInfo.GenieCameras(i - 1).MACname
                            vsCamInfo(i).PhysicalCamera = vsEnvInfo.GenieCameras(i - 1).iVirtualCamNum
                        Next

                        For i = vsEnvInfo.iNumGenieCamsDetected + 1 To vsMaxCamera
                            vsCamInfo(i).IsEnabled = False
                        Next

                    End If
                Catch ex As Exception
                    returnval = False
                End Try

                Return returnval
                '*******************
        End Select
    End Function
    ''' <summary>
    ''' Builds a RobotVisionCalib on vsCamI from the four point pairs of a RobotTranslation, image x
    ''' and y against robot x, y and z, and runs it. Because it uses vsCamI, the target camera must
    ''' be selected first. Any error shows a message and returns Nothing.
    ''' </summary>
    Public Function SetRobotTranslationMatrix(ByVal RobotTranslationObject As RobotTranslation) As RobotVisionCalib
        Try
            Dim RobCal As New RobotVisionCalib(vsCamI.oCamImage, 4)
            Dim index As Integer

            ' Exactly four points are copied, matching the point count the RobotVisionCalib was
            ' created with.
            For index = 0 To 3
                RobCal.dImagePts(index, 0) = RobotTranslationObject.VisionCalLoc(index, 0)
                RobCal.dImagePts(index, 1) = RobotTranslationObject.VisionCalLoc(index, 1)

                RobCal.dRobotPts(index, 0) = RobotTranslationObject.RobotCalLoc(index, 0)
                RobCal.dRobotPts(index, 1) = RobotTranslationObject.RobotCalLoc(index, 1)
                RobCal.dRobotPts(index, 2) = RobotTranslationObject.RobotCalLoc(index, 2)
            Next
            RobCal.DoIt()
            Return RobCal

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Setting Translation Matrix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Applies vsZoomFactor to the window and re-initializes each tool with a Graphics from the
    ''' panel. ZoomValue is not read, so the global must hold the new factor before the call. Each
    ''' tool's camera is selected before its InitTool, which leaves the last tool's camera selected
    ''' afterwards.
    ''' </summary>
    Public Sub SetZoomFactor(ByVal ZoomValue As Single)

        vsWindow1.VsZoomFactor(vsZoomFactor)
        Dim vsGraphics As Graphics = vsWindow1.vsPanel.CreateGraphics()

        Dim vsTempTool As IVisionTool
        For Each vsTempTool In vsToolList
            SelectCamera(vsTempTool.camera)
            vsTempTool.InitTool(Nothing, Nothing, vsGraphics)

        Next

    End Sub

    ' if (isLive) turns on live video-based acquire
    Public Function LiveVideo(ByVal isLive As Boolean) As Boolean
        ' if mode is already set to whatever isLive is
        If (isLive = isLiveVideo) Then
            ' Nothing changes, and False is returned, when live mode is already in the requested
            ' state or the current camera slot is disabled.
            Exit Function
        ElseIf (Not vsCamInfo(VsGlobal.vsCamNum).IsEnabled) Then
            Exit Function
        End If

        Dim StatusBool As Boolean

        If (isLive) Then
            ' Added for Maximum Possible Frame rate
            Select Case vsCameraType
                Case VisionEnviron.AcquireHardware.ITEC_PULSESTICK

                    Dim irc As Integer
                    Dim Dsindex As Integer = vsUsbCamera.DirectShowCameraIndex(vsCamNum)
                    Dim AoiCamEnv As New CamImage.CamImageInfo(vsCamI.oCamImage)

                    irc = AoiCamEnv.Inq


                    ' The capture AOI that SetAOI enables is switched off before going live on the
                    ' DirectShow-camera type, so live video uses the full frame.
                    AoiCamEnv.yEnableCaptureAOI = CamImage.STATE.OFF
                    irc = AoiCamEnv.Set()

                Case VisionEnviron.AcquireHardware.QV_PULSESTEAK_500

                Case VisionEnviron.AcquireHardware.AVT_GIGE

                    Dim rc1 As Integer
                    Dim vsEnv1Info As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
                    rc1 = vsEnv1Info.Inq()

                    ' The GigE environment's live frame-rate limit is taken from vsLiveFrameRate
                    ' each time live mode starts.
                    vsEnv1Info.iMaxLiveFrameRate = vsLiveFrameRate
                    rc1 = vsEnv1Info.Set()

            End Select

            ' LiveAcquire(-1) starts and LiveAcquire(0) stops live acquisition; isLiveVideo
            ' follows the request whatever status comes back.
            StatusBool = vsCamI.LiveAcquire(-1)
            isLiveVideo = True
        Else
            isLiveVideo = False
            StatusBool = vsCamI.LiveAcquire(0)
        End If


        Return StatusBool
    End Function

    ' Resets active buffer and pixl window
    Public Sub SelectBuffer(ByVal CamNum As Integer, ByVal forceSwitch As Boolean, ByVal updateDisplay As Boolean)


        ' Switches the active camera and clears its tool graphics. On the DirectShow-camera type
        ' the stored mode, size and reverse bit for CamNum are pushed to the environment on every
        ' call, before and apart from the switch. The switch itself happens only when CamNum
        ' differs from vsCamNum or forceSwitch is set.
        Try
            If (vsCameraType = VisionEnviron.AcquireHardware.ITEC_PULSESTICK) Then
                Dim Rc As Integer = vsEnvInfo.Inq
                vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iSelectedResolution = vsUsbCamera.DirectShowCameraMode(CamNum)
                vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iWidth = vsUsbCamera.FrameWidth(CamNum)
                vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).iHeight = vsUsbCamera.FrameHeight(CamNum)
                ' Only bit 0 of UserIntData is passed as the reverse-order flag.
                vsEnvInfo.DirectShowCameras(vsUsbCamera.DirectShowCameraIndex(CamNum)).yReverseOrder = vsUsbCamera.UserIntData(CamNum) And 1
                vsEnvInfo.Set()
            End If

            If (((CamNum <> vsCamNum) Or forceSwitch)) Then
                If (CamNum >= 0 And CamNum <= vsCamBuffer.Length - 1) Then
                    SelectCamera(CamNum)
                    ' clear graphics layer
                    vsCamI.EraseToolGraphics(vsCamI.oCamImage)

                    ' Display cleared layer
                    If (updateDisplay) Then
                        ' Only with updateDisplay is the newly selected buffer displayed;
                        ' otherwise the window keeps its last image.
                        vsEnv.Display(vsCamBuffer(CamNum).oCamImage, -1, -1)
                    End If
                    Dim pOff As New PointF()
                    pOff.X = 1.0 : pOff.Y = 1.0

                Else
                    ' An illegal number clears the selection to Nothing and -1 and names the
                    ' window none.
                    MessageBox.Show("Illegal Camera Selection " & CamNum, "Illegal Value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    vsCamI = Nothing
                    vsCamNum = -1
                    vsWindow1.Text = "none"
                    vsCurrentCalFile(vsCamNum) = "none"
                    Exit Sub
                End If
                vsCamNum = CamNum
            End If
        Catch ex As Exception
            Logging.LogFile.WriteLine("VsSelectCamera: " + ex.Message)
            MessageBox.Show(ex.Message, "Error selecting camera", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Points vsCamI and vsCamNum at buffer CamNum, valid from 0 to the top of vsCamBuffer. An
    ''' out-of-range number shows an error and clears both; exceptions are logged and rethrown to
    ''' the caller.
    ''' </summary>
    Public Sub SelectCamera(ByVal CamNum As Integer)

        Try
            If (CamNum >= 0 And CamNum <= vsCamBuffer.Length - 1) Then
                vsCamI = vsCamBuffer(CamNum)
                vsCamNum = CamNum

            Else
                MessageBox.Show("Illegal Camera Selection " & CamNum, "Illegal Value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                vsCamI = Nothing
                vsCamNum = -1
                vsWindow1.Text = "none"
            End If
        Catch ex As Exception
            Logging.LogFile.WriteLine("SelectCamera.CamNum = " & CamNum & " Exception: " & ex.Message & " : " & ex.Source)
            Throw (ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws axis-aligned edit handles: top, left, right and bottom as filled squares with a light
    ''' outline, and the angle handle as a larger gradient circle, each skipped when Nothing.
    ''' Positions and HandleSize are in tool units, which RectangleVis2PC turns into window pixels.
    ''' </summary>
    Public Sub vsDrawHandles(ByVal eGraphic As Graphics, ByVal oTopHandle As Vs.GHandle, _
                          ByVal oLeftHandle As Vs.GHandle, ByVal oRightHandle As Vs.GHandle, _
                          ByVal oBottomHandle As Vs.GHandle, ByVal oAngleHandle As Vs.GHandleRotate, _
                          ByVal ColorDark As Drawing.Color, ByVal ColorLight As Drawing.Color, ByVal HandleSize As Double)
        Dim mRectangle As Rectangle
        Dim mLGBrush As Drawing2D.LinearGradientBrush
        Dim Size As Single = CType(HandleSize, Single)

        mRectangle = New Rectangle()

        ' Draw top handle
        If (oTopHandle IsNot Nothing) Then
            mRectangle = RectangleVis2PC(oTopHandle.XPos, oTopHandle.Ypos, Size, Size)

            ' A gradient brush with the same colour at both ends fills the square in that single
            ' colour.
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
        End If

        ' Draw left handle
        If (oLeftHandle IsNot Nothing) Then
            mRectangle = RectangleVis2PC(oLeftHandle.XPos, oLeftHandle.Ypos, Size, Size)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
        End If

        ' Draw right handle
        If (oRightHandle IsNot Nothing) Then
            mRectangle = RectangleVis2PC(oRightHandle.XPos, oRightHandle.Ypos, Size, Size)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
        End If

        ' Draw bottom handle
        If (oBottomHandle IsNot Nothing) Then
            mRectangle = RectangleVis2PC(oBottomHandle.XPos, oBottomHandle.Ypos, Size, Size)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
        End If

        ' Draw angle handle
        If (oAngleHandle IsNot Nothing) Then
            ' The angle handle is 1.25 times the square size and shades from light to dark along
            ' its diagonal.
            mRectangle = RectangleVis2PC(oAngleHandle.XPos, oAngleHandle.YPos, Size * 1.25, Size * 1.25)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            eGraphic.FillEllipse(mLGBrush, mRectangle)
        End If
    End Sub
    ''' <summary>
    ''' Rotated form of the handle drawing, with an optional arc and guide line around the angle
    ''' handle. Handle positions follow the tool's rotation, each square is drawn turned to match,
    ''' and the Graphics transform is reset after every handle, so the caller gets the Graphics back
    ''' untransformed.
    ''' </summary>
    Public Sub vsDrawHandles(ByVal eGraphic As Graphics, ByVal Angle As Single, ByVal Center As PointF, _
                          ByVal oTopHandle As Vs.GHandle, ByVal oLeftHandle As Vs.GHandle, ByVal oRightHandle As Vs.GHandle, _
                          ByVal oBottomHandle As Vs.GHandle, ByVal oAngleHandle As Vs.GHandleRotate, _
                          ByVal ColorDark As Drawing.Color, ByVal ColorLight As Drawing.Color, _
                          ByVal HandleSize As Single, ByVal Diameter As Single, ByVal MinAngle As Single, ByVal MaxAngle As Single)
        Dim mRectangle As Rectangle
        Dim mLGBrush As Drawing2D.LinearGradientBrush
        Dim Size As Single = HandleSize
        Dim mMatrix As Drawing2D.Matrix
        Dim mmatrix2 As Drawing2D.Matrix

        mRectangle = New Rectangle()

        mMatrix = New Drawing2D.Matrix
        mmatrix2 = New Drawing2D.Matrix
        ' Angle is in degrees, as Matrix.RotateAt expects; the rotation is about Center in tool
        ' units.
        mMatrix.RotateAt(Angle, Center, Drawing2D.MatrixOrder.Append)


        ' Draw top handle
        If (oTopHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oTopHandle.XPos : TempArr(0).Y = oTopHandle.Ypos

            ' The handle position is rotated about Center in tool units before conversion to the
            ' window.
            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            ' The square is turned by -Angle about its own window centre; the transform and matrix
            ' are reset after drawing so the next handle starts from no rotation.
            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()

        End If

        ' Draw left handle
        If (oLeftHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oLeftHandle.XPos : TempArr(0).Y = oLeftHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()

        End If

        ' Draw right handle
        If (oRightHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oRightHandle.XPos : TempArr(0).Y = oRightHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()
        End If

        ' Draw bottom handle
        If (oBottomHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oBottomHandle.XPos : TempArr(0).Y = oBottomHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()
        End If


        ' Draw angle handle
        If (oAngleHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF

            TempArr(0).X = oAngleHandle.XPos : TempArr(0).Y = oAngleHandle.YPos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size * 1.25, Size * 1.25)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            eGraphic.FillEllipse(mLGBrush, mRectangle)

            ' With a nonzero Diameter and a span MaxAngle - MinAngle strictly between 0 and 360, a
            ' light grey arc is drawn on the circle of that diameter around Center over the part
            ' outside the span: MinAngle -45, MaxAngle 45 and Angle 0 start at 45 degrees and
            ' sweep 270. A full or empty span draws no arc.
            If (Diameter <> 0) Then
                Dim deltaAngle As Single = MaxAngle - MinAngle

                If (deltaAngle < 360.0 And deltaAngle > 0.0) Then

                    Dim tmpPt As New PointF()
                    Dim tmpRect As New Rectangle()
                    tmpRect = RectangleVis2PC(Center.X, Center.Y, Diameter, Diameter)
                    Dim rgbColor As System.Drawing.Color = Drawing.Color.LightGray

                    Dim rpen As New Pen(rgbColor)
                    rpen.Width = 1
                    Dim begA As Single = -Angle + deltaAngle / 2
                    Dim deltaAng As Single = 360.0 - deltaAngle
                    eGraphic.DrawArc(rpen, tmpRect, begA, deltaAng)
                    eGraphic.ResetTransform()
                    mmatrix2.Reset()
                End If


                ' draw line


                TempArr = New Drawing.PointF() {New Drawing.PointF}
                Dim tmpstart() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF}
                TempArr(0).X = oAngleHandle.XPos : TempArr(0).Y = oAngleHandle.YPos
                ' 0.7071 is cos 45 degrees, so this is the point at radius Diameter/2 on the
                ' diagonal at -X and -Y from Center; after both it and the handle are rotated by
                ' Angle, a line joins them.
                tmpstart(0).X = Center.X - (Diameter / 2.0! * 0.7071) : tmpstart(0).Y = Center.Y - (Diameter / 2.0! * 0.7071)
                mMatrix.TransformPoints(TempArr)
                mMatrix.TransformPoints(tmpstart)

                Dim mlineRectA As New Rectangle
                Dim mlineRectB As New Rectangle
                ' Zero-size rectangles serve as point conversions; only their corners are used as
                ' the line ends.
                mlineRectA = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, 0, 0)
                mlineRectB = RectangleVis2PC(tmpstart(0).X, tmpstart(0).Y, 0, 0)

                eGraphic.DrawLine(New Pen(ColorLight), mlineRectA.X, mlineRectA.Y, mlineRectB.X, mlineRectB.Y)

            End If


        End If
    End Sub

    ''' <summary>
    ''' Fills a circle of Size tool units at Center in ResColor; vsDrawResultsColor draws each
    ''' colour result through it. The matrix is identity, so Center is converted unchanged.
    ''' </summary>
    Public Sub vsDrawColor(ByVal eGraphic As Graphics, ByVal Center As PointF, ByVal ResColor As Color, ByVal Size As Single)

        ' Draw color marker
        Dim mRectangle As Rectangle
        Dim mLGBrush As Drawing2D.LinearGradientBrush
        Dim hSize As Single = CType(HandleSize, Single)
        Dim mMatrix As Drawing2D.Matrix
        Dim mmatrix2 As Drawing2D.Matrix

        mRectangle = New Rectangle()

        mMatrix = New Drawing2D.Matrix
        mmatrix2 = New Drawing2D.Matrix

        Dim TempArr() As Drawing.PointF
        Dim ColorValue As Drawing.Color

        TempArr = New Drawing.PointF() {New Drawing.PointF}
        ColorValue = ResColor
        TempArr(0).X = Center.X : TempArr(0).Y = Center.Y
        mMatrix.TransformPoints(TempArr)
        mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

        mLGBrush = New Drawing2D.LinearGradientBrush _
                (mRectangle, ColorValue, ColorValue, Drawing2D.LinearGradientMode.ForwardDiagonal)
        eGraphic.FillEllipse(mLGBrush, mRectangle)

    End Sub

    ''' <summary>
    ''' Same rotated handle drawing as the overload with the arc, without the arc and guide line for
    ''' the angle handle.
    ''' </summary>
    Public Sub vsDrawHandlesOld(ByVal eGraphic As Graphics, ByVal Angle As Single, ByVal Center As PointF, _
                    ByVal oTopHandle As Vs.GHandle, ByVal oLeftHandle As Vs.GHandle, ByVal oRightHandle As Vs.GHandle, _
                    ByVal oBottomHandle As Vs.GHandle, ByVal oAngleHandle As Vs.GHandleRotate, _
                    ByVal ColorDark As Drawing.Color, ByVal ColorLight As Drawing.Color, ByVal HandleSize As Single)
        Dim mRectangle As Rectangle
        Dim mLGBrush As Drawing2D.LinearGradientBrush
        Dim Size As Single = HandleSize
        Dim mMatrix As Drawing2D.Matrix
        Dim mmatrix2 As Drawing2D.Matrix

        mRectangle = New Rectangle()

        mMatrix = New Drawing2D.Matrix
        mmatrix2 = New Drawing2D.Matrix
        mMatrix.RotateAt(Angle, Center, Drawing2D.MatrixOrder.Append)


        ' Draw top handle
        If (oTopHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oTopHandle.XPos : TempArr(0).Y = oTopHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()

        End If

        ' Draw left handle
        If (oLeftHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oLeftHandle.XPos : TempArr(0).Y = oLeftHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()

        End If

        ' Draw right handle
        If (oRightHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oRightHandle.XPos : TempArr(0).Y = oRightHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()
        End If

        ' Draw bottom handle
        If (oBottomHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oBottomHandle.XPos : TempArr(0).Y = oBottomHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()
        End If


        ' Draw angle handle
        If (oAngleHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oAngleHandle.XPos : TempArr(0).Y = oAngleHandle.YPos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size * 1.25, Size * 1.25)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            eGraphic.FillEllipse(mLGBrush, mRectangle)
        End If
    End Sub
    ''' <summary>
    ''' Draws handles at pixel positions from CalcArcLineFitterHandles: four 9-pixel edge squares
    ''' and, when doesRotate, an 11-pixel circle at the corner handle. The vsCamI parameter hides
    ''' the module field, so the caller's image supplies the pixel scale.
    ''' </summary>
    Public Sub vsDrawHandles2(ByVal eGraphics As Graphics, ByVal vsCamI As CamImage, ByVal Center As PointF, ByVal Angle As Double, _
                               ByVal Width As Double, ByVal height As Double, ByVal ColorDark As Color, ByVal ColorLight As Color, ByVal doesRotate As Boolean)
        Dim hlgBrush As Drawing2D.LinearGradientBrush
        Dim HArr(,) As Double = Nothing
        Dim center2(2) As Double
        Dim HandleSize As Double = 9.0#
        Dim HandleSize2 As Double = 11.0#

        center2(0) = Center.X
        center2(1) = Center.Y

        CalcArcLineFitterHandles(vsCamI, center2, Angle, Width, height, HArr)
        Dim hrect As New Rectangle
        For i As Integer = 0 To 3
            ' Image pixel to window: (x + 0.5) and (y - 0.5) times vsFrameScale, less half the
            ' handle so the square is centred. For pixel (100, 50) at scale 2, X = CInt(196.5) =
            ' 196 and Y = CInt(94.5) = 94, since CInt rounds halves to even.
            hrect.X = CInt((HArr(i, 0) + 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Y = CInt((HArr(i, 1) - 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Width = CInt(HandleSize)
            hrect.Height = CInt(HandleSize)
            hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphics.FillRectangle(hlgBrush, hrect)
            eGraphics.DrawRectangle(New Pen(ColorLight), hrect)
        Next

        ' The rotation handle sits at the corner returned in row 4 and uses the larger 11-pixel
        ' size.
        If (doesRotate) Then
            hrect.X = CInt((HArr(4, 0) + 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Y = CInt((HArr(4, 1) - 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Width = CInt(HandleSize2)
            hrect.Height = CInt(HandleSize2)
            hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            eGraphics.FillEllipse(hlgBrush, hrect)
        End If

    End Sub
    ''' <summary>
    ''' Arc-finder handles: the same four squares as vsDrawHandles2, the corner circle drawn in
    ''' every case and centred on its own size, and the excluded-angle arc when Diameter is nonzero,
    ''' computed as in the rotated vsDrawHandles overload.
    ''' </summary>
    Public Sub vsDrawHandlesArcFinder(ByVal eGraphics As Graphics, ByVal vsCamI As CamImage, ByVal Center() As Double, ByVal Angle As Double, _
                            ByVal Width As Double, ByVal height As Double, ByVal ColorDark As Color, ByVal ColorLight As Color, ByVal Diameter As Double, _
                            ByVal MinAngle As Double, ByVal MaxAngle As Double)
        Dim HArr(,) As Double = Nothing
        Dim hlgBrush As Drawing2D.LinearGradientBrush
        Dim mMatrix As Drawing2D.Matrix
        Dim HandleSize As Double = 9.0#
        Dim HandleSize2 As Double = 11.0#

        mMatrix = New Drawing2D.Matrix
        Dim i As Integer

        Dim refPof As New PointF
        Dim refTransform As New Drawing2D.Matrix

        refPof.X = CType(Center(0), Single)
        refPof.Y = CType(Center(1), Single)

        'transform is centered on the inspection frame center
        '  passed in draw should be the WxH from the center thus needing zero offet for x,y for transform masking
        mMatrix.RotateAt(CType(Angle, Single), refPof, Drawing2D.MatrixOrder.Append)


        ' Handle pixels come only from CalcArcLineFitterHandles; mMatrix is used afterwards only
        ' for the point on the circle.
        CalcArcLineFitterHandles(vsCamI, Center, Angle, Width, height, HArr)
        Dim hrect As New Rectangle
        For i = 0 To 3
            hrect.X = CInt((HArr(i, 0) + 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Y = CInt((HArr(i, 1) - 0.5) * vsFrameScale - HandleSize / 2)
            hrect.Width = CInt(HandleSize)
            hrect.Height = CInt(HandleSize)
            hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
            eGraphics.FillRectangle(hlgBrush, hrect)
            eGraphics.DrawRectangle(New Pen(ColorLight), hrect)
        Next

        'Shift rotated angle handle to Center X,Y
        hrect.X = CInt((HArr(4, 0) + 0.5) * vsFrameScale - HandleSize2 / 2)
        hrect.Y = CInt((HArr(4, 1) - 0.5) * vsFrameScale - HandleSize2 / 2)
        hrect.Width = CInt(HandleSize2)
        hrect.Height = CInt(HandleSize2)
        hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
        eGraphics.FillEllipse(hlgBrush, hrect)

        If (Diameter <> 0) Then
            Dim deltaAngle As Double = MaxAngle - MinAngle

            If (deltaAngle < 360.0 And deltaAngle > 0.0) Then

                Dim tmpPt As New PointF()
                Dim rectC As New Rectangle()
                rectC = RectangleVis2PC(Center(0), Center(1), Diameter, Diameter)
                Dim rgbColor As System.Drawing.Color = Drawing.Color.LightGray

                Dim rpen As New Pen(rgbColor)
                rpen.Width = 1


                ' Arc start and sweep as in the rotated vsDrawHandles overload: span 120 with
                ' Angle 30 starts at 30 degrees and sweeps 240.
                Dim begA As Double = -Angle + deltaAngle / 2
                Dim deltaAng As Double = 360.0 - deltaAngle
                eGraphics.DrawArc(rpen, rectC, CType(begA, Single), CType(deltaAng, Single))
                eGraphics.ResetTransform()
                refTransform.Reset()
            End If


            Dim TempArr(0) As Drawing.PointF

            TempArr(0).X = CType(Center(0) - (Diameter / 2.0 * 0.7071), Single)
            TempArr(0).Y = CType(Center(1) - (Diameter / 2.0 * 0.7071), Single)

            hrect.X = CInt((HArr(4, 0) + 0.5) * vsFrameScale)
            hrect.Y = CInt((HArr(4, 1) - 0.5) * vsFrameScale)
            mMatrix.TransformPoints(TempArr)
            Dim mlineRectB As New Rectangle

            mlineRectB = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, 0, 0)

        End If
    End Sub
    ''' <summary>
    ''' Edge-locator handles: a 9-pixel square at the start point and an 11-pixel circle at the far
    ''' end, both placed from CalcEdgeLocatorHandles pixels.
    ''' </summary>
    Public Sub vsDrawHandlesLinear(ByVal eGraphics As Graphics, ByVal vsCamI As CamImage, ByVal Start() As Double, ByVal Angle As Double, _
                            ByVal Length As Double, ByVal ColorDark As Color, ByVal ColorLight As Color)
        Dim HArr(,) As Double = Nothing
        Dim hlgBrush As Drawing2D.LinearGradientBrush
        Dim HandleSize As Double = 9.0#
        Dim HandleSize2 As Double = 11.0#

        CalcEdgeLocatorHandles(vsCamI, Angle, Start, Length, HArr)
        Dim hrect As New Rectangle

        hrect.X = CInt((HArr(0, 0) + 0.5) * vsFrameScale - HandleSize / 2)
        hrect.Y = CInt((HArr(0, 1) - 0.5) * vsFrameScale - HandleSize / 2)
        hrect.Width = CInt(HandleSize)
        hrect.Height = CInt(HandleSize)
        hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Vertical)
        eGraphics.FillRectangle(hlgBrush, hrect)
        eGraphics.DrawRectangle(New Pen(ColorLight), hrect)

        ' The end handle is 11 pixels and centred on its own size.
        hrect.X = CInt((HArr(1, 0) + 0.5) * vsFrameScale - HandleSize2 / 2)
        hrect.Y = CInt((HArr(1, 1) - 0.5) * vsFrameScale - HandleSize2 / 2)
        hrect.Width = CInt(HandleSize2)
        hrect.Height = CInt(HandleSize2)
        hlgBrush = New Drawing2D.LinearGradientBrush(hrect, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
        eGraphics.FillEllipse(hlgBrush, hrect)

    End Sub
    ''' <summary>
    ''' Two-handle rotated form for tools with only left, right and angle handles; same rotation
    ''' steps as the five-handle overload, without the arc, and the rotation matrix is reset at the
    ''' end.
    ''' </summary>
    Public Sub vsDrawHandles(ByVal eGraphic As Graphics, ByVal Angle As Single, ByVal Center As PointF, _
                        ByVal oLeftHandle As Vs.GHandle, ByVal oRightHandle As Vs.GHandle, ByVal oAngleHandle As Vs.GHandleRotate, _
                        ByVal ColorDark As Drawing.Color, ByVal ColorLight As Drawing.Color, ByVal HandleSize As Single)
        Dim mRectangle As Rectangle
        Dim mLGBrush As Drawing2D.LinearGradientBrush
        Dim Size As Single = HandleSize
        Dim mMatrix As Drawing2D.Matrix
        Dim mmatrix2 As Drawing2D.Matrix

        mRectangle = New Rectangle()

        mMatrix = New Drawing2D.Matrix
        mmatrix2 = New Drawing2D.Matrix
        mMatrix.RotateAt(Angle, Center, Drawing2D.MatrixOrder.Append)


        ' Draw left handle
        If (oLeftHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oLeftHandle.XPos : TempArr(0).Y = oLeftHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()

        End If

        ' Draw right handle
        If (oRightHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oRightHandle.XPos : TempArr(0).Y = oRightHandle.Ypos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size, Size)

            mmatrix2.RotateAt(-Angle, New PointF(mRectangle.X + mRectangle.Width / 2.0, mRectangle.Y + mRectangle.Height / 2.0), Drawing2D.MatrixOrder.Append)
            eGraphic.Transform = mmatrix2
            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorDark, ColorDark, Drawing2D.LinearGradientMode.Horizontal)
            eGraphic.FillRectangle(mLGBrush, mRectangle)
            eGraphic.DrawRectangle(New Pen(ColorLight), mRectangle)
            eGraphic.ResetTransform()
            mmatrix2.Reset()
        End If

        ' Draw angle handle
        If (oAngleHandle IsNot Nothing) Then
            Dim TempArr(0) As Drawing.PointF
            TempArr(0).X = oAngleHandle.XPos : TempArr(0).Y = oAngleHandle.YPos

            mMatrix.TransformPoints(TempArr)
            mRectangle = RectangleVis2PC(TempArr(0).X, TempArr(0).Y, Size * 1.25, Size * 1.25)

            mLGBrush = New Drawing2D.LinearGradientBrush _
              (mRectangle, ColorLight, ColorDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            eGraphic.FillEllipse(mLGBrush, mRectangle)

        End If
        mMatrix.Reset()
    End Sub
    ''' <summary>
    ''' Computes five handle points in image pixels for a rectangle given in tool units: rows 0 and
    ''' 1 are the midpoints of the +y and -y edges, rows 2 and 3 of the -x and +x edges, and row 4
    ''' the (-x, +y) corner, all rotated with the rectangle. Worked case: angle 0, 10 by 4 mm, 10
    ''' pixels per mm and centre pixel (200, 100) give (200, 80), (200, 120), (150, 100), (250, 100)
    ''' and (150, 80).
    ''' </summary>
    Public Sub CalcArcLineFitterHandles(ByVal vsCamImage As CamImage, ByVal dCenter() As Double, ByVal dAngle As Double, ByVal dWidth As Double, ByVal dHeight As Double, _
                         ByRef dHandles(,) As Double)

        Dim scale(1) As Double
        Dim vsICenter(1) As Double
        Dim delX, delY, delaX, delaY As Double
        Dim scaleX, scaleY As Double
        Dim radAngle As Double


        Dim dtmpTL As Double() = New Double(1) {}
        Dim dtmpBL As Double() = New Double(1) {}
        Dim dTL As Double() = New Double(1) {}
        Dim dBL As Double() = New Double(1) {}

        ReDim dHandles(4, 1)

        ' Degrees become radians with the sign reversed, so a positive tool angle turns the
        ' corners the other way in the sums below.
        radAngle = dAngle * PI / -180.0




        ' Get pixels per millimeter
        vsCamImage.PixelPerMM(dCenter, scale)

        scaleX = scale(0)
        ' The y factor is negated, so a positive tool offset in y lowers the pixel row.
        scaleY = -scale(1)

        ' Convert center to pixels for corner translation
        vsCamImage.MMToPixel(dCenter, vsICenter)
        ' The centre moves down one pixel row after conversion; CalcEdgeLocatorHandles applies the
        ' same shift.
        vsICenter(1) += 1.0


        ' Half width and half height components along the rotated axes
        delY = 0.5 * dHeight * Sin(radAngle)
        ' (delaX, delX) is the rotated half-width vector and (-delY, delaY) the rotated
        ' half-height vector.
        delaY = 0.5 * dHeight * Cos(radAngle)

        delX = 0.5 * dWidth * Sin(radAngle)
        delaX = 0.5 * dWidth * Cos(radAngle)



        ' Transform Corners to Pixel Coordinates

        dTL(0) = (delaX - delY) * scaleX + vsICenter(0)
        ' dTL, dBL, dtmpTL and dtmpBL are the corners at half-size offsets (+w, +h), (-w, +h),
        ' (+w, -h) and (-w, -h), scaled into pixels about the centre.
        dTL(1) = (delX + delaY) * scaleY + vsICenter(1)

        dBL(0) = (-delaX - delY) * scaleX + vsICenter(0)
        dBL(1) = (-delX + delaY) * scaleY + vsICenter(1)

        dtmpTL(0) = (delaX - -delY) * scaleX + vsICenter(0)
        dtmpTL(1) = (delX + -delaY) * scaleY + vsICenter(1)

        dtmpBL(0) = (-delaX - -delY) * scaleX + vsICenter(0)
        dtmpBL(1) = (-delX + -delaY) * scaleY + vsICenter(1)

        ' Each edge handle is the average of the two corners on that edge.
        dHandles(0, 0) = 0.5 * (dTL(0) + dBL(0))
        dHandles(0, 1) = 0.5 * (dTL(1) + dBL(1))

        dHandles(1, 0) = 0.5 * (dtmpBL(0) + dtmpTL(0))
        dHandles(1, 1) = 0.5 * (dtmpBL(1) + dtmpTL(1))


        dHandles(2, 0) = 0.5 * (dBL(0) + dtmpBL(0))
        dHandles(2, 1) = 0.5 * (dBL(1) + dtmpBL(1))

        dHandles(3, 0) = 0.5 * (dTL(0) + dtmpTL(0))
        dHandles(3, 1) = 0.5 * (dTL(1) + dtmpTL(1))

        dHandles(4, 0) = dBL(0)
        dHandles(4, 1) = dBL(1)


    End Sub
    ''' <summary>
    ''' Start and end points of an edge-locator line in image pixels: the end lies Length tool units
    ''' from Start along Angle in degrees, so Start (10, 20), Length 5 and Angle 90 give an end at
    ''' (10, 25) before conversion. Unlike CalcArcLineFitterHandles, the angle keeps its sign.
    ''' </summary>
    Private Sub CalcEdgeLocatorHandles(ByVal vsCamImage As CamImage, ByVal Angle As Double, ByVal Start() As Double, ByVal Length As Double, _
                       ByRef dHandles(,) As Double)
        Dim Pixelxy(1) As Double
        Dim Radangle As Double

        ReDim dHandles(1, 1)

        'Convert Start co-ords to pixels
        vsCamImage.MMToPixel(Start, Pixelxy)
        Pixelxy(1) += 1.0
        dHandles(0, 0) = Pixelxy(0)
        dHandles(0, 1) = Pixelxy(1)

        ' Use length of hypot for angle handle
        Radangle = Angle * PI / 180.0
        Pixelxy(0) = Start(0) + Length * Cos(Radangle)
        Pixelxy(1) = Start(1) + Length * Sin(Radangle)
        ' Converted in place; the same array is passed as source and result.
        vsCamImage.MMToPixel(Pixelxy, Pixelxy)
        Pixelxy(1) += 1.0
        dHandles(1, 0) = Pixelxy(0)
        dHandles(1, 1) = Pixelxy(1)
    End Sub
    ''' <summary>
    ''' Turns an offset given in a reference tool's frame into a position: the offset vector is
    ''' rotated by the selected result's Theta in degrees and added to that result's position.
    ''' Result (100, 50) with Theta 90 and offset (10, 0) gives (100, 60). No reference tool returns
    ''' the offset itself; no results, or an error reading them, returns (0, 0).
    ''' </summary>
    Public Function vsGetWorldPosition(ByVal vsBaseTool As IVisionTool, ByVal xOff As Double, ByVal yOff As Double) As PointF
        If (vsBaseTool Is Nothing) Then

            Return (New PointF((CType(xOff, Single)), CType(yOff, Single)))

        End If

        Try
            ' ResultCount is read inside a Try, so a tool whose results cannot be read gives (0,
            ' 0) instead of an exception.
            If (vsBaseTool.Results.ResultCount <= 0) Then
                Return New PointF()
            End If
        Catch ex As Exception

            Return New PointF()
        End Try

        Dim rotateMatrix As New Drawing2D.Matrix


        Try

            ' The rotation is built about the selected result's position, using its Theta in
            ' degrees.
            rotateMatrix.RotateAt(CType(vsBaseTool.Results.ResultSelected.Theta, Single), New PointF(CType(vsBaseTool.Results.ResultSelected.Xpos, Single), CType(vsBaseTool.Results.ResultSelected.Ypos, Single)), Drawing2D.MatrixOrder.Append)
        Catch

            Return New PointF()
        End Try

        Dim DeltaPoint() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF}
        DeltaPoint(0).X = CType(xOff, Single)
        DeltaPoint(0).Y = CType(yOff, Single)
        ' TransformVectors applies only the rotation part, so the RotateAt centre does not move
        ' the vector.
        rotateMatrix.TransformVectors(DeltaPoint)

        Dim rPt As New PointF()

        rPt.X = CType(vsBaseTool.Results.ResultSelected.Xpos + DeltaPoint(0).X, Single)
        rPt.Y = CType(vsBaseTool.Results.ResultSelected.Ypos + DeltaPoint(0).Y, Single)
        Return rPt


    End Function
    ''' <summary>
    ''' Same rotation and offset using a given result; Nothing returns the offset unchanged.
    ''' </summary>
    Public Function vsGetWorldPosition(ByVal RelToolRes As Vs.VisionResult, ByVal xOff As Double, ByVal yOff As Double) As PointF

        If (RelToolRes Is Nothing) Then Return New PointF(CType(xOff, Single), CType(yOff, Single))

        Dim rotateMatrix As New Drawing2D.Matrix
        rotateMatrix.RotateAt(CType(RelToolRes.Theta, Single), New PointF(CType(RelToolRes.Xpos, Single), CType(RelToolRes.Ypos, Single)), Drawing2D.MatrixOrder.Append)

        Dim DeltaPoint() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF}
        DeltaPoint(0).X = CType(xOff, Single)
        DeltaPoint(0).Y = CType(yOff, Single)
        rotateMatrix.TransformVectors(DeltaPoint)

        Return New PointF() With {.X = CType(RelToolRes.Xpos + DeltaPoint(0).X, Single), _
                                  .Y = CType(RelToolRes.Ypos + DeltaPoint(0).Y, Single)}


    End Function
    ''' <summary>
    ''' Same as the previous overload, also returning the position in CoordOut without the final
    ''' conversion to Single.
    ''' </summary>
    Public Function vsGetWorldPosition(ByVal RelToolRes As Vs.VisionResult, ByVal xOff As Double, ByVal yOff As Double, ByRef CoordOut() As Double) As PointF

        Dim rPt As New PointF

        If (RelToolRes Is Nothing) Then Return New PointF(CType(xOff, Single), CType(yOff, Single))

        Dim rotateMatrix As New Drawing2D.Matrix
        rotateMatrix.RotateAt(CType(RelToolRes.Theta, Single), New PointF(CType(RelToolRes.Xpos, Single), CType(RelToolRes.Ypos, Single)), Drawing2D.MatrixOrder.Append)

        Dim DeltaPoint() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF}
        DeltaPoint(0).X = CType(xOff, Single)
        DeltaPoint(0).Y = CType(yOff, Single)
        rotateMatrix.TransformVectors(DeltaPoint)

        rPt.X = CType(RelToolRes.Xpos + DeltaPoint(0).X, Single)
        rPt.Y = CType(RelToolRes.Ypos + DeltaPoint(0).Y, Single)


        ReDim CoordOut(1)

        CoordOut(0) = RelToolRes.Xpos + DeltaPoint(0).X
        CoordOut(1) = RelToolRes.Ypos + DeltaPoint(0).Y


        Return rPt
    End Function

    ' Given (Absolute) coordinates calculate relative coordinates for given Relative Tool
    Public Function vsGetRelativePosition(ByVal vsBaseTool As IVisionTool, ByVal xOff As Single, ByVal yOff As Single) As PointF
        ' Inverse of vsGetWorldPosition: subtracts result 1's position and rotates by -Theta, so
        ' (100, 60) against result (100, 50) with Theta 90 gives (10, 0). Selecting result 1
        ' changes the tool's selected result. No tool returns the point itself, no results returns
        ' (0, 0), and an error reading the count returns the point unchanged.
        If (vsBaseTool Is Nothing) Then
            Return New PointF(xOff, yOff)
        End If

        Try
            If (vsBaseTool.Results.ResultCount <= 0) Then
                Return New PointF()
            End If
        Catch
            Return New PointF(xOff, yOff)

        End Try

        ' Result 1 is selected explicitly here, while vsGetWorldPosition uses whichever result is
        ' already selected.
        vsBaseTool.Results.ResultSelect = 1

        Dim rotateMatrix As New Drawing2D.Matrix
        rotateMatrix.RotateAt(CType(-vsBaseTool.Results.ResultSelected.Theta, Single), New PointF(CType(vsBaseTool.Results.ResultSelected.Xpos, Single), CType(vsBaseTool.Results.ResultSelected.Ypos, Single)), Drawing2D.MatrixOrder.Append)
        Dim DeltaPoint() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF}
        DeltaPoint(0).X = CType(xOff - vsBaseTool.Results.ResultSelected.Xpos, Single)
        DeltaPoint(0).Y = CType(yOff - vsBaseTool.Results.ResultSelected.Ypos, Single)
        rotateMatrix.TransformVectors(DeltaPoint)

        Return DeltaPoint(0)


    End Function
    ' Given Total angle object has in world coordinates (i.e. angle it is actually on the part coordinates relative WCS)
    ' calculates the angle relative to the given Relative Tool (reference tool)
    Public Function vsGetRelativeAngle(ByVal vsBaseTool As IVisionTool, ByVal TotalAngle As Single) As Single
        ' Subtracts result 1's Theta from TotalAngle, so 30 less 10 gives 20; vsGetTotalAngle
        ' undoes it. No tool returns TotalAngle, no results returns 0, and result 1 becomes the
        ' selected result.
        If (vsBaseTool Is Nothing) Then
            Return CType(TotalAngle, Single)
        End If

        If (vsBaseTool.Results.ResultCount <= 0) Then
            Dim Pt As New Point()
            Return 0

        End If
        vsBaseTool.Results.ResultSelect = 1
        Dim ReturnAngle As Single
        ReturnAngle = CType(TotalAngle - vsBaseTool.Results.ResultSelected.Theta, Single)

        Return ReturnAngle
    End Function
    ' Given an angle relative to the given Relative Tool (reference tool)
    ' calculates the total angle in world coordinates
    Public Function vsGetTotalAngle(ByVal vsBaseTool As IVisionTool, ByVal RelAngle As Single) As Single

        'Return TotalAngle + Relative Angle
        If (vsBaseTool Is Nothing) Then
            ' Adds result 1's Theta to RelAngle, so 10 plus 20 gives 30. No tool returns RelAngle,
            ' no results returns 0, and result 1 becomes the selected result.
            Return CType(RelAngle, Single)
        End If
        If (vsBaseTool.Results.ResultCount <= 0) Then
            Dim Pt As New Point()
            Return 0

        End If

        vsBaseTool.Results.ResultSelect = 1

        Dim TotalAngle As Single
        TotalAngle = CType((vsBaseTool.Results.ResultSelected.Theta + RelAngle), Single)

        Return TotalAngle
    End Function
    ''' <summary>
    ''' Draws each result of Result as a frame, line or cross plus an optional label, then restores
    ''' the previously selected result and sets oIsDrawComplete. In edit mode the reference tool's
    ''' results are drawn first, in run mode. A failed status comes from a negative inspect status
    ''' or a nonzero error code, the error code winning. Failed results are red only in edit mode
    ''' and stay yellow in run mode; vsDrawResults uses red in both.
    ''' </summary>
    Public Sub vsDrawResults_iFrame(ByVal eGraphic As Graphics, ByVal ResultType As VsResultType, ByVal InspectLabel As InspectLabelType, ByVal AlignLabel As AlignType, ByVal oMode As OperationMode, ByRef oRelTool As IVisionTool, ByVal Result As Vs.ResultObject, ByRef oIsDrawComplete As Boolean, Optional ByVal SpecialArg As String = "")


        If (oRelTool IsNot Nothing And oMode = OperationMode.VsEditMode) Then

            oRelTool.DrawResults(OperationMode.VsRunMode)
        End If

        ' With overlay graphics off, run-mode drawing is skipped and still reported complete.
        If (vsGraphicOverlay = GraphicMode.GraphicOff And oMode = OperationMode.VsRunMode) Then
            oIsDrawComplete = True
            Exit Sub
        End If

        ' Nothing is drawn when there are no results or the flag is already set, so the set is
        ' drawn once until the caller clears oIsDrawComplete.
        If (Result.ResultCount <= 0 Or oIsDrawComplete) Then
            Exit Sub
        End If
        Dim ResCnt As Integer
        ' The current selection is saved because the loop selects every result in turn.
        Dim SavedIndex As Integer = Result.ResultSelect 'This is because drawing a result object did reset the resultSelect flag
        Dim tmpSelect As Integer = Result.ResultSelect

        For ResCnt = 1 To Result.ResultCount
            ' ResultSelect counts from 1: results 1 to ResultCount are selected in turn, and each
            ' Result property below reads the selected one.
            Result.ResultSelect = ResCnt
            Dim dResultObj As New VsDraw
            Dim rStatus As Integer = 0

            ' The error code overrides a negative inspect status: status -1 with error 5 gives 5.
            If (Result.ResultInspectStatus < 0) Then rStatus = Result.ResultInspectStatus
            If (Result.ResultErrorCode <> 0) Then rStatus = Result.ResultErrorCode
            Dim lbcolor As Drawing.Color

            If (rStatus = 0) Then
                'Pass Status
                lbcolor = Drawing.Color.Yellow
            Else
                'Failed Inspection State
                If (oMode = OperationMode.VsEditMode) Then
                    lbcolor = Drawing.Color.Red
                Else
                    lbcolor = Drawing.Color.Yellow
                End If
            End If

            Select Case ResultType
                Case VsResultType.FRAME
                    ' FRAME draws a frame, LINE a line and any other result type a cross, all at
                    ' the result's position and angle.
                    dResultObj.Frame(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
                Case VsResultType.LINE
                    dResultObj.Line(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
                Case Else
                    dResultObj.Cross(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
            End Select

            Select Case (InspectLabel)
                Case InspectLabelType.FAIL
                    ' rStatus converts to Boolean, so any nonzero status prints Fail.
                    If (rStatus) Then
                        dResultObj.Label(eGraphic, "Fail", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                    End If

                Case InspectLabelType.PASS
                    If (rStatus = 0) Then
                        dResultObj.Label(eGraphic, "Pass", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Green, Drawing.Color.White)
                    End If
                Case InspectLabelType.PASS_AND_FAIL
                    If (rStatus = 0) Then
                        dResultObj.Label(eGraphic, "Pass", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.DarkGreen, Drawing.Color.White)
                    Else
                        dResultObj.Label(eGraphic, "Fail", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                    End If
                Case InspectLabelType.VALUE_REAL

                    ' The RGB label shows sData entries 0 to 2 with two decimals, such as R:12.50.
                    If (SpecialArg = "RGB") Then
                        'Display R,G,B real values
                        Dim s1 As String = ""

                        s1 = "R:" + Format(Result.ResultSelected.sData(0), "0.00") + vbCrLf
                        s1 += "G:" + Format(Result.ResultSelected.sData(1), "0.00") + vbCrLf
                        s1 += "B:" + Format(Result.ResultSelected.sData(2), "0.00")
                        dResultObj.LabelNoBackground(eGraphic, s1, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)


                    Else
                        'Real values
                        Dim s1 As String = Format(Result.ResultSelected.InspectActual, "0.00")

                        ' Passing values get a dark green label without alignment; failing values
                        ' are red and use AlignLabel.
                        If (rStatus = 0) Then
                            dResultObj.Label(eGraphic, s1, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                        Else
                            dResultObj.Label(eGraphic, s1, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                        End If
                    End If

                Case InspectLabelType.VALUE_INTEGER
                    Dim s As String = ""
                    If (SpecialArg = "RGB") Then

                        'Display R,G,B integer values

                        s = "R:" + Format(Result.ResultSelected.sData(0), "0") + vbCrLf
                        s = s + "G:" + Format(Result.ResultSelected.sData(1), "0") + vbCrLf
                        s = s + "B:" + Format(Result.ResultSelected.sData(2), "0")

                        dResultObj.LabelNoBackground(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.DarkGreen, Drawing.Color.White)


                    Else
                        'Integer values
                        s = Format(Result.ResultSelected.InspectActual, "0")
                        If (rStatus = 0) Then
                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                        Else
                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                        End If

                    End If


            End Select

        Next   'ResCnt

        ' The saved selection is restored so callers see the same selected result as before
        ' drawing.
        Result.ResultSelect = tmpSelect
        oIsDrawComplete = True


    End Sub
    ''' <summary>
    ''' General form of vsDrawResults_iFrame: failed results are red in both modes, HSV labels print
    ''' sData 6 to 9 as H, S, V and I, and a label type of -999 prints sData(0) in bold with two
    ''' decimals.
    ''' </summary>
    Public Sub vsDrawResults(ByVal eGraphic As Graphics, ByVal ResultType As VsResultType, ByVal InspectLabel As InspectLabelType, ByVal AlignLabel As AlignType, ByVal oMode As OperationMode, ByRef oRelTool As IVisionTool, ByVal Result As Vs.ResultObject, ByRef oIsDrawComplete As Boolean, Optional ByVal SpecialArg As String = "")


        If (oRelTool IsNot Nothing And oMode = OperationMode.VsEditMode) Then

            oRelTool.DrawResults(OperationMode.VsRunMode)
        End If

        If (vsGraphicOverlay = GraphicMode.GraphicOff And oMode = OperationMode.VsRunMode) Then
            oIsDrawComplete = True
            Exit Sub
        End If

        If (Result.ResultCount <= 0 Or oIsDrawComplete) Then
            Exit Sub
        End If
        Dim ResCnt As Integer
        Dim SavedIndex As Integer = Result.ResultSelect 'This is because drawing a result object did reset the resultSelect flag
        Dim tmpSelect As Integer = Result.ResultSelect

        For ResCnt = 1 To Result.ResultCount
            Result.ResultSelect = ResCnt
            Dim dResultObj As New VsDraw
            Dim rStatus As Integer = 0

            If (Result.ResultInspectStatus < 0) Then rStatus = Result.ResultInspectStatus
            If (Result.ResultErrorCode <> 0) Then rStatus = Result.ResultErrorCode
            Dim lbcolor As Drawing.Color

            If (rStatus = 0) Then
                'Pass Status
                lbcolor = Drawing.Color.Yellow
            Else
                lbcolor = Drawing.Color.Red
            End If

            Select Case ResultType
                Case VsResultType.FRAME
                    dResultObj.Frame(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
                Case VsResultType.LINE
                    dResultObj.Line(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
                Case Else
                    dResultObj.Cross(eGraphic, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, lbcolor)
            End Select

            Select Case (InspectLabel)
                Case InspectLabelType.FAIL
                    If (rStatus) Then
                        dResultObj.Label(eGraphic, "Fail", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                    End If

                Case InspectLabelType.PASS
                    If (rStatus = 0) Then
                        dResultObj.Label(eGraphic, "Pass", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Green, Drawing.Color.White)
                    End If
                Case InspectLabelType.PASS_AND_FAIL
                    If (rStatus = 0) Then
                        dResultObj.Label(eGraphic, "Pass", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.DarkGreen, Drawing.Color.White)
                    Else
                        dResultObj.Label(eGraphic, "Fail", Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                    End If
                Case InspectLabelType.VALUE_REAL
                    Dim s As String = ""

                    If (SpecialArg = "RGB") Then
                        'Display R,G,B real values


                        s = "R:" + Format(Result.ResultSelected.sData(0), "0.00") + vbCrLf
                        s = s + "G:" + Format(Result.ResultSelected.sData(1), "0.00") + vbCrLf
                        s = s + "B:" + Format(Result.ResultSelected.sData(2), "0.00")
                        dResultObj.LabelNoBackground(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                    ElseIf (SpecialArg = "HSV") Then
                        'Display H,S,V,I real values
                        s = "H:" + Format(Result.ResultSelected.sData(6), "0.00") + vbCrLf
                        ' The HSV label reads sData entries 6 to 9, a different range from the RGB
                        ' entries 0 to 2.
                        s = s + "S:" + Format(Result.ResultSelected.sData(7), "0.00") + vbCrLf
                        s = s + "V:" + Format(Result.ResultSelected.sData(8), "0.00") + vbCrLf
                        s = s + "I:" + Format(Result.ResultSelected.sData(9), "0.00")
                        dResultObj.LabelNoBackground(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                    Else
                        'Real values

                        s = Format(Result.ResultSelected.InspectActual, "0.00")
                        If (rStatus = 0) Then
                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                        Else

                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                        End If
                    End If

                Case InspectLabelType.VALUE_INTEGER
                    Dim s As String = ""
                    If (SpecialArg = "RGB") Then

                        'Display R,G,B integer values

                        s = "R:" + Format(Result.ResultSelected.sData(0), "0") + vbCrLf
                        s = s + "G:" + Format(Result.ResultSelected.sData(1), "0") + vbCrLf
                        s = s + "B:" + Format(Result.ResultSelected.sData(2), "0")

                        dResultObj.LabelNoBackground(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.DarkGreen, Drawing.Color.White)

                    ElseIf (SpecialArg = "HSV") Then
                        'Display H,S,V,I integer values
                        s = "H:" + Format(Result.ResultSelected.sData(6), "0") + vbCrLf
                        s = s + "S:" + Format(Result.ResultSelected.sData(7), "0") + vbCrLf
                        s = s + "V:" + Format(Result.ResultSelected.sData(8), "0") + vbCrLf
                        s = s + "I:" + Format(Result.ResultSelected.sData(9), "0")
                        dResultObj.LabelNoBackground(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)

                    Else
                        'Integer values
                        s = Format(Result.ResultSelected.InspectActual, "0")
                        If (rStatus = 0) Then
                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)
                        Else
                            dResultObj.Label(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, AlignLabel, Drawing.Color.Red, Drawing.Color.White)
                        End If

                    End If


                ' -999 is matched as a raw value, not as a named InspectLabelType member.
                Case -999
                    Dim s As String = ""


                    s = Format(Result.ResultSelected.sData(0), "0.00")
                    dResultObj.LabelBold(eGraphic, s, Result.ResultXPos, Result.ResultYPos, Result.ResultAngle, False, Drawing.Color.DarkGreen, Drawing.Color.White)


            End Select

        Next   'ResCnt

        Result.ResultSelect = tmpSelect
        oIsDrawComplete = True


    End Sub
    ''' <summary>
    ''' Draws each result as a filled circle of size rSize in the colour of its ResultsData entries
    ''' 0 to 2 at alpha 170 of 255. CInt rounds each channel, and a value outside 0 to 255 makes
    ''' Color.FromArgb throw. Overlay, relative-tool and completion handling match vsDrawResults.
    ''' </summary>
    Public Sub vsDrawResultsColor(ByVal eGraphic As Graphics, ByVal oMode As OperationMode, ByVal rSize As Single, ByRef oRelTool As IVisionTool, ByVal Result As Vs.ResultObject, ByRef oIsDrawComplete As Boolean)


        If (oRelTool IsNot Nothing And oMode = OperationMode.VsEditMode) Then
            oRelTool.DrawResults(OperationMode.VsRunMode)
        End If

        If (vsGraphicOverlay = GraphicMode.GraphicOff And oMode = OperationMode.VsRunMode) Then
            oIsDrawComplete = True
            Exit Sub
        End If

        If (Result.ResultCount <= 0 Or oIsDrawComplete) Then
            Exit Sub
        End If
        Dim ResCnt As Integer
        Dim SavedIndex As Integer = Result.ResultSelect 'This is because drawing a result object did reset the resultSelect flag
        Dim tmpSelect As Integer = Result.ResultSelect

        For ResCnt = 1 To Result.ResultCount
            Result.ResultSelect = ResCnt
            Dim dResultObj As New VsDraw
            Dim rStatus As Integer = 0
            Dim gPt As New PointF

            If (Result.ResultInspectStatus < 0) Then rStatus = Result.ResultInspectStatus
            If (Result.ResultErrorCode <> 0) Then rStatus = Result.ResultErrorCode

            gPt.X = Result.ResultXPos
            gPt.Y = Result.ResultYPos
            Dim lbcolor As Color = New Color

            Dim red, green, blue As Integer

            red = CInt(Result.ResultsData(0))
            green = CInt(Result.ResultsData(1))
            blue = CInt(Result.ResultsData(2))
            ' Alpha 170 of 255 lets the image show partly through each circle.
            lbcolor = Color.FromArgb(170, red, green, blue)
            vsDrawColor(eGraphic, gPt, lbcolor, rSize)

        Next   'ResCnt

        Result.ResultSelect = tmpSelect
        oIsDrawComplete = True

    End Sub
    ''' <summary>
    ''' Forwards a Finder mode to entry 0 of vsCurrentDisplayList while the current tool is a Finder
    ''' or Finder Template. FIND and TRAIN change the mode, erase tool graphics and redraw;
    ''' SHOW_TEMPLATE and EDIT_TEMPLATE only raise flags. Errors such as an empty display list are
    ''' swallowed.
    ''' </summary>
    Public Sub VsSetFinderMode(ByVal Mode As Vs.Finder.FOperationMode)


        If (vsCurrentTool Is Nothing) Then Exit Sub
        Try
            Select Case vsCurrentTool.Type

                Case ToolType.VsFinder, ToolType.VsFinderTemplate
                    If (vsCurrentDisplayList Is Nothing) Then
                        Exit Sub
                    End If
                    ' Entry 0 is cast to Finder; any other object there raises an exception that
                    ' the Catch swallows.
                    Dim tFinder As Vs.Finder = CType(vsCurrentDisplayList(0), Vs.Finder)
                    Select Case Mode

                        Case Vs.Finder.FOperationMode.FIND, Vs.Finder.FOperationMode.TRAIN
                            tFinder.FinderMode = Mode
                            vsCamI.EraseToolGraphics(vsCamI.oCamImage)
                            vsWindow1.VsUpdateToolDisplay(vsCurrentTool)

                        Case Vs.Finder.FOperationMode.SHOW_TEMPLATE
                            tFinder.TemplateShow = True

                        Case Vs.Finder.FOperationMode.EDIT_TEMPLATE
                            tFinder.TemplateEdit = True

                    End Select

            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Restricts capture to a tool-unit rectangle: it is converted to image pixels and written as
    ''' the capture AOI bounds, which LiveVideo switches off again on the DirectShow-camera type.
    ''' Each bound shifts by -0.5 pixel and rounds with CInt's half-to-even rule: iX 101 and width
    ''' 50 give XMin CInt(100.5) = 100 and XMax CInt(150.5) = 150.
    ''' </summary>
    Public Sub SetAOI(ByVal vtXpos As Single, ByVal vtYpos As Single, ByVal vtWidth As Single, ByVal vtHeight As Single)


        Try
            Dim vsCameraImageInfo As CamImage.CamImageInfo

            'User tool coords
            Dim vsToolRect As New vbVsToolRect()
            'For Camera Live
            vsToolRect.dCenter = New Double(1) {}

            vsToolRect.dCenter(0) = vtXpos
            vsToolRect.dCenter(1) = vtYpos

            vsToolRect.dWidth = vtWidth
            vsToolRect.dHeight = vtHeight

            Dim iTemp As vbVsImRect

            vsCameraImageInfo = New CamImage.CamImageInfo(vsCamI.oCamImage)
            Dim rc As Integer = vsCameraImageInfo.Inq()

            ' The current image is displayed before the AOI changes.
            vsEnv.Display(vsCamI.oCamImage, 0, -1)


            iTemp = New vbVsImRect

            'Convert MM to Pixels
            Dim Stt As System.UInt32

            ' The tool rectangle becomes the image-pixel rectangle whose X, Y, width and height
            ' give the AOI bounds.
            vsCamI.ConvertRect(CamImage.ConvType.TOOL_TO_USER, vsToolRect, iTemp)

            vsCameraImageInfo.yEnableCaptureAOI = CamImage.STATE.ON

            vsCameraImageInfo.tCaptureAOI.lXMin = CInt(iTemp.iX - 0.5)
            vsCameraImageInfo.tCaptureAOI.lXMax = CInt(iTemp.iX + iTemp.iWidth - 0.5)
            vsCameraImageInfo.tCaptureAOI.lYMin = CInt(iTemp.iY - 0.5)
            vsCameraImageInfo.tCaptureAOI.lYMax = CInt(iTemp.iY + iTemp.iHeight - 0.5)

            Stt = vsCameraImageInfo.Set()

        Catch ex As Exception
            Logging.LogFile.WriteLine("VsGlobal.SetAOI: " + ex.Message)
        End Try

    End Sub

#Region "------ Enumerations ------"

    ''' <summary>
    ''' Colour planes for CopyLayerToMonochrome; Monochrome copies nothing there.
    ''' </summary>
    Public Enum LayerType As Integer
        Monochrome = 0
        Red = 1
        Green = 2
        Blue = 3
    End Enum

    ''' <summary>
    ''' Pass is 0 and Fail -1, in line with the drawing routines treating a negative inspect status
    ''' as failed.
    ''' </summary>
    Public Enum VsInspectStt As Integer
        Pass = 0
        Fail = -1
    End Enum

    ''' <summary>
    ''' Values stored in vsObjectSelected naming the part of a tool picked for editing.
    ''' </summary>
    Public Enum vsShapeType As Integer
        None = 0
        Main = 1
        Left = 2
        Right = 3
        Up = 4
        Down = 5
        Angle = 6
    End Enum

    ''' <summary>
    ''' Only GraphicOff is tested in this module, and only for run-mode drawing.
    ''' </summary>
    Public Enum GraphicMode As Integer
        GraphicOn = 0
        GraphicOff = 1
        GraphicAutomatic = 2
    End Enum
    ''' <summary>
    ''' Calibration kinds kept per camera in VsCalType; the loaders here set VsNone, VsCameraOnly
    ''' and VsArea themselves and otherwise take the value stored in a ToCam.
    ''' </summary>
    Public Enum VsCalTypes As Integer
        VsNone = 0
        VsArea = 1
        VsArm = 2
        VsUpward = 3
        VsUpStream = 4
        VsHorizontal = 5
        VsCameraOnly = 6
        VsManual = 7
    End Enum

    ''' <summary>
    ''' InvertImage is 1, the same bit of UserIntData that LoadCameraMap and SelectBuffer read as
    ''' the reverse-order setting.
    ''' </summary>
    Public Enum DirectShowOptions As Integer
        InvertImage = 1
    End Enum

    ''' <summary>
    ''' Property indices for DirectShow cameras; the gain and exposure defaults in LoadCameraMap
    ''' index with VisionEnviron's own list instead.
    ''' </summary>
    Public Enum DsPropertyList As Integer
        Brightness = 0
        Contrast = 1
        Hue = 2
        Saturation = 3
        Sharpness = 4
        Gamma = 5
        ColorEnable = 6
        WhiteBalance = 7
        BacklightCompensation = 8
        Gain = 9
        Exposure = 10
        PixelClock = 11
    End Enum

    Public Enum uEyePropertyList As Integer
        Brightness = 0
        Contrast = 1
        Hue = 2
        Saturation = 3
        Sharpness = 4
        Gamma = 5
        ColorEnable = 6
        WhiteBalance = 7
        Offset = 8
        GainBoost = 9
        MasterGain = 10
        RedGain = 11
        GreenGain = 12
        BlueGain = 13
        PixelClock = 14
        Exposure = 15
        Focus = 16
        Zoom = 17

    End Enum

#End Region


#Region "------ Structures and Classes ------"

    ''' <summary>
    ''' One camera map slot. Its serialized fields form the GigE map file read by GenieLoadMap and
    ''' written by SaveCameraMap, so renaming or retyping them stops existing files from loading.
    ''' IsReversed is not serialized and is False after every load until LoadCameraMap sets it.
    ''' </summary>
    <Serializable()> Public Class CameraInfo 'do not change this class configuration without approval
        Public MacAddress As String = ""
        Public IpAddress As String = ""
        Public FrameWidth As Integer = 640
        Public FrameHeight As Integer = 480
        Public PhysicalCamera As Integer = -1
        Public IsEnabled As Boolean = False
        <NonSerialized()> Public IsReversed As Boolean = False
    End Class
    ''' <summary>
    ''' USB camera map read from and written to the map file. Each array has entries 0 to 6 indexed
    ''' by map slot, of which this module uses 1 to 6. UserStrData holds the device name or camera
    ''' ID used for matching, UserIntData bit 0 the reverse flag, DirectShowCameraIndex the
    ''' environment's camera number and DirectShowCameraMode the resolution index.
    ''' </summary>
    <Serializable()> Public Class VsDirectShowCameras 'do not change this class configuration without approval

        Public DirectShowCameraIndex() As Integer
        Public DirectShowCameraMode() As Integer
        Public CameraIsEnabled() As Boolean
        Public CameraIsColor() As Boolean
        Public FrameWidth() As Integer
        Public FrameHeight() As Integer
        Public UserStrData() As String
        Public UserIntData() As Integer
        Public UserDblData() As Double

        'Variables/arrays to input to Vision Configuration
        Public Sub New()
            ReDim DirectShowCameraIndex(6)
            ReDim DirectShowCameraMode(6)
            ReDim CameraIsEnabled(6)
            ReDim CameraIsColor(6)
            ReDim FrameWidth(6)
            ReDim FrameHeight(6)
            ReDim UserStrData(6)
            ReDim UserIntData(6)
            ReDim UserDblData(6)
        End Sub

    End Class

    ' Holds ClientImageBox Rectangles to indicate Robot Position
    <Serializable()> Public Class RobotTranslation


        ''' <summary>
        ''' Four calibration points with three axes each for the robot and for the image;
        ''' SetRobotTranslationMatrix reads all three robot axes but only two image axes.
        ''' </summary>
        Private oRobotCalLocs(3, 2) As Double
        Private oVisionCalLocs(3, 2) As Double
        Private oisValid As Boolean = False

        ''' <summary>
        ''' Sets each coordinate to zero, so a new object is the empty calibration that
        ''' VsResetCalibration installs.
        ''' </summary>
        Public Sub New()
            Dim i As Integer
            For i = 0 To 3
                oRobotCalLocs(i, 0) = 0
                oRobotCalLocs(i, 1) = 0
                oRobotCalLocs(i, 2) = 0
                oVisionCalLocs(i, 0) = 0
                oVisionCalLocs(i, 1) = 0
                oVisionCalLocs(i, 2) = 0
            Next
        End Sub
        ''' <summary>
        ''' ReDim Preserve keeps stored values and sets upper bounds (3, 2), so a deserialized
        ''' object whose arrays hold only two axes per point gains a third axis of zeros. Preserve
        ''' may change only the last dimension, so the point count must already be four.
        ''' </summary>
        Public Sub ExpandTo3D()
            ReDim Preserve oRobotCalLocs(3, 2)
            ReDim Preserve oVisionCalLocs(3, 2)
        End Sub

        ''' <summary>
        ''' Default property: translation(i, axis) reads a robot coordinate.
        ''' </summary>
        Default Public Property RobotCalLoc(ByVal pos As Integer, ByVal axis As Integer) As Double
            Get
                Return oRobotCalLocs(pos, axis)
            End Get
            Set(ByVal value As Double)
                oRobotCalLocs(pos, axis) = value
            End Set
        End Property
        Public Property VisionCalLoc(ByVal pos As Integer, ByVal axis As Integer) As Double
            Get
                Return oVisionCalLocs(pos, axis)
            End Get
            Set(ByVal value As Double)
                oVisionCalLocs(pos, axis) = value
            End Set
        End Property

        Public Property IsValid() As Boolean
            Get
                Return oisValid
            End Get
            Set(ByVal value As Boolean)
                oisValid = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Contents of the .tmx file: robot points plus spare arrays; CalType is kept in iInt(0), since
    ''' iCalType is 0.
    ''' </summary>
    <Serializable()> Public Class ToCam

        Public RobTrans As New RobotTranslation
        Public aStr(1) As String
        Public iInt(1) As Integer
        Public sSgl(1) As Single
        Public dDble(1) As Double
        Private iCalType As Integer = 0

        Public Property CalType() As VsCalTypes
            Get
                Return CType(iInt(iCalType), VsCalTypes)
            End Get
            Set(ByVal value As VsCalTypes)
                iInt(iCalType) = CInt(value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Adds template names and spare arrays to the base project; LoadProject's fallback for older
    ''' files fills only the inherited fields.
    ''' </summary>
    <Serializable()> Public Class ProjectDefinitionV2
        Inherits ProjectDefinition
        Public TemplateData() As String 'xml file names of tool configuration files
        Public aStr() As String
        Public iInt() As Integer
        Public sInt() As Single

    End Class
    ' This is the definition of what a project is to be serialized as and written to a project file
    <Serializable()> Public Class ProjectDefinition
        ''' <summary>
        ''' Serialized content of a project: process list, tool list and calibration file names.
        ''' </summary>
        Public ProcessList As ArrayList   'list of associated processes
        Public VisionToolList As ArrayList
        Public CalFileNameList() As String

        ''' <summary>
        ''' Not part of the file; the loaders set both after each deserialization.
        ''' </summary>
        <NonSerialized()> Public bProtected As Boolean
        <NonSerialized()> Public Password As String
    End Class


    ' This is the definition of what a template file look like
    <Serializable()> Public Class TemplateDefinition
        ''' <summary>
        ''' Read and written whole, in SOAP form, by LoadTemplate and SaveTemplate.
        ''' </summary>
        Public ProcessList As ArrayList   'list of associated processes
        Public VisionToolList As ArrayList

        Public Description As String
        Public StepList As String
        Public StrArray() As String
        Public IntArray() As Integer
        Public SngArray() As Single

    End Class

#End Region

    ''' <summary>
    ''' Finder result data slots (VisionResult.sData) offered as remote result names.
    ''' </summary>
    Public Enum VsResultDoubleType
        ''' <summary>
        ''' FScore is slot 0, the slot that the -999 label case of vsDrawResults prints.
        ''' </summary>
        FScore = 0
        FSearchScaleX = 1
        FSearchScaleY = 2
        FRecognitionTime = 3
    End Enum

End Module

''' <summary>
''' The bit plane the image tools read and write: 7, the most significant bit of the gray image.
''' </summary>
Public Enum PdkVisionSrcBitPlane
    GrayScale = ObmeRel.BasciFilter.BitPlane.BIT_PLANE_R_G_B
End Enum

''' <summary>
''' Drawing values for CamImage.DrawRectangle.
''' </summary>
Public Class VsIO
    ''' <summary>
    ''' 255 is the highest 8-bit grey level.
    ''' </summary>
    Public Enum GreyLevel
        vsWhite = 255
    End Enum
    Public Enum RectType
        vsFillRect = 1
    End Enum
End Class

Public Enum DfGenImageFileType
    ''' <summary>
    ''' Reuses the environment's DirectShow acquire-hardware value.
    ''' </summary>
    DfImageDirectShow = VisionEnviron.AcquireHardware.DirectShow
End Enum

''' <summary>
''' Result codes the server reports by name: a measurement that found no edge is the server's
''' no-result code.
''' </summary>
Public Enum ServerMsgResult
    RESULT_ERRCODE_ZERO_EDGE_FOUND = PVCOMM.VisionServer.ErrorCodes.VISION_TOOL_NO_RESULTS
End Enum

''' <summary>
''' Acquisition failures carried in a result's error code; a tool placed on such a result does not
''' run.
''' </summary>
<Flags()> Public Enum ToolErrorCode
    ''' <summary>
    ''' A Flags enum: its values can be combined with Or and are tested with And.
    ''' </summary>
    ImageAcqFail = CamImage.ResultFlags.ACQUIRE_NEVER_ACQUIRED
    ImageAcqMode = CamImage.ResultFlags.ACQUIRE_INVALID_WAIT
    ImageAcqParam = CamImage.ResultFlags.ACQUIRE_INVALID_INPUT_CHANNELS
End Enum

''' <summary>
''' Return codes of a tool's Dispose.
''' </summary>
Public Class Interop
    Public Enum ReturnCode
        Success = 0
        Fail = 1
    End Enum
End Class
