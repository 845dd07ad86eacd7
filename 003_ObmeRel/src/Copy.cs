/*
 * Wraps a native copy tool that moves a rectangle of an input camera image into an output image.
 * It offers zoom, mirroring, bit depth, pyramid and bit-protection settings. The constructor
 * mallocs the structure, creates the tool through vsCreateImageTool and sets the defaults: output
 * MSB 7, bit depth 8, zoom 1 on both axes, output at the rect center, and the caller's world-space
 * flag and input MSB. DoIt sends every public setting through CopyInputs, runs vsCopy and reads
 * the result flags back. Dispose(true) releases the tool and clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Copy : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// OK is zero and every other member is a single bit, so native flags are tested with a
            /// bitwise AND.
            /// </summary>
            OK = 0,
            COPY_PIPE_REBUILT = 0x00100000,
            COPY_BIT_DEPTH_CLIPPED = 0x00080000,
            COPY_OUTPUT_RECT_CLIPPED = 0x00040000,
            COPY_INPUT_RECT_CLIPPED = 0x00020000,
            COPY_INVALID_ACQUISITION = 0x00000800,
            COPY_INVALID_ZOOM_FACTOR = 0x00000400,
            COPY_INVALID_OUTPUT_RECT = 0x00000200,
            COPY_INVALID_INPUT_RECT = 0x00000100,
            COPY_INVALID_PROTECTION = 0x00000080,
            COPY_INVALID_PYRAMID = 0x00000040,
            COPY_INVALID_BIT_DEPTH = 0x00000020,
            COPY_INVALID_OUTPUT_MSB = 0x00000010,
            COPY_INVALID_INPUT_MSB = 0x00000008,
            COPY_INVALID_OBJECT = 0x00000004,
            COPY_ALLOC_FAILED = 0x00000002,
            COPY_INVALID_CAM_IMAGE = 0x00000001,
        }

        unsafe private _VsStCopy* ptCopy; // Tool Structure Pointer

        // data structure for the object
        unsafe private void* _oInCamImage = null;
        unsafe private void* _oOutCamImage = null;

        public int yWorldSpace;
        public vbVsToolRect tToolRect;
        /// <summary>
        /// Output position, X at index 0 and Y at 1. The constructor fills it with values copied
        /// from the rect center.
        /// </summary>
        public double[] dOutCenter = new double[2];
        public int iInMSB;
        public int iOutMSB;
        public int iBitDepth;
        /// <summary>
        /// yProtection is sent as yProtectBits, which Boxcar and Convolve set to 0 instead.
        /// </summary>
        public int yProtection ;
        public double dXZoom ;
        public double dYZoom ;
        /// <summary>
        /// yPyramid, yMirrorH and yMirrorV start at 0 because the constructor leaves them at their
        /// default.
        /// </summary>
        public int yPyramid ;
        public int yMirrorH ;
        public int yMirrorV ;

        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;

        public ResultFlags iResultFlags;

        public unsafe Copy(long oInCamImage, int iInMSB, vbVsToolRect vbToolRect, int yWorldSpace, long oOutCamImage)
        {
            // The structure lives in malloc memory, which the garbage collector does not move, so
            // its address stays fixed for the native calls.
            ptCopy = (_VsStCopy*)Module1.malloc((ulong)sizeof(_VsStCopy));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptCopy->h, VsTools.Copy, _oInCamImage, _oOutCamImage, &ptCopy->a);
            tToolRect = vbToolRect;
            // Copying the doubles keeps the output position independent of later edits to
            // vbToolRect.dCenter.
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            this.iInMSB = iInMSB;
            iOutMSB = 7;
            iBitDepth = 8;
            // The chained assignment sets both zoom factors to 1.
            dXZoom = dYZoom = 1;
            this.yWorldSpace = yWorldSpace;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsCopy(ptCopy);
            // Flags are read whatever iRetVal is, so they reflect the latest run.
            iResultFlags = (ResultFlags)ptCopy->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            // The shared arguments a are filled first, then the copy-specific fields.
            ptCopy->a.tToolRect = VsNRect.From(tToolRect);
            ptCopy->a.dOutX = dOutCenter[0];
            ptCopy->a.dOutY = dOutCenter[1];
            ptCopy->a.iInMSB = iInMSB;
            ptCopy->a.iOutMSB = iOutMSB;
            // The output bit plane is set to 7 on every run; no public field changes it.
            ptCopy->a.iOutBitPlane = 7;
            ptCopy->a.yProtectBits = yProtection;
            ptCopy->a.eInDisplayMode = (int)eInDisplayMode;
            ptCopy->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptCopy->yWorldSpace = yWorldSpace;
            ptCopy->iBitDepth = iBitDepth;
            ptCopy->dXZoom = dXZoom;
            ptCopy->dYZoom = dYZoom;
            ptCopy->yPyramid = yPyramid;
            ptCopy->yMirrorH = yMirrorH;
            ptCopy->yMirrorV = yMirrorV;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptCopy))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptCopy);
            Module1.free(ptCopy);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptCopy);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and ptCopy is left set.
                ReleaseUnmanagedObject();
            }
            else if (ptCopy != null) // real dispose
            {
                Module1.vsDispose(ptCopy);
                Module1.free(ptCopy);
                // Once the pointer is cleared, a repeated Dispose(true) skips the release.
                ptCopy = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
