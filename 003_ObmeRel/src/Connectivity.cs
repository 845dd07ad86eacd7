/*
 * Wraps a native blob-analysis environment over one camera image. The constructor mallocs the
 * environment, creates it with vsCreateConnectivity, sets the blob limit and seeds several fields
 * from the values the create call left. DoIt pushes the rect, threshold, input mode, bit plane,
 * transition limits, area limits and display mode into the environment. It then runs
 * vsConnectivity and copies back the result flags, the discard flag and the blob counts. After a
 * run, FindConnectivityBlob or FindConnectivityBlobAtLoc selects a blob, and the feature getters
 * and GetConnectivityBorderChain work on that selection. All of these share the one environment
 * pointer, so they belong after DoIt and before Dispose.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Connectivity : IDisposable
    {
        // feature selectors
        public enum Feature : int
        {
            /// <summary>
            /// Selector numbers passed unchanged, as ints, to the native feature getters. The
            /// wrapper does not check whether a selector suits the double or the long getter called
            /// with it.
            /// </summary>
            CONN_SUM_XY = 352036,
            CONN_SUM_YY = 352035,
            CONN_SUM_XX = 352034,
            CONN_SUM_Y = 352033,
            CONN_SUM_X = 352032,
            CONN_RMS_RADIUS = 352031,
            CONN_MAX_RADIUS_ANG = 352030,
            CONN_MIN_RADIUS_ANG = 352029,
            CONN_MAX_RADIUS = 352028,
            CONN_MIN_RADIUS = 352027,
            CONN_ECCENTRICITY = 352026,
            CONN_MIN_AXIS_ANG = 352025,
            CONN_MAJ_AXIS_ANG = 352024,
            CONN_MIN_AXIS_LEN = 352023,
            CONN_MAJ_AXIS_LEN = 352022,
            CONN_Y_CENTROID = 352021,
            CONN_X_CENTROID = 352020,
            CONN_HAS_SIBLING = 351019,
            CONN_HAS_PARENT = 351018,
            CONN_BOX_AREA = 352017,
            CONN_Y_MAX = 352016,
            CONN_X_MAX = 352015,
            CONN_Y_MIN = 352014,
            CONN_X_MIN = 352013,
            CONN_HOLE_AREA = 352012,
            CONN_HOLE_COUNT = 351011,
            CONN_BLOB_AREA = 352010,
            CONN_ROUNDNESS = 352009,
            CONN_PERIM = 352008,
            CONN_NUM_BND_SEGS = 351007,
            CONN_Y_PERIM = 352006,
            CONN_X_PERIM = 352005,
            CONN_LENGTH = 352004,
            CONN_WIDTH = 352003,
            CONN_COLOR = 351002,
            CONN_CLIPPED_BY_BORDER = 351001,
            /// <summary>
            /// The alias names below reuse these values, so either name sends the same number; for
            /// example, vsArea sends exactly what CONN_BLOB_AREA sends.
            /// </summary>
            CONN_BLOB_INDEX = 351000,
            // Other names the callers use for the values above.
            AREA = CONN_BLOB_AREA, vsArea = CONN_BLOB_AREA, vsBlobArea = CONN_BLOB_AREA, vsConnectivityArea = CONN_BLOB_AREA, VS_CONNECTIVITY_DOUBLE_AREA = CONN_BLOB_AREA, CBLOB_DIAGRECTWIDTH = CONN_BLOB_AREA, X_CENTROID = CONN_X_CENTROID, vsCenterX = CONN_X_CENTROID, vsBlobCenterXPos = CONN_X_CENTROID, vsConnectivityMeanX = CONN_X_CENTROID, VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_X = CONN_X_CENTROID, Y_CENTROID = CONN_Y_CENTROID, vsCenterY = CONN_Y_CENTROID, vsBlobCenterYPos = CONN_Y_CENTROID, vsConnectivityMeanY = CONN_Y_CENTROID, VS_CONNECTIVITY_DOUBLE_OBJECT_CENTER_Y = CONN_Y_CENTROID, MAJOR_AXIS_ANGLE = CONN_MAJ_AXIS_ANG, MAJOR_AXIS_LENGTH = CONN_MAJ_AXIS_LEN, MINOR_AXIS_ANGLE = CONN_MIN_AXIS_ANG, MINOR_AXIS_LENGTH = CONN_MIN_AXIS_LEN, MAX_RADIUS_ANGLE = CONN_MAX_RADIUS_ANG, MAX_RADIUS_LENGTH = CONN_MAX_RADIUS, MIN_RADIUS_ANGLE = CONN_MIN_RADIUS_ANG, MIN_RADIUS_LENGTH = CONN_MIN_RADIUS, IS_CLIPPED = CONN_CLIPPED_BY_BORDER, vsBlobId = CONN_BLOB_INDEX, vsConnectivityBlobId = CONN_BLOB_INDEX, vsLabel = CONN_BLOB_INDEX, VS_CONNECTIVITY_LONG_LABEL = CONN_BLOB_INDEX, CBLOB_CONTOURS_SEQUENCE = CONN_BLOB_INDEX, vsBlobRadius = CONN_RMS_RADIUS, vsConnectivityRadius = CONN_RMS_RADIUS, vsDefinedDiameter = CONN_MAJ_AXIS_LEN, VS_CONNECTIVITY_DOUBLE_OBJECT_MAX_LENGTH = CONN_MAJ_AXIS_LEN
        }

        /// <summary>
        /// Four negative codes given to FindConnectivityBlob as its relation. Every alias maps to
        /// one of them; vsTestNone, for example, sends the same -1 as CONN_FIRST_BLOB.
        /// </summary>
        public enum Relation : int
        {
            CONN_PARENT_BLOB = -4,
            CONN_CHILD_BLOB = -3,
            CONN_NEXT_BLOB = -2,
            CONN_FIRST_BLOB = -1,
            // Other names the callers use for the values above.
            NEXT = CONN_NEXT_BLOB, NEXT_SIBLING = CONN_NEXT_BLOB, En_Next = CONN_NEXT_BLOB, VS_CONNECTIVITY_NEXT = CONN_NEXT_BLOB, vsRelationNext = CONN_NEXT_BLOB, vsTestNext = CONN_NEXT_BLOB, First = CONN_FIRST_BLOB, VS_CONNECTIVITY_FIRST = CONN_FIRST_BLOB, vsFirst = CONN_FIRST_BLOB, vsRelationFirst = CONN_FIRST_BLOB, vsTestNone = CONN_FIRST_BLOB, FIRST_CHILD = CONN_CHILD_BLOB, vsChildOf = CONN_CHILD_BLOB, PARENT = CONN_PARENT_BLOB
        }

        /// <summary>
        /// Image side codes numbered clockwise from the top: 0 top, 1 right, 2 bottom, 3 left.
        /// </summary>
        public enum WhichSide : int
        {
            CONN_IMAGE_LEFT = 3,
            CONN_IMAGE_BOTTOM = 2,
            CONN_IMAGE_RIGHT = 1,
            CONN_IMAGE_TOP = 0,
        }

        /// <summary>
        /// Chain steps as returned by GetConnectivityBorderChain, with 0 as the end code.
        /// </summary>
        public enum ChainDirections : int
        {
            CHAIN_END = 0,
            CHAIN_MOVE_U = 4,
            CHAIN_MOVE_L = 3,
            CHAIN_MOVE_D = 2,
            CHAIN_MOVE_R = 1,
        }

        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// FINISHED is another name for OK, value 0. LINE_TOO_SHORT sits one bit above the
            /// highest named flag, 0x00080000.
            /// </summary>
            OK = 0,
            CONN_INVALID_WHITE_TO_BLACK = 0x00080000,
            CONN_INVALID_BLACK_TO_WHITE = 0x00040000,
            CONN_INVALID_BITPLANE = 0x00020000,
            CONN_TOOL_RECT_CLIPPED = 0x00010000,
            CONN_16BIT_MULTILEVEL = 0x00002000,
            CONN_TMP_SURF_CREATE_FAILED =0x00001000,
            CONN_NO_LICENSE = 0x00000800,
            CONN_INVALID_ACQUISITION = 0x00000400,
            CONN_RUN_LENGTHS_EXHAUSTED = 0x00000200,
            CONN_BLOB_TABLE_EXHAUSTED = 0x00000100,
            CONN_BLOB_SUPPLY_EXHAUSTED = 0x00000080,
            CONN_NO_CURRENT_BLOB = 0x00000040,
            CONN_RECYCLE_FAILED = 0x00000020,
            CONN_INVALID_ENV_TO_RECYCLE = 0x00000010,
            CONN_INVALID_ENV = 0x00000008,
            CONN_ALLOC_ENV_FAILED = 0x00000004,
            CONN_INIT_ENV_FAILED = 0x00000002,
            CONN_INVALID_PARAMETER = 0x00000001,
            // Other names the callers use for the values above.
            FINISHED = OK, LINE_TOO_SHORT = 0x00100000
        }

        unsafe private VsStConnectivityEnviron* ptConnEnv; // Tool Structure Pointer

        // data structure for the object
        unsafe private void* _oCamImage = null;

        // the inputs
        public int yFirstMoments;
        public int ySecondMoments;
        public int ySenseLineCount;
        public int yGrayscaleInput;
        public int yThreshold;
        public int yGPRLInput;
        public short sBackground;
        /// <summary>
        /// sBitPlane, lBlackToWhite, lWhiteToBlack and lMaxArea start from the values read in the
        /// constructor. DoIt sends those back unchanged until a caller edits them, while lMinArea
        /// and lMinHoleArea start at 0.
        /// </summary>
        public short sBitPlane;
        public short sEncoderPerLine;
        public int lWhiteToBlack;
        public int lBlackToWhite;
        public vbVsToolRect tToolRect;
        public int lMinArea;
        public int lMaxArea;
        public int lMinHoleArea;

        // display options
        public DisplayMode eDisplayMode;

        public int yDrawBoundingBox;
        public int yDrawCentroid;
        public int yDrawBestEllipse;
        public int yDrawBoundary;
        public int yDrawRadii;

        // the outputs
        public ResultFlags iResultFlags;
        /// <summary>
        /// These three outputs and iResultFlags are overwritten by every DoIt.
        /// </summary>
        public int yBlobDiscarded;
        public int iNumTopLevelBlobs;
        public int iNumTotalBlobs;

        // the methods

        unsafe public int FindConnectivityBlob(Relation eRelation)
        {
            // The relation goes over as its negative int code, and the native result comes back as
            // is.
            return Module1.vsFindConnectivityBlob(ptConnEnv, (int)eRelation);
        }

        unsafe public int FindConnectivityBlobAtLoc(double dXLoc, double dYLoc)
        {
            // The point is passed through unchanged in image coordinates, and the native result is
            // returned as is.
            return Module1.vsFindConnectivityBlobAtLoc(ptConnEnv, dXLoc, dYLoc);
        }

        unsafe public double GetConnectivityDoubleFeature(Feature eFeature)
        {
            // The selector goes over as its int value, and the double comes back unchanged.
            return Module1.vsGetConnectivityDoubleFeature(ptConnEnv, (int)eFeature);
        }

        unsafe public int GetConnectivityLongFeature(Feature eFeature)
        {
            // Same pass-through as the double getter, returning the native int.
            return Module1.vsGetConnectivityLongFeature(ptConnEnv, (int)eFeature);
        }

        /// <summary>
        /// The blob tool on the image's rect. iDisplay is the display mode (1 draws no graphics);
        /// the table sizes bound what a run may find.
        /// </summary>
        public unsafe Connectivity(long oCamImage, vbVsToolRect tToolRect, int iDisplay, int iMaxBlobs, int iBlobTableSize, int iMaxRuns)
        {
            // The environment lives in malloc memory, which the garbage collector does not move,
            // so its address stays fixed for every later native call.
            ptConnEnv = (VsStConnectivityEnviron*)Module1.malloc((ulong)sizeof(VsStConnectivityEnviron));
            _oCamImage = (void*)oCamImage;
            Module1.vsCreateConnectivity(_oCamImage, ptConnEnv);
            // iMaxBlobs is set after vsCreateConnectivity, so it replaces whatever the create call
            // put there.
            ptConnEnv->iMaxBlobs = iMaxBlobs;
            this.tToolRect = tToolRect;
            // Display code 1 becomes 0 and every other code passes through. iDisplay 2 gives mode
            // 2, while iDisplay 1 gives mode 0.
            eDisplayMode = (DisplayMode)(iDisplay == 1 ? 0 : iDisplay);
            // These defaults are read only after vsCreateConnectivity has filled the environment.
            sBitPlane = (short)ptConnEnv->sBitPlane;
            lBlackToWhite = ptConnEnv->lBlackToWhite;
            lWhiteToBlack = ptConnEnv->lWhiteToBlack;
            lMaxArea = ptConnEnv->lMaxArea;
        }

        /// <summary>Finds the blobs in the rect; FindConnectivityBlob then walks them.</summary>
        public unsafe int DoIt()
        {
            // The rect is converted to native form on every run, so edits to tToolRect apply at
            // the next DoIt.
            ptConnEnv->tToolRect = VsNRect.From(tToolRect);
            ptConnEnv->yThreshold = yThreshold;
            ptConnEnv->yGrayscaleInput = yGrayscaleInput;
            ptConnEnv->sBackground = sBackground;
            ptConnEnv->sBitPlane = sBitPlane;
            ptConnEnv->lWhiteToBlack = lWhiteToBlack;
            ptConnEnv->lBlackToWhite = lBlackToWhite;
            ptConnEnv->lMinArea = lMinArea;
            ptConnEnv->lMaxArea = lMaxArea;
            ptConnEnv->lMinHoleArea = lMinHoleArea;
            ptConnEnv->eDisplayMode = (int)eDisplayMode;
            int iRetVal = Module1.vsConnectivity(ptConnEnv);
            // Outputs are copied back whatever iRetVal is, so they always describe the latest run.
            iResultFlags = (ResultFlags)ptConnEnv->h.iResultFlags;
            yBlobDiscarded = ptConnEnv->yBlobDiscarded;
            iNumTopLevelBlobs = ptConnEnv->iNumTopLevelBlobs;
            iNumTotalBlobs = ptConnEnv->iNumTotalBlobs;
            return iRetVal;
        }

        /// <summary>The current blob's border as chain moves from startPt; the number of moves.</summary>
        unsafe public int GetConnectivityBorderChain(ChainDirections[] eChain, double[] dStartPt)
        {
            // The buffer has eChain's length and starts zeroed, so entries the native call leaves
            // unwritten convert to CHAIN_END.
            int[] iChain = new int[eChain.Length];
            // dStartPt is handed straight to the native call, and iCount is its return value.
            int iCount = Module1.vsGetConnectivityBorderChain(ptConnEnv, iChain, dStartPt);
            // The loop converts the whole array, not only the first iCount entries.
            for (int i = 0; i < eChain.Length; i++)
            {
                eChain[i] = (ChainDirections)iChain[i];
            }
            return iCount;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptConnEnv))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptConnEnv);
            Module1.free(ptConnEnv);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptConnEnv);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and ptConnEnv is left set.
                ReleaseUnmanagedObject();
            }
            else // real dispose
            {
                // The null check and the clearing below make a repeated Dispose(true) a no-op.
                if (ptConnEnv != null)
                {
                    Module1.vsDispose(ptConnEnv);
                    Module1.free(ptConnEnv);
                    ptConnEnv = null;
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
