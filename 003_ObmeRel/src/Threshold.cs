/*
 * Wraps the native threshold image tool, which turns gray pixels inside a rectangle into a binary
 * result in a chosen bit plane of an output image. The constructor allocates the native structure,
 * registers it through vsCreateImageTool as a Threshold tool, and stores the caller's MSB,
 * thresholds, output bit plane and protect setting. DoIt copies the public fields into the common
 * image-tool block and the threshold fields, runs vsThreshold and reads back the result flags. The
 * binary result is written only to the output image.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public class Threshold : IDisposable
    {
        /// <summary>
        /// Error bits use the low 16 bits and warning bits start at 0x00010000.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            THRESHOLD_INVALID_CAM_IMAGE = 0x00000001, //Invalid camera
            THRESHOLD_INVALID_STRUCT = 0x00000002, //Invalid Threshold structure
            THRESHOLD_INVALID_BITPLANE = 0x00000004, //Invalid Output bit plane
            THRESHOLD_INVALID_MSB = 0x00000008, //Invalid input MSB
            THRESHOLD_INVALID_PROTECT = 0x00000010, //Invalid protect bits operation
            THRESHOLD_RECT_OUT_BOUND = 0x00000020, //Rectangle out of bounds
            THRESHOLD_INVALID_ACQUISITION = 0x00000040, //Invalid acquisition
            THRESHOLD_ALLOC_FAILED = 0x00000080, //Allocation failed
            THRESHOLD_NO_LICENSE = 0x00000100, //No license
            THRESHOLD_RECT_CLIPPED = 0x00010000, //Input or Output Rectangle has been clipped
            THRESHOLD_BIG_CHANGE = 0x00020000, //A large change in value
            THRESHOLD_SMALL_CHANGE = 0x00040000, //A small change in value
        }

        /// <summary>The input or output bit plane that the callers name: the gray image's most significant bit.</summary>
        public enum Mode
        {
            Threshold = 7
        }

        unsafe private VsStThreshold* ptThreshold;
        unsafe private void* _oInCamImage;
        unsafe private void* _oOutCamImage;
        /// <summary>
        /// Set to 7 by the constructor; CopyInputs does not send this field or iMaxOutBitPlane to
        /// the native structure.
        /// </summary>
        public int iMaxInMSB;
        public int iMaxOutBitPlane;
        public vbVsToolRect tToolRect;
        /// <summary>
        /// The output position is a new array copied from the tool rect's center at construction,
        /// so later edits to one do not change the other.
        /// </summary>
        public double[] dOutCenter = new double[2];
        public int iInMSB;
        public int yProtectBits;
        public int iOutBitPlane;
        /// <summary>
        /// Sent to the native lBlackToWhite field on each DoIt, together with lWhiteToBlack.
        /// </summary>
        public int lBlackToWhite;
        public int lWhiteToBlack;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public ResultFlags iResultFlags;
        public unsafe Threshold(long oInCamImage, int iInMSB, int lBlackToWhite, int lWhiteToBlack, vbVsToolRect vbToolRect, long oOutCamImage, int iOutBitPlane, int yProtectBits)
        {
            ptThreshold = (VsStThreshold*)Module1.malloc((ulong)sizeof(VsStThreshold));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            // The native create call's return value is not checked, so iResultFlags stays OK until
            // the first DoIt.
            Module1.vsCreateImageTool(&ptThreshold->h, VsTools.Threshold, _oInCamImage, _oOutCamImage, &ptThreshold->a);
            tToolRect = vbToolRect;
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            iMaxInMSB = 7;
            iMaxOutBitPlane = 7;
            this.iInMSB = iInMSB;
            this.lBlackToWhite = lBlackToWhite;
            this.lWhiteToBlack = lWhiteToBlack;
            this.iOutBitPlane = iOutBitPlane;
            this.yProtectBits = yProtectBits;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsThreshold(ptThreshold);
            // Flags are read after every run, whatever vsThreshold returned.
            iResultFlags = (ResultFlags)ptThreshold->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            ptThreshold->a.tToolRect = VsNRect.From(tToolRect);
            ptThreshold->a.dOutX = dOutCenter[0];
            ptThreshold->a.dOutY = dOutCenter[1];
            ptThreshold->a.iInMSB = iInMSB;
            // Both the output MSB and the output bit plane take iOutBitPlane, so the result goes
            // to that single bit.
            ptThreshold->a.iOutMSB = iOutBitPlane;
            ptThreshold->a.iOutBitPlane = iOutBitPlane;
            ptThreshold->a.yProtectBits = yProtectBits;
            ptThreshold->a.eInDisplayMode = (int)eInDisplayMode;
            ptThreshold->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptThreshold->lBlackToWhite = lBlackToWhite;
            ptThreshold->lWhiteToBlack = lWhiteToBlack;
        }

        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptThreshold));
        }
        ~Threshold()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptThreshold);
            Module1.free(ptThreshold);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptThreshold);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptThreshold == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptThreshold);
                Module1.free(ptThreshold);
                // Clearing the pointer makes a later Dispose return at the null check.
                ptThreshold = null;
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
