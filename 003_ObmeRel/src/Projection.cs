/*
 * Wraps a native projection tool that sums image pixels inside a rectangle along the X and Y
 * directions. The constructor allocates and creates the native structure with vsCreateProjection
 * and reads its defaults into the public fields. The tool rect is not passed to the constructor,
 * so callers must fill tToolRect before DoIt. DoIt writes the inputs, runs vsProjection, and, only
 * when it returned 0, copies the two profiles, levels and means into new managed arrays and
 * fields. The result flags are copied on every run.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public partial class Projection : IDisposable
    {
        /// <summary>
        /// Error bits use the low 16 bits and warning bits start at 0x00010000.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            PROJ_INVALID_CAM_IMAGE = 0x00000001, //Invalid camera
            PROJ_INVALID_STRUCT = 0x00000002, //Invalid Proj structure
            PROJ_INVALID_SHIFT = 0x00000004, //Invalid shift
            PROJ_RECT_OUT_BOUND = 0x00000008, //Rectangle out of bounds
            PROJ_INVALID_ACQUISITION = 0x00000010, //Invalid acquisition
            PROJ_ALLOC_FAILED = 0x00000020, //Allocation failed
            PROJ_NO_LICENSE = 0x00000040, //No license
            PROJ_RECT_CLIPPED = 0x00010000, //Input Rectangle has been clipped
            PROJ_BIG_CHANGE = 0x00020000, //A large change in value
            PROJ_SMALL_CHANGE = 0x00040000, //A small change in value
        }

        unsafe private VsStProjection* ptProjection;
        unsafe private void* _oCamImage;
        public vbVsToolRect tToolRect;
        public int iShift;
        public DisplayMode eDisplayMode;
        public int yDrawData;
        public int yDrawRectangle;
        public int yPositiveImage;
        public int iNumXData;
        public int iNumYData;
        /// <summary>
        /// Stays null until the first successful DoIt. It is replaced by a new array on every
        /// success, so a reference kept from an earlier run keeps the old data.
        /// </summary>
        public ushort[] pwXProjData;
        public ushort[] pwYProjData;
        public short wXLevel;
        public short wYLevel;
        public double dXProjMean;
        public double dYProjMean;
        public ResultFlags iResultFlags;
        public unsafe Projection(long oCamImage)
        {
            ptProjection = (VsStProjection*)Module1.malloc((ulong)sizeof(VsStProjection));
            _oCamImage = (void*)oCamImage;
            // Only the center array is created here; the rest of the rect stays at its default
            // until the caller sets it.
            tToolRect.dCenter = new double[2];
            int iRetVal = Module1.vsCreateProjection(_oCamImage, ptProjection);
            InitInputs();
            if (iRetVal != 0)
            {
                // -1 sets every flag bit, so a failed create reads as failed.
                iResultFlags = (ResultFlags)(-1);
            }
        }

        unsafe void InitInputs()
        {
            iShift = ptProjection->iShift;
            eDisplayMode = (DisplayMode)ptProjection->eDisplayMode;
            yDrawData = ptProjection->yDrawData;
            yDrawRectangle = ptProjection->yDrawRectangle;
            yPositiveImage = ptProjection->yPositiveImage;
        }

        unsafe void CopyInputs()
        {
            ptProjection->tToolRect = VsNRect.From(tToolRect);
            ptProjection->iShift = iShift;
            ptProjection->eDisplayMode = (int)eDisplayMode;
            ptProjection->yDrawData = yDrawData;
            ptProjection->yDrawRectangle = yDrawRectangle;
            ptProjection->yPositiveImage = yPositiveImage;
        }

        unsafe void CopyOutputs(int success)
        {
            iResultFlags = (ResultFlags)ptProjection->h.iResultFlags;
            // On failure the arrays, levels and means from the previous successful run are left
            // unchanged.
            if (success == 0) return;
            iNumXData = ptProjection->iNumXData;
            iNumYData = ptProjection->iNumYData;
            // The arrays are sized from the native counts on each run; a count of 0 gives an empty
            // array.
            pwXProjData = new ushort[iNumXData];
            pwYProjData = new ushort[iNumYData];
            for (int i = 0; i < iNumXData; i++) pwXProjData[i] = ptProjection->pwXProjData[i];
            for (int i = 0; i < iNumYData; i++) pwYProjData[i] = ptProjection->pwYProjData[i];
            wXLevel = ptProjection->wXLevel;
            wYLevel = ptProjection->wYLevel;
            dXProjMean = ptProjection->dXProjMean;
            dYProjMean = ptProjection->dYProjMean;
        }

        public unsafe int DoIt()
        {
            this.CopyInputs();
            int num = Module1.vsProjection(ptProjection);
            // Only a native return of 0 counts as success and lets CopyOutputs copy the data.
            int success = ((num == 0) ? 1 : 0);
            this.CopyOutputs(success);
            return num;
        }
        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptProjection));
        }
        ~Projection()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptProjection);
            Module1.free(ptProjection);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptProjection);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptProjection == null) return;
            if (disposing)
            {
                Module1.vsDispose(ptProjection);
                Module1.free(ptProjection);
                // Clearing the pointer makes a later Dispose return at the null check.
                ptProjection = null;
            }
            else
            {
                // The finalizer path frees the native memory without calling vsDispose.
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
