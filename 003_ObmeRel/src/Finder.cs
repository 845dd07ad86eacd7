/*
 * Searches an image rect for one or more trained FTemplate objects through a native finder struct.
 * Plan must succeed before Find does anything. Plan records the image, rect and timeout, checks
 * the image and that each chosen template is trained, and sets iPlanned. Find then copies display,
 * match and timeout settings into the struct and runs vsFindTemplate once per template; each
 * template then pulls its own matches into its ptFPoint array. Flags from all templates are ORed
 * together, and dRecogTime is the sum of their times.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace ObmeRel
{
    public partial class Finder : IDisposable
    {
        /// <summary>
        /// Image set by each Plan and also stored in the native header.
        /// </summary>
        unsafe void* _oCamImage;

        /// <summary>
        /// Native finder struct, owned until Dispose frees it and nulls the pointer.
        /// </summary>
        unsafe VsStFinder* ptFinder;

        /// <summary>
        /// 1 only after a Plan that found no problem; Find returns early while it is 0.
        /// </summary>
        int iPlanned;
        public vbVsToolRect tToolRect;
        public int yFirstTime;
        public DisplayMode eDisplayMode;
        public int yDisplayCross;
        public int yDisplayTemplatePts;
        /// <summary>
        /// Copied into the struct by each Find; Plan sets it, and the parameterless constructor
        /// starts it at the native default.
        /// </summary>
        public double dTimeout;
        public int iPercentClipped;
        public int iMatchesToFind;
        /// <summary>
        /// Sum of the per-template times of the last Find; for example, times of 12.5 and 7.5 give
        /// 20.
        /// </summary>
        public double dRecogTime;
        public int yRetrain;
        /// <summary>
        /// Plan stores a single flag, so a later failed check replaces an earlier one, whereas Find
        /// ORs the flags of all templates. Find counts only bits in the low 16 as failure.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0x00,
            FINDER_TEMPLATE_IMAGE_CALIBS_DIFFERENT = 0x2000000,
            FINDER_TEMPLATE_OR_IMAGE_NOT_CALIBRATED = 0x1000000,
            FINDER_TOOL_CLIPPED_BY_IMAGE = 0x800000,
            FINDER_TIMED_OUT = 0x400000,
            FINDER_PYRAMID_STRATEGY_RESET = 0x200000,
            FINDER_PYRAMID_DEPTH_CLIPPED = 0x100000,
            FINDER_FORCED_SLOW_LEARNING = 0x80000,
            FINDER_DIFF_TEMPLATE_GAIN_OFFSET = 0x40000,
            FINDER_ACCURACY_OVR_SPECIFIED = 0x20000,
            FINDER_ANGLES_SCALE_RESET = 0x10000,
            FINDER_TRAINING_FAILED = 0x8000,
            FINDER_TRAINING_ABORTED = 0x4000,
            FINDER_TOOL_OUTSIDE_IMAGE = 0x2000,
            FINDER_TEMPLATE_OUTSIDE_ROI = 0x1000,
            FINDER_OFF_AXIS_ANGLE = 0x0800,
            FINDER_DIFFERENT_CALIBRATIONS = 0x4000000,
            FINDER_INVALID_TEMPLATE_SPEED = 0x0200,
            FINDER_INVALID_TEMPLATE_GAIN_OFFSET = 0x0100,
            FINDER_INVALID_TEMPLATE_ACCURACY = 0x0080,
            FINDER_INVALID_TEMPLATE = 0x0040,
            FINDER_INVALID_OBJECT = 0x0020,
            FINDER_INVALID_NUMBER_OF_TEMPLATES = 0x0010,
            FINDER_INVALID_CAM_IMAGE = 0x08,
            FINDER_INVALID_ACQUISITION = 0x04,
            FINDER_DIFF_TEMPLATE_TYPES = 0x02,
            FINDER_ALLOC_FAILED = 0x01,
            // Other names the callers use for the values above.
            NoError = OK, ERR_MASK = 0xFFFF, CHILDBOUNDARYDETECTED = FINDER_TEMPLATE_OUTSIDE_ROI
        }
        public ResultFlags iResultFlags;
        /// <summary>
        /// Plan initialises the struct unless its header already names the Finder tool, then checks
        /// the arguments; its result is left in iResultFlags.
        /// </summary>
        public unsafe Finder(long oCamImage, vbVsToolRect vbToolRect, int iNumTemplates, ref FTemplate[] ptFTemplates, double dTimeOut)
        {
            ptFinder = (VsStFinder*)Module1.malloc(920ul);
            tToolRect.dCenter = new double[2];
            Plan(oCamImage, vbToolRect, iNumTemplates, ref ptFTemplates, dTimeOut);
        }

        public unsafe Finder(long oCamImage, vbVsToolRect vbToolRect, int iNumTemplates, ref FTemplate[] ptFTemplates)
        {
            ptFinder = (VsStFinder*)Module1.malloc(920ul);
            tToolRect.dCenter = new double[2];
            // Same as the other constructor but with a timeout of 20.
            Plan(oCamImage, vbToolRect, iNumTemplates, ref ptFTemplates, (double)(20));
        }

        /// <summary>
        /// Leaves the finder unplanned: Find returns the stored flags without searching until a
        /// Plan succeeds.
        /// </summary>
        public unsafe Finder()
        {
            ptFinder = (VsStFinder*)Module1.malloc((ulong)sizeof(VsStFinder));
            tToolRect.dCenter = new double[2];
            Module1.vsInitFinder(null, ptFinder);
            dTimeout = ptFinder->dTimeout;
        }

        /// <summary>
        /// Sets the image, the search rect and the templates to search for (iNumTemplates of them,
        /// all when 0); 0 when each template is trained.
        /// </summary>
        public unsafe int Plan(long oCamImage, vbVsToolRect vbToolRect, int iNumTemplates, ref FTemplate[] ptFTemplates, double dTimeOut)
        {
            // The struct is initialised only when its header does not name the Finder tool, so a
            // repeated Plan skips this step.
            if (ptFinder->h.iTool != VsTools.Finder)
            {
                Module1.vsInitFinder(null, ptFinder);
            }
            _oCamImage = (void*)oCamImage;
            ptFinder->h.pImage = _oCamImage;
            tToolRect = vbToolRect;
            dTimeout = dTimeOut;
            // Flags are reset so that a finder which failed an earlier Plan can be planned again.
            iResultFlags = ResultFlags.OK;
            // Checks run in order and stop at the first kind of failure: image first, then the
            // template count, then the templates themselves.
            if (!VsImages.IsImage(_oCamImage))
            {
                iResultFlags = ResultFlags.FINDER_INVALID_CAM_IMAGE;
            }
            else if (ptFTemplates == null || iNumTemplates > ptFTemplates.Length)
            {
                iResultFlags = ResultFlags.FINDER_INVALID_NUMBER_OF_TEMPLATES;
            }
            else
            {
                // 0 or a negative count means all templates. With three templates, iNumTemplates 0
                // checks all three and 2 checks only the first two. Any null or untrained one
                // among them sets FINDER_INVALID_TEMPLATE.
                int n = iNumTemplates > 0 ? iNumTemplates : ptFTemplates.Length;
                for (int i = 0; i < n; i++)
                {
                    if (ptFTemplates[i] == null || ptFTemplates[i].ptFTemplate_priv->yTrained == 0)
                    {
                        iResultFlags = ResultFlags.FINDER_INVALID_TEMPLATE;
                    }
                }
            }
            iPlanned = iResultFlags == ResultFlags.OK ? 1 : 0;
            ptFinder->h.iResultFlags = (int)iResultFlags;
            return (int)iResultFlags;
        }

        /// <summary>Searches the rect for the templates; each template's ptFPoint gets its matches.</summary>
        public unsafe int Find(int iNumTemplates, FTemplate[] ptFTemplates)
        {
            // An unplanned finder returns its last flags without touching the templates or the
            // struct.
            if (iPlanned == 0)
            {
                return (int)iResultFlags;
            }
            ptFinder->tToolRect = VsNRect.From(tToolRect);
            ptFinder->eDisplayMode = (int)eDisplayMode;
            ptFinder->yDisplayCross = yDisplayCross;
            ptFinder->yDisplayTemplatePts = yDisplayTemplatePts;
            ptFinder->iMatchesToFind = iMatchesToFind;
            ptFinder->dTimeout = dTimeout;
            // Called once before the loop, not once per template.
            NativeMethods.vsEraseToolGraphics(ptFinder);
            int iFlags = 0;
            // Unlike Plan, this caps the count at the array length: iNumTemplates 5 with three
            // templates searches three, and 0 or less searches all.
            int n = iNumTemplates > 0 ? Math.Min(iNumTemplates, ptFTemplates.Length) : ptFTemplates.Length;
            double dTime = 0;
            for (int i = 0; i < n; i++)
            {
                // Each template's edited settings and mask are pushed before its search and its
                // matches pulled after. CopyOutputs_priv gets 1 whatever that search returned, so
                // results are read even from a failed search.
                ptFTemplates[i].CopyInputs_priv();
                iFlags |= Module1.vsFindTemplate(ptFinder, ptFTemplates[i].ptFTemplate_priv);
                ptFTemplates[i].CopyOutputs_priv(1);
                // The struct's time is read after each template, so the total covers every search
                // in the loop.
                dTime += ptFinder->dRecogTime;
            }
            dRecogTime = dTime;
            iResultFlags = (ResultFlags)iFlags;
            ptFinder->h.iResultFlags = iFlags;
            // Only the low 16 bits decide the return: 0x400000 alone (FINDER_TIMED_OUT) returns 0,
            // and 0x40 returns -1. The full flags stay in iResultFlags.
            return (iFlags & 0xFFFF) == 0 ? 0 : -1;
        }

        public unsafe string ErrorString()
        {
            // Marshal.PtrToStringAnsi returns null if the native call gives a zero pointer.
            return Marshal.PtrToStringAnsi(new IntPtr(Module1.vsErrorString(ptFinder)));
        }


        unsafe void FreeNative()
        {
            Module1.free(ptFinder);
        }

        /// <summary>
        /// Returns at once when already disposed. Only the disposing path calls vsDispose before
        /// freeing the memory.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()]
        protected virtual unsafe void Dispose([MarshalAsAttribute(UnmanagedType.U1)] bool disposing)
        {
            if (ptFinder == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptFinder);
                Module1.free(ptFinder);
            }
            else
            {
                FreeNative();
            }
            ptFinder = null;
        }

        /// <summary>
        /// Frees the native finder now and suppresses finalization; the templates are not disposed
        /// here.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
