/*
 * Wraps a native histogram tool that counts the pixel values inside a rectangle or ellipse of a
 * camera image into 256 bins. The constructor allocates the native structure, creates it with
 * vsCreateHistogram, reads its defaults into the public fields, and then applies the caller's MSB
 * limit and tool rect. DoIt writes the fields into the native structure and runs vsHistogram.
 * CopyOutputs always takes the result flags, but it copies the bins and their sum only when the
 * native call returned 0. Dispose(true) releases the native structure; the finalizer path only
 * frees it.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public partial class Histogram : IDisposable
    {
        /// <summary>
        /// Error bits use the low 16 bits and warning bits start at 0x00010000.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            HISTOGRAM_INVALID_CAM_IMAGE = 0x00000001, //Invalid camera
            HISTOGRAM_INVALID_STRUCT = 0x00000002, //Invalid Histogram structure
            HISTOGRAM_INVALID_MSB = 0x00000004, //Invalid input MSB
            HISTOGRAM_INVALID_BITDEPTH = 0x00000008, //Invalid input bit depth
            HISTOGRAM_RECT_OUT_BOUND = 0x00000010, //Rectangle out of bounds
            HISTOGRAM_INVALID_ACQUISITION = 0x00000020, //Invalid acquisition
            HISTOGRAM_ALLOC_FAILED = 0x00000040, //Allocation failed
            HISTOGRAM_INVALID_ROITYPE = 0x00000080, //Invalid ROI type
            HISTOGRAM_NO_LICENSE = 0x00000100, //No license
            HISTOGRAM_RECT_CLIPPED = 0x00010000, //Input Rectangle has been clipped
            HISTOGRAM_BIG_CHANGE = 0x00020000, //A large change in value
            HISTOGRAM_SMALL_CHANGED = 0x00040000, //A small change in value
        }
        public enum ROIType : int
        {
            /// <summary>
            /// Stored as an int in the native eROIType field, so it chooses between the rectangle
            /// and the inscribed ellipse region.
            /// </summary>
            HISTOGRAM_RECT = 0,
            HISTOGRAM_ELLIPSE = 1
        }

        unsafe private VsStHistogram* ptHistogram;
        unsafe private void* _oCamImage;
        public int iMaxInMSB;
        public int iInMSB;
        public int iBitDepth;
        public vbVsToolRect tToolRect;
        public Histogram.ROIType eROIType;
        public DisplayMode eDisplayMode;
        public int yDrawRectangle;
        public int yDrawData;
        public vbVsToolRect tDrawRect;
        public int yDrawInDrawRect;
        /// <summary>
        /// Holds the 256 bins; it keeps the last successful run's counts when a later run fails.
        /// </summary>
        public int[] plData = new int[256];
        public int lHistSum;
        public ResultFlags iResultFlags;
        public unsafe Histogram(long oCamImage, int iMaxInMSB, vbVsToolRect tToolRect)
        {
            ptHistogram = (VsStHistogram*)Module1.malloc((ulong)sizeof(VsStHistogram));
            _oCamImage = (void*)oCamImage;
            // Gives tDrawRect a center array before any copy reads it; CopyInputs passes tDrawRect
            // to VsNRect.From on every DoIt.
            this.tDrawRect.dCenter = new double[2];
            int iRetVal = Module1.vsCreateHistogram(_oCamImage, ptHistogram);
            // This must come before the next three assignments, otherwise the native defaults
            // would overwrite the caller's MSB and rect.
            InitInputs();
            this.iMaxInMSB = iMaxInMSB;
            this.iInMSB = iMaxInMSB;
            this.tToolRect = tToolRect;
            if (iRetVal != 0)
            {
                // -1 sets every flag bit, so any error test against the flags reports a failure
                // after a failed create.
                iResultFlags = (ResultFlags)(-1);
            }
        }

        unsafe void InitInputs()
        {
            iMaxInMSB = ptHistogram->iMaxInMSB;
            iInMSB = ptHistogram->iInMSB;
            iBitDepth = ptHistogram->iBitDepth;
            eROIType = (ROIType)ptHistogram->eROIType;
            eDisplayMode = (DisplayMode)ptHistogram->eDisplayMode;
        }

        unsafe void CopyInputs()
        {
            ptHistogram->iMaxInMSB = iMaxInMSB;
            ptHistogram->iInMSB = iInMSB;
            ptHistogram->iBitDepth = iBitDepth;
            ptHistogram->tToolRect = VsNRect.From(tToolRect);
            ptHistogram->eROIType = (int)eROIType;
            ptHistogram->eDisplayMode = (int)eDisplayMode;
            ptHistogram->yDrawRectangle = yDrawRectangle;
            ptHistogram->yDrawData = yDrawData;
            ptHistogram->tDrawRect = VsNRect.From(tDrawRect);
            ptHistogram->yDrawInDrawRect = yDrawInDrawRect;
        }

        unsafe void CopyOutputs(int success)
        {
            iResultFlags = (ResultFlags)ptHistogram->h.iResultFlags;
            // On failure only the flags change, so plData and lHistSum still hold the previous
            // run's values.
            if (success == 0) return;
            // The loop is bounded by both the array length and 256, so a replaced, shorter plData
            // array is not overrun.
            for (int i = 0; i < plData.Length && i < 256; i++)
            {
                plData[i] = ptHistogram->plData[i];
            }
            lHistSum = ptHistogram->lHistSum;
        }

        public unsafe int DoIt()
        {
            this.CopyInputs();
            int num = Module1.vsHistogram(ptHistogram);
            // The native return code is turned into a 1 or 0 success value; only 0 counts as
            // success.
            int success = ((num == 0) ? 1 : 0);
            this.CopyOutputs(success);
            return num;
        }
        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptHistogram));
        }
        ~Histogram()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptHistogram);
            Module1.free(ptHistogram);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptHistogram);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptHistogram == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptHistogram);
                Module1.free(ptHistogram);
                // Clearing the pointer makes a later Dispose return at the null check.
                ptHistogram = null;
            }
            else
            {
                // The finalizer path frees the native memory without calling vsDispose.
                this.FreeStructure();
            }
        }
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
