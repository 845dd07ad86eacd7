' Holds the application-wide state as module-level fields: paths, layouts and window geometry,
' camera and logging options, and one shared controller connection. SavePreferences writes
' selected fields as "*key,value" lines to a per-instance file, and LoadPreferences reads the same
' keys back into the same fields, so the two must be changed together. GetOutputString turns
' vision tool results into CSV rows, and LogResults appends those rows to a file. Registry helpers
' support the camera driver checks. The ReadDataId/WriteDataID routines move single data items
' through GPLCOMM and do nothing, or return defaults, while that connection is inactive.
Option Strict Off
Option Explicit On
Imports Logging
Imports ObmeRel
Imports ObmeRel.VisionEnviron
Imports PVCOMM.VsCamera
Module ModuleGlobal

    ''' <summary>
    ''' The members take the values 0, 1 and 2. SavePreferences stores vsStartMode as that integer,
    ''' so reordering these members would change what existing preference files mean.
    ''' </summary>
    Enum PVOperationMode
        Edit
        RunTime
        Calibrate
    End Enum
    Public GplTitle As String = ""
    Public GplVersion As String = ""
    Public GplDate As String = ""
    Public GplCopyright As String = ""
    Public GplDescription As String = ""
    Public GplCodeBase As String = ""
    ''' <summary>
    ''' VsAppPath and AppDir both capture the working directory once, when the module initializes.
    ''' VsAppPath keeps a trailing backslash and AppDir does not, so code built on AppDir adds "\"
    ''' itself, as SavePreferences does.
    ''' </summary>
    Public VsAppPath As String = System.IO.Directory.GetCurrentDirectory & "\"
    Public VslayoutFolder As String = "layouts\"
    Public VslayoutDefault As String = "default.lyt"
    Public VsLayoutDefaultRun As String = "run.lyt"
    Public VsLayoutDefaultEdit As String = "edit.lyt"
    Public VslayoutDefaultCal As String = "cal.lyt"
    Public VsDemoProjects As String = "ExampleProjects\"
    Public VsTemplateProjects As String = "ExampleTemplates\"
    Public VsCameraMapFile As String = "CameraMap.pvm"
    Public VsDsCameraMapFile As String = "DsCameraMap.pvm"
    Public VsuEyeCameraMapFile As String = "uEyeCameraMap.pvm"
    Public AppDir As String = System.IO.Directory.GetCurrentDirectory
    ''' <summary>
    ''' HelpDir and processFolder are built from AppDir at initialization, so assigning AppDir later
    ''' does not change them.
    ''' </summary>
    Public HelpDir As String = AppDir & "\Doc\"
    Public HelpFile As String = "Precise_Documentation_Library.chm"
    Public HelpMainTopic As String = "ObmeRel/pv_intro.htm"
    Public processFolder As String = AppDir & "\process\"
    ''' <summary>
    ''' Each member without an explicit value is one more than the member before it. Explorer is
    ''' therefore 9, icnIE2 goes back to 8, and Wizard is also 9.
    ''' </summary>
    Public Enum DocImageIndex
        icnIE = 8
        Explorer
        icnIE2 = 8
        Wizard
    End Enum
    Public VsCurrentProject As String = ""
    Public vsLastTemplateDescription As String = ""
    Public vsLastTemplateSteps As String = ""
    Public vsLastPrefix As String = ""
    Public VsProjectModified As Boolean = False
    Public VsProjectProtected As Boolean = False
    Public VsProjectPassword As String = ""
    Public vsWindow1 As New VisionWindow
    Public vsWindow2 As New VisionWindow
    Public vsAdvanced As Boolean = False
    Public isLiveVideo As Boolean = False
    ''' <summary>
    ''' This single connection is shared by every ReadDataId and WriteDataID routine below, and its
    ''' IsActive flag gates each of them.
    ''' </summary>
    Public GPLCOMM As New TcpGplEdit.Communications
    Public IpAddress As String = ""

    Public PV_Activated As Integer = 0


    ''' <summary>
    ''' Both flags are computed during module initialization. As shown, CheckIPORT and CheckDalsa
    ''' always return False, so both flags start False.
    ''' </summary>
    Public VsiPort As Boolean = CheckIPORT("")
    Public VsGenie As Boolean = CheckDalsa("")

    ''' <summary>
    ''' A VB array bound is the highest index, so each array has 21 slots (0 to 20).
    ''' InitWebInterfaceURL fills only 0 to 4.
    ''' </summary>
    Public GPLWebURLIndex(20) As String
    Public GPLWebURLDescription(20) As String
    Public GPLWebMaxIndex As Integer

    ''' <summary>
    ''' The member order matches the slots filled by InitWebInterfaceURL: mainlogin is 0 and softIO
    ''' is 4. CInt of a member can therefore index GPLWebURLIndex and GPLWebURLDescription.
    ''' </summary>
    Public Enum WebInterface
        mainlogin  ' = "index.asp"
        [operator]     '"ROMDISK/web/Opr/master/masterfs.html"
        pendant  '= "ROMDISK/web/Opr/jog/jogfs.html"
        digitalIO  '= "ROMDISK/web/Sys/cps/ioctrlfs.html"
        softIO ' = "ROMDISK/web/Sys/cps/sioctrlfs.html"
    End Enum
    Public EPrefix As String = "e"
    Public Ecounter As Integer = 0
    Public EToggle As Boolean = False
    Public IEDoc As ActiproSoftware.DockableWindow.DWDocumentWindow
    ''' <summary>
    ''' SavePreferences loops over vsWebURL from 0 to vsWebMax - 1, and LoadPreferences writes slots
    ''' 0 to 2. vsWebURL is unsized here, so it needs at least that many elements, each non-Nothing,
    ''' before either routine runs.
    ''' </summary>
    Public vsWebMax As Integer = 3
    Public vsWeb() As System.Windows.Forms.WebBrowser
    Public vsWebURL() As String
    Public WinCurrentWidth As Integer = 0
    Public WinCurrentHeight As Integer = 0
    Public WinCurrentX As Integer
    Public WinCurrentY As Integer
    Public vsAutoMoveRobot As Boolean = False
    Public vsAutoFreeRobot As Boolean = True

    Public vsLastProcessTime As Double = 0  ' total time for last process run (in ms)

    Public isLocked As Boolean = False
    Public vsMultiInstanceIndex As Integer = 0
    Public vsIsMultiInstance As Boolean = False

    Public vsOption_bits() As Integer
    Public vsInitCameraLargeFirst As Boolean = False
    Public vsInitCameraPixelClock As Boolean = False
    Public vsEnvInfo As ObmeRel.VisionEnviron.EnvironInfo

    Public isStartError As Boolean = False
    Public vsLastDisplayResultX As Single = -1
    Public vsLastDisplayResultY As Single = -1
    Public vsLastDisplayResultAngle As Single = -1
    Public vsIsRestart As Boolean = True

