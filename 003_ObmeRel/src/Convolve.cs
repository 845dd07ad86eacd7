/*
 * Wraps a native convolution tool that filters a rectangle of an input camera image into an output
 * image. The constructor mallocs the tool structure and passes vsCreateImageTool the addresses of
 * its header h and shared arguments a. It then sets the defaults: a predefined lowpass kernel of
 * radius 1, output MSB 7, output placed at the rect center, and the caller's input MSB. DoIt
 * copies every public setting into the structure through CopyInputs, runs vsConvolve and reads the
 * result flags back, so edits take effect at the next DoIt. Dispose(true) releases the native tool
 * and clears the pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;

namespace ObmeRel
{
    public class Convolve : IDisposable
    {
        // filter types
        public enum PdkVision1Operate
        {
            Camera = 0,
            Iterations = 3
        }

        /// <summary>
        /// Filter codes sent as eFilterType. They are plain values from 0 to 12, not bits, and the
        /// vb-prefixed aliases send the same numbers as the CONV_ names.
        /// </summary>
        public enum FilterType : int
        {
            CONV_FILTER_LOWPASS_V = 12,
            CONV_FILTER_LOWPASS_H = 11,
            CONV_FILTER_EDGE_DR = 10,		/* EDGE detection 135 	D' */
            CONV_FILTER_EDGE_DL = 9,		/* EDGE detection 45 	D */
            CONV_FILTER_EDGE_V = 8,		/* EDGE detection 90 	V */
            CONV_FILTER_EDGE_H = 7,		/* EDGE detection 0 	H */
            CONV_FILTER_LAPLACIAN_GAUSSIAN = 6,
            CONV_FILTER_GAUSSIAN = 5,
            CONV_FILTER_LAPLACIAN = 4,
            CONV_FILTER_LOWPASS = 3,
            CONV_FILTER_SHARP = 2,
            CONV_FILTER_IDENTITY = 1,
            CONV_FILTER_NONE = 0,
            // Other names the callers use for the values above.
            vbFilterLowpass = CONV_FILTER_LOWPASS, vbFilterLowPassH = CONV_FILTER_LOWPASS_H, vbFilterLowPassV = CONV_FILTER_LOWPASS_V, vbFilterSharp = CONV_FILTER_SHARP, vbFilterLaplacian = CONV_FILTER_LAPLACIAN, vbFilterGaussian = CONV_FILTER_GAUSSIAN, vbFilterLaplacGaussian = CONV_FILTER_LAPLACIAN_GAUSSIAN, vbFilterEdgeH = CONV_FILTER_EDGE_H, vbFilterEdgeV = CONV_FILTER_EDGE_V, vbFilterEdgeDL = CONV_FILTER_EDGE_DL, vbFilterEdgeDR = CONV_FILTER_EDGE_DR
        }

        // result flags
        public enum ResultFlags : int
        {
            /// <summary>
            /// OK is zero and the other members are single bits, tested with a bitwise AND.
            /// CONV_NO_AP shares 0x80 with CONV_ALLOC_FAILED, so that bit matches both names.
            /// </summary>
            OK = 0,
            CONV_COPY_REQUIRED = 0x00100000,
            CONV_DATA_OVERFLOW = 0x00080000,
            CONV_SMALL_CHANGE = 0x00040000,
            CONV_BIG_CHANGE = 0x00020000,
            CONV_RECT_CLIPPED = 0x00010000,
            CONV_NO_LICENSE = 0x00000200,
            CONV_INVALID_ACQUISITION = 0x00000100,
            CONV_ALLOC_FAILED = 0x00000080,
            CONV_RECT_OUT_BOUND = 0x00000040,
            CONV_INVALID_KERNEL_INDEX = 0x00000020,
            CONV_INVALID_KERNEL_SIZE = 0x00000010,
            CONV_INVALID_SHIFT_AMOUNT = 0x00000008,
            CONV_INVALID_MSB = 0x00000004,
            CONV_INVALID_STRUCT = 0x00000002,
            CONV_INVALID_CAM_IMAGE = 0x00000001,
            CONV_NO_AP = 0x00000080,
        }

        unsafe private VsStConvolve* ptConvolve; // Tool Structure Pointer

        // data structure for the object
        unsafe private void* _oInCamImage = null;
        unsafe private void* _oOutCamImage = null;

        public vbVsToolRect tToolRect;
        /// <summary>
        /// Output position, X at index 0 and Y at 1. The constructor replaces this array with
        /// values copied from the rect center.
        /// </summary>
        public double[] dOutCenter = new double[2];
        public int yPreDefinedKernel;
        public FilterType vbFilterType;
        public int iKernelRadius;
        /// <summary>
        /// iKernelIndex starts at 99 and is sent on every run. The constructor does not change it,
        /// and it stays 99 unless a caller sets it.
        /// </summary>
        public int iKernelIndex = 99;
        public int iInMSB;
        /// <summary>
        /// yAbsoluteValue and iOutShift start at 0 and are sent on every run.
        /// </summary>
        public int yAbsoluteValue = 0;
        public int iOutMSB;
        public int iOutShift;

        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;

        public ResultFlags iResultFlags;

        public unsafe Convolve(long oInCamImage, int iInMSB, vbVsToolRect vbToolRect, long oOutCamImage)
        {
            // The structure sits in malloc memory, which the garbage collector does not move, so
            // the native side keeps a fixed address.
            ptConvolve = (VsStConvolve*)Module1.malloc((ulong)sizeof(VsStConvolve));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptConvolve->h, VsTools.Convolve, _oInCamImage, _oOutCamImage, &ptConvolve->a);
            tToolRect = vbToolRect;
            // Copying the two doubles means later edits to vbToolRect.dCenter do not move the
            // output.
            dOutCenter = new double[] { vbToolRect.dCenter[0], vbToolRect.dCenter[1] };
            this.iInMSB = iInMSB;
            // Only the output MSB gets a default here; iInMSB keeps the caller's value.
            iOutMSB = 7;
            // These three lines set the default filter: a predefined kernel of type
            // CONV_FILTER_LOWPASS with radius 1.
            yPreDefinedKernel = 1;
            vbFilterType = FilterType.CONV_FILTER_LOWPASS;
            iKernelRadius = 1;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsConvolve(ptConvolve);
            // Flags are read whatever iRetVal is.
            iResultFlags = (ResultFlags)ptConvolve->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            // The shared image-tool arguments a are filled first, then the convolution-specific
            // fields.
            ptConvolve->a.tToolRect = VsNRect.From(tToolRect);
            ptConvolve->a.dOutX = dOutCenter[0];
            ptConvolve->a.dOutY = dOutCenter[1];
            ptConvolve->a.iInMSB = iInMSB;
            ptConvolve->a.iOutMSB = iOutMSB;
            // The output bit plane is set to 7 and bit protection to 0 on every run; no public
            // field changes them here.
            ptConvolve->a.iOutBitPlane = 7;
            ptConvolve->a.yProtectBits = 0;
            ptConvolve->a.eInDisplayMode = (int)eInDisplayMode;
            ptConvolve->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptConvolve->yPreDefinedKernel = yPreDefinedKernel;
            // The filter enum is sent as its int code; for example, CONV_FILTER_GAUSSIAN sends 5.
            ptConvolve->eFilterType = (int)vbFilterType;
            ptConvolve->iKernelRadius = iKernelRadius;
            ptConvolve->iKernelIndex = iKernelIndex;
            ptConvolve->yAbsoluteValue = yAbsoluteValue;
            ptConvolve->iOutShift = iOutShift;
        }

        unsafe public String ErrorString()
        {
            // The native pointer is read as a null-terminated ANSI string and copied into a
            // managed String.
            return (Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptConvolve))));
        }

        unsafe private void ReleaseManagedObject()
        {
            Module1.vsDispose(ptConvolve);
            Module1.free(ptConvolve);
        }

        unsafe private void ReleaseUnmanagedObject()
        {
            Module1.free(ptConvolve);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(Boolean p)
        {
            if (p == false)  // stack unwind
            {
                // With p false, only free runs; vsDispose is skipped and ptConvolve is left set.
                ReleaseUnmanagedObject();
            }
            else if (ptConvolve != null) // real dispose
            {
                Module1.vsDispose(ptConvolve);
                Module1.free(ptConvolve);
                // Clearing the pointer makes a repeated Dispose(true) skip the release.
                ptConvolve = null;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
