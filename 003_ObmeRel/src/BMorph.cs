/*
 * Runs native binary morphology (erode, dilate, boundary or a user map) on one bit plane of an
 * image region and writes to a bit plane of an output image. The constructor allocates the native
 * struct, binds the input and output images with vsCreateImageTool, and stores the bit planes,
 * operation and protect mask. DoIt copies every setting into the struct through CopyInputs, calls
 * vsBMorph and reads back the result flags. Dispose frees the struct.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public class BMorph : IDisposable
    {
        private unsafe VsStBMorph* ptBMorph;
        private unsafe void* _oInCamImage;
        private unsafe void* _oOutCamImage;

        public vbVsToolRect tToolRect;
        /// <summary>
        /// Output location. It starts as a copy of the tool rect's centre in its own array, so it
        /// can be moved without moving the rect.
        /// </summary>
        public double[] dOutCenter;
        public int iInBitPlane;
        public Operation eOperation;
        public int iMapIndex;
        public int iOutBitPlane;
        public int yProtectBits;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public ResultFlags iResultFlags;
        /// <summary>
        /// Aliases share numbers: ERODE and MORPH_EROSION7 are 0 and DIALATE is 1. The value
        /// reaches the native struct as an int.
        /// </summary>
        public enum Operation
        {
            BMORPH_USER = 3,
            BMORPH_BOUNDARY = 2,
            BMORPH_DILATE = 1,
            BMORPH_ERODE = 0,
            // Other names the callers use for the values above.
            ERODE = BMORPH_ERODE, MORPH_EROSION7 = BMORPH_ERODE, DIALATE = BMORPH_DILATE
        }

        /// <summary>
        /// BMORPH_DEV_AU equals OK (0), and BMORPH_DEV_AP shares 0x000001 with
        /// BMORPH_INVALID_CAM_IMAGE, so a flag value of 1 can print under either name.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0,
            BMORPH_DEV_AP = 1,
            BMORPH_DEV_AU = 0,
            BMORPH_SMALL_CHANGE = 0x040000,
            BMORPH_BIG_CHANGE = 0x020000,
            BMORPH_RECT_CLIPPED = 0x010000,
            BMORPH_NO_LICENSE = 0x000100,
            BMORPH_INVALID_ACQUISITION = 0x000080,
            BMORPH_ALLOC_FAILED = 0x000040,
            BMORPH_RECT_OUT_BOUND = 0x000020,
            BMORPH_INVALID_PROTECT = 0x000010,
            BMORPH_INVALID_OPERATION = 0x000008,
            BMORPH_INVALID_BITPLANE = 0x000004,
            BMORPH_INVALID_STRUCT = 0x000002,
            BMORPH_INVALID_CAM_IMAGE = 0x000001,
        }
        /// <summary>
        /// iMapIndex and both display modes keep the default 0 until the caller sets them.
        /// </summary>
        public unsafe BMorph(long oInCamImage, int iInBitPlane, vbVsToolRect vbToolRect, Operation eOperation, long oOutCamImage, int iOutBitPlane, int yProtectBits)
        {
            ptBMorph = (VsStBMorph*)Module1.malloc((ulong)sizeof(VsStBMorph));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptBMorph->h, VsTools.BMorph, _oInCamImage, _oOutCamImage, &ptBMorph->a);
            tToolRect = vbToolRect;
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            this.iInBitPlane = iInBitPlane;
            this.eOperation = eOperation;
            this.iOutBitPlane = iOutBitPlane;
            this.yProtectBits = yProtectBits;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsBMorph(ptBMorph);
            iResultFlags = (ResultFlags)ptBMorph->h.iResultFlags;
            return iRetVal;
        }

        /// <summary>
        /// The input bit plane fills both the common iInMSB and the tool's own iInBitPlane. The
        /// output bit plane fills both iOutMSB and iOutBitPlane, so plane 3 in and plane 5 out give
        /// iInMSB 3, iOutMSB 5 and iOutBitPlane 5.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptBMorph->a.tToolRect = VsNRect.From(tToolRect);
            ptBMorph->a.dOutX = dOutCenter[0];
            ptBMorph->a.dOutY = dOutCenter[1];
            ptBMorph->a.iInMSB = iInBitPlane;
            ptBMorph->a.iOutMSB = iOutBitPlane;
            ptBMorph->a.iOutBitPlane = iOutBitPlane;
            ptBMorph->a.yProtectBits = yProtectBits;
            ptBMorph->a.eInDisplayMode = (int)eInDisplayMode;
            ptBMorph->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptBMorph->iInBitPlane = iInBitPlane;
            ptBMorph->eOperation = (int)eOperation;
            ptBMorph->iMapIndex = iMapIndex;
        }

        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            _pcTemp = vsErrorString(ptBMorph);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        private unsafe void FreeBMorph()
        {
            free(ptBMorph);
        }

        /// <summary>
        /// Returns early when the struct is already freed. With p true the native tool is disposed
        /// and then freed; otherwise only the memory is freed. The pointer is cleared in both
        /// branches.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(bool p)
        {
            if (ptBMorph == null)
            {
                return;
            }
            if (p == true)
            {
                vsDispose(ptBMorph);
                free(ptBMorph);
                ptBMorph = null;
            }
            else
            {
                FreeBMorph();
                ptBMorph = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
    }
}
