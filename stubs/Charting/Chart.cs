// Stand-in for System.Windows.Forms.DataVisualization.Charting, whose Mono build throws
// NotImplementedException: a Chart control that lays out its chart areas, axes, grids, strip
// lines and legend and draws area, line, point and column series with GDI+. Same namespace,
// its own assembly; only the members the logger calls are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point = 0, Line = 3, Column = 10, Area = 13 }
    public enum GradientStyle { None, LeftRight, TopBottom, Center, DiagonalLeft, DiagonalRight, HorizontalCenter, VerticalCenter }
    public enum MarkerStyle { None, Square, Circle, Diamond, Triangle, Cross, Star4, Star5, Star6, Star10 }
    public enum ChartDashStyle { NotSet, Dash, DashDot, DashDotDot, Dot, Solid }
    public enum AxisEnabled { Auto, True, False }
    public enum Docking { Top, Right, Bottom, Left }
    [Flags] public enum LabelAutoFitStyles { None = 0, IncreaseFont = 1, DecreaseFont = 2, StaggeredLabels = 4, LabelsAngleStep30 = 8, LabelsAngleStep45 = 16, LabelsAngleStep90 = 32, WordWrap = 64 }
    public enum ChartColorPalette { None, Bright, Grayscale, Excel, Light, Pastel, EarthTones, SemiTransparent, Berry, Chocolate, Fire, SeaGreen, BrightPastel }
    public enum ChartValueType { Auto, Double, Single, Int32, Int64, UInt32, UInt64, String, DateTime, Date, Time, DateTimeOffset }
    public enum ChartImageWrapMode { Tile = 1, TileFlipX = 2, TileFlipY = 3, TileFlipXY = 4, Unscaled = 100, Scaled = 0 }
    public enum LabelCalloutStyle { Underlined, Box, None }
    public enum LineAnchorCapStyle { None, Arrow, Diamond, Square, Round }
    [Flags] public enum LabelOutsidePlotAreaStyle { Yes = 0, No = 1, Partial = 2 }

    public class Chart : Control, ISupportInitialize
    {
        static readonly Color[] DefaultPalette =
        {
            Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.FromArgb(5, 100, 146),
            Color.FromArgb(191, 191, 191), Color.FromArgb(26, 59, 105), Color.FromArgb(255, 227, 130), Color.FromArgb(18, 156, 221)
        };

        public Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
            ChartAreas = new NamedCollection<ChartArea>(this);
            Series = new SeriesCollection(this);
            Legends = new NamedCollection<Legend>(this);
        }

        public NamedCollection<ChartArea> ChartAreas { get; private set; }
        public SeriesCollection Series { get; private set; }
        public NamedCollection<Legend> Legends { get; private set; }
        public GradientStyle BackGradientStyle { get; set; }
        public Color BackSecondaryColor { get; set; }
        public ChartImageWrapMode BackImageWrapMode { get; set; }
        public ChartColorPalette Palette { get; set; } = ChartColorPalette.BrightPastel;
        public Color[] PaletteCustomColors { get; set; } = new Color[0];

        public void BeginInit() { }
        public void EndInit() { }

        internal void Changed() { if (IsHandleCreated && !IsDisposed) Invalidate(); }

        internal Color ColorOf(Series s)
        {
            if (!s.Color.IsEmpty) return s.Color;
            int i = Series.IndexOf(s);
            var palette = Palette == ChartColorPalette.None && PaletteCustomColors.Length > 0 ? PaletteCustomColors : DefaultPalette;
            return palette[Math.Max(i, 0) % palette.Length];
        }

        internal static Brush MakeBrush(RectangleF r, Color c1, Color c2, GradientStyle style)
        {
            if (style == GradientStyle.None || c2.IsEmpty || r.Width < 1 || r.Height < 1) return new SolidBrush(c1);
            var mode = style == GradientStyle.LeftRight ? LinearGradientMode.Horizontal
                : style == GradientStyle.DiagonalLeft ? LinearGradientMode.ForwardDiagonal
                : style == GradientStyle.DiagonalRight ? LinearGradientMode.BackwardDiagonal : LinearGradientMode.Vertical;
            return new LinearGradientBrush(r, c1, c2, mode);
        }

        /// <summary>Plot rectangles and axis ranges for the current size and data; painting and ValueToPixelPosition use it.</summary>
        internal void Layout(Graphics g)
        {
            var area = new RectangleF(0, 0, Width, Height);
            var legend = Legends.Count > 0 && Legends[0].Enabled ? Legends[0] : null;
            var legendItems = legend == null ? new List<Series>() : Series.Where(s => s.Enabled && s.IsVisibleInLegend && (s.Legend == legend.Name || string.IsNullOrEmpty(s.Legend))).ToList();
            legend?.Place(g, ref area, legendItems, Font);
            foreach (var a in ChartAreas)
            {
                a.Bounds = ChartAreas.Count == 1 ? area : new RectangleF(area.X, area.Y + area.Height * ChartAreas.IndexOf(a) / ChartAreas.Count, area.Width, area.Height / ChartAreas.Count);
                var series = Series.Where(s => s.Enabled && (s.ChartArea == a.Name || ChartAreas.Count == 1)).ToList();
                a.AxisX.SetRange(series.SelectMany(s => s.Points.Select(p => p.XValue)), true);
                a.AxisY.SetRange(series.SelectMany(s => s.Points.Where(p => !p.IsEmpty).Select(p => p.YValues[0])), false);
                float left = a.AxisY.Visible && a.AxisY.LabelStyle.Enabled ? Math.Max(a.AxisY.LabelWidth(g, Font), 10) + 6 : 6;
                float bottom = a.AxisX.Visible && a.AxisX.LabelStyle.Enabled ? (a.AxisX.LabelStyle.Font ?? Font).Height + 6 : 6;
                if (!string.IsNullOrEmpty(a.AxisX.Title)) bottom += (a.AxisX.TitleFont ?? Font).Height;
                float right = a.AxisX.Visible && a.AxisX.LabelStyle.Enabled ? a.AxisX.LabelWidth(g, Font) / 2 + 4 : 6;
                var plot = new RectangleF(a.Bounds.X + left, a.Bounds.Y + 6, Math.Max(a.Bounds.Width - left - right, 1), Math.Max(a.Bounds.Height - bottom - 6, 1));
                a.Plot = plot;
                a.InnerPlotPosition.SetAuto(plot, Width, Height);
                a.AxisX.Pixels(plot.Left, plot.Right);
                a.AxisY.Pixels(plot.Bottom, plot.Top);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            using (var b = MakeBrush(ClientRectangle, BackColor, BackSecondaryColor, BackGradientStyle)) g.FillRectangle(b, ClientRectangle);
            Layout(g);
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (var a in ChartAreas)
            {
                a.PaintBack(g, Font, ForeColor);
                var clip = g.Clip;
                g.SetClip(a.Plot);
                foreach (var s in Series.Where(s => s.Enabled && (s.ChartArea == a.Name || ChartAreas.Count == 1)))
                    s.Paint(g, a, ColorOf(s), Font);
                g.Clip = clip;
                a.PaintBorder(g);
            }
            if (Legends.Count > 0 && Legends[0].Enabled) Legends[0].Paint(g, this, Font, ForeColor);
        }
    }

    /// <summary>A collection indexed by number or by its elements' names.</summary>
    public class NamedCollection<T> : IEnumerable<T> where T : ChartNamedElement
    {
        protected readonly List<T> items = new List<T>();
        readonly Chart chart;

        internal NamedCollection(Chart chart) { this.chart = chart; }

        public int Count { get { return items.Count; } }
        public T this[int index] { get { return items[index]; } }
        public T this[string name]
        {
            get
            {
                var item = FindByName(name);
                if (item == null) throw new ArgumentException("No chart element named '" + name + "'.");
                return item;
            }
        }

        public T FindByName(string name) { return items.FirstOrDefault(i => i.Name == name); }
        public int IndexOf(T item) { return items.IndexOf(item); }
        public int IndexOf(string name) { return items.FindIndex(i => i.Name == name); }

        public void Add(T item)
        {
            if (string.IsNullOrEmpty(item.Name)) item.Name = typeof(T).Name + (items.Count + 1);
            item.Chart = chart;
            items.Add(item);
            chart.Changed();
        }

        public bool Remove(T item) { bool removed = items.Remove(item); chart.Changed(); return removed; }
        public void Clear() { items.Clear(); chart.Changed(); }

        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class SeriesCollection : NamedCollection<Series>
    {
        internal SeriesCollection(Chart chart) : base(chart) { }
        public Series Add(string name) { var s = new Series(name); Add(s); return s; }
    }

    public abstract class ChartNamedElement
    {
        public string Name { get; set; }
        internal Chart Chart { get; set; }
        internal void Changed() { Chart?.Changed(); }
    }

    public class Legend : ChartNamedElement
    {
        RectangleF bounds;
        List<Series> shown = new List<Series>();

        public bool Enabled { get; set; } = true;
        public Docking Docking { get; set; } = Docking.Right;
        public int AutoFitMinFontSize { get; set; } = 7;
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }

        internal void Place(Graphics g, ref RectangleF area, List<Series> series, Font chartFont)
        {
            shown = series;
            var font = Font ?? chartFont;
            if (series.Count == 0) { bounds = RectangleF.Empty; return; }
            float w = series.Max(s => g.MeasureString(s.LegendText ?? s.Name, font).Width) + 24, h = series.Count * (font.Height + 2) + 4;
            switch (Docking)
            {
                case Docking.Left: bounds = new RectangleF(area.X, area.Y, w, h); area.X += w; area.Width -= w; break;
                case Docking.Top: bounds = new RectangleF(area.X, area.Y, w, h); area.Y += h; area.Height -= h; break;
                case Docking.Bottom: bounds = new RectangleF(area.X, area.Bottom - h, w, h); area.Height -= h; break;
                default: bounds = new RectangleF(area.Right - w, area.Y, w, h); area.Width -= w; break;
            }
        }

        internal void Paint(Graphics g, Chart chart, Font chartFont, Color chartFore)
        {
            var font = Font ?? chartFont;
            if (!BackColor.IsEmpty) using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, bounds);
            float y = bounds.Y + 2;
            foreach (var s in shown)
            {
                using (var b = new SolidBrush(chart.ColorOf(s))) g.FillRectangle(b, bounds.X + 4, y + 3, 12, font.Height - 6);
                using (var b = new SolidBrush(ForeColor.IsEmpty ? chartFore : ForeColor)) g.DrawString(s.LegendText ?? s.Name, font, b, bounds.X + 20, y);
                y += font.Height + 2;
            }
        }
    }

    /// <summary>Where the plot sits inside the chart, in percent of the chart's size.</summary>
    public class ElementPosition
    {
        public bool Auto { get; set; } = true;
        public float X { get; set; }
        public float Y { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }

        internal void SetAuto(RectangleF plot, int width, int height)
        {
            if (!Auto || width <= 0 || height <= 0) return;
            X = 100f * plot.X / width; Y = 100f * plot.Y / height;
            Width = 100f * plot.Width / width; Height = 100f * plot.Height / height;
        }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea()
        {
            AxisX = new Axis(this, true); AxisY = new Axis(this, false);
            AxisX2 = new Axis(this, true); AxisY2 = new Axis(this, false);
        }

        public Axis AxisX { get; private set; }
        public Axis AxisY { get; private set; }
        public Axis AxisX2 { get; private set; }
        public Axis AxisY2 { get; private set; }
        public ElementPosition InnerPlotPosition { get; } = new ElementPosition();
        public Color BackColor { get; set; }
        public Color BackSecondaryColor { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public Color BorderColor { get; set; } = Color.Black;
        public int BorderWidth { get; set; } = 1;
        public ChartDashStyle BorderDashStyle { get; set; }

        internal RectangleF Bounds { get; set; }
        internal RectangleF Plot { get; set; }

        internal void PaintBack(Graphics g, Font font, Color fore)
        {
            if (!BackColor.IsEmpty)
                using (var b = Chart.MakeBrush(Plot, BackColor, BackSecondaryColor, BackGradientStyle)) g.FillRectangle(b, Plot);
            foreach (var axis in new[] { AxisX, AxisY }) axis.PaintStrips(g, Plot);
            foreach (var axis in new[] { AxisX, AxisY }) axis.PaintGridAndLabels(g, Plot, font, fore);
        }

        internal void PaintBorder(Graphics g)
        {
            if (BorderDashStyle == ChartDashStyle.NotSet || BorderWidth <= 0) return;
            using (var p = new Pen(BorderColor, BorderWidth) { DashStyle = Axis.Dash(BorderDashStyle) }) g.DrawRectangle(p, Plot.X, Plot.Y, Plot.Width, Plot.Height);
        }
    }

    public class Grid
    {
        public bool Enabled { get; set; }
        public Color LineColor { get; set; } = Color.Black;
        public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid;
        public double Interval { get; set; }
    }

    public class TickMark : Grid
    {
        public float Size { get; set; } = 1;
    }

    public class LabelStyle
    {
        public bool Enabled { get; set; } = true;
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public string Format { get; set; }
    }

    public class StripLine
    {
        public double StripWidth { get; set; }
        public double IntervalOffset { get; set; }
        public Color BackColor { get; set; }
        public Color BackSecondaryColor { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
    }

    public class StripLinesCollection : Collection<StripLine> { }

    public class Axis
    {
        readonly ChartArea area;
        readonly bool horizontal;
        double min, max, shownMin, shownMax = 1;
        float pixelLow, pixelHigh = 1;

        internal Axis(ChartArea area, bool horizontal)
        {
            this.area = area;
            this.horizontal = horizontal;
            min = max = double.NaN;
            MajorGrid.Enabled = MajorTickMark.Enabled = true;
        }

        public double Minimum { get { return double.IsNaN(min) ? shownMin : min; } set { min = value; area.Changed(); } }
        public double Maximum { get { return double.IsNaN(max) ? shownMax : max; } set { max = value; area.Changed(); } }
        public double Interval { get; set; }
        public bool IsReversed { get; set; }
        public string Title { get; set; }
        public Font TitleFont { get; set; }
        public int LineWidth { get; set; } = 1;
        public Color LineColor { get; set; } = Color.Black;
        public AxisEnabled Enabled { get; set; }
        public bool IsMarginVisible { get; set; } = true;
        public bool IsLabelAutoFit { get; set; } = true;
        public LabelAutoFitStyles LabelAutoFitStyle { get; set; }
        public Grid MajorGrid { get; } = new Grid();
        public Grid MinorGrid { get; } = new Grid();
        public TickMark MajorTickMark { get; } = new TickMark();
        public TickMark MinorTickMark { get; } = new TickMark();
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public StripLinesCollection StripLines { get; } = new StripLinesCollection();

        internal bool Visible { get { return Enabled != AxisEnabled.False; } }

        /// <summary>Pixel of a value along this axis, from the last layout.</summary>
        public double ValueToPixelPosition(double value)
        {
            if (area.Chart != null && area.Plot.Width == 0)
                using (var g = area.Chart.CreateGraphics()) area.Chart.Layout(g);
            double span = shownMax - shownMin;
            double f = span == 0 ? 0 : (value - shownMin) / span;
            if (IsReversed) f = 1 - f;
            return pixelLow + f * (pixelHigh - pixelLow);
        }

        internal void Pixels(float low, float high) { pixelLow = low; pixelHigh = high; }

        internal void SetRange(IEnumerable<double> values, bool isX)
        {
            var list = values.Where(v => !double.IsNaN(v) && !double.IsInfinity(v)).ToList();
            double lo = list.Count > 0 ? list.Min() : 0, hi = list.Count > 0 ? list.Max() : 1;
            if (!isX) lo = Math.Min(lo, 0);
            else if (IsMarginVisible && list.Count > 0) { lo -= 0.5; hi += 0.5; }
            shownMin = double.IsNaN(min) ? lo : min;
            shownMax = double.IsNaN(max) ? hi : max;
            if (double.IsNaN(max) && shownMax <= shownMin) shownMax = shownMin + 1;
        }

        double Step(double interval)
        {
            double span = shownMax - shownMin;
            if (interval > 0 && span / interval <= 200) return interval;
            if (span <= 0) return 1;
            double raw = span / 6, mag = Math.Pow(10, Math.Floor(Math.Log10(raw))), n = raw / mag;
            return (n < 1.5 ? 1 : n < 3.5 ? 2 : n < 7.5 ? 5 : 10) * mag;
        }

        IEnumerable<double> Ticks(double step)
        {
            for (double v = Math.Ceiling(shownMin / step - 1e-9) * step; v <= shownMax + step * 1e-9; v += step) yield return v;
        }

        internal float LabelWidth(Graphics g, Font chartFont)
        {
            var font = LabelStyle.Font ?? chartFont;
            return Ticks(Step(Interval)).Select(v => g.MeasureString(Format(v), font).Width).DefaultIfEmpty(0).Max();
        }

        string Format(double v) { return Math.Round(v, 6).ToString(LabelStyle.Format ?? "G"); }

        internal static DashStyle Dash(ChartDashStyle s)
        {
            switch (s)
            {
                case ChartDashStyle.Dash: return DashStyle.Dash;
                case ChartDashStyle.DashDot: return DashStyle.DashDot;
                case ChartDashStyle.DashDotDot: return DashStyle.DashDotDot;
                case ChartDashStyle.Dot: return DashStyle.Dot;
                default: return DashStyle.Solid;
            }
        }

        internal void PaintStrips(Graphics g, RectangleF plot)
        {
            foreach (var s in StripLines)
            {
                float a = (float)ValueToPixelPosition(s.IntervalOffset), b = (float)ValueToPixelPosition(s.IntervalOffset + s.StripWidth);
                var r = horizontal ? RectangleF.FromLTRB(Math.Min(a, b), plot.Top, Math.Max(a, b), plot.Bottom)
                                   : RectangleF.FromLTRB(plot.Left, Math.Min(a, b), plot.Right, Math.Max(a, b));
                if (r.Width < 1) r.Width = 1;
                if (r.Height < 1) r.Height = 1;
                using (var brush = Chart.MakeBrush(r, s.BackColor, s.BackSecondaryColor, s.BackGradientStyle)) g.FillRectangle(brush, r);
            }
        }

        internal void PaintGridAndLabels(Graphics g, RectangleF plot, Font chartFont, Color fore)
        {
            if (!Visible) return;
            foreach (var grid in new[] { MinorGrid, MajorGrid })
            {
                if (!grid.Enabled || grid.LineDashStyle == ChartDashStyle.NotSet && grid == MinorGrid) continue;
                double step = Step(grid.Interval > 0 ? grid.Interval : grid == MinorGrid ? Step(Interval) / 5 : Interval);
                using (var p = new Pen(grid.LineColor) { DashStyle = Dash(grid.LineDashStyle) })
                    foreach (var v in Ticks(step)) Line(g, p, plot, (float)ValueToPixelPosition(v), 0);
            }
            using (var p = new Pen(LineColor, Math.Max(LineWidth, 1)))
            {
                if (horizontal) g.DrawLine(p, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
                else g.DrawLine(p, plot.Left, plot.Top, plot.Left, plot.Bottom);
                if (MajorTickMark.Enabled)
                    foreach (var v in Ticks(Step(MajorTickMark.Interval > 0 ? MajorTickMark.Interval : Interval)))
                        Line(g, p, plot, (float)ValueToPixelPosition(v), Math.Max(MajorTickMark.Size, 1) * 2);
            }
            if (!LabelStyle.Enabled) return;
            var font = LabelStyle.Font ?? chartFont;
            using (var b = new SolidBrush(LabelStyle.ForeColor.IsEmpty ? fore : LabelStyle.ForeColor))
            {
                bool staggered = (LabelAutoFitStyle & LabelAutoFitStyles.StaggeredLabels) != 0;
                int n = 0;
                foreach (var v in Ticks(Step(Interval)))
                {
                    string text = Format(v);
                    var size = g.MeasureString(text, font);
                    float at = (float)ValueToPixelPosition(v);
                    if (horizontal) g.DrawString(text, font, b, at - size.Width / 2, plot.Bottom + 3 + (staggered && n++ % 2 == 1 ? font.Height / 2 : 0));
                    else g.DrawString(text, font, b, plot.Left - size.Width - 3, at - size.Height / 2);
                }
                if (horizontal && !string.IsNullOrEmpty(Title))
                    g.DrawString(Title, TitleFont ?? font, b, plot.Left + plot.Width / 2 - g.MeasureString(Title, TitleFont ?? font).Width / 2, plot.Bottom + font.Height + 4);
            }
        }

        /// <summary>A grid line across the plot (length 0) or a tick mark of the given length.</summary>
        void Line(Graphics g, Pen p, RectangleF plot, float at, float length)
        {
            if (horizontal) g.DrawLine(p, at, length > 0 ? plot.Bottom : plot.Top, at, plot.Bottom + length);
            else g.DrawLine(p, length > 0 ? plot.Left - length : plot.Left, at, length > 0 ? plot.Left : plot.Right, at);
        }
    }
}
