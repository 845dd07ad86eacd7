' Reads barcodes from a camera image and places a fixed frame tool relative to another vision
' tool. BarcodeRead copies its option flags onto the barcode reader object in SetToolProperties.
' PerformOperation maps the tool's screen rectangle to image pixels and reads that region into a
' byte buffer. It then transposes the buffer into an (x, y) array, turns it into an 8-bit
' grayscale bitmap through CreateBitmap, and hands the bitmap to the reader, returning how many
' codes were found. The buffers and the last region size persist between runs, so the buffers are
' reallocated only when that size changes. FixedFrame keeps its placement in index-addressed
' arrays laid out like eAsize, converts between world and relative coordinates whenever a
' reference tool is set, and refreshes its drag handles after every placement change.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.XML.XPath
Imports System.Windows.Forms

Partial Public Class Vs

#Region "Barcode Tool"
    Partial Public Class BarcodeRead
        Implements ObmeRelInterface.IVisionTool

#Region "Variables"
        ''' <summary>
        ''' Names the Boolean operation options; the position of each member is its index, so
        ''' inserting a member shifts every later one.
        ''' </summary>
        Public Enum bOperate
            oMedianFilter
            oUseOversampling
            oLeftToRight
            oTopToBottom
            oRightToLeft
            oBottomToTop
            oConvertUPC_E_To_EAN_13
            oAllowDuplicates
            oNumericBarcode
            oShowCheckDigits
            oIncludeTypeInResults
            oShowResultsOnScreen
        End Enum
        ''' <summary>
        ''' Only Code39 is numbered explicitly; the rest count up by one from 0, so Code93 is 19 and
        ''' a member inserted in the middle renumbers everything after it.
        ''' </summary>
        Public Enum CodeTypes
            Code39 = 0
            Code39Extended
            Code128
            Code128Short
            Code25Interleaved
            Code25NonInterleaved
            Codebar
            EAN_8
            EAN_13
            UPC_E
            UPC_A
            PDF_417
            PDF_417Micro
            DATA_MATRIX
            DATABAR
            PATCH_CODES
            CODE39Checksum
            Code39StartStop
            Code25Checksum
            Code93
        End Enum
        Public Enum sOperate
            ResultCodeValue
            ResultCodeType
            ResultDirection
        End Enum
        ''' <summary>
        ''' Member positions give the indexes 0 to 2.
        ''' </summary>
        Public Enum ResultIndex
            iCodeType
            iDirection
            iPage
        End Enum
        ''' <summary>
        ''' Indexes into the inspection value array: oInsMin is 0, oInsMax 1 and oInsActual 2, the
        ''' same slots FixedFrame's InspectMin and InspectMax use.
        ''' </summary>
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Public Enum iInspect
            oInsType
            oInsLabelType
            oInsStt
        End Enum
        ''' <summary>
        ''' Slot layout of the placement array: 0 and 1 are world X and Y, 2 and 3 width and height,
        ''' 4 angle, 5 to 7 relative X, Y and angle, and 8 to 10 the result offsets, exactly as
        ''' FixedFrame's properties index sSize.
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
        ''' Numbering runs 0 to 10 and then jumps to the explicit values 12, 19 and 20, leaving 11
        ''' and 13 to 18 unnamed; an array indexed by these members needs at least 21 elements.
        ''' </summary>
        Public Enum iOperate
            oCamera
            oNoiseReduction
            oLineJump
            oSkewTolerance
            oSkewLineJump
            oQuiteZone
            oColorProcLevel
            oMinSpaceWidth
            oGammaCorrection
            oMinLength
            oMaxLength
            oResultOnNotFound = 12
            oShowResults = 19
            oMaxResults = 20
        End Enum

        Public Enum oVisionTools
            oRelTool
        End Enum

        ''' <summary>
        ''' Rebuilt by CreateBitmap on every scan and disposed at the end of PerformOperation, so it
        ''' holds no usable image between runs.
        ''' </summary>
        <NonSerialized()> Private hBitmap As Bitmap
        ''' <summary>
        ''' Holds the lock data only while CreateBitmap writes pixels; it is cleared afterwards.
        ''' </summary>
        <NonSerialized()> Private bmd As BitmapData
        <NonSerialized()> Private MonoPalette As ColorPalette
        ''' <summary>
        ''' Indexed (x, y), the transpose of the row-major read buffer, because CreateBitmap takes
        ''' width from dimension 0 and height from dimension 1.
        ''' </summary>
        <NonSerialized()> Private bBarCodeImage(,) As Byte
        ''' <summary>
        ''' Row-major pixel buffer filled by the camera read; pixel (x, y) sits at y * width + x.
        ''' </summary>
        <NonSerialized()> Private bBuffer() As Byte
        ''' <summary>
        ''' Width and height of the previous scan region; PerformOperation compares against them to
        ''' skip reallocating the buffers when the size has not changed.
        ''' </summary>
        <NonSerialized()> Private bcwidth As Int32
        <NonSerialized()> Private bcheight As Int32

        ''' <summary>
        ''' Appears in every log line so failures can be traced to a particular tool instance.
        ''' </summary>
        Private ToolName As String

#End Region

#Region "Public Properties"

#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Puts the four edge handles at the midpoints of the tool's sides and the rotation handle
        ''' at one corner, all computed from the centre without applying the angle. Example: centre
        ''' (100, 50), width 40, height 20 gives top (100, 60), bottom (100, 40), left (80, 50),
        ''' right (120, 50) and angle handle (80, 40).
        ''' </summary>
        Private Sub setToolHandles()
            oTopHandle.XPos = xPos
            oTopHandle.Ypos = yPos + (height / 2)

            oBottomHandle.XPos = xPos
            oBottomHandle.Ypos = yPos - (height / 2)

            oLeftHandle.XPos = xPos - (width / 2)
            oLeftHandle.Ypos = yPos

            oRightHandle.XPos = xPos + (width / 2)
            oRightHandle.Ypos = yPos

            oAngleHandle.XPos = xPos - (width / 2)
            oAngleHandle.YPos = yPos - (height / 2)

        End Sub

        ''' <summary>
        ''' Sets the actual inspection slot (index 2 of sIns) to zero; any error is shown in a modal
        ''' message box instead of being logged.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            Try
                'For calculating inspection reults
                sIns(sInspect.oInsActual) = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub SetToolGraphics(ByVal oMode As ObmeRelInterface.OperationMode, ByVal Index As Integer)
        End Sub

        ''' <summary>
        ''' Copies the tool's settings onto the barcode reader before a scan. An exception is logged
        ''' and swallowed, so every setting applied before the failing one stays in effect.
        ''' </summary>
        Private Sub SetToolProperties()
            Try
                barcode.ReadCodabar = Codabar
                barcode.ReadCode128 = Code128
                barcode.ReadCode25 = Code25Interleaved
                barcode.ReadCode25ni = Code25NonInterleaved
                barcode.ReadCode39 = Code39
                barcode.ReadDatabar = Databar
                barcode.ReadDataMatrix = DataMatrix
                barcode.ReadEAN13 = EAN_13
                barcode.ReadEAN8 = EAN_8
                barcode.ReadMicroPDF417 = PDF_417_Micro
                barcode.ReadNumeric = NumericBarcode
                barcode.ReadPatchCodes = PatchCodes
                barcode.ReadPDF417 = PDF_417
                barcode.ReadShortCode128 = Code128Short
                barcode.ReadUPCA = UPC_A
                barcode.ReadUPCE = UPC_E
                barcode.NoiseReduction = NoiseReduction
                barcode.LineJump = LineJump
                barcode.SkewTolerance = SkewTolerance
                barcode.SkewLineJump = SkewLineJump
                barcode.QuietZoneSize = QuiteZone
                barcode.ColorProcessingLevel = ProcessLevel
                barcode.MinSpaceBarWidth = MinSpaceWidth
                barcode.GammaCorrection = GammaCorrection
                barcode.MedianFilter = MedianFilter
                barcode.UseOverSampling = UseOversampling
                barcode.AllowDuplicateValues = AllowDuplicates
                barcode.ShowCheckDigit = ShowCheckDigits
                barcode.ReadNumeric = NumericBarcode
                barcode.ConvertUPCEToEAN13 = Convert_UPCE_TO_EAN13

                ' Code 93 has no direct property here, so it is switched on or off by loading an
                ' XML setting fragment.
                If Code93 = True Then
                    barcode.LoadXMLSettings("<ReadCode93>1</ReadCode93>")
                Else
                    barcode.LoadXMLSettings("<ReadCode93>0</ReadCode93>")
                End If


                ' Builds a bitmask of scan directions: left-to-right 1, top-to-bottom 2,
                ' right-to-left 4 and bottom-to-top 8. Example: left-to-right plus right-to-left
                ' gives 1 + 4 = 5; with no direction selected the mask is 0.
                Dim ScanDirection As Integer
                ScanDirection = 0
                If Left_To_Right Then ScanDirection += 1
                If Top_To_Bottom Then ScanDirection += 2
                If Right_To_Left Then ScanDirection += 4
                If Bottom_To_Top Then ScanDirection += 8
                barcode.ScanDirection = ScanDirection

                ' These XML settings are applied on every call after the option flags, so they
                ' always override whatever the reader held before.
                barcode.LoadXMLSettings("<SkewSpeed>1</SkewSpeed>")
                barcode.LoadXMLSettings("<UseRunCache>0</UseRuncache>")

            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.SetToolProperties: " & ToolName & " " & ex.Message & " " & ex.Source)
            End Try
        End Sub

        ''' <summary>
        ''' Runs one scan and returns the reader's result count, -1 when the camera read fails, or 0
        ''' when scanning throws. Errors in setup, coordinate conversion, buffer work or bitmap
        ''' creation are logged and rethrown to the caller. Scan errors are logged and reported as
        ''' zero results.
        ''' </summary>
        Private Function PerformOperation(ByVal Prompt As Boolean, ByVal index As Integer) As Integer
            Dim xcnt, ycnt, TrWidth, TrHeight As Int32
            Dim iResults As Int32 = 0
            Dim strFile As String
            Dim vsImgRec As ObmeRel.vbVsImRect
            Dim vstrec As ObmeRel.vbVsToolRect
            Dim vstrecb As ObmeRel.vbVsToolRect


            Try
                ' These three reader options are forced on every run, whatever SetToolProperties
                ' set earlier.
                barcode.DatabarOptions = 255
                barcode.MultipleRead = True
                barcode.PageNo = 1
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.PerformOperation1: " & ToolName & " " & ex.Message & " " & ex.Source)
                Throw ex
            End Try

            vstrec = New ObmeRel.vbVsToolRect
            vstrecb = New ObmeRel.vbVsToolRect
            vsImgRec = New ObmeRel.vbVsImRect

            Try
                ' A two-element centre array: index 0 holds X and index 1 holds Y.
                vstrec.dCenter = New Double(1) {}
                vstrecb.dCenter = New Double(1) {}
                vstrecb.dWidth = width
                vstrecb.dHeight = height
                vstrecb.dCenter(0) = xPos
                vstrecb.dCenter(1) = yPos
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.VsToolRec allocation: " & ToolName & " " & ex.Message & " " & ex.Source)
                Throw ex
            End Try

            Try
                ' Converts the tool rectangle from screen coordinates to an integer pixel
                ' rectangle in the camera image.
                vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.VScreen2Img, vstrecb, vsImgRec)
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.ConvertRectangle: " & ToolName & " " & ex.Message & " " & ex.Source)
                Logging.LogFile.WriteLine("BarcodeRead.ConvertRectangle: TrWidth: " & vstrecb.dWidth & " Trheight: " & vstrecb.dHeight & " Center: " & vstrecb.dCenter(0) & "," & vstrecb.dCenter(1))
                Throw ex
            End Try

            TrWidth = vsImgRec.iWidth
            TrHeight = vsImgRec.iHeight
            ' Clips the region horizontally to the frame. Example: frame width 640, iX 600 and
            ' width 100 give TrWidth 40. iX -20 and width 100 give TrWidth 80 starting at column
            ' 0.
            If TrWidth + vsImgRec.iX > vsFrameWidth Then TrWidth = vsFrameWidth - vsImgRec.iX
            If vsImgRec.iX < 0 Then
                TrWidth = TrWidth + vsImgRec.iX
                vsImgRec.iX = 0
            End If

            Try
                ' Compares against the previous run's size, which is updated only further down, so
                ' this check and the one before the copy both see the old size. ReDim takes an
                ' upper bound, so the buffer gets TrWidth * TrHeight + 1 elements.
                If TrWidth <> bcwidth Or TrHeight <> bcheight Then
                    ReDim bBuffer(TrWidth * TrHeight)
                End If
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.bBuffer Allocation: " & ToolName & " " & ex.Message & " " & ex.Source)
                Logging.LogFile.WriteLine("BarcodeRead.bBuffer Allocation: width: " & TrWidth & " height:" & TrHeight)
                Throw ex
            End Try

            Try
                ' Centres the read rectangle on pixel centres. Example: iX 10 and TrWidth 40 give
                ' 10 + 20 - 0.5 = 29.5, midway between columns 10 and 49, the first and last
                ' columns of the region.
                vstrec.dCenter(0) = vsImgRec.iX + TrWidth / 2 - 0.5
                vstrec.dCenter(1) = vsImgRec.iY + TrHeight / 2 - 0.5
                vstrec.dAngle = 0
                vstrec.dWidth = TrWidth
                vstrec.dHeight = TrHeight

                ' Colour and monochrome cameras use different read calls, and both report success
                ' with 0.
                If IsCameraColor(vsCamI) Then
                    ' A failed read on either camera type is written to the console and returned as
                    ' a failure, so nothing is scanned.
                    If vsCamI.ReadColorRect(vsCamI.oCamImage, vstrec, 1, bBuffer) = 0 Then
                    Else
                        System.Console.WriteLine("ReadRect failed")
                        Return -1
                    End If

                Else
                    If vsCamI.ReadRect(vstrec, 1, bBuffer) <> 0 Then
                        System.Console.WriteLine("ReadRect failed")
                        Return -1

                    End If
                End If
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.Compute VsReadRect: " & ToolName & " " & ex.Message & " " & ex.Source)
                Logging.LogFile.WriteLine("BarcodeRead.Compute VsReadRect: width: " & TrWidth & " height:" & TrHeight)
                Throw ex
            End Try

            Try
                ' Updating the cached size here, after the buffer check above, lets both
                ' allocations follow the same size change. The ReDim bounds are upper bounds, so
                ' the array is bcwidth + 1 by bcheight + 1, and that sets the bitmap size in
                ' CreateBitmap.
                If TrWidth <> bcwidth Or TrHeight <> bcheight Then
                    bcwidth = TrWidth
                    bcheight = TrHeight
                    ReDim bBarCodeImage(bcwidth, bcheight)

                End If

                ' Transposes the row-major buffer into the (x, y) array. Example: with TrWidth 40,
                ' pixel (3, 2) comes from bBuffer(2 * 40 + 3) = bBuffer(83).
                For ycnt = 0 To TrHeight - 1
                    For xcnt = 0 To TrWidth - 1
                        bBarCodeImage(xcnt, ycnt) = bBuffer(ycnt * TrWidth + xcnt)
                    Next
                Next
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.bBarcodeImage build: " & ToolName & " " & ex.Message & " " & ex.Source)
                Throw ex
            End Try

            Try
                CreateBitmap(bBarCodeImage)
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.CreateBitMap(bBarCodeImage): " & ToolName & " " & ex.Message & " " & ex.Source)
                Throw ex
            End Try

            'Now call ScanBarcodeFromBitmap
            Try
                ' Passes the grayscale bitmap to the reader; the return value is the number of
                ' codes read, and a negative value signals a failed decode.
                iResults = barcode.ScanBarCodeFromBitmap(hBitmap)
                If iResults = 1 AndAlso barcode.GetBarString(1).Length = 0 Then iResults = 0 'hack to set 0 records if software return success but zero length

                ' On a negative result the scanned image is saved as lastbarcode followed by the
                ' index in the application folder, overwriting the previous file for the same
                ' index.
                If iResults < 0 Then
                    strFile = AppDir & "\lastbarcode" & index & ".bmp"
                    hBitmap.Save(strFile)
                    Console.WriteLine("invalid barcodes")
                End If
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.ScanBarCodeFromBitmap(hBitmap): " & ToolName & " " & ex.Message & " " & ex.Source)
                iResults = 0
            End Try


            Try
                'reset image and tool rectangles 
                vstrec = Nothing
                ' The bitmap is disposed here on every run, so callers must not use it after this
                ' method returns; the next CreateBitmap makes a new one. GC.Collect then forces a
                ' full collection on each scan.
                vstrecb = Nothing
                vsImgRec = Nothing
                'dispose of the bitmap and collect garbage
                hBitmap.Dispose()
                GC.Collect()
            Catch ex As Exception
                Logging.LogFile.WriteLine("BarcodeRead.Cleanup " & ToolName & " " & ex.Message & " " & ex.Source)
            End Try


            Return iResults
        End Function

        ''' <summary>
        ''' Replaces the stored result with this string plus a carriage return and line feed,
        ''' instead of adding to earlier text.
        ''' </summary>
        Public Sub WriteResult(ByVal Result As String)
            tmpResult = Result & chr(13) & chr(10)
        End Sub

        ''' <summary>
        ''' Builds an 8-bit indexed bitmap the size of the array's two dimensions and writes each
        ''' byte as one pixel's palette index. It then installs a grayscale palette so that index n
        ''' is drawn as gray level n.
        ''' </summary>
        Private Sub CreateBitmap(ByVal pixels(,) As Byte)
            Dim cntrX As Int32
            Dim cntrY As Int32
            Dim i As Int32
            Dim bvalue As Byte
            Dim Offset1 As Int32


            hBitmap = New Bitmap(pixels.GetLength(0), pixels.GetLength(1), PixelFormat.Format8bppIndexed)


            ' Lock the bitmap's bits.
            bmd = hBitmap.LockBits(New Rectangle(0, 0, pixels.GetLength(0), pixels.GetLength(1)), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
            For cntrY = 0 To bmd.Height - 1
                ' Rows start at multiples of Stride, not Width, because GDI+ pads each row of a
                ' locked bitmap to a multiple of four bytes.
                Offset1 = bmd.Stride * cntrY
                For cntrX = 0 To bmd.Width - 1
                    ' Write to the temporary buffer that is provided by LockBits.
                    ' Copy the pixels from the source image in this loop
                    bvalue = pixels(cntrX, cntrY)
                    ' Example: a width of 41 gives a stride of 44, so pixel (3, 2) is written at
                    ' offset 2 * 44 + 3 = 91 from Scan0.
                    Marshal.WriteByte(bmd.Scan0, Offset1 + cntrX, bvalue)

                Next
            Next
            ' The bits must be unlocked before the palette is changed or the bitmap is used
            ' elsewhere.
            hBitmap.UnlockBits(bmd)
            ' Update the image.
            MonoPalette = hBitmap.Palette

            ' Set up the System palette so that Windows can render the image
            ' correctly. Here we're using a monochrome palette
            For i = 0 To MonoPalette.Entries.Length - 1
                ' An 8-bit indexed palette has 256 entries, so i runs 0 to 255, which stays within
                ' the 0 to 255 range Color.FromArgb accepts.
                MonoPalette.Entries(i) = Color.FromArgb(i, i, i)
            Next

            ' The Palette getter returns a copy, so the edited palette only takes effect when it
            ' is assigned back.
            hBitmap.Palette = MonoPalette
            ' Sets the bitmap's recorded resolution to 200 dots per inch horizontally and
            ' vertically; the pixel data stays the same.
            hBitmap.SetResolution(200, 200)

            bmd = Nothing
        End Sub

#End Region

    End Class
#End Region 'Barcode Tool

#Region "Class Fixed Frame"
    <Serializable()> _
    Partial Public Class FixedFrame
        Implements ObmeRelInterface.IVisionTool

        <NonSerialized()> Private trec As ObmeRel.vbVsToolRect
        <NonSerialized()> Private eGraphic As Graphics

        ''' <summary>
        ''' NonSerialized, so after deserialization the handles are Nothing until they are created
        ''' again; the handle properties below may then return Nothing.
        ''' </summary>
        <NonSerialized()> Private oTopHandle As GHandle
        <NonSerialized()> Private oLeftHandle As GHandle
        <NonSerialized()> Private oRightHandle As GHandle
        <NonSerialized()> Private oBottomHandle As GHandle
        <NonSerialized()> Private oAngleHandle As GHandleRotate

        ''' <summary>
        ''' These status fields are not serialized and return to False or 0 when the tool is loaded.
        ''' </summary>
        <NonSerialized()> Private oIsComplete As Boolean
        <NonSerialized()> Private oIsDrawComplete As Boolean
        <NonSerialized()> Private oLastResult As Integer

        Private oResult As Vs.ResultObject
        Private ObjectName As String
        ' Object Size Variables    
        Private sSize() As Single
        Private sIns() As Single
        Private iIns() As Integer
        Private sOpr() As Single
        Private iOpr() As Integer
        ''' <summary>
        ''' When set, the world position and angle are derived from this reference tool and the
        ''' relative values in sSize(5) to sSize(7).
        ''' </summary>
        Public oRelTool As ObmeRelInterface.IVisionTool
        Private oVt() As ObmeRelInterface.IVisionTool

