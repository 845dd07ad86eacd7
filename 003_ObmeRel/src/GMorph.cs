/*
 * Wraps the native gray-scale morphology image tool, which erodes or dilates the pixels of a
 * rectangle in an input image and writes them to an output image. The constructor allocates the
 * native structure and registers it through vsCreateImageTool as a GMorph tool, with its header h
 * and common image-tool block a. Callers adjust the public fields, then call DoIt. DoIt copies the
 * fields into the native structure, runs vsGMorph and reads back the result flags. No pixel data
 * is copied back; the result is in the output image.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public class GMorph : IDisposable
    {
        public enum Operation : int
        {
            /// <summary>
            /// Written to the native eOperation field as this int on every DoIt.
            /// </summary>
            GMORPH_DILATE = 1,
            GMORPH_ERODE = 0
        }
        /// <summary>
        /// Error bits use the low 16 bits and warning bits start at 0x00010000. There are no mask
        /// members here, so test bits one by one.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            GMORPH_INVALID_CAM_IMAGE = 0x00000001, //Invalid camera
            GMORPH_INVALID_STRUCT = 0x00000002, //Invalid GMorph structure
            GMORPH_INVALID_MSB = 0x00000004, //Invalid input MSB
            GMORPH_INVALID_SHIFT = 0x00000008, //Invalid shift operation
            GMORPH_INVALID_OPERATION = 0x00000010, //Invalid operation
            GMORPH_RECT_OUT_BOUND = 0x00000020, //Rectangle out of bounds
            GMORPH_ALLOC_FAILED = 0x00000040, //Allocation failed
            GMORPH_INVALID_ACQUISITION = 0x00000080, //Invalid acquisition
            GMORPH_NO_LICENSE = 0x00000100, //No license
            GMORPH_RECT_CLIPPED = 0x00010000, //Input or Output Rectangle has been clipped
            GMORPH_BIG_CHANGE = 0x00020000, //A large change in value
            GMORPH_SMALL_CHANGE = 0x00040000, //A small change in value
        }

        unsafe private VsStGMorph* ptGMorph;
        unsafe private void* _oInCamImage;
        unsafe private void* _oOutCamImage;
        public vbVsToolRect tToolRect;
        /// <summary>
        /// Where the output is placed in the output image. The constructor sets it to a new array
        /// holding the tool rect's center, so editing it does not move tToolRect.
        /// </summary>
        public double[] dOutCenter = new double[2];
        public int iInMSB;
        public int iOutMSB;
        public int iInShift;
        public Operation eOperation;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public ResultFlags iResultFlags;
        public unsafe GMorph(long oInCamImage, vbVsToolRect vbToolRect, Operation eOperation, long oOutCamImage)
        {
            // The native create call's return value is not checked, so iResultFlags stays OK until
            // the first DoIt.
            ptGMorph = (VsStGMorph*)Module1.malloc((ulong)sizeof(VsStGMorph));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptGMorph->h, VsTools.GMorph, _oInCamImage, _oOutCamImage, &ptGMorph->a);
            tToolRect = vbToolRect;
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            // Both MSBs start at bit 7; CopyInputs sends them on every run.
            iInMSB = iOutMSB = 7;
            this.eOperation = eOperation;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsGMorph(ptGMorph);
            // Flags are read after every run, whatever vsGMorph returned.
            iResultFlags = (ResultFlags)ptGMorph->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            ptGMorph->a.tToolRect = VsNRect.From(tToolRect);
            ptGMorph->a.dOutX = dOutCenter[0];
            ptGMorph->a.dOutY = dOutCenter[1];
            ptGMorph->a.iInMSB = iInMSB;
            ptGMorph->a.iOutMSB = iOutMSB;
            // The output bit plane is fixed at 7 and bit protection is off on every run, whatever
            // the public fields hold.
            ptGMorph->a.iOutBitPlane = 7;
            ptGMorph->a.yProtectBits = 0;
            ptGMorph->a.eInDisplayMode = (int)eInDisplayMode;
            ptGMorph->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptGMorph->iInShift = iInShift;
            ptGMorph->eOperation = (int)eOperation;
        }

        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptGMorph));
        }
        ~GMorph()
        {
            // The finalizer path frees the native memory without calling vsDispose.
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptGMorph);
            Module1.free(ptGMorph);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptGMorph);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptGMorph == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptGMorph);
                Module1.free(ptGMorph);
                // Clearing the pointer makes a later Dispose return at the null check.
                ptGMorph = null;
            }
            else
            {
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
