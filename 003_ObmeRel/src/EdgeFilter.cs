/*
 * Wraps a native edge filter that reads a rectangle of one image and writes its output into a
 * second image. The constructor allocates the struct, creates it through the generic
 * vsCreateImageTool with its header and argument block, and stores its own arguments in public
 * fields. DoIt copies the fields into the struct, runs vsEdgeFilter and reads back only the result
 * flags, since the output lands in the image. The class has no InitInputs, so settings not passed
 * to the constructor start at their C# defaults rather than native ones.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public class EdgeFilter : IDisposable
    {

        /// <summary>
        /// Native struct owned from the constructor until Dispose frees it and nulls the pointer.
        /// </summary>
        unsafe VsStEdgeFilter* ptEdgeFilter;

        /// <summary>
        /// Input and output image pointers handed to vsCreateImageTool, kept as passed.
        /// </summary>
        unsafe void* _oInCamImage;
        unsafe void* _oOutCamImage;
        public vbVsToolRect tToolRect;
        /// <summary>
        /// Output position as X then Y, sent as dOutX and dOutY. The constructor starts it at the
        /// tool rect's center, so by default the output is placed at the same spot as the input.
        /// </summary>
        public double[] dOutCenter;
        public int iInShift;
        public int iInMSB;
        /// <summary>
        /// Sent as an int. Every alias here resolves to 0 or 1; for example, Canny and FILTER_SOBEL
        /// both equal EFILTER_SOBEL.
        /// </summary>
        public enum Method
        {
            EFILTER_CROSS_GRADIENT = 0x01,
            EFILTER_SOBEL = 0,
            // Other names the callers use for the values above.
            FILTER_SOBEL = EFILTER_SOBEL, METHOD_SOBEL_ABS_SUM = EFILTER_SOBEL, Canny = EFILTER_SOBEL, BACK_DIFF = EFILTER_CROSS_GRADIENT, CPV_EDGEFILTER_MEANABSDEV = EFILTER_CROSS_GRADIENT
        }
        public Method eMethod;
        /// <summary>
        /// Set once by the constructor from iThreshold (for example, 40 gives 1 and 0 or below
        /// gives 0) and not recomputed when iThreshold changes later.
        /// </summary>
        public int yThreshold;
        public int iThreshold;
        public int iOutShift;
        public int iOutBitPlane;
        public int yProtectBits;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public enum ResultFlags
        {
            OK = 0x00,
            EFILTER_SMALL_CHANGE = 0x80000,
            EFILTER_BIG_CHANGE = 0x40000,
            EFILTER_LOAD_LUT = 0x20000,
            EFILTER_RECT_CLIPPED = 0x10000,
            EFILTER_NO_LICENSE = 0x1000,
            EFILTER_UNSUPPORTED = 0x0800,
            EFILTER_INVALID_ACQUISITION = 0x0400,
            EFILTER_INVALID_PROTECT = 0x0200,
            EFILTER_ALLOC_FAILED = 0x0100,
            EFILTER_RECT_OUT_BOUND = 0x80,
            EFILTER_INVALID_RECT = 0x40,
            EFILTER_INVALID_BITPLANE = 0x20,
            EFILTER_INVALID_OPTION = 0x10,
            EFILTER_INVALID_SHIFT = 0x08,
            EFILTER_INVALID_MSB = 0x04,
            EFILTER_INVALID_STRUCT = 0x02,
            EFILTER_INVALID_CAM_IMAGE = 0x01
        }
        /// <summary>
        /// Stays OK until the first DoIt reads the native flags.
        /// </summary>
        public ResultFlags iResultFlags;
        /// <summary>
        /// vbToolRect.dCenter must hold at least two entries, because both are read to build
        /// dOutCenter.
        /// </summary>
        public unsafe EdgeFilter(long oInCamImage, int iInMSB, vbVsToolRect vbToolRect, Method eMethod, int iThreshold, long oOutCamImage, int iOutBitPlane, int yProtectBits)
        {
            ptEdgeFilter = (VsStEdgeFilter*)Module1.malloc((ulong)sizeof(VsStEdgeFilter));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            // The header h and argument block a are passed by address, so the generic create call
            // fills them inside this struct.
            Module1.vsCreateImageTool(&ptEdgeFilter->h, VsTools.EdgeFilter, _oInCamImage, _oOutCamImage, &ptEdgeFilter->a);
            tToolRect = vbToolRect;
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            this.iInMSB = iInMSB;
            this.eMethod = eMethod;
            this.iThreshold = iThreshold;
            yThreshold = iThreshold > 0 ? 1 : 0;
            this.iOutBitPlane = iOutBitPlane;
            this.yProtectBits = yProtectBits;
        }

        /// <summary>
        /// Flags are read back whatever the native result is; the native return value is passed to
        /// the caller unchanged.
        /// </summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsEdgeFilter(ptEdgeFilter);
            iResultFlags = (ResultFlags)ptEdgeFilter->h.iResultFlags;
            return iRetVal;
        }

        /// <summary>
        /// The rect and output placement go into the shared argument block a, and the shift, method
        /// and threshold settings go into the filter's own fields. All of them are rewritten on
        /// each DoIt.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptEdgeFilter->a.tToolRect = VsNRect.From(tToolRect);
            ptEdgeFilter->a.dOutX = dOutCenter[0];
            ptEdgeFilter->a.dOutY = dOutCenter[1];
            ptEdgeFilter->a.iInMSB = iInMSB;
            ptEdgeFilter->a.iOutMSB = iOutBitPlane;
            ptEdgeFilter->a.iOutBitPlane = iOutBitPlane;
            ptEdgeFilter->a.yProtectBits = yProtectBits;
            ptEdgeFilter->a.eInDisplayMode = (int)eInDisplayMode;
            ptEdgeFilter->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptEdgeFilter->iInShift = iInShift;
            ptEdgeFilter->eMethod = (int)eMethod;
            ptEdgeFilter->yThreshold = yThreshold;
            ptEdgeFilter->iThreshold = iThreshold;
            ptEdgeFilter->iOutShift = iOutShift;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi returns null if the native call gives a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptEdgeFilter)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptEdgeFilter);
        }

        /// <summary>
        /// Returns at once when already disposed. Only the disposing path calls vsDispose before
        /// freeing the memory.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptEdgeFilter == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptEdgeFilter);
                Module1.free(ptEdgeFilter);
            }
            else
            {
                FreeNative();
            }
            ptEdgeFilter = null;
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
