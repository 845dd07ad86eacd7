' Provides image-file helpers for the area-of-interest tool and two calibration tools that plug
' into the vision tool interface. The file helpers pick a folder from a configured path or from
' the shared acquire path. They then either build a numbered file name, return the next matching
' file in that folder, or load a named file into the camera image and display it. AreaCalibration
' keeps a rectangle centre and size whose setters move four edge handles, and draws the rectangle
' and handles onto a Graphics object that must be supplied by the constructor or InitTool before
' Draw or Doit runs. RobotCalibration repeats the identity and sizing members with the same handle
' placement, and many other interface members return fixed defaults or ignore what they are given.
Imports System.IO
Imports System.Math
Imports System.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports ObmeRel
Imports ObmeRel.Graphics
Imports ObmeRel.ImageProcessing
Imports FenmeTix.PVColorProcessing
Imports FenmeTix.ObmeRelInterface
Imports FenmeTix.PVGOBJECTS
Imports ActiproSoftware.WinUICore
Imports System.Windows.Forms
Imports PVCOMM
Imports REMOTESERVER

Partial Public Class Vs
#Region " Area Of Interest Inspection "

#Region " Area of Interest Object "
    Partial Public Class AreaOfInterest
        Implements FenmeTix.ObmeRelInterface.IVisionTool
        ''' <summary>
        ''' Members of eAsize take the values 0 through 10 in declaration order, so oXpos is 0 and
        ''' oAngleOffset is 10.
        ''' </summary>
        Public Enum eAsize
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
        ''' oCamera is 0 and oMode is 1; oExtension is forced to 5, so oShowResults, oMaxResults and
        ''' oJpgSaveQuality follow as 6, 7 and 8, and the values 2 to 4 have no name here.
        ''' </summary>
        Public Enum iOperate
            oCamera
            oMode
            oExtension = 5
            oShowResults
            oMaxResults
            oJpgSaveQuality
        End Enum
        ''' <summary>
        ''' oPath is 0 and oPrefix is 1; strVal(0) in getFileName and LoadImage reads the same slot
        ''' as strVal(strOperate.oPath) in GetNextFile.
        ''' </summary>
        Public Enum strOperate
            oPath
            oPrefix
        End Enum
        Public Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        Public Enum ResultIndex
            iResultFlag
        End Enum
        Public Enum oVisionTools
            oRelTool
            oDestTool
        End Enum
        Public Enum SWInspectType
            NONE
        End Enum
        ''' <summary>
        ''' Here oMode is 2, while iOperate.oMode is 1, so the two enums are not interchangeable.
        ''' </summary>
        Public Enum sOperate
            oTimeout
            oDesiredSample
            oMode
        End Enum
        ''' <summary>
        ''' NONE is 0, SAVE_TO_DISK 1, COPY_TO_BUFFER 2, and the math operations run from MATH_ADD
        ''' at 3 to MATH_SUBTRACT_CLIP at 10.
        ''' </summary>
        Public Enum oprMode
            NONE
            SAVE_TO_DISK
            COPY_TO_BUFFER
            MATH_ADD
            MATH_AND
            MATH_MAX
            MATH_MIN
            MATH_XOR
            MATH_OR
            MATH_SUBTRACT
            MATH_SUBTRACT_CLIP
        End Enum

        ''' <summary>
        ''' oInsMin is 0, oInsMax 1 and oInsActual 2.
        ''' </summary>
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum

#Region "Save Image Code"
        ''' <summary>
        ''' Lists the files in the resolved folder that match the prefix and the current extension,
        ''' then returns the bare name that follows currentFile in that list, compared without
        ''' regard to case. If currentFile is the last entry or is absent, the first entry is
        ''' returned; no matches, a missing folder or any other exception gives "". Example: with
        ''' a_1.png and a_2.png listed, "A_1.PNG" gives "a_2.png" and "a_2.png" gives "a_1.png".
        ''' </summary>
        Private Function GetNextFile(ByVal currentFile As String) As String
            Try
                Dim FileExt As String
                Dim vsName As String
                Dim Path As String
                Dim oIndex As Integer

                ' A configured path takes priority; the shared acquire path is used only when that
                ' slot is empty.
                If strVal(strOperate.oPath).Length > 0 Then
                    Path = strVal(strOperate.oPath)

                    ' Ensures a trailing backslash so the folder and a file name can be joined by
                    ' plain concatenation.
                    If Not Path.Substring(Path.Length - 1, 1) = "\" Then Path += "\"
                    ' A path with no double slash and no drive colon is taken as relative: leading
                    ' backslashes are removed and VsAppPath is put in front. Example: "images"
                    ' becomes VsAppPath + "images\", while "D:\img" and "\\host\share" stay
                    ' absolute and only gain the trailing backslash.
                    If InStr(Path, "\\") = 0 And InStr(Path, "//") = 0 Then
                        If InStr(Path, ":") = 0 Then
                            Path = Path.TrimStart("\"c)
                            Path = VsAppPath + Path
                        End If
                    End If
                Else
                    If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                        Path = vsAcquirePath & "\"
                    Else
                        Path = vsAcquirePath
                    End If
                End If

                ' Any extension setting other than PNG or JPG falls back to bitmap.
                If Extension = Acquire.AcquireExt.PNG Then
                    FileExt = "*.png"
                ElseIf Extension = Acquire.AcquireExt.JPG Then
                    FileExt = "*.jpg"
                Else
                    FileExt = "*.bmp"
                End If

                ' The search pattern is the prefix followed by the wildcard extension, so prefix
                ' "cam1" gives "cam1*.png", which matches any name that starts with the prefix.
                If strVal(strOperate.oPrefix).Length > 0 Then
                    vsName = strVal(strOperate.oPrefix) & FileExt
                Else
                    vsName = vsAcquirePrefix & FileExt
                End If

                ' Directory.GetFiles returns full paths, so each entry is reduced to a bare name
                ' before it is compared or returned.
                Dim FileArray As String() = Directory.GetFiles(Path, vsName)

                If FileArray.Length = 0 Then
                    Return ""
                End If

                For oIndex = 0 To FileArray.Length - 1
                    ' The oIndex bound keeps oIndex + 1 inside the array; a match on the last
                    ' entry falls through to the wrap-around below.
                    If GetFileFromPath(FileArray(oIndex)).ToLower = currentFile.ToLower AndAlso oIndex < FileArray.Length - 1 Then
                        Return GetFileFromPath(FileArray(oIndex + 1))
                    End If
                Next
                ' Reached when currentFile was not found or was the last entry.
                Return GetFileFromPath(FileArray(0))
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Splits on backslash or slash. "C:\img\a.png" gives "a.png", a path ending in "\" gives
        ''' "", and a path without either comes back whole.
        ''' </summary>
        Private Function GetFileFromPath(ByVal Path As String) As String
            Dim pathArray As String() = Path.Split("\"c, "/"c)
            If pathArray.Length > 0 Then
                Return pathArray(pathArray.Length - 1)
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Builds the full path for image number Index, with the number zero-padded to five digits
        ''' between the prefix and the extension. The bare name is also stored in oCurrentFile. The
        ''' folder is chosen by the same rules as in GetNextFile.
        ''' </summary>
        Private Function getFileName(ByVal Index As Integer) As String
            Try
                Dim FileExt As String
                Dim vsName As String
                Dim Path As String
                Dim IndexStr As String
                Dim oLoad As New ObmeRel.LoadStoreImage

                If strVal(0).Length > 0 Then
                    Path = strVal(0)
                    If Not Path.Substring(Path.Length - 1, 1) = "\" Then Path += "\"
                    If InStr(Path, "\\") = 0 And InStr(Path, "//") = 0 Then
                        If InStr(Path, ":") = 0 Then
                            Path.TrimStart("\")
                            Path = VsAppPath + Path
                        End If
                    End If
                Else
                    If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                        Path = vsAcquirePath & "\"
                    Else
                        Path = vsAcquirePath
                    End If
                End If

                IndexStr = Index.ToString
                Dim PhotoNum As String = "00000"
                ' Takes (5 minus the digit count) zeros from the padding string: Index 42 gives
                ' "42", Substring(1, 3) gives "000", and the result is "00042"; a five-digit index
                ' takes no zeros.
                IndexStr = PhotoNum.Substring(1, 5 - (IndexStr).Length) + IndexStr

                If Extension = Acquire.AcquireExt.PNG Then
                    FileExt = ".png"
                ElseIf Extension = Acquire.AcquireExt.JPG Then
                    FileExt = ".jpg"
                Else
                    FileExt = ".bmp"
                End If
                ' Uses the Prefix member rather than the strVal prefix slot that GetNextFile
                ' reads; Prefix "cam1" with Index 42 and PNG gives "cam1_00042.png".
                If Prefix.Length > 0 Then
                    vsName = Prefix & "_" & IndexStr & FileExt
                Else
                    vsName = Prefix & "_" & IndexStr & FileExt
                End If

                ' Only the bare name is kept here; the returned value also carries the folder.
                oCurrentFile = vsName

                Return Path & vsName
            Catch ex As Exception
                Return -1
            End Try
        End Function


        ''' <summary>
        ''' Loads FileName from the resolved image folder into the camera image and displays it,
        ''' returning 0 on success. When the loader reports a nonzero code it shows a message box
        ''' and returns -1. FileName should be a bare name, such as one from GetNextFile, because
        ''' the folder is put in front of it.
        ''' </summary>
        Private Function LoadImage(ByVal FileName As String) As Integer

            Dim vsPath As String
            Dim oLoad As New ObmeRel.LoadStoreImage

            If strVal(0).Length > 0 Then
                vsPath = strVal(0)
                If Not vsPath.Substring(vsPath.Length - 1, 1) = "\" Then vsPath += "\"
                If InStr(vsPath, "\\") = 0 And InStr(vsPath, "//") = 0 Then
                    If InStr(vsPath, ":") = 0 Then
                        vsPath = vsPath.TrimStart("\"c)
                        vsPath = VsAppPath + vsPath
                    End If
                End If
            Else
                If Not vsAcquirePath.Substring(vsAcquirePath.Length - 1, 1) = "\" Then
                    vsPath = vsAcquirePath & "\"
                Else
                    vsPath = vsAcquirePath
                End If
            End If


            ' Tool overlays on the camera image are erased before the new image data is loaded
            ' into it.
            vsCamI.EraseToolGraphics(vsCamI.oCamImage)

            oLoad.pcFileName = vsPath & FileName

            Dim iRtn As Integer = oLoad.LoadImageData(vsCamI.oCamImage)
            ' Any nonzero loader code counts as failure, and the message shows the full path that
            ' was tried.
            If iRtn <> 0 Then
                MessageBox.Show("Failed to play image to back " & oLoad.pcFileName, "Error Saving File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            Else
                ' The image is displayed only after a successful load.
                vsEnv.Display(vsCamI.oCamImage, -1, -1)
            End If

            Return 0

        End Function

#End Region

    End Class
#End Region

#End Region

#Region "AreaCalibration"
    <Serializable()> _
    Public Class AreaCalibration
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        Private CalibrationName As String
        ''' <summary>
        ''' The four edge handles are moved whenever width, height, xPos or yPos changes; the angle
        ''' handle is exposed through HandleAngle but is never moved or drawn in this class.
        ''' </summary>
        Private oTopHandle As New GHandle
        Private oLeftHandle As New GHandle
        Private oRightHandle As New GHandle
        Private oBottomHandle As New GHandle
        Private oAngleHandle As New GHandleRotate
        ''' <summary>
        ''' Drawing target for Draw and Doit, set by the constructor and replaced by InitTool; both
        ''' drawing methods use it directly, so one of those calls must have supplied it first.
        ''' </summary>
        Private eGraphic As System.Drawing.Graphics

        Private oXpos, oYpos, oWidth, oHeight As Single
        ''' <summary>
        ''' Starts at 1, but the constructor overwrites it with vsCamNum.
        ''' </summary>
        Private CameraNumber As Integer = 1

        ''' <summary>
        ''' Calibration settings with their starting values; the plain properties at the end of the
        ''' class store and return them without range checks.
        ''' </summary>
        Private oThreshold As Integer = 128
        Private oDarkSquares As Boolean = True
        Private oMinBlobArea As Integer = 50
        Private oSquareSize As Single = 20.0!
        Private oSquareSpacing As Single = 30.0!
        Private oFilterDistFraction As Single = 0.5!
        Private oDrawGraphics As Boolean = True

        ''' <summary>
        ''' Read back as VisionResult by ResultSelected; ResultCount reports its size.
        ''' </summary>
        Private oResults As New ArrayList
        Private oResultCount As Integer = 0
        Private oResultSelected As Integer = 0

        Private oMaxResults As Integer
        Private oIsComplete As Boolean

        ''' <summary>
        ''' Returns a new empty list on each call, so adding to the returned list does not change
        ''' the tool.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements IVisionTool.RelateiveToolList
            Get
                Return New ArrayList
            End Get
        End Property

        ''' <summary>
        ''' The empty getter returns False, the Boolean default, and the setter discards the value.
        ''' </summary>
        <Description("Automatically Set tool properties."), DefaultValue(False), Category("3. Operation"), Browsable(False)> _
        Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Always Nothing; assignments are ignored.
        ''' </summary>
        Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return Nothing
            End Get
            Set(ByVal value As ResultObject)
            End Set
        End Property

        <Category("3. Operation"), Description("Training Required"), Browsable(False), DefaultValue(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Browsable(False)> _
        Public Property toolShape() As Shape Implements IVisionTool.toolShape
            Get
                Return Shape.Rectangle
            End Get
            Set(ByVal value As Shape)
            End Set
        End Property

        <Category("Identity"), Description("Vision Tool Name"), DefaultValue(0)> _
        Public Property Name() As String Implements IVisionTool.Name
            Get
                Return CalibrationName
            End Get
            Set(ByVal value As String)
                CalibrationName = value
            End Set
        End Property

        <DefaultValue(0), Category("Identity"), Description("Vision Tool Type")> _
        Public ReadOnly Property [Type]() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsAreaCalibration
            End Get
        End Property

        ''' <summary>
        ''' Changing the width moves only the horizontal handle positions: top and bottom stay on
        ''' the centre line, and left and right sit half a width either side. Example: xPos 100 and
        ''' width 40 put left at 80 and right at 120. The setter reads width back after storing
        ''' oWidth, so the new value is the one used.
        ''' </summary>
        <Category("Size"), Description("Width of Tool"), DefaultValue(0)> _
        Public Property width() As Single Implements IVisionTool.width
            Get
                Return oWidth
            End Get
            Set(ByVal value As Single)
                oWidth = value
                oTopHandle.XPos = xPos
                oBottomHandle.XPos = xPos
                oLeftHandle.XPos = xPos - width / 2
                oRightHandle.XPos = xPos + width / 2
            End Set
        End Property

        ''' <summary>
        ''' Changing the height moves only the vertical handle positions: top sits half a height
        ''' above yPos, bottom sits half a height below, and left and right stay on the centre.
        ''' Example: yPos 50 and height 20 put top at 60 and bottom at 40.
        ''' </summary>
        <Description("Height of Tool"), Category("Size"), DefaultValue(0)> _
        Public Property height() As Single Implements IVisionTool.height
            Get
                Return oHeight
            End Get
            Set(ByVal value As Single)
                oHeight = value
                oTopHandle.Ypos = yPos + height / 2
                oBottomHandle.Ypos = yPos - height / 2
                oLeftHandle.Ypos = yPos
                oRightHandle.Ypos = yPos
            End Set
        End Property

        ''' <summary>
        ''' Moving the centre horizontally recomputes all four handle X positions from the current
        ''' width. The handles on an axis are correct only once both the centre and the size for
        ''' that axis have been set, in either order.
        ''' </summary>
        <Description("X Position"), Category("Size"), DefaultValue(0)> _
        Public Property xPos() As Single Implements IVisionTool.xPos
            Get
                Return oXpos
            End Get
            Set(ByVal value As Single)
                oXpos = value
                oTopHandle.XPos = xPos
                oBottomHandle.XPos = xPos
                oLeftHandle.XPos = xPos - width / 2
                oRightHandle.XPos = xPos + width / 2
            End Set
        End Property

        ''' <summary>
        ''' Recomputes all four handle Y positions from the current height, mirroring xPos on the
        ''' vertical axis.
        ''' </summary>
        <Category("Size"), Description("Y Position"), DefaultValue(0)> _
        Public Property yPos() As Single Implements IVisionTool.yPos
            Get
                Return oYpos
            End Get
            Set(ByVal value As Single)
                oYpos = value
                oTopHandle.Ypos = yPos + height / 2
                oBottomHandle.Ypos = yPos - height / 2
                oLeftHandle.Ypos = yPos
                oRightHandle.Ypos = yPos
            End Set
        End Property

        ''' <summary>
        ''' The angle is fixed at 0 and marked read-only for the property grid; the setter discards
        ''' values.
        ''' </summary>
        <Description("Angle"), [ReadOnly](True), DefaultValue(0), Category("Size")> _
        Public Property angle() As Single Implements IVisionTool.angle
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        ''' <summary>
        ''' The relative position and relative angle members all report 0 and discard assignments.
        ''' </summary>
        <Category("Size"), DefaultValue(0), Description("Relative Y Position")> _
        Public Property relYpos() As Single Implements IVisionTool.relYpos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Category("Size"), Description("Relative X Position")> _
        Public Property relXpos() As Single Implements IVisionTool.relXpos
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Description("Relative Angle"), Category("Size")> _
        Public Property relAngle() As Single Implements IVisionTool.relAngle
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        ''' <summary>
        ''' The offset properties have empty getters, so each returns 0, the Single default.
        ''' </summary>
        Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        <Description("Y offset applied to result"), DefaultValue(0), Category("Settings"), Browsable(False)> _
        Public Property yOffset() As Single Implements IVisionTool.yOffset
            Get
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property

        ''' <summary>
        ''' ClearLinks clears this flag; nothing in this class sets it to True.
        ''' </summary>
        <Description("Vision tool has been executed"), Category("Status"), DefaultValue(0)> _
        Public Property isComplete() As Boolean Implements IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property

        <DefaultValue(0), Description("Maximum number of requested results"), Category("Results")> _
        Public Property maxResults() As Integer Implements IVisionTool.maxResults
            Get
                Return oMaxResults
            End Get
            Set(ByVal value As Integer)
                oMaxResults = value
            End Set
        End Property

        ''' <summary>
        ''' Draws the tool rectangle in blue with its corner at the point from VisionToPC and its
        ''' size taken from RectangleVis2PC; both conversions receive the same centre and size. CInt
        ''' rounds each coordinate and size to an integer. No inspection is done, and because there
        ''' is no Return the result is 0; oMode, rMode and isRemote are not read.
        ''' </summary>
        Public Function Doit(ByVal oMode As OperationMode, ByVal rMode As ReturnMode, ByVal isRemote As Boolean) As Integer Implements IVisionTool.Doit
            Dim rect As System.Drawing.Rectangle
            Dim pt As New System.Drawing.PointF
            pt = VisionToPC(xPos, yPos, width, height)
            Dim dHeight, dWidth As Double
            rect = RectangleVis2PC(xPos, yPos, width, height)
            dWidth = rect.Width
            dHeight = rect.Height
            rect = New System.Drawing.Rectangle(CInt(pt.X), CInt(pt.Y), CInt(dWidth), CInt(dHeight))
            eGraphic.DrawRectangle(New System.Drawing.Pen(System.Drawing.Color.Blue), rect)
        End Function

        ''' <summary>
        ''' Only resets the completion flag; returns 0 by default.
        ''' </summary>
        Public Function ClearLinks(ByVal mode As OperationMode) As Integer Implements IVisionTool.ClearLinks
            isComplete = False
        End Function

        Public Function ClearRelTool(ByVal vsTool As IVisionTool) As Integer Implements IVisionTool.ClearRelTool
        End Function

        ''' <summary>
        ''' Draws the tool outline in red, then the four edge handles as squares of getHandleSize(),
        ''' each outlined in red and filled with HandleColor. The brush is created for each call and
        ''' disposed at the end, while the pens are shared system pens. Neither argument changes
        ''' what is drawn.
        ''' </summary>
        Public Function Draw(ByVal oMode As OperationMode, ByVal HandlesOnly As Boolean) As Integer Implements IVisionTool.Draw
            Dim rect As New System.Drawing.Rectangle
            rect = RectangleVis2PC(xPos, yPos, width, height)
            eGraphic.DrawRectangle(System.Drawing.Pens.Red, rect)

            Dim pt As New System.Drawing.PointF
            pt = VisionToPC(oTopHandle.XPos, oTopHandle.Ypos, oTopHandle.Width, oTopHandle.Width)
            Dim hSize As Single = CSng(getHandleSize())
            Dim handleBrush As New System.Drawing.SolidBrush(HandleColor)

            Dim handleRect As New System.Drawing.Rectangle
            ' Each handle square goes through RectangleVis2PC like the tool body, so the handles
            ' use the same vision-to-screen mapping.
            handleRect = RectangleVis2PC(oTopHandle.XPos, oTopHandle.Ypos, hSize, hSize)
            eGraphic.DrawRectangle(System.Drawing.Pens.Red, handleRect)
            eGraphic.FillRectangle(handleBrush, handleRect)

            handleRect = RectangleVis2PC(oLeftHandle.XPos, oLeftHandle.Ypos, hSize, hSize)
            eGraphic.DrawRectangle(System.Drawing.Pens.Red, handleRect)
            eGraphic.FillRectangle(handleBrush, handleRect)

            handleRect = RectangleVis2PC(oRightHandle.XPos, oRightHandle.Ypos, hSize, hSize)
            eGraphic.DrawRectangle(System.Drawing.Pens.Red, handleRect)
            eGraphic.FillRectangle(handleBrush, handleRect)

            handleRect = RectangleVis2PC(oBottomHandle.XPos, oBottomHandle.Ypos, hSize, hSize)
            eGraphic.DrawRectangle(System.Drawing.Pens.Red, handleRect)
            eGraphic.FillRectangle(handleBrush, handleRect)
            handleBrush.Dispose()
        End Function

        Public Function DrawResults(ByVal oMode As OperationMode) As Integer Implements IVisionTool.DrawResults
        End Function

        ''' <summary>
        ''' Always draws in edit mode with full handles.
        ''' </summary>
        Public Function Show() As Integer Implements IVisionTool.Show
            Draw(OperationMode.VsEditMode, False)
        End Function

        ''' <summary>
        ''' Only the Graphics target is taken; Path and camImage are not read.
        ''' </summary>
        Public Function InitTool(ByVal Path As String, ByVal camImage As ObmeRel.CamImage, ByVal GraphicObj As System.Drawing.Graphics) As Integer Implements IVisionTool.InitTool
            eGraphic = GraphicObj
        End Function

        Public Function SaveTool(ByVal path As String) As Integer Implements IVisionTool.SaveTool
        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when the list is empty or the index is out of range,
        ''' because the lookup and cast sit inside the Try.
        ''' </summary>
        Public ReadOnly Property ResultSelected() As VisionResult
            Get
                Try
                    Return CType(oResults(oResultSelected), VisionResult)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        Public ReadOnly Property ResultCount() As Integer
            Get
                Return oResults.Count
            End Get
        End Property

        ''' <summary>
        ''' Accepts only indexes strictly between 0 and the result count; with three results only 1
        ''' and 2 are taken. Any other value, 0 included, leaves the selection unchanged, and the
        ''' selection starts at 0.
        ''' </summary>
        Public Property ResultSelect() As Integer
            Get
                Return oResultSelected
            End Get
            Set(ByVal value As Integer)
                If value < oResults.Count And value > 0 Then
                    oResultSelected = value
                End If
            End Set
        End Property

        <Description("Result Type"), DefaultValue(0), Category("Results")> _
        Public ReadOnly Property ResultType() As VsResultType Implements IVisionTool.ResultType
            Get
                Return VsResultType.NONE
            End Get
        End Property

        <Description("Output result if not found"), Browsable(False), DefaultValue(0), Category("6. Results")> _
        Public ReadOnly Property ResultOnNotFound() As Boolean Implements IVisionTool.ResultOnNotFound
            Get
            End Get
        End Property

        <Category("Settings"), Description("Show Result Graphics"), DefaultValue(0)> _
        Public Property ShowResults() As VsResultType Implements IVisionTool.ShowResults
            Get
                Return VsResultType.NONE
            End Get
            Set(ByVal value As VsResultType)
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleTop() As GHandle Implements IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleBottom() As GHandle Implements IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleLeft() As GHandle Implements IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleRight() As GHandle Implements IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HandleAngle() As GHandleRotate Implements IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property

        Public Function Contains(ByVal Point As System.Drawing.PointF) As Boolean Implements IVisionTool.Contains
            Return vsContains(Point, xPos, yPos, width, height)
        End Function

        ''' <summary>
        ''' Holds nothing to release and returns 0.
        ''' </summary>
        Public Function Dispose() As Integer Implements IVisionTool.Dispose
            Try
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing, so a caller cloning tools gets no copy of this one.
        ''' </summary>
        Public Function Clone() As IVisionTool Implements IVisionTool.Clone
            Return Nothing
        End Function

        Public Function GetToolButtons(ByRef ButtonNames() As String, ByRef IsButtonEnabled() As Boolean, ByRef ButtonColor() As System.Drawing.Color, ByRef ButtonFontColor() As System.Drawing.Color) As Integer Implements IVisionTool.GetToolButtons
        End Function

        Public Function SetToolButton(ByRef Owner As System.Windows.Forms.Form, ByVal ButtonIndex As Integer) As Integer Implements IVisionTool.SetToolButton
        End Function

        ''' <summary>
        ''' Every property name is reported as not found, and Value is left unchanged.
        ''' </summary>
        Public Function PropertyQuery(ByVal Mode As PVCOMM.VisionServer.PropertyAcess, ByVal Name As String, ByRef Value As String) As PVCOMM.VisionServer.ErrorCodes Implements IVisionTool.PropertyQuery
            Return PVCOMM.VisionServer.ErrorCodes.PropertyNotFound
        End Function

        ''' <summary>
        ''' ReDim(0) gives one-slot arrays, so the caller always receives a single result named
        ''' "NONE" at index 0.
        ''' </summary>
        Public Function GetResultList(ByRef ResultNames() As String, ByRef ResultIndex() As Integer) As Integer Implements IVisionTool.GetResultList
            ReDim ResultNames(0)
            ReDim ResultIndex(0)
            ResultNames(0) = "NONE"
            ResultIndex(0) = 0
        End Function

        <DefaultValue(0), Description("Inspect Min Value"), Category("4. Inspection Settings")> _
        Public Property InspectMin() As Single Implements IVisionTool.InspectMin
            Get
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <DefaultValue(0), Category("4. Inspection Settings"), Description("Inspect Max Value")> _
        Public Property InspectMax() As Single Implements IVisionTool.InspectMax
            Get
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        ''' <summary>
        ''' camImage is accepted but not stored; only the graphics target and the current global
        ''' camera number vsCamNum are kept.
        ''' </summary>
        Public Sub New(ByRef camImage As ObmeRel.CamImage, ByRef GraphicObj As System.Drawing.Graphics)
            eGraphic = GraphicObj
            CameraNumber = vsCamNum
        End Sub

        ''' <summary>
        ''' Accepts 1 to 24. Any other value shows a modal error box and sets the camera to 1, so 0
        ''' and 30 both end as camera 1, and an out-of-range assignment from code waits until the
        ''' user closes the box.
        ''' </summary>
        <DefaultValue(0), Category("3. Operation"), Description("Camera Number (1-6)")> _
        Public Property camera() As Integer Implements IVisionTool.camera
            Get
                Return CameraNumber
            End Get
            Set(ByVal value As Integer)
                If value > 0 And value <= 24 Then
                    CameraNumber = value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    CameraNumber = 1
                End If
            End Set
        End Property

        Public Property Threshold() As Integer
            Get
                Return oThreshold
            End Get
            Set(ByVal value As Integer)
                oThreshold = value
            End Set
        End Property

        Public Property DarkSquares() As Boolean
            Get
                Return oDarkSquares
            End Get
            Set(ByVal value As Boolean)
                oDarkSquares = value
            End Set
        End Property

        Public Property MinBlobArea() As Integer
            Get
                Return oMinBlobArea
            End Get
            Set(ByVal value As Integer)
                oMinBlobArea = value
            End Set
        End Property

        Public Property SquareSize() As Single
            Get
                Return oSquareSize
            End Get
            Set(ByVal value As Single)
                oSquareSize = value
            End Set
        End Property

        Public Property SquareSpacing() As Single
            Get
                Return oSquareSpacing
            End Get
            Set(ByVal value As Single)
                oSquareSpacing = value
            End Set
        End Property

        Public Property FilterDistFraction() As Single
            Get
                Return oFilterDistFraction
            End Get
            Set(ByVal value As Single)
                oFilterDistFraction = value
            End Set
        End Property

        Public Property DrawGraphics() As Boolean
            Get
                Return oDrawGraphics
            End Get
            Set(ByVal value As Boolean)
                oDrawGraphics = value
            End Set
        End Property
    End Class
#End Region

#Region "RobotCalibration"
    <Serializable()> _
    Partial Public Class RobotCalibration
        Implements FenmeTix.ObmeRelInterface.IVisionTool

        ''' <summary>
        ''' The same identity and rectangle fields as AreaCalibration; the width and height setters
        ''' below move the tool's edge handles from them.
        ''' </summary>
        Private CalibrationName As String
        Private eGraphic As System.Drawing.Graphics

        ''' <summary>
        ''' Rectangle centre and size, from which the width and height setters place the handles.
        ''' </summary>
        Private oXpos, oYpos, oWidth, oHeight As Single

        Private oMaxResults As Integer
        Private oIsComplete As Boolean

#Region "Robot Calibration"

        <Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements IVisionTool.RelateiveToolList
            Get
                Return New ArrayList
            End Get
        End Property

        ''' <summary>
        ''' The inspection bounds are fixed at 0 and assignments are discarded.
        ''' </summary>
        <DefaultValue(0), Browsable(False), Description("Inspect Min Value"), Category("4. Inspection Settings")> _
        Public Property InspectMin() As Single Implements IVisionTool.InspectMin
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        <Description("Inspect Max Value"), Category("4. Inspection Settings"), DefaultValue(0)> _
        Public Property InspectMax() As Single Implements IVisionTool.InspectMax
            Get
                Return 0
            End Get
            Set(ByVal value As Single)
            End Set
        End Property

        ''' <summary>
        ''' The empty getter returns False, and the setter discards the value.
        ''' </summary>
        <DefaultValue(False), Description("Automatically Set tool properties."), Browsable(False), Category("3. Operation")> _
        Public Property AutoSetTool() As Boolean Implements IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Results() As ResultObject Implements IVisionTool.Results
            Get
                Return Nothing
            End Get
            Set(ByVal value As ResultObject)
            End Set
        End Property

        <Description("Training Required"), Browsable(False), Category("3. Operation"), DefaultValue(0)> _
        Public ReadOnly Property TrainingRequired() As Boolean Implements IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property

        <Browsable(False)> _
        Public Property toolShape() As Shape Implements IVisionTool.toolShape
            Get
                Return Shape.Rectangle
            End Get
            Set(ByVal value As Shape)
            End Set
        End Property

        <Description("Vision Tool Name"), DefaultValue(0), Category("Identity")> _
        Public Property Name() As String Implements IVisionTool.Name
            Get
                Return CalibrationName
            End Get
            Set(ByVal value As String)
                CalibrationName = value
            End Set
        End Property

        ''' <summary>
        ''' Reports VsRobotCalibration, which separates this tool from the area calibration tool's
        ''' VsAreaCalibration.
        ''' </summary>
        <Category("Identity"), Description("Vision Tool Type"), DefaultValue(0)> _
        Public ReadOnly Property [Type]() As ToolType Implements IVisionTool.Type
            Get
                Return ToolType.VsRobotCalibration
            End Get
        End Property

        ''' <summary>
        ''' Uses the same horizontal handle placement as AreaCalibration.width: xPos 10 and width 8
        ''' put left at 6 and right at 14, with top and bottom at 10.
        ''' </summary>
        <Category("Size"), DefaultValue(0), Description("Width of Tool")> _
        Public Property width() As Single Implements IVisionTool.width
            Get
                Return oWidth
            End Get
            Set(ByVal value As Single)
                oWidth = value
                oTopHandle.XPos = xPos
                oBottomHandle.XPos = xPos
                oLeftHandle.XPos = xPos - width / 2
                oRightHandle.XPos = xPos + width / 2
            End Set
        End Property

        ''' <summary>
        ''' Uses the same vertical placement as AreaCalibration.height: yPos 0 and height 6 put top
        ''' at 3 and bottom at -3, with left and right at 0.
        ''' </summary>
        <Category("Size"), Description("Height of Tool"), DefaultValue(0)> _
        Public Property height() As Single Implements IVisionTool.height
            Get
                Return oHeight
            End Get
            Set(ByVal value As Single)
                oHeight = value
                oTopHandle.Ypos = yPos + height / 2
                oBottomHandle.Ypos = yPos - height / 2
                oLeftHandle.Ypos = yPos
                oRightHandle.Ypos = yPos
            End Set
        End Property

#End Region

    End Class
#End Region

End Class
