// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The region tools: connectivity (blob labelling and features), the clear-grip check, the
// self-inspect region, and the squares target calibration that finds its squares as blobs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStConnectivityEnviron
    {
        public VsStHeader h;
        public VsNRect tToolRect;
        public int yThreshold, yGrayscaleInput, sBackground, sBitPlane, lWhiteToBlack, lBlackToWhite, lMinArea, lMaxArea,
            lMinHoleArea, iMaxBlobs, eDisplayMode;
        public int yBlobDiscarded, iNumTopLevelBlobs, iNumTotalBlobs, iCurrentBlob;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStClearGrip
    {
        public VsStHeader h;
        public double dAngle, dCenterX, dCenterY, dMaskX, dMaskY;
        public int iEdgeThreshold, eDisplayMode, yShowBox, iFootPrintShow, iShowStage;
        public int iArea, iEdgeCount;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStSelfInspectRegion
    {
        public VsStHeader h;
        public int yEdgeProcessing, iEdgeThreshold, iBlackToWhite, iWhiteToBlack, iNumErosions, iShowStage;
        public int iNumBoundaries, iRegionPixels, iMarkedPixels;
    }

    internal class VsBlob
    {
        public int iIndex, iParent = -1, iColor, iArea, iPerimeter, iXMin = int.MaxValue, iYMin = int.MaxValue, iXMax, iYMax;
        public double dSumX, dSumY, dSumXX, dSumYY, dSumXY;
        public bool yClipped;
        public readonly List<int> children = new List<int>();
        public readonly List<Point> boundary = new List<Point>();
    }

    internal class VsBlobs
    {
        public readonly List<VsBlob> blobs = new List<VsBlob>();
        public int[,] labels;
        public int iX0, iY0;
    }

    internal static unsafe partial class Module1
    {
        /// <summary>
        /// Labels the 8-connected regions of foreground pixels inside the rect, and the holes in
        /// them (4-connected background regions not touching the rect's edge) as their children.
        /// </summary>
        internal static VsBlobs Label(VsImage* im, VsNRect r, Func<int, int, bool> foreground, int minArea, int maxArea, out bool clipped, out bool discarded)
        {
            var corners = VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle);
            int x0 = int.MaxValue, y0 = int.MaxValue, x1 = int.MinValue, y1 = int.MinValue;
            foreach (var p in corners)
            {
                x0 = Math.Min(x0, (int)Math.Floor(p.X)); y0 = Math.Min(y0, (int)Math.Floor(p.Y));
                x1 = Math.Max(x1, (int)Math.Ceiling(p.X)); y1 = Math.Max(y1, (int)Math.Ceiling(p.Y));
            }
            clipped = x0 < 0 || y0 < 0 || x1 >= im->iWidth || y1 >= im->iHeight;
            x0 = Math.Max(0, x0); y0 = Math.Max(0, y0); x1 = Math.Min(im->iWidth - 1, x1); y1 = Math.Min(im->iHeight - 1, y1);
            int w = Math.Max(0, x1 - x0 + 1), h = Math.Max(0, y1 - y0 + 1);
            var res = new VsBlobs { labels = new int[w, h], iX0 = x0, iY0 = y0 };
            var inRect = new bool[w, h];
            var fg = new bool[w, h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    double u, v;
                    r.ToRect(x + x0, y + y0, out u, out v);
                    inRect[x, y] = u >= -r.dWidth / 2 && u < r.dWidth / 2 && v >= -r.dHeight / 2 && v < r.dHeight / 2;
                    fg[x, y] = inRect[x, y] && foreground(x + x0, y + y0);
                }
            discarded = false;
            var stack = new Stack<Point>();
            for (int pass = 0; pass < 2; pass++)
                for (int sy = 0; sy < h; sy++)
                    for (int sx = 0; sx < w; sx++)
                    {
                        if (!inRect[sx, sy] || res.labels[sx, sy] != 0 || fg[sx, sy] != (pass == 0)) continue;
                        var b = new VsBlob { iIndex = res.blobs.Count, iColor = pass == 0 ? 1 : 0 };
                        int label = b.iIndex + 1;
                        bool touchesEdge = false;
                        res.labels[sx, sy] = label;
                        stack.Push(new Point(sx, sy));
                        while (stack.Count > 0)
                        {
                            Point p = stack.Pop();
                            int gx = p.X + x0, gy = p.Y + y0;
                            b.iArea++; b.dSumX += gx; b.dSumY += gy; b.dSumXX += (double)gx * gx; b.dSumYY += (double)gy * gy; b.dSumXY += (double)gx * gy;
                            b.iXMin = Math.Min(b.iXMin, gx); b.iYMin = Math.Min(b.iYMin, gy); b.iXMax = Math.Max(b.iXMax, gx); b.iYMax = Math.Max(b.iYMax, gy);
                            bool edge = false;
                            for (int dy = -1; dy <= 1; dy++)
                                for (int dx = -1; dx <= 1; dx++)
                                {
                                    if (dx == 0 && dy == 0) continue;
                                    int nx = p.X + dx, ny = p.Y + dy;
                                    bool four = dx == 0 || dy == 0;
                                    if (nx < 0 || ny < 0 || nx >= w || ny >= h || !inRect[nx, ny]) { if (four) { edge = true; touchesEdge = true; } continue; }
                                    if (fg[nx, ny] != (pass == 0)) { if (four) edge = true; continue; }
                                    if ((pass == 1 && !four) || res.labels[nx, ny] != 0) continue;
                                    res.labels[nx, ny] = label;
                                    stack.Push(new Point(nx, ny));
                                }
                            if (edge) { b.iPerimeter++; b.boundary.Add(new Point(gx, gy)); }
                        }
                        b.yClipped = touchesEdge && clipped;
                        if (pass == 1)
                        {
                            // A background region inside one blob is its hole; one at the edge is not a blob.
                            if (touchesEdge) { b.iIndex = -1; res.blobs.Add(b); continue; }
                            Point q = b.boundary[0];
                            int parent = -1;
                            foreach (var d in new[] { new Point(-1, 0), new Point(1, 0), new Point(0, -1), new Point(0, 1) })
                            {
                                int nx = q.X - x0 + d.X, ny = q.Y - y0 + d.Y;
                                if (nx >= 0 && ny >= 0 && nx < w && ny < h && fg[nx, ny]) { parent = res.labels[nx, ny] - 1; break; }
                            }
                            b.iParent = parent;
                            if (parent >= 0) res.blobs[parent].children.Add(b.iIndex);
                        }
                        res.blobs.Add(b);
                    }
            // Blobs outside the area limits are discarded (their holes go with them).
            foreach (VsBlob b in res.blobs)
                if (b.iIndex >= 0 && b.iParent < 0 && (b.iArea < minArea || maxArea > 0 && b.iArea > maxArea))
                {
                    b.iIndex = -1;
                    discarded = true;
                    foreach (int c in b.children) res.blobs[c].iIndex = -1;
                }
            return res;
        }

        static VsBlobs Blobs(void* tool)
        {
            return VsTools.State<VsBlobs>(tool);
        }

        public static int vsCreateConnectivity(void* image, VsStConnectivityEnviron* t)
        {
            VsTools.Init(&t->h, VsTools.Connectivity, image, null);
            t->lBlackToWhite = 128;
            t->lWhiteToBlack = 255;
            t->sBitPlane = 7;
            t->lMaxArea = int.MaxValue;
            t->iCurrentBlob = -1;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>Labels the blobs: foreground is white (threshold or bit plane) unless the background is white.</summary>
        public static int vsConnectivity(VsStConnectivityEnviron* t)
        {
            t->h.iResultFlags = 0;
            t->iNumTopLevelBlobs = t->iNumTotalBlobs = 0;
            t->iCurrentBlob = -1;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)Connectivity.ResultFlags.CONN_INVALID_ENV; return -1; }
            if (t->sBitPlane < 0 || t->sBitPlane > 7) { t->h.iResultFlags = (int)Connectivity.ResultFlags.CONN_INVALID_BITPLANE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            int lo = t->lBlackToWhite, hi = t->lWhiteToBlack, bit = 1 << t->sBitPlane;
            bool gray = t->yGrayscaleInput != 0 || t->yThreshold != 0, whiteBackground = t->sBackground != 0;
            Func<int, int, bool> white = (x, y) =>
            {
                int v = VsImages.Gray(im, x, y);
                bool w = gray ? (lo <= hi ? v >= lo && v <= hi : v >= lo || v <= hi) : (v & bit) != 0;
                return w != whiteBackground;
            };
            bool clipped, discarded;
            VsBlobs b = Label(im, t->tToolRect.Pixels(im), white, t->lMinArea, t->lMaxArea, out clipped, out discarded);
            VsBlobs state = Blobs(t);
            state.blobs.Clear();
            state.blobs.AddRange(b.blobs);
            state.labels = b.labels; state.iX0 = b.iX0; state.iY0 = b.iY0;
            foreach (VsBlob x in b.blobs)
            {
                if (x.iIndex < 0) continue;
                t->iNumTotalBlobs++;
                if (x.iParent < 0) t->iNumTopLevelBlobs++;
            }
            if (clipped) t->h.iResultFlags |= (int)Connectivity.ResultFlags.CONN_TOOL_RECT_CLIPPED;
            t->yBlobDiscarded = discarded ? 1 : 0;
            VsGraphics.Erase(t);
            if (t->eDisplayMode != 0)
                foreach (VsBlob x in b.blobs)
                    if (x.iIndex >= 0 && x.iParent < 0)
                    {
                        VsGraphics.Add(t, im, Color.Lime, true, new PointF(x.iXMin, x.iYMin), new PointF(x.iXMax, x.iYMin), new PointF(x.iXMax, x.iYMax), new PointF(x.iXMin, x.iYMax));
                        VsGraphics.Add(t, im, Color.Red, false, new PointF((float)(x.dSumX / x.iArea), (float)(x.dSumY / x.iArea)));
                    }
            return 0;
        }

        /// <summary>Moves to the first blob, the next at the same level, the first child or the parent; 0 when there is one.</summary>
        public static int vsFindConnectivityBlob(VsStConnectivityEnviron* t, int relation)
        {
            List<VsBlob> blobs = Blobs(t).blobs;
            int cur = t->iCurrentBlob, found = -1;
            Func<int, int, int> nextAt = (from, parent) =>
            {
                for (int i = from; i < blobs.Count; i++)
                    if (blobs[i].iIndex >= 0 && blobs[i].iParent == parent) return i;
                return -1;
            };
            switch (relation)
            {
                case (int)Connectivity.Relation.CONN_FIRST_BLOB: found = nextAt(0, -1); break;
                case (int)Connectivity.Relation.CONN_NEXT_BLOB: found = cur >= 0 ? nextAt(cur + 1, blobs[cur].iParent) : nextAt(0, -1); break;
                case (int)Connectivity.Relation.CONN_CHILD_BLOB: if (cur >= 0) found = nextAt(0, cur); break;
                case (int)Connectivity.Relation.CONN_PARENT_BLOB: if (cur >= 0) found = blobs[cur].iParent; break;
            }
            if (found < 0) return (int)Connectivity.ResultFlags.CONN_NO_CURRENT_BLOB;
            t->iCurrentBlob = found;
            return 0;
        }

        public static int vsFindConnectivityBlobAtLoc(VsStConnectivityEnviron* t, double x, double y)
        {
            VsBlobs b = Blobs(t);
            if (VsImages.IsImage(t->h.pImage)) VsCal.Point(t->h.pImage, ref x, ref y, false);
            int lx = VsImages.Px(x) - b.iX0, ly = VsImages.Px(y) - b.iY0;
            if (b.labels == null || lx < 0 || ly < 0 || lx >= b.labels.GetLength(0) || ly >= b.labels.GetLength(1)) return (int)Connectivity.ResultFlags.CONN_NO_CURRENT_BLOB;
            int label = b.labels[lx, ly] - 1;
            if (label < 0 || b.blobs[label].iIndex < 0) return (int)Connectivity.ResultFlags.CONN_NO_CURRENT_BLOB;
            t->iCurrentBlob = label;
            return 0;
        }

        public static double vsGetConnectivityDoubleFeature(VsStConnectivityEnviron* t, int feature)
        {
            VsBlobs all = Blobs(t);
            if (t->iCurrentBlob < 0) return 0;
            VsBlob b = all.blobs[t->iCurrentBlob];
            double n = b.iArea, mx = b.dSumX / n, my = b.dSumY / n;
            double cxx = b.dSumXX / n - mx * mx, cyy = b.dSumYY / n - my * my, cxy = b.dSumXY / n - mx * my;
            double common = Math.Sqrt(Math.Max(0, (cxx - cyy) * (cxx - cyy) / 4 + cxy * cxy));
            double l1 = (cxx + cyy) / 2 + common, l2 = Math.Max(0, (cxx + cyy) / 2 - common);
            double major = Math.Atan2(l1 - cxx, cxy == 0 ? 1e-12 : cxy) * 180 / Math.PI;
            if (cxy == 0) major = cxx >= cyy ? 0 : 90;
            double minR = double.MaxValue, maxR = 0, minA = 0, maxA = 0, sumR2 = 0;
            foreach (Point p in b.boundary)
            {
                double r = Math.Sqrt((p.X - mx) * (p.X - mx) + (p.Y - my) * (p.Y - my)), a = Math.Atan2(p.Y - my, p.X - mx) * 180 / Math.PI;
                sumR2 += r * r;
                if (r < minR) { minR = r; minA = a; }
                if (r > maxR) { maxR = r; maxA = a; }
            }
            double holes = 0;
            foreach (int c in b.children) holes += all.blobs[c].iArea;
            // Positions, lengths, areas and angles go out in the camera's coordinates; the box is
            // the one that holds the pixel box's corner pixels there.
            void* im = t->h.pImage;
            double k = VsCal.Scale(im, true), x0 = double.MaxValue, y0 = double.MaxValue, x1 = double.MinValue, y1 = double.MinValue;
            foreach (var p in VsGraphics.Corners((b.iXMin + b.iXMax) / 2.0, (b.iYMin + b.iYMax) / 2.0, b.iXMax - b.iXMin, b.iYMax - b.iYMin, 0))
            {
                double px = p.X, py = p.Y;
                VsCal.Point(im, ref px, ref py, true);
                x0 = Math.Min(x0, px); y0 = Math.Min(y0, py); x1 = Math.Max(x1, px); y1 = Math.Max(y1, py);
            }
            VsCal.Point(im, ref mx, ref my, true);
            switch ((Connectivity.Feature)feature)
            {
                case Connectivity.Feature.CONN_BLOB_AREA: return n * k * k;
                case Connectivity.Feature.CONN_HOLE_AREA: return holes * k * k;
                case Connectivity.Feature.CONN_X_CENTROID: return mx;
                case Connectivity.Feature.CONN_Y_CENTROID: return my;
                case Connectivity.Feature.CONN_X_MIN: return x0;
                case Connectivity.Feature.CONN_Y_MIN: return y0;
                case Connectivity.Feature.CONN_X_MAX: return x1;
                case Connectivity.Feature.CONN_Y_MAX: return y1;
                case Connectivity.Feature.CONN_WIDTH: return x1 - x0 + k;
                case Connectivity.Feature.CONN_LENGTH: return y1 - y0 + k;
                case Connectivity.Feature.CONN_BOX_AREA: return (x1 - x0 + k) * (y1 - y0 + k);
                case Connectivity.Feature.CONN_PERIM: case Connectivity.Feature.CONN_X_PERIM: case Connectivity.Feature.CONN_Y_PERIM: return b.iPerimeter * k;
                case Connectivity.Feature.CONN_ROUNDNESS: return b.iPerimeter > 0 ? 4 * Math.PI * n / ((double)b.iPerimeter * b.iPerimeter) : 0;
                case Connectivity.Feature.CONN_MAJ_AXIS_LEN: return 4 * Math.Sqrt(l1) * k;
                case Connectivity.Feature.CONN_MIN_AXIS_LEN: return 4 * Math.Sqrt(l2) * k;
                case Connectivity.Feature.CONN_MAJ_AXIS_ANG: return VsCal.Angle(im, major, true);
                case Connectivity.Feature.CONN_MIN_AXIS_ANG: return VsCal.Angle(im, major + 90, true);
                case Connectivity.Feature.CONN_ECCENTRICITY: return l1 > 0 ? Math.Sqrt(1 - l2 / l1) : 0;
                case Connectivity.Feature.CONN_MIN_RADIUS: return b.boundary.Count > 0 ? minR * k : 0;
                case Connectivity.Feature.CONN_MAX_RADIUS: return maxR * k;
                case Connectivity.Feature.CONN_MIN_RADIUS_ANG: return VsCal.Angle(im, minA, true);
                case Connectivity.Feature.CONN_MAX_RADIUS_ANG: return VsCal.Angle(im, maxA, true);
                case Connectivity.Feature.CONN_RMS_RADIUS: return b.boundary.Count > 0 ? Math.Sqrt(sumR2 / b.boundary.Count) * k : 0;
                case Connectivity.Feature.CONN_SUM_X: return b.dSumX;
                case Connectivity.Feature.CONN_SUM_Y: return b.dSumY;
                case Connectivity.Feature.CONN_SUM_XX: return b.dSumXX;
                case Connectivity.Feature.CONN_SUM_YY: return b.dSumYY;
                case Connectivity.Feature.CONN_SUM_XY: return b.dSumXY;
                default: return vsGetConnectivityLongFeature(t, feature);
            }
        }

        public static int vsGetConnectivityLongFeature(VsStConnectivityEnviron* t, int feature)
        {
            VsBlobs all = Blobs(t);
            if (t->iCurrentBlob < 0) return 0;
            VsBlob b = all.blobs[t->iCurrentBlob];
            switch ((Connectivity.Feature)feature)
            {
                case Connectivity.Feature.CONN_BLOB_INDEX: return b.iIndex;
                case Connectivity.Feature.CONN_CLIPPED_BY_BORDER: return b.yClipped ? 1 : 0;
                case Connectivity.Feature.CONN_COLOR: return b.iColor;
                case Connectivity.Feature.CONN_HOLE_COUNT: return b.children.Count;
                case Connectivity.Feature.CONN_HAS_PARENT: return b.iParent >= 0 ? 1 : 0;
                case Connectivity.Feature.CONN_HAS_SIBLING:
                    foreach (VsBlob o in all.blobs) if (o != b && o.iIndex >= 0 && o.iParent == b.iParent) return 1;
                    return 0;
                case Connectivity.Feature.CONN_NUM_BND_SEGS: return b.iPerimeter;
                default: return VsImages.Px(vsGetConnectivityDoubleFeature(t, feature));
            }
        }

        /// <summary>
        /// The current blob's outer border as moves along pixel edges (right, down, left, up),
        /// clockwise from the top left corner of its first pixel; the count of moves.
        /// </summary>
        public static int vsGetConnectivityBorderChain(VsStConnectivityEnviron* t, int[] chain, double[] start)
        {
            VsBlobs all = Blobs(t);
            if (t->iCurrentBlob < 0) return 0;
            int label = t->iCurrentBlob + 1, w = all.labels.GetLength(0), h = all.labels.GetLength(1);
            Func<int, int, bool> inside = (x, y) => x >= 0 && y >= 0 && x < w && y < h && all.labels[x, y] == label;
            int sx = -1, sy = -1;
            for (int y = 0; y < h && sx < 0; y++)
                for (int x = 0; x < w; x++)
                    if (inside(x, y)) { sx = x; sy = y; break; }
            if (sx < 0) return 0;
            start[0] = sx + all.iX0 - 0.5;
            start[1] = sy + all.iY0 - 0.5;
            int[] dx = { 1, 0, -1, 0 }, dy = { 0, 1, 0, -1 };
            int cx = sx, cy = sy, d = 0, count = 0;
            do
            {
                if (count < chain.Length) chain[count] = d + 1;
                count++;
                cx += dx[d]; cy += dy[d];
                // The pixels ahead on the left and on the right of the direction of travel.
                int lx, ly, rx, ry;
                switch (d)
                {
                    case 0: lx = cx; ly = cy - 1; rx = cx; ry = cy; break;
                    case 1: lx = cx; ly = cy; rx = cx - 1; ry = cy; break;
                    case 2: lx = cx - 1; ly = cy; rx = cx - 1; ry = cy - 1; break;
                    default: lx = cx - 1; ly = cy - 1; rx = cx; ry = cy - 1; break;
                }
                bool l = inside(lx, ly), r = inside(rx, ry);
                if (!r) d = (d + 1) % 4;
                else if (l) d = (d + 3) % 4;
            } while ((cx != sx || cy != sy || d != 0) && count < 4 * w * h + 4);
            if (count < chain.Length) chain[count] = 0;
            return count;
        }

        internal class VsGripMask
        {
            public byte[] mask;
            public int iWidth, iHeight;
        }

        public static int vsCreateClearGrip(void* image, byte[] mask, double x, double y, VsStClearGrip* t)
        {
            VsTools.Init(&t->h, VsTools.ClearGrip, image, null);
            if (!VsImages.IsImage(image)) return -1;
            VsImage* im = (VsImage*)image;
            var m = VsTools.State<VsGripMask>(t);
            m.mask = mask ?? new byte[0];
            m.iWidth = m.mask.Length >= im->iWidth * im->iHeight ? im->iWidth : (int)Math.Sqrt(m.mask.Length);
            m.iHeight = m.iWidth > 0 ? m.mask.Length / m.iWidth : 0;
            t->dMaskX = t->dCenterX = x;
            t->dMaskY = t->dCenterY = y;
            t->iEdgeThreshold = 30;
            return 0;
        }

        /// <summary>
        /// The gripper's footprint (the mask's white pixels, as placed around the position the mask
        /// was made for) moved to the centre and turned by the angle: its area in the image and how
        /// many of its pixels are edges (gradient at least the threshold).
        /// </summary>
        public static int vsClearGrip(VsStClearGrip* t)
        {
            t->h.iResultFlags = 0;
            t->iArea = t->iEdgeCount = 0;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)ClearGrip.ResultFlags.CLEARGRIP_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            var m = VsTools.State<VsGripMask>(t);
            // The centre, the mask's position and the angle come in the camera's coordinates.
            double cx = t->dCenterX, cy = t->dCenterY, mx0 = t->dMaskX, my0 = t->dMaskY;
            VsCal.Point(im, ref cx, ref cy, false);
            VsCal.Point(im, ref mx0, ref my0, false);
            double a = VsCal.Angle(im, t->dAngle, false) * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            int maskPixels = 0;
            bool clipped = false;
            var seen = new HashSet<long>();
            for (int my = 0; my < m.iHeight; my++)
                for (int mx = 0; mx < m.iWidth; mx++)
                {
                    if (m.mask[my * m.iWidth + mx] < 128) continue;
                    maskPixels++;
                    double u = mx - mx0, v = my - my0;
                    int x = VsImages.Px(cx + u * c - v * s), y = VsImages.Px(cy + u * s + v * c);
                    if (!VsImages.Inside(im, x, y)) { clipped = true; continue; }
                    if (!seen.Add((long)y * im->iWidth + x)) continue;
                    t->iArea++;
                    int g = Gray(im, x, y), gx = Gray(im, x + 1, y) - Gray(im, x - 1, y), gy = Gray(im, x, y + 1) - Gray(im, x, y - 1);
                    if (Math.Abs(gx) + Math.Abs(gy) >= t->iEdgeThreshold) t->iEdgeCount++;
                }
            if (maskPixels == 0) { t->h.iResultFlags = (int)ClearGrip.ResultFlags.CLEARGRIP_EMPTY_MASK; return -1; }
            if (t->iArea == 0) { t->h.iResultFlags = (int)ClearGrip.ResultFlags.CLEARGRIP_RECT_OUT_BOUND; return -1; }
            if (clipped) t->h.iResultFlags |= (int)ClearGrip.ResultFlags.CLEARGRIP_RECT_CLIPPED;
            return 0;
        }

        internal class VsBoundaries
        {
            // A line: (x, y, angle, 0); an arc: (x, y, radius, 1) with its angles unused for the region.
            public readonly List<double[]> items = new List<double[]>();
        }

        public static int vsCreateSelfInspectRegion(long inImage, long outImage, VsStSelfInspectRegion* t)
        {
            VsTools.Init(&t->h, VsTools.SelfInspect, (void*)inImage, (void*)outImage);
            t->iEdgeThreshold = 30;
            t->iBlackToWhite = 128;
            t->iWhiteToBlack = 255;
            return VsImages.IsImage((void*)inImage) && VsImages.IsImage((void*)outImage) ? 0 : -1;
        }

        public static int vsResetSelfInspectSequence(VsStSelfInspectRegion* t)
        {
            VsTools.State<VsBoundaries>(t).items.Clear();
            t->iNumBoundaries = 0;
            return 0;
        }

        public static int vsAddSelfInspectBoundary(VsStSelfInspectRegion* t, double[] item)
        {
            VsTools.State<VsBoundaries>(t).items.Add(item);
            t->iNumBoundaries++;
            return 0;
        }

        /// <summary>
        /// The region is the pixels on the same side of every line, and of every arc's circle, as the
        /// middle of the boundaries, eroded. In it, pixels that pass the threshold (or are edges) are
        /// marked, and the output image gets 255 where marked, 0 elsewhere.
        /// </summary>
        public static int vsSelfInspectRegion(VsStSelfInspectRegion* t)
        {
            t->h.iResultFlags = 0;
            if (!VsImages.IsImage(t->h.pImage) || !VsImages.IsImage(t->h.pOutImage)) { t->h.iResultFlags = (int)SelfInspectRegion.ResultFlags.INSPECT_REGION_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage, outIm = (VsImage*)t->h.pOutImage;
            // The boundaries come in the camera's coordinates: each one's point, and its angle or radius, in pixels.
            var items = VsTools.State<VsBoundaries>(t).items.ConvertAll(b =>
            {
                double[] p = (double[])b.Clone();
                VsCal.Point(im, ref p[0], ref p[1], false);
                p[2] = p[3] == 0 ? VsCal.Angle(im, p[2], false) : p[2] * VsCal.Scale(im, false);
                return p;
            });
            if (items.Count == 0) { t->h.iResultFlags = (int)SelfInspectRegion.ResultFlags.INSPECT_REGION_INVALID_INPUT_RECT; return -1; }
            double mx = 0, my = 0;
            foreach (double[] b in items) { mx += b[0]; my += b[1]; }
            mx /= items.Count; my /= items.Count;
            Func<double, double, double[], double> side = (x, y, b) => b[3] == 0
                ? -(x - b[0]) * Math.Sin(b[2] * Math.PI / 180) + (y - b[1]) * Math.Cos(b[2] * Math.PI / 180)
                : Math.Sqrt((x - b[0]) * (x - b[0]) + (y - b[1]) * (y - b[1])) - b[2];
            int w = im->iWidth, h = im->iHeight;
            var inside = new bool[w, h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    inside[x, y] = true;
                    foreach (double[] b in items)
                        if (Math.Sign(side(x, y, b)) != Math.Sign(side(mx, my, b)) && side(mx, my, b) != 0) { inside[x, y] = false; break; }
                }
            // The region is eroded, so the part's own edges along the boundaries aren't marked.
            for (int e = 0; e < t->iNumErosions; e++)
            {
                var next = new bool[w, h];
                for (int y = 1; y < h - 1; y++)
                    for (int x = 1; x < w - 1; x++)
                        next[x, y] = inside[x, y] && inside[x - 1, y] && inside[x + 1, y] && inside[x, y - 1] && inside[x, y + 1];
                inside = next;
            }
            var marks = new bool[w, h];
            int region = 0;
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    if (!inside[x, y]) continue;
                    region++;
                    int v = VsImages.Gray(im, x, y);
                    marks[x, y] = t->yEdgeProcessing != 0
                        ? Math.Abs(Gray(im, x + 1, y) - Gray(im, x - 1, y)) + Math.Abs(Gray(im, x, y + 1) - Gray(im, x, y - 1)) >= t->iEdgeThreshold
                        : v >= t->iBlackToWhite && v <= t->iWhiteToBlack;
                }
            int marked = 0;
            for (int y = 0; y < h && y < outIm->iHeight; y++)
                for (int x = 0; x < w && x < outIm->iWidth; x++)
                {
                    if (marks[x, y]) marked++;
                    VsImages.Write(outIm, x, y, marks[x, y] ? (outIm->iBytesPerPixel == 4 ? 0xFFFFFF : 255) : 0);
                }
            t->iRegionPixels = region;
            t->iMarkedPixels = marked;
            return 0;
        }

        /// <summary>
        /// Finds the target's squares (dark or light blobs, of at least the minimum area) in the rect,
        /// numbers their centres on the grid they form, and calibrates the image from the grid:
        /// neighbouring centres are dSpacing mm apart.
        /// </summary>
        public static int vsSquaresCalibrate(void* image, VsNRect r, int threshold, bool dark, int minArea, double spacing, bool draw,
            out int found, out int used, out double rms, out double max)
        {
            found = used = 0;
            rms = max = 0;
            if (!VsImages.IsImage(image)) return (int)TargetCalibrate.ResultFlags.TCALIB_INVALID_CAM_IMAGE;
            if (spacing <= 0) return (int)TargetCalibrate.ResultFlags.TCALIB_INVALID_PARAMETER;
            VsImage* im = (VsImage*)image;
            r = r.Pixels(image);
            if (threshold < 0)
            {
                var hist = new int[256];
                VsTools.ForEachPixel(im, r, (x, y) => hist[VsImages.Gray(im, x, y)]++);
                threshold = Otsu(hist, 0, 255);
            }
            bool clipped, discarded;
            VsBlobs b = Label(im, r, (x, y) => VsImages.Gray(im, x, y) < threshold == dark, Math.Max(1, minArea), 0, out clipped, out discarded);
            var centres = new List<PointF>();
            foreach (VsBlob x in b.blobs)
                if (x.iIndex >= 0 && x.iParent < 0 && !x.yClipped) centres.Add(new PointF((float)(x.dSumX / x.iArea), (float)(x.dSumY / x.iArea)));
            found = centres.Count;
            if (found < 3) return (int)TargetCalibrate.ResultFlags.TCALIB_LOC_SQUARES_FAILED;
            // The grid's step: from the first centre to its nearest neighbour, and the perpendicular.
            PointF o = centres[0];
            double best = double.MaxValue, ux = 0, uy = 0;
            foreach (PointF p in centres)
            {
                double d = Math.Sqrt((p.X - o.X) * (p.X - o.X) + (p.Y - o.Y) * (p.Y - o.Y));
                if (d > 0 && d < best) { best = d; ux = p.X - o.X; uy = p.Y - o.Y; }
            }
            double vx = -uy, vy = ux, len2 = best * best;
            var pix = new double[found, 2];
            var mm = new double[found, 2];
            foreach (PointF p in centres)
            {
                double i = ((p.X - o.X) * ux + (p.Y - o.Y) * uy) / len2, j = ((p.X - o.X) * vx + (p.Y - o.Y) * vy) / len2;
                if (Math.Abs(i - Math.Round(i)) > 0.25 || Math.Abs(j - Math.Round(j)) > 0.25) continue;
                pix[used, 0] = p.X; pix[used, 1] = p.Y;
                mm[used, 0] = Math.Round(i) * spacing; mm[used, 1] = Math.Round(j) * spacing;
                used++;
                if (draw) VsGraphics.Add(null, image, Color.Red, false, p);
            }
            if (used < 3 || vsCalibrate(image, pix, mm, used, out rms) != 0) return (int)TargetCalibrate.ResultFlags.TCALIB_CONNECTIVITY_FAILED;
            max = im->info.dMaxErrorMM;
            return 0;
        }
    }
}
