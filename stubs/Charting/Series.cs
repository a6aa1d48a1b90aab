// Stand-in for System.Windows.Forms.DataVisualization.Charting (see Chart.cs): series, data
// points and their drawing as area, line, point and column charts.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class SmartLabelStyle
    {
        public bool Enabled { get; set; } = true;
        public int CalloutLineWidth { get; set; } = 1;
        public LabelCalloutStyle CalloutStyle { get; set; }
        public Color CalloutLineColor { get; set; } = Color.Black;
        public LineAnchorCapStyle CalloutLineAnchorCapStyle { get; set; }
        public bool IsMarkerOverlappingAllowed { get; set; }
        public LabelOutsidePlotAreaStyle AllowOutsidePlotArea { get; set; }
        public bool IsOverlappedHidden { get; set; } = true;
    }

    public class DataPoint
    {
        internal Series Series { get; set; }
        Font font;

        public DataPoint() { YValues = new double[1]; }
        public DataPoint(double x, double y) { XValue = x; YValues = new[] { y }; }

        public double XValue { get; set; }
        public double[] YValues { get; set; }
        public bool IsEmpty { get; set; }
        public Color Color { get; set; }
        public Color MarkerColor { get; set; }
        public string Label { get; set; }
        public Color LabelForeColor { get; set; }
        public Color LabelBackColor { get; set; }
        public Color LabelBorderColor { get; set; }
        public int LabelBorderWidth { get; set; } = 1;
        public ChartDashStyle LabelBorderDashStyle { get; set; }
        public Font Font { get { return font ?? Series?.Font ?? Control.DefaultFont; } set { font = value; } }
    }

    public class DataPointCollection : IEnumerable<DataPoint>
    {
        readonly List<DataPoint> points = new List<DataPoint>();
        readonly Series series;

        internal DataPointCollection(Series series) { this.series = series; }

        public int Count { get { return points.Count; } }
        public DataPoint this[int index] { get { return points[index]; } }

        public int AddXY(double x, double y)
        {
            points.Add(new DataPoint(x, y) { Series = series });
            series.Changed();
            return points.Count - 1;
        }

        /// <summary>Replaces the points with the given Y values, at X = 1, 2, 3 ...</summary>
        public void DataBindY(IEnumerable yValue)
        {
            points.Clear();
            int x = 1;
            foreach (var y in yValue) points.Add(new DataPoint(x++, Convert.ToDouble(y)) { Series = series });
            series.Changed();
        }

        public void Clear() { points.Clear(); series.Changed(); }

        public IEnumerator<DataPoint> GetEnumerator() { return points.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return points.GetEnumerator(); }
    }

    public class Series : ChartNamedElement
    {
        public Series() { Points = new DataPointCollection(this); }
        public Series(string name) : this() { Name = name; }

        public DataPointCollection Points { get; private set; }
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public string LegendText { get; set; }
        public bool IsVisibleInLegend { get; set; } = true;
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public bool Enabled { get; set; } = true;
        public Color Color { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; } = 1;
        public Color BackSecondaryColor { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public Color MarkerColor { get; set; }
        public Color LabelForeColor { get; set; } = Color.Black;
        public SmartLabelStyle SmartLabelStyle { get; } = new SmartLabelStyle();
        public string CustomProperties { get; set; } = "";
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8f);
        public bool IsValueShownAsLabel { get; set; }
        public string XValueMember { get; set; }
        public string YValueMembers { get; set; }
        public ChartValueType XValueType { get; set; }

        internal void Paint(Graphics g, ChartArea area, Color color, Font chartFont)
        {
            var shown = Points.Where(p => !p.IsEmpty).ToList();
            Func<DataPoint, PointF> at = p => new PointF((float)area.AxisX.ValueToPixelPosition(p.XValue), (float)area.AxisY.ValueToPixelPosition(p.YValues[0]));
            float baseY = (float)area.AxisY.ValueToPixelPosition(Math.Max(area.AxisY.Minimum, Math.Min(0, area.AxisY.Maximum)));
            switch (ChartType)
            {
                case SeriesChartType.Area:
                    if (shown.Count < 2) break;
                    var pts = shown.OrderBy(p => p.XValue).Select(at).ToList();
                    pts.Insert(0, new PointF(pts[0].X, baseY));
                    pts.Add(new PointF(pts[pts.Count - 1].X, baseY));
                    using (var b = Chart.MakeBrush(RectangleF.FromLTRB(pts.Min(p => p.X), pts.Min(p => p.Y), pts.Max(p => p.X) + 1, baseY + 1), color, BackSecondaryColor, BackGradientStyle))
                        g.FillPolygon(b, pts.ToArray());
                    if (!BorderColor.IsEmpty && BorderWidth > 0)
                        using (var p = new Pen(BorderColor, BorderWidth)) g.DrawLines(p, pts.Skip(1).Take(pts.Count - 2).ToArray());
                    break;
                case SeriesChartType.Line:
                    if (shown.Count < 2) break;
                    using (var p = new Pen(color, Math.Max(BorderWidth, 1))) g.DrawLines(p, shown.OrderBy(q => q.XValue).Select(at).ToArray());
                    break;
                case SeriesChartType.Column:
                    var xs = shown.Select(p => (float)area.AxisX.ValueToPixelPosition(p.XValue)).OrderBy(x => x).ToList();
                    float gap = xs.Count > 1 ? xs.Zip(xs.Skip(1), (a, b) => b - a).Where(d => d > 0).DefaultIfEmpty(area.Plot.Width).Min() : area.Plot.Width / 2;
                    float w = Math.Max(gap * 0.8f, 1);
                    foreach (var dp in shown)
                    {
                        var c = at(dp);
                        var r = RectangleF.FromLTRB(c.X - w / 2, Math.Min(c.Y, baseY), c.X + w / 2, Math.Max(c.Y, baseY));
                        using (var b = Chart.MakeBrush(r, dp.Color.IsEmpty ? color : dp.Color, BackSecondaryColor, BackGradientStyle)) g.FillRectangle(b, r);
                    }
                    break;
            }
            foreach (var dp in shown)
            {
                var c = at(dp);
                if (ChartType == SeriesChartType.Point || MarkerStyle != MarkerStyle.None)
                    DrawMarker(g, c, MarkerStyle == MarkerStyle.None ? MarkerStyle.Circle : MarkerStyle, MarkerSize,
                        !dp.MarkerColor.IsEmpty ? dp.MarkerColor : !MarkerColor.IsEmpty ? MarkerColor : !dp.Color.IsEmpty ? dp.Color : color);
                string label = !string.IsNullOrEmpty(dp.Label) ? dp.Label : IsValueShownAsLabel ? dp.YValues[0].ToString("G") : null;
                if (label != null) DrawLabel(g, dp, c, label);
            }
        }

        static void DrawMarker(Graphics g, PointF c, MarkerStyle style, int size, Color color)
        {
            float h = Math.Max(size, 1) / 2f;
            using (var b = new SolidBrush(color))
                switch (style)
                {
                    case MarkerStyle.Square: g.FillRectangle(b, c.X - h, c.Y - h, 2 * h, 2 * h); break;
                    case MarkerStyle.Diamond: g.FillPolygon(b, new[] { new PointF(c.X, c.Y - h), new PointF(c.X + h, c.Y), new PointF(c.X, c.Y + h), new PointF(c.X - h, c.Y) }); break;
                    case MarkerStyle.Triangle: g.FillPolygon(b, new[] { new PointF(c.X, c.Y - h), new PointF(c.X + h, c.Y + h), new PointF(c.X - h, c.Y + h) }); break;
                    default: g.FillEllipse(b, c.X - h, c.Y - h, 2 * h, 2 * h); break;
                }
        }

        void DrawLabel(Graphics g, DataPoint dp, PointF c, string label)
        {
            var font = dp.Font;
            var size = g.MeasureString(label, font);
            var r = new RectangleF(c.X - size.Width / 2, c.Y - size.Height - 3, size.Width, size.Height);
            if (!dp.LabelBackColor.IsEmpty) using (var b = new SolidBrush(dp.LabelBackColor)) g.FillRectangle(b, r);
            if (!dp.LabelBorderColor.IsEmpty && dp.LabelBorderWidth > 0 && dp.LabelBorderDashStyle != ChartDashStyle.NotSet)
                using (var p = new Pen(dp.LabelBorderColor, dp.LabelBorderWidth) { DashStyle = Axis.Dash(dp.LabelBorderDashStyle) }) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
            using (var b = new SolidBrush(!dp.LabelForeColor.IsEmpty ? dp.LabelForeColor : LabelForeColor)) g.DrawString(label, font, b, r.Location);
        }
    }
}
