/*
 * Wraps a native clear-grip check built from a camera image, a byte mask and a position. The
 * constructor mallocs the structure and lets vsCreateClearGrip fill it. It then seeds the center
 * and edge threshold fields from what that call left there. DoIt copies every public input into
 * the structure, runs vsClearGrip and copies the results back. It always refreshes iResultFlags,
 * but reads area and edge count only when the run returns 0. Dispose(true) releases the structure
 * and clears the pointer, so a repeated call returns at once.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public partial class ClearGrip : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// OK is zero and every other member is a single bit, so native flags are tested with a
            /// bitwise AND.
            /// </summary>
            OK = 0,
            CLEARGRIP_RECT_CLIPPED = 0x00010000,
            CLEARGRIP_WRITERECT_FAILED = 0x00000200,
            CLEARGRIP_SUBTOOL_FAILED = 0x00000040,
            CLEARGRIP_ALLOC_FAILED = 0x00000020,
            CLEARGRIP_NO_LICENSE = 0x00000010,
            CLEARGRIP_RECT_OUT_BOUND = 0x00000008,
            CLEARGRIP_EMPTY_MASK = 0x00000004,
            CLEARGRIP_EMPTY_RECT = 0x00000002,
            CLEARGRIP_INVALID_CAM_IMAGE = 0x00000001,
        }

        /// <summary>
        /// Display stage sent as iShowStage. These are plain values from 0 to 4, not combinable
        /// bits: 3 is its own stage, not 1 and 2 together.
        /// </summary>
        public enum ShowOptions : int
        {
            CLEARGRIP_DISPLAY_ANDED_IMAGE = 0x00000004,
            CLEARGRIP_DISPLAY_EDGE_IMAGE = 0x00000003,
            CLEARGRIP_DISPLAY_TRANSFORMED = 0x00000002,
            CLEARGRIP_DISPLAY_MASK = 0x00000001,
            CLEARGRIP_DISPLAY_NONE = 0x00000000,
        }

        unsafe private VsStClearGrip* ptClearGrip; // Tool Structure Pointer

        // data structure for the object
        unsafe private void* _oCamImage = null;

        /// <summary>
        /// dAngle is not read from the structure by the constructor, so it starts at 0 until a
        /// caller sets it.
        /// </summary>
        public double dAngle ;
        public double dCenterX ;
        public double dCenterY ;
        public int iEdgeThreshold;

        public DisplayMode eDisplayMode;
        public int yShowBox;
        public int iFootPrintShow;
        public ShowOptions iShowStage;

        // the outputs
        public int iArea;
        public int iEdgeCount;
        public ResultFlags iResultFlags;

        /// <summary>
        /// Runs one clear-grip check. Inputs are pushed into the native structure first, so a field
        /// changed after DoIt returns has no effect until the next call.
        /// </summary>
        /// <summary>The check for the gripper whose footprint is the mask's white pixels, made for position (x, y).</summary>
        unsafe public ClearGrip(long oCamImage, byte[] pbMask, float fX, float fY)
        {
            // The structure is allocated before vsCreateClearGrip so that call has memory to fill.
            ptClearGrip = (VsStClearGrip*)Module1.malloc((ulong)sizeof(VsStClearGrip));
            _oCamImage = (void*)oCamImage;
            int iRetVal = Module1.vsCreateClearGrip(_oCamImage, pbMask, fX, fY, ptClearGrip);
            // Taking these values from the freshly created structure means DoIt sends them back
            // unchanged unless the caller edits the fields.
            dCenterX = ptClearGrip->dCenterX;
            dCenterY = ptClearGrip->dCenterY;
            iEdgeThreshold = ptClearGrip->iEdgeThreshold;
            // A nonzero return raises no exception; the failure shows only as
            // CLEARGRIP_INVALID_CAM_IMAGE in iResultFlags.
            if (iRetVal != 0)
            {
                iResultFlags = ResultFlags.CLEARGRIP_INVALID_CAM_IMAGE;
            }
        }

        unsafe void CopyInputs()
        {
            ptClearGrip->dAngle = dAngle;
            ptClearGrip->dCenterX = dCenterX;
            ptClearGrip->dCenterY = dCenterY;
            ptClearGrip->iEdgeThreshold = iEdgeThreshold;
            // Enum fields are sent as their int values.
            ptClearGrip->eDisplayMode = (int)eDisplayMode;
            ptClearGrip->yShowBox = yShowBox;
            ptClearGrip->iFootPrintShow = iFootPrintShow;
            ptClearGrip->iShowStage = (int)iShowStage;
        }

        unsafe void CopyOutputs(int yUpdateMarkings)
        {
            // Flags are read on every run. The early return below keeps iArea and iEdgeCount from
            // the last successful run when yUpdateMarkings is 0.
            iResultFlags = (ResultFlags)ptClearGrip->h.iResultFlags;
            if (yUpdateMarkings == 0) return;
            iArea = ptClearGrip->iArea;
            iEdgeCount = ptClearGrip->iEdgeCount;
        }

        unsafe public int DoIt()
        {
            CopyInputs();
            int iStatus = Module1.vsClearGrip(ptClearGrip);
            // Status 0 gives yUpdateMarkings 1. Any other status, for example 2, gives 0, and the
            // output counts stay as they were.
            int yUpdateMarkings = iStatus == 0 ? 1 : 0;
            CopyOutputs(yUpdateMarkings);
            return iStatus;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptClearGrip))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptClearGrip);
            Module1.free(ptClearGrip);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptClearGrip);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and the pointer is left set.
                ReleaseUnmanagedObject();
            }
            else // real dispose
            {
                // Returning on a null pointer lets Dispose be called more than once.
                if (ptClearGrip == null) return;
                Module1.vsDispose(ptClearGrip);
                Module1.free(ptClearGrip);
                ptClearGrip = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
