/*
 * Wraps a native camera image: it creates the image in a vision environment, acquires frames into
 * it, maps points and rects between pixels and calibrated mm, reads, writes, fills and draws
 * pixels, and turns result flags into text. The handle is held both as a pointer for native calls
 * and as the Int64 oCamImage that callers pass around; colour plane handles are exposed the same
 * way, and the *Color* methods accept any of them. Acquire and LiveAcquire keep the raw flags and
 * return 0 or -1. Nested types hold the auto-threshold tool and an Inq/Set copy of the camera
 * settings and calibration.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public partial class CamImage : IDisposable
    {

        // CamImage object
        private unsafe void* _oCamImage;
        /// <summary>
        /// Same handle as _oCamImage, held as a number. ReadPoint, WritePoint, ReadRect, WriteRect
        /// and DrawRectangle go through this one.
        /// </summary>
        public Int64 oCamImage;
        /// <summary>
        /// Colour plane handles taken from the native image at creation, for use with the *Color*
        /// methods.
        /// </summary>
        public Int64 oRedImage;
        public Int64 oGreenImage;
        public Int64 oBlueImage;

        public ResultFlags iResultFlags;
        /// <summary>
        /// Flags are bitwise. Acquire and LiveAcquire count only the low 16 bits as failure, so
        /// ACQUIRE_CLIPPED or ACQUIRE_LIVE_RUNNING alone still returns 0.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0,
            ACQUIRE_LIVE_RUNNING = 0x100000,
            ACQUIRE_CLIPPED = 0x080000,
            ACQUIRE_NEVER_ACQUIRED = 0x040000,
            ACQUIRE_REALLOCATION = 0x020000,
            ACQUIRE_NO_CAMERA = 0x008000,
            ACQUIRE_IPORT_STRUCT_INVALID = 0x004000,
            ACQUIRE_TRIGGER_WHILE_ACTIVE = 0x002000,
            ACQUIRE_INVALID_INPUT_CHANNELS = 0x001000,
            ACQUIRE_INCOMPATIBLE_CAM_IMAGES = 0x000800,
            ACQUIRE_ALLOCATION_FAILED = 0x000400,
            ACQUIRE_WAIT_FOR_LIVE = 0x000200,
            ACQUIRE_INVALID_VISION_OBJECT = 0x000100,
            ACQUIRE_NOT_ASYNC_TRIGGER = 0x000080,
            ACQUIRE_TIMED_OUT = 0x000040,
            ACQUIRE_INVALID_WAIT = 0x000010,
            ACQUIRE_INVALID_ACQ_OBJECT = 0x000008,
            ACQUIRE_STOP_LIVE_FAILED = 0x000004,
            ACQUIRE_DEVICE_NOT_SUPPORTED = 0x000002,
            ACQUIRE_INVALID_CAM_IMAGE = 0x000001,
        }

        /// <summary>
        /// Many aliases map to ACQUIRE_WAIT_COMPLETE (3), including names such as vsAcqNoWait and
        /// NO_WAIT_TILL_DONE, so an alias's name does not tell its value.
        /// </summary>
        public enum Wait
        {
            ACQUIRE_WAIT_END_OF_LOCKOUT = 4,
            ACQUIRE_WAIT_COMPLETE = 3,
            ACQUIRE_WAIT_START = 2,
            ACQUIRE_WAIT_TRIGGER = 1,
            ACQUIRE_NOWAIT = 0,
            // Other names the callers use for the values above.
            WaitForever = ACQUIRE_WAIT_COMPLETE, VS_WAIT_INFINITE = ACQUIRE_WAIT_COMPLETE, WaitForNext = ACQUIRE_WAIT_COMPLETE, Buffer = ACQUIRE_WAIT_COMPLETE, vsAcqNoWait = ACQUIRE_WAIT_COMPLETE, WAIT = ACQUIRE_WAIT_COMPLETE, WaitContVideo = ACQUIRE_WAIT_COMPLETE, vsWaitForFrame = ACQUIRE_WAIT_COMPLETE, Full = ACQUIRE_WAIT_COMPLETE, TRUE = ACQUIRE_WAIT_COMPLETE, DIO_WAIT = ACQUIRE_WAIT_COMPLETE, AcquisitionAndCameraState = ACQUIRE_WAIT_COMPLETE, NO_WAIT_TILL_DONE = ACQUIRE_WAIT_COMPLETE, vsCamAcqWaitForExtTrig = ACQUIRE_WAIT_COMPLETE, vsWaitBusy = ACQUIRE_WAIT_COMPLETE, vsWaitClear = ACQUIRE_WAIT_COMPLETE, WAIT_MAX_TIME = ACQUIRE_WAIT_COMPLETE
        }

        /// <summary>
        /// The values are distinct bits (1, 2, 4), so several states can be combined in one value.
        /// </summary>
        public enum iBitMask
        {
            ACQUIRE_ACTIVE = 4,
            ACQUIRE_PENDING = 2,
            ACQUIRE_LIVE = 1,
            ACQUIRE_IDLE = 0
        }

        /// <summary>
        /// A new image of the environment; a source image gives it its camera and calibration. A
        /// colour buffer also gets red, green and blue planes.
        /// </summary>
        public unsafe CamImage(Int64 oVisionEnv, Int64 oSrcCamImage, Int64 oReserved, int iWidth, int iHeight,
                               ImageBufType eBufType, ImagePixelSize ePixelSize = ImagePixelSize.BUFFER_HOST_BYTE, int iCamNum = -1)
        {
            // Only COLOR_BUFFER asks for a colour image; single and double buffers both pass
            // false.
            VsImage* im = Module1.vsCreateCamImage(oVisionEnv, oSrcCamImage, iWidth, iHeight, eBufType == ImageBufType.COLOR_BUFFER);
            _oCamImage = im;
            oCamImage = (Int64)im;
            oRedImage = (Int64)im->pRed;
            oGreenImage = (Int64)im->pGreen;
            oBlueImage = (Int64)im->pBlue;
            // The default -1 keeps the camera number the created image already has; any value of 0
            // or above overrides it.
            if (iCamNum >= 0)
            {
                im->info.sPhysCamNum = (short)iCamNum;
            }
        }

        /// <summary>Grabs the camera's next image; 0 when it came, else the flags are in iResultFlags.</summary>
        public unsafe int Acquire(Wait eWait)
        {
            // The raw flags are kept so ErrorString can describe them. For example, 0x080040
            // (clipped and timed out) masks to 0x0040 and returns -1, while 0x080000 alone masks
            // to 0 and returns 0.
            iResultFlags = (ResultFlags)Module1.vsAcquire(_oCamImage);
            return ((int)iResultFlags & 0xFFFF) == 0 ? 0 : -1;
        }

        /// <summary>yOn nonzero starts continuous acquisition into this image, zero stops it.</summary>
        public unsafe int LiveAcquire(int yOn)
        {
            // yOn is reduced to a bool, so any nonzero value starts live acquisition; the return
            // uses the same 16-bit mask as Acquire.
            iResultFlags = (ResultFlags)Module1.vsLiveAcquire(_oCamImage, yOn != 0);
            return ((int)iResultFlags & 0xFFFF) == 0 ? 0 : -1;
        }

        /// <summary>
        /// Between tool rects, in the camera's coordinates (mm once it is calibrated), and pixel
        /// rects: VSRECT_TO_IMRECT gives the pixel rect that holds the tool rect; IMRECT_TO_VSRECT
        /// the tool rect of a pixel rect, whose centre is that of its middle pixel.
        /// </summary>
        public int ConvertRect(ConvType eConvType, ref vbVsToolRect tToolRect, ref vbVsImRect tImRect)
        {
            // Finds the centre of the pixel rect in pixel coordinates, with pixel i spanning i-0.5
            // to i+0.5: iX 10 and iWidth 4 cover pixels 10 to 13 and give 11.5. The points one
            // pixel right and one pixel down are mapped to mm as well, so their distances from the
            // centre give the mm size of one pixel in x and y.
            if (eConvType == ConvType.IMRECT_TO_VSRECT)
            {
                double[] c = { tImRect.iX + tImRect.iWidth / 2.0 - 0.5, tImRect.iY + tImRect.iHeight / 2.0 - 0.5 }, x = { c[0] + 1, c[1] }, y = { c[0], c[1] + 1 };
                tToolRect.dCenter = new double[2];
                PixelToMM(c, tToolRect.dCenter);
                PixelToMM(x, x);
                PixelToMM(y, y);
                // Pixel count times mm per pixel: 4 pixels at 0.25 mm each give a width of 1.0 mm.
                tToolRect.dWidth = tImRect.iWidth * Math.Sqrt(Math.Pow(x[0] - tToolRect.dCenter[0], 2) + Math.Pow(x[1] - tToolRect.dCenter[1], 2));
                tToolRect.dHeight = tImRect.iHeight * Math.Sqrt(Math.Pow(y[0] - tToolRect.dCenter[0], 2) + Math.Pow(y[1] - tToolRect.dCenter[1], 2));
                // Direction of the image's x axis in mm coordinates, in degrees; it is 0 when the
                // mapping has no rotation.
                tToolRect.dAngle = Math.Atan2(x[1] - tToolRect.dCenter[1], x[0] - tToolRect.dCenter[0]) * 180 / Math.PI;
                return 0;
            }
            // Any other conversion type, or a tool rect with no centre array, is refused with -1
            // and leaves both rects unchanged.
            if (eConvType != ConvType.VSRECT_TO_IMRECT || tToolRect.dCenter == null)
            {
                return -1;
            }
            // The min/max values start at the extreme doubles so the first corner sets the
            // bounding box.
            double a = tToolRect.dAngle * Math.PI / 180, x0 = double.MaxValue, y0 = double.MaxValue, x1 = double.MinValue, y1 = double.MinValue;
            for (int k = 0; k < 4; k++)
            {
                // k from 0 to 3 picks the corners (-w/2,-h/2), (w/2,-h/2), (-w/2,h/2) and
                // (w/2,h/2). Each is rotated by the rect angle around the centre in mm and then
                // mapped to pixels.
                double u = (k % 2 == 0 ? -0.5 : 0.5) * tToolRect.dWidth, v = (k < 2 ? -0.5 : 0.5) * tToolRect.dHeight;
                double[] p = { tToolRect.dCenter[0] + u * Math.Cos(a) - v * Math.Sin(a), tToolRect.dCenter[1] + u * Math.Sin(a) + v * Math.Cos(a) };
                MMToPixel(p, p);
                x0 = Math.Min(x0, p[0]); y0 = Math.Min(y0, p[1]); x1 = Math.Max(x1, p[0]); y1 = Math.Max(y1, p[1]);
            }
            // The pixel rect is the bounding box of the mapped corners, so a rotated tool rect
            // gives a larger pixel rect. Adding 0.5 undoes the half-pixel shift used in the other
            // direction: corners at 9.5 and 13.5 give iWidth 4 and iX 10. Math.Round sends halves
            // to the even number, so x0 10.0 becomes 10 but x0 11.0 becomes 12.
            tImRect.iWidth = (int)Math.Round(x1 - x0);
            tImRect.iHeight = (int)Math.Round(y1 - y0);
            tImRect.iX = (int)Math.Round(x0 + 0.5);
            tImRect.iY = (int)Math.Round(y0 + 0.5);
            return 0;
        }

        /// <summary>
        /// Both directions go through Convert; false selects the mm-to-pixel call.
        /// </summary>
        public unsafe int MMToPixel(double[] dMM, double[] dPixel)
        {
            return Convert(dMM, dPixel, false, false);
        }

        public unsafe int PixelToMM(double[] dPixel, double[] dMM)
        {
            return Convert(dPixel, dMM, true, false);
        }

        /// <summary>The mm per pixel (x, y) at the pixel point.</summary>
        public unsafe int MMPerPixel(double[] dPixels, double[] dMM)
        {
            // The last flag, true, selects the per-unit scale form of the same native conversion
            // instead of mapping the point.
            return Convert(dPixels, dMM, true, true);
        }

        /// <summary>The pixels per mm (x, y) at the mm point.</summary>
        public unsafe int PixelPerMM(double[] dMM, double[] dPixels)
        {
            return Convert(dMM, dPixels, false, true);
        }

        unsafe int Convert(double[] dIn, double[] dOut, bool yToMM, bool yVector)
        {
            // The input is copied into stack buffers before the call, so dIn and dOut may be the
            // same array, as ConvertRect passes them. Both arrays need at least two elements, and
            // only the first two are used.
            double* pIn = stackalloc double[2];
            double* pOut = stackalloc double[2];
            pIn[0] = dIn[0];
            pIn[1] = dIn[1];
            // dOut is written after the call whatever the native return value is.
            int iRetVal = yToMM ? Module1.vsPixelToMM(_oCamImage, pIn, pOut, yVector) : Module1.vsMMToPixel(_oCamImage, pIn, pOut, yVector);
            dOut[0] = pOut[0];
            dOut[1] = pOut[1];
            return iRetVal;
        }

        public unsafe int ReadColorRect(Int64 oColorImage, vbVsToolRect tToolRect, int iDepth, ref byte[] xDstBuf)
        {
            // VsNRect.From turns the tool rect into the native rect form. oColorImage can be the
            // main image or one of the colour plane handles.
            return Module1.vsReadRect((void*)oColorImage, VsNRect.From(tToolRect), iDepth, xDstBuf);
        }

        public unsafe int WriteColorRect(Int64 oColorImage, vbVsToolRect tToolRect, byte[] xSrcBuf)
        {
            return Module1.vsWriteRect((void*)oColorImage, VsNRect.From(tToolRect), xSrcBuf);
        }

        /// <summary>Fills a rect (a vbVsToolRect or vbVsImRect) in the image with the foreground value.</summary>
        public unsafe int DrawColorRectangle(Int64 oColorImage, ValueType ptToolRect, int iForegroundColor,
                                             int iBackgroundColor, int yEraseBackground, int yBlend)
        {
            // A vbVsImRect is first turned into a tool rect through ConvertRect. Any other boxed
            // value must be a vbVsToolRect, or the cast throws InvalidCastException.
            vbVsToolRect tRect = new vbVsToolRect();
            if (ptToolRect is vbVsImRect)
            {
                vbVsImRect tImRect = (vbVsImRect)ptToolRect;
                ConvertRect(ConvType.IMRECT_TO_VSRECT, ref tRect, ref tImRect);
            }
            else
            {
                tRect = (vbVsToolRect)ptToolRect;
            }
            // Any nonzero yEraseBackground counts as true.
            return Module1.vsDrawRectangle((void*)oColorImage, VsNRect.From(tRect), iForegroundColor, iBackgroundColor, yEraseBackground != 0);
        }

        // Functions
        public unsafe int SetCoordXform(double dXOffset, double dYOffset, double dRotationAngle)
        {
            int SetCoordXform;
            // Sets the image's coordinate transform (offset and rotation) through the native
            // library and returns its result.
            SetCoordXform = vsSetCoordXform(_oCamImage,
                                    dXOffset,
                                    dYOffset,
                                    dRotationAngle);
            return SetCoordXform;
        }

        /// <summary>
        /// Clears the graphics kept for the object with that handle, and returns 0 whatever the
        /// native call does.
        /// </summary>
        public unsafe int EraseToolGraphics(Int64 oObject)
        {
            void* _oTemp;
            _oTemp = (void*)oObject;
            vsEraseToolGraphics(_oTemp);
            return 0;
        }

        /// <summary>
        /// Point access on any handle, such as a colour plane; ReadPoint and WritePoint below do
        /// the same on this image.
        /// </summary>
        public unsafe int ReadColorPoint(Int64 oColorImage, int iX, int iY)
        {
            void* _oTemp;
            int ReadPoint;
            _oTemp = (void*)oColorImage;
            ReadPoint = vsReadPoint(_oTemp, iX, iY);
            return ReadPoint;
        }

        public unsafe int WriteColorPoint(Int64 oColorImage, int iX, int iY, int iPixelValue)
        {
            void* _oTemp;
            int WritePoint;
            _oTemp = (void*)oColorImage;
            WritePoint = vsWritePoint(_oTemp, iX, iY, iPixelValue);
            return WritePoint;
        }

        public unsafe int ReadPoint(int iX, int iY)
        {
            void* _oTemp;
            int ReadPoint;
            _oTemp = (void*)oCamImage;
            ReadPoint = vsReadPoint(_oTemp, iX, iY);
            return ReadPoint;
        }

        public unsafe int WritePoint(int iX, int iY, int iPixelValue)
        {
            void* _oTemp;
            int WritePoint;
            _oTemp = (void*)oCamImage;
            WritePoint = vsWritePoint(_oTemp, iX, iY, iPixelValue);
            return WritePoint;
        }

        public int ReadRect(vbVsToolRect tToolRect, int iDepth,  ref byte [] xDstBuf)
        {
            int ReadRect;
            ReadRect = ReadColorRect(oCamImage, 
                                               tToolRect, iDepth,
                                               ref xDstBuf);
            return ReadRect;
        }

        public int WriteRect(vbVsToolRect tToolRect,  byte [] xSrcBuf)
        {
            int WriteRect;
            WriteRect = WriteColorRect(oCamImage, tToolRect,
                                               xSrcBuf);
            return WriteRect;
        }

        /// <summary>
        /// The int is reinterpreted as uint, so -1 fills with 0xFFFFFFFF.
        /// </summary>
        public unsafe int FillColor(Int64 oColorImage, int uValue)
        {
            void* _oTemp;
            int Fill;
            _oTemp = (void*)oColorImage;
            Fill = vsFill(_oTemp, (uint)uValue);
            return Fill;
        }

        public unsafe int Fill(int uValue)
        {
            int Fill;
            Fill = vsFill(_oCamImage, (uint)uValue);
            return Fill;
        }

        /// <summary>
        /// Looks up text for the current iResultFlags. The first argument is a fixed code that
        /// VisionEnviron.ErrorString also passes.
        /// </summary>
        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            _pcTemp = vsErrorCString(572527156, (int)iResultFlags);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        public int DrawRectangle(ValueType ptToolRect, int iForegroundColor,
                                int iBackgroundColor, int yEraseBackground, int yBlend)
        {
            int DrawRectangle;

            DrawRectangle = DrawColorRectangle(oCamImage, ptToolRect,
                                                   iForegroundColor, iBackgroundColor, yEraseBackground,
                                                   yBlend);
            return DrawRectangle;
        }

        /// <summary>
        /// Only the disposing path releases the native image. Clearing the pointer makes later
        /// calls skip a second release.
        /// </summary>
        protected virtual unsafe void Dispose(bool p)
        {
            if (p == true && _oCamImage != null)
            {
                vsDispose(_oCamImage);
                _oCamImage = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Runs the native auto-threshold tool on a region of any image handle. Set oCamImage and
        /// tToolRect, then call DoIt, which passes the count, the minimum area and the iThresholds
        /// array to the native call.
        /// </summary>
        public class AutoThreshold
        {
            public ResultFlags iResultFlags;
            public Int64 oCamImage;
            public vbVsToolRect tToolRect;
            public int iMaxInMSB;
            public int yHalfRez;
            public int iNumThresholds;
            public int yBiModal;
            public int iMinArea;
            public int[] iThresholds;
            private unsafe int* piThresholds;

            public enum ResultFlags
            {
                AUTOTHRESHOLD_TOOL_CLIPPED_BY_IMAGE = 0x010000,
                AUTOTHRESHOLD_ALLOC_FAILED = 0x000080,
                AUTOTHRESHOLD_NO_LICENSE = 0x000040,
                AUTOTHRESHOLD_TOOL_TOO_SMALL = 0x000020,
                AUTOTHRESHOLD_WAIT_ACQUIRE_FAILED = 0x000010,
                AUTOTHRESHOLD_INVALID_NUMTHRESHOLDS = 0x000008,
                AUTOTHRESHOLD_INVALID_MAXINMSB = 0x000004,
                AUTOTHRESHOLD_TOOL_OUTSIDE_IMAGE = 0x000002,
                AUTOTHRESHOLD_INVALID_CAM_IMAGE = 0x000001,
                OK = 0
            }

            /// <summary>
            /// The defaults are 3 thresholds with a matching 3-element iThresholds array, a minimum
            /// area of 640, bimodal on, full resolution and MSB 7. The centre array is created so
            /// the rect has somewhere to hold its centre values.
            /// </summary>
            public AutoThreshold()
            {
                iMaxInMSB = 7;
                yHalfRez = 0;
                iNumThresholds = 3;
                yBiModal = 1;
                iMinArea = 640;

                tToolRect.dCenter = new double[2];

                iThresholds = new int[3];
            }

            public unsafe int DoIt()
            {
                // Flags above 0xFFFF, such as TOOL_CLIPPED_BY_IMAGE (0x010000), do not count as
                // failure; any lower bit makes it return -1.
                iResultFlags = (ResultFlags)Module1.vsAutoThreshold((void*)oCamImage, VsNRect.From(tToolRect), iNumThresholds, iMinArea, iThresholds);
                return ((int)iResultFlags & 0xFFFF) == 0 ? 0 : -1;
            }

            public unsafe string ErrorString()
            {
                byte* _pcTemp;
                string ErrorString;
                _pcTemp = vsErrorCString(572946576, (int)iResultFlags);
                ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
                return ErrorString;
            }
        }

        public enum STATE
        {
            ON = -1,
            OFF = 0
        }

        public enum vsProcess
        {
            vsDefault = 0
        }

        /// <summary>
        /// ConvertRect tests only the two primary values. Every alias resolves to one of them, so
        /// MM_TO_PIX, for example, behaves as VSRECT_TO_IMRECT.
        /// </summary>
        public enum ConvType
        {
            IMRECT_TO_VSRECT = 2,
            VSRECT_TO_IMRECT = 1,
            // Other names the callers use for the values above.
            ImageToCamera = IMRECT_TO_VSRECT, USER_TO_TOOL = IMRECT_TO_VSRECT, CamImageToTool = IMRECT_TO_VSRECT, VsToolToImage = IMRECT_TO_VSRECT, ImageToWorld = IMRECT_TO_VSRECT, IMAGE_TO_MM = IMRECT_TO_VSRECT, ImRectToToolRect = IMRECT_TO_VSRECT, iRectToRect = IMRECT_TO_VSRECT, PI_CONV_IR_TO_TR = IMRECT_TO_VSRECT, CPV_RECTTOVBRECT = IMRECT_TO_VSRECT, CT_CamImage = IMRECT_TO_VSRECT, CtToTool = IMRECT_TO_VSRECT, WorldToFoot = IMRECT_TO_VSRECT, vsItoR = IMRECT_TO_VSRECT, TOOL_TO_USER = VSRECT_TO_IMRECT, MM_TO_PIX = VSRECT_TO_IMRECT, ConvToScreen = VSRECT_TO_IMRECT, WorldToImage = VSRECT_TO_IMRECT, vsCtoI = VSRECT_TO_IMRECT, VScreen2Img = VSRECT_TO_IMRECT
        }


        /// <summary>
        /// Managed copy of an image's camera settings and calibration: Inq fills the fields from
        /// the native image, the caller edits them, and Set writes them back. Set writes every
        /// field, so calling it without Inq first writes zeros over the image's settings.
        /// </summary>
        public class CamImageInfo
        {
            private unsafe void* _oCamImage;

            public short sPhysCamNum;
            /// <summary>
            /// The matrix and display-centre arrays are allocated here so Set can run before Inq.
            /// </summary>
            public CamImageInfo(Int64 oCamImage)
            {
                unsafe
                {
                    _oCamImage = (void*)oCamImage;
                }
                dPixelToMM = new double[3, 3];
                dMMToPixel = new double[3, 3];
                tDisplayRect.dCenter = new double[2];
            }

            /// <summary>Reads the image's settings and calibration into the fields.</summary>
            public unsafe int Inq()
            {
                // Returns -1 without touching any field when the handle is not a known image.
                if (!VsImages.IsImage(_oCamImage))
                {
                    return -1;
                }
                VsImage* im = (VsImage*)_oCamImage;
                VsCamInfo* c = &im->info;
                sPhysCamNum = c->sPhysCamNum;
                dTimeout = c->dTimeout;
                // 1 when the image has a colour buffer, otherwise 0.
                yColorImage = im->pColour != null ? 1 : 0;
                yAsyncTriggered = c->yAsyncTriggered;
                dExposureTime = c->dExposureTime;
                dGain = c->dGain;
                dOffset = c->dOffset;
                dGainRed = c->dGainRed;
                dGainGreen = c->dGainGreen;
                dGainBlue = c->dGainBlue;
                yBinX = c->yBinX;
                yBinY = c->yBinY;
                obBuf = (Int64)im->pPixels;
                owBuf = 0;
                iBufWidth = im->iWidth;
                iBufSpan = im->iSpan;
                iBufHeight = im->iHeight;
                yOriginLL = c->yOriginLL;
                dXPixelSize = c->dXPixelSize;
                dYPixelSize = c->dYPixelSize;
                // The native matrices are flat 9-element arrays in row order: element i goes to [i
                // / 3, i % 3], so element 5 lands at [1, 2].
                for (int i = 0; i < 9; i++)
                {
                    dPixelToMM[i / 3, i % 3] = c->dPixelToMM[i];
                    dMMToPixel[i / 3, i % 3] = c->dMMToPixel[i];
                }
                dRmsInMM = c->dRmsInMM;
                dRmsInPixels = c->dRmsInPixels;
                dMaxErrorMM = c->dMaxErrorMM;
                dMaxErrorPixels = c->dMaxErrorPixels;
                dTargetAngle = c->dTargetAngle;
                dCoordXformOffsetX = c->dCoordXformOffsetX;
                dCoordXformOffsetY = c->dCoordXformOffsetY;
                dCoordXformAngle = c->dCoordXformAngle;
                // Creates a new centre array on each call, so an array a caller kept from an
                // earlier Inq is not changed.
                tDisplayRect.dCenter = new double[] { c->dDisplayX, c->dDisplayY };
                tDisplayRect.dAngle = c->dDisplayAngle;
                tDisplayRect.dWidth = c->dDisplayWidth;
                tDisplayRect.dHeight = c->dDisplayHeight;
                yDisplayPixelUnits = c->yDisplayPixelUnits;
                yDisplayImageFitsWindow = c->yDisplayImageFitsWindow;
                yEnableCaptureAOI = c->yEnableCaptureAOI;
                tCaptureAOI.lXMin = c->lAOIXMin;
                tCaptureAOI.lYMin = c->lAOIYMin;
                tCaptureAOI.lXMax = c->lAOIXMax;
                tCaptureAOI.lYMax = c->lAOIYMax;
                iHWTriggerEdgePolarity = c->iHWTriggerEdgePolarity;
                return 0;
            }

            /// <summary>Writes the fields back to the image: its camera, settings and calibration.</summary>
            public unsafe int Set()
            {
                // Uses the same image check as Inq; nothing is written when it fails.
                if (!VsImages.IsImage(_oCamImage))
                {
                    return -1;
                }
                // yColorImage and the buffer handles and sizes are not written back; only Inq sets
                // them.
                VsCamInfo* c = &((VsImage*)_oCamImage)->info;
                c->sPhysCamNum = sPhysCamNum;
                c->dTimeout = dTimeout;
                c->yAsyncTriggered = yAsyncTriggered;
                c->dExposureTime = dExposureTime;
                c->dGain = dGain;
                c->dOffset = dOffset;
                c->dGainRed = dGainRed;
                c->dGainGreen = dGainGreen;
                c->dGainBlue = dGainBlue;
                c->yBinX = yBinX;
                c->yBinY = yBinY;
                c->yOriginLL = yOriginLL;
                c->dXPixelSize = dXPixelSize;
                c->dYPixelSize = dYPixelSize;
                for (int i = 0; i < 9; i++)
                {
                    // A matrix set to null is skipped and keeps its native values.
                    if (dPixelToMM != null) c->dPixelToMM[i] = dPixelToMM[i / 3, i % 3];
                    if (dMMToPixel != null) c->dMMToPixel[i] = dMMToPixel[i / 3, i % 3];
                }
                c->dRmsInMM = dRmsInMM;
                c->dRmsInPixels = dRmsInPixels;
                c->dMaxErrorMM = dMaxErrorMM;
                c->dMaxErrorPixels = dMaxErrorPixels;
                c->dTargetAngle = dTargetAngle;
                c->dCoordXformOffsetX = dCoordXformOffsetX;
                c->dCoordXformOffsetY = dCoordXformOffsetY;
                c->dCoordXformAngle = dCoordXformAngle;
                // Likewise, a null display centre keeps the native centre, while the angle, width
                // and height are always written.
                if (tDisplayRect.dCenter != null)
                {
                    c->dDisplayX = tDisplayRect.dCenter[0];
                    c->dDisplayY = tDisplayRect.dCenter[1];
                }
                c->dDisplayAngle = tDisplayRect.dAngle;
                c->dDisplayWidth = tDisplayRect.dWidth;
                c->dDisplayHeight = tDisplayRect.dHeight;
                c->yDisplayPixelUnits = yDisplayPixelUnits;
                c->yDisplayImageFitsWindow = yDisplayImageFitsWindow;
                c->yEnableCaptureAOI = yEnableCaptureAOI;
                c->lAOIXMin = tCaptureAOI.lXMin;
                c->lAOIYMin = tCaptureAOI.lYMin;
                c->lAOIXMax = tCaptureAOI.lXMax;
                c->lAOIYMax = tCaptureAOI.lYMax;
                c->iHWTriggerEdgePolarity = iHWTriggerEdgePolarity;
                return 0;
            }

            public double dTimeout;
            public int yColorImage;
            public int yAsyncTriggered;
            public double dExposureTime;
            public double dGain;
            public double dOffset;
            public double dGainRed;
            public double dGainGreen;
            public double dGainBlue;
            public int yBinX;
            public int yBinY;
            public Int64 obBuf;
            public Int64 owBuf;
            public int iBufWidth;
            public int iBufSpan;
            public int iBufHeight;
            public int yOriginLL;
            public double dXPixelSize;
            public double dYPixelSize;
            public double[,] dPixelToMM;
            public double[,] dMMToPixel;
            public double dRmsInMM;
            public double dRmsInPixels;
            public double dMaxErrorMM;
            public double dMaxErrorPixels;
            public double dTargetAngle;
            public double dCoordXformOffsetX;
            public double dCoordXformOffsetY;
            public double dCoordXformAngle;
            public vbVsToolRect tDisplayRect;
            public int yDisplayPixelUnits;
            public int yDisplayImageFitsWindow;
            public int yEnableCaptureAOI;
            public vbVsStRect tCaptureAOI;
            public int iHWTriggerEdgePolarity;

        }

        public enum ImagePixelSize
        {
            BUFFER_HOST_WORD = 0x020000,
            BUFFER_HOST_BYTE = 0x010000,
            // Other names the callers use for the values above.
            BYTE_NORMAL = BUFFER_HOST_BYTE, IMG_CUSTOM_FLAT = BUFFER_HOST_BYTE, ImgPixDefault = BUFFER_HOST_BYTE, VsPixel8 = BUFFER_HOST_BYTE, _16 = BUFFER_HOST_WORD, vcImageSixteenBit = BUFFER_HOST_WORD
        }


        /// <summary>
        /// The constructor checks only for COLOR_BUFFER. Aliases such as CREATE_32 and COLOR24 map
        /// to it, so they also create colour planes.
        /// </summary>
        public enum ImageBufType
        {
            COLOR_BUFFER = 3,
            DOUBLE_BUFFER = 2,
            SINGLE_BUFFER = 1,
            // Other names the callers use for the values above.
            CREATE_32 = COLOR_BUFFER, IMG_YUV24_PACKED = COLOR_BUFFER, COLOR24 = COLOR_BUFFER, ImgBufColorRGB24 = COLOR_BUFFER, CREATE_8 = SINGLE_BUFFER, IMG_8_BITS = SINGLE_BUFFER, MONO8 = SINGLE_BUFFER, ImgBufMONOCHROME8 = SINGLE_BUFFER, VsFrameBuffer = SINGLE_BUFFER, vcImageBuffer = SINGLE_BUFFER
        }
    }
}
