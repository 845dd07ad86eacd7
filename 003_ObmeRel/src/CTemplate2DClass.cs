/*
 * Holds a native correlation template in 2D mode and mirrors its settings in public fields. The
 * constructor mallocs the template structure and marks it 2D. SaveTemplate pushes the rect, depth
 * and user center into the structure (CopyInputs) and then writes it with vsSaveTemplate.
 * LoadTemplate fills the structure with vsLoadTemplate and then reads back the rect, depth, pixel
 * rect, user center and built depth (InitInputs). The file name crosses as a temporary unmanaged
 * ANSI copy that is freed after each call.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public partial class CTemplate2D : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// OK is zero and every other member is a single bit, so flags from the native side are
            /// tested with a bitwise AND.
            /// </summary>
            OK = 0,
            CTEMPLATE_DELETE_FAILED = 0x00004000,
            CTEMPLATE_INVALID_TEMPLATE_FILE = 0x00002000,
            CTEMPLATE_IO_FAILED = 0x00000800,
            CTEMPLATE_OPEN_FAILED = 0x00000400,
            CTEMPLATE_INVALID_TEMPLATE = 0x00000200,
            CTEMPLATE_TOOL_CLIPPED_BY_IMAGE = 0x00020000,
            CTEMPLATE_OFF_AXIS_ANGLE = 0x00010000,
            CTEMPLATE_INVALID_ACQUISITION = 0x00000100,
            CTEMPLATE_TOO_SMALL = 0x00000020,
            CTEMPLATE_UNIFORM_TEMPLATE = 0x00000010,
            CTEMPLATE_TOOL_OUTSIDE_IMAGE = 0x00000008,
            CTEMPLATE_INVALID_DEPTH = 0x00000004,
            CTEMPLATE_ALLOC_FAILED = 0x00000002,
            CTEMPLATE_INVALID_CAM_IMAGE = 0x00000001,
        }

        unsafe private void* _oCamImage = null;

        /// <summary>
        /// Raw pointer to the unmanaged template; it becomes null after Dispose(true).
        /// </summary>
        unsafe public VsStCTemplate* pt2DTemplate;
        public vbVsToolRect tToolRect;
        public int iDepth;
        /// <summary>
        /// tPixelRect and iBuiltDepth are only read back by LoadTemplate. CopyInputs does not write
        /// them, so changing them does not affect a save.
        /// </summary>
        public vbVsToolRect tPixelRect;
        /// <summary>
        /// User point, X at index 0 and Y at 1. It is sent as dUserX and dUserY on save and
        /// refreshed on load.
        /// </summary>
        public double[] dUserCenter = new double[2];
        public int iBuiltDepth;

        public ResultFlags iResultFlags;

        unsafe public CTemplate2D()
        {
            pt2DTemplate = (VsStCTemplate*)Module1.malloc((ulong)sizeof(VsStCTemplate));
            // yIs1D is 0 for this class; CopyInputs writes 0 again before each save.
            pt2DTemplate->yIs1D = 0;
            // The center array exists from construction so a caller can set the center before the
            // first save.
            tToolRect.dCenter = new double[2];
        }

        /// <summary>
        /// Runs after the native load and overwrites every listed public field with what the
        /// structure now holds.
        /// </summary>
        unsafe void InitInputs()
        {
            tToolRect.dCenter = new double[2];
            pt2DTemplate->tToolRect.To(ref tToolRect);
            iDepth = pt2DTemplate->iDepth;
            // tPixelRect gets its own fresh center array before To copies the native pixel rect
            // into it.
            tPixelRect.dCenter = new double[2];
            pt2DTemplate->tPixelRect.To(ref tPixelRect);
            dUserCenter[0] = pt2DTemplate->dUserX;
            dUserCenter[1] = pt2DTemplate->dUserY;
            iBuiltDepth = pt2DTemplate->iBuiltDepth;
        }

        unsafe void CopyInputs()
        {
            pt2DTemplate->tToolRect = VsNRect.From(tToolRect);
            pt2DTemplate->iDepth = iDepth;
            pt2DTemplate->yIs1D = 0;
            pt2DTemplate->dUserX = dUserCenter[0];
            pt2DTemplate->dUserY = dUserCenter[1];
        }

        unsafe public int SaveTemplate(String pcFileName)
        {
            // StringToHGlobalAnsi allocates an unmanaged ANSI copy of the name; FreeHGlobal below
            // releases it after the native call.
            sbyte* pcFN = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            // Pushing the fields first makes the saved file match the current rect, depth and user
            // center.
            CopyInputs();
            int status = Module1.vsSaveTemplate(pt2DTemplate, pcFN);
            Marshal.FreeHGlobal(new IntPtr(pcFN));
            return status;
        }

        // this is the shared data reuse method.
        unsafe public int LoadTemplate(String pcFileName, int yReUseTemplate)
        {
            sbyte* pcFN = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            // The third argument is 0 here, matching yIs1D for 2D. yReUseTemplate is normalized so
            // that any nonzero value, for example 3, is sent as 1.
            int status = Module1.vsLoadTemplate(0, pcFN, 0, 0, 0, yReUseTemplate == 0 ? 0 : 1, pt2DTemplate);
            // InitInputs runs whether or not status reports success.
            InitInputs();
            Marshal.FreeHGlobal(new IntPtr(pcFN));
            return status;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(pt2DTemplate))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(pt2DTemplate);
            Module1.free(pt2DTemplate);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(pt2DTemplate);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and the pointer is kept.
                ReleaseUnmanagedObject();
            }
            else if (pt2DTemplate != null) // real dispose
            {
                Module1.vsDispose(pt2DTemplate);
                Module1.free(pt2DTemplate);
                // With the pointer cleared, a repeated Dispose(true) does nothing.
                pt2DTemplate = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
