/*
 * Holds one search template in a native struct and mirrors its settings, pixels, mask, calibration
 * and match results in public managed fields. A template comes either from a file (the path
 * constructor or LoadFTemplate) or from training on an image rect (the other constructor). In both
 * cases InitInputs_priv pulls the settings out, and CopyOutputs_priv pulls the flags and, on
 * success, the pixels, calibration and matches out. CopyInputs_priv pushes edited settings and the
 * mask back; SaveFTemplate and Finder.Find call it before using the struct. Finder also reads
 * ptFTemplate_priv directly.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class FTemplate : IDisposable
    {
        /// <summary>
        /// Image the template was loaded or trained on; the parameterless ShowFTemplate draws into
        /// it.
        /// </summary>
        unsafe void* _oCamImage;
        /// <summary>
        /// Current length of ptFPoint; AllocResultPoints only ever raises it.
        /// </summary>
        int iResultPointsAllocated;

        /// <summary>
        /// Native template struct, owned until Dispose nulls it. Finder reads its yTrained flag and
        /// passes it to vsFindTemplate.
        /// </summary>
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
        /// <summary>
        /// Scale range as X then Y. CopyInputs_priv reads both entries of this and dMaxScale, so
        /// replacement arrays need two.
        /// </summary>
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
        /// <summary>
        /// Template pixels indexed [row, column], rebuilt by each valid CopyOutputs_priv from the
        /// native buffer.
        /// </summary>
        public byte[,] pbTemplate;
        /// <summary>
        /// Mask in the same layout. Edits reach the native template only through CopyInputs_priv,
        /// and only when the array covers the template's height and width.
        /// </summary>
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
        /// <summary>
        /// Match results; only the first iNumResultPoints entries are current, since the array can
        /// be longer.
        /// </summary>
        public VsFPoint[] ptFPoint;
        public int[] iNPoints;
        /// <summary>
        /// 3×3 matrix filled row by row from the struct's nine-entry dPixelToMM array.
        /// </summary>
        public double[,] dPixelToMM;
        public double dTargetAngle;
        public int yCalibrated;
        public int yOriginLL;
        public int[,] iUsedPoints;
        /// <summary>
        /// The path is marshalled to an ANSI copy in unmanaged memory, which is freed once loading
        /// and copying are done. Settings are read even when loading fails, but pixels and results
        /// are read only when it succeeded.
        /// </summary>
        public unsafe FTemplate(long oCamImage, string pcFileName)
        {
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            _oCamImage = (void*)oCamImage;
            ptFTemplate_priv = (VsStFTemplate*)Module1.malloc(952ul);
            dMinScale = new double[2];
            dMaxScale = new double[2];
            iNPoints = new int[3];
            dPixelToMM = new double[3, 3];
            tToolRect.dCenter = new double[2];
            tPixelRect.dCenter = new double[2];

            var iLocalRetVal = Module1.vsLoadFTemplate(_oCamImage, ptFTemplate_priv, pcFileName_2p);

            int no = ((iLocalRetVal == 0) ? 1 : 0);

            InitInputs_priv();
            CopyOutputs_priv(no);
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
        }

        /// <summary>Trains a template from the image's pixels in the rect, for the angle and scale ranges.</summary>
        public unsafe FTemplate(long oCamImage, vbVsToolRect vbToolRect, int iDepth, double dMinAngle, double dMaxAngle, double[] dMinScale, double[] dMaxScale)
        {
            // vsInitFTemplate fills the struct with defaults, which InitInputs_priv copies out.
            // The arguments then replace the rect, depth, angles and scales, and CopyInputs_priv
            // writes all settings back before training. The scale arrays are copied into new
            // arrays, so later changes to the caller's arrays don't reach this template; each
            // needs at least two entries.
            _oCamImage = (void*)oCamImage;
            ptFTemplate_priv = (VsStFTemplate*)Module1.malloc((ulong)sizeof(VsStFTemplate));
            iNPoints = new int[3];
            dPixelToMM = new double[3, 3];
            tPixelRect.dCenter = new double[2];
            Module1.vsInitFTemplate(_oCamImage, ptFTemplate_priv);
            InitInputs_priv();
            tToolRect = vbToolRect;
            this.iDepth = iDepth;
            this.dMinAngle = dMinAngle;
            this.dMaxAngle = dMaxAngle;
            this.dMinScale = new double[] { dMinScale[0], dMinScale[1] };
            this.dMaxScale = new double[] { dMaxScale[0], dMaxScale[1] };
            CopyInputs_priv();
            int iRetVal = Module1.vsTrainFTemplate(_oCamImage, ptFTemplate_priv);
            // Outputs are read even when training fails, so the flags, including NOT_TRAINED, are
            // set; pixels, calibration and matches are read only on success.
            CopyOutputs_priv(iRetVal == 0 ? 1 : 0);
        }

        /// <summary>The settings as the template holds them.</summary>
        unsafe void InitInputs_priv()
        {
            VsStFTemplate* t = ptFTemplate_priv;
            // Gives tToolRect a fresh two-entry center array before To fills the rect from the
            // native one.
            tToolRect.dCenter = new double[2];
            t->tToolRect.To(ref tToolRect);
            iDepth = t->iDepth;
            iPyramidType = (PyramidType)t->iPyramidType;
            dMinAngle = t->dMinAngle;
            dMaxAngle = t->dMaxAngle;
            // New arrays on each call detach any scale arrays a caller was holding.
            dMinScale = new double[] { t->dMinScaleX, t->dMinScaleY };
            dMaxScale = new double[] { t->dMaxScaleX, t->dMaxScaleY };
            yUniformScaling = t->yUniformScaling;
            iSpeed = t->iSpeed;
            iTemplateType = (TemplateType)t->iTemplateType;
            yMultiLayerBuildup = t->yMultiLayerBuildup;
            dLoResMinScore = t->dLoResMinScore;
            dHiResMinScore = t->dHiResMinScore;
            iAccuracy = t->iAccuracy;
            iIgnoreValuesAbove = t->iIgnoreValuesAbove;
            iIgnoreValuesBelow = t->iIgnoreValuesBelow;
            iCorrelationType = (CorrelationType)t->iCorrelationType;
            dGainFactor = t->dGainFactor;
            iOffsetValue = t->iOffsetValue;
            yAllowNegatives = t->yAllowNegatives;
            iMinimumPyramidDepth = t->iMinimumPyramidDepth;
            iMaxResultPoints = t->iMaxResultPoints;
            yComputeTrueNgcScore = t->yComputeTrueNgcScore;
        }

        /// <summary>The settings, and an edited mask of the template's size, to the template.</summary>
        internal unsafe void CopyInputs_priv()
        {
            VsStFTemplate* t = ptFTemplate_priv;
            t->tToolRect = VsNRect.From(tToolRect);
            t->iDepth = iDepth;
            t->iPyramidType = (int)iPyramidType;
            t->dMinAngle = dMinAngle;
            t->dMaxAngle = dMaxAngle;
            t->dMinScaleX = dMinScale[0];
            t->dMinScaleY = dMinScale[1];
            t->dMaxScaleX = dMaxScale[0];
            t->dMaxScaleY = dMaxScale[1];
            t->yUniformScaling = yUniformScaling;
            t->iSpeed = iSpeed;
            t->iTemplateType = (int)iTemplateType;
            t->yMultiLayerBuildup = yMultiLayerBuildup;
            t->dLoResMinScore = dLoResMinScore;
            t->dHiResMinScore = dHiResMinScore;
            t->iAccuracy = iAccuracy;
            t->iIgnoreValuesAbove = iIgnoreValuesAbove;
            t->iIgnoreValuesBelow = iIgnoreValuesBelow;
            t->iCorrelationType = (int)iCorrelationType;
            t->dGainFactor = dGainFactor;
            t->iOffsetValue = iOffsetValue;
            t->yAllowNegatives = yAllowNegatives;
            t->iMinimumPyramidDepth = iMinimumPyramidDepth;
            t->iMaxResultPoints = iMaxResultPoints;
            t->yComputeTrueNgcScore = yComputeTrueNgcScore;
            // The mask is written back only when both masks exist and the managed one is at least
            // iHeight rows by iWidth columns. Extra rows or columns are ignored, and a smaller
            // array is skipped without error. Element [j, i] goes to index j * iWidth + i; for
            // example, row 2, column 1 of a width-4 mask goes to index 9.
            if (pbMask != null && t->pbMask != null && pbMask.GetLength(0) >= t->iHeight && pbMask.GetLength(1) >= t->iWidth)
            {
                for (int j = 0; j < t->iHeight; j++)
                    for (int i = 0; i < t->iWidth; i++)
                        t->pbMask[j * t->iWidth + i] = pbMask[j, i];
            }
        }

        /// <summary>The template's flags, pixels, mask, calibration and matches.</summary>
        internal unsafe void CopyOutputs_priv(int yValid)
        {
            VsStFTemplate* t = ptFTemplate_priv;
            iResultFlags = (ResultFlags)t->h.iResultFlags;
            // NOT_TRAINED is added from the struct's yTrained flag on every call, before the
            // yValid check, so it appears even after a failed load or search.
            if (t->yTrained == 0)
            {
                iResultFlags |= ResultFlags.FTEMPLATE_NOT_TRAINED;
            }
            if (yValid == 0) return;
            // The rect, pixel and mask arrays are rebuilt to the template's current size on each
            // valid call, which replaces any mask edits not yet pushed by CopyInputs_priv.
            tPixelRect.dCenter = new double[2];
            t->tPixelRect.To(ref tPixelRect);
            pbTemplate = new byte[t->iHeight, t->iWidth];
            pbMask = new byte[t->iHeight, t->iWidth];
            for (int j = 0; j < t->iHeight; j++)
                for (int i = 0; i < t->iWidth; i++)
                {
                    pbTemplate[j, i] = t->pbPixels[j * t->iWidth + i];
                    pbMask[j, i] = t->pbMask[j * t->iWidth + i];
                }
            // Row-major unpacking; for example, i = 5 goes to [5 / 3, 5 % 3] = [1, 2].
            for (int i = 0; i < 9; i++)
            {
                dPixelToMM[i / 3, i % 3] = t->dPixelToMM[i];
            }
            dTargetAngle = t->dTargetAngle;
            yCalibrated = t->yCalibrated;
            yOriginLL = t->yOriginLL;
            iNumResultPoints = t->iNumResultPoints;
            // Grows ptFPoint when iMaxResultPoints or iNumResultPoints exceeds its length, before
            // the loop indexes it.
            AllocResultPoints();
            for (int i = 0; i < iNumResultPoints; i++)
            {
                // Each match takes five doubles: X, Y, orientation, one scale and score, so match
                // 2 reads indices 10 to 14. The single scale is stored in both dScale entries.
                ptFPoint[i].dLoc[0] = t->dResults[5 * i];
                ptFPoint[i].dLoc[1] = t->dResults[5 * i + 1];
                ptFPoint[i].dOrientation = t->dResults[5 * i + 2];
                ptFPoint[i].dScale[0] = ptFPoint[i].dScale[1] = t->dResults[5 * i + 3];
                ptFPoint[i].dScore = t->dResults[5 * i + 4];
            }
        }

        /// <summary>Draws the template into the image over its rect.</summary>
        public unsafe int ShowFTemplate(void* oCamImage)
        {
            // Returns the native result unchanged; oCamImage may be any native image pointer.
            return Module1.vsShowFTemplate(oCamImage, ptFTemplate_priv);
        }

        public unsafe int SaveFTemplate(string pcFileName)
        {
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);

            // Settings and mask are pushed first, so the saved file matches the public fields.
            CopyInputs_priv();
            var iLocalRetVal = Module1.vsSaveFTemplate(ptFTemplate_priv, pcFileName_2p);
            // The ANSI copy of the path is freed after the call, whatever it returned.
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
            return iLocalRetVal;
        }

        public unsafe int LoadFTemplate(string pcFileName)
        {
            var pcFileName_2p = (sbyte*)Marshal.StringToHGlobalAnsi(pcFileName);
            var iRetVal = Module1.vsLoadFTemplate(_oCamImage, ptFTemplate_priv, pcFileName_2p);
            // Replaces every managed setting with the struct's state after the load, dropping
            // edits not yet saved; this runs even when loading failed.
            InitInputs_priv();
            int no = ((iRetVal == 0) ? 1 : 0);

            CopyOutputs_priv(no);
            Marshal.FreeHGlobal(new IntPtr(pcFileName_2p));
            return iRetVal;
        }

        public unsafe int ShowFTemplate()
        {
            return ShowFTemplate(_oCamImage);
        }

        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptFTemplate_priv)));
        }

        /// <summary>
        /// Raises the capacity to the larger of iMaxResultPoints and iNumResultPoints and never
        /// shrinks it. Starting from 0 with a maximum of 10 and 3 matches, it becomes 10; a later
        /// call with a maximum of 5 and 12 matches makes it 12. Growing replaces ptFPoint with a
        /// new array whose entries get fresh two-entry dLoc and dScale arrays, which drops earlier
        /// values. Without growth, the old array and its values stay.
        /// </summary>
        public void AllocResultPoints()
        {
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

            if (!yReallocate)
            {
                return;
            }

            ptFPoint = new VsFPoint[iResultPointsAllocated];
            for (int i = 0; i < iResultPointsAllocated; i++)
            {
                ptFPoint[i].dLoc = new double[2];
                ptFPoint[i].dScale = new double[2];
            }
        }


        /// <summary>
        /// Frees only the memory; native cleanup runs solely on the disposing path of
        /// Dispose(bool).
        /// </summary>
        unsafe void FreeNative()
        {
            Module1.free(ptFTemplate_priv);
        }

        /// <summary>
        /// Returns at once when already disposed. With disposing true, vsDispose runs before the
        /// memory is freed. The pointer is nulled last, and Finder must not be given this template
        /// afterwards.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptFTemplate_priv == null)
            {
                return;
            }
            if (disposing)
            {
                Module1.vsDispose(ptFTemplate_priv);
                Module1.free(ptFTemplate_priv);
            }
            else
            {
                FreeNative();
            }
            ptFTemplate_priv = null;
        }

        /// <summary>
        /// Frees the native template now and suppresses finalization.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
