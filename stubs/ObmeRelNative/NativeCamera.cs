// Stand-in for the vision library's native core and the cameras it drives, which can't be had
// here (see NativeImage.cs). The camera environment has up to six cameras: camera n (physical
// number n-1) is the folder camN under the camera folder, or the camera folder itself when it has
// no such subfolders. Each acquire reads the camera's next image file (bmp, png, gif, jpg), in name
// order, round and round. The camera folder is the OBMEREL_CAMERA_FOLDER environment setting, or
// the "camera" folder beside ObmeRel.dll, which holds the sample images shipped in stubs/.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;

namespace ObmeRel
{
    internal unsafe class VsCameraEnv
    {
        public int eHardware;
        public string sConfig;
        public readonly List<string[]> cameras = new List<string[]>();
        readonly List<string> names = new List<string>();
        int[] next;
        readonly Dictionary<IntPtr, Thread> live = new Dictionary<IntPtr, Thread>();
        readonly Dictionary<string, Bitmap> pictures = new Dictionary<string, Bitmap>();
        public IntPtr handle;
        // Each camera's settings, 0 to 100 (50 leaves the image as it is): gain, exposure, brightness.
        public readonly List<int[]> settings = new List<int[]>();
        public readonly List<bool> enabled = new List<bool>();
        public int iMaxLiveFrameRate = 10, iNumImagesToToss;

        public static string Folder()
        {
            string f = Environment.GetEnvironmentVariable("OBMEREL_CAMERA_FOLDER");
            if (string.IsNullOrEmpty(f))
                f = Path.Combine(Path.GetDirectoryName(typeof(VsCameraEnv).Assembly.Location), "camera");
            return f;
        }

        public static VsCameraEnv Create(int hardware, string config)
        {
            var env = new VsCameraEnv { eHardware = hardware, sConfig = config ?? "" };
            string folder = Folder();
            for (int n = 1; n <= 6; n++)
            {
                string sub = Path.Combine(folder, "cam" + n);
                if (Directory.Exists(sub)) env.Add(sub, "Camera " + n);
            }
            if (env.cameras.Count == 0 && Directory.Exists(folder)) env.Add(folder, "Camera 1");
            env.next = new int[env.cameras.Count];
            env.handle = GCHandle.ToIntPtr(GCHandle.Alloc(env));
            return env;
        }

        void Add(string folder, string name)
        {
            var files = new List<string>();
            foreach (string f in Directory.GetFiles(folder))
            {
                string ext = Path.GetExtension(f).ToLowerInvariant();
                if (ext == ".bmp" || ext == ".png" || ext == ".gif" || ext == ".jpg" || ext == ".jpeg") files.Add(f);
            }
            if (files.Count == 0) return;
            files.Sort(StringComparer.Ordinal);
            cameras.Add(files.ToArray());
            names.Add(name);
            settings.Add(new[] { 50, 50, 50 });
            enabled.Add(true);
        }

        public string Name(int camera)
        {
            return names[camera];
        }

        /// <summary>The size of a camera's images: that of its first file.</summary>
        public Size FrameSize(int camera)
        {
            return Picture(cameras[camera][0]).Size;
        }

        public static VsCameraEnv Get(IntPtr h)
        {
            if (h == IntPtr.Zero) return null;
            try { return GCHandle.FromIntPtr(h).Target as VsCameraEnv; }
            catch (InvalidOperationException) { return null; }
        }

        public void Release()
        {
            lock (live)
                foreach (Thread t in live.Values) t.Abort();
            GCHandle.FromIntPtr(handle).Free();
            handle = IntPtr.Zero;
        }

        Bitmap Picture(string file)
        {
            lock (pictures)
            {
                Bitmap b;
                if (!pictures.TryGetValue(file, out b))
                    using (var f = File.OpenRead(file)) pictures[file] = b = new Bitmap(Image.FromStream(f));
                return b;
            }
        }

