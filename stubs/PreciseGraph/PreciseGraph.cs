// Stand-in for the outside graph control library (namespace PreciseGraph), which can't be had here:
// only the two graph controls and the members the program uses. Each draws the series it is given
// with GDI+, as points, lines or bars, the x axis from 0 to the given maximum (or the largest x)
// and the y axis from 0 to the largest value.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PreciseGraph
{
    public abstract class GraphBase : UserControl
    {
        protected enum Style { Points, Lines, Bars }

        // Row 0 in dark gray, rows 1 to 3 in red, green and blue.
        static readonly Color[] colors = { Color.DimGray, Color.Red, Color.Green, Color.Blue };
        float[] xs;
        float[][] rows;
        float xMax;

        protected GraphBase()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }

        protected abstract Style DrawStyle { get; }

        protected void SetData(float[] x, float[][] series, float max)
        {
            xs = x;
            rows = series;
            xMax = max > 0 ? max : x.DefaultIfEmpty(0).Max();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var r = new Rectangle(4, 4, Width - 9, Height - 9);
            e.Graphics.DrawRectangle(Pens.Gray, r);
            if (rows == null || r.Width <= 0 || r.Height <= 0) return;
            float yMax = Math.Max(1, rows.SelectMany(v => v).DefaultIfEmpty(0).Max());
            float sx = r.Width / Math.Max(1, xMax), sy = r.Height / yMax;
            for (int n = 0; n < rows.Length; n++)
            {
                if (rows[n].All(v => v == 0)) continue; // a row left empty is not drawn
                int count = Math.Min(xs.Length, rows[n].Length);
                var pts = new PointF[count];
                for (int i = 0; i < count; i++)
                    pts[i] = new PointF(r.Left + xs[i] * sx, r.Bottom - Math.Max(0, rows[n][i]) * sy);
                using (var pen = new Pen(colors[n % colors.Length]))
                {
                    if (DrawStyle == Style.Lines && count > 1) e.Graphics.DrawLines(pen, pts);
                    foreach (var p in pts)
                    {
                        if (DrawStyle == Style.Bars) e.Graphics.DrawLine(pen, p.X, r.Bottom, p.X, p.Y);
                        if (DrawStyle == Style.Points) e.Graphics.DrawRectangle(pen, p.X - 1, p.Y - 1, 2, 2);
                    }
                }
            }
        }
    }

    // Several series over one x axis: y(series, point).
    public class Precise2dMultiGraph : GraphBase
    {
        public enum GplDrawMode { dmPoints, dmLines, LINE, RED_BAR, Define_Area, Define_Line }

        public GplDrawMode GplGraphMode { get; set; }
        public GplDrawMode graphMode { get => GplGraphMode; set => GplGraphMode = value; }

        protected override Style DrawStyle =>
            GplGraphMode == GplDrawMode.dmPoints ? Style.Points
            : GplGraphMode == GplDrawMode.RED_BAR || GplGraphMode == GplDrawMode.Define_Area ? Style.Bars
            : Style.Lines;

        public void gplDrawGraph(float[] x, float[,] y, float max)
        {
            var rows = Enumerable.Range(0, y.GetLength(0))
                .Select(n => Enumerable.Range(0, y.GetLength(1)).Select(i => y[n, i]).ToArray()).ToArray();
            SetData(x, rows, max);
        }
    }

    // One series.
    public class Precise2dGraph : GraphBase
    {
        public enum GplDrawMode { gplPoint }

        public GplDrawMode GplGraphMode { get; set; }

        protected override Style DrawStyle => Style.Points;

        public void gplDrawGraph(float[] x, float[] y) => SetData(x, new[] { y }, 0);
    }
}
