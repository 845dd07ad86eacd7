/*
 * Holds the settings and results of a native 1D correlation search, along with pointers to its
 * correlation structure and its 1D template. The public fields carry the search rect, depth,
 * result limit, low- and high-resolution minimum scores, sort flag, timeout and display mode. They
 * also receive the result count, 128 point slots, recognition time, maximum scores and built
 * depth. ErrorString reads the error text through the correlation pointer. Dispose(true) calls
 * vsDispose on that structure, frees it and clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Correlate1D : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// Names that share a value, such as the CORRELATE1D_ and CORRELATE_ pairs, are the
            /// same bit under two names.
            /// </summary>
            OK = 0,
            CORRELATE1D_EXTERNAL_DATA_LEN_MISMATCH = 0x00008000,
            CORRELATE_EXTERNAL_DATA_LEN_MISMATCH = 0x00008000,
            CORRELATE1D_ALLOC_FAILED = 0x00000004,
            CORRELATE1D_TOOL_OUTSIDE_IMAGE = 0x00000400,
            CORRELATE1D_INVALID_DEPTH = 0x00000100,
            CORRELATE1D_INVALID_TEMPLATE = 0x00000002,
            CORRELATE1D_INVALID_CAM_IMAGE = 0x00000001,
            CORRELATE1D_INVALID_ACQUISITION = 0x00002000,
            CORRELATE1D_SURF_MAP_FAILED = 0x00000080,
            CORRELATE_SURF_MAP_FAILED = 0x00000080,
            CORRELATE1D_UNIFORM_TEMPLATE = 0x00000010,
            CORRELATE_UNIFORM_TEMPLATE = 0x00000010,
            CORRELATE1D_NO_SUBPIXEL = 0x00000200,
            CORRELATE_NO_SUBPIXEL = 0x00000200,
            CORRELATE1D_SEARCH_TOO_SMALL = 0x00000400,
            CORRELATE_SEARCH_TOO_SMALL = 0x00000400,
            CORRELATE1D_INVALID_OBJECT = 0x00000020,
            CORRELATE1D_TOOL_CLIPPED_BY_IMAGE = 0x00020000,
            CORRELATE1D_OFF_AXIS_ANGLE = 0x00020000,
            CORRELATE1D_DONT_CARE_NOT_ALLOWED = 0x00001000,
            CORRELATE_DONT_CARE_NOT_ALLOWED = 0x00001000,
        }

        unsafe void* _oCamImage = null;

        /// <summary>
        /// Correlation structure used by ErrorString and released by Dispose.
        /// </summary>
        unsafe private VsStCorrelate* ptCorrelate; // Tool Structure Pointer
        unsafe private VsStCTemplate* pt1DTemplate; // 1D correlation template

        public vbVsToolRect tToolRect;
        public int iDepth;
        public int iMaxResultPoints;
        public double dLoResMinScore;
        public double dHiResMinScore;
        public int ySortResultPoints;
        public double dTimeout;
        public int eDisplayMode;

        public int iNumResultPoints;
        /// <summary>
        /// The array is created with 128 entries. Each StCPoint starts with a null dLoc, since a
        /// default struct holds null references.
        /// </summary>
        public StCPoint[] ptCPoint = new StCPoint[128];
        public double dRecogTime;
        public int iMaximumScores;
        public int iBuiltDepth;

        public ResultFlags iResultFlags;

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptCorrelate))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptCorrelate);
            Module1.free(ptCorrelate);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptCorrelate);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs on ptCorrelate; vsDispose is skipped.
                ReleaseUnmanagedObject();
            }
            else if (ptCorrelate != null) // real dispose
            {
                Module1.vsDispose(ptCorrelate);
                Module1.free(ptCorrelate);
                // Clearing the pointer makes a repeated Dispose(true) skip the release.
                ptCorrelate = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// One result point: a location array, a score, and an image gain and offset.
        /// </summary>
        public struct StCPoint
        {
            /// <summary>
            /// dLoc starts null and needs an array before anything is stored in it.
            /// </summary>
            public double[] dLoc;
            public double dScore;
            public double dImageGain;
            public double dImageOffset;
        }
    }
}