#Region "Public Properties"
        ''' <summary>
        ''' Always reports a rectangle; assigning a shape has no effect.
        ''' </summary>
        <System.ComponentModel.Description("Tool Shape"), System.ComponentModel.Browsable(False)> Public Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.Rectangle
            End Get
            Set(ByVal value As ObmeRelInterface.Shape)
            End Set
        End Property

#End Region ' Public Properties

#Region "Diagnostics"
        <System.ComponentModel.CategoryAttribute("Status"), System.ComponentModel.DefaultValueAttribute(0), System.ComponentModel.Description("Vision tool has been executed"), System.ComponentModel.Browsable(False)> Public Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal value As Boolean)
                oIsComplete = value
            End Set
        End Property
#End Region ' Diagnostics
#Region "Private Members"
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleTop() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return oTopHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleBottom() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return oBottomHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleLeft() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return oLeftHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleRight() As Vs.GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return oRightHandle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property HandleAngle() As Vs.GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return oAngleHandle
            End Get
        End Property


#End Region

#Region "Result Property"
        <System.ComponentModel.Browsable(False)> Public Property Results() As Vs.ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal value As Vs.ResultObject)
                oResult = value
            End Set
        End Property

#End Region ' Result Property

#Region "Object Name & Size"
        <System.ComponentModel.Description("Vision Tool Name"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("1. Identity")> Public Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return ObjectName
            End Get
            Set(ByVal value As String)
                ObjectName = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("Vision Tool Type"), System.ComponentModel.Category("1. Identity")> Public ReadOnly Property [Type]() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsFixedFrame
            End Get
        End Property

        ''' <summary>
        ''' Changing width or height moves the edge handles, so setToolHandles runs after every
        ''' assignment.
        ''' </summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Width of Tool"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("2. Placement / Size")> Public Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return sSize(2)
            End Get
            Set(ByVal value As Single)
                sSize(2) = value
                setToolHandles()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Height of Tool")> Public Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return sSize(3)
            End Get
            Set(ByVal value As Single)
                sSize(3) = value
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' With a reference tool, reading X recomputes the world point from the stored relative
        ''' coordinates and caches both X and Y, so reading xPos also refreshes the stored Y.
        ''' Without one it returns the stored X.
        ''' </summary>
        <System.ComponentModel.Description("X Position"), System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0)> Public Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                If oRelTool IsNot Nothing Then
                    Dim tmpPoint As New PointF
                    tmpPoint = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))
                    sSize(0) = tmpPoint.X
                    sSize(1) = tmpPoint.Y
                    Return tmpPoint.X
                End If
                Return sSize(0)
            End Get
            Set(ByVal value As Single)
                ' Stores the new X, then recomputes the relative position from it and the
                ' currently stored Y. Setting xPos and then yPos therefore makes the second call
                ' use the new X.
                sSize(0) = value
                Dim tmpPoint As New PointF
                tmpPoint = vsGetRelativePosition(oRelTool, sSize(0), sSize(1))
                sSize(5) = tmpPoint.X
                sSize(6) = tmpPoint.Y
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Mirrors xPos: with a reference tool both world coordinates are refreshed, and Y is
        ''' returned.
        ''' </summary>
        <System.ComponentModel.Description("Y Position"), System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.DefaultValue(0)> Public Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                If oRelTool IsNot Nothing Then
                    Dim tmpPoint As New PointF
                    tmpPoint = vsGetWorldPosition(oRelTool, sSize(5), sSize(6))
                    sSize(1) = tmpPoint.Y
                    sSize(0) = tmpPoint.X
                    Return tmpPoint.Y
                End If
                Return sSize(1)
            End Get
            Set(ByVal value As Single)
                sSize(1) = value
                Dim tmpPoint As New PointF
                tmpPoint = vsGetRelativePosition(oRelTool, sSize(0), sSize(1))
                sSize(5) = tmpPoint.X
                sSize(6) = tmpPoint.Y
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' The getter returns 0 whenever there is no reference tool, whatever is stored. The setter
        ''' also forces the stored value to 0 in that case.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.Description("Relative Y Position")> Public Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(6)
            End Get
            Set(ByVal value As Single)
                If oRelTool Is Nothing Then
                    sSize(6) = 0
                Else
                    sSize(6) = value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Stores the value with or without a reference tool, but the getter reports 0 while no
        ''' reference tool is set.
        ''' </summary>
        <System.ComponentModel.Description("Relative X Position"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("2. Placement / Size")> Public Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(5)
            End Get
            Set(ByVal value As Single)
                If oRelTool Is Nothing Then
                    sSize(5) = value
                Else
                    sSize(5) = value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' Like relXpos: always stored, but read back as 0 without a reference tool.
        ''' </summary>
        <System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.Description("Relative Angle"), System.ComponentModel.DefaultValue(0)> Public Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                If oRelTool Is Nothing Then
                    Return 0
                End If
                Return sSize(7)
            End Get
            Set(ByVal value As Single)
                If oRelTool Is Nothing Then
                    sSize(7) = value
                Else
                    sSize(7) = value
                End If
                setToolHandles()
            End Set
        End Property

        ''' <summary>
        ''' With a reference tool, the world angle is recomputed from the stored relative angle and
        ''' cached in sSize(4). Setting the angle also derives and stores the matching relative
        ''' angle.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("2. Placement / Size"), System.ComponentModel.Description("Angle")> Public Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                If oRelTool IsNot Nothing Then
                    sSize(4) = vsGetTotalAngle(oRelTool, sSize(7))
                End If
                Return sSize(4)
            End Get
            Set(ByVal value As Single)
                If oRelTool IsNot Nothing Then
                    sSize(7) = vsGetRelativeAngle(oRelTool, value)
                End If
                sSize(4) = value
                setToolHandles()
            End Set
        End Property

