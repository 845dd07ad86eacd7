using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    /// <summary>
    /// Wraps a native arithmetic struct. ErrorString and Dispose both go through ptArithmetic.
    /// </summary>
    public class Arithmetic : IDisposable
    {
        private unsafe VsStArithmetic* ptArithmetic;
        private unsafe void* _oInCamImageA;
        private unsafe void* _oInCamImageB;
        private unsafe void* _oOutCamImage;

        public vbVsToolRect tToolRectA;
        public double[] dCenterB;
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
            ARITH_ADD = 0
        }

        /// <summary>
        /// The upper bits (0x10000 to 0x40000) report change or clipping. The lower bits report
        /// failures.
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
        /// The message is taken from the native struct, not from iResultFlags.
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
        /// On .NET Framework 4, this attribute lets a catch in this method see corrupted-state
        /// exceptions such as access violations.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(bool p)
        {
            if (p == true)
            {
                // vsDispose reads the struct, so it must run before free releases that memory.
                vsDispose(ptArithmetic);
                free(ptArithmetic);
            }
            else
            {
                // The false path only frees the struct memory.
                FreeArithmetic();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
    }
}
