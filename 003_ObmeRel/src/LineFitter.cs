/*
 * Wraps a native line-fitting tool that works in a rectangle of an image and reports a found
 * point, angle, RMS and edge counts. The constructor allocates and creates the struct and reads
 * its defaults into the public settings. FitLine writes the settings and tToolRect into the struct
 * and runs vsFitLine. It always copies back the flags and edge counts, but the found point, angle
 * and RMS only on success. Settings changed after a fit apply to the next FitLine.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class LineFitter : IDisposable
    {

        /// <summary>
        /// Native struct owned from the constructor until Dispose frees it and nulls the pointer.
        /// </summary>
        unsafe VsStLineFitter* ptFitLine;

        /// <summary>
        /// Region the fit runs in. It starts with a two-entry center array and otherwise default
        /// values, and it is sent on every FitLine.
        /// </summary>
        public vbVsToolRect tToolRect;
        /// <summary>
        /// Sent to the struct as an int; InitInputs starts it at the native default.
        /// </summary>
        public enum UseWhichEdges
        {
            FITLINE_MAX_CONCENTRATION = 0x04,
            FITLINE_MAX_GRADIENTS = 0x03,
            FITLINE_NEAREST_LIGHT = 0x02,
            FITLINE_NEAREST_NOMINAL = 0x01,
            FITLINE_NEAREST_DARK = 0
        }
        public UseWhichEdges sUseWhichEdges;
        public short sMaxEdgePoints;
        /// <summary>
        /// Plain int passed through to the struct unchanged, with no enum to check its value.
        /// </summary>
        public int lDesiredAlg;
        public short sGradDiffWidth;
        public short sBitPlane;
        public short sThresh;
        public DisplayMode eDisplayMode;
        public int yDrawOnly;
        public int yDrawFittedLineOnly;
        public short sMaxIterations;
        public enum BiasFilter
        {
            FITLINE_BIAS_TO_DARK = 0x02,
            FITLINE_BIAS_TO_LIGHT = 0x01,
            FITLINE_BIAS_NONE = 0
        }
        public BiasFilter sBiasFilter;
        public enum DrawEdgePoints
        {
            DRAW_ALL_EDGE_POINTS = 0x02,
            DRAW_USED_EDGE_POINTS = 0x01,
            DRAW_NO_EDGE_POINTS = 0,
            // Other names the callers use for the values above.
            DrawEdgePointsOn = DRAW_USED_EDGE_POINTS
        }
        public DrawEdgePoints eDrawEdgePoints;
        public double dSigmaFilter;
        public double dMinFilterDist;
        public int iMinPercentEdges;
        public double dAllowedAngularRange;
        /// <summary>
        /// Bits in the low 16 (FITLINE_ERROR_MASK) are errors and bits in the high 16
        /// (FITLINE_WARNING_MASK) are warnings; for example, 0x20004 is FITLINE_RECT_CLIPPED with
        /// FITLINE_TOO_FEW_POINTS_FOR_FIT. All 32 bits are set when creation fails.
        /// </summary>
        public enum ResultFlags : uint
        {
            OK = 0x00,
            FITLINE_GRAPHIC_ALLOCATION_FAILED = 0x02000000,
            FITLINE_EDGE_OVERFLOW = 0x01000000,
            FITLINE_MAPSURF_FAILED = 0x0800000,
            FITLINE_DYNAMIC_ALLOC_FAILED = 0x0400000,
            FITLINE_NOT_DRAWN = 0x0200000,
            FITLINE_TOO_MUCH_TRIMMING = 0x0100000,
            FITLINE_OVERFLOW = 0x040000,
            FITLINE_RECT_CLIPPED = 0x020000,
            FITLINE_NOMINAL_LINE_CLIPPED = 0x010000,
            FITLINE_NO_LICENSE = 0x0200,
            FITLINE_INCONSISTANT_ARGS = 0x0100,
            FITLINE_MAP_IMAGE_FAILED = 0x0080,
            FITLINE_ALLOC_FAILED = 0x40,
            FITLINE_INVALID_ACQUISITION = 0x20,
            FITLINE_WIDTH_TOO_SMALL = 0x10,
            FITLINE_INVALID_CAM_IMAGE = 0x08,
            FITLINE_TOO_FEW_POINTS_FOR_FIT = 0x04,
            FITLINE_NOMINAL_OUTSIDE_IMAGE = 0x02,
            FITLINE_UNREASONABLE_COORD = 0x01,
            FITLINE_WARNING_MASK = 0xffff0000,
            FITLINE_ERROR_MASK = 0x0ffff
        }
        public ResultFlags iResultFlags;
        /// <summary>
        /// Found center as X then Y, updated only by a FitLine whose native call returned 0.
        /// </summary>
        public double[] dFoundCenter;
        public double dFoundAngle;
        public double dRMS;
        public short sNumEdgesFound;
        public short sNumEdgesUsed;
        /// <summary>
        /// oCamImage is a native image pointer carried as a long; creation failure is reported only
        /// through iResultFlags.
        /// </summary>
        public unsafe LineFitter(long oCamImage)
        {
            void* pMemory = Module1.malloc(544ul);
            ptFitLine = (VsStLineFitter*)pMemory;
            tToolRect.dCenter = new double[2];
            dFoundCenter = new double[2];

            // The create result is held until InitInputs has read the defaults, so the settings
            // are filled even when creation fails.
            var iRetVal = Module1.vsCreateLineFitter((void*)oCamImage, ptFitLine);
            InitInputs();
            if (iRetVal != 0)
            {
                iResultFlags = (ResultFlags)0xffffffff;
            }
        }

        public unsafe int FitLine()
        {
            CopyInputs();
            var iRetVal = Module1.vsFitLine(ptFitLine);
            // 1 only for a native result of 0; this gates whether the found point, angle and RMS
            // are refreshed.
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs(no);
            return iRetVal;
        }

        /// <summary>
        /// Seeds settings from the struct's defaults. dAllowedAngularRange, sBiasFilter,
        /// eDrawEdgePoints and the drawing flags are not read here and start at zero.
        /// </summary>
        unsafe void InitInputs()
        {
            sUseWhichEdges = (UseWhichEdges)ptFitLine->sUseWhichEdges;
            sMaxEdgePoints = (short)ptFitLine->sMaxEdgePoints;
            lDesiredAlg = ptFitLine->lDesiredAlg;
            sGradDiffWidth = (short)ptFitLine->sGradDiffWidth;
            sThresh = (short)ptFitLine->sThresh;
            sBitPlane = 7;
            sMaxIterations = (short)ptFitLine->sMaxIterations;
            dSigmaFilter = ptFitLine->dSigmaFilter;
            dMinFilterDist = ptFitLine->dMinFilterDist;
            iMinPercentEdges = ptFitLine->iMinPercentEdges;
        }

        /// <summary>
        /// Runs at the start of each FitLine; tToolRect goes through VsNRect.From every time, so
        /// rect edits take effect at once.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptFitLine->tToolRect = VsNRect.From(tToolRect);
            ptFitLine->sUseWhichEdges = (int)sUseWhichEdges;
            ptFitLine->sMaxEdgePoints = sMaxEdgePoints;
            ptFitLine->lDesiredAlg = lDesiredAlg;
            ptFitLine->sGradDiffWidth = sGradDiffWidth;
            ptFitLine->sThresh = sThresh;
            ptFitLine->eDisplayMode = (int)eDisplayMode;
            ptFitLine->yDrawOnly = yDrawOnly;
            ptFitLine->yDrawFittedLineOnly = yDrawFittedLineOnly;
            ptFitLine->sMaxIterations = sMaxIterations;
            ptFitLine->sBiasFilter = (int)sBiasFilter;
            ptFitLine->eDrawEdgePoints = (int)eDrawEdgePoints;
            ptFitLine->dSigmaFilter = dSigmaFilter;
            ptFitLine->dMinFilterDist = dMinFilterDist;
            ptFitLine->iMinPercentEdges = iMinPercentEdges;
            ptFitLine->dAllowedAngularRange = dAllowedAngularRange;
        }

        /// <summary>
        /// Flags and edge counts are copied even on failure. The found point, angle and RMS keep
        /// their last successful values when yValid is 0.
        /// </summary>
        unsafe void CopyOutputs(int yValid)
        {
            iResultFlags = (ResultFlags)ptFitLine->h.iResultFlags;
            sNumEdgesFound = (short)ptFitLine->sNumEdgesFound;
            sNumEdgesUsed = (short)ptFitLine->sNumEdgesUsed;
            if (yValid == 0) return;
            dFoundCenter[0] = ptFitLine->dFoundX;
            dFoundCenter[1] = ptFitLine->dFoundY;
            dFoundAngle = ptFitLine->dFoundAngle;
            dRMS = ptFitLine->dRMS;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi returns null if the native call gives a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptFitLine)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptFitLine);
        }

        /// <summary>
        /// Returns at once when already disposed. Only the disposing path calls vsDispose before
        /// freeing the memory; the pointer is nulled last.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptFitLine == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptFitLine);
                Module1.free(ptFitLine);
            }
            else
            {
                FreeNative();
            }
            ptFitLine = null;
        }

        /// <summary>
        /// Frees the native struct now and suppresses finalization of this object.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