        /// <summary>Reads the camera's next image into the image; flags as CamImage.ResultFlags.</summary>
        public int Acquire(VsImage* im)
        {
            int camera = im->info.sPhysCamNum;
            if (camera < 0 || camera >= cameras.Count) return im->iAcquireFlags = (int)CamImage.ResultFlags.ACQUIRE_NO_CAMERA;
            string file;
            lock (next)
            {
                file = cameras[camera][next[camera]];
                next[camera] = (next[camera] + 1) % cameras[camera].Length;
            }
            Bitmap b = Picture(file);
            lock (b) VsImages.FromBitmap(im, b);
            int[] set = settings[camera];
            double gain = im->info.dGain * set[0] / 50.0 * set[1] / 50.0, offset = im->info.dOffset + (set[2] - 50) * 2;
            if (gain != 1 || offset != 0)
            {
                VsImage* target = im->pColour != null ? im->pColour : im;
                for (int y = 0; y < target->iHeight; y++)
                {
                    byte* row = target->pPixels + (long)y * target->iSpan;
                    for (int x = 0; x < target->iWidth * target->iBytesPerPixel; x++)
                        row[x] = (byte)Math.Max(0, Math.Min(255, row[x] * gain + offset));
                }
                VsImages.UpdateGray(im);
            }
            im->iFramesAcquired++;
            int flags = b.Width > im->iWidth || b.Height > im->iHeight ? (int)CamImage.ResultFlags.ACQUIRE_CLIPPED : 0;
            lock (live) if (live.ContainsKey((IntPtr)im)) flags |= (int)CamImage.ResultFlags.ACQUIRE_LIVE_RUNNING;
            return im->iAcquireFlags = flags;
        }

        /// <summary>Starts (yes) or stops continuous acquisition into the image, shown as it comes.</summary>
        public int Live(VsImage* im, bool yes)
        {
            IntPtr key = (IntPtr)im;
            Thread t;
            lock (live)
            {
                if (live.TryGetValue(key, out t)) live.Remove(key);
            }
            if (t != null) t.Join(1000);
            if (!yes) return 0;
            if (im->info.sPhysCamNum < 0 || im->info.sPhysCamNum >= cameras.Count)
                return im->iAcquireFlags = (int)CamImage.ResultFlags.ACQUIRE_NO_CAMERA;
            t = new Thread(() =>
            {
                while (true)
                {
                    lock (live) if (!live.ContainsKey(key) || !VsImages.IsImage((void*)key)) return;
                    Acquire((VsImage*)key);
                    VsDisplay.Redraw();
                    Thread.Sleep(100);
                }
            }) { IsBackground = true, Name = "Live acquire" };
            lock (live) live[key] = t;
            t.Start();
            return 0;
        }
    }

    internal static unsafe partial class Module1
    {
        // Where the camera settings stand in the property lists: (DirectShow index, uEye index).
        static readonly int[,] propertyIndex = { { 9, 10 }, { 10, 15 }, { 0, 0 } };

