// Stand-in for the vision library's native core, which can't be had here (see NativeImage.cs).
// The display: the image shown in the window the program connects (a control's handle), with the
// graphics that the tools draw on it, scaled to the control's size; after each paint the window that
// holds it paints too, where the program draws the tool handles.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObmeRel
{
    [StructLayout(LayoutKind.Sequential)]
    internal struct CDisplayWndBase
    {
        public int iId;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct CDisplayWnd
    {
        public CDisplayWndBase tBase;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct CMsgWnd
    {
        public int iId;
    }

    /// <summary>The graphics a tool drew on an image, drawn over it until the tool erases them.</summary>
    internal static unsafe class VsGraphics
    {
        internal class Item
        {
            public IntPtr tool, image;
            public Color color;
            public PointF[] points;   // a polyline; one point draws a cross
            public bool closed;
        }

        static readonly List<Item> items = new List<Item>();

        public static void Add(void* tool, void* image, Color color, bool closed, params PointF[] points)
        {
            lock (items) items.Add(new Item { tool = (IntPtr)tool, image = (IntPtr)image, color = color, closed = closed, points = points });
        }

        /// <summary>The corners of a rect given by its centre, size and angle (degrees).</summary>
        public static PointF[] Corners(double cx, double cy, double w, double h, double angle)
        {
            double a = angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            var pts = new PointF[4];
            double[,] d = { { -w / 2, -h / 2 }, { w / 2, -h / 2 }, { w / 2, h / 2 }, { -w / 2, h / 2 } };
            for (int i = 0; i < 4; i++)
                pts[i] = new PointF((float)(cx + d[i, 0] * c - d[i, 1] * s), (float)(cy + d[i, 0] * s + d[i, 1] * c));
            return pts;
        }

        public static void Erase(void* tool)
        {
            lock (items) items.RemoveAll(i => i.tool == (IntPtr)tool);
        }

        public static void Draw(Graphics g, IntPtr image, float scaleX, float scaleY)
        {
            lock (items)
                foreach (Item i in items)
                {
                    if (i.image != image) continue;
                    var pts = Array.ConvertAll(i.points, p => new PointF((p.X + 0.5f) * scaleX, (p.Y + 0.5f) * scaleY));
                    using (var pen = new Pen(i.color))
                    {
                        if (pts.Length == 1)
                        {
                            g.DrawLine(pen, pts[0].X - 4, pts[0].Y, pts[0].X + 4, pts[0].Y);
                            g.DrawLine(pen, pts[0].X, pts[0].Y - 4, pts[0].X, pts[0].Y + 4);
                        }
                        else if (i.closed) g.DrawPolygon(pen, pts);
                        else g.DrawLines(pen, pts);
                    }
                }
        }
    }

    /// <summary>The window the images are shown in, and the image it shows.</summary>
    internal static unsafe class VsDisplay
    {
        static Control window;
        static IntPtr shown;
        static int nextId;
        static readonly object sync = new object();

        public static CDisplayWnd* Connect(long hwnd, void* image)
        {
            Control c = Control.FromHandle((IntPtr)hwnd);
            if (c == null) return null;
            if (window != c)
            {
                if (window != null) window.Paint -= Paint;
                window = c;
                window.Paint += Paint;
            }
            CDisplayWnd* d = (CDisplayWnd*)VsImages.Alloc(sizeof(CDisplayWnd));
            d->tBase.iId = ++nextId;
            Show(image);
            return d;
        }

        public static void Disconnect()
        {
            if (window != null) window.Paint -= Paint;
            window = null;
            shown = IntPtr.Zero;
        }

        public static void Show(void* image)
        {
            if (!VsImages.IsImage(image)) return;
            shown = (IntPtr)image;
            Redraw();
        }

        public static void Forget(void* image)
        {
            if (shown == (IntPtr)image) { shown = IntPtr.Zero; Redraw(); }
        }

        /// <summary>Draws the shown image again, from any thread.</summary>
        public static void Redraw()
        {
            Control c = window;
            if (c == null || c.IsDisposed || !c.IsHandleCreated) return;
            if (c.InvokeRequired) c.BeginInvoke((MethodInvoker)c.Invalidate);
            else c.Invalidate();
        }

        // The image is read when the window paints, so it shows the pixels as they are then.
        static void Paint(object sender, PaintEventArgs e)
        {
            Control c = (Control)sender;
            lock (sync)
            {
                if (!VsImages.IsImage((void*)shown)) return;
                using (Bitmap p = VsImages.ToBitmap((VsImage*)shown))
                {
                    float sx = (float)c.ClientSize.Width / p.Width, sy = (float)c.ClientSize.Height / p.Height;
                    e.Graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor;
                    e.Graphics.DrawImage(p, new Rectangle(0, 0, c.ClientSize.Width, c.ClientSize.Height));
                    VsGraphics.Draw(e.Graphics, shown, sx, sy);
                }
            }
            // The window that holds the display paints its own overlay (the tool handles) after it.
            if (c.Parent != null) c.Parent.Invalidate();
        }
    }
}
