// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The pattern tools: a finder template (trained from an image rect, saved to and loaded from its
// file), the finder that searches an image rect for its templates by normalised correlation over
// rotation steps (coarse on a reduced image, then refined), and the correlation templates' files.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    [StructLayout(LayoutKind.Sequential)]
    public unsafe struct VsStFTemplate
    {
        public const int MaxResults = 64;
        public VsStHeader h;
        public VsNRect tToolRect, tPixelRect;
        public int iDepth, iPyramidType, yUniformScaling, iSpeed, iTemplateType, yMultiLayerBuildup, iAccuracy, iIgnoreValuesAbove,
            iIgnoreValuesBelow, iCorrelationType, iOffsetValue, yAllowNegatives, iMinimumPyramidDepth, iMaxResultPoints, yComputeTrueNgcScore;
        public double dMinAngle, dMaxAngle, dMinScaleX, dMinScaleY, dMaxScaleX, dMaxScaleY, dLoResMinScore, dHiResMinScore, dGainFactor;
        public int iWidth, iHeight, yTrained;
        public byte* pbPixels;
        public byte* pbMask;
        public int iNumResultPoints;
        public fixed double dResults[5 * MaxResults];    // x, y, angle, scale, score for each match
        public fixed double dPixelToMM[9];
        public double dTargetAngle;
        public int yCalibrated, yOriginLL;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStFinder
    {
        public VsStHeader h;
        public VsNRect tToolRect;
        public int yFirstTime, eDisplayMode, yDisplayCross, yDisplayTemplatePts, iPercentClipped, iMatchesToFind, yRetrain, iNumTemplates;
        public double dTimeout, dRecogTime;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct VsStCTemplate
    {
        public VsStHeader h;
        public VsNRect tToolRect, tPixelRect;
        public int iDepth, iBuiltDepth, iSizeX, iSizeY, yIs1D;
        public double dUserX, dUserY;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStCorrelate
    {
        public VsStHeader h;
        public VsNRect tToolRect;
    }

    internal static unsafe partial class Module1
    {
        const int TemplateFileMagic = 0x54465356; // "VSFT"

        public static void vsInitFTemplate(void* image, VsStFTemplate* t)
        {
            VsTools.Init(&t->h, VsTools.FTemplate, image, null);
            t->iDepth = 3;
            t->dMinAngle = -180;
            t->dMaxAngle = 180;
            t->dMinScaleX = t->dMinScaleY = t->dMaxScaleX = t->dMaxScaleY = 1;
            t->dLoResMinScore = 0.5;
            t->dHiResMinScore = 0.7;
            t->dGainFactor = 1;
            t->iMaxResultPoints = 1;
            t->iIgnoreValuesAbove = 255;
            t->iSpeed = 1;
            t->iAccuracy = 1;
        }

        static void SetTemplatePixels(VsStFTemplate* t, int w, int h)
        {
            free(t->pbPixels); free(t->pbMask);
            t->iWidth = w; t->iHeight = h;
            t->pbPixels = (byte*)VsImages.Alloc(Math.Max(1, w * h));
            t->pbMask = (byte*)VsImages.Alloc(Math.Max(1, w * h));
        }

        internal static void FreeFTemplate(VsStFTemplate* t)
        {
            free(t->pbPixels); free(t->pbMask);
            t->pbPixels = t->pbMask = null;
        }

        /// <summary>Trains the template from the image's pixels in its tool rect, with a full mask.</summary>
        public static int vsTrainFTemplate(void* image, VsStFTemplate* t)
        {
            t->h.iResultFlags = 0;
            t->yTrained = 0;
            if (!VsImages.IsImage(image)) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_INVALID_CAM_IMAGE; return -1; }
            if (t->iDepth < 1 || t->iDepth > 8) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_INVALID_DEPTH; return -1; }
            if (t->dMaxAngle < t->dMinAngle) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_INVALID_ANGLES; return -1; }
            VsImage* im = (VsImage*)image;
            VsNRect r = t->tToolRect.Pixels(image);
            int w = VsImages.Px(r.dWidth), h = VsImages.Px(r.dHeight);
            if (w < 8 || h < 8) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_TOO_SMALL; return -1; }
            SetTemplatePixels(t, w, h);
            int inside = 0;
            double sum = 0, sumSq = 0;
            for (int j = 0; j < h; j++)
                for (int i = 0; i < w; i++)
                {
                    double x, y;
                    r.ToImage(i - (w - 1) / 2.0, j - (h - 1) / 2.0, out x, out y);
                    int v = 0;
                    if (VsImages.Inside(im, VsImages.Px(x), VsImages.Px(y))) { v = (int)Math.Round(VsImages.Sample(im, x, y)); inside++; }
                    t->pbPixels[j * w + i] = (byte)v;
                    t->pbMask[j * w + i] = 255;
                    sum += v; sumSq += v * v;
                }
            if (inside == 0) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_TOOL_OUTSIDE_IMAGE; return -1; }
            if (inside < w * h) t->h.iResultFlags |= (int)FTemplate.ResultFlags.FTEMPLATE_TOOL_CLIPPED_BY_IMAGE;
            if (vsStandardDeviation(sum, sumSq, w * h) < 2) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_UNIFORM_TEMPLATE; return -1; }
            t->tPixelRect = r;
            for (int i = 0; i < 9; i++) t->dPixelToMM[i] = im->info.dPixelToMM[i];
            t->dTargetAngle = im->info.dTargetAngle;
            t->yCalibrated = im->info.yCalibrated;
            t->yOriginLL = im->info.yOriginLL;
            t->yTrained = 1;
            return 0;
        }

        public static int vsSaveFTemplate(VsStFTemplate* t, sbyte* file)
        {
            string name = LocalPath(new string(file));
            if (t->yTrained == 0) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_NOT_TRAINED; return -1; }
            try
            {
                using (var w = new BinaryWriter(File.Create(name)))
                {
                    w.Write(TemplateFileMagic);
                    w.Write(t->iWidth); w.Write(t->iHeight); w.Write(t->iDepth);
                    foreach (double d in new[] { t->tToolRect.dX, t->tToolRect.dY, t->tToolRect.dAngle, t->tToolRect.dWidth, t->tToolRect.dHeight,
                        t->dMinAngle, t->dMaxAngle, t->dLoResMinScore, t->dHiResMinScore, t->dTargetAngle }) w.Write(d);
                    w.Write(t->iMaxResultPoints); w.Write(t->yCalibrated); w.Write(t->yOriginLL);
                    for (int i = 0; i < 9; i++) w.Write(t->dPixelToMM[i]);
                    for (int i = 0; i < t->iWidth * t->iHeight; i++) { w.Write(t->pbPixels[i]); w.Write(t->pbMask[i]); }
                }
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_IO_FAILED;
                return -1;
            }
            return 0;
        }

        public static int vsLoadFTemplate(void* image, VsStFTemplate* t, sbyte* file)
        {
            if (t->h.iTool != VsTools.FTemplate) vsInitFTemplate(image, t);
            t->h.iResultFlags = 0;
            string name = LocalPath(new string(file));
            if (string.IsNullOrEmpty(name) || !File.Exists(name)) { t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_OPEN_FAILED; return -1; }
            try
            {
                using (var r = new BinaryReader(File.OpenRead(name)))
                {
                    if (r.ReadInt32() != TemplateFileMagic) throw new InvalidDataException();
                    int w = r.ReadInt32(), h = r.ReadInt32();
                    if (w < 1 || h < 1 || w * h > 16 << 20) throw new InvalidDataException();
                    t->iDepth = r.ReadInt32();
                    t->tToolRect = new VsNRect { dX = r.ReadDouble(), dY = r.ReadDouble(), dAngle = r.ReadDouble(), dWidth = r.ReadDouble(), dHeight = r.ReadDouble() };
                    t->tPixelRect = t->tToolRect.Pixels(image);
                    t->dMinAngle = r.ReadDouble(); t->dMaxAngle = r.ReadDouble();
                    t->dLoResMinScore = r.ReadDouble(); t->dHiResMinScore = r.ReadDouble(); t->dTargetAngle = r.ReadDouble();
                    t->iMaxResultPoints = r.ReadInt32(); t->yCalibrated = r.ReadInt32(); t->yOriginLL = r.ReadInt32();
                    for (int i = 0; i < 9; i++) t->dPixelToMM[i] = r.ReadDouble();
                    SetTemplatePixels(t, w, h);
                    for (int i = 0; i < w * h; i++) { t->pbPixels[i] = r.ReadByte(); t->pbMask[i] = r.ReadByte(); }
                }
            }
            catch (Exception e) when (e is IOException || e is InvalidDataException || e is UnauthorizedAccessException)
            {
                t->yTrained = 0;
                t->h.iResultFlags = (int)FTemplate.ResultFlags.FTEMPLATE_INVALID_TEMPLATE;
                return -1;
            }
            t->yTrained = 1;
            t->iNumResultPoints = 0;
            return 0;
        }

        /// <summary>Draws the template's pixels (where its mask is set) into the image over its rect.</summary>
        public static int vsShowFTemplate(void* image, VsStFTemplate* t)
        {
            if (!VsImages.IsImage(image)) return (int)FTemplate.ResultFlags.FTEMPLATE_INVALID_CAM_IMAGE;
            if (t->yTrained == 0) return (int)FTemplate.ResultFlags.FTEMPLATE_NOT_TRAINED;
            VsImage* im = (VsImage*)image;
            // The template's pixels go to the image's top left corner, where the program reads them.
            for (int j = 0; j < t->iHeight; j++)
                for (int i = 0; i < t->iWidth; i++)
                    if (VsImages.Inside(im, i, j) && t->pbMask[j * t->iWidth + i] != 0) VsImages.Write(im, i, j, t->pbPixels[j * t->iWidth + i]);
            return 0;
        }

        public static void vsInitFinder(void* image, VsStFinder* f)
        {
            VsTools.Init(&f->h, VsTools.Finder, image, null);
            f->dTimeout = 20;
        }

        struct Sample
        {
            public double dx, dy;
            public int v;
        }

        // Template points (offsets from its centre, at the reduction f) turned by the angle.
        static Sample[] Points(VsStFTemplate* t, int f, double angle, int max)
        {
            int w = t->iWidth / f, h = t->iHeight / f, n = 0;
            for (int i = 0; i < t->iWidth * t->iHeight; i++) if (t->pbMask[i] != 0) n++;
            int stride = Math.Max(1, (int)Math.Sqrt((double)w * h / Math.Max(1, max)));
            double a = angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            var pts = new List<Sample>();
            for (int j = 0; j < h; j += stride)
                for (int i = 0; i < w; i += stride)
                {
                    int sum = 0, cnt = 0;
                    for (int y = j * f; y < (j + 1) * f; y++)
                        for (int x = i * f; x < (i + 1) * f; x++)
                            if (t->pbMask[y * t->iWidth + x] != 0) { sum += t->pbPixels[y * t->iWidth + x]; cnt++; }
                    if (cnt == 0) continue;
                    double u = (i + 0.5) * f - t->iWidth / 2.0, v = (j + 0.5) * f - t->iHeight / 2.0;
                    pts.Add(new Sample { dx = (u * c - v * s) / f, dy = (u * s + v * c) / f, v = sum / cnt });
                }
            return pts.ToArray();
        }

        // The image reduced by f (each pixel the mean of an f x f block).
        static double[,] Reduce(VsImage* im, int f)
        {
            int w = im->iWidth / f, h = im->iHeight / f;
            var r = new double[w, h];
            for (int y = 0; y < h * f; y++)
                for (int x = 0; x < w * f; x++) r[x / f, y / f] += VsImages.Gray(im, x, y);
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++) r[x, y] /= f * f;
            return r;
        }

        // Normalised correlation of the points placed at (x, y) in the reduced image (read
        // bilinearly); -1 off the image.
        static double Score(double[,] img, Sample[] pts, double x, double y, bool allowNegative)
        {
            int w = img.GetLength(0), h = img.GetLength(1);
            double st = 0, si = 0, stt = 0, sii = 0, sti = 0;
            foreach (Sample p in pts)
            {
                double px = x + p.dx, py = y + p.dy;
                int ix = (int)Math.Floor(px), iy = (int)Math.Floor(py);
                if (ix < 0 || iy < 0 || ix + 1 >= w || iy + 1 >= h) return -1;
                double fx = px - ix, fy = py - iy;
                double v = (img[ix, iy] * (1 - fx) + img[ix + 1, iy] * fx) * (1 - fy) + (img[ix, iy + 1] * (1 - fx) + img[ix + 1, iy + 1] * fx) * fy;
                st += p.v; si += v; stt += p.v * (double)p.v; sii += v * v; sti += p.v * v;
            }
            int n = pts.Length;
            double cov = sti - st * si / n, vt = stt - st * st / n, vi = sii - si * si / n;
            if (vt <= 0 || vi <= 0) return 0;
            double r = cov / Math.Sqrt(vt * vi);
            return allowNegative ? Math.Abs(r) : r;
        }

        struct Match
        {
            public double x, y, angle, score;
        }

        /// <summary>Searches the finder's rect for the template; its matches go into the template's results.</summary>
        public static int vsFindTemplate(VsStFinder* f, VsStFTemplate* t)
        {
            var clock = Stopwatch.StartNew();
            t->iNumResultPoints = 0;
            if (!VsImages.IsImage(f->h.pImage)) return (int)Finder.ResultFlags.FINDER_INVALID_CAM_IMAGE;
            if (t->yTrained == 0) return (int)Finder.ResultFlags.FINDER_INVALID_TEMPLATE;
            VsImage* im = (VsImage*)f->h.pImage;
            int flags = 0;
            int red = 1;
            while (red * 2 <= (1 << Math.Max(0, t->iDepth - 1)) && Math.Min(t->iWidth, t->iHeight) / (red * 2) >= 10) red *= 2;
            double[,] coarse = Reduce(im, red), fine = red == 1 ? coarse : Reduce(im, 1);
            VsNRect area = f->tToolRect.Pixels(im);
            var corners = VsGraphics.Corners(area.dX, area.dY, area.dWidth, area.dHeight, area.dAngle);
            double x0 = double.MaxValue, y0 = double.MaxValue, x1 = double.MinValue, y1 = double.MinValue;
            foreach (var p in corners) { x0 = Math.Min(x0, p.X); y0 = Math.Min(y0, p.Y); x1 = Math.Max(x1, p.X); y1 = Math.Max(y1, p.Y); }
            if (x0 < 0 || y0 < 0 || x1 >= im->iWidth || y1 >= im->iHeight) flags |= (int)Finder.ResultFlags.FINDER_TOOL_CLIPPED_BY_IMAGE;
            x0 = Math.Max(0, x0); y0 = Math.Max(0, y0); x1 = Math.Min(im->iWidth - 1, x1); y1 = Math.Min(im->iHeight - 1, y1);
            if (x1 <= x0 || y1 <= y0) return (int)Finder.ResultFlags.FINDER_TOOL_OUTSIDE_IMAGE;
            double radius = Math.Sqrt(t->iWidth * t->iWidth + t->iHeight * t->iHeight) / 2 / red;
            double step = Math.Max(1, 1.5 / radius * 180 / Math.PI), span = t->dMaxAngle - t->dMinAngle;
            int angles = Math.Max(1, (int)Math.Ceiling(span / step) + 1);
            bool neg = t->yAllowNegatives != 0;
            var candidates = new List<Match>();
            for (int k = 0; k < angles; k++)
            {
                double ang = angles == 1 ? t->dMinAngle : t->dMinAngle + span * k / (angles - 1);
                Sample[] pts = Points(t, red, ang, 150);
                for (int y = (int)(y0 / red); y <= (int)(y1 / red); y++)
                    for (int x = (int)(x0 / red); x <= (int)(x1 / red); x++)
                    {
                        double s = Score(coarse, pts, x, y, neg);
                        if (s >= t->dLoResMinScore) candidates.Add(new Match { x = x, y = y, angle = ang, score = s });
                    }
                if (f->dTimeout > 0 && clock.Elapsed.TotalSeconds > f->dTimeout) { flags |= (int)Finder.ResultFlags.FINDER_TIMED_OUT; break; }
            }
            candidates.Sort((a, b) => b.score.CompareTo(a.score));
            int want = Math.Max(1, Math.Min(VsStFTemplate.MaxResults, f->iMatchesToFind > 0 ? Math.Min(f->iMatchesToFind, Math.Max(1, t->iMaxResultPoints)) : Math.Max(1, t->iMaxResultPoints)));
            double apart = Math.Min(t->iWidth, t->iHeight) / 2.0;
            var found = new List<Match>();
            foreach (Match c in candidates)
            {
                if (found.Count >= want || candidates.IndexOf(c) > 50 * want) break;
                double cx = c.x * red + (red - 1) / 2.0, cy = c.y * red + (red - 1) / 2.0;
                if (found.Exists(m => Math.Abs(m.x - cx) < apart && Math.Abs(m.y - cy) < apart)) continue;
                // Refine on the full image: positions within the reduction and angles within a step,
                // then again around the best, one pixel and a quarter of the angle step apart.
                Match best = new Match { x = Math.Round(cx), y = Math.Round(cy), angle = c.angle, score = -2 };
                int reach = red;
                for (double range = step; range >= step / 16; range /= 4, reach = 1)
                {
                    Match start = best;
                    for (double da = -range; da <= range + 1e-9; da += range / 4)
                    {
                        Sample[] pts = Points(t, 1, start.angle + da, 1500);
                        for (int dy = -reach; dy <= reach; dy++)
                            for (int dx = -reach; dx <= reach; dx++)
                            {
                                double s = Score(fine, pts, start.x + dx, start.y + dy, neg);
                                if (s > best.score) best = new Match { x = start.x + dx, y = start.y + dy, angle = start.angle + da, score = s };
                            }
                    }
                }
                if (best.score < t->dHiResMinScore) continue;
                Sample[] bp = Points(t, 1, best.angle, 1500);
                double l = Score(fine, bp, best.x - 1, best.y, neg), r = Score(fine, bp, best.x + 1, best.y, neg);
                double u = Score(fine, bp, best.x, best.y - 1, neg), d = Score(fine, bp, best.x, best.y + 1, neg);
                if (l > -1 && r > -1 && l + r - 2 * best.score < 0) best.x += 0.5 * (l - r) / (l + r - 2 * best.score);
                if (u > -1 && d > -1 && u + d - 2 * best.score < 0) best.y += 0.5 * (u - d) / (u + d - 2 * best.score);
                if (found.Exists(m => Math.Abs(m.x - best.x) < apart && Math.Abs(m.y - best.y) < apart)) continue;
                found.Add(best);
            }
            found.Sort((a, b) => b.score.CompareTo(a.score));
            for (int i = 0; i < found.Count; i++)
            {
                double x = found[i].x, y = found[i].y, angle = found[i].angle + t->tPixelRect.dAngle;
                if (f->eDisplayMode != 0)
                {
                    VsGraphics.Add(f, im, Color.Red, true, VsGraphics.Corners(x, y, t->iWidth, t->iHeight, angle));
                    VsGraphics.Add(f, im, Color.Red, false, new PointF((float)x, (float)y));
                }
                // The match goes out in the camera's coordinates.
                VsCal.Point(im, ref x, ref y, true);
                t->dResults[5 * i] = x;
                t->dResults[5 * i + 1] = y;
                t->dResults[5 * i + 2] = VsCal.Angle(im, angle, true);
                t->dResults[5 * i + 3] = 1;
                t->dResults[5 * i + 4] = found[i].score;
            }
            t->iNumResultPoints = found.Count;
            f->dRecogTime = clock.Elapsed.TotalMilliseconds;
            return flags;
        }

        public static int vsSaveTemplate(VsStCTemplate* t, sbyte* file)
        {
            try
            {
                using (var w = new BinaryWriter(File.Create(LocalPath(new string(file)))))
                {
                    w.Write(t->yIs1D); w.Write(t->iDepth); w.Write(t->iBuiltDepth); w.Write(t->iSizeX); w.Write(t->iSizeY);
                    foreach (double d in new[] { t->tToolRect.dX, t->tToolRect.dY, t->tToolRect.dAngle, t->tToolRect.dWidth, t->tToolRect.dHeight, t->dUserX, t->dUserY }) w.Write(d);
                }
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException) { return -1; }
            return 0;
        }

        public static int vsLoadTemplate(long image, sbyte* file, int is1D, int unused1, int unused2, int reuse, VsStCTemplate* t)
        {
            string name = LocalPath(new string(file));
            if (string.IsNullOrEmpty(name) || !File.Exists(name)) return -1;
            try
            {
                using (var r = new BinaryReader(File.OpenRead(name)))
                {
                    if (r.ReadInt32() != is1D) return -2;
                    VsTools.Init(&t->h, is1D != 0 ? VsTools.CTemplate1D : VsTools.CTemplate2D, (void*)image, null);
                    t->yIs1D = is1D;
                    t->iDepth = r.ReadInt32(); t->iBuiltDepth = r.ReadInt32(); t->iSizeX = r.ReadInt32(); t->iSizeY = r.ReadInt32();
                    t->tToolRect = new VsNRect { dX = r.ReadDouble(), dY = r.ReadDouble(), dAngle = r.ReadDouble(), dWidth = r.ReadDouble(), dHeight = r.ReadDouble() };
                    t->tPixelRect = t->tToolRect;
                    t->dUserX = r.ReadDouble(); t->dUserY = r.ReadDouble();
                }
            }
            catch (Exception e) when (e is IOException) { return -2; }
            return 0;
        }
    }
}
