' Exposes camera video settings to a property grid, and saves, numbers, steps through and reloads
' acquired images on disk for Vs.Acquire. The video properties switch on
' ModuleGlobal.vsCameraType. Types 3008 and 3009 check whether the setting is active and then use
' a slot of the Integer array iOpr, while type 3007 uses the Single array sOpr. Values cross the
' grid as strings, and "N/A" or "Unknown Camera Type" mark settings that are not available. The
' image helpers resolve the folder the same way, from oStrings(oStr.oPath) or vsAcquirePath, and
' handle the prefix's "%T" time-stamp marker. SaveImage writes names as prefix_NNNNN.ext, which
' GetNextIndex parses for the next number, while GetNextFile and LoadImage step through saved
' files and show them in VsGlobal.vsCamI.oCamImage.
Imports System.ComponentModel
Imports System.IO
Imports ObmeRel

Partial Public Class Vs
    Partial Public Class Acquire

        ''' <summary>
        ''' The condition groups as (type 3008 And Ds check) Or (type 3009 And uEye check), because
        ''' And binds tighter than Or. And and Or do not short-circuit, so both active checks run on
        ''' every access whatever the camera type. Both types share the oDsSharpness slot of iOpr.
        ''' When neither side holds, the getter returns "N/A" and the setter drops the value, so
        ''' writing "N/A" back is harmless.
        ''' </summary>
        <Category("4. Video Properties"), Description("Sharpness"), DefaultValue(1)> _
        Public Property Sharpness() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Sharpness) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Sharpness) Then
                    Return CStr(iOpr(iOperate.oDsSharpness))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Sharpness) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Sharpness) Then
                    ' CInt throws InvalidCastException for non-numeric text and rounds halves to
                    ' even, so "2.5" is stored as 2.
                    iOpr(iOperate.oDsSharpness) = CInt(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same gating as Sharpness, with both camera types using the oDsGamma slot.
        ''' </summary>
        <Description("Gamma"), DefaultValue(1), Category("4. Video Properties")> _
        Public Property Gamma() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Gamma) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Gamma) Then
                    Return CStr(iOpr(iOperate.oDsGamma))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Gamma) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Gamma) Then
                    iOpr(iOperate.oDsGamma) = CInt(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same gating as Sharpness, with both camera types using the oDsColorEnable slot.
        ''' </summary>
        <Category("4. Video Properties"), Description("Color Enable"), DefaultValue(1)> _
        Public Property ColorEnable() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.ColorEnable) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.ColorEnable) Then
                    Return CStr(iOpr(iOperate.oDsColorEnable))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.ColorEnable) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.ColorEnable) Then
                    iOpr(iOperate.oDsColorEnable) = CInt(value)
                End If
            End Set
        End Property

        <Description("White Balance"), DefaultValue(1), Category("4. Video Properties")> _
        Public Property WhiteBalance() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.WhiteBalance) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.WhiteBalance) Then
                    Return CStr(iOpr(iOperate.oDsWhiteBalance))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.WhiteBalance) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.WhiteBalance) Then
                    iOpr(iOperate.oDsWhiteBalance) = CInt(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only camera type 3008 has this setting; for 3009 and any other type the getter returns
        ''' "N/A" and the setter ignores the value.
        ''' </summary>
        <Description("Backlight Compensation"), Category("4. Video Properties"), DefaultValue(1)> _
        Public Property BacklightCompensation() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.BacklightCompensation) Then
                    Return CStr(iOpr(iOperate.oDsBacklight))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.BacklightCompensation) Then
                    iOpr(iOperate.oDsBacklight) = CInt(value)
                End If
            End Set
        End Property

        <Category("4. Video Properties"), DefaultValue(1), Description("Gain")> _
        Public Property Gain() As String
            Get
                ' Type 3007 reads the Single array sOpr with no active check, and any type other
                ' than 3007, 3008 or 3009 reads "Unknown Camera Type".
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        ' For 3009 the check uses MasterGain from the uEye list, while the value
                        ' still lives in the shared oDsGain slot.
                        If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Gain) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.MasterGain) Then
                            Return CStr(iOpr(iOperate.oDsGain))
                        End If
                        Return "N/A"
                    Case 3007
                        Return CStr(sOpr(sOperate.sGain))
                    Case Else
                        Return "Unknown Camera Type"
                End Select
            End Get
            Set(ByVal value As String)
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Gain) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.MasterGain) Then
                            iOpr(iOperate.oDsGain) = CInt(value)
                        End If
                    Case 3007
                        ' CSng keeps fractions, so "1.5" stores 1.5 for type 3007, unlike the CInt
                        ' path above; for unknown camera types no Case matches and the value is
                        ' dropped.
                        sOpr(sOperate.sGain) = CSng(value)
                End Select
            End Set
        End Property

        <Description("Exposure"), DefaultValue(1), Category("4. Video Properties")> _
        Public Property Exposure() As String
            Get
                ' For 3007 this reads and writes the same sExposureTime slot that ExposureTime
                ' shows, so the two properties stay in step.
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Exposure) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Exposure) Then
                            Return CStr(iOpr(iOperate.oDsExposure))
                        End If
                        Return "N/A"
                    Case 3007
                        If ModuleGlobal.vsCameraType = 3007 Then
                            Return CStr(sOpr(sOperate.sExposureTime))
                        End If
                        Return "N/A"
                    Case Else
                        Return "Unknown Camera Type"
                End Select
            End Get
            Set(ByVal value As String)
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.Exposure) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Exposure) Then
                            iOpr(iOperate.oDsExposure) = CInt(value)
                        End If
                    Case 3007
                        sOpr(sOperate.sExposureTime) = CSng(value)
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-only view that turns the raw Exposure value into milliseconds by a rule that
        ''' depends on the camera type; changes go through Exposure.
        ''' </summary>
        <Description("Exposure time in msec"), DefaultValue(1), Category("4. Video Properties")> _
        Public ReadOnly Property ExposureTime() As String
            Get
                Select Case ModuleGlobal.vsCameraType
                    Case 3008
                        If DsIsPropertyActive(VsGlobal.DsPropertyList.Exposure) Then
                            ' Type 3008 reads the value as a power of two of a second, using its
                            ' absolute value: -5 and 5 both give 1/32 s, shown as "31.250 msec",
                            ' and 0 gives "1000.000 msec". Format uses the current culture's
                            ' decimal separator.
                            Return Format(1 / Math.Pow(2, Math.Abs(iOpr(iOperate.oDsExposure))) * 1000, "0.000") & " msec"
                        End If
                        Return "N/A"
                    Case 3009
                        If uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Exposure) Then
                            ' Type 3009 divides by 1000 with floating-point "/", so a stored 20000
                            ' shows as "20.000 msec" and 1500 as "1.500 msec".
                            Return Format(iOpr(iOperate.oDsExposure) / 1000, "0.000") & " msec"
                        End If
                        Return "N/A"
                    Case 3007
                        ' Type 3007 shows the Single as stored, without the three-decimal format,
                        ' so 12.5 appears as "12.5 msec".
                        Return CStr(sOpr(sOperate.sExposureTime)) & " msec"
                    Case Else
                        Return "Unknown Camera Type"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Same gating as Sharpness, with both camera types using the oDsPixelClock slot.
        ''' </summary>
        <DefaultValue(1), Description("PixelClock"), Category("4. Video Properties")> _
        Public Property PixelClock() As String
            Get
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.PixelClock) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.PixelClock) Then
                    Return CStr(iOpr(iOperate.oDsPixelClock))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3008 And DsIsPropertyActive(VsGlobal.DsPropertyList.PixelClock) Or ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.PixelClock) Then
                    iOpr(iOperate.oDsPixelClock) = CInt(value)
                End If
            End Set
        End Property

        <Description("Offset"), DefaultValue(1), Category("4. Video Properties")> _
        Public Property Offset() As String
            Get
                ' Only type 3009 uses the oUeyeOffset slot. Type 3008 shares the Case but fails
                ' the 3009 test, so it always reads "N/A" and its writes are dropped.
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Offset) Then
                            Return CStr(iOpr(iOperate.oUeyeOffset))
                        End If
                        Return "N/A"
                    Case 3007
                        Return CStr(sOpr(sOperate.sOffset))
                    Case Else
                        Return "Unknown Camera Type"
                End Select
            End Get
            Set(ByVal value As String)
                Select Case ModuleGlobal.vsCameraType
                    Case 3008, 3009
                        If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Offset) Then
                            iOpr(iOperate.oUeyeOffset) = CInt(value)
                        End If
                    Case 3007
                        sOpr(sOperate.sOffset) = CSng(value)
                End Select
            End Set
        End Property

        ''' <summary>
        ''' GainBoost, the three colour gains, Focus and Zoom exist only for camera type 3009. Each
        ''' has its own oUeye slot in iOpr instead of a shared oDs slot.
        ''' </summary>
        <DefaultValue(1), Description("GainBoost"), Category("4. Video Properties")> _
        Public Property GainBoost() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GainBoost) Then
                    Return CStr(iOpr(iOperate.oUeyeGainBoost))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GainBoost) Then
                    iOpr(iOperate.oUeyeGainBoost) = CInt(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Browsable(False) hides the three colour gains from a property grid, so they are set only
        ''' from code.
        ''' </summary>
        <Description("GainRed"), Browsable(False), DefaultValue(1), Category("4. Video Properties")> _
        Public Property DsGainRed() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.RedGain) Then
                    Return CStr(iOpr(iOperate.oUeyeRedGain))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.RedGain) Then
                    iOpr(iOperate.oUeyeRedGain) = CInt(value)
                End If
            End Set
        End Property

        <Browsable(False), Description("GainGreen"), DefaultValue(1), Category("4. Video Properties")> _
        Public Property DsGainGreen() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GreenGain) Then
                    Return CStr(iOpr(iOperate.oUeyeGreenGain))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.GreenGain) Then
                    iOpr(iOperate.oUeyeGreenGain) = CInt(value)
                End If
            End Set
        End Property

        <DefaultValue(1), Category("4. Video Properties"), Description("GainBlue"), Browsable(False)> _
        Public Property DsGainBlue() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.BlueGain) Then
                    Return CStr(iOpr(iOperate.oUeyeBlueGain))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.BlueGain) Then
                    iOpr(iOperate.oUeyeBlueGain) = CInt(value)
                End If
            End Set
        End Property

        <DefaultValue(1), Description("Focus"), Category("4. Video Properties")> _
        Public Property Focus() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Focus) Then
                    Return CStr(iOpr(iOperate.oUeyeFocus))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Focus) Then
                    iOpr(iOperate.oUeyeFocus) = CInt(value)
                End If
            End Set
        End Property

        <DefaultValue(1), Category("4. Video Properties"), Description("Zoom")> _
        Public Property Zoom() As String
            Get
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Zoom) Then
                    Return CStr(iOpr(iOperate.oUeyeZoom))
                End If
                Return "N/A"
            End Get
            Set(ByVal value As String)
                If ModuleGlobal.vsCameraType = 3009 And uEyeIsPropertyActive(VsGlobal.uEyePropertyList.Zoom) Then
                    iOpr(iOperate.oUeyeZoom) = CInt(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns one more than the highest index among files in the save folder whose names start
        ''' with the current prefix, or 1 when none parse; it reads the names SaveImage builds.
        ''' Exceptions from Directory.GetFiles, such as a missing folder, are not caught here.
        ''' </summary>
        Private Function GetNextIndex() As Integer
            Dim Path As String
            Dim File As String
            Dim Wildcard As String
            Dim NameToCheck As String
            Dim FileFilter As String
            Dim CurrentIndex As Integer
            Dim Init1 As Int32 = 0
            CurrentIndex = 0
            Dim FinalFileFilter As String
            Dim acqPrefix As String
            ' A non-empty oPath is made to end in "\". Unless it contains "\\", "//" or ":", it
            ' counts as relative and is appended to VsAppPath, so "Images" becomes VsAppPath &
            ' "Images\". Otherwise vsAcquirePath is used, and it must not be empty because
            ' Substring with a start of -1 throws.
            If oStrings(oStr.oPath).Length > 0 Then
                Path = oStrings(oStr.oPath)
                If Not Path.Substring(Path.Length - 1, 1) = "\" Then Path &= "\"
                If InStr(Path, "\\") = 0 And InStr(Path, "//") = 0 Then
                    If InStr(Path, ":") = 0 Then
                        Path.TrimStart("\")
                        Path = ModuleGlobal.VsAppPath & Path
                    End If
                End If
            Else
                If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                    Path = vsAcquirePath & "\"
                Else
                    Path = vsAcquirePath
                End If
            End If
            Select Case AcquireExtension
                Case AcquireExt.PNG
                    Wildcard = "*.png"
                Case AcquireExt.JPG
                    Wildcard = "*.jpg"
                Case Else
                    Wildcard = "*.bmp"
            End Select
            If oStrings(oStr.oPrefix).Length > 0 Then
                FileFilter = oStrings(oStr.oPrefix)
            Else
                FileFilter = vsAcquirePrefix
            End If
            ' Only the first "%T" becomes "*", because SaveImage puts a varying time stamp there.
            ' The trailing "*" covers the "_index" part and any extension, so "Img%T" becomes
            ' "Img**" and saved files of every image type count toward the index.
            Init1 = FileFilter.IndexOf("%T")
            If Init1 >= 0 Then
                FileFilter = FileFilter.Substring(0, Init1) & "*" & FileFilter.Substring(Init1 + 2)
            End If
            FileFilter &= "*"
            Dim FileList() As String
            Dim FileIndex As Integer
            FileList = Directory.GetFiles(Path, FileFilter)
            For FileIndex = 0 To FileList.Length - 1
                NameToCheck = FileList(FileIndex)
                Dim DelimChar(2) As Char
                DelimChar(0) = "_"
                DelimChar(1) = "."
                acqPrefix = GetFileFromPath(NameToCheck)
                ' The index is the second-to-last part after splitting on "_" and ".".
                ' "Img_00012.bmp" splits into "Img", "00012" and "bmp", which gives 12, so the
                ' function returns 13. Names with fewer than three parts, or whose index part is
                ' not a number, are skipped.
                Dim StringParts() As String = acqPrefix.Split(DelimChar)
                ' IsNumeric also accepts text such as "1e3" or numbers too large for Integer; CInt
                ' converts the first and throws OverflowException on the second, which is not
                ' caught here.
                If StringParts.Length() > 2 AndAlso IsNumeric(StringParts(StringParts.Length - 2)) Then
                    If CurrentIndex < CInt(StringParts(StringParts.Length - 2)) Then
                        CurrentIndex = CInt(StringParts(StringParts.Length - 2))
                    End If
                End If
            Next
            ' With no matching files, or none with a numeric part, CurrentIndex stays 0 and the
            ' result is 1.
            Return CurrentIndex + 1
        End Function
        ''' <summary>
        ''' Returns the bare file name after currentFile among saved images with the current prefix
        ''' and extension. It wraps to the first file when currentFile is last or absent, and
        ''' returns "" when nothing matches or anything throws. Folder resolution is the same as in
        ''' GetNextIndex.
        ''' </summary>
        Private Function GetNextFile(ByVal currentFile As String) As String
            Dim Wildcard As String
            Dim CheckPath As String
            Dim FileToCheck As String
            Dim CheckPrefix As String
            Dim FileList() As String
            Try
                Dim I As Int32 = 0
                If oStrings(oStr.oPath).Length > 0 Then
                    CheckPath = oStrings(oStr.oPath)
                    If Not CheckPath.Substring(CheckPath.Length - 1, 1) = "\" Then CheckPath &= "\"
                    If InStr(CheckPath, "\\") = 0 And InStr(CheckPath, "//") = 0 Then
                        If InStr(CheckPath, ":") = 0 Then
                            CheckPath.TrimStart("\")
                            CheckPath = ModuleGlobal.VsAppPath & CheckPath
                        End If
                    End If
                Else
                    If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                        CheckPath = vsAcquirePath & "\"
                    Else
                        CheckPath = vsAcquirePath
                    End If
                End If
                Select Case AcquireExtension
                    Case AcquireExt.PNG
                        Wildcard = "*.png"
                    Case AcquireExt.JPG
                        Wildcard = "*.jpg"
                    Case Else
                        Wildcard = "*.bmp"
                End Select
                If oStrings(oStr.oPrefix).Length > 0 Then
                    CheckPrefix = oStrings(oStr.oPrefix)
                Else
                    CheckPrefix = vsAcquirePrefix
                End If
                I = CheckPrefix.IndexOf("%T")
                If I >= 0 Then
                    CheckPrefix = CheckPrefix.Substring(0, I) & "*" & CheckPrefix.Substring(I + 2)
                End If
                ' Unlike GetNextIndex, the extension is applied, so "Img%T" with PNG gives
                ' "Img*.png". Under .NET's rule for three-character extensions in a pattern,
                ' "*.png" also matches extensions that only begin with "png".
                CheckPrefix &= Wildcard
                FileList = Directory.GetFiles(CheckPath, CheckPrefix)
                If FileList.Length = 0 Then
                    GetNextFile = ""
                    Exit Function
                End If
                ' The order is whatever Directory.GetFiles returns, which .NET does not promise to
                ' sort, and names are compared case-insensitively through ToLower.
                For I = 0 To FileList.Length - 1
                    If GetFileFromPath(FileList(I)).ToLower = currentFile.ToLower Then
                        If I < FileList.Length - 1 Then
                            GetNextFile = GetFileFromPath(FileList(I + 1))
                            Exit Function
                        End If
                    End If
                Next
                ' Reached when currentFile is last or not found: with A_00001.bmp and A_00002.bmp
                ' and currentFile "a_00002.bmp", the match is last, so A_00001.bmp is returned.
                GetNextFile = GetFileFromPath(FileList(0))
            Catch ex As Exception
                ' A missing folder or an empty vsAcquirePath also yields "", the same result as a
                ' folder with no matches.
                GetNextFile = ""
            End Try
        End Function
        ''' <summary>
        ''' Returns the text after the last "\". "/" is not a separator, so "C:/a/b.bmp" comes back
        ''' whole, and a path ending in "\" gives "". Split returns at least one element, so a path
        ''' with no "\" is returned unchanged.
        ''' </summary>
        Private Function GetFileFromPath(ByVal Path As String) As String
            Dim Result() As String
            Dim DelimChar(0) As Char
            Dim CheckPath As String
            CheckPath = Path
            DelimChar(0) = "\"
            Result = CheckPath.Split(DelimChar)
            If Result.Length > 0 Then
                Return Result(Result.Length - 1)
            Else
                Return ""
            End If
        End Function
        ''' <summary>
        ''' Reports the current oIsError flag of this Acquire object; this method does not change
        ''' it.
        ''' </summary>
        Public Function GetErrorStatus() As Boolean
            Return oIsError
        End Function
        ''' <summary>
        ''' Chooses both the search wildcard and the saved extension; any value other than PNG or
        ''' JPG is handled as BMP by the Case Else branches.
        ''' </summary>
        Public Enum AcquireExt
            BMP = 0
            PNG = 1
            JPG = 2
        End Enum
        ''' <summary>
        ''' Writes VsGlobal.vsCamI.oCamImage to the save folder under a name built from prefix, time
        ''' stamp and Index, and records the name in oCurrentFile. Returns 0 on success and -1 on
        ''' failure. A failed write shows a message box first, while any exception returns -1 with
        ''' no message.
        ''' </summary>
        Private Function SaveImage(ByVal Index As Integer) As Integer
            Try
                Dim AcquirePath As String
                Dim ExtString As String
                Dim PathString As String
                Dim DateTimeIndex As Integer
                Dim ImageLoadSave As New LoadStoreImage()
                Dim tIndexString As String
                Dim tIndexPad As String
                Dim SaveFileNamePortion As String
                If oStrings(oStr.oPath).Length > 0 Then
                    PathString = oStrings(oStr.oPath)
                    If Not PathString.Substring(PathString.Length - 1, 1) = "\" Then PathString &= "\"
                    If InStr(PathString, "\\") = 0 And InStr(PathString, "//") = 0 Then
                        If InStr(PathString, ":") = 0 Then
                            PathString.TrimStart("\")
                            PathString = ModuleGlobal.VsAppPath & PathString
                        End If
                    End If
                Else
                    If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                        PathString = ModuleGlobal.vsAcquirePath & "\"
                    Else
                        PathString = ModuleGlobal.vsAcquirePath
                    End If
                End If
                ExtString = ""
                Select Case Me.AcquireExtension
                    Case AcquireExt.PNG
                        ExtString = ".png"
                        ImageLoadSave.eFileType = LoadStoreImage.FileType.PNG
                    Case AcquireExt.JPG
                        ExtString = ".jpg"
                        ImageLoadSave.eFileType = LoadStoreImage.FileType.JPG
                        ' Only JPG takes a quality, read from the oJpgSaveQuality slot of iOpr.
                        ImageLoadSave.quality = iOpr(iOperate.oJpgSaveQuality)
                    Case Else
                        ExtString = ".bmp"
                        ImageLoadSave.eFileType = LoadStoreImage.FileType.BMP
                End Select
                ' The prefix comes from AcquirePrefix() here, not straight from
                ' oStrings(oStr.oPrefix), with vsAcquirePrefix as fallback.
                If AcquirePrefix().Length > 0 Then
                    tIndexString = AcquirePrefix()
                Else
                    tIndexString = vsAcquirePrefix
                End If
                DateTimeIndex = tIndexString.IndexOf("%T")
                If DateTimeIndex >= 0 Then
                    ' Only the first "%T" is replaced, by oLastAcquireTime formatted with
                    ' vsTimeStampFormat. GetNextIndex and GetNextFile turn the same marker into
                    ' "*", so they still find these names.
                    tIndexString = tIndexString.Substring(0, DateTimeIndex) & oLastAcquireTime.ToString(ModuleGlobal.vsTimeStampFormat) & tIndexString.Substring(DateTimeIndex + 2)
                End If
                ' When AcquireMaxSaveImages is 0 no index is added, so saves with the same prefix
                ' and time stamp get the same name, and GetNextIndex finds no number in it.
                If AcquireMaxSaveImages <> 0 Then
                    tIndexPad = Index.ToString
                    ' "00000".Substring(1, n) gives n zeros for n up to 4, padding to five digits:
                    ' Index 7 gives "00007", and prefix "Img" with Index 12 gives "Img_00012".
                    ' Above 99999 the length goes negative, Substring throws and the Catch returns
                    ' -1. Index -1 gives "000-1".
                    tIndexString = tIndexString & "_" & ("00000".Substring(1, 5 - tIndexPad.Length) & tIndexPad)
                End If
                SaveFileNamePortion = tIndexString & ExtString
                ' Set before the write, so oCurrentFile names the attempted file even when saving
                ' fails.
                oCurrentFile = SaveFileNamePortion
                ImageLoadSave.pcFileName = PathString & SaveFileNamePortion
                ' SaveImageData signals failure by returning True, which is why True takes the
                ' error path.
                If ImageLoadSave.SaveImageData(VsGlobal.vsCamI.oCamImage) Then
                    MessageBox.Show("Failed to record image to file " & ImageLoadSave.pcFileName, "Error Saving File", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Return -1
                Else
                    Return 0
                End If
            Catch
                Return -1
            End Try
        End Function
        ''' <summary>
        ''' Loads FileName from the save folder into VsGlobal.vsCamI.oCamImage and displays it,
        ''' returning 0, or -1 after a message box. With no Try, exceptions from path handling or
        ''' loading reach the caller. FileName is appended as given, so it must be a bare name such
        ''' as GetNextFile returns.
        ''' </summary>
        Private Function LoadImage(ByVal FileName As String) As Integer
            Dim PathString As String
            Dim ImageLoadSave As New LoadStoreImage
            If oStrings(oStr.oPath).Length > 0 Then
                PathString = oStrings(oStr.oPath)
                If Not PathString.Substring(PathString.Length - 1, 1) = "\" Then PathString &= "\"
                If InStr(PathString, "\\") = 0 And InStr(PathString, "//") = 0 Then
                    If InStr(PathString, ":") = 0 Then
                        PathString.TrimStart("\")
                        PathString = ModuleGlobal.VsAppPath & PathString
                    End If
                End If
            Else
                If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                    PathString = ModuleGlobal.vsAcquirePath & "\"
                Else
                    PathString = ModuleGlobal.vsAcquirePath
                End If
            End If
            ' Tool graphics are erased before loading, so they are gone even if the load then
            ' fails.
            VsGlobal.vsCamI.EraseToolGraphics(VsGlobal.vsCamI.oCamImage)
            ImageLoadSave.pcFileName = PathString & FileName
            ' As with SaveImageData, a True result means the load failed.
            If ImageLoadSave.LoadImageData(VsGlobal.vsCamI.oCamImage) Then
                MessageBox.Show("Failed to play image to back " & ImageLoadSave.pcFileName, "Error Saving File", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return -1
            End If
            VsGlobal.vsEnv.Display(VsGlobal.vsCamI.oCamImage, -1, -1)
            Return 0
        End Function

        ''' <summary>
        ''' Values run from 0 (NORMAL_ACQUIRE) to 6 (CLEAR_BUFFER) in declaration order, so
        ''' reordering members changes their numbers.
        ''' </summary>
        Public Enum AcquireModeEnum
            NORMAL_ACQUIRE
            ACQUIRE_AND_SAVE
            PLAY_FROM_DISK
            LIVE_VIDEO
            SAVE_ONLY
            RESTORE_ORIGINAL
            CLEAR_BUFFER
        End Enum
        ''' <summary>
        ''' Monochrome is 0 and the red, green and blue layers are 1 to 3.
        ''' </summary>
        Public Enum ActiveColor
            Monochrome
            RedLayer
            GreenLayer
            BlueLayer
        End Enum
        ''' <summary>
        ''' Slot numbers into the Integer array iOpr. Values count from 0 up to oDsPixelClock at 21,
        ''' then jump to 25 and 29, so oAcquireExtension is 30 and oJpgSaveQuality 38; 22 to 24 and
        ''' 26 to 28 have no name here. Adding a member shifts every later implicit value, and the
        ''' oDs video slots serve both camera types 3008 and 3009.
        ''' </summary>
        Public Enum iOperate
            oCamera
            oMode
            oLayer
            oEnableTrigger
            oTriggerTimeout
            oBufferImage
            oMaxSaveImages
            oFillGrayLevel
            oFlatFieldEnabled
            oSaveImageTime
            oDsBrightness
            oDsContrast
            oDsHue
            oDsSaturation
            oDsSharpness
            oDsGamma
            oDsColorEnable
            oDsWhiteBalance
            oDsBacklight
            oDsGain
            oDsExposure
            oDsPixelClock
            oDsAOIAcquire = 25
            oTriggerType = 29
            oAcquireExtension
            oUeyeOffset
            oUeyeGainBoost
            oUeyeRedGain
            oUeyeGreenGain
            oUeyeBlueGain
            oUeyeFocus
            oUeyeZoom
            oJpgSaveQuality
        End Enum
        ''' <summary>
        ''' Slot numbers 0 to 3 into oStrings; oPath and oPrefix drive the folder and file-name
        ''' logic above.
        ''' </summary>
        Public Enum oStr
            oName = 0
            oPath
            oPrefix
            oFlatFieldFileName
        End Enum
        ''' <summary>
        ''' Slot numbers into the Single array sOpr, which the properties above read for camera type
        ''' 3007: 0 to 6, then 17 to 20 for the AOI entries.
        ''' </summary>
        Public Enum sOperate
            none = 0
            sExposureTime
            sGain
            sOffset
            sRed
            sGreen
            sBlue
            oDsAOIXPos = 17
            oDsAOIYPos
            oDsAOIWidth
            oDsAOIHeight
        End Enum
        ''' <summary>
        ''' LOW_TO_HIGH is 0 and HIGH_TO_LOW is 1.
        ''' </summary>
        Public Enum sTriggerType
            LOW_TO_HIGH = 0
            HIGH_TO_LOW
        End Enum
    End Class
End Class
'This class describe a Point (X,Y) and its size (Width,Height)
Public Class PointDefDouble
    ''' <summary>
    ''' All four fields are public Doubles that start at 0.0, and there is no constructor or check,
    ''' so callers set each field directly.
    ''' </summary>
    Public Width As Double
    Public Height As Double
    Public X As Double
    Public Y As Double
End Class