        /// <summary>Reports the environment's cameras in the list of its hardware, as drivers would.</summary>
        public static int vsInqEnvironment(long env, VisionEnviron.EnvironInfo info)
        {
            VsCameraEnv e = VsCameraEnv.Get((IntPtr)env);
            if (e == null) return -1;
            int n = e.cameras.Count;
            info.eAcquireHardware = (VisionEnviron.EnvironInfo.AcquireHardware)e.eHardware;
            Size first = n > 0 ? e.FrameSize(0) : new Size(640, 480);
            info.iDefaultImageSize = new[] { first.Width, first.Height };
            info.iMaxLiveFrameRate = e.iMaxLiveFrameRate;
            info.iNumImagesToToss = e.iNumImagesToToss;
            info.iNumDSCamsDetected = info.iNumUEyeCamsDetected = info.iNumGenieCamsDetected = 0;
            info.iPortDevice = new VsIPortDevice[1];
            switch (e.eHardware)
            {
                case (int)VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW:
                    info.iNumDSCamsDetected = n;
                    info.DirectShowCameras = new VsDirectShowCameras[n];
                    for (int i = 0; i < n; i++)
                    {
                        Size s = e.FrameSize(i);
                        var c = new VsDirectShowCameras { DeviceName = e.Name(i), iVirtualCamNum = i, iWidth = s.Width, iHeight = s.Height,
                            iNumResolutions = 1, yEnabled = e.enabled[i] ? -1 : 0, tProperties = new VsDSProperties[12],
                            tResolutions = new[] { new VsDSResolutions { SubType = "RGB32", iMaxSizeX = s.Width, iMaxSizeY = s.Height, iBitCount = 32, iMaxFrameRate = 10 } } };
                        for (int k = 0; k < 12; k++) c.tProperties[k].PropertyName = ((VisionEnviron.DsPropertyList)k).ToString();
                        for (int k = 0; k < 3; k++)
                            c.tProperties[propertyIndex[k, 0]] = new VsDSProperties { PropertyName = c.tProperties[propertyIndex[k, 0]].PropertyName, ySupported = -1, lMin = 0, lMax = 100, lCurrentValue = e.settings[i][k] };
                        info.DirectShowCameras[i] = c;
                    }
                    break;
                case (int)VisionEnviron.AcquireHardware.ACQUIRE_UEYE:
                    info.iNumUEyeCamsDetected = n;
                    info.UEyeCameras = new VsUEyeCameras[n];
                    for (int i = 0; i < n; i++)
                    {
                        Size s = e.FrameSize(i);
                        var c = new VsUEyeCameras { cameraID = e.Name(i), iVirtualCamNum = i, iWidth = s.Width, iHeight = s.Height,
                            iNumResolutions = 1, yEnabled = e.enabled[i] ? -1 : 0, tProperties = new VsUEyeProperties[16],
                            tResolutions = new[] { new VsUEyeResolutions { iWidth = s.Width, iHeight = s.Height } } };
                        for (int k = 0; k < 16; k++) c.tProperties[k].PropertyName = ((VisionEnviron.UEYE_PROPERTY)k).ToString();
                        for (int k = 0; k < 3; k++)
                            c.tProperties[propertyIndex[k, 1]] = new VsUEyeProperties { PropertyName = c.tProperties[propertyIndex[k, 1]].PropertyName, ySupported = -1, lMin = 0, lMax = 100, lCurrentValue = e.settings[i][k] };
                        info.UEyeCameras[i] = c;
                    }
                    break;
                case (int)VisionEnviron.AcquireHardware.ACQUIRE_GENIE:
                    info.iNumGenieCamsDetected = n;
                    info.GenieCameras = new VsGenieCameras[n];
                    for (int i = 0; i < n; i++)
                    {
                        Size s = e.FrameSize(i);
                        info.GenieCameras[i] = new VsGenieCameras { MACname = "00-00-00-00-00-0" + (i + 1), iVirtualCamNum = i, iWidth = s.Width, iHeight = s.Height, yEnabled = e.enabled[i] ? 1 : 0 };
                    }
                    break;
                case (int)VisionEnviron.AcquireHardware.ACQUIRE_IPORT:
                    info.iPortDevice[0] = new VsIPortDevice { MACname = "00-00-00-00-00-01", IPname = "127.0.0.1", iIPort6Connected = n };
                    break;
            }
            return 0;
        }

        /// <summary>Takes the cameras' enabled flags and property values from the lists.</summary>
        public static int vsSetEnvironment(long env, VisionEnviron.EnvironInfo info)
        {
            VsCameraEnv e = VsCameraEnv.Get((IntPtr)env);
            if (e == null) return -1;
            if (info.iMaxLiveFrameRate > 0) e.iMaxLiveFrameRate = info.iMaxLiveFrameRate;
            e.iNumImagesToToss = info.iNumImagesToToss;
            for (int i = 0; i < e.cameras.Count; i++)
                for (int k = 0; k < 3; k++)
                {
                    if (info.DirectShowCameras != null && i < info.DirectShowCameras.Length && info.DirectShowCameras[i].tProperties != null)
                    {
                        e.settings[i][k] = info.DirectShowCameras[i].tProperties[propertyIndex[k, 0]].lCurrentValue;
                        e.enabled[i] = info.DirectShowCameras[i].yEnabled != 0;
                    }
                    if (info.UEyeCameras != null && i < info.UEyeCameras.Length && info.UEyeCameras[i].tProperties != null)
                    {
                        e.settings[i][k] = info.UEyeCameras[i].tProperties[propertyIndex[k, 1]].lCurrentValue;
                        e.enabled[i] = info.UEyeCameras[i].yEnabled != 0;
                    }
                }
            return 0;
        }
    }
}