#Region " Preference file "

    ''' <summary>
    ''' This is the base name only. When vsMultiInstanceIndex is above 0, both preference routines
    ''' append the index plus one, so instance 1 uses "Preferences.vpr2" and instance 0 uses the
    ''' bare name.
    ''' </summary>
    Public FilePreferences As String = "Preferences.vpr"
    ''' <summary>
    ''' Both arrays have seven slots. Only 1 to 6 are saved and loaded, so camera numbers map
    ''' straight to indices and slot 0 is never persisted.
    ''' </summary>
    Public vsAutoLoadEnable(6) As Boolean
    Public vsCameraCalFile(6) As String
    Public vsAutoLoadProject As Boolean = False
    Public vsAutoProjectFile As String = ""
    Public vsUserPassword As String = ""
    Public vsStartLocked As Boolean = False

    Public showToolBar As Boolean = True
    Public showStatusBar As Boolean = True
    Public vsTraceLog As Boolean = False

    'log via acquire to a path/file 
    Public vsLogResults As Boolean = False
    Public vsLogFileName As String = ""

    'acquire to a file for testing
    Public vsAcquirePath As String = ""
    Public vsAcquirePrefix As String = ""

    Public vsProcessDelay As Integer = 0
    Public vsTimeStampFormat As String = "yyyyMMdd-HH_mm_ss-fff"

    ''' <summary>
    ''' The field starts at -1 and changes only when LoadPreferences reads a cameratype key.
    ''' </summary>
    Public vsCameraType As AcquireHardware = CType(-1, AcquireHardware)
    Public vsPromptType As Boolean = False
    Public vsScanAllCameras As Boolean = True '' 4.0.1.0
    Public vsMultipleFinderTemp As Boolean = False  '4.0.2.5
    Public vsNumFrameToss As Integer = 2
    Public vsLiveFrameRate As Integer = 10

    'natural clamp position of window
    Public WinLastWidth As Integer = 0
    Public WinLastHeight As Integer = 0
    Public WinIgnoreSize As Boolean = False
    Public WinDefWidth As Integer = 1000
    Public WinDefHeight As Integer = 700
    Public WinStartMinimized As Boolean = False
    Public vsDefaultFrameWidth As Integer = 640
    Public vsDefaultFrameHeight As Integer = 480


    Public vsResultOnNotFound As Boolean = False

#Region " Layout variables "
    Public vsLayoutRun As String = ""
    Public vsLayoutEdit As String = ""
    Public vsLayoutCal As String = ""
    ''' <summary>
    ''' This is persisted as an integer through the startmode key, and LoadPreferences converts it
    ''' back with CType.
    ''' </summary>
    Public vsStartMode As PVOperationMode = PVOperationMode.Edit

    
    Public vsZoomRun As Single = 0.5
    Public vsZoomEdit As Single = 1.0
    Public vsZoomCal As Single = 1.0


    Public vsWidthRun As Integer = 1000
    Public vsHeightRun As Integer = 700
    Public vsXrun As Integer = -1
    Public vsYrun As Integer = -1

    Public vsWidthEdit As Integer = 1142
    Public vsHeightEdit As Integer = 811
    Public vsXedit As Integer = -1
    Public vsYedit As Integer = -1

    Public vsWidthCal As Integer = 1000
    Public vsHeightCal As Integer = 700
    Public vsXcal As Integer = -1
    Public vsYCal As Integer = -1

#End Region

    Public vsForceColor As Integer = 0 '3.0.2.1
    Public vsWaitTime As Double = -1 '3.0.2.1
#End Region

    Public vsDalsaConfig As String = ""
    Public vsIportConfig As String = "C:\iPortConfig.xml"
    Public vsDisableResultFrame As Integer = 0
    Public vsWaitAfterDetect As Double = 10000

    'added wait time for multi-camera start sequence
    Public vsWaitStartTime As Integer = 0
    Public vsMinToTray As Boolean = False
    Public vsCloseLocked As Boolean = False

