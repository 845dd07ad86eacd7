/*
 * Wraps a native pixel-counting tool. The constructor allocates the native struct, creates the
 * tool on the given image, reads the defaults back and then overrides mode, bit plane, rectangle
 * and the white-pixel flag with its arguments. DoIt pushes the public settings into the struct,
 * runs vsCountPixels and, on success, copies the pixel statistics, area and centroid back into
 * public fields. Changes made to the settings after DoIt affect only the next call.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class CountPixels : IDisposable
    {

        /// <summary>
        /// Native struct owned by this object until Dispose frees it and sets the pointer to null.
        /// </summary>
        unsafe VsStPixelCounter* ptPixCntr;

        /// <summary>
        /// Image pointer the tool was created on, kept as passed to the constructor.
        /// </summary>
        unsafe void* _oCamImage;
        public enum Mode
        {
            PIXCNTR_GRAYSCALE_STATS = 0x01,
            PIXCNTR_BINARY_STATS = 0,
            // Other names the callers use for the values above.
            MODE_BINARY = PIXCNTR_BINARY_STATS, VsPixGray = PIXCNTR_GRAYSCALE_STATS, Sampled = PIXCNTR_GRAYSCALE_STATS, Measure = PIXCNTR_GRAYSCALE_STATS, LookUpTable = PIXCNTR_GRAYSCALE_STATS
        }
        public Mode eMode;
        public int yCountWhitePixels;
        public int iBitPlane;
        public vbVsToolRect tToolRect;
        public DisplayMode eDisplayMode;
        public int iPixelCount;
        public double dArea;
        public double dPixelSum;
        public double dPixelSumSqr;
        public int iMinPixelVal;
        public int iMaxPixelVal;
        public double dMean;
        public double dStdDev;
        /// <summary>
        /// Centroid as X then Y, filled only by a DoIt whose native call returned 0.
        /// </summary>
        public double[] dCentroid;
        /// <summary>
        /// Cast from the native int flags; the constructor stores -1, with every bit set, when
        /// creation fails.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0x00,
            PIXCNTR_SMALL_CHANGE = 0x80000,
            PIXCNTR_BIG_CHANGE = 0x40000,
            PIXCNTR_ZERO_COUNT = 0x20000,
            PIXCNTR_RECT_CLIPPED = 0x10000,
            PIXCNTR_RECT_TOO_WIDE = 0x100,
            PIXCNTR_ALLOC_FAILED = 0x80,
            PIXCNTR_NO_LICENSE = 0x40,
            PIXCNTR_INVALID_ACQUISITION = 0x20,
            PIXCNTR_RECT_OUT_BOUND = 0x10,
            PIXCNTR_INVALID_MODE = 0x08,
            PIXCNTR_INVALID_BITPLANE = 0x04,
            PIXCNTR_INVALID_CAM_IMAGE = 0x01,
            // Other names the callers use for the values above.
            none = OK
        }
        public ResultFlags iResultFlags;
        /// <summary>
        /// The arguments are assigned after InitInputs, so they replace the native defaults for
        /// mode, bit plane, white-pixel flag and rect; eDisplayMode alone keeps its native default.
        /// </summary>
        public unsafe CountPixels(long oCamImage, Mode eMode, int iBitPlane, vbVsToolRect tToolRect, int yCountWhitePixels)
        {
            ptPixCntr = (VsStPixelCounter*)Module1.malloc((ulong)sizeof(VsStPixelCounter));
            _oCamImage = (void*)oCamImage;
            dCentroid = new double[2];
            this.tToolRect.dCenter = new double[2];
            int iRetVal = Module1.vsCreatePixelCounter(_oCamImage, ptPixCntr);
            InitInputs();
            this.eMode = eMode;
            this.iBitPlane = iBitPlane;
            this.tToolRect = tToolRect;
            this.yCountWhitePixels = yCountWhitePixels;
            // Failure is recorded only in iResultFlags and no exception is thrown, so callers must
            // check the flags before using the tool.
            if (iRetVal != 0)
            {
                iResultFlags = (ResultFlags)(-1);
            }
        }

        unsafe void InitInputs()
        {
            eMode = (Mode)ptPixCntr->eMode;
            yCountWhitePixels = ptPixCntr->yCountWhitePixels;
            iBitPlane = ptPixCntr->iBitPlane;
            eDisplayMode = (DisplayMode)ptPixCntr->eDisplayMode;
        }

        unsafe void CopyInputs()
        {
            ptPixCntr->eMode = (int)eMode;
            ptPixCntr->yCountWhitePixels = yCountWhitePixels;
            ptPixCntr->iBitPlane = iBitPlane;
            // The managed rect is passed through VsNRect.From on every call, so edits to tToolRect
            // take effect at the next DoIt.
            ptPixCntr->tToolRect = VsNRect.From(tToolRect);
            ptPixCntr->eDisplayMode = (int)eDisplayMode;
        }

        /// <summary>
        /// Flags are copied even on failure. The statistics and centroid are copied only when
        /// yValid is 1; otherwise they keep the last successful values. dArea comes from the tool
        /// struct itself, and the rest come from a copy of its tStats block.
        /// </summary>
        unsafe void CopyOutputs(int yValid)
        {
            iResultFlags = (ResultFlags)ptPixCntr->h.iResultFlags;
            if (yValid == 0) return;
            VsStPixelStats s = ptPixCntr->tStats;
            iPixelCount = s.iPixelCount;
            dArea = ptPixCntr->dArea;
            dPixelSum = s.dPixelSum;
            dPixelSumSqr = s.dPixelSumSqr;
            iMinPixelVal = s.iMinPixelVal;
            iMaxPixelVal = s.iMaxPixelVal;
            dMean = s.dMean;
            dStdDev = s.dStdDev;
            dCentroid[0] = s.dCentroidX;
            dCentroid[1] = s.dCentroidY;
        }

        /// <summary>
        /// Returns the native result unchanged; 0 is the only case in which the statistics are
        /// refreshed.
        /// </summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            var iRetVal = Module1.vsCountPixels(ptPixCntr);
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs(no);
            return iRetVal;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi returns null if the native call gives a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptPixCntr)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptPixCntr);
        }

        /// <summary>
        /// A second call returns at the null check. Only the disposing path calls vsDispose before
        /// freeing the memory.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptPixCntr == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptPixCntr);
                Module1.free(ptPixCntr);
            }
            else
            {
                FreeNative();
            }
            ptPixCntr = null;
        }

        /// <summary>
        /// Frees the native struct now and suppresses finalization of this object.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
