// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The edge tools: the edge locator (a gray profile along a path and its edges), the line fitter
// (edge scans across a rect and a least-squares line) and the arc fitter (radial scans and a
// least-squares circle).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsStEdgeLocator
    {
        public VsStHeader h;
        public double dStartX, dStartY, dLength, dAngle;
        public int lDesiredAlg, lDesiredGrads, yPerspectiveAngle, yStraightenNeighborhoods, eDisplayMode, yDrawOnly;
        public short sThresh, sBitPlane, sDesiredEdgeNum, sGradDiffWidth, sWideRead;
        public int iMaxNumPixels, iMaxNumEdges;
        public int iNumPixVals, iNumEdges;
        public short* psPixVals;
        public float* pfEdgeLocs;
        public double* pdEdgeCoords;
        public short* psEdgeMags;
        public double dActualAngle;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStLineFitter
    {
        public VsStHeader h;
        public VsNRect tToolRect;
        public int sUseWhichEdges, sMaxEdgePoints, lDesiredAlg, sGradDiffWidth, sThresh, eDisplayMode, yDrawOnly,
            yDrawFittedLineOnly, sMaxIterations, sBiasFilter, eDrawEdgePoints, iMinPercentEdges;
        public double dSigmaFilter, dMinFilterDist, dAllowedAngularRange;
        public double dFoundX, dFoundY, dFoundAngle, dRMS;
        public int sNumEdgesFound, sNumEdgesUsed;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct VsStArcFitter
    {
        public VsStHeader h;
        public double dNominalX, dNominalY, dNominalRadius, dSearchRadiusRange, dSearchMinAngle, dSearchMaxAngle;
        public int sFindWhat, sUseWhichEdges, lDesiredAlg, eDrawEdgePoints, sGradDiffWidth, sThresh, yBrightCircle,
            sMaxEdgePoints, eDisplayMode, yDrawOnly, yDrawFittedArc, sMaxIterations;
        public double dSigmaFilter, dMinFilterDist;
        public double dFoundRadius, dFoundX, dFoundY, dRMS;
        public int sNumEdgesFound, sNumEdgesUsed;
    }

    internal static unsafe partial class Module1
    {
        internal struct Edge
        {
            public double dPos;   // along the path, in pixels from its start
            public int iMag;      // the gradient there: positive from dark to light
        }

        /// <summary>The gray profile along a path, each value the mean across `width` pixels.</summary>
        static double[] Profile(VsImage* im, double x0, double y0, double angle, int n, int width, out bool clippedStart, out bool clippedEnd)
        {
            double a = angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            var p = new double[n];
            clippedStart = clippedEnd = false;
            for (int i = 0; i < n; i++)
            {
                double sum = 0;
                int w = Math.Max(1, width);
                for (int k = 0; k < w; k++)
                {
                    double off = k - (w - 1) / 2.0, x = x0 + i * c - off * s, y = y0 + i * s + off * c;
                    if (x < 0 || y < 0 || x > im->iWidth - 1 || y > im->iHeight - 1) { if (i == 0) clippedStart = true; if (i == n - 1) clippedEnd = true; }
                    sum += VsImages.Sample(im, x, y);
                }
                p[i] = sum / w;
            }
            return p;
        }

        /// <summary>
        /// The edges of a profile: the peaks of its gradient (over +-width) whose size reaches the
        /// threshold, of the wanted polarity (1 all, 2 dark to light, 3 light to dark), placed at
        /// the sub-pixel top of the peak.
        /// </summary>
        static List<Edge> Edges(double[] p, int width, int threshold, int polarity)
        {
            int w = Math.Max(1, width), n = p.Length;
            var g = new double[n];
            for (int i = 0; i < n; i++) g[i] = p[Math.Min(n - 1, i + w)] - p[Math.Max(0, i - w)];
            var edges = new List<Edge>();
            for (int i = 1; i < n - 1; i++)
            {
                double m = Math.Abs(g[i]);
                if (m < Math.Max(1, threshold) || m < Math.Abs(g[i - 1]) || m <= Math.Abs(g[i + 1])) continue;
                if (polarity == 2 && g[i] <= 0 || polarity == 3 && g[i] >= 0) continue;
                double l = Math.Abs(g[i - 1]), r = Math.Abs(g[i + 1]), d = l - 2 * m + r;
                edges.Add(new Edge { dPos = i + (d != 0 ? 0.5 * (l - r) / d : 0), iMag = VsImages.Px(g[i]) });
            }
            return edges;
        }

        public static int vsCreateEdgeLocator(long image, int maxPixels, int maxEdges, VsStEdgeLocator* t)
        {
            VsTools.Init(&t->h, VsTools.EdgeLocator, (void*)image, null);
            t->iMaxNumPixels = maxPixels;
            t->iMaxNumEdges = maxEdges;
            t->psPixVals = (short*)VsImages.Alloc(Math.Max(1, maxPixels) * 2L);
            t->pfEdgeLocs = (float*)VsImages.Alloc(Math.Max(1, maxEdges) * 4L);
            t->pdEdgeCoords = (double*)VsImages.Alloc(Math.Max(1, maxEdges) * 16L);
            t->psEdgeMags = (short*)VsImages.Alloc(Math.Max(1, maxEdges) * 2L);
            t->lDesiredAlg = (int)EdgeLocator.DesiredAlg.EDGE_SUBPIX;
            t->lDesiredGrads = (int)EdgeLocator.DesiredGrads.EDGE_ALLGRADS;
            t->sThresh = 20;
            t->sGradDiffWidth = 1;
            t->sWideRead = 1;
            t->sBitPlane = 7;
            return VsImages.IsImage((void*)image) ? 0 : -1;
        }

        internal static void FreeEdgeLocator(VsStEdgeLocator* t)
        {
            free(t->psPixVals); free(t->pfEdgeLocs); free(t->pdEdgeCoords); free(t->psEdgeMags);
            t->psPixVals = null; t->pfEdgeLocs = null; t->pdEdgeCoords = null; t->psEdgeMags = null;
        }

        public static int vsLocateEdges(VsStEdgeLocator* t)
        {
            t->h.iResultFlags = 0;
            t->iNumPixVals = t->iNumEdges = 0;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)EdgeLocator.ResultFlags.EDGE_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            // The path comes in the camera's coordinates; it is read in pixels.
            double sx = t->dStartX, sy = t->dStartY, angle = VsCal.Angle(im, t->dAngle, false), length = VsCal.Length(im, t->dLength, t->dAngle, false);
            VsCal.Point(im, ref sx, ref sy, false);
            double a = angle * Math.PI / 180, k = length > 0 ? t->dLength / length : 1;
            double ex = sx + length * Math.Cos(a), ey = sy + length * Math.Sin(a);
            if (!VsImages.Inside(im, (int)sx, (int)sy) && !VsImages.Inside(im, (int)ex, (int)ey))
            {
                t->h.iResultFlags = (int)EdgeLocator.ResultFlags.EDGE_PATHOUTSIDERECT;
                return -1;
            }
            int n = VsImages.Px(length) + 1, flags = 0;
            if (n > t->iMaxNumPixels) { n = t->iMaxNumPixels; flags |= (int)EdgeLocator.ResultFlags.EDGE_PIXVALOVERFLOW; }
            if (n < 3) { t->h.iResultFlags = (int)EdgeLocator.ResultFlags.EDGE_CLIPPED_TOO_SHORT; return -1; }
            bool cs, ce;
            double[] p = Profile(im, sx, sy, angle, n, t->sWideRead, out cs, out ce);
            if (cs) flags |= (int)EdgeLocator.ResultFlags.EDGE_STARTCLIPPED;
            if (ce) flags |= (int)EdgeLocator.ResultFlags.EDGE_ENDCLIPPED;
            for (int i = 0; i < n; i++) t->psPixVals[i] = (short)Math.Round(p[i]);
            t->iNumPixVals = n;
            List<Edge> edges;
            if (t->lDesiredAlg == (int)EdgeLocator.DesiredAlg.EDGE_BINARY || t->lDesiredAlg == (int)EdgeLocator.DesiredAlg.EDGE_GRAYTHRESH)
            {
                edges = new List<Edge>();
                for (int i = 1; i < n; i++)
                {
                    bool up = p[i - 1] < t->sThresh && p[i] >= t->sThresh, down = p[i - 1] >= t->sThresh && p[i] < t->sThresh;
                    if (!up && !down || t->lDesiredGrads == 2 && !up || t->lDesiredGrads == 3 && !down) continue;
                    double f = t->lDesiredAlg == 2 ? (t->sThresh - p[i - 1]) / (p[i] - p[i - 1]) : 1;
                    edges.Add(new Edge { dPos = i - 1 + f, iMag = VsImages.Px(p[i] - p[i - 1]) });
                }
            }
            else edges = Edges(p, t->sGradDiffWidth, t->sThresh, t->lDesiredGrads);
            if (t->lDesiredAlg != (int)EdgeLocator.DesiredAlg.EDGE_SUBPIX && t->lDesiredAlg != (int)EdgeLocator.DesiredAlg.EDGE_HIGH_PRECISION_SUBPIX && t->lDesiredAlg != (int)EdgeLocator.DesiredAlg.EDGE_GRAYTHRESH)
                for (int i = 0; i < edges.Count; i++) edges[i] = new Edge { dPos = Math.Round(edges[i].dPos), iMag = edges[i].iMag };
            if (edges.Count > t->iMaxNumEdges) { flags |= (int)EdgeLocator.ResultFlags.EDGE_RESULTOVERFLOW; edges.RemoveRange(t->iMaxNumEdges, edges.Count - t->iMaxNumEdges); }
            VsGraphics.Erase(t);
            for (int i = 0; i < edges.Count; i++)
            {
                double x = sx + edges[i].dPos * Math.Cos(a), y = sy + edges[i].dPos * Math.Sin(a);
                if (t->eDisplayMode != 0) VsGraphics.Add(t, im, Color.Red, false, new PointF((float)x, (float)y));
                VsCal.Point(im, ref x, ref y, true);
                t->pfEdgeLocs[i] = (float)(edges[i].dPos * k);
                t->pdEdgeCoords[2 * i] = x;
                t->pdEdgeCoords[2 * i + 1] = y;
                t->psEdgeMags[i] = (short)edges[i].iMag;
            }
            if (t->eDisplayMode != 0) VsGraphics.Add(t, im, Color.Lime, false, new PointF((float)sx, (float)sy), new PointF((float)ex, (float)ey));
            t->iNumEdges = edges.Count;
            t->dActualAngle = t->dAngle;
            t->h.iResultFlags = flags;
            return 0;
        }

        /// <summary>Fits a line through the points (least squares, perpendicular distances): a point on it and its angle.</summary>
        static double FitLine(List<PointF> pts, out double cx, out double cy, out double angle)
        {
            double mx = 0, my = 0;
            foreach (var q in pts) { mx += q.X; my += q.Y; }
            cx = mx /= pts.Count; cy = my /= pts.Count;
            double sxx = 0, syy = 0, sxy = 0;
            foreach (var q in pts) { sxx += (q.X - mx) * (q.X - mx); syy += (q.Y - my) * (q.Y - my); sxy += (q.X - mx) * (q.Y - my); }
            angle = 0.5 * Math.Atan2(2 * sxy, sxx - syy);
            double s = Math.Sin(angle), c = Math.Cos(angle), sum = 0;
            foreach (var q in pts) { double d = -(q.X - mx) * s + (q.Y - my) * c; sum += d * d; }
            angle *= 180 / Math.PI;
            return Math.Sqrt(sum / pts.Count);
        }

        /// <summary>Keeps the points within dSigma RMS (at least dMinDist) of the fit, dist giving each one's distance.</summary>
        static List<PointF> Trim(List<PointF> pts, Func<PointF, double> dist, double rms, double sigma, double minDist)
        {
            double limit = Math.Max(sigma > 0 ? sigma * rms : double.MaxValue, minDist);
            return pts.FindAll(q => dist(q) <= limit);
        }

        public static int vsCreateLineFitter(void* image, VsStLineFitter* t)
        {
            VsTools.Init(&t->h, VsTools.LineFitter, image, null);
            t->sMaxEdgePoints = 20;
            t->sUseWhichEdges = (int)LineFitter.UseWhichEdges.FITLINE_MAX_GRADIENTS;
            t->sThresh = 20;
            t->sGradDiffWidth = 1;
            t->sMaxIterations = 2;
            t->dSigmaFilter = 2;
            t->dMinFilterDist = 1;
            t->iMinPercentEdges = 20;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>
        /// Scans across the rect (along its height) at sMaxEdgePoints places along its width, takes
        /// one edge from each scan, and fits a line through them, dropping outliers on each pass.
        /// </summary>
        public static int vsFitLine(VsStLineFitter* t)
        {
            t->h.iResultFlags = 0;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)LineFitter.ResultFlags.FITLINE_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            VsNRect r = t->tToolRect.Pixels(im);
            if (r.dHeight < 3) { t->h.iResultFlags = (int)LineFitter.ResultFlags.FITLINE_WIDTH_TOO_SMALL; return -1; }
            int scans = Math.Max(2, t->sMaxEdgePoints), flags = 0;
            var pts = new List<PointF>();
            VsGraphics.Erase(t);
            if (t->eDisplayMode != 0) VsGraphics.Add(t, im, Color.Lime, true, VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle));
            int polarity = t->sBiasFilter == 1 ? 2 : t->sBiasFilter == 2 ? 3 : 1;
            for (int k = 0; k < scans; k++)
            {
                double u = -r.dWidth / 2 + r.dWidth * (k + 0.5) / scans, x0, y0;
                r.ToImage(u, -r.dHeight / 2, out x0, out y0);
                bool cs, ce;
                int n = VsImages.Px(r.dHeight);
                double[] p = Profile(im, x0, y0, r.dAngle + 90, n, 1, out cs, out ce);
                if (cs || ce) flags |= (int)LineFitter.ResultFlags.FITLINE_RECT_CLIPPED;
                List<Edge> e = Edges(p, t->sGradDiffWidth, t->sThresh, polarity);
                if (e.Count == 0) continue;
                Edge pick = e[0];
                foreach (Edge c in e)
                {
                    switch (t->sUseWhichEdges)
                    {
                        case 0: if (c.iMag < pick.iMag) pick = c; break;                                        // darkest-going
                        case 2: if (c.iMag > pick.iMag) pick = c; break;                                        // lightest-going
                        case 1: if (Math.Abs(c.dPos - n / 2.0) < Math.Abs(pick.dPos - n / 2.0)) pick = c; break; // nearest the middle
                        default: if (Math.Abs(c.iMag) > Math.Abs(pick.iMag)) pick = c; break;                   // strongest
                    }
                }
                double ex, ey;
                r.ToImage(u, -r.dHeight / 2 + pick.dPos, out ex, out ey);
                pts.Add(new PointF((float)ex, (float)ey));
            }
            t->sNumEdgesFound = (short)pts.Count;
            if (pts.Count < 2 || pts.Count * 100 < t->iMinPercentEdges * scans)
            {
                t->h.iResultFlags = flags | (int)LineFitter.ResultFlags.FITLINE_TOO_FEW_POINTS_FOR_FIT;
                t->sNumEdgesUsed = 0;
                return -1;
            }
            double cx, cy, ang, rms = FitLine(pts, out cx, out cy, out ang);
            for (int it = 0; it < t->sMaxIterations; it++)
            {
                double s = Math.Sin(ang * Math.PI / 180), c = Math.Cos(ang * Math.PI / 180), mx = cx, my = cy;
                var kept = Trim(pts, q => Math.Abs(-(q.X - mx) * s + (q.Y - my) * c), rms, t->dSigmaFilter, t->dMinFilterDist);
                if (kept.Count == pts.Count || kept.Count < 2) break;
                pts = kept;
                rms = FitLine(pts, out cx, out cy, out ang);
            }
            // The angle nearest the rect's, and the point of the line nearest the rect's centre.
            while (ang - r.dAngle > 90) ang -= 180;
            while (ang - r.dAngle < -90) ang += 180;
            double sa = Math.Sin(ang * Math.PI / 180), ca = Math.Cos(ang * Math.PI / 180), along = (r.dX - cx) * ca + (r.dY - cy) * sa;
            double fx = cx + along * ca, fy = cy + along * sa;
            t->sNumEdgesUsed = pts.Count;
            t->h.iResultFlags = flags;
            if (t->eDisplayMode != 0)
                VsGraphics.Add(t, im, Color.Red, false, new PointF((float)(fx - ca * r.dWidth / 2), (float)(fy - sa * r.dWidth / 2)),
                    new PointF((float)(fx + ca * r.dWidth / 2), (float)(fy + sa * r.dWidth / 2)));
            VsCal.Point(im, ref fx, ref fy, true);
            t->dFoundX = fx;
            t->dFoundY = fy;
            t->dFoundAngle = VsCal.Angle(im, ang, true);
            t->dRMS = rms * VsCal.Scale(im, true);
            return 0;
        }

        /// <summary>Least-squares circle (algebraic fit) through the points; false when they fit none.</summary>
        static bool FitCircle(List<PointF> pts, out double cx, out double cy, out double radius)
        {
            var from = new double[pts.Count, 2];
            var to = new double[pts.Count, 2];
            for (int i = 0; i < pts.Count; i++)
            {
                from[i, 0] = pts[i].X; from[i, 1] = pts[i].Y;
                to[i, 0] = pts[i].X * (double)pts[i].X + pts[i].Y * (double)pts[i].Y;
            }
            double[] a, unused;
            cx = cy = radius = 0;
            if (!Fit(from, to, pts.Count, out a, out unused)) return false;
            cx = a[0] / 2; cy = a[1] / 2;
            double r2 = a[2] + cx * cx + cy * cy;
            if (r2 <= 0) return false;
            radius = Math.Sqrt(r2);
            return true;
        }

        public static int vsCreateArcFitter(void* image, VsStArcFitter* t)
        {
            VsTools.Init(&t->h, VsTools.ArcFitter, image, null);
            t->sMaxEdgePoints = 36;
            t->dSearchMaxAngle = 360;
            t->sThresh = 20;
            t->sGradDiffWidth = 1;
            t->sMaxIterations = 2;
            t->dSigmaFilter = 2;
            t->dMinFilterDist = 1;
            t->sFindWhat = (int)ArcFitter.FindWhat.FITARC_FIND_BOTH;
            return VsImages.IsImage(image) ? 0 : -1;
        }

        /// <summary>
        /// Scans outward across the nominal arc at sMaxEdgePoints angles between the search angles,
        /// takes one edge from each (middle, inner, outer or strongest) and fits a circle.
        /// </summary>
        public static int vsFitArc(VsStArcFitter* t)
        {
            t->h.iResultFlags = 0;
            if (!VsImages.IsImage(t->h.pImage)) { t->h.iResultFlags = (int)ArcFitter.ResultFlags.FITARC_INVALID_CAM_IMAGE; return -1; }
            VsImage* im = (VsImage*)t->h.pImage;
            // The nominal circle and search angles come in the camera's coordinates; it is searched in pixels.
            double k = VsCal.Scale(im, false), nx = t->dNominalX, ny = t->dNominalY, range = t->dSearchRadiusRange * k;
            double minAngle = VsCal.Angle(im, t->dSearchMinAngle, false), span = VsCal.Angle(im, t->dSearchMaxAngle, false) - minAngle;
            VsCal.Point(im, ref nx, ref ny, false);
            double r0 = Math.Max(0, t->dNominalRadius * k - range / 2);
            int n = Math.Max(3, VsImages.Px(range)), scans = Math.Max(3, t->sMaxEdgePoints);
            int polarity = t->yBrightCircle != 0 ? 3 : 2;
            if (span <= 0) span += 360;
            var pts = new List<PointF>();
            for (int j = 0; j < scans; j++)
            {
                double ang = minAngle + span * (j + 0.5) / scans, a = ang * Math.PI / 180;
                bool cs, ce;
                double[] p = Profile(im, nx + r0 * Math.Cos(a), ny + r0 * Math.Sin(a), ang, n, 1, out cs, out ce);
                List<Edge> e = Edges(p, t->sGradDiffWidth, t->sThresh, polarity);
                if (e.Count == 0) continue;
                Edge pick = e[0];
                foreach (Edge c in e)
                {
                    switch (t->sUseWhichEdges)
                    {
                        case 1: if (c.dPos < pick.dPos) pick = c; break;                                        // inner
                        case 2: if (c.dPos > pick.dPos) pick = c; break;                                        // outer
                        case 3: if (Math.Abs(c.iMag) > Math.Abs(pick.iMag)) pick = c; break;                    // strongest
                        default: if (Math.Abs(c.dPos - n / 2.0) < Math.Abs(pick.dPos - n / 2.0)) pick = c; break; // middle
                    }
                }
                double rr = r0 + pick.dPos;
                pts.Add(new PointF((float)(nx + rr * Math.Cos(a)), (float)(ny + rr * Math.Sin(a))));
            }
            t->sNumEdgesFound = (short)pts.Count;
            double cx, cy, rad;
            if (pts.Count < 3 || !FitCircle(pts, out cx, out cy, out rad))
            {
                t->h.iResultFlags = (int)ArcFitter.ResultFlags.FITARC_TOO_FEW_POINTS_FOR_FIT;
                t->sNumEdgesUsed = 0;
                return -1;
            }
            Func<double> rmsOf = () => { double s = 0; foreach (var q in pts) s += Math.Pow(Math.Sqrt((q.X - cx) * (q.X - cx) + (q.Y - cy) * (q.Y - cy)) - rad, 2); return Math.Sqrt(s / pts.Count); };
            double rms = rmsOf();
            for (int it = 0; it < t->sMaxIterations; it++)
            {
                double mx = cx, my = cy, mr = rad;
                var kept = Trim(pts, q => Math.Abs(Math.Sqrt((q.X - mx) * (q.X - mx) + (q.Y - my) * (q.Y - my)) - mr), rms, t->dSigmaFilter, t->dMinFilterDist);
                if (kept.Count == pts.Count || kept.Count < 3) break;
                pts = kept;
                if (!FitCircle(pts, out cx, out cy, out rad)) break;
                rms = rmsOf();
            }
            if (t->sFindWhat == (int)ArcFitter.FindWhat.FITARC_FIND_RADIUS)
            {
                cx = nx; cy = ny;
                double s = 0;
                foreach (var q in pts) s += Math.Sqrt((q.X - cx) * (q.X - cx) + (q.Y - cy) * (q.Y - cy));
                rad = s / pts.Count;
                rms = rmsOf();
            }
            t->sNumEdgesUsed = pts.Count;
            VsGraphics.Erase(t);
            if (t->eDisplayMode != 0)
            {
                var circle = new PointF[36];
                for (int i = 0; i < 36; i++) circle[i] = new PointF((float)(cx + rad * Math.Cos(i * Math.PI / 18)), (float)(cy + rad * Math.Sin(i * Math.PI / 18)));
                VsGraphics.Add(t, im, Color.Red, true, circle);
                VsGraphics.Add(t, im, Color.Red, false, new PointF((float)cx, (float)cy));
            }
            VsCal.Point(im, ref cx, ref cy, true);
            t->dFoundX = cx; t->dFoundY = cy; t->dFoundRadius = rad / k; t->dRMS = rms / k;
            return 0;
        }
    }
}