#End Region 'Object Name & Size

#Region "Operation"
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("Automatically Set tool properties."), System.ComponentModel.Browsable(False)> Public Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Accepts 1 to 24. Any other value shows an error box and falls back to camera 1, so 0 and
        ''' 25 both end up as 1.
        ''' </summary>
        <System.ComponentModel.Category("3. Operation"), System.ComponentModel.Description("Camera Number (1-6)"), System.ComponentModel.DefaultValue(0)> Public Property camera() As Integer Implements ObmeRelInterface.IVisionTool.camera
            Get
                Return iOpr(0)
            End Get
            Set(ByVal value As Integer)
                If value > 0 And value <= 24 Then
                    iOpr(0) = value
                Else
                    MessageBox.Show("Camera range is (1-" & (24).ToString() & ").", "Invalid camera number", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    iOpr(0) = 1
                End If
            End Set
        End Property

        ''' <summary>
        ''' A fixed frame never needs training, so this is always False.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("3. Operation"), System.ComponentModel.Description("Training Required"), System.ComponentModel.Browsable(False)> Public ReadOnly Property TrainingRequired() As Boolean Implements ObmeRelInterface.IVisionTool.TrainingRequired
            Get
                Return False
            End Get
        End Property
#End Region

#Region "Inspection Settings"
        ''' <summary>
        ''' The minimum and maximum use slots 0 and 1, matching oInsMin and oInsMax.
        ''' </summary>
        <System.ComponentModel.Description("Inspect Min Value"), System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.DefaultValue(0)> Public Property InspectMin() As Single Implements ObmeRelInterface.IVisionTool.InspectMin
            Get
                Return sIns(0)
            End Get
            Set(ByVal value As Single)
                sIns(0) = value
            End Set
        End Property

        <System.ComponentModel.Category("4. Inspection Settings"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("Inspect Max Value")> Public Property InspectMax() As Single Implements ObmeRelInterface.IVisionTool.InspectMax
            Get
                Return sIns(1)
            End Get
            Set(ByVal value As Single)
                sIns(1) = value
            End Set
        End Property
#End Region

#Region "Results Settings"
        ''' <summary>
        ''' Stored as an integer in operation slot 7 and converted to and from the enum on each
        ''' access.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("Show Result Graphics")> Public Property ShowResults() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ShowResults
            Get
                Return CType(iOpr(7), ObmeRelInterface.VsResultType)
            End Get
            Set(ByVal value As ObmeRelInterface.VsResultType)
                iOpr(7) = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' The three result offsets occupy sSize slots 8 to 10, matching oXoffset, oYoffset and
        ''' oAngleOffset.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("X offset applied to result")> Public Property xOffset() As Single Implements ObmeRelInterface.IVisionTool.xOffset
            Get
                Return sSize(8)
            End Get
            Set(ByVal value As Single)
                sSize(8) = value
            End Set
        End Property

        <System.ComponentModel.Description("Y offset applied to result"), System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("5. Results Settings")> Public Property yOffset() As Single Implements ObmeRelInterface.IVisionTool.yOffset
            Get
                Return sSize(9)
            End Get
            Set(ByVal value As Single)
                sSize(9) = value
            End Set
        End Property

        <System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False), System.ComponentModel.Description("Angle offset applied to result")> Public Property AngleOffset() As Single Implements ObmeRelInterface.IVisionTool.AngleOffset
            Get
                Return sSize(10)
            End Get
            Set(ByVal value As Single)
                sSize(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored in operation slot 8.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False), System.ComponentModel.Category("5. Results Settings"), System.ComponentModel.Description("Maximum number of requested results")> Public Property maxResults() As Integer Implements ObmeRelInterface.IVisionTool.maxResults
            Get
                Return iOpr(8)
            End Get
            Set(ByVal value As Integer)
                iOpr(8) = value
            End Set
        End Property
#End Region

#Region "Results"
        ''' <summary>
        ''' Always reports a frame result.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("Result Type"), System.ComponentModel.Category("6. Results"), System.ComponentModel.Browsable(False)> Public ReadOnly Property ResultType() As ObmeRelInterface.VsResultType Implements ObmeRelInterface.IVisionTool.ResultType
            Get
                Return ObmeRelInterface.VsResultType.FRAME
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Description("Output result if not found"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("6. Results")> Public ReadOnly Property ResultOnNotFound() As Boolean Implements ObmeRelInterface.IVisionTool.ResultOnNotFound
            Get
            End Get
        End Property
#End Region

#Region "IVisionTools Property"

        ''' <summary>
        ''' Builds a new list on each call holding the reference tool, or an empty list when there
        ''' is none; changing the returned list does not change oRelTool.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property RelateiveToolList() As System.Collections.ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim toolList As New System.Collections.ArrayList
                If oRelTool IsNot Nothing Then
                    toolList.Add(oRelTool)
                End If
                Return toolList
            End Get
        End Property
#End Region

    End Class
#End Region
End Class