#Region " Preference function "
    ''' <summary>
    ''' Each call recreates the file. It writes three lines starting with an apostrophe, which
    ''' LoadPreferences ignores, then one "*key,value" line per setting. Booleans are written as
    ''' True or False text, which CBool reads back. Any exception shows a message box and closes the
    ''' stream, and the file keeps whatever lines were written before the failure.
    ''' </summary>
    Public Sub SavePreferences(ByVal ResFile As String)
        Dim path As String = AppDir
        Dim FileName As String = path & "\" & ResFile
        ' Same instance suffix rule as in LoadPreferences; both must build the same name or an
        ' instance cannot read what it saved.
        If vsMultiInstanceIndex > 0 Then
            FileName = FileName & (vsMultiInstanceIndex + 1)
        End If

        Dim stream As System.IO.StreamWriter = Nothing
        Try
            stream = _
            System.IO.File.CreateText(FileName)
            Dim tmp As String = ""
            stream.WriteLine("'ObmeRel Preference File")
            stream.WriteLine("'Instance:" & vsMultiInstanceIndex)
            stream.WriteLine("'Created:" & Now())

            stream.WriteLine("*showtool," & showToolBar)
            stream.WriteLine("*showstatus," & showStatusBar)
            stream.WriteLine("*autoloadcal1," & vsAutoLoadEnable(1))
            stream.WriteLine("*autoloadcal2," & vsAutoLoadEnable(2))
            stream.WriteLine("*autoloadcal3," & vsAutoLoadEnable(3))
            stream.WriteLine("*autoloadcal4," & vsAutoLoadEnable(4))
            stream.WriteLine("*autoloadcal5," & vsAutoLoadEnable(5))
            stream.WriteLine("*autoloadcal6," & vsAutoLoadEnable(6))

            stream.WriteLine("*Cam1CalFile," & vsCameraCalFile(1))
            stream.WriteLine("*Cam2CalFile," & vsCameraCalFile(2))
            stream.WriteLine("*Cam3CalFile," & vsCameraCalFile(3))
            stream.WriteLine("*Cam4CalFile," & vsCameraCalFile(4))
            stream.WriteLine("*Cam5CalFile," & vsCameraCalFile(5))
            stream.WriteLine("*Cam6CalFile," & vsCameraCalFile(6))

            stream.WriteLine("*autoloadproject," & vsAutoLoadProject)
            stream.WriteLine("*autoloadprojectfile," & vsAutoProjectFile)
            stream.WriteLine("*tracelog," & vsTraceLog)
            stream.WriteLine("*graphicoverlay," & vsGraphicOverlay)
            stream.WriteLine("*tooloverlay," & vsToolOverlay)
            stream.WriteLine("*logresults," & vsLogResults)
            stream.WriteLine("*logfilename," & vsLogFileName)
            stream.WriteLine("*ipaddress," & IpAddress)

            stream.WriteLine("*acquirepath," & vsAcquirePath)
            stream.WriteLine("*acquireprefix," & vsAcquirePrefix)
            stream.WriteLine("*timestampformat," & vsTimeStampFormat)
            stream.WriteLine("*processdelay," & vsProcessDelay)

            stream.WriteLine("*cameratype," & vsCameraType)
            stream.WriteLine("*prompttype," & vsPromptType)
            stream.WriteLine("*numframetoss," & vsNumFrameToss)
            stream.WriteLine("*liveframerate," & vsLiveFrameRate)

            ' The value is written as an integer so the loader's CType can turn it back. For
            ' example, RunTime is written as "*startmode,1".
            stream.WriteLine("*startmode," & CInt(vsStartMode).ToString)
            stream.WriteLine("*layoutrun," & vsLayoutRun)
            stream.WriteLine("*layoutedit," & vsLayoutEdit)
            stream.WriteLine("*layoutcal," & vsLayoutCal)

            ' Keys are one-based (web1 to web3) while slots are zero-based. Empty URLs are not
            ' written, so loading leaves that slot as it was. Reading Length on a Nothing element
            ' raises, and the remaining lines are not written.
            For i As Integer = 0 To vsWebMax - 1
                If (vsWebURL(i).Length <> 0) Then
                    stream.WriteLine("*web" & (i + 1) & "," & vsWebURL(i))
                End If
            Next

            stream.WriteLine("*zoomrun," & vsZoomRun)
            stream.WriteLine("*zoomedit," & vsZoomEdit)
            stream.WriteLine("*zoomcal," & vsZoomCal)

            stream.WriteLine("*defframewidth," & vsDefaultFrameWidth)
            stream.WriteLine("*defframeheight," & vsDefaultFrameHeight)

            stream.WriteLine("*widthrun," & vsWidthRun)
            stream.WriteLine("*heightrun," & vsHeightRun)
            stream.WriteLine("*xposrun," & vsXrun)
            stream.WriteLine("*yposrun," & vsYrun)

            stream.WriteLine("*widthedit," & vsWidthEdit)
            stream.WriteLine("*heightedit," & vsHeightEdit)
            stream.WriteLine("*xposedit," & vsXedit)
            stream.WriteLine("*yposedit," & vsYedit)

            stream.WriteLine("*widthcal," & vsWidthCal)
            stream.WriteLine("*heightcal," & vsHeightCal)
            stream.WriteLine("*xposcal," & vsXcal)
            stream.WriteLine("*yposcal," & vsYCal)

            tmp = ""
            ' vsCamBin is joined with "|". For {True, False, True} the loop builds
            ' "True|False|True|", and TrimEnd removes only the trailing separator.
            For i As Integer = 0 To vsCamBin.Length - 1
                tmp = tmp & (vsCamBin(i) & "|")
            Next
            tmp = tmp.TrimEnd("|")
            stream.WriteLine("*binning," & tmp)


            stream.WriteLine("*winstartminimized," & WinStartMinimized)
            stream.WriteLine("*forcecolor," & vsForceColor)    '3.0.2.1.
            stream.WriteLine("*waittime," & vsWaitTime)            '3.0.2.1
            stream.WriteLine("*dalsaconfig," & vsDalsaConfig)
            stream.WriteLine("*userpassword," & vsUserPassword)
            stream.WriteLine("*startlocked," & vsStartLocked)
            stream.WriteLine("*disableresultframe," & vsDisableResultFrame)
            stream.WriteLine("*waitstarttime," & vsWaitStartTime)    '3.0.2.6
            stream.WriteLine("*autozoom," & vsZoomLock)
            stream.WriteLine("*mintotray," & vsMinToTray)
            stream.WriteLine("*closelocked," & vsCloseLocked)

            stream.WriteLine("*resultonnotfound," & vsResultOnNotFound)  '4.0.2.1
            stream.WriteLine("*scanallcameras," & vsScanAllCameras)      '4.0.2.2

            ' Closing here flushes the written lines. There is no Finally block, so the Catch
            ' closes the stream on the error path.
            stream.Close()


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Err.Description, "File Error", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
            If (Not stream Is Nothing) Then
                stream.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The file name follows the same rule as in SavePreferences. Only lines that start with "*"
    ''' are parsed, and keys are compared in lowercase, so their case does not matter. Unknown keys
    ''' are ignored, and settings absent from the file keep their current values. The first
    ''' conversion that fails jumps to the Catch: settings already applied stay, and the rest of the
    ''' file is skipped.
    ''' </summary>
    Public Sub LoadPreferences(ByVal ResFile As String)

        Dim path As String = AppDir
        Dim stream As System.IO.StreamReader = Nothing
        Dim FileName As String = path & "\" & ResFile
        If vsMultiInstanceIndex > 0 Then
            FileName = FileName & (vsMultiInstanceIndex + 1)
        End If
        ' This is reset before reading, so a file without a scanallcameras key, or a missing file,
        ' leaves the setting True.
        vsScanAllCameras = True
        Try
            Console.WriteLine("Loading Preference " & FileName)
            stream = New System.IO.StreamReader(FileName)
            Dim line As String = ""
            Dim Parse() As String
            Console.WriteLine("Preference Read:")
            ' Peek returns -1 at end of file, which ends the loop.
            Do While stream.Peek <> -1
                line = stream.ReadLine
                If line.Length > 0 Then
                    If line.Substring(0, 1) = "*" Then
                        line = line.TrimStart("*")
                        ' Only Parse(1) is used, so a value keeps just the text up to the next
                        ' comma: "*logfilename,a,b" yields "a". A matched key with no comma makes
                        ' Parse(1) out of range, which ends loading through the Catch.
                        Parse = line.Split(",")
                        ' For the password key only the key name is echoed to the console, not its
                        ' value.
                        If Parse(0).ToLower = "userpassword" Then
                            Console.WriteLine(" --- " & Parse(0))
                        Else
                            Console.WriteLine(" --- " & line)
                        End If
                        Select Case Parse(0).ToLower
                            Case "cam1calfile"
                                vsCameraCalFile(1) = Parse(1)
                            Case "cam2calfile"
                                vsCameraCalFile(2) = Parse(1)
                            Case "cam3calfile"
                                vsCameraCalFile(3) = Parse(1)
                            Case "cam4calfile"
                                vsCameraCalFile(4) = Parse(1)
                            Case "cam5calfile"
                                vsCameraCalFile(5) = Parse(1)
                            Case "cam6calfile"
                                vsCameraCalFile(6) = Parse(1)
                            Case "showtool"
                                showToolBar = CBool(Parse(1))
                            Case "showstatus"
                                showStatusBar = CBool(Parse(1))
                            Case "autoloadcal1"
                                vsAutoLoadEnable(1) = CBool(Parse(1))
                            Case "autoloadcal2"
                                vsAutoLoadEnable(2) = CBool(Parse(1))
                            Case "autoloadcal3"
                                vsAutoLoadEnable(3) = CBool(Parse(1))
                            Case "autoloadcal4"
                                vsAutoLoadEnable(4) = CBool(Parse(1))
                            Case "autoloadcal5"
                                vsAutoLoadEnable(5) = CBool(Parse(1))
                            Case "autoloadcal6"
                                vsAutoLoadEnable(6) = CBool(Parse(1))
                            Case "autoloadproject"
                                vsAutoLoadProject = CBool(Parse(1))
                            Case "autoloadprojectfile"
                                vsAutoProjectFile = Parse(1)
                            Case "tracelog"
                                vsTraceLog = CBool(Parse(1))
                            Case "graphicoverlay"
                                vsGraphicOverlay = CInt(Parse(1))

                            Case "tooloverlay"
                                vsToolOverlay = CInt(Parse(1))

                            Case "logresults"
                                vsLogResults = CBool(Parse(1))
                            Case "logfilename"
                                vsLogFileName = Parse(1)
                            Case "ipaddress"
                                IpAddress = Parse(1)
                            Case "acquirepath"
                                vsAcquirePath = Parse(1)
                            Case "acquireprefix"
                                vsAcquirePrefix = Parse(1)
                            Case "timestampformat"
                                vsTimeStampFormat = Parse(1)
                            Case "processdelay"
                                vsProcessDelay = CInt(Parse(1))

                            Case "cameratype"
                                vsCameraType = CType(Parse(1), AcquireHardware)

                            Case "prompttype"
                                vsPromptType = CBool(Parse(1))

                            Case "numframetoss"
                                vsNumFrameToss = CInt(Parse(1))
                            Case "liveframerate"
                                vsLiveFrameRate = CInt(Parse(1))

                            Case "web1"
                                vsWebURL(0) = Parse(1)
                            Case "web2"
                                vsWebURL(1) = Parse(1)
                            Case "web3"
                                vsWebURL(2) = Parse(1)
                            Case "startmode"
                                vsStartMode = CType(Parse(1), PVOperationMode)

                            Case "zoomrun"
                                vsZoomRun = CSng(Parse(1))
                            Case "zoomedit"
                                vsZoomEdit = CSng(Parse(1))
                            Case "zoomcal"
                                vsZoomCal = CSng(Parse(1))
                            Case "defframewidth"
                                vsDefaultFrameWidth = CInt(Parse(1))

                            Case "defframeheight"
                                vsDefaultFrameHeight = CInt(Parse(1))
                            Case "widthrun"
                                vsWidthRun = CInt(Parse(1))
                            Case "widthedit"
                                vsWidthEdit = CInt(Parse(1))
                            Case "widthcal"
                                vsWidthCal = CInt(Parse(1))
                            Case "heightrun"
                                vsHeightRun = CInt(Parse(1))
                            Case "heightedit"
                                vsHeightEdit = CInt(Parse(1))
                            Case "heightcal"
                                vsHeightCal = CInt(Parse(1))

                            Case "xposrun"
                                vsXrun = CInt(Parse(1))
                            Case "xposedit"
                                vsXedit = CInt(Parse(1))
                            Case "xposcal"
                                vsXcal = CInt(Parse(1))

                            Case "yposrun"
                                vsYrun = CInt(Parse(1))
                            Case "yposedit"
                                vsYedit = CInt(Parse(1))
                            ' Both spellings of this key set vsYCal.
                            Case "yposcal", "yposecal"
                                vsYCal = CInt(Parse(1))

                            Case "layoutrun"
                                vsLayoutRun = Parse(1)
                            Case "layoutedit"
                                vsLayoutEdit = Parse(1)
                            Case "layoutcal"
                                vsLayoutCal = Parse(1)
                            Case "binning"
                                ' Items are assigned to vsCamBin by position. More items than
                                ' vsCamBin holds raise and end loading; fewer items leave the
                                ' later entries unchanged.
                                Dim tmp() As String = Parse(1).Split("|")
                                For i As Integer = 0 To tmp.Length - 1
                                    vsCamBin(i) = CBool(tmp(i))
                                Next
                            Case "winstartminimized" '3.0.2.4
                                WinStartMinimized = CBool(Parse(1))

                            Case "autozoom"    '3.0.1.2
                                vsZoomLock = CBool(Parse(1))

                            Case "forcecolor"    '3.0.2.1
                                vsForceColor = CInt(Parse(1))

                            Case "waittime"    '3.0.2.1
                                vsWaitTime = CDbl(Parse(1))

                            Case "dalsaconfig"    '3.0.3.1
                                vsDalsaConfig = Parse(1)

                            Case "userpassword"  '3.0.2.3
                                vsUserPassword = Parse(1)
                            Case "startlocked"    '3.0.2.3
                                vsStartLocked = CBool(Parse(1))

                            Case "disableresultframe"  '3.0.2.5
                                vsDisableResultFrame = CInt(Parse(1))
                            Case "waitstarttime"  '3.0.2.6
                                vsWaitStartTime = CDbl(Parse(1))
                            Case "mintotray"
                                vsMinToTray = CBool(Parse(1))

                            Case "closelocked"
                                vsCloseLocked = CBool(Parse(1))

                            Case "resultonnotfound" '4.0.2.1
                                vsResultOnNotFound = CBool(Parse(1))

                            Case "scanallcameras" '4.0.2.2
                                vsScanAllCameras = CBool(Parse(1))
                        End Select


                    End If
                End If

            Loop
            ' Closes the reader on the normal path; the Catch repeats this for the error path.
            If (Not stream Is Nothing) Then
                stream.Close()
            End If

        Catch ex As Exception
            If (Not stream Is Nothing) Then
                stream.Close()
            End If
            ' Errors here go only to the console, unlike SavePreferences, which shows a message
            ' box. A missing file leaves every field at its earlier value except vsScanAllCameras.
            Console.WriteLine(Err.Description, "File missing or corrupt", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' This returns at once unless vsLogResults is set. Rows are appended with a timestamp and no
    ''' header, and the file is created if absent. AppendText runs before the Try, so a failure to
    ''' open the file reaches the caller with logging still enabled. A failure while writing shows a
    ''' message and turns logging off.
    ''' </summary>
    Public Sub LogResults(ByVal FileName As String, ByVal vsToolList As ArrayList)
        If Not vsLogResults Then Exit Sub

        Dim fs As System.IO.StreamWriter = System.IO.File.AppendText(FileName)
        Try
            fs.Write(GetOutputString(vsToolList, False, True))
            fs.Close()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message & vbCrLf & "Logging disabled", "Error logging data", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
            vsLogResults = False
            fs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Each VisionResult of each tool becomes one CSV line. The header names 13 columns, but with
    ''' IncludeTimeStamp each row gains a leading time column the header lacks, and the Misc part
    ''' takes one field per sData element, so rows can differ in field count. A Nothing list returns
    ''' just the header, or "".
    ''' </summary>
    Public Function GetOutputString(ByVal LastResults As ArrayList, ByVal IncludeHeader As Boolean, ByVal IncludeTimeStamp As Boolean) As String
        Dim tmp As String = ""
        If IncludeHeader Then
            tmp = tmp & "Tool Name,Object ID,Object Index,Vis X,Vis Y,Vis Angle,Rob X, Rob Y, Rob Angle,Passed,Inspect Actual,Misc,Errors" & vbCrLf
        End If
        If LastResults Is Nothing Then
            Return tmp
        End If
        
        Try
            For Each itool As ObmeRelInterface.IVisionTool In LastResults
                ' Tools whose Results is Nothing add no rows.
                If itool.Results Is Nothing Then
                Else
                    For Each Result As Vs.VisionResult In itool.Results.Results
                        If IncludeTimeStamp Then tmp = tmp & Now() & ","
                        tmp = tmp & vsGetPropertyName(itool) & ","
                        tmp = tmp & Result.ObjectID & ","
                        tmp = tmp & Result.ObjectIndex & ","
                        tmp = tmp & Result.Xpos & ","
                        tmp = tmp & Result.Ypos & ","
                        tmp = tmp & Result.Theta & ","
                        tmp = tmp & Result.RobXPos & ","
                        tmp = tmp & Result.RobYPos & ","
                        tmp = tmp & Result.RobRollPos & ","

                        ' Only an InspectStatus of 0 counts as Pass; every other value is written
                        ' as Fail.
                        If Result.InspectStatus = 0 Then
                            tmp = tmp & "Pass,"
                        Else
                            tmp = tmp & "Fail,"
                        End If

                        tmp = tmp & Result.InspectActual & ","

                        ' With no sData a single empty field is written, so the error text still
                        ' follows a comma. With two elements "a" and "b" the row gets "a,b,"
                        ' before the error text.
                        If Result.sData Is Nothing Then
                            tmp = tmp & ","
                        Else
                            For i As Integer = 0 To Result.sData.Length - 1
                                tmp = tmp & Result.sData(i).ToString
                                tmp = tmp & ","
                            Next
                        End If

                        tmp = tmp & Result.ObjectErrorCodeString & vbCrLf

                    Next
                End If
            Next
        Catch ex As Exception
            ' The rethrow passes the error to the caller, and the partly built text is discarded.
            Throw
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' This opens the classes-root key read-only and copies the named value into Info. It returns
    ''' True, which becomes -1 as an Integer, when the key opens. Otherwise it returns 0, the
    ''' function's default, and leaves Info untouched.
    ''' </summary>
    Private Function GetBinaryInfo2(ByVal Key1 As String, ByVal Key2 As String, ByRef Info() As Byte) As Integer
        'Key1 = values
        'Key2 = property like: Path, Ver Major,Ver Minor,Ver Flag

        Dim db As Microsoft.Win32.RegistryKey
        db = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Key1, False)
        If (Not db Is Nothing) Then
            Info = db.GetValue(Key2)
            db.Close()
            GetBinaryInfo2 = True
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' The first attempt uses the process's default registry view. If the key is missing or the
    ''' value is Nothing, it retries through the explicit 64-bit view. It returns -1 on success and
    ''' 0 otherwise. In the retry, success is set as soon as the subkey opens, so callers still
    ''' check Info, as CheckuEye does.
    ''' </summary>
    Public Function GetLocalmachineReg(ByVal Key1 As String, ByVal Key2 As String, ByRef Info As String) As Integer
        'Key1 = values
        'Key2 = property like: Path, Ver Major,Ver Minor,Ver Flag

        Dim db As Microsoft.Win32.RegistryKey
        Dim db64 As Microsoft.Win32.RegistryKey
        

        db = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Key1, False)
        If (Not db Is Nothing) Then
            Info = db.GetValue(Key2)
            db.Close()
            If Not (Info Is Nothing) Then
                GetLocalmachineReg = True
            End If
        End If

        If GetLocalmachineReg = 0 Then
            'registry along 32/64 bit confusion
            db = Nothing
            ' Opening the 64-bit view explicitly lets a 32-bit process read keys that its default,
            ' redirected view would not show.
            db64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            If (Not db64 Is Nothing) Then
                db = db64.OpenSubKey(Key1, False)
            End If
            If (Not db Is Nothing) Then
                Info = db.GetValue(Key2)
                db.Close()
                GetLocalmachineReg = True
            End If

        End If
    End Function

    ''' <summary>
    ''' No check is made; info is always set to "Not Installed" and the result is always False.
    ''' </summary>
    Public Function CheckDalsa(ByRef info As String) As Boolean
        info = "Not Installed"
        Return False

    End Function
    ''' <summary>
    ''' No check is made; this always reports the component as installed.
    ''' </summary>
    Public Function CheckDS(ByRef info As String) As Boolean

        info = "Installed"
        Return True

    End Function

    ''' <summary>
    ''' This reads the DisplayName of a service key under the local machine hive. It returns True
    ''' only when the lookup reports success and the text is non-empty. In every other case,
    ''' including an empty DisplayName, info is overwritten with "Not Installed".
    ''' </summary>
    Public Function CheckuEye(ByRef info As String) As Boolean
        'SYSTEM\CurrentControlSet\Services\ueye
        'Display name
        Dim Ret As Integer = GetLocalmachineReg("SYSTEM\CurrentControlSet\Services\ueye", "DisplayName", info)
        If Ret <> 0 Then
            If (Not info Is Nothing) Then
                If (info.Length > 0) Then
                    Return True
                End If
            End If

        End If
        info = "Not Installed"
        Return False
    End Function
    ''' <summary>
    ''' Like CheckDalsa, this returns False with "Not Installed" without any lookup, and it is what
    ''' VsiPort is initialized from.
    ''' </summary>
    Public Function CheckIPORT(ByRef info As String) As Boolean
        info = "Not Installed"
        Return False
    End Function
#End Region

#Region "Helper functions"
    ''' <summary>
    ''' A new, never-shown Form serves as the help window's parent. The compiled help file is found
    ''' at HelpDir &amp; HelpFile and opened at HelpMainTopic.
    ''' </summary>
    Public Sub PVOpenHelp()
        Dim hpNav As System.Windows.Forms.HelpNavigator = System.Windows.Forms.HelpNavigator.Topic
        Dim myForm As New System.Windows.Forms.Form
        System.Windows.Forms.Help.ShowHelp(myForm, HelpDir & HelpFile, hpNav, HelpMainTopic)

    End Sub
    ''' <summary>
    ''' Topic is a page path inside the help file, in the same form as HelpMainTopic.
    ''' </summary>
    Public Sub PvOpenHelpTopic(ByVal Topic As String)
        Dim hpNav As System.Windows.Forms.HelpNavigator = System.Windows.Forms.HelpNavigator.Topic
        Dim myForm As New System.Windows.Forms.Form
        System.Windows.Forms.Help.ShowHelp(myForm, HelpDir & HelpFile, hpNav, Topic)
    End Sub
    ''' <summary>
    ''' Tracing "c:\directory1\data\test.bmp": the split gives {"c:", "directory1", "data",
    ''' "test.bmp"}, so PathOnly is "c:\directory1\data\", FileName "test" and Ext "bmp". Forward
    ''' slashes come back as backslashes, so "a/b/c.txt" gives "a\b\". A name with extra dots keeps
    ''' only the first two parts: "a.tar.gz" gives "a" and "tar". A name with no dot, or a path
    ''' ending in a separator, makes parsefile(1) fail, and all three outputs become "".
    ''' </summary>
    Public Sub GetPathFileInfo(ByVal Path As String, ByRef PathOnly As String, ByRef FileName As String, ByRef Ext As String)
        'given a path: Dim tempPath = "c:\directory1\data\test.bmp"
        'Parsed info should be path="C:\directory1\data\" pathfile = "test", and ext="bmp"

        If Path Is Nothing Then
            PathOnly = ""
            FileName = ""
            Ext = ""
            Exit Sub
        End If
        If Path.Length = 0 Then
            PathOnly = ""
            FileName = ""
            Ext = ""
            Exit Sub
        End If

        Dim Parse() As String
        Dim parsefile() As String
        Dim retpath As String
        Dim strfilename, strExt As String
        Dim i As Integer

        Try
            ' Both separators are accepted, so mixed Windows and URL-style paths split the same
            ' way.
            Parse = Path.Split("\"c, "/"c)
            'this should be a filename dir1.dir2..\filename.txt
            parsefile = Parse(Parse.Length - 1).Split(".")
            'In the example we have  Parse(Parse.Length-1) = test.bmp
            'Or in the example without a full path: Parse(Parse.Length-1) = "test.bmp"

            'Assume length = 2 for file name
            retpath = ""
            strfilename = parsefile(0)

            strExt = parsefile(1)

            ' Stops before the last element, which is the file name. A path without a separator
            ' gives PathOnly "".
            For i = 0 To Parse.Length - 2
                ' Each directory part gets a backslash added, so PathOnly always ends with "\"
                ' when it is not empty.
                retpath = retpath & Parse(i) & "\"
            Next
            PathOnly = retpath
            FileName = strfilename
            Ext = strExt
        Catch ex As Exception
            PathOnly = ""
            FileName = ""
            Ext = ""
        End Try

    End Sub

    ''' <summary>
    ''' On failure this returns error text beginning "File Read Error: " instead of throwing, so
    ''' callers can only tell an error from file content by checking that prefix.
    ''' </summary>
    Public Function LoadFile(ByVal FileName As String) As String
        Dim prbstring As String = ""
        Try

            Dim sr As System.IO.StreamReader = System.IO.File.OpenText(FileName)
            prbstring = sr.ReadToEnd
            sr.Close()

        Catch ex As Exception
            prbstring = "File Read Error: " & ex.Message
        End Try
        Return prbstring
    End Function

    ''' <summary>
    ''' CreateText replaces any existing file. A failure shows a message box and is not passed to
    ''' the caller.
    ''' </summary>
    Public Sub SaveFile(ByVal FileName As String, ByVal Data As String)
        Try
            Dim sr As System.IO.StreamWriter = _
            System.IO.File.CreateText(FileName)
            sr.Write(Data)
            sr.Close()

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Err.Description, "File Error", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " Web Interface "
    ''' <summary>
    ''' Fills slots 0 to 4 in WebInterface order. GPLWebMaxIndex holds the highest filled index (4),
    ''' not the count, so loops over these arrays run up to and including it.
    ''' </summary>
    Public Sub InitWebInterfaceURL()
        GPLWebMaxIndex = 4
        GPLWebURLIndex(0) = "index.asp"
        GPLWebURLDescription(0) = "Guidance Controller Main Login"
        GPLWebURLIndex(1) = "ROMDISK/web/Opr/master/masterfs.html"
        GPLWebURLDescription(1) = "Operator Control Panel"
        GPLWebURLIndex(2) = "ROMDISK/web/Opr/jog/jogfs.html"
        GPLWebURLDescription(2) = "Virtual Robot Pendant"
        GPLWebURLIndex(3) = "ROMDISK/web/Sys/cps/ioctrlfs.html"
        GPLWebURLDescription(3) = "Controller Digital I/O"
        GPLWebURLIndex(4) = "ROMDISK/web/Sys/cps/sioctrlfs.html"
        GPLWebURLDescription(4) = "Controller Soft I/O"

    End Sub
#End Region

    ''' <summary>
    ''' Fills a DataIDObj with the item id, two unit numbers and the array index. DataIdGet then
    ''' fills objDataValue, which is converted implicitly to Integer. When the connection is
    ''' inactive, this returns 0 and leaves Stt unchanged, so callers preset Stt to tell that case
    ''' apart. Any failure, including a value that cannot convert, sets Stt to -999 and returns 0.
    ''' </summary>
    Public Function ReadDataIdInt(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Integer
        If Not GPLCOMM.IsActive Then Exit Function
        Try
            Dim DataIdThis As New TcpGplEdit.Communications.DataIDObj
            DataIdThis.objDataID = DataID
            DataIdThis.objDataUnit1 = Unit1
            DataIdThis.objDataUnit2 = Unit2
            DataIdThis.objArrayIdx = ArrayIdx
            GPLCOMM.DataIdGet(DataIdThis)
            Stt = 0
            ReadDataIdInt = DataIdThis.objDataValue
        Catch ex As Exception
            Stt = -999
            ReadDataIdInt = 0
        End Try
    End Function

    ''' <summary>
    ''' Same steps as ReadDataIdInt, but the value is converted to Single. An inactive connection
    ''' again returns 0 with Stt unchanged.
    ''' </summary>
    Public Function ReadDataIdSng(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As Single
        If Not GPLCOMM.IsActive Then Exit Function
        Try
            Dim DataIdThis As New TcpGplEdit.Communications.DataIDObj
            DataIdThis.objDataID = DataID
            DataIdThis.objDataUnit1 = Unit1
            DataIdThis.objDataUnit2 = Unit2
            DataIdThis.objArrayIdx = ArrayIdx
            GPLCOMM.DataIdGet(DataIdThis)
            Stt = 0
            ReadDataIdSng = DataIdThis.objDataValue
        Catch ex As Exception
            Stt = -999
            ReadDataIdSng = 0
        End Try
    End Function

    ''' <summary>
    ''' Unlike the numeric readers, an inactive connection here also sets Stt to -999. In both
    ''' failure cases the result is the text "0", so Stt is the only way to tell failure from a real
    ''' zero.
    ''' </summary>
    Public Function ReadDataId(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByRef Stt As Integer) As String
        If Not GPLCOMM.IsActive Then
            Stt = -999
            Return "0"
        End If

        Try
            Dim DataIdThis As New TcpGplEdit.Communications.DataIDObj
            DataIdThis.objDataID = DataID
            DataIdThis.objDataUnit1 = Unit1
            DataIdThis.objDataUnit2 = Unit2
            DataIdThis.objArrayIdx = ArrayIdx
            GPLCOMM.DataIdGet(DataIdThis)
            Stt = 0
            Return DataIdThis.objDataValue
        Catch ex As Exception
            Stt = -999
            Return "0"
        End Try

    End Function
    ''' <summary>
    ''' Sends Value unchanged through DataIdPut. It does nothing while the connection is inactive,
    ''' and exceptions are swallowed, so the caller gets no sign that a write failed.
    ''' </summary>
    Public Sub WriteDataID(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        If Not GPLCOMM.IsActive Then Exit Sub
        Try
            Dim DataIdThis As New TcpGplEdit.Communications.DataIDObj

            DataIdThis.objDataID = DataID
            DataIdThis.objDataUnit1 = Unit1
            DataIdThis.objDataUnit2 = Unit2
            DataIdThis.objArrayIdx = ArrayIdx
            DataIdThis.objDataValue = Value
            GPLCOMM.DataIdPut(DataIdThis)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub WriteDataIDStr(ByVal DataID As Integer, ByVal Unit1 As Integer, ByVal Unit2 As Integer, ByVal ArrayIdx As Integer, ByVal Value As String)
        If Not GPLCOMM.IsActive Then Exit Sub
        Try
            Dim DataIdThis As New TcpGplEdit.Communications.DataIDObj

            DataIdThis.objDataID = DataID
            DataIdThis.objDataUnit1 = Unit1
            DataIdThis.objDataUnit2 = Unit2
            DataIdThis.objArrayIdx = ArrayIdx
            ' The value is wrapped in double quotes, so abc is sent as "abc". Quotes inside Value
            ' are passed through as they are.
            DataIdThis.objDataValue = """" & Value & """"
            GPLCOMM.DataIdPut(DataIdThis)
        Catch ex As Exception

        End Try
    End Sub

End Module
