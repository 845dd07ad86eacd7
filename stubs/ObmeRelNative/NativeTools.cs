// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// What all tool structures share: which tool a structure is, the enum of its result flags, the
// state a tool keeps between calls, and the pixels of a rotated rect.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    /// <summary>
    /// A tool rect: centre, angle in degrees (clockwise on screen), width and height, in the
    /// camera's coordinates (mm once it is calibrated); Pixels gives it in the image's pixels.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct VsNRect
    {
        public double dX, dY, dAngle, dWidth, dHeight;

        public static VsNRect From(vbVsToolRect r)
        {
            var n = new VsNRect { dAngle = r.dAngle, dWidth = r.dWidth, dHeight = r.dHeight };
            if (r.dCenter != null) { n.dX = r.dCenter[0]; n.dY = r.dCenter[1]; }
            return n;
        }

        public void To(ref vbVsToolRect r)
        {
            if (r.dCenter == null) r.dCenter = new double[2];
            r.dCenter[0] = dX; r.dCenter[1] = dY; r.dAngle = dAngle; r.dWidth = dWidth; r.dHeight = dHeight;
        }

        /// <summary>The rect in the image's pixels, from the camera's coordinates through its calibration.</summary>
        public unsafe VsNRect Pixels(void* image)
        {
            if (!VsImages.IsImage(image)) return this;
            var r = new VsNRect
            {
                dX = dX, dY = dY, dAngle = VsCal.Angle(image, dAngle, false),
                dWidth = VsCal.Length(image, dWidth, dAngle, false), dHeight = VsCal.Length(image, dHeight, dAngle + 90, false)
            };
            VsCal.Point(image, ref r.dX, ref r.dY, false);
            return r;
        }

        /// <summary>The image point at (u, v) in the rect's own frame, whose origin is its centre.</summary>
        public void ToImage(double u, double v, out double x, out double y)
        {
            double a = dAngle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            x = dX + u * c - v * s;
            y = dY + u * s + v * c;
        }

        public void ToRect(double x, double y, out double u, out double v)
        {
            double a = dAngle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            u = (x - dX) * c + (y - dY) * s;
            v = -(x - dX) * s + (y - dY) * c;
        }
    }

    /// <summary>
    /// The image's calibration: tools take and give camera coordinates (mm once the camera is
    /// calibrated, else pixels) and work in pixels. toMM goes from pixels to mm, else back.
    /// </summary>
    internal static unsafe class VsCal
    {
        static double* Matrix(void* image, bool toMM)
        {
            return toMM ? ((VsImage*)image)->info.dPixelToMM : ((VsImage*)image)->info.dMMToPixel;
        }

        public static void Point(void* image, ref double x, ref double y, bool toMM)
        {
            Module1.Transform(Matrix(image, toMM), x, y, out x, out y);
        }

        // The direction (degrees) through the matrix: the angle it turns to, keeping its turns, and its scale.
        static double Direction(void* image, ref double angle, bool toMM)
        {
            double* m = Matrix(image, toMM);
            double a = angle * Math.PI / 180, x = Math.Cos(a), y = Math.Sin(a), tx = m[0] * x + m[1] * y, ty = m[3] * x + m[4] * y;
            double d = Math.Atan2(ty, tx) * 180 / Math.PI - angle;
            angle += d - 360 * Math.Round(d / 360);
            return Math.Sqrt(tx * tx + ty * ty);
        }

        public static double Angle(void* image, double angle, bool toMM)
        {
            Direction(image, ref angle, toMM);
            return angle;
        }

        /// <summary>A length along the direction at the angle.</summary>
        public static double Length(void* image, double length, double angle, bool toMM)
        {
            return length * Direction(image, ref angle, toMM);
        }

        /// <summary>The mean scale, for lengths without a direction (radii, perimeters); squared for areas.</summary>
        public static double Scale(void* image, bool toMM)
        {
            double* m = Matrix(image, toMM);
            return Math.Sqrt(Math.Abs(m[0] * m[4] - m[1] * m[3]));
        }
    }

    internal static unsafe class VsTools
    {
        public const int PixelCounter = 1, PixCntRot = 2, Histogram = 3, Projection = 4, Threshold = 5, Copy = 6,
            Convolve = 7, GMorph = 8, BMorph = 9, Arithmetic = 10, Transform = 11, Boxcar = 12, AutoGainOffset = 13,
            EdgeFilter = 14, EdgeLocator = 15, LineFitter = 16, ArcFitter = 17, Connectivity = 18, ClearGrip = 19,
            SelfInspect = 20, FTemplate = 21, Finder = 22, CTemplate1D = 23, CTemplate2D = 24, Correlate = 25;

        static readonly Dictionary<int, Type> flags = new Dictionary<int, Type>
        {
            { PixelCounter, typeof(ObmeRel.CountPixels.ResultFlags) }, { PixCntRot, typeof(CountRotPixels.ResultFlags) },
            { Histogram, typeof(ObmeRel.Histogram.ResultFlags) }, { Projection, typeof(ObmeRel.Projection.ResultFlags) },
            { Threshold, typeof(ObmeRel.Threshold.ResultFlags) }, { Copy, typeof(ObmeRel.Copy.ResultFlags) },
            { Convolve, typeof(ObmeRel.Convolve.ResultFlags) }, { GMorph, typeof(ObmeRel.GMorph.ResultFlags) },
            { BMorph, typeof(ObmeRel.BMorph.ResultFlags) }, { Arithmetic, typeof(ObmeRel.Arithmetic.ResultFlags) },
            { Transform, typeof(ObmeRel.Transform.ResultFlags) }, { Boxcar, typeof(ObmeRel.Boxcar.ResultFlags) },
            { AutoGainOffset, typeof(ObmeRel.AutoGainOffset.ResultFlags) }, { EdgeFilter, typeof(ObmeRel.EdgeFilter.ResultFlags) },
            { EdgeLocator, typeof(ObmeRel.EdgeLocator.ResultFlags) }, { LineFitter, typeof(ObmeRel.LineFitter.ResultFlags) },
            { ArcFitter, typeof(ObmeRel.ArcFitter.ResultFlags) }, { Connectivity, typeof(ObmeRel.Connectivity.ResultFlags) },
            { ClearGrip, typeof(ObmeRel.ClearGrip.ResultFlags) }, { SelfInspect, typeof(SelfInspectRegion.ResultFlags) },
            { FTemplate, typeof(ObmeRel.FTemplate.ResultFlags) }, { Finder, typeof(ObmeRel.Finder.ResultFlags) },
            { CTemplate1D, typeof(ObmeRel.CTemplate1D.ResultFlags) }, { CTemplate2D, typeof(ObmeRel.CTemplate2D.ResultFlags) },
            { Correlate, typeof(Correlate2D.ResultFlags) },
        };

        public static Type FlagsType(int tool)
        {
            Type t;
            return flags.TryGetValue(tool, out t) ? t : null;
        }

        // The managed state a tool keeps between calls (blobs, templates, edge lists), by structure.
        static readonly Dictionary<IntPtr, object> states = new Dictionary<IntPtr, object>();

        public static T State<T>(void* tool) where T : class, new()
        {
            lock (states)
            {
                object o;
                if (!states.TryGetValue((IntPtr)tool, out o) || !(o is T)) states[(IntPtr)tool] = o = new T();
                return (T)o;
            }
        }

        public static void Release(VsStHeader* tool)
        {
            if (tool->iTool == EdgeLocator) Module1.FreeEdgeLocator((VsStEdgeLocator*)tool);
            if (tool->iTool == FTemplate) Module1.FreeFTemplate((VsStFTemplate*)tool);
            lock (states) states.Remove((IntPtr)tool);
        }

        /// <summary>Starts a tool structure: its kind and image, and no flags.</summary>
        public static void Init(VsStHeader* h, int tool, void* image, void* outImage)
        {
            h->iTool = tool;
            h->iResultFlags = 0;
            h->pImage = image;
            h->pOutImage = outImage;
        }

        /// <summary>
        /// Calls visit(x, y) for each pixel of the image inside the rect. Returns 0 when the rect lies
        /// in the image, 1 when it was clipped, 2 when no pixel of it is in the image.
        /// </summary>
        public static int ForEachPixel(VsImage* im, VsNRect r, Action<int, int> visit)
        {
            var corners = VsGraphics.Corners(r.dX, r.dY, r.dWidth, r.dHeight, r.dAngle);
            double x0 = double.MaxValue, y0 = double.MaxValue, x1 = double.MinValue, y1 = double.MinValue;
            foreach (var p in corners)
            {
                x0 = Math.Min(x0, p.X); y0 = Math.Min(y0, p.Y); x1 = Math.Max(x1, p.X); y1 = Math.Max(y1, p.Y);
            }
            bool clipped = false, any = false;
            for (int y = (int)Math.Floor(y0); y <= (int)Math.Ceiling(y1); y++)
                for (int x = (int)Math.Floor(x0); x <= (int)Math.Ceiling(x1); x++)
                {
                    double u, v;
                    r.ToRect(x, y, out u, out v);
                    if (u < -r.dWidth / 2 || u >= r.dWidth / 2 || v < -r.dHeight / 2 || v >= r.dHeight / 2) continue;
                    if (!VsImages.Inside(im, x, y)) { clipped = true; continue; }
                    any = true;
                    visit(x, y);
                }
            return !any ? 2 : clipped ? 1 : 0;
        }
    }
}
