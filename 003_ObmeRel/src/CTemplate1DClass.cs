/*
 * Holds a native correlation template in 1D mode and mirrors its settings in public fields. The
 * constructor mallocs the template structure and marks it 1D. SaveTemplate first writes the rect
 * and depth into the structure (CopyInputs) and then has vsSaveTemplate write it to a file.
 * LoadTemplate has vsLoadTemplate fill the structure from a file and then copies its rect, depth
 * and size back into the fields (InitInputs). Both pass the file name as a temporary unmanaged
 * ANSI copy that is freed after the native call. Dispose(true) releases the native template and
 * clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public partial class CTemplate1D : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// Members that share a value, such as the CTEMPLATE1D_ and CTEMPLATE_ pairs, are one
            /// bit under two names. Every other nonzero member is a single bit.
            /// </summary>
            OK = 0,
            CTEMPLATE1D_INVALID_TEMPLATE_FILE = 0x00002000,
            CTEMPLATE1D_DELETE_FAILED = 0x00004000,
            CTEMPLATE1D_IO_FAILED = 0x00000800,
            CTEMPLATE1D_OPEN_FAILED = 0x00000400,
            CTEMPLATE1D_INVALID_TEMPLATE = 0x00000200,
            CTEMPLATE1D_TOOL_CLIPPED_BY_IMAGE = 0x00020000,
            CTEMPLATE1D_TOO_MANY_DONT_CARES = 0x00001000,
            CTEMPLATE_TOO_MANY_DONT_CARES = 0x00001000,
            CTEMPLATE1D_SURF_MAP_FAILED = 0x00008000,
            CTEMPLATE_SURF_MAP_FAILED = 0x00008000,
            CORRELATE1D_TEMPLATE_TOO_SMALL = 0x00000040,
            CORRELATE_TEMPLATE_TOO_SMALL = 0x00000040,
            CTEMPLATE1D_UNIFORM_TEMPLATE = 0x00000010,
            CTEMPLATE1D_ALLOC_FAILED = 0x00000002,
            CTEMPLATE1D_TOOL_OUTSIDE_IMAGE = 0x00000008,
            CTEMPLATE1D_OFF_AXIS_ANGLE = 0x00010000,
            CTEMPLATE1D_INVALID_ACQUISITION = 0x00000100,
            CTEMPLATE1D_INVALID_DEPTH = 0x00000004,
            CTEMPLATE1D_INVALID_CAM_IMAGE = 0x00000001,
        }

        unsafe private void* _oCamImage = null;

        /// <summary>
        /// Raw pointer to the unmanaged template; it becomes null after Dispose(true).
        /// </summary>
        unsafe public VsStCTemplate* pt1DTemplate;
        public vbVsToolRect tToolRect;
        public int iDepth;
        /// <summary>
        /// Template size, X at index 0 and Y at 1. LoadTemplate fills it, but CopyInputs does not
        /// send it, so edits here are not saved.
        /// </summary>
        public int[] iTemplateSizeInPixels = new int[2];
        public ResultFlags iResultFlags;

        unsafe public CTemplate1D()
        {
            pt1DTemplate = (VsStCTemplate*)Module1.malloc((ulong)sizeof(VsStCTemplate));
            // yIs1D is 1 for this class. CopyInputs sets it again before each save so the
            // structure stays in 1D mode.
            pt1DTemplate->yIs1D = 1;
            // The center array is created here so it exists before a caller writes a center or
            // SaveTemplate converts the rect.
            tToolRect.dCenter = new double[2];
        }

        /// <summary>
        /// Runs after the native load and overwrites the public fields with the rect, depth and
        /// size now held in the structure.
        /// </summary>
        unsafe void InitInputs()
        {
            // A fresh center array is made before To copies the native rect into tToolRect.
            tToolRect.dCenter = new double[2];
            pt1DTemplate->tToolRect.To(ref tToolRect);
            iDepth = pt1DTemplate->iDepth;
            iTemplateSizeInPixels[0] = pt1DTemplate->iSizeX;
            iTemplateSizeInPixels[1] = pt1DTemplate->iSizeY;
        }

        unsafe void CopyInputs()
        {
            pt1DTemplate->tToolRect = VsNRect.From(tToolRect);
            pt1DTemplate->iDepth = iDepth;
            pt1DTemplate->yIs1D = 1;
        }

        unsafe public int SaveTemplate(String pcFileName)
        {
            // StringToHGlobalAnsi makes an unmanaged ANSI copy of the name, which has to be
            // released with FreeHGlobal; that happens once the native call returns.
            sbyte* pcFN = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            // Fields are pushed before saving so the file holds the current rect and depth.
            CopyInputs();
            int status = Module1.vsSaveTemplate(pt1DTemplate, pcFN);
            Marshal.FreeHGlobal(new IntPtr(pcFN));
            return status;
        }

        // this is the shared data reuse method.
        unsafe public int LoadTemplate(String pcFileName, int yReUseTemplate)
        {
            sbyte* pcFN = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            // The third argument is 1 here and 0 in CTemplate2D, matching each class's yIs1D. Any
            // nonzero yReUseTemplate is normalized to 1, so passing 5 sends 1 and passing 0 sends
            // 0.
            int status = Module1.vsLoadTemplate(0, pcFN, 1, 0, 0, yReUseTemplate == 0 ? 0 : 1, pt1DTemplate);
            // InitInputs runs even when status reports a failure, so the fields then show whatever
            // the structure holds.
            InitInputs();
            Marshal.FreeHGlobal(new IntPtr(pcFN));
            return status;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(pt1DTemplate))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(pt1DTemplate);
            Module1.free(pt1DTemplate);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(pt1DTemplate);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and the pointer is kept.
                ReleaseUnmanagedObject();
            }
            else if (pt1DTemplate != null) // real dispose
            {
                Module1.vsDispose(pt1DTemplate);
                Module1.free(pt1DTemplate);
                // Clearing the pointer turns a second Dispose(true) into a no-op.
                pt1DTemplate = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
