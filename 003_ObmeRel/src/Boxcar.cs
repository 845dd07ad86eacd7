/*
 * Wraps a native image-to-image tool that vsBoxcar runs over an input and an output camera image,
 * using a tool rect and a kernel radius. The constructor mallocs the tool structure and passes
 * vsCreateImageTool the addresses of its header h and shared arguments a. Callers set the public
 * fields and call DoIt. DoIt pushes the fields into the structure through CopyInputs, runs
 * vsBoxcar and reads the result flags back. A field edited between runs takes effect only at the
 * next DoIt. Dispose(true) calls vsDispose, frees the block and clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Boxcar : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// OK is zero and every other member is a single bit. A value cast from the native int
            /// can therefore hold several bits at once, so test it with a bitwise AND; a mix of
            /// bits matches no single member.
            /// </summary>
            OK = 0,
            BOXCAR_RECT_CLIPPED = 0x00010000,
            BOXCAR_NO_LICENSE = 0x00000040,
            BOXCAR_INVALID_ACQUISITION = 0x00000020,
            BOXCAR_ALLOC_FAILED = 0x00000010,
            BOXCAR_RECT_OUT_BOUND = 0x00000008,
            BOXCAR_INVALID_KERNEL_SIZE = 0x00000004,
            BOXCAR_INVALID_STRUCT = 0x00000002,
            BOXCAR_INVALID_CAM_IMAGE = 0x00000001,
        }

        unsafe private VsStBoxcar* ptBoxcar; // Tool Structure Pointer

        // data structure for the object
        unsafe private void* _oInCamImage = null;
        unsafe private void* _oOutCamImage = null;

        public vbVsToolRect tToolRect;
        /// <summary>
        /// Output position, X at index 0 and Y at 1, sent as dOutX and dOutY. The constructor
        /// replaces this array with values copied from the rect center, so later edits to
        /// tToolRect.dCenter do not move it.
        /// </summary>
        public double[] dOutCenter = new double[2];
        public int iKernelRadius;

        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;

        public ResultFlags iResultFlags;

        public unsafe Boxcar(long oInCamImage, vbVsToolRect vbToolRect, int iKernelRadius, long oOutCamImage)
        {
            // The structure lives in malloc memory, which the garbage collector does not move, so
            // its address stays fixed for the native calls.
            ptBoxcar = (VsStBoxcar*)Module1.malloc((ulong)sizeof(VsStBoxcar));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptBoxcar->h, VsTools.Boxcar, _oInCamImage, _oOutCamImage, &ptBoxcar->a);
            tToolRect = vbToolRect;
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            this.iKernelRadius = iKernelRadius;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsBoxcar(ptBoxcar);
            // The flags are read whatever iRetVal is, so iResultFlags describes the latest run.
            iResultFlags = (ResultFlags)ptBoxcar->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            ptBoxcar->a.tToolRect = VsNRect.From(tToolRect);
            ptBoxcar->a.dOutX = dOutCenter[0];
            ptBoxcar->a.dOutY = dOutCenter[1];
            // Both MSB values and the output bit plane are set to 7 and bit protection to 0 on
            // every run; no public field here changes them.
            ptBoxcar->a.iInMSB = 7;
            ptBoxcar->a.iOutMSB = 7;
            ptBoxcar->a.iOutBitPlane = 7;
            ptBoxcar->a.yProtectBits = 0;
            ptBoxcar->a.eInDisplayMode = (int)eInDisplayMode;
            ptBoxcar->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptBoxcar->iKernelRadius = iKernelRadius;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptBoxcar))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptBoxcar);
            Module1.free(ptBoxcar);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptBoxcar);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            // With p false, only free runs: vsDispose is skipped and ptBoxcar is not cleared.
            if (p == false)  // stack unwind
            {
                ReleaseUnmanagedObject();
            }
            else if (ptBoxcar != null) // real dispose
            {
                Module1.vsDispose(ptBoxcar);
                Module1.free(ptBoxcar);
                // Clearing the pointer makes a second Dispose call skip this branch instead of
                // disposing and freeing again.
                ptBoxcar = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
