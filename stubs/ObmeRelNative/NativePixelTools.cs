// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The pixel statistics tools: pixel counter (plain and rotated), histogram and projection.
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStPixelStats
    {
        public int iPixelCount, iMinPixelVal, iMaxPixelVal;
        public double dPixelSum, dPixelSumSqr, dMean, dStdDev, dCentroidX, dCentroidY;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStPixelCounter
    {
        public VsStHeader h;
        public int eMode, yCountWhitePixels, iBitPlane, eDisplayMode;
        public VsNRect tToolRect;
        public VsStPixelStats tStats;
        public double dArea;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStPixCntRot
    {
        public VsStHeader h;
        public int eMode, yCircular, iEdgeThreshold, yCountWhitePixels, yComputeMinPixelExactly, eDisplayMode, iShowStage;
        public VsNRect tToolRect;
        public VsStPixelStats tStats;
        public int iMaskPixelCount, iBinaryCount, iEdgeCount;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStHistogram
    {
        public VsStHeader h;
        public int iMaxInMSB, iInMSB, iBitDepth, eROIType, eDisplayMode, yDrawRectangle, yDrawData, yDrawInDrawRect;
        public VsNRect tToolRect, tDrawRect;
        public fixed int plData[256];
        public int lHistSum;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStProjection
    {
        public VsStHeader h;
        public VsNRect tToolRect;
        public int iShift, eDisplayMode, yDrawData, yDrawRectangle, yPositiveImage;
        public int iNumXData, iNumYData;
        public fixed ushort pwXProjData[4096];
        public fixed ushort pwYProjData[4096];
        public short wXLevel, wYLevel;
        public double dXProjMean, dYProjMean;
    }

    internal static unsafe partial class Module1
    {
        static bool Bad(VsStHeader* h, int invalidCamImage)
        {
            if (VsImages.IsImage(h->pImage)) return false;
            h->iResultFlags = invalidCamImage;
            return true;
        }

        /// <summary>Statistics of the rect's pixels; counted: all, or only those whose bit plane is (not) set.</summary>
        static int Stats(VsStHeader* h, VsNRect r, Func<int, bool> counted, ref VsStPixelStats s, int clippedFlag, int outFlag)
        {
            VsImage* im = (VsImage*)h->pImage;
            int n = 0, min = 255, max = 0;
            double sum = 0, sumSq = 0, cx = 0, cy = 0;
            int where = VsTools.ForEachPixel(im, r, (x, y) =>
            {
                int v = VsImages.Gray(im, x, y);
                if (!counted(v)) return;
                n++; sum += v; sumSq += (double)v * v; cx += x; cy += y;
                if (v < min) min = v;
                if (v > max) max = v;
            });
            if (where == 2) { h->iResultFlags |= outFlag; return -1; }
            if (where == 1) h->iResultFlags |= clippedFlag;
            s.iPixelCount = n;
            s.dPixelSum = sum; s.dPixelSumSqr = sumSq;
            s.iMinPixelVal = n > 0 ? min : 0; s.iMaxPixelVal = max;
            s.dMean = n > 0 ? sum / n : 0;
            s.dStdDev = Module1.vsStandardDeviation(sum, sumSq, n);
            s.dCentroidX = n > 0 ? cx / n : r.dX;
            s.dCentroidY = n > 0 ? cy / n : r.dY;
            return 0;
        }

        static void DrawRect(void* tool, VsStHeader* h, VsNRect r, int displayMode, double cx, double cy)
        {
            VsGraphics.Erase(tool);
            if (displayMode == 0) return;
            VsGraphics.Add(tool, h->pImage, Color.Lime, true, VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle));
            VsGraphics.Add(tool, h->pImage, Color.Red, false, new PointF((float)cx, (float)cy));
        }

        public static int vsCreatePixelCounter(void* image, VsStPixelCounter* t)
        {
            VsTools.Init(&t->h, VsTools.PixelCounter, image, null);
            t->iBitPlane = 7;
            t->yCountWhitePixels = 1;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        public static int vsCountPixels(VsStPixelCounter* t)
        {
            t->h.iResultFlags = 0;
            if (Bad(&t->h, (int)CountPixels.ResultFlags.PIXCNTR_INVALID_CAM_IMAGE)) return -1;
            if (t->iBitPlane < 0 || t->iBitPlane > 7) { t->h.iResultFlags = (int)CountPixels.ResultFlags.PIXCNTR_INVALID_BITPLANE; return -1; }
            if (t->eMode != 0 && t->eMode != 1) { t->h.iResultFlags = (int)CountPixels.ResultFlags.PIXCNTR_INVALID_MODE; return -1; }
            int bit = 1 << t->iBitPlane;
            bool white = t->yCountWhitePixels != 0, gray = t->eMode == 1;
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->tToolRect.Pixels(im);
            int rc = Stats(&t->h, r, v => gray || ((v & bit) != 0) == white, ref t->tStats,
                (int)CountPixels.ResultFlags.PIXCNTR_RECT_CLIPPED, (int)CountPixels.ResultFlags.PIXCNTR_RECT_OUT_BOUND);
            if (rc != 0) return rc;
            t->dArea = t->tStats.iPixelCount * im->info.dXPixelSize * im->info.dYPixelSize;
            if (t->tStats.iPixelCount == 0) t->h.iResultFlags |= (int)CountPixels.ResultFlags.PIXCNTR_ZERO_COUNT;
            DrawRect(t, &t->h, r, t->eDisplayMode, t->tStats.dCentroidX, t->tStats.dCentroidY);
            VsCal.Point(im, ref t->tStats.dCentroidX, ref t->tStats.dCentroidY, true);
            return 0;
        }

        public static int vsCreatePixRotCnt(void* image, VsStPixCntRot* t)
        {
            VsTools.Init(&t->h, VsTools.PixCntRot, image, null);
            t->iEdgeThreshold = 20;
            t->yCountWhitePixels = 1;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>
        /// Counts in the rotated rect (or the ellipse it holds when circular): the mask pixels, the
        /// white (>= 128) or black pixels, the edge pixels whose gradient passes the threshold, and the
        /// gray statistics of the counted pixels (binary mode) or of all of them.
        /// </summary>
        public static int vsCountRotPixels(VsStPixCntRot* t)
        {
            t->h.iResultFlags = 0;
            if (Bad(&t->h, (int)CountRotPixels.ResultFlags.PIXCNT_ROT_INVALID_CAM_IMAGE)) return -1;
            if (t->eMode < 0 || t->eMode > 2) { t->h.iResultFlags = (int)CountRotPixels.ResultFlags.PIXCNT_ROT_INVALID_MODE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->tToolRect.Pixels(im);
            if (r.dWidth < 1 || r.dHeight < 1) { t->h.iResultFlags = (int)CountRotPixels.ResultFlags.PIXCNT_ROT_EMPTY_RECT; return -1; }
            bool circular = t->yCircular != 0, white = t->yCountWhitePixels != 0;
            int mask = 0, binary = 0, edges = 0;
            var s = new VsStPixelStats();
            int min = 255, max = 0;
            double sum = 0, sumSq = 0, cx = 0, cy = 0;
            int where = VsTools.ForEachPixel(im, r, (x, y) =>
            {
                if (circular)
                {
                    double u, v;
                    r.ToRect(x, y, out u, out v);
                    if (Math.Pow(u / (r.dWidth / 2), 2) + Math.Pow(v / (r.dHeight / 2), 2) > 1) return;
                }
                mask++;
                int g = VsImages.Gray(im, x, y);
                bool isWhite = g >= 128;
                if (isWhite == white) binary++;
                if (x + 1 < im->iWidth && y + 1 < im->iHeight)
                {
                    int gx = VsImages.Gray(im, x + 1, y) - g, gy = VsImages.Gray(im, x, y + 1) - g;
                    if (Math.Abs(gx) + Math.Abs(gy) >= t->iEdgeThreshold) edges++;
                }
                if (t->eMode == 0 && isWhite != white) return;
                sum += g; sumSq += (double)g * g; cx += x; cy += y;
                if (g < min) min = g;
                if (g > max) max = g;
            });
            if (where == 2) { t->h.iResultFlags = (int)CountRotPixels.ResultFlags.PIXCNT_ROT_RECT_OUT_BOUND; return -1; }
            if (where == 1) t->h.iResultFlags |= (int)CountRotPixels.ResultFlags.PIXCNT_ROT_RECT_CLIPPED;
            if (mask == 0) { t->h.iResultFlags |= (int)CountRotPixels.ResultFlags.PIXCNT_ROT_ZERO_MASK; return -1; }
            int n = t->eMode == 0 ? binary : mask;
            s.iPixelCount = n; s.dPixelSum = sum; s.dPixelSumSqr = sumSq;
            s.iMinPixelVal = n > 0 ? min : 0; s.iMaxPixelVal = max;
            s.dMean = n > 0 ? sum / n : 0;
            s.dStdDev = Module1.vsStandardDeviation(sum, sumSq, n);
            s.dCentroidX = n > 0 ? cx / n : r.dX; s.dCentroidY = n > 0 ? cy / n : r.dY;
            t->tStats = s;
            t->iMaskPixelCount = mask; t->iBinaryCount = binary; t->iEdgeCount = edges;
            DrawRect(t, &t->h, r, t->eDisplayMode, s.dCentroidX, s.dCentroidY);
            VsCal.Point(im, ref t->tStats.dCentroidX, ref t->tStats.dCentroidY, true);
            return 0;
        }

        public static int vsCreateHistogram(void* image, VsStHistogram* t)
        {
            VsTools.Init(&t->h, VsTools.Histogram, image, null);
            t->iMaxInMSB = t->iInMSB = 7;
            t->iBitDepth = 8;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>Counts the rect's (or ellipse's) pixels by value, taking iBitDepth bits down from iInMSB.</summary>
        public static int vsHistogram(VsStHistogram* t)
        {
            t->h.iResultFlags = 0;
            if (Bad(&t->h, (int)Histogram.ResultFlags.HISTOGRAM_INVALID_CAM_IMAGE)) return -1;
            if (t->iInMSB < 0 || t->iInMSB > t->iMaxInMSB || t->iInMSB > 7) { t->h.iResultFlags = (int)Histogram.ResultFlags.HISTOGRAM_INVALID_MSB; return -1; }
            if (t->iBitDepth < 1 || t->iBitDepth > 8 || t->iBitDepth > t->iInMSB + 1) { t->h.iResultFlags = (int)Histogram.ResultFlags.HISTOGRAM_INVALID_BITDEPTH; return -1; }
            if (t->eROIType != 0 && t->eROIType != 1) { t->h.iResultFlags = (int)Histogram.ResultFlags.HISTOGRAM_INVALID_ROITYPE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->tToolRect.Pixels(im);
            int shift = t->iInMSB + 1 - t->iBitDepth, bins = (1 << t->iBitDepth) - 1, sum = 0;
            int* data = t->plData;
            for (int i = 0; i < 256; i++) data[i] = 0;
            bool ellipse = t->eROIType == 1;
            int where = VsTools.ForEachPixel(im, r, (x, y) =>
            {
                if (ellipse)
                {
                    double u, v;
                    r.ToRect(x, y, out u, out v);
                    if (Math.Pow(u / (r.dWidth / 2), 2) + Math.Pow(v / (r.dHeight / 2), 2) > 1) return;
                }
                data[(VsImages.Gray(im, x, y) >> shift) & bins]++;
                sum++;
            });
            if (where == 2) { t->h.iResultFlags = (int)Histogram.ResultFlags.HISTOGRAM_RECT_OUT_BOUND; return -1; }
            if (where == 1) t->h.iResultFlags |= (int)Histogram.ResultFlags.HISTOGRAM_RECT_CLIPPED;
            t->lHistSum = sum;
            VsGraphics.Erase(t);
            if (t->eDisplayMode != 0 && t->yDrawRectangle != 0)
                VsGraphics.Add(t, t->h.pImage, Color.Lime, true, VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle));
            return 0;
        }

        public static int vsCreateProjection(void* image, VsStProjection* t)
        {
            VsTools.Init(&t->h, VsTools.Projection, image, null);
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>
        /// Sums the rect's pixels along its columns (X data) and rows (Y data), each sum shifted
        /// right by iShift; a negative image counts 255 - value. The means are the data centroids.
        /// </summary>
        public static int vsProjection(VsStProjection* t)
        {
            t->h.iResultFlags = 0;
            if (Bad(&t->h, (int)Projection.ResultFlags.PROJ_INVALID_CAM_IMAGE)) return -1;
            if (t->iShift < 0 || t->iShift > 16) { t->h.iResultFlags = (int)Projection.ResultFlags.PROJ_INVALID_SHIFT; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->tToolRect.Pixels(im);
            int nx = Math.Min(4096, Math.Max(1, VsImages.Px(r.dWidth))), ny = Math.Min(4096, Math.Max(1, VsImages.Px(r.dHeight)));
            var xs = new long[nx];
            var ys = new long[ny];
            bool clipped = false, any = false;
            for (int j = 0; j < ny; j++)
                for (int i = 0; i < nx; i++)
                {
                    double x, y;
                    r.ToImage(i - (nx - 1) / 2.0, j - (ny - 1) / 2.0, out x, out y);
                    int px = VsImages.Px(x), py = VsImages.Px(y);
                    if (!VsImages.Inside(im, px, py)) { clipped = true; continue; }
                    any = true;
                    int v = VsImages.Gray(im, px, py);
                    if (t->yPositiveImage == 0) v = 255 - v;
                    xs[i] += v; ys[j] += v;
                }
            if (!any) { t->h.iResultFlags = (int)Projection.ResultFlags.PROJ_RECT_OUT_BOUND; return -1; }
            if (clipped) t->h.iResultFlags |= (int)Projection.ResultFlags.PROJ_RECT_CLIPPED;
            t->iNumXData = nx; t->iNumYData = ny;
            double mx = 0, sx = 0, my = 0, sy = 0;
            for (int i = 0; i < nx; i++)
            {
                t->pwXProjData[i] = (ushort)Math.Min(65535, xs[i] >> t->iShift);
                mx += i * (double)xs[i]; sx += xs[i];
            }
            for (int j = 0; j < ny; j++)
            {
                t->pwYProjData[j] = (ushort)Math.Min(65535, ys[j] >> t->iShift);
                my += j * (double)ys[j]; sy += ys[j];
            }
            t->dXProjMean = sx > 0 ? mx / sx : 0;
            t->dYProjMean = sy > 0 ? my / sy : 0;
            t->wXLevel = (short)Math.Min(short.MaxValue, (sx / nx) / (1 << t->iShift));
            t->wYLevel = (short)Math.Min(short.MaxValue, (sy / ny) / (1 << t->iShift));
            VsGraphics.Erase(t);
            if (t->eDisplayMode != 0 && t->yDrawRectangle != 0)
                VsGraphics.Add(t, t->h.pImage, Color.Lime, true, VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle));
            return 0;
        }
    }
}
