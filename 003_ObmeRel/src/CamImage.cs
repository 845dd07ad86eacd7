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
        /// The point, rect and draw members act on the Int64 handle oCamImage. SetCoordXform, Fill
        /// and Dispose act on the private _oCamImage. Both must refer to the same native image for
        /// all members to act on one image.
        /// </summary>
        public Int64 oCamImage;
        public Int64 oRedImage;
        public Int64 oGreenImage;
        public Int64 oBlueImage;

        public ResultFlags iResultFlags;
        /// <summary>
        /// Every nonzero value here is a single bit, so several can be set at once and tested with
        /// a mask.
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
        /// The waits are ordered from no wait (0) to the end of lockout (4).
        /// </summary>
        public enum Wait
        {
            ACQUIRE_WAIT_END_OF_LOCKOUT = 4,
            ACQUIRE_WAIT_COMPLETE = 3,
            ACQUIRE_WAIT_START = 2,
            ACQUIRE_WAIT_TRIGGER = 1,
            ACQUIRE_NOWAIT = 0
        }

        /// <summary>
        /// The active, pending and live states are separate bits (4, 2, 1) and can combine, for
        /// example 6 for pending and active together. Idle is the value with no bits set.
        /// </summary>
        public enum iBitMask
        {
            ACQUIRE_ACTIVE = 4,
            ACQUIRE_PENDING = 2,
            ACQUIRE_LIVE = 1,
            ACQUIRE_IDLE = 0
        }

        // Functions
        public unsafe int SetCoordXform(double dXOffset, double dYOffset, double dRotationAngle)
        {
            int SetCoordXform;
            SetCoordXform = vsSetCoordXform(_oCamImage,
                                    dXOffset,
                                    dYOffset,
                                    dRotationAngle);
            return SetCoordXform;
        }

        /// <summary>
        /// oObject must hold a native object pointer stored as Int64. It is cast back to a pointer
        /// without checks.
        /// </summary>
        public unsafe void EraseToolGraphics(Int64 oObject)
        {
            void* _oTemp;
            _oTemp = (void*)oObject;
            vsEraseToolGraphics(_oTemp);
        }

        /// <summary>
        /// Same as ReadPoint but on any image handle passed in, not oCamImage.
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

        /// <summary>
        /// Reads through oCamImage, not _oCamImage.
        /// </summary>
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

        /// <summary>
        /// xDstBuf is passed by ref, so ReadColorRect may replace the caller's array as well as
        /// fill it.
        /// </summary>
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
        /// uValue is reinterpreted as uint. In the default unchecked context, -1 arrives as
        /// 0xFFFFFFFF.
        /// </summary>
        public unsafe int FillColor(Int64 oColorImage, int uValue)
        {
            void* _oTemp;
            int Fill;
            _oTemp = (void*)oColorImage;
            Fill = vsFill(_oTemp, (uint)uValue);
            return Fill;
        }

        /// <summary>
        /// Fills _oCamImage. The same int-to-uint reinterpretation as FillColor applies.
        /// </summary>
        public unsafe int Fill(int uValue)
        {
            int Fill;
            Fill = vsFill(_oCamImage, (uint)uValue);
            return Fill;
        }

        /// <summary>
        /// Uses the same message table as the environment's ErrorString, keyed by this image's
        /// iResultFlags.
        /// </summary>
        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            _pcTemp = vsErrorCString(572527156, (int)iResultFlags);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        /// <summary>
        /// A struct passed as ptToolRect is boxed because the parameter is typed ValueType.
        /// </summary>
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
        /// Disposes _oCamImage only on the true path. oCamImage and the colour plane handles are
        /// left untouched.
        /// </summary>
        protected virtual unsafe void Dispose(bool p)
        {
            if (p == true)
            {
                vsDispose(_oCamImage);
            }
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// iThresholds is sized for the default count of 3. Keep its length in step if
        /// iNumThresholds changes.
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

            public AutoThreshold()
            {
                iMaxInMSB = 7;
                yHalfRez = 0;
                iNumThresholds = 3;
                yBiModal = 1;
                iMinArea = 640;

                // The rect's centre array is given two elements so callers can write into it at
                // once.
                tToolRect.dCenter = new double[2];

                iThresholds = new int[3];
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

        public enum ConvType
        {
            IMRECT_TO_VSRECT = 2,
            VSRECT_TO_IMRECT = 1
        }


        /// <summary>
        /// Plain field holder. The two 2-D calibration arrays stay null until assigned.
        /// </summary>
        public class CamImageInfo
        {
            private unsafe void* _oCamImage;

            public short sPhysCamNum;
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

        /// <summary>
        /// The pixel sizes are bits 0x10000 and 0x20000, above the buffer type values 1 to 3.
        /// </summary>
        public enum ImagePixelSize
        {
            BUFFER_HOST_WORD = 0x020000,
            BUFFER_HOST_BYTE = 0x010000,
        }


        public enum ImageBufType
        {
            COLOR_BUFFER = 3,
            DOUBLE_BUFFER = 2,
            SINGLE_BUFFER = 1
        }
    }
}
