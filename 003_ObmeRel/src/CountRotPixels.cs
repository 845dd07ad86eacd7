/*
 * Wraps a native pixel counter over a rectangle that reports binary counts, grayscale statistics
 * or an edge count, depending on eMode. The constructor allocates the struct, creates the tool on
 * an image and fills the public settings from the native defaults. The caller then sets tToolRect
 * and any settings. DoIt copies the settings in, runs vsCountRotPixels and, only when that call
 * returns 0, copies the counts, centroid and statistics back. Disposal follows the same pattern as
 * the other tools.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class CountRotPixels : IDisposable
    {

        /// <summary>
        /// Native struct owned from the constructor until Dispose frees it and nulls the pointer.
        /// </summary>
        unsafe VsStPixCntRot* ptPixCntRot;

        /// <summary>
        /// Image pointer given to the create call, kept as passed.
        /// </summary>
        unsafe void* _oCamImage;
        /// <summary>
        /// Sent to the struct as an int. Each alias equals one of the three values; for example,
        /// EDGE and MODE_EDGE_LEVEL are both 2.
        /// </summary>
        public enum Mode
        {
            PIXCNT_ROT_EDGE_COUNT = 0x02,
            PIXCNT_ROT_GRAYSCALE_STATS = 0x01,
            PIXCNT_ROT_BINARY_STATS = 0,
            // Other names the callers use for the values above.
            BINARY = PIXCNT_ROT_BINARY_STATS, BINARY_STATS = PIXCNT_ROT_BINARY_STATS, MODE_BINARY_STATS = PIXCNT_ROT_BINARY_STATS, GRAY = PIXCNT_ROT_GRAYSCALE_STATS, GRAY_STATS = PIXCNT_ROT_GRAYSCALE_STATS, MODE_GRAY_STATS = PIXCNT_ROT_GRAYSCALE_STATS, EDGE = PIXCNT_ROT_EDGE_COUNT, MODE_EDGE_LEVEL = PIXCNT_ROT_EDGE_COUNT
        }
        public Mode eMode;
        public int yCircular;
        public int iEdgeThreshold;
        public int yCountWhitePixels;
        public int yComputeMinPixelExactly;
        /// <summary>
        /// Starts with a two-entry center array and otherwise default values. The constructor takes
        /// no rect, so until the caller sets one, DoIt sends a rect built from these defaults.
        /// </summary>
        public vbVsToolRect tToolRect;
        public DisplayMode eDisplayMode;
        public enum ShowOptions
        {
            PIXCNT_ROT_DISPLAY_ANDED_IMAGE = 0x05,
            PIXCNT_ROT_DISPLAY_THRESHOLDED = 0x04,
            PIXCNT_ROT_DISPLAY_EDGE_IMAGE = 0x03,
            PIXCNT_ROT_DISPLAY_TRANSFORMED = 0x02,
            PIXCNT_ROT_DISPLAY_MASK = 0x01,
            PIXCNT_ROT_DISPLAY_NONE = 0,
            // Other names the callers use for the values above.
            Normal = PIXCNT_ROT_DISPLAY_NONE
        }
        /// <summary>
        /// Sent to the struct as an int on each DoIt; InitInputs starts it at the native default.
        /// </summary>
        public ShowOptions iShowStage;
        public int iMaskPixelCount;
        public int iBinaryCount;
        /// <summary>
        /// Centroid as X then Y, filled only by a successful DoIt.
        /// </summary>
        public double[] dCentroid;
        public int iEdgeCount;
        public double dPixelSum;
        public double dPixelSumSqr;
        public int iMinPixelVal;
        public int iMaxPixelVal;
        public double dMean;
        public double dStdDev;
        /// <summary>
        /// Cast from the native int flags; the constructor stores -1, with every bit set, when
        /// creation fails.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0x00,
            PIXCNT_ROT_RECT_CLIPPED = 0x10000,
            PIXCNT_ROT_MASK_CLIPPED = 0x2000,
            PIXCNT_ROT_ZERO_MASK = 0x1000,
            PIXCNT_ROT_RECT_TOO_WIDE = 0x0800,
            PIXCNT_ROT_WRITERECT_FAILED = 0x0400,
            PIXCNT_ROT_INVALID_ACQUISITION = 0x0100,
            PIXCNT_ROT_SUBTOOL_FAILED = 0x80,
            PIXCNT_ROT_ALLOC_FAILED = 0x40,
            PIXCNT_ROT_NO_LICENSE = 0x20,
            PIXCNT_ROT_RECT_OUT_BOUND = 0x10,
            PIXCNT_ROT_INVALID_MODE = 0x08,
            PIXCNT_ROT_INVALID_BITPLANE = 0x04,
            PIXCNT_ROT_EMPTY_RECT = 0x02,
            PIXCNT_ROT_INVALID_CAM_IMAGE = 0x01
        }
        public ResultFlags iResultFlags;
        /// <summary>
        /// Creation failure is recorded only in iResultFlags, and InitInputs runs either way, so
        /// the settings always hold whatever the struct contains.
        /// </summary>
        public unsafe CountRotPixels(long oCamImage)
        {
            ptPixCntRot = (VsStPixCntRot*)Module1.malloc(2824ul);
            _oCamImage = (void*)oCamImage;
            dCentroid = new double[2];
            tToolRect.dCenter = new double[2];
            int iRetVal = Module1.vsCreatePixRotCnt(_oCamImage, ptPixCntRot);

            InitInputs();
            if (iRetVal != 0)
            {
                iResultFlags = (ResultFlags)(-1);
            }
        }

        /// <summary>
        /// Reads the default for each setting except tToolRect, which keeps the two-entry center
        /// array the constructor gave it.
        /// </summary>
        unsafe void InitInputs()
        {
            eMode = (Mode)ptPixCntRot->eMode;
            yCircular = ptPixCntRot->yCircular;
            iEdgeThreshold = ptPixCntRot->iEdgeThreshold;
            yCountWhitePixels = ptPixCntRot->yCountWhitePixels;
            yComputeMinPixelExactly = ptPixCntRot->yComputeMinPixelExactly;
            eDisplayMode = (DisplayMode)ptPixCntRot->eDisplayMode;
            iShowStage = (ShowOptions)ptPixCntRot->iShowStage;
        }

        /// <summary>
        /// Runs at the start of every DoIt, so each setting used is the public field's value at
        /// that moment; the rect goes through VsNRect.From each time.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptPixCntRot->eMode = (int)eMode;
            ptPixCntRot->yCircular = yCircular;
            ptPixCntRot->iEdgeThreshold = iEdgeThreshold;
            ptPixCntRot->yCountWhitePixels = yCountWhitePixels;
            ptPixCntRot->yComputeMinPixelExactly = yComputeMinPixelExactly;
            ptPixCntRot->tToolRect = VsNRect.From(tToolRect);
            ptPixCntRot->eDisplayMode = (int)eDisplayMode;
            ptPixCntRot->iShowStage = (int)iShowStage;
        }

        /// <summary>
        /// Mask, binary and edge counts come from the tool struct, while the centroid and gray
        /// statistics come from a copy of its tStats block. All are skipped when yValid is 0 and
        /// keep their earlier values, but the flags are always refreshed.
        /// </summary>
        unsafe void CopyOutputs(int yValid)
        {
            iResultFlags = (ResultFlags)ptPixCntRot->h.iResultFlags;
            if (yValid == 0) return;
            VsStPixelStats s = ptPixCntRot->tStats;
            iMaskPixelCount = ptPixCntRot->iMaskPixelCount;
            iBinaryCount = ptPixCntRot->iBinaryCount;
            iEdgeCount = ptPixCntRot->iEdgeCount;
            dCentroid[0] = s.dCentroidX;
            dCentroid[1] = s.dCentroidY;
            dPixelSum = s.dPixelSum;
            dPixelSumSqr = s.dPixelSumSqr;
            iMinPixelVal = s.iMinPixelVal;
            iMaxPixelVal = s.iMaxPixelVal;
            dMean = s.dMean;
            dStdDev = s.dStdDev;
        }

        /// <summary>
        /// Returns the native result as is; a nonzero value leaves every result field except
        /// iResultFlags untouched.
        /// </summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            var iRetVal = Module1.vsCountRotPixels(ptPixCntRot);
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs(no);
            return iRetVal;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi returns null when the native call gives a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptPixCntRot)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptPixCntRot);
        }

        /// <summary>
        /// Returns at once when already disposed. Only the disposing path calls vsDispose before
        /// freeing the memory.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptPixCntRot == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptPixCntRot);
                Module1.free(ptPixCntRot);
            }
            else
            {
                FreeNative();
            }
            ptPixCntRot = null;
        }

        /// <summary>
        /// Frees the native struct now and suppresses finalization.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
