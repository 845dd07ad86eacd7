// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The camera image functions: create, acquire, rects, calibration (pixels to mm and back), image
// files and calibration files, and the environment with its cameras and display.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObmeRel
{
    internal static unsafe partial class Module1
    {
        /// <summary>A file name as the program writes it (backslashes) on this machine.</summary>
        public static string LocalPath(string file)
        {
            if (file == null || Path.DirectorySeparatorChar == '\\') return file;
            return file.Replace('\\', '/');
        }

        public static long vsCreateEnvironment(int hardware, string config)
        {
            return (long)VsCameraEnv.Create(hardware, config).handle;
        }

        public static void vsReleaseEnvironment(long env)
        {
            VsCameraEnv e = VsCameraEnv.Get((IntPtr)env);
            if (e != null) e.Release();
        }

        /// <summary>A new image; a source image gives it its camera and calibration.</summary>
        public static VsImage* vsCreateCamImage(long env, long source, int width, int height, bool colour)
        {
            VsImage* im = VsImages.Create((IntPtr)env, width, height, colour);
            if (VsImages.IsImage((void*)source)) im->info = ((VsImage*)source)->info;
            return im;
        }

        public static int vsAcquire(void* image)
        {
            if (!VsImages.IsImage(image)) return (int)CamImage.ResultFlags.ACQUIRE_INVALID_CAM_IMAGE;
            VsImage* im = (VsImage*)image;
            VsCameraEnv env = VsCameraEnv.Get(im->hEnv);
            if (env == null) return (int)CamImage.ResultFlags.ACQUIRE_INVALID_VISION_OBJECT;
            return env.Acquire(im);
        }

        public static int vsLiveAcquire(void* image, bool on)
        {
            if (!VsImages.IsImage(image)) return (int)CamImage.ResultFlags.ACQUIRE_INVALID_CAM_IMAGE;
            VsImage* im = (VsImage*)image;
            VsCameraEnv env = VsCameraEnv.Get(im->hEnv);
            if (env == null) return (int)CamImage.ResultFlags.ACQUIRE_INVALID_VISION_OBJECT;
            return env.Live(im, on);
        }

        /// <summary>Applies a 3x3 (row-major) transform to a point.</summary>
        public static void Transform(double* m, double x, double y, out double tx, out double ty)
        {
            tx = m[0] * x + m[1] * y + m[2];
            ty = m[3] * x + m[4] * y + m[5];
        }

        public static int vsPixelToMM(void* image, double* inPt, double* outPt, bool vector)
        {
            if (!VsImages.IsImage(image)) return -1;
            double* m = ((VsImage*)image)->info.dPixelToMM;
            return Map(m, inPt, outPt, vector);
        }

        public static int vsMMToPixel(void* image, double* inPt, double* outPt, bool vector)
        {
            if (!VsImages.IsImage(image)) return -1;
            double* m = ((VsImage*)image)->info.dMMToPixel;
            return Map(m, inPt, outPt, vector);
        }

        // A point goes through the whole transform; for a vector the scales (x, y) at that point come back.
        static int Map(double* m, double* inPt, double* outPt, bool vector)
        {
            double x = inPt[0], y = inPt[1];
            if (vector)
            {
                outPt[0] = Math.Sqrt(m[0] * m[0] + m[3] * m[3]);
                outPt[1] = Math.Sqrt(m[1] * m[1] + m[4] * m[4]);
            }
            else Transform(m, x, y, out outPt[0], out outPt[1]);
            return 0;
        }

        /// <summary>Reads the rect's pixels, row by row along its own axes, depth bytes each.</summary>
        public static int vsReadRect(void* image, VsNRect r, int depth, byte[] buf)
        {
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            int w = VsImages.Px(r.dWidth), h = VsImages.Px(r.dHeight), rc = 0;
            if (depth < 1) depth = 1;
            if (buf == null || buf.Length < w * h * depth) return -2;
            for (int j = 0; j < h; j++)
                for (int i = 0; i < w; i++)
                {
                    double x, y;
                    r.ToImage(i - (w - 1) / 2.0, j - (h - 1) / 2.0, out x, out y);
                    int px = VsImages.Px(x), py = VsImages.Px(y), v = 0;
                    if (VsImages.Inside(im, px, py)) v = depth == 1 ? VsImages.Gray(im, px, py) : VsImages.Read(im, px, py);
                    else rc = 1;
                    for (int b = 0; b < depth; b++) buf[(j * w + i) * depth + b] = (byte)(v >> (8 * b));
                }
            return rc;
        }

        public static int vsWriteRect(void* image, VsNRect r, byte[] buf)
        {
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            int w = VsImages.Px(r.dWidth), h = VsImages.Px(r.dHeight), rc = 0;
            if (buf == null || buf.Length < w * h) return -2;
            for (int j = 0; j < h; j++)
                for (int i = 0; i < w; i++)
                {
                    double x, y;
                    r.ToImage(i - (w - 1) / 2.0, j - (h - 1) / 2.0, out x, out y);
                    int px = VsImages.Px(x), py = VsImages.Px(y);
                    if (VsImages.Inside(im, px, py)) VsImages.Write(im, px, py, buf[j * w + i] * (im->iBytesPerPixel == 4 ? 0x010101 : 1));
                    else rc = 1;
                }
            return rc;
        }

        /// <summary>Fills the rect with the foreground value, after filling the image with the background.</summary>
        public static int vsDrawRectangle(void* image, VsNRect r, int fg, int bg, bool erase)
        {
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            if (erase) NativeMethods.vsFill(image, (uint)bg);
            return VsTools.ForEachPixel(im, r.Pixels(image), (x, y) => VsImages.Write(im, x, y, fg)) == 2 ? 1 : 0;
        }

        /// <summary>Loads a picture file into the image; flags as LoadStoreImage.FileIOResults.</summary>
        public static int vsLoadImage(void* image, string file, out int width, out int height, out int bits, out int type)
        {
            width = height = bits = 0;
            type = 0;
            if (!VsImages.IsImage(image)) return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_CAM_IMAGE;
            file = LocalPath(file);
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILENAME;
            try
            {
                using (var s = File.OpenRead(file))
                using (var b = new Bitmap(s))
                {
                    width = b.Width; height = b.Height;
                    bits = Image.GetPixelFormatSize(b.PixelFormat);
                    type = b.RawFormat.Equals(ImageFormat.Bmp) ? 2 : b.RawFormat.Equals(ImageFormat.Png) ? 4 : b.RawFormat.Equals(ImageFormat.Jpeg) ? 5 : 0;
                    VsImages.FromBitmap((VsImage*)image, b);
                }
            }
            catch (ArgumentException)
            {
                return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILE_TYPE;
            }
            return 0;
        }

        public static int vsSaveImage(void* image, string file, int type, int quality)
        {
            if (!VsImages.IsImage(image)) return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_CAM_IMAGE;
            if (string.IsNullOrEmpty(file)) return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILENAME;
            ImageFormat format = type == 2 ? ImageFormat.Bmp : type == 4 ? ImageFormat.Png : type == 5 ? ImageFormat.Jpeg : type == 0 ? ImageFormat.Gif : null;
            if (format == null) return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILE_TYPE;
            try
            {
                using (Bitmap b = VsImages.ToBitmap((VsImage*)image))
                {
                    if (type == 5)
                    {
                        var p = new EncoderParameters(1);
                        p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)(quality > 0 ? Math.Min(quality, 100) : 90));
                        b.Save(LocalPath(file), Array.Find(ImageCodecInfo.GetImageEncoders(), c => c.FormatID == ImageFormat.Jpeg.Guid), p);
                    }
                    else b.Save(LocalPath(file), format);
                }
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is System.Runtime.InteropServices.ExternalException)
            {
                return (int)LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILENAME;
            }
            return 0;
        }

        /// <summary>Writes the image's calibration to a text file: a name and its values on each line.</summary>
        public static int vsSaveCalib(void* image, string file)
        {
            if (!VsImages.IsImage(image)) return (int)CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_CAM_IMAGE;
            VsCamInfo* c = &((VsImage*)image)->info;
            var sb = new StringBuilder();
            Action<string, double[]> line = (n, v) => sb.Append(n).Append('=').Append(string.Join(" ", Array.ConvertAll(v, d => d.ToString("R", CultureInfo.InvariantCulture)))).Append('\n');
            line("PixelToMM", Values(c->dPixelToMM, 9));
            line("MMToPixel", Values(c->dMMToPixel, 9));
            line("PixelSize", new[] { c->dXPixelSize, c->dYPixelSize });
            line("Errors", new[] { c->dRmsInMM, c->dRmsInPixels, c->dMaxErrorMM, c->dMaxErrorPixels, c->dTargetAngle });
            line("Calibrated", new double[] { c->yCalibrated, c->yOriginLL });
            try { File.WriteAllText(LocalPath(file), sb.ToString()); }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException) { return (int)CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_FILENAME; }
            return 0;
        }

        public static int vsLoadCalib(void* image, string file)
        {
            if (!VsImages.IsImage(image)) return (int)CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_CAM_IMAGE;
            file = LocalPath(file);
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return (int)CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_FILENAME;
            VsCamInfo c = ((VsImage*)image)->info;
            try
            {
                foreach (string l in File.ReadAllLines(file))
                {
                    string[] kv = l.Split('=');
                    if (kv.Length != 2) throw new FormatException();
                    double[] v = Array.ConvertAll(kv[1].Split(' '), t => double.Parse(t, CultureInfo.InvariantCulture));
                    switch (kv[0])
                    {
                        case "PixelToMM": for (int i = 0; i < 9; i++) c.dPixelToMM[i] = v[i]; break;
                        case "MMToPixel": for (int i = 0; i < 9; i++) c.dMMToPixel[i] = v[i]; break;
                        case "PixelSize": c.dXPixelSize = v[0]; c.dYPixelSize = v[1]; break;
                        case "Errors": c.dRmsInMM = v[0]; c.dRmsInPixels = v[1]; c.dMaxErrorMM = v[2]; c.dMaxErrorPixels = v[3]; c.dTargetAngle = v[4]; break;
                        case "Calibrated": c.yCalibrated = (int)v[0]; c.yOriginLL = (int)v[1]; break;
                        default: throw new FormatException();
                    }
                }
            }
            catch (Exception e) when (e is FormatException || e is IndexOutOfRangeException || e is IOException)
            {
                return (int)CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_FILE_TYPE;
            }
            ((VsImage*)image)->info = c;
            return 0;
        }

        static double[] Values(double* p, int n)
        {
            var v = new double[n];
            for (int i = 0; i < n; i++) v[i] = p[i];
            return v;
        }

        /// <summary>
        /// Fits pixels to mm from point pairs by least squares (an affine map); no points resets the
        /// image to uncalibrated (1 pixel = 1 mm). Returns the RMS error in mm through rms.
        /// </summary>
        public static int vsCalibrate(void* image, double[,] pix, double[,] mm, int n, out double rms)
        {
            rms = 0;
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            if (n == 0)
            {
                VsImages.Identity(im);
                im->info.yCalibrated = 0;
                im->info.dRmsInMM = im->info.dRmsInPixels = im->info.dMaxErrorMM = im->info.dMaxErrorPixels = 0;
                return 0;
            }
            double[] ax, ay;
            if (n < 3 || !Fit(pix, mm, n, out ax, out ay)) return -2;
            double[] m = { ax[0], ax[1], ax[2], ay[0], ay[1], ay[2], 0, 0, 1 };
            double det = m[0] * m[4] - m[1] * m[3];
            if (Math.Abs(det) < 1e-12) return -2;
            double[] inv = { m[4] / det, -m[1] / det, 0, -m[3] / det, m[0] / det, 0, 0, 0, 1 };
            inv[2] = -(inv[0] * m[2] + inv[1] * m[5]);
            inv[5] = -(inv[3] * m[2] + inv[4] * m[5]);
            double sum = 0, max = 0;
            for (int i = 0; i < n; i++)
            {
                double ex = m[0] * pix[i, 0] + m[1] * pix[i, 1] + m[2] - mm[i, 0], ey = m[3] * pix[i, 0] + m[4] * pix[i, 1] + m[5] - mm[i, 1];
                double e2 = ex * ex + ey * ey;
                sum += e2;
                max = Math.Max(max, Math.Sqrt(e2));
            }
            rms = Math.Sqrt(sum / n);
            for (int i = 0; i < 9; i++) { im->info.dPixelToMM[i] = m[i]; im->info.dMMToPixel[i] = inv[i]; }
            im->info.dXPixelSize = Math.Sqrt(m[0] * m[0] + m[3] * m[3]);
            im->info.dYPixelSize = Math.Sqrt(m[1] * m[1] + m[4] * m[4]);
            im->info.dTargetAngle = Math.Atan2(m[3], m[0]) * 180 / Math.PI;
            im->info.dRmsInMM = rms;
            im->info.dMaxErrorMM = max;
            im->info.dRmsInPixels = rms / im->info.dXPixelSize;
            im->info.dMaxErrorPixels = max / im->info.dXPixelSize;
            im->info.yCalibrated = 1;
            return 0;
        }

        /// <summary>Least squares: to[i, k] ~ a[0] x + a[1] y + a[2] for k = 0 (ax) and 1 (ay).</summary>
        public static bool Fit(double[,] from, double[,] to, int n, out double[] ax, out double[] ay)
        {
            double sxx = 0, sxy = 0, syy = 0, sx = 0, sy = 0;
            double[] bx = new double[3], by = new double[3];
            for (int i = 0; i < n; i++)
            {
                double x = from[i, 0], y = from[i, 1];
                sxx += x * x; sxy += x * y; syy += y * y; sx += x; sy += y;
                bx[0] += x * to[i, 0]; bx[1] += y * to[i, 0]; bx[2] += to[i, 0];
                by[0] += x * to[i, 1]; by[1] += y * to[i, 1]; by[2] += to[i, 1];
            }
            double[,] a = { { sxx, sxy, sx }, { sxy, syy, sy }, { sx, sy, n } };
            ax = Solve3(a, bx);
            ay = Solve3(a, by);
            return ax != null && ay != null;
        }

        static double[] Solve3(double[,] a, double[] b)
        {
            double d = Det3(a);
            if (Math.Abs(d) < 1e-12) return null;
            var r = new double[3];
            for (int k = 0; k < 3; k++)
            {
                var c = (double[,])a.Clone();
                for (int i = 0; i < 3; i++) c[i, k] = b[i];
                r[k] = Det3(c) / d;
            }
            return r;
        }

        static double Det3(double[,] a)
        {
            return a[0, 0] * (a[1, 1] * a[2, 2] - a[1, 2] * a[2, 1]) - a[0, 1] * (a[1, 0] * a[2, 2] - a[1, 2] * a[2, 0]) + a[0, 2] * (a[1, 0] * a[2, 1] - a[1, 1] * a[2, 0]);
        }

        /// <summary>Otsu's threshold of the histogram between lo and hi: the split with the most between-class variance.</summary>
        public static int Otsu(int[] hist, int lo, int hi)
        {
            double total = 0, sum = 0;
            for (int i = lo; i <= hi; i++) { total += hist[i]; sum += i * (double)hist[i]; }
            double wB = 0, sumB = 0, best = -1;
            int t = (lo + hi) / 2;
            for (int i = lo; i < hi; i++)
            {
                wB += hist[i]; sumB += i * (double)hist[i];
                double wF = total - wB;
                if (wB == 0 || wF == 0) continue;
                double between = wB * wF * Math.Pow(sumB / wB - (sum - sumB) / wF, 2);
                if (between > best) { best = between; t = i + 1; }
            }
            return t;
        }

        /// <summary>Thresholds from the rect's histogram: Otsu's, then Otsu's of the parts below and above it.</summary>
        public static int vsAutoThreshold(void* image, VsNRect r, int count, int minArea, int[] thresholds)
        {
            if (!VsImages.IsImage(image)) return (int)CamImage.AutoThreshold.ResultFlags.AUTOTHRESHOLD_INVALID_CAM_IMAGE;
            if (count < 1 || count > thresholds.Length) return (int)CamImage.AutoThreshold.ResultFlags.AUTOTHRESHOLD_INVALID_NUMTHRESHOLDS;
            VsImage* im = (VsImage*)image;
            var hist = new int[256];
            int n = 0;
            int where = VsTools.ForEachPixel(im, r.Pixels(image), (x, y) => { hist[VsImages.Gray(im, x, y)]++; n++; });
            if (where == 2) return (int)CamImage.AutoThreshold.ResultFlags.AUTOTHRESHOLD_TOOL_OUTSIDE_IMAGE;
            if (n < minArea) return (int)CamImage.AutoThreshold.ResultFlags.AUTOTHRESHOLD_TOOL_TOO_SMALL;
            thresholds[0] = Otsu(hist, 0, 255);
            if (count > 1) thresholds[1] = Otsu(hist, 0, thresholds[0]);
            if (count > 2) thresholds[2] = Otsu(hist, thresholds[0], 255);
            return where == 1 ? (int)CamImage.AutoThreshold.ResultFlags.AUTOTHRESHOLD_TOOL_CLIPPED_BY_IMAGE : 0;
        }
    }
}
