// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The image processing tools: each reads the pixels of a rect of its input image and writes the
// result, pixel for pixel, into an upright rect of the same size centred on dOut in its output
// image (which may be the input image itself).
using System;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    /// <summary>Where an image tool reads and writes, shared by all of them.</summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStImageArea
    {
        public VsNRect tToolRect;
        public double dOutX, dOutY;
        public int iInMSB, iOutMSB, iOutBitPlane, yProtectBits, eInDisplayMode, eOutDisplayMode;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStThreshold
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int lBlackToWhite, lWhiteToBlack;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct _VsStCopy
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int yWorldSpace, iBitDepth, yPyramid, yMirrorH, yMirrorV;
        public double dXZoom, dYZoom;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStConvolve
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int yPreDefinedKernel, eFilterType, iKernelRadius, iKernelIndex, yAbsoluteValue, iOutShift;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStGMorph
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int iInShift, eOperation;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStBMorph
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int iInBitPlane, eOperation, iMapIndex;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStArithmetic
    {
        public VsStHeader h;
        public VsStImageArea a;
        public void* pImageB;
        public double dBX, dBY;
        public int iInMSB_B, iOutShift, eOperation, iLUTNum;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStTransform
    {
        public VsStHeader h;
        public VsStImageArea a;
        public VsNRect tOutClipRect;
        public fixed double dTrans[9];
        public int yBilinear, yWorldSpace;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStBoxcar
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int iKernelRadius;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStAutoGainOffset
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int lAllowedLowSaturate, lAllowedHighSaturate, bAvoidLow, bAvoidHigh, yApply;
        public double dGain, dOffset;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStEdgeFilter
    {
        public VsStHeader h;
        public VsStImageArea a;
        public int iInShift, eMethod, yThreshold, iThreshold, iOutShift;
    }

    internal static unsafe partial class Module1
    {
        /// <summary>
        /// Runs value(x, y) for each pixel of the rect (x, y in the input image, rounded) and writes
        /// the results to the output. Returns 0, or 1 when clipped, or 2 when nothing was inside.
        /// </summary>
        static int MapArea(VsStHeader* h, VsStImageArea* a, Func<int, int, int> value)
        {
            VsImage* inIm = (VsImage*)h->pImage, outIm = (VsImage*)h->pOutImage;
            VsNRect r = a->tToolRect.Pixels(inIm);
            double outX = a->dOutX, outY = a->dOutY;
            VsCal.Point(outIm, ref outX, ref outY, false);
            int w = Math.Max(1, VsImages.Px(r.dWidth)), ht = Math.Max(1, VsImages.Px(r.dHeight));
            var result = new int[w * ht];
            var inside = new bool[w * ht];
            bool clipped = false, any = false;
            for (int j = 0; j < ht; j++)
                for (int i = 0; i < w; i++)
                {
                    double x, y;
                    r.ToImage(i - (w - 1) / 2.0, j - (ht - 1) / 2.0, out x, out y);
                    int px = VsImages.Px(x), py = VsImages.Px(y);
                    if (!VsImages.Inside(inIm, px, py)) { clipped = true; continue; }
                    inside[j * w + i] = any = true;
                    result[j * w + i] = value(px, py);
                }
            if (!any) return 2;
            int ox = VsImages.Px(outX - (w - 1) / 2.0), oy = VsImages.Px(outY - (ht - 1) / 2.0);
            int bit = 1 << Math.Max(0, Math.Min(7, a->iOutBitPlane));
            for (int j = 0; j < ht; j++)
                for (int i = 0; i < w; i++)
                {
                    if (!inside[j * w + i]) continue;
                    int x = ox + i, y = oy + j;
                    if (!VsImages.Inside(outIm, x, y)) { clipped = true; continue; }
                    int v = Math.Max(0, Math.Min(255, result[j * w + i]));
                    if (a->yProtectBits != 0) v = (VsImages.Gray(outIm, x, y) & ~bit) | (v & bit);
                    VsImages.Write(outIm, x, y, outIm->iBytesPerPixel == 4 ? v * 0x010101 : v);
                }
            VsImages.UpdateGray(outIm);
            return clipped ? 1 : 0;
        }

        static int Gray(VsImage* im, int x, int y)
        {
            return VsImages.Gray(im, Math.Max(0, Math.Min(im->iWidth - 1, x)), Math.Max(0, Math.Min(im->iHeight - 1, y)));
        }

        static int Start(VsStHeader* h, VsStImageArea* a, int invalid, int outBound, int clipped, Func<int, int, int> value)
        {
            h->iResultFlags = 0;
            if (!VsImages.IsImage(h->pImage) || !VsImages.IsImage(h->pOutImage)) { h->iResultFlags = invalid; return -1; }
            int where = MapArea(h, a, value);
            if (where == 2) { h->iResultFlags = outBound; return -1; }
            if (where == 1) h->iResultFlags |= clipped;
            VsDisplay.Redraw();
            return 0;
        }

        public static void vsCreateImageTool(VsStHeader* h, int tool, void* inImage, void* outImage, VsStImageArea* a)
        {
            VsTools.Init(h, tool, inImage, outImage);
            a->iInMSB = a->iOutMSB = a->iOutBitPlane = 7;
        }

        /// <summary>White (255) where the value lies from lBlackToWhite up to lWhiteToBlack, black elsewhere.</summary>
        public static int vsThreshold(VsStThreshold* t)
        {
            int lo = t->lBlackToWhite, hi = t->lWhiteToBlack;
            return Start(&t->h, &t->a, (int)Threshold.ResultFlags.THRESHOLD_INVALID_CAM_IMAGE, (int)Threshold.ResultFlags.THRESHOLD_RECT_OUT_BOUND,
                (int)Threshold.ResultFlags.THRESHOLD_RECT_CLIPPED, (x, y) =>
                {
                    int v = VsImages.Gray((VsImage*)t->h.pImage, x, y);
                    bool white = lo <= hi ? v >= lo && v <= hi : v >= lo || v <= hi;
                    return white ? 255 : 0;
                });
        }

        public static int vsCopy(_VsStCopy* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->a.tToolRect.Pixels(im);
            bool h = t->yMirrorH != 0, v = t->yMirrorV != 0;
            return Start(&t->h, &t->a, (int)Copy.ResultFlags.COPY_INVALID_CAM_IMAGE, (int)Copy.ResultFlags.COPY_INVALID_INPUT_RECT,
                (int)Copy.ResultFlags.COPY_INPUT_RECT_CLIPPED, (x, y) =>
                {
                    double u, w;
                    r.ToRect(x, y, out u, out w);
                    double sx, sy;
                    r.ToImage(h ? -u : u, v ? -w : w, out sx, out sy);
                    return Gray(im, VsImages.Px(sx), VsImages.Px(sy));
                });
        }

        static readonly int[][] kernels =
        {
            null,
            new[] { 0, 0, 0, 0, 1, 0, 0, 0, 0 },          // identity
            new[] { 0, -1, 0, -1, 5, -1, 0, -1, 0 },      // sharpen
            new[] { 1, 1, 1, 1, 1, 1, 1, 1, 1 },          // low pass
            new[] { 0, 1, 0, 1, -4, 1, 0, 1, 0 },         // Laplacian
            new[] { 1, 2, 1, 2, 4, 2, 1, 2, 1 },          // Gaussian
            new[] { 0, -1, 0, -1, 4, -1, 0, -1, 0 },      // Laplacian of Gaussian (3x3)
            new[] { -1, -2, -1, 0, 0, 0, 1, 2, 1 },       // edge H
            new[] { -1, 0, 1, -2, 0, 2, -1, 0, 1 },       // edge V
            new[] { -2, -1, 0, -1, 0, 1, 0, 1, 2 },       // edge diagonal
            new[] { 0, -1, -2, 1, 0, -1, 2, 1, 0 },       // edge other diagonal
            new[] { 0, 0, 0, 1, 2, 1, 0, 0, 0 },          // low pass H
            new[] { 0, 1, 0, 0, 2, 0, 0, 1, 0 },          // low pass V
        };

        public static int vsConvolve(VsStConvolve* t)
        {
            int f = t->eFilterType;
            if (f < 1 || f >= kernels.Length) { t->h.iResultFlags = (int)Convolve.ResultFlags.CONV_INVALID_KERNEL_INDEX; return -1; }
            int[] k = kernels[f];
            int sum = 0;
            foreach (int c in k) sum += c;
            int div = sum > 0 ? sum : 1, shift = t->iOutShift, abs = t->yAbsoluteValue;
            VsImage* im = (VsImage*)t->h.pImage;
            return Start(&t->h, &t->a, (int)Convolve.ResultFlags.CONV_INVALID_CAM_IMAGE, (int)Convolve.ResultFlags.CONV_RECT_OUT_BOUND,
                (int)Convolve.ResultFlags.CONV_RECT_CLIPPED, (x, y) =>
                {
                    int s = 0;
                    for (int j = -1; j <= 1; j++)
                        for (int i = -1; i <= 1; i++) s += k[(j + 1) * 3 + i + 1] * Gray(im, x + i, y + j);
                    s = s / div >> shift;
                    return abs != 0 || sum == 0 ? Math.Abs(s) : s;
                });
        }

        /// <summary>Gray erosion (minimum) or dilation (maximum) over the 3x3 neighbourhood.</summary>
        public static int vsGMorph(VsStGMorph* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            bool dilate = t->eOperation == (int)GMorph.Operation.GMORPH_DILATE;
            return Start(&t->h, &t->a, (int)GMorph.ResultFlags.GMORPH_INVALID_CAM_IMAGE, (int)GMorph.ResultFlags.GMORPH_RECT_OUT_BOUND,
                (int)GMorph.ResultFlags.GMORPH_RECT_CLIPPED, (x, y) => Extreme(im, x, y, dilate, 255));
        }

        static int Extreme(VsImage* im, int x, int y, bool max, int mask)
        {
            int best = max ? 0 : 255;
            for (int j = -1; j <= 1; j++)
                for (int i = -1; i <= 1; i++)
                {
                    int v = Gray(im, x + i, y + j) & mask;
                    best = max ? Math.Max(best, v) : Math.Min(best, v);
                }
            return best;
        }

        /// <summary>Binary erosion, dilation or boundary of the input bit plane; white is 255.</summary>
        public static int vsBMorph(VsStBMorph* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            int bit = 1 << Math.Max(0, Math.Min(7, t->iInBitPlane)), op = t->eOperation;
            return Start(&t->h, &t->a, (int)BMorph.ResultFlags.BMORPH_INVALID_CAM_IMAGE, (int)BMorph.ResultFlags.BMORPH_RECT_OUT_BOUND,
                (int)BMorph.ResultFlags.BMORPH_RECT_CLIPPED, (x, y) =>
            {
                bool on = (Gray(im, x, y) & bit) != 0;
                bool all = Extreme(im, x, y, false, bit) != 0, anyOn = Extreme(im, x, y, true, bit) != 0;
                bool r = op == 0 ? all : op == 1 ? anyOn : op == 2 ? on && !all : on;
                return r ? 255 : 0;
            });
        }

        public static int vsArithmetic(VsStArithmetic* t)
        {
            if (!VsImages.IsImage(t->pImageB)) { t->h.iResultFlags = (int)Arithmetic.ResultFlags.ARITH_INVALID_CAM_IMAGE; return -1; }
            VsImage* a = (VsImage*)t->h.pImage, b = (VsImage*)t->pImageB;
            VsNRect r = t->a.tToolRect.Pixels(a);
            double bx = t->dBX, by = t->dBY;
            VsCal.Point(b, ref bx, ref by, false);
            double dx = bx - r.dX, dy = by - r.dY;
            int op = t->eOperation, shift = t->iOutShift;
            return Start(&t->h, &t->a, (int)Arithmetic.ResultFlags.ARITH_INVALID_CAM_IMAGE, (int)Arithmetic.ResultFlags.ARITH_RECT_OUT_BOUND,
                (int)Arithmetic.ResultFlags.ARITH_RECT_CLIPPED, (x, y) =>
            {
                int va = Gray(a, x, y), vb = Gray(b, VsImages.Px(x + dx), VsImages.Px(y + dy)), v;
                switch (op)
                {
                    case 0: v = va + vb; break;
                    case 1: v = va - vb + 128; break;
                    case 2: v = Math.Max(va, vb); break;
                    case 3: v = Math.Min(va, vb); break;
                    case 4: v = (va + vb) / 2; break;
                    case 6: v = va | vb; break;
                    case 7: v = va & vb; break;
                    case 8: v = va ^ vb; break;
                    case 9: v = va * vb / 255; break;
                    case 10: v = va - vb; break;
                    case 11: v = Math.Abs(va - vb); break;
                    default: v = va; break;
                }
                return v >> shift;
            });
        }

        /// <summary>Maps each output pixel back through the 3x3 transform into the input (nearest or bilinear).</summary>
        public static int vsTransform(VsStTransform* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            double[] m = new double[9];
            for (int i = 0; i < 9; i++) m[i] = t->dTrans[i];
            bool bilinear = t->yBilinear != 0;
            return Start(&t->h, &t->a, (int)ObmeRel.Transform.ResultFlags.TRANSFORM_INVALID_CAM_IMAGE, (int)ObmeRel.Transform.ResultFlags.TRANSFORM_INVALID_INPUT_RECT,
                (int)ObmeRel.Transform.ResultFlags.TRANSFORM_INPUT_RECT_CLIPPED, (x, y) =>
            {
                double sx = m[0] * x + m[1] * y + m[2], sy = m[3] * x + m[4] * y + m[5];
                return bilinear ? VsImages.Px(VsImages.Sample(im, sx, sy)) : Gray(im, VsImages.Px(sx), VsImages.Px(sy));
            });
        }

        public static int vsBoxcar(VsStBoxcar* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            int k = Math.Max(0, t->iKernelRadius), n = (2 * k + 1) * (2 * k + 1);
            return Start(&t->h, &t->a, (int)Boxcar.ResultFlags.BOXCAR_INVALID_CAM_IMAGE, (int)Boxcar.ResultFlags.BOXCAR_RECT_OUT_BOUND,
                (int)Boxcar.ResultFlags.BOXCAR_RECT_CLIPPED, (x, y) =>
            {
                int s = 0;
                for (int j = -k; j <= k; j++)
                    for (int i = -k; i <= k; i++) s += Gray(im, x + i, y + j);
                return s / n;
            });
        }

        /// <summary>Sobel magnitude (or cross gradient), thresholded to white when yThreshold is set.</summary>
        public static int vsEdgeFilter(VsStEdgeFilter* t)
        {
            VsImage* im = (VsImage*)t->h.pImage;
            bool sobel = t->eMethod == (int)EdgeFilter.Method.EFILTER_SOBEL, thresh = t->yThreshold != 0;
            int level = t->iThreshold, shift = t->iOutShift;
            return Start(&t->h, &t->a, (int)EdgeFilter.ResultFlags.EFILTER_INVALID_CAM_IMAGE, (int)EdgeFilter.ResultFlags.EFILTER_RECT_OUT_BOUND,
                (int)EdgeFilter.ResultFlags.EFILTER_RECT_CLIPPED, (x, y) =>
            {
                int g;
                if (sobel)
                {
                    int gx = Gray(im, x + 1, y - 1) + 2 * Gray(im, x + 1, y) + Gray(im, x + 1, y + 1) - Gray(im, x - 1, y - 1) - 2 * Gray(im, x - 1, y) - Gray(im, x - 1, y + 1);
                    int gy = Gray(im, x - 1, y + 1) + 2 * Gray(im, x, y + 1) + Gray(im, x + 1, y + 1) - Gray(im, x - 1, y - 1) - 2 * Gray(im, x, y - 1) - Gray(im, x + 1, y - 1);
                    g = (Math.Abs(gx) + Math.Abs(gy)) / 4;
                }
                else g = Math.Abs(Gray(im, x, y) - Gray(im, x + 1, y + 1)) + Math.Abs(Gray(im, x + 1, y) - Gray(im, x, y + 1));
                g >>= shift;
                return thresh ? (g >= level ? 255 : 0) : g;
            });
        }

        /// <summary>
        /// The gain and offset that stretch the rect's values over 0..255, leaving the allowed counts
        /// saturated at each end; applied to the image when yApply is set.
        /// </summary>
        public static int vsAutoGainOffset(VsStAutoGainOffset* t)
        {
            t->h.iResultFlags = 0;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)AutoGainOffset.ResultFlags.AUTOGAIN_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            var hist = new int[256];
            if (VsTools.ForEachPixel(im, t->a.tToolRect.Pixels(im), (x, y) => hist[VsImages.Gray(im, x, y)]++) == 2) { t->h.iResultFlags = (int)AutoGainOffset.ResultFlags.AUTOGAIN_TOOL_OUTSIDE_IMAGE; return -1; }
            int lo = 0, hi = 255, c = 0;
            while (lo < 255 && (c += hist[lo]) <= t->lAllowedLowSaturate) lo++;
            c = 0;
            while (hi > 0 && (c += hist[hi]) <= t->lAllowedHighSaturate) hi--;
            int outLo = t->bAvoidLow, outHi = 255 - t->bAvoidHigh;
            t->dGain = hi > lo ? (outHi - outLo) / (double)(hi - lo) : 1;
            t->dOffset = outLo - lo * t->dGain;
            if (t->yApply != 0)
            {
                double g = t->dGain, o = t->dOffset;
                t->h.pOutImage = t->h.pImage;
                t->a.dOutX = t->a.tToolRect.dX; t->a.dOutY = t->a.tToolRect.dY;
                MapArea(&t->h, &t->a, (x, y) => VsImages.Px(VsImages.Gray(im, x, y) * g + o));
            }
            return 0;
        }
    }
}
