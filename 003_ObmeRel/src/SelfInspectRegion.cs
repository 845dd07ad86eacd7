/*
 * Wraps a native tool that marks, in an output image, a region of an input image bounded by a
 * sequence of lines and circular arcs. The constructor allocates the native structure, creates it
 * from the two image handles, and reads its edge threshold and polarity defaults. Callers add
 * boundaries one at a time with AddLineToSelfInspect and AddArcToSelfInspect, set the public
 * fields, and then call DoIt. DoIt runs vsSelfInspectRegion on the boundaries added so far and
 * then resets the sequence, so boundaries must be added again before each run. Unlike the other
 * wrappers here, Dispose clears the pointer on both paths.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public partial class SelfInspectRegion : IDisposable
    {
        /// <summary>
        /// The members have no explicit values, so they run from 0 to 6 in the order listed:
        /// ANDED_IMAGE_WITH_BLOB is 6 and NOT_SET is 0.
        /// </summary>
        public enum ShowOptions : int
        {
            SELF_INSPECT_DISPLAY_NONE,
            SELF_INSPECT_DISPLAY_LINE_ARC_BOUNDARY,
            SELF_INSPECT_DISPLAY_FLOODED_REGION,
            SELF_INSPECT_DISPLAY_ERODED_IMAGE,
            SELF_INSPECT_DISPLAY_EDGE_IMAGE,
            SELF_INSPECT_DISPLAY_THRESHOLDED_IMAGE,
            SELF_INSPECT_DISPLAY_ANDED_IMAGE,
            // Other names the callers use for the values above.
            ANDED_IMAGE_WITH_BLOB = SELF_INSPECT_DISPLAY_ANDED_IMAGE, NOT_SET = SELF_INSPECT_DISPLAY_NONE
        }
        /// <summary>
        /// Error flags only; every member is a single low bit.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            INSPECT_REGION_INVALID_CAM_IMAGE = 0x00000001, //Invalid input camera
            INSPECT_REGION_BAD_PART = 0x00000002, //Part of the path was outside the rectangle.
            INSPECT_REGION_INVALID_STRUCT = 0x00000004, //Invalid SelfInspectRegion structure
            INSPECT_REGION_INVALID_INPUT_RECT = 0x00000008, //Failed to define input rect.
            INSPECT_REGION_INVALID_ACQUISITION = 0x00000010, //Invalid acquisition
            INSPECT_REGION_SUBTOOL_FAILED = 0x00000020, //An internal vision sub-tool failed.
            INSPECT_REGION_TOO_MANY_TOOLS_IN_SEQUENCE = 0x00000040, //Too many tools being called in a row.
            INSPECT_REGION_INTERSECTION_OF_TOOLS_FAILED = 0x00000080, //The intersection of the visor tools did not equal the desired area.
            INSPECT_REGION_ALLOC_FAILED = 0x00000100, //Memory allocation failed.
        }

        unsafe private VsStSelfInspectRegion* ptSelfInspect;
        unsafe private void* _oInCamImage;
        unsafe private void* _oOutCamImage;
        public int yEdgeProcessing;
        public int iEdgeThreshold;
        public int iBlackToWhite;
        public int iWhiteToBlack;
        public int iNumErosions;
        /// <summary>
        /// InitInputs does not read this field, yEdgeProcessing or iNumErosions, so they start at
        /// 0. For iShowStage that is SELF_INSPECT_DISPLAY_NONE.
        /// </summary>
        public ShowOptions iShowStage;
        public ResultFlags iResultFlags;
        public unsafe SelfInspectRegion(long oInCamImage, long oOutCamImage)
        {
            void* memory = Module1.malloc(unchecked((uint)sizeof(VsStSelfInspectRegion)));
            this.ptSelfInspect = (VsStSelfInspectRegion*)memory;
            this._oInCamImage = (void*)((IntPtr)oInCamImage);
            this._oOutCamImage = (void*)((IntPtr)oOutCamImage);
            // The raw long handles are passed here, while the stored void* copies are not used by
            // the calls in this class.
            int num = Module1.vsCreateSelfInspectRegion(oInCamImage, oOutCamImage, (VsStSelfInspectRegion*)memory);
            this.InitInputs();
            if (num != 0)
            {
                // -1 sets every flag bit, so a failed create reads as failed.
                this.iResultFlags = (ResultFlags)(-1);
            }
        }
        unsafe void InitInputs()
        {
            iEdgeThreshold = ptSelfInspect->iEdgeThreshold;
            iBlackToWhite = ptSelfInspect->iBlackToWhite;
            iWhiteToBlack = ptSelfInspect->iWhiteToBlack;
        }

        unsafe void CopyInputs()
        {
            ptSelfInspect->yEdgeProcessing = yEdgeProcessing;
            ptSelfInspect->iEdgeThreshold = iEdgeThreshold;
            ptSelfInspect->iBlackToWhite = iBlackToWhite;
            ptSelfInspect->iWhiteToBlack = iWhiteToBlack;
            ptSelfInspect->iNumErosions = iNumErosions;
            ptSelfInspect->iShowStage = (int)iShowStage;
        }

        /// <summary>Adds a boundary line through the point at the angle (degrees).</summary>
        public unsafe int AddLineToSelfInspect(double[] dPoint, double dAngle)
        {
            // A line record is four values: x, y, angle, and 0 in the fourth slot. The arc record
            // puts 1 in that slot, which tells the two record shapes apart.
            return Module1.vsAddSelfInspectBoundary(ptSelfInspect, new double[] { dPoint[0], dPoint[1], dAngle, 0 });
        }

        /// <summary>Adds a boundary arc of the circle between the angles (degrees).</summary>
        public unsafe int AddArcToSelfInspect(double[] dCenter, double dRadius, double dMinAngle, double dMaxAngle)
        {
            // An arc record is six values: center x, center y, radius, 1, minimum angle and
            // maximum angle.
            return Module1.vsAddSelfInspectBoundary(ptSelfInspect, new double[] { dCenter[0], dCenter[1], dRadius, 1, dMinAngle, dMaxAngle });
        }

        /// <summary>Marks the region the boundaries enclose into the output image; then starts a new sequence.</summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            // Uses every boundary added since the last reset, in the order they were added.
            int iRetVal = Module1.vsSelfInspectRegion(ptSelfInspect);
            iResultFlags = (ResultFlags)ptSelfInspect->h.iResultFlags;
            // The reset's return value is discarded, so the caller sees only the region call's
            // code and flags.
            Module1.vsResetSelfInspectSequence(ptSelfInspect);
            return iRetVal;
        }

        /// <summary>
        /// Drops any boundaries added so far without running the tool.
        /// </summary>
        public unsafe int ResetSelfInspectSequence()
        {
            return Module1.vsResetSelfInspectSequence(ptSelfInspect);
        }
        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptSelfInspect));
        }
        ~SelfInspectRegion()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptSelfInspect);
            Module1.free(ptSelfInspect);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptSelfInspect);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptSelfInspect == null)
            {
                return;
            }
            if (disposing)
            {
                Module1.vsDispose(ptSelfInspect);
                Module1.free(ptSelfInspect);
            }
            else
            {
                // The finalizer path frees the native memory without calling vsDispose.
                this.FreeStructure();
            }
            ptSelfInspect = null;
        }
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
