using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class FTemplate : IDisposable
    {
        unsafe void* _oCamImage;
        /// <summary>
        /// Capacity of ptFPoint; it only grows, see AllocResultPoints.
        /// </summary>
        int iResultPointsAllocated;

        public unsafe VsStFTemplate* ptFTemplate_priv;
        public vbVsToolRect tToolRect;
        public int iDepth;
        public enum PyramidType
        {
            FINDER_PYRAMID_MAX = 0x02,
            FINDER_PYRAMID_MIN = 0x01,
            FINDER_PYRAMID_AVERAGE = 0
        }
        public PyramidType iPyramidType;
        public double dMinAngle;
        public double dMaxAngle;
        public double[] dMinScale;
        public double[] dMaxScale;
        public int yUniformScaling;
        public int iSpeed;
        public enum TemplateType
        {
            FINDER_EDGE_BASED = 0x01,
            FINDER_GRAY_SCALE_BASED = 0
        }
        public TemplateType iTemplateType;
        public int yMultiLayerBuildup;
        public double dLoResMinScore;
        public double dHiResMinScore;
        public int iAccuracy;
        public int iIgnoreValuesAbove;
        public int iIgnoreValuesBelow;
        public enum CorrelationType
        {
            GAIN_OFFSET = 0x01,
            GAIN_ONLY = 0
        }
        public CorrelationType iCorrelationType;
        public double dGainFactor;
        public int iOffsetValue;
        public int yAllowNegatives;
        public int yAllowPyramidTypeChange;
        public int yAllowCorrelationTypeChange;
        public int iMinimumPyramidDepth;
        public int iMaxResultPoints;
        public int yComputeTrueNgcScore;
        public vbVsToolRect tPixelRect;
        public byte[,] pbTemplate;
        public byte[,] pbMask;
        public int iNumResultPoints;
        public enum ResultFlags
        {
            OK = 0x00,
            CAMERA_NOT_CALIBRATED = 0x100000,
            FTEMPLATE_NOT_CALIBRATED = 0x80000,
            FTEMPLATE_MATCHES_RESTRICTED = 0x40000,
            FTEMPLATE_UNIFORM_TEMPLATE = 0x8000,
            FTEMPLATE_TOO_SMALL = 0x4000,
            FTEMPLATE_TOOL_OUTSIDE_IMAGE = 0x2000,
            FTEMPLATE_TOOL_CLIPPED_BY_IMAGE = 0x20000,
            FTEMPLATE_OPEN_FAILED = 0x1000,
            FTEMPLATE_OFF_AXIS_ANGLE = 0x0800,
            FTEMPLATE_NOT_TRAINED = 0x10000,
            FTEMPLATE_NO_LICENSE = 0x0400,
            FTEMPLATE_IO_FAILED = 0x0200,
            FTEMPLATE_INVALID_TEMPLATE = 0x0100,
            FTEMPLATE_INVALID_SCALE_FACTORS = 0x80,
            FTEMPLATE_INVALID_DEPTH = 0x40,
            FTEMPLATE_INVALID_CAM_IMAGE = 0x20,
            FTEMPLATE_INVALID_ANGLES = 0x10,
            FTEMPLATE_INVALID_ACQUISITION = 0x08,
            FTEMPLATE_FINDER_FAILED = 0x04,
            FTEMPLATE_DELETE_FAILED = 0x02,
            FTEMPLATE_ALLOC_FAILED = 0x01
        }
        public ResultFlags iResultFlags;
        public VsFPoint[] ptFPoint;
        public int[] iNPoints;
        public double[,] dPixelToMM;
        public double dTargetAngle;
        public int yCalibrated;
        public int yOriginLL;
        public int[,] iUsedPoints;
        public unsafe FTemplate(long oCamImage, string pcFileName)
        {
            // The ANSI copy lives in unmanaged memory and is freed at the end of the constructor,
            // after the native load has read it.
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            _oCamImage = (void*)oCamImage;
            // Fixed byte count for the native struct that vsLoadFTemplate fills.
            ptFTemplate_priv = (VsStFTemplate*)Module1.malloc(952ul);
            // The two-element scale arrays, three entries in iNPoints and the 3x3 dPixelToMM exist
            // before CopyOutputs_priv runs, so none is null afterwards.
            dMinScale = new double[2];
            dMaxScale = new double[2];
            iNPoints = new int[3];
            dPixelToMM = new double[3, 3];
            tToolRect.dCenter = new double[2];
            tPixelRect.dCenter = new double[2];

            var iLocalRetVal = Module1.vsLoadFTemplate(_oCamImage, ptFTemplate_priv, pcFileName_2p);

            int no = ((iLocalRetVal == 0) ? 1 : 0);

            // InitInputs_priv runs whether or not the load succeeded; CopyOutputs_priv gets 1 only
            // on a zero return.
            InitInputs_priv();
            CopyOutputs_priv(no);
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
        }

        public unsafe int SaveFTemplate(string pcFileName)
        {
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);

            // Managed settings are copied in first so the saved file reflects them rather than the
            // last native state.
            CopyInputs_priv();
            var iLocalRetVal = Module1.vsSaveFTemplate(ptFTemplate_priv, pcFileName_2p);
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
            return iLocalRetVal;
        }

        public unsafe int LoadFTemplate(string pcFileName)
        {
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            // Managed inputs are not copied in before loading.
            var iRetVal = Module1.vsLoadFTemplate(_oCamImage, ptFTemplate_priv, pcFileName_2p);
            InitInputs_priv();
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs_priv(no);
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
            return iRetVal;
        }

        public unsafe int ShowFTemplate()
        {
            // Uses the image handle given at construction.
            return ShowFTemplate(_oCamImage);
        }

        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptFTemplate_priv)));
        }

        public void AllocResultPoints()
        {
            // Capacity only grows, to the largest of its current value, iMaxResultPoints and
            // iNumResultPoints. Example: capacity 10, max 8, count 12 gives 12 and a new array;
            // then max 5, count 3 keeps the 12-slot array.
            var yReallocate = false;

            if (iResultPointsAllocated < iMaxResultPoints)
            {
                iResultPointsAllocated = iMaxResultPoints;
                yReallocate = true;
            }

            if (iResultPointsAllocated < iNumResultPoints)
            {
                iResultPointsAllocated = iNumResultPoints;
                yReallocate = true;
            }

            // With capacity unchanged the existing array and its points are kept; while both
            // counts stay at zero or below, ptFPoint is never assigned.
            if (!yReallocate)
            {
                return;
            }

            // A new array drops all earlier points; each slot gets fresh two-element dLoc and
            // dScale arrays.
            ptFPoint = new VsFPoint[iResultPointsAllocated];
            for (int i = 0; i < iResultPointsAllocated; i++)
            {
                ptFPoint[i].dLoc = new double[2];
                ptFPoint[i].dScale = new double[2];
            }
        }


        unsafe void FreeNative()
        {
            Module1.free(ptFTemplate_priv);
        }

        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                Module1.vsDispose(ptFTemplate_priv);
                Module1.free(ptFTemplate_priv);
            }
            else
            {
                FreeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
