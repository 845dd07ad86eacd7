/*
 * Holds the settings and results of a native 2D correlation search, along with pointers to its
 * correlation structure and its template. The public fields take the search rect, depth, result
 * limit, two minimum scores, sort flag, timeout and display mode. They also receive the result
 * count, 128 point slots, recognition time, maximum scores and built depth. ErrorString reads the
 * native error text through the correlation pointer. Dispose(true) calls vsDispose on that
 * structure, frees it and clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Correlate2D : IDisposable
    {
        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// Every nonzero member is a single bit, so flags are tested with a bitwise AND; OK,
            /// listed last, is zero.
            /// </summary>
            CORRELATE_MATCHES_RESTRICTED = 0x00100000,
            CORRELATE_DEPTH_MISMATCH = 0x00080000,
            CORRELATE_REALLOCATION = 0x00040000,
            CORRELATE_TOOL_CLIPPED_BY_IMAGE = 0x00020000,
            CORRELATE_OFF_AXIS_ANGLE = 0x00010000,
            CORRELATE_NO_LICENSE = 0x00004000,
            CORRELATE_INVALID_ACQUISITION = 0x00002000,
            CORRELATE_TIMED_OUT = 0x00001000,
            CORRELATE_INVALID_MINSCORE = 0x00000800,
            CORRELATE_TOOL_OUTSIDE_IMAGE = 0x00000400,
            CORRELATE_INVALID_DEPTH = 0x00000100,
            CORRELATE_INVALID_CORRELATE_OBJECT = 0x00000020,
            CORRELATE_ALLOC_FAILED = 0x00000004,
            CORRELATE_INVALID_TEMPLATE = 0x00000002,
            CORRELATE_INVALID_CAM_IMAGE = 0x00000001,
            OK = 0x00000000,
        }

        unsafe private void* _oCamImage = null;

        /// <summary>
        /// Correlation structure used by ErrorString and released by Dispose.
        /// </summary>
        unsafe private VsStCorrelate* ptCorrelate; // Tool Structure Pointer

        unsafe private VsStCTemplate* pt2DTemplate; // correlation template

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
        /// The array is created with 128 entries. Each StCPoint's dLoc starts null, as default
        /// struct values hold null references.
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
                // With the pointer cleared, a repeated Dispose(true) does nothing.
                ptCorrelate = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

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
