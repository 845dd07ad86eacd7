/*
 * Wraps a native arc-fitting tool held in unmanaged memory. The constructor allocates and creates
 * the native struct on an image and reads its default settings into the public fields. Callers
 * then edit those fields, and FitArc copies them into the struct, runs vsFitArc and copies the
 * results back into the result fields. An edit to a public field has no effect until the next
 * FitArc copies it. ErrorString reads the native message, and Dispose releases the struct, after
 * which no other member may be called because the pointer is null.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class ArcFitter : IDisposable
    {

        /// <summary>
        /// Native struct owned by this object from the constructor until Dispose sets it to null;
        /// every native call in the class receives this pointer.
        /// </summary>
        unsafe VsStArcFitter* ptFitArc;

        /// <summary>
        /// Nominal center as X then Y; CopyInputs reads both entries, so a replacement array needs
        /// at least two.
        /// </summary>
        public double[] dNominalCenter;
        public double dNominalRadius;
        public double dSearchRadiusRange;
        public double dSearchMinAngle;
        public double dSearchMaxAngle;
        /// <summary>
        /// CopyInputs sends the value to the native struct as an int. The aliases share values with
        /// the names above, so a switch cannot have a case for both an alias and its target.
        /// </summary>
        public enum FindWhat
        {
            FITARC_FIND_BOTH = 0x02,
            FITARC_FIND_RADIUS = 0x01,
            FITARC_FIND_CENTER = 0,
            // Other names the callers use for the values above.
            ENUM_FIND_CENTER_AND_RADIUS = FITARC_FIND_BOTH, ENUM_FIND_CENTER_INSPECTION = FITARC_FIND_CENTER, ENUM_FIND_RADIUS_INSPECTION = FITARC_FIND_RADIUS
        }
        public FindWhat sFindWhat;
        public enum UseWhichEdges
        {
            FITARC_MAX_GRADIENTS = 0x03,
            FITARC_OUTER_EDGES = 0x02,
            FITARC_INNER_EDGES = 0x01,
            FITARC_MIDDLE_EDGES = 0,
            // Other names the callers use for the values above.
            ENUM_GAMMA_MIDDLE_EDGES = FITARC_MIDDLE_EDGES, ALL_EDGES = FITARC_MIDDLE_EDGES, ENUM_GAMMA_INNER_EDGES = FITARC_INNER_EDGES, ENUM_GAMMA_OUTER_EDGES = FITARC_OUTER_EDGES, ENUM_GAMMA_MAX_GRADIENTS = FITARC_MAX_GRADIENTS
        }
        public UseWhichEdges sUseWhichEdges;
        public enum DesiredAlg
        {
            EDGE_HIGH_PRECISION_SUBPIX = 0x04,
            EDGE_SUBPIX = 0x03,
            EDGE_GRAYTHRESH = 0x02,
            EDGE_BINARY = 0x01,
            // Other names the callers use for the values above.
            BOTH = EDGE_SUBPIX
        }
        public DesiredAlg lDesiredAlg;
        public enum DrawEdgePoints
        {
            DRAW_ALL_EDGE_POINTS = 0x02,
            DRAW_USED_EDGE_POINTS = 0x01,
            DRAW_NO_EDGE_POINTS = 0,
            // Other names the callers use for the values above.
            FALSE = DRAW_NO_EDGE_POINTS, TRUE = DRAW_USED_EDGE_POINTS
        }
        public DrawEdgePoints eDrawEdgePoints;
        public short sGradDiffWidth;
        public short sBitPlane;
        public short sThresh;
        public short yBrightCircle;
        public short sMaxEdgePoints;
        public DisplayMode eDisplayMode;
        public short yDrawOnly;
        public int yDrawFittedArc;
        public short sMaxIterations;
        public double dSigmaFilter;
        public double dMinFilterDist;
        /// <summary>
        /// Bits in the low 16 (FITARC_ERROR_MASK) are errors and bits in the high 16
        /// (FITARC_WARNING_MASK) are warnings; for example, 0x10002 is FITARC_CLIPPED plus
        /// FITARC_TOO_FEW_POINTS_FOR_FIT. The constructor sets all 32 bits when creation fails.
        /// </summary>
        public enum ResultFlags : uint
        {
            OK = 0x00,
            FITARC_OVERFLOW = 0x20000,
            FITARC_CLIPPED = 0x10000,
            FITARC_NO_LICENSE = 0x0100,
            FITARC_INCONSISTANT_ARGS = 0x80,
            FITARC_ALLOC_FAILED = 0x40,
            FITARC_MAP_IMAGE_FAILED = 0x20,
            FITARC_INVALID_CAM_IMAGE = 0x10,
            FITARC_INVALID_ACQUISITION = 0x08,
            FITARC_GRAPHICS_ALLOC_FAILED = 0x04,
            FITARC_TOO_FEW_POINTS_FOR_FIT = 0x02,
            FITARC_UNREASONABLE_COORD = 0x01,
            FITARC_WARNING_MASK = 0xffff0000,
            FITARC_ERROR_MASK = 0x0ffff
        }
        public ResultFlags iResultFlags;
        public double dFoundRadius;
        /// <summary>
        /// Found center as X then Y, written only by a FitArc whose native call returned 0.
        /// </summary>
        public double[] dFoundCenter;
        public short sNumEdgesFound;
        public short sNumEdgesUsed;
        public double dRMS;
        /// <summary>
        /// oCamImage is a native image pointer carried as a long and cast back to a pointer for the
        /// create call.
        /// </summary>
        public unsafe ArcFitter(long oCamImage)
        {
            void* pMemory = Module1.malloc(736ul);
            ptFitArc = (VsStArcFitter*)pMemory;
            dNominalCenter = new double[2];
            dFoundCenter = new double[2];

            // The create result is held until InitInputs has read the struct's defaults, so the
            // public settings are filled even when creation fails; only after that does a nonzero
            // result set every flag bit.
            var iRetVal = Module1.vsCreateArcFitter((void*)oCamImage, ptFitArc);
            InitInputs();
            if (iRetVal != 0)
            {
                iResultFlags = (ResultFlags)0xffffffff;
            }
        }

        public unsafe int FitArc()
        {
            CopyInputs();
            var iRetVal = Module1.vsFitArc(ptFitArc);
            // 1 only when the native call returned 0; CopyOutputs uses it to decide whether the
            // found geometry is copied.
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs(no);
            return iRetVal;
        }

        /// <summary>
        /// Seeds the public settings from the defaults the create call left in the struct. Fields
        /// not read here, such as the nominal center, radius and search range, stay zero until the
        /// caller sets them, and CopyInputs sends them as they are.
        /// </summary>
        unsafe void InitInputs()
        {
            dSearchMaxAngle = ptFitArc->dSearchMaxAngle;
            sFindWhat = (FindWhat)ptFitArc->sFindWhat;
            sGradDiffWidth = (short)ptFitArc->sGradDiffWidth;
            sThresh = (short)ptFitArc->sThresh;
            sBitPlane = 7;
            sMaxEdgePoints = (short)ptFitArc->sMaxEdgePoints;
            sMaxIterations = (short)ptFitArc->sMaxIterations;
            dSigmaFilter = ptFitArc->dSigmaFilter;
            dMinFilterDist = ptFitArc->dMinFilterDist;
        }

        /// <summary>
        /// Runs at the start of each FitArc, so the values in the public fields at that moment are
        /// what the fit uses. The nominal center array is split into the struct's separate X and Y
        /// fields.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptFitArc->dNominalX = dNominalCenter[0];
            ptFitArc->dNominalY = dNominalCenter[1];
            ptFitArc->dNominalRadius = dNominalRadius;
            ptFitArc->dSearchRadiusRange = dSearchRadiusRange;
            ptFitArc->dSearchMinAngle = dSearchMinAngle;
            ptFitArc->dSearchMaxAngle = dSearchMaxAngle;
            ptFitArc->sFindWhat = (int)sFindWhat;
            ptFitArc->sUseWhichEdges = (int)sUseWhichEdges;
            ptFitArc->lDesiredAlg = (int)lDesiredAlg;
            ptFitArc->eDrawEdgePoints = (int)eDrawEdgePoints;
            ptFitArc->sGradDiffWidth = sGradDiffWidth;
            ptFitArc->sThresh = sThresh;
            ptFitArc->yBrightCircle = yBrightCircle;
            ptFitArc->sMaxEdgePoints = sMaxEdgePoints;
            ptFitArc->eDisplayMode = (int)eDisplayMode;
            ptFitArc->yDrawOnly = yDrawOnly;
            ptFitArc->yDrawFittedArc = yDrawFittedArc;
            ptFitArc->sMaxIterations = sMaxIterations;
            ptFitArc->dSigmaFilter = dSigmaFilter;
            ptFitArc->dMinFilterDist = dMinFilterDist;
        }

        /// <summary>
        /// Flags and edge counts are copied even after a failure, so a failed fit still reports how
        /// many edges were found and used. With yValid 0, the found center, radius and RMS keep
        /// their values from the last successful fit, or zero before any.
        /// </summary>
        unsafe void CopyOutputs(int yValid)
        {
            iResultFlags = (ResultFlags)ptFitArc->h.iResultFlags;
            sNumEdgesFound = (short)ptFitArc->sNumEdgesFound;
            sNumEdgesUsed = (short)ptFitArc->sNumEdgesUsed;
            if (yValid == 0) return;
            dFoundCenter[0] = ptFitArc->dFoundX;
            dFoundCenter[1] = ptFitArc->dFoundY;
            dFoundRadius = ptFitArc->dFoundRadius;
            dRMS = ptFitArc->dRMS;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi copies the native ANSI text into a new managed string and
            // returns null for a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptFitArc)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptFitArc);
        }

        /// <summary>
        /// The null check makes a second call do nothing. With disposing true, vsDispose runs on
        /// the struct before its memory is freed. With false, only the memory is freed, through
        /// FreeNative. The pointer is cleared last in both cases.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptFitArc == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptFitArc);
                Module1.free(ptFitArc);
            }
            else
            {
                FreeNative();
            }
            ptFitArc = null;
        }

        /// <summary>
        /// Releases the native struct at once and tells the GC not to run a finalizer for this
        /// object.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
