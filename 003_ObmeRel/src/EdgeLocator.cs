/*
 * Wraps a native edge locator that finds edges along a line in a camera image. The native
 * structure is allocated with malloc and set up by vsCreateEdgeLocator, and its default settings
 * are then read into the public fields. Callers change those fields and call LocateEdges.
 * LocateEdges writes the fields into the native structure, runs vsLocateEdges, and copies the
 * pixel values, edge positions, magnitudes and result flags back into managed arrays. The arrays
 * are sized once, from the maximum pixel and edge counts given to the constructor. Dispose(true)
 * releases the native structure; the finalizer path only frees its memory.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public partial class EdgeLocator : IDisposable
    {
        /// <summary>
        /// Stored as an int in the native lDesiredAlg field by CopyInputs. Its starting value is
        /// the native default read by InitInputs.
        /// </summary>
        public enum DesiredAlg : int
        {
            EDGE_BINARY = 1,
            EDGE_GRAYTHRESH = 2,
            EDGE_SUBPIX = 3,
            EDGE_HIGH_PRECISION_SUBPIX = 4
        }
        public enum DesiredGrads : int
        {
            EDGE_ALLGRADS = 1,
            EDGE_POSGRADS = 2,
            EDGE_NEGGRADS = 3
        }
        /// <summary>
        /// Error bits sit in the low 16 bits and warning bits in the high 16 bits, so test with the
        /// masks rather than comparing to OK. For example, 0x00040000 &amp; EDGE_ERROR_MASK is 0:
        /// the call succeeded, with only the extended warning set.
        /// </summary>
        public enum ResultFlags : uint
        {
            OK = 0x0,

            // Error flags
            EDGE_ERROR_MASK = 0x0000ffff, //mask for error flags, result ended
            EDGE_INVALID_CAM_IMAGE = 0x00000002, //Invalid vscampix struct
            EDGE_PATHOUTSIDERECT = 0x00000001, //Path given is outside image
            EDGE_MAP_IMAGE_FAILED = 0x00000004, //Failed to map image
            EDGE_START_OUTSIDE_REASONABLE_RANGE = 0x00000008, //Plotted an initial point more than 4096 pixels outside of GIVEN rectangle
            EDGE_END_OUTSIDE_REASONABLE_RANGE = 0x00000010, //Plotted an ending point more than 4096 pixels outside of GIVEN rectangle
            EDGE_CLIPPED_TOO_SHORT = 0x00000020, //Failed to get enough edge values
            EDGE_INVALID_ACQUISITION = 0x00000040, //Invalid acquisition
            EDGE_ALLOC_FAILED = 0x00000080, //If I couldn't allocate a temporary image
            EDGE_NO_LICENSE = 0x00000100, //No license

            //Warning Flags
            EDGE_WARNING_MASK = 0xffff0000, //mask for warning flags, result was successful, but shady.
            EDGE_PIXVALOVERFLOW = 0x00010000, //Too many pixels for pixel data.
            EDGE_RESULTOVERFLOW = 0x00020000, //Too many edge results
            EDGE_EXTENDED = 0x00040000, //Result list was extended past at least ends of path.
            EDGE_HIGHPRECISIONFAILED = 0x00200000, //Could not finish high precision subpix criterion search
            EDGE_ENDCLIPPED = 0x00100000, //Ran into image clipping.
            EDGE_STARTCLIPPED = 0x00080000, //Ran into image clipping.
            EDGE_FIRST_RESULT_CLIPPED = 0x00400000, //First result is clipped.
            EDGE_LAST_RESULT_CLIPPED = 0x00800000, //Last result is clipped.
        }

        /// <summary>
        /// Native structure owned by this instance: allocated in the constructor and set to null
        /// only by Dispose(true).
        /// </summary>
        unsafe private VsStEdgeLocator* ptLocEdge;
        /// <summary>
        /// Start point of the path: index 0 is x and index 1 is y. It is copied to dStartX and
        /// dStartY on each LocateEdges call.
        /// </summary>
        public double[] dStart = new double[2];
        public double dLength;
        public double dAngle;
        public DesiredAlg lDesiredAlg;
        public short sThresh;
        public short sBitPlane;
        public DesiredGrads lDesiredGrads;
        public short sDesiredEdgeNum;
        public short sGradDiffWidth;
        public short sWideRead;
        /// <summary>
        /// InitInputs does not read this field or the start, length, angle, neighborhood and
        /// draw-only inputs, so they begin at 0 until the caller sets them.
        /// </summary>
        public int yPerspectiveAngle;
        public int yStraightenNeighborhoods;
        public DisplayMode eDisplayMode;
        public int yDrawOnly;
        /// <summary>
        /// Count reported by the native call; it can be larger than psPixVals.Length, and only the
        /// overlap is copied.
        /// </summary>
        public int iNumPixVals;
        public int iNumEdges;
        public short[] psPixVals;
        public float[] pfEdgeLocs;
        /// <summary>
        /// Interleaved coordinates: edge i has x at index 2*i and y at index 2*i+1, so the array is
        /// twice the maximum edge count.
        /// </summary>
        public double[] pdEdgeCoords;
        public short[] psEdgeMags;
        public double dActualAngle;
        public ResultFlags iResultFlags;
        /// <summary>
        /// The iMaxNumPixels and iMaxNumEdges arguments size both the native buffers and the
        /// managed result arrays, so results are never copied past the managed arrays.
        /// </summary>
        public unsafe EdgeLocator(long oCamImage, int iMaxNumPixels, int iMaxNumEdges)
        {
            void* memory = Module1.malloc(unchecked((uint)sizeof(VsStEdgeLocator)));
            this.ptLocEdge = (VsStEdgeLocator*)memory;
            this.psPixVals = new short[iMaxNumPixels];
            this.pfEdgeLocs = new float[iMaxNumEdges];
            this.pdEdgeCoords = new double[iMaxNumEdges * 2];
            this.psEdgeMags = new short[iMaxNumEdges];
            int num = Module1.vsCreateEdgeLocator(oCamImage, iMaxNumPixels, iMaxNumEdges, (VsStEdgeLocator*)memory);
            // Runs after creation, so the public fields pick up the defaults the native create
            // call wrote.
            this.InitInputs();
            if (num != 0)
            {
                // A nonzero create result sets every error and warning bit, so a test against
                // EDGE_ERROR_MASK reports a failure. On success the flags stay at their default
                // OK.
                this.iResultFlags = (ResultFlags)uint.MaxValue;
            }
        }
        /// <summary>
        /// Pushes the inputs, runs the native search and pulls the outputs. Outputs are copied even
        /// when the return code is nonzero, so check iResultFlags and the return value before using
        /// them.
        /// </summary>
        public unsafe int LocateEdges()
        {
            this.CopyInputs();
            int num = Module1.vsLocateEdges(ptLocEdge);
            this.CopyOutputs();
            return num;
        }
        unsafe void InitInputs()
        {
            lDesiredAlg = (DesiredAlg)ptLocEdge->lDesiredAlg;
            sThresh = ptLocEdge->sThresh;
            sBitPlane = ptLocEdge->sBitPlane;
            lDesiredGrads = (DesiredGrads)ptLocEdge->lDesiredGrads;
            sDesiredEdgeNum = ptLocEdge->sDesiredEdgeNum;
            sGradDiffWidth = ptLocEdge->sGradDiffWidth;
            sWideRead = ptLocEdge->sWideRead;
            eDisplayMode = (DisplayMode)ptLocEdge->eDisplayMode;
        }

        unsafe void CopyInputs()
        {
            ptLocEdge->dStartX = dStart[0];
            ptLocEdge->dStartY = dStart[1];
            ptLocEdge->dLength = dLength;
            ptLocEdge->dAngle = dAngle;
            ptLocEdge->lDesiredAlg = (int)lDesiredAlg;
            ptLocEdge->sThresh = sThresh;
            ptLocEdge->sBitPlane = sBitPlane;
            ptLocEdge->lDesiredGrads = (int)lDesiredGrads;
            ptLocEdge->sDesiredEdgeNum = sDesiredEdgeNum;
            ptLocEdge->sGradDiffWidth = sGradDiffWidth;
            ptLocEdge->sWideRead = sWideRead;
            ptLocEdge->yPerspectiveAngle = yPerspectiveAngle;
            ptLocEdge->yStraightenNeighborhoods = yStraightenNeighborhoods;
            ptLocEdge->eDisplayMode = (int)eDisplayMode;
            ptLocEdge->yDrawOnly = yDrawOnly;
        }

        unsafe void CopyOutputs()
        {
            iResultFlags = (ResultFlags)ptLocEdge->h.iResultFlags;
            iNumPixVals = ptLocEdge->iNumPixVals;
            iNumEdges = ptLocEdge->iNumEdges;
            // The loop copies the smaller of the native count and the array length. For example,
            // with iNumEdges 12 and room for 10, the first 10 edges are copied and iNumEdges still
            // reads 12.
            for (int i = 0; i < iNumPixVals && i < psPixVals.Length; i++)
            {
                psPixVals[i] = ptLocEdge->psPixVals[i];
            }
            for (int i = 0; i < iNumEdges && i < pfEdgeLocs.Length; i++)
            {
                pfEdgeLocs[i] = ptLocEdge->pfEdgeLocs[i];
                pdEdgeCoords[2 * i] = ptLocEdge->pdEdgeCoords[2 * i];
                pdEdgeCoords[2 * i + 1] = ptLocEdge->pdEdgeCoords[2 * i + 1];
                psEdgeMags[i] = ptLocEdge->psEdgeMags[i];
            }
            dActualAngle = ptLocEdge->dActualAngle;
        }

        /// <summary>
        /// Reads the native error text as an ANSI C string into a managed string.
        /// </summary>
        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptLocEdge));
        }
        /// <summary>
        /// The finalizer passes false, which frees the native memory without calling vsDispose.
        /// </summary>
        ~EdgeLocator()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptLocEdge);
            Module1.free(ptLocEdge);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptLocEdge);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // The null check makes a second Dispose call a no-op once the pointer has been
            // cleared.
            if (ptLocEdge == null)
            {
                return;
            }
            if (disposing)
            {
                Module1.vsDispose(ptLocEdge);
                Module1.free(ptLocEdge);
                // Cleared only on this path, after vsDispose and free, so a later call returns at
                // the null check.
                ptLocEdge = null;
            }
            else
            {
                this.FreeStructure();
            }
        }
        public void Dispose()
        {
            this.Dispose(true);
            // Skips the finalizer, because the native structure has already been released.
            GC.SuppressFinalize(this);
        }
    }
}
