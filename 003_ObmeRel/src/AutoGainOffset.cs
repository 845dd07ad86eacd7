/*
 * Computes a gain and offset for an image region through the native auto gain/offset tool. The
 * constructor allocates the native struct and lets vsCreateImageTool bind the same image as both
 * input and output. DoIt copies the public settings into the struct, runs vsAutoGainOffset, then
 * reads back the result flags and the computed dGain and dOffset. Dispose releases the struct.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public class AutoGainOffset : IDisposable
    {
        /// <summary>
        /// Native struct owned by this object from construction until Dispose, which sets it to
        /// null.
        /// </summary>
        private unsafe VsStAutoGainOffset* ptAutoGainOffset;
        private unsafe void* _oCamImage;

        public vbVsToolRect tToolRect;
        public int iMaxInMSB;
        public int lAllowedLowSaturate;
        public int lAllowedHighSaturate;
        public byte bAvoidLow;
        public byte bAvoidHigh;
        public int yApply;
        public double dGain;
        public double dOffset;
        public ResultFlags iResultFlags;
        /// <summary>
        /// Flag values, combined bitwise in iResultFlags after each DoIt.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0,
            AUTOGAIN_TOOL_CLIPPED_BY_IMAGE = 0x010000,
            AUTOGAIN_NO_LICENSE = 0x000200,
            AUTOGAIN_HISTOGRAM_FAILED = 0x000100,
            AUTOGAIN_ACQUIRE_FAILED = 0x000080,
            AUTOGAIN_ERROR_CREATING_HISTOGRAM = 0x000040,
            AUTOGAIN_INVALID_SATURATION_THRESHOLD = 0x000020,
            AUTOGAIN_IMAGE_TOO_SATURATED = 0x000008,
            AUTOGAIN_TOOL_OUTSIDE_IMAGE = 0x000004,
            AUTOGAIN_BAD_STRUCT = 0x000002,
            AUTOGAIN_INVALID_CAM_IMAGE = 0x000001,
        }

        /// <summary>
        /// iMaxInMSB starts at 7; the saturation limits, avoid flags and yApply start at zero until
        /// the caller sets them.
        /// </summary>
        public unsafe AutoGainOffset(long oCamImage, vbVsToolRect vbToolRect)
        {
            ptAutoGainOffset = (VsStAutoGainOffset*)Module1.malloc((ulong)sizeof(VsStAutoGainOffset));
            _oCamImage = (void*)oCamImage;
            Module1.vsCreateImageTool(&ptAutoGainOffset->h, VsTools.AutoGainOffset, _oCamImage, _oCamImage, &ptAutoGainOffset->a);
            tToolRect = vbToolRect;
            iMaxInMSB = 7;
        }

        /// <summary>
        /// dGain and dOffset are overwritten from the struct after every call, whatever the return
        /// value.
        /// </summary>
        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsAutoGainOffset(ptAutoGainOffset);
            iResultFlags = (ResultFlags)ptAutoGainOffset->h.iResultFlags;
            dGain = ptAutoGainOffset->dGain;
            dOffset = ptAutoGainOffset->dOffset;
            return iRetVal;
        }

        /// <summary>
        /// Copies the rect, the saturation limits, the avoid flags and yApply into the struct, so
        /// values changed since the last run are used.
        /// </summary>
        unsafe void CopyInputs()
        {
            ptAutoGainOffset->a.tToolRect = VsNRect.From(tToolRect);
            ptAutoGainOffset->lAllowedLowSaturate = lAllowedLowSaturate;
            ptAutoGainOffset->lAllowedHighSaturate = lAllowedHighSaturate;
            ptAutoGainOffset->bAvoidLow = bAvoidLow;
            ptAutoGainOffset->bAvoidHigh = bAvoidHigh;
            ptAutoGainOffset->yApply = yApply;
        }

        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            _pcTemp = vsErrorString(ptAutoGainOffset);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        private unsafe void FreeAutoGainOffset()
        {
            free(ptAutoGainOffset);
        }

        /// <summary>
        /// Returns early once the pointer is null, so repeated calls do nothing. With p true the
        /// native tool is also disposed before its memory is freed.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(bool p)
        {
            if (ptAutoGainOffset == null)
                return;
            if (p == true)
            {
                vsDispose(ptAutoGainOffset);
                free(ptAutoGainOffset);
            }
            else
            {
                FreeAutoGainOffset();
            }
            ptAutoGainOffset = null;
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
    }
}
