/*
 * Runs a native two-image arithmetic operation (add, subtract, logic, min/max, LUT and others)
 * from managed settings. The constructor allocates a native tool struct and lets vsCreateImageTool
 * set up its header and common arguments for image A and the output image, then seeds the public
 * fields. Callers may change those fields freely between runs, because DoIt copies all of them
 * into the struct through CopyInputs just before each vsArithmetic call and reads the result flags
 * back afterwards. The struct belongs to this object until Dispose frees it.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public class Arithmetic : IDisposable
    {
        /// <summary>
        /// Native tool struct holding the header h (result flags), the common arguments a, and the
        /// image-B and operation fields; it is null after Dispose, which is how Dispose knows it
        /// has already run.
        /// </summary>
        private unsafe VsStArithmetic* ptArithmetic;
        private unsafe void* _oInCamImageA;
        private unsafe void* _oInCamImageB;
        private unsafe void* _oOutCamImage;

        public vbVsToolRect tToolRectA;
        /// <summary>
        /// Centre of the region read from image B, in its own array, so changing it does not move
        /// tToolRectA's centre.
        /// </summary>
        public double[] dCenterB;
        /// <summary>
        /// Where the result is placed in the output image; copied to a.dOutX and a.dOutY on every
        /// run.
        /// </summary>
        public double[] dOutCenter;
        public int iInMSB_A;
        public int iInMSB_B;
        public int iOutMSB;
        public int iOutShift;
        public Operation eOperation;
        public int iLUTNum;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public ResultFlags iResultFlags;
        /// <summary>
        /// Values reach the native struct as plain ints; the aliases below are extra names for the
        /// same numbers, and OPERATION_ABS_DIFF (11) is the one alias without an ARITH_ name of its
        /// own.
        /// </summary>
        public enum Operation
        {
            ARITH_SUBTRACT_CLIP = 10,
            ARITH_MULTIPLY = 9,
            ARITH_XOR = 8,
            ARITH_AND = 7,
            ARITH_OR = 6,
            ARITH_LUT16 = 5,
            ARITH_ACCUMULATE = 4,
            ARITH_MINIMUM = 3,
            ARITH_MAXIMUM = 2,
            ARITH_SUBTRACT = 1,
            ARITH_ADD = 0,
            // Other names the callers use for the values above.
            subtraction = ARITH_SUBTRACT, SUBTRACT = ARITH_SUBTRACT, addition = ARITH_ADD, ADD = ARITH_ADD, SUBTRACT_CLIP = ARITH_SUBTRACT_CLIP, AND = ARITH_AND, OR = ARITH_OR, XOR = ARITH_XOR, MAX = ARITH_MAXIMUM, MIN = ARITH_MINIMUM, OPERATION_ABS_DIFF = 11
        }

        public enum eRetCodes
        {
            Success = 0
        }

        /// <summary>
        /// Flag values, combined bitwise in iResultFlags after each DoIt.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0,
            ARITH_SMALL_CHANGE = 0x040000,
            ARITH_BIG_CHANGE = 0x020000,
            ARITH_RECT_CLIPPED = 0x010000,
            ARITH_NO_LICENSE = 0x000400,
            ARITH_UNEQUAL_PIXEL_DEPTHS = 0x000200,
            ARITH_ALLOC_FAILED = 0x000100,
            ARITH_UNDEFINED_LUT = 0x000080,
            ARITH_INVALID_ACQUISITION = 0x000040,
            ARITH_INVALID_OPTION = 0x000020,
            ARITH_RECT_OUT_BOUND = 0x000010,
            ARITH_INVALID_SHIFT_VALUE = 0x000008,
            ARITH_INVALID_MSB = 0x000004,
            ARITH_INVALID_STRUCT = 0x000002,
            ARITH_INVALID_CAM_IMAGE = 0x000001,
        }
        /// <summary>
        /// The image arguments are native image handles passed as numbers. The output image is
        /// bound at creation, while image B is only stored and handed over on each DoIt. All three
        /// MSB settings start at 7 and both centres start at the tool rect's centre: a rect centred
        /// at (120, 80) reads B at (120, 80) and writes the result at (120, 80).
        /// </summary>
        public unsafe Arithmetic(long oInCamImageA, long oInCamImageB, vbVsToolRect vbToolRect, Operation eOperation, long oOutCamImage)
        {
            // Only the header and common arguments are filled by vsCreateImageTool next; the
            // remaining fields are set by CopyInputs before each run.
            ptArithmetic = (VsStArithmetic*)Module1.malloc((ulong)sizeof(VsStArithmetic));
            _oInCamImageA = (void*)oInCamImageA;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptArithmetic->h, VsTools.Arithmetic, _oInCamImageA, _oOutCamImage, &ptArithmetic->a);
            _oInCamImageB = (void*)oInCamImageB;
            tToolRectA = vbToolRect;
            dCenterB = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            iInMSB_A = iInMSB_B = iOutMSB = 7;
            this.eOperation = eOperation;
        }

        /// <summary>
        /// Returns the native return value; iResultFlags is refreshed from the header after every
        /// call, whatever that value is.
        /// </summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsArithmetic(ptArithmetic);
            iResultFlags = (ResultFlags)ptArithmetic->h.iResultFlags;
            return iRetVal;
        }

        /// <summary>
        /// Overwrites every input field of the native struct, so settings changed since the last
        /// run take effect. Image A's MSB goes to the common argument and B's to its own field. The
        /// output bit plane is fixed at 7 and the protect bits at 0 here.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptArithmetic->a.tToolRect = VsNRect.From(tToolRectA);
            ptArithmetic->a.dOutX = dOutCenter[0];
            ptArithmetic->a.dOutY = dOutCenter[1];
            ptArithmetic->a.iInMSB = iInMSB_A;
            ptArithmetic->a.iOutMSB = iOutMSB;
            ptArithmetic->a.iOutBitPlane = 7;
            ptArithmetic->a.yProtectBits = 0;
            ptArithmetic->a.eInDisplayMode = (int)eInDisplayMode;
            ptArithmetic->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptArithmetic->pImageB = _oInCamImageB;
            ptArithmetic->dBX = dCenterB[0];
            ptArithmetic->dBY = dCenterB[1];
            ptArithmetic->iInMSB_B = iInMSB_B;
            ptArithmetic->iOutShift = iOutShift;
            ptArithmetic->eOperation = (int)eOperation;
            ptArithmetic->iLUTNum = iLUTNum;
        }

        /// <summary>
        /// Asks the native library for the text of the tool's last result and copies the ANSI
        /// string into a managed string.
        /// </summary>
        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            _pcTemp = vsErrorString(ptArithmetic);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        private unsafe void FreeArithmetic()
        {
            free(ptArithmetic);
        }

        /// <summary>
        /// Returns at once when the struct is already gone, so repeated calls do nothing. With p
        /// true the native tool is disposed before its memory is freed; with p false only the
        /// memory is freed. The pointer is cleared in both cases.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(bool p)
        {
            if (ptArithmetic == null)
                return;
            if (p == true)
            {
                vsDispose(ptArithmetic);
                free(ptArithmetic);
            }
            else
            {
                FreeArithmetic();
            }
            ptArithmetic = null;
        }

        /// <summary>
        /// Frees the native resources now and takes the object off the finalization queue.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
    }
}
