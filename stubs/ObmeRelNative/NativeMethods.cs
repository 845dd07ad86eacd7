// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// NativeMethods and Module1 hold the functions the wrappers call: memory, error strings, the
// images, the camera environment and the display.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    /// <summary>The head of every tool structure: which tool it is and its last result flags.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public unsafe struct VsStHeader
    {
        public int iTool;
        public int iResultFlags;
        public void* pImage;
        public void* pOutImage;
    }

    internal static unsafe class NativeMethods
    {
        // Tool structures are allocated with at least this many bytes, whatever size is asked for.
        const long MinBlock = 4096;
        static readonly Dictionary<long, IntPtr> texts = new Dictionary<long, IntPtr>();

        // The ResultFlags enum of each error table and tool, for the messages.
        internal static readonly Dictionary<int, Type> Tables = new Dictionary<int, Type>
        {
            { 572527156, typeof(VisionEnviron.ResultFlags) },
            { 572946576, typeof(CamImage.AutoThreshold.ResultFlags) },
            { 286540577, typeof(LoadStoreImage.FileIOResults) },
            { VisionSystem.PV_VSCALIBLOADSTORE, typeof(CalibLoadStore.CalibLoadStoreResults) },
            { VisionSystem.PV_VSTARGETCALIBRATE, typeof(TargetCalibrate.ResultFlags) },
        };

        public static void* malloc(ulong bytes)
        {
            return VsImages.Alloc(Math.Max((long)bytes, MinBlock));
        }

        public static void free(void* p)
        {
            if (p != null) Marshal.FreeHGlobal((IntPtr)p);
        }

        /// <summary>Releases what a tool structure or image holds; the block itself goes with free.</summary>
        public static void vsDispose(void* p)
        {
            if (VsImages.IsImage(p)) { VsDisplay.Forget(p); VsImages.Free((VsImage*)p); return; }
            if (p == null) return;
            VsGraphics.Erase(p);
            VsTools.Release((VsStHeader*)p);
        }

        /// <summary>The text of a flag value: the names of its set flags, from the table's enum.</summary>
        public static byte* vsErrorCString(int table, int flags)
        {
            Type t;
            return (byte*)Text(Tables.TryGetValue(table, out t) ? t : null, flags);
        }

        public static byte* vsErrorString(void* tool)
        {
            if (tool == null) return (byte*)Text(null, 0);
            VsStHeader* h = (VsStHeader*)tool;
            return (byte*)Text(VsTools.FlagsType(h->iTool), h->iResultFlags);
        }

        internal static IntPtr Text(Type flagsType, int flags)
        {
            long key = ((long)(flagsType == null ? 0 : flagsType.MetadataToken) << 32) | (uint)flags;
            lock (texts)
            {
                IntPtr p;
                if (!texts.TryGetValue(key, out p))
                {
                    texts[key] = p = Marshal.StringToHGlobalAnsi(Describe(flagsType, flags));
                }
                return p;
            }
        }

        static string Describe(Type flagsType, int flags)
        {
            if (flags == 0) return "OK";
            if (flagsType == null) return "Error 0x" + flags.ToString("X");
            long value = Convert.ToInt64(Enum.ToObject(flagsType, flags)) & 0xFFFFFFFFL;
            foreach (object v in Enum.GetValues(flagsType))
                if ((Convert.ToInt64(v) & 0xFFFFFFFFL) == value) return Enum.GetName(flagsType, v);
            var names = new List<string>();
            foreach (object v in Enum.GetValues(flagsType))
            {
                long bit = Convert.ToInt64(v) & 0xFFFFFFFFL;
                if (bit != 0 && (bit & (bit - 1)) == 0 && (value & bit) != 0 && !names.Contains(Enum.GetName(flagsType, v)))
                    names.Add(Enum.GetName(flagsType, v));
            }
            return names.Count > 0 ? string.Join(", ", names) : "Error 0x" + flags.ToString("X");
        }

        /// <summary>Sets the image's user coordinate frame: an offset and a rotation in degrees.</summary>
        public static int vsSetCoordXform(void* image, double x, double y, double angle)
        {
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            im->info.dCoordXformOffsetX = x;
            im->info.dCoordXformOffsetY = y;
            im->info.dCoordXformAngle = angle;
            return 0;
        }

        public static void vsEraseToolGraphics(void* tool)
        {
            VsGraphics.Erase(tool);
            VsDisplay.Redraw();
        }

        public static int vsReadPoint(void* image, int x, int y)
        {
            VsImage* im = (VsImage*)image;
            if (!VsImages.IsImage(image) || !VsImages.Inside(im, x, y)) return -1;
            return VsImages.Read(im->pColour != null && false ? im->pColour : im, x, y);
        }

        public static int vsWritePoint(void* image, int x, int y, int value)
        {
            VsImage* im = (VsImage*)image;
            if (!VsImages.IsImage(image) || !VsImages.Inside(im, x, y)) return -1;
            VsImages.Write(im, x, y, value);
            return 0;
        }

        public static int vsFill(void* image, uint value)
        {
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            for (int y = 0; y < im->iHeight; y++)
                for (int x = 0; x < im->iWidth; x++)
                    VsImages.Write(im, x, y, (int)value);
            if (im->pColour != null)
            {
                for (int y = 0; y < im->iHeight; y++)
                    for (int x = 0; x < im->iWidth; x++)
                        VsImages.Write(im->pColour, x, y, (int)(value & 255) * 0x010101);
            }
            return 0;
        }

        public static void vsRedoDisplay(CDisplayWndBase* display)
        {
            VsDisplay.Redraw();
        }

        public static int vsAttachThread()
        {
            return 0;
        }

        public static int vsDetachThread(long thread)
        {
            return 0;
        }
    }

    internal static unsafe partial class Module1
    {
        public static void* malloc(ulong bytes) { return NativeMethods.malloc(bytes); }
        public static void free(void* p) { NativeMethods.free(p); }
        public static void vsDispose(void* p) { NativeMethods.vsDispose(p); }
        public static byte* vsErrorString(void* tool) { return NativeMethods.vsErrorString(tool); }
        public static IntPtr vsErrorCString(int table, int flags) { return (IntPtr)NativeMethods.vsErrorCString(table, flags); }

        public static double vsStandardDeviation(double dSum, double dSumSq, int iNumSamples)
        {
            if (iNumSamples < 2) return 0;
            double variance = (dSumSq - dSum * dSum / iNumSamples) / (iNumSamples - 1);
            return variance > 0 ? Math.Sqrt(variance) : 0;
        }
    }
}
