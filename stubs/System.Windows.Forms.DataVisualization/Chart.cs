// Stands in for MSChart's Chart control (System.Windows.Forms.DataVisualization.Charting.Chart), whose
// Mono placeholder throws NotImplementedException. Only the members the project calls.
// It draws with System.Drawing what MSChart draws for the chart types the project uses (columns,
// stacked columns, spline areas, pies), flat: the 3D settings of a chart area are kept but not drawn.
// HitTest answers from the same layout that was drawn, so a click lands on the point under the mouse.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Draws the chart's titles, first legend, and first chart area with System.Drawing, either
    /// onto the control when painted or onto a bitmap for SaveImage and HitTest. Each drawing pass
    /// returns a list of hit regions in drawing order. Every model change raises a version counter
    /// and repaints unless inside BeginInit/EndInit. HitTest reuses the regions from the last paint
    /// only while the version and client size still match; otherwise it draws again into a
    /// throwaway bitmap. Mouse moves feed HitTest results to GetToolTipText and show the returned
    /// text.
    /// </summary>
    public class Chart : Control, ISupportInitialize
    {
        /// <summary>The owner of the chart's collections, through which a change reaches the control.</summary>
        private sealed class Root : ChartElement
        {
            private readonly Chart chart;
            internal Root(Chart chart) { this.chart = chart; }
            internal override Chart Chart { get { return chart; } }
        }

        /// <summary>A drawn element that HitTest can find.</summary>
        private sealed class Hit
        {
            public ChartElementType Type;
            public Series Series;
            public int PointIndex = -1;
            public object Object;
            public ChartArea Area;
            public RectangleF Rect;
            /// <summary>An outline (flattened); the hit is then inside it and inside Rect.</summary>
            public PointF[] Outline;

            public bool Contains(int x, int y)
            {
                if (!Rect.Contains(x, y)) return false;
                if (Outline == null) return true;
                // even-odd rule over the outline's edges
                bool inside = false;
                for (int i = 0, j = Outline.Length - 1; i < Outline.Length; j = i++)
                {
                    PointF a = Outline[i], b = Outline[j];
                    if ((a.Y > y) != (b.Y > y) && x < (b.X - a.X) * (y - a.Y) / (b.Y - a.Y) + a.X) inside = !inside;
                }
                return inside;
            }

            public static PointF[] Flat(GraphicsPath path)
            {
                using (GraphicsPath copy = (GraphicsPath)path.Clone())
                {
                    copy.Flatten();
                    return copy.PathPoints;
                }
            }
        }

        /// <summary>
        /// One fixed colour list is used whatever Palette is set to, whereas MSChart takes series
        /// and point colours from the chosen palette.
        /// </summary>
        private static readonly Color[] PaletteColors =
        {
            Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.FromArgb(5, 100, 146),
            Color.FromArgb(191, 191, 191), Color.FromArgb(26, 59, 105), Color.FromArgb(255, 227, 130), Color.FromArgb(18, 156, 221),
            Color.FromArgb(202, 107, 75), Color.FromArgb(0, 92, 219), Color.FromArgb(243, 210, 136), Color.FromArgb(80, 99, 129)
        };

        private readonly Root root;
        private int version;
        private bool initializing;
        private List<Hit> hits;
        private int hitsVersion = -1;
        private Size hitsSize;
        private ToolTip toolTip;
        private string shownTip = "";
        private Color backSecondaryColor = Color.Empty;
        private Color borderlineColor = Color.Empty;
        private ChartDashStyle borderlineDashStyle = ChartDashStyle.NotSet;
        private ChartColorPalette palette = ChartColorPalette.BrightPastel;

        public Chart()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                     ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            root = new Root(this);
            ChartAreas = new ChartAreaCollection(root);
            Series = new SeriesCollection(root);
            Titles = new TitleCollection(root);
            Legends = new LegendCollection(root);
            Images = new NamedImagesCollection(root);
            // The border skin is kept but never drawn here, whereas MSChart frames the whole chart
            // with the chosen skin style.
            BorderSkin = new BorderSkin { Owner = root };
            Serializer = new ChartSerializer(this);
            BackColor = Color.White;
        }

        public event EventHandler<ToolTipEventArgs> GetToolTipText;

        public ChartAreaCollection ChartAreas { get; private set; }
        public SeriesCollection Series { get; private set; }
        public TitleCollection Titles { get; private set; }
        public LegendCollection Legends { get; private set; }
        public NamedImagesCollection Images { get; private set; }
        public BorderSkin BorderSkin { get; private set; }
        public ChartSerializer Serializer { get; private set; }

        /// <summary>
        /// Kept and repaints on change but never drawn in this stub, whereas MSChart uses it as the
        /// second colour of gradient and hatched backgrounds.
        /// </summary>
        public Color BackSecondaryColor { get { return backSecondaryColor; } set { backSecondaryColor = value; ModelChanged(); } }
        public Color BorderlineColor { get { return borderlineColor; } set { borderlineColor = value; ModelChanged(); } }
        public ChartDashStyle BorderlineDashStyle { get { return borderlineDashStyle; } set { borderlineDashStyle = value; ModelChanged(); } }
        public ChartColorPalette Palette { get { return palette; } set { palette = value; ModelChanged(); } }

        public void BeginInit() { initializing = true; }

        public void EndInit()
        {
            initializing = false;
            ModelChanged();
        }

        internal void ModelChanged()
        {
            version++;
            if (!initializing) Invalidate();
        }

        protected override void OnBackColorChanged(EventArgs e)
        {
            base.OnBackColorChanged(e);
            ModelChanged();
        }

        /// <summary>The chart element at a pixel of the control.</summary>
        public HitTestResult HitTest(int x, int y)
        {
            if (hits == null || hitsVersion != version || hitsSize != ClientSize)
            {
                using (Bitmap bmp = new Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height)))
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    StoreHits(Render(g, new Rectangle(Point.Empty, ClientSize)));
                }
            }
            HitTestResult result = new HitTestResult();
            for (int i = hits.Count - 1; i >= 0; i--)
            {
                Hit h = hits[i];
                if (!h.Contains(x, y)) continue;
                result.ChartElementType = h.Type;
                result.Series = h.Series;
                result.PointIndex = h.PointIndex;
                result.Object = h.Object;
                result.ChartArea = h.Area;
                break;
            }
            return result;
        }

        /// <summary>Writes the chart as drawn, at the control's size.</summary>
        public void SaveImage(Stream imageStream, ChartImageFormat format)
        {
            // Any format other than Jpeg and Bmp (for example Gif, Tiff or Emf) is written as PNG
            // in this stub, whereas MSChart writes the requested format.
            ImageFormat f = format == ChartImageFormat.Jpeg ? ImageFormat.Jpeg : format == ChartImageFormat.Bmp ? ImageFormat.Bmp : ImageFormat.Png;
            using (Bitmap bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height)))
            {
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    Render(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
                }
                bmp.Save(imageStream, f);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            StoreHits(Render(e.Graphics, ClientRectangle));
        }

        private void StoreHits(List<Hit> newHits)
        {
            hits = newHits;
            hitsVersion = version;
            hitsSize = ClientSize;
        }

        /// <summary>Asks the handlers of GetToolTipText for the text under the mouse and shows it.</summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            EventHandler<ToolTipEventArgs> handler = GetToolTipText;
            if (handler == null) return;
            ToolTipEventArgs args = new ToolTipEventArgs(e.X, e.Y, "", HitTest(e.X, e.Y));
            handler(this, args);
            string text = args.Text ?? "";
            if (text != shownTip)
            {
                if (toolTip == null) toolTip = new ToolTip();
                toolTip.SetToolTip(this, text);
                shownTip = text;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                StoreHits(null);
                if (toolTip != null) toolTip.Dispose();
            }
            base.Dispose(disposing);
        }

#region Drawing

        /// <summary>
        /// DashDotDot falls through to a solid line in this stub, whereas MSChart draws it dashed.
        /// </summary>
        private static Pen MakePen(Color color, int width, ChartDashStyle style)
        {
            Pen p = new Pen(color, Math.Max(1, width));
            switch (style)
            {
                case ChartDashStyle.Dash: p.DashStyle = DashStyle.Dash; break;
                case ChartDashStyle.DashDot: p.DashStyle = DashStyle.DashDot; break;
                case ChartDashStyle.Dot: p.DashStyle = DashStyle.Dot; break;
            }
            return p;
        }

        private static bool Visible(Color c) { return !c.IsEmpty && c.A > 0; }

        private static Color PaletteColor(int index) { return PaletteColors[index % PaletteColors.Length]; }

        private static Color PointColor(DataPoint p, int paletteIndex)
        {
            Color c = p.Color;
            return c.IsEmpty ? PaletteColor(paletteIndex) : c;
        }

        private static void DrawPointBorder(Graphics g, DataPoint p, GraphicsPath path, RectangleF rect)
        {
            if (p.BorderWidth <= 0 || p.BorderColor.IsEmpty) return;
            using (Pen pen = MakePen(p.BorderColor, p.BorderWidth, p.BorderDashStyle))
            {
                if (path != null) g.DrawPath(pen, path); else g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height);
            }
        }

        private List<Hit> Render(Graphics g, Rectangle bounds)
        {
            List<Hit> found = new List<Hit>();
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            if (Visible(BackColor))
                using (Brush b = new SolidBrush(BackColor)) g.FillRectangle(b, bounds);
            if (borderlineDashStyle != ChartDashStyle.NotSet && Visible(borderlineColor))
                using (Pen p = MakePen(borderlineColor, 1, borderlineDashStyle))
                    g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);

            Rectangle rest = Rectangle.Inflate(bounds, -4, -4);
            foreach (Title t in Titles) rest = DrawTitle(g, t, rest, found);
            // Only the first legend is drawn, always at the right edge whatever its settings,
            // whereas MSChart draws every legend where its docking places it.
            if (Legends.Count > 0) rest = DrawLegend(g, Legends[0], rest, found);
            if (ChartAreas.Count > 0 && rest.Width > 20 && rest.Height > 20)
            {
                // Only the first chart area is laid out and drawn, whereas MSChart draws every
                // area in the collection.
                ChartArea area = ChartAreas[0];
                found.Add(new Hit { Type = ChartElementType.PlottingArea, Area = area, Rect = rest, Object = area });
                List<Series> shown = new List<Series>();
                foreach (Series s in Series)
                    if (s.Enabled) shown.Add(s);
                Series pie = shown.Find(s => s.ChartType == SeriesChartType.Pie);
                if (pie != null) DrawPie(g, area, pie, rest, found);
                else DrawAxes(g, area, shown, rest, found);
            }
            return found;
        }

        private Rectangle DrawTitle(Graphics g, Title t, Rectangle rest, List<Hit> found)
        {
            if (t.Text == "") return rest;
            SizeF size = g.MeasureString(t.Text, t.Font);
            int h = (int)Math.Ceiling(size.Height) + 6;
            // Titles docked left or right are drawn at the top like any other non-bottom title,
            // whereas MSChart places them along the side.
            bool bottom = t.Docking == Docking.Bottom;
            Rectangle r = new Rectangle(rest.X + 6, bottom ? rest.Bottom - h - 2 : rest.Y + 2, rest.Width - 12, h);
            if (Visible(t.BackColor)) using (Brush b = new SolidBrush(t.BackColor)) g.FillRectangle(b, r);
            if (t.BorderWidth > 0 && Visible(t.BorderColor))
                using (Pen p = MakePen(t.BorderColor, t.BorderWidth, t.BorderDashStyle)) g.DrawRectangle(p, r);
            using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
            {
                if (t.TextStyle == TextStyle.Shadow)
                    using (Brush sb = new SolidBrush(Color.FromArgb(90, Color.Black)))
                        g.DrawString(t.Text, t.Font, sb, new RectangleF(r.X + 2, r.Y + 2, r.Width, r.Height), sf);
                using (Brush b = new SolidBrush(t.ForeColor)) g.DrawString(t.Text, t.Font, b, r, sf);
            }
            found.Add(new Hit { Type = ChartElementType.Title, Object = t, Rect = r });
            return bottom ? new Rectangle(rest.X, rest.Y, rest.Width, rest.Height - h - 4) : new Rectangle(rest.X, rest.Y + h + 4, rest.Width, rest.Height - h - 4);
        }

        private Rectangle DrawLegend(Graphics g, Legend legend, Rectangle rest, List<Hit> found)
        {
            List<KeyValuePair<string, Color>> entries = new List<KeyValuePair<string, Color>>();
            List<Series> owners = new List<Series>();
            int index = 0;
            foreach (Series s in Series)
            {
                if (s.ChartType == SeriesChartType.Pie)
                {
                    int pi = 0;
                    foreach (DataPoint p in s.Points) { entries.Add(new KeyValuePair<string, Color>(p.AxisLabel, PointColor(p, pi++))); owners.Add(s); }
                }
                else
                {
                    entries.Add(new KeyValuePair<string, Color>(s.Name, s.Color.IsEmpty ? PaletteColor(index) : s.Color));
                    owners.Add(s);
                }
                index++;
            }
            if (entries.Count == 0) return rest;
            float w = 0;
            foreach (KeyValuePair<string, Color> e in entries) w = Math.Max(w, g.MeasureString(e.Key, legend.Font).Width);
            int lineH = (int)Math.Ceiling(legend.Font.GetHeight(g)) + 4;
            int width = (int)w + 30;
            int y = rest.Y + 10;
            for (int i = 0; i < entries.Count; i++)
            {
                Rectangle item = new Rectangle(rest.Right - width, y, width, lineH);
                using (Brush b = new SolidBrush(entries[i].Value)) g.FillRectangle(b, item.X + 4, item.Y + 3, 14, lineH - 6);
                g.DrawString(entries[i].Key, legend.Font, owners[i].Enabled ? Brushes.Black : Brushes.Gray, item.X + 22, item.Y + 2);
                LegendItem li = new LegendItem { Tag = owners[i] };
                li.Cells.Add(new LegendCell());
                li.Cells.Add(new LegendCell { Text = entries[i].Key });
                found.Add(new Hit { Type = ChartElementType.LegendItem, Object = li, Series = owners[i], Rect = item });
                y += lineH;
            }
            return new Rectangle(rest.X, rest.Y, rest.Width - width - 6, rest.Height);
        }

        /// <summary>A round interval giving about five steps up to max.</summary>
        private static double NiceInterval(double max)
        {
            if (max <= 0) return 1;
            double raw = max / 5;
            double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double n = raw / mag;
            return (n <= 1 ? 1 : n <= 2 ? 2 : n <= 5 ? 5 : 10) * mag;
        }

        private void DrawAxes(Graphics g, ChartArea area, List<Series> shown, Rectangle rest, List<Hit> found)
        {
            // x range: the points and the custom labels of the x axis
            double xLo = double.MaxValue, xHi = double.MinValue, yHi = 0, yLo = 0;
            Dictionary<double, double> stackUp = new Dictionary<double, double>();
            foreach (Series s in shown)
                foreach (DataPoint p in s.Points)
                {
                    xLo = Math.Min(xLo, p.XValue - 0.5);
                    xHi = Math.Max(xHi, p.XValue + 0.5);
                    double y = p.YValues.Length > 0 ? p.YValues[0] : 0;
                    // Negative values are clamped to zero before stacking, whereas MSChart stacks
                    // negative values downward below the axis.
                    if (s.ChartType == SeriesChartType.StackedColumn)
                    {
                        double sum;
                        stackUp.TryGetValue(p.XValue, out sum);
                        stackUp[p.XValue] = sum + Math.Max(0, y);
                        y = stackUp[p.XValue];
                    }
                    yHi = Math.Max(yHi, y);
                    yLo = Math.Min(yLo, y);
                }
            foreach (CustomLabel l in area.AxisX.CustomLabels)
            {
                xLo = Math.Min(xLo, l.FromPosition - 0.3);
                xHi = Math.Max(xHi, l.ToPosition + 0.3);
            }
            if (xLo >= xHi) { xLo = 0; xHi = 1; }
            if (!double.IsNaN(area.AxisX.Minimum)) xLo = area.AxisX.Minimum;
            if (!double.IsNaN(area.AxisX.Maximum)) xHi = area.AxisX.Maximum;

            double interval = area.AxisY.Interval > 0 ? area.AxisY.Interval : NiceInterval(yHi - yLo);
            if (!double.IsNaN(area.AxisY.Minimum)) yLo = area.AxisY.Minimum;
            if (!double.IsNaN(area.AxisY.Maximum)) yHi = area.AxisY.Maximum;
            else yHi = Math.Max(interval, Math.Ceiling(yHi / interval) * interval);
            if (yHi <= yLo) yHi = yLo + 1;
            // many more steps than fit are drawn as a round number of steps
            if ((yHi - yLo) / interval > 50) interval = NiceInterval(yHi - yLo);

            Font yFont = area.AxisY.LabelStyle.Font;
            Font xFont = area.AxisX.LabelStyle.Font;
            float yLabelW = Math.Max(g.MeasureString(yHi.ToString(CultureInfo.CurrentCulture), yFont).Width, g.MeasureString(yLo.ToString(CultureInfo.CurrentCulture), yFont).Width);
            double angle = area.AxisX.LabelStyle.Angle * Math.PI / 180;
            float xLabelH = 0;
            foreach (CustomLabel l in area.AxisX.CustomLabels)
            {
                SizeF sz = g.MeasureString(l.Text, xFont);
                xLabelH = Math.Max(xLabelH, (float)(Math.Abs(sz.Width * Math.Sin(angle)) + Math.Abs(sz.Height * Math.Cos(angle))));
            }
            xLabelH = Math.Min(xLabelH, rest.Height / 3f);
            RectangleF plot = new RectangleF(rest.X + yLabelW + 12, rest.Y + 8, rest.Width - yLabelW - 24, rest.Height - xLabelH - 20);
            if (plot.Width < 10 || plot.Height < 10) return;
            Func<double, float> px = x => (float)(plot.Left + (x - xLo) / (xHi - xLo) * plot.Width);
            Func<double, float> py = y => (float)(plot.Bottom - (Math.Max(yLo, Math.Min(yHi, y)) - yLo) / (yHi - yLo) * plot.Height);

            if (Visible(area.BackColor)) using (Brush b = new SolidBrush(area.BackColor)) g.FillRectangle(b, plot);
            using (Pen grid = new Pen(Color.LightGray))
            using (StringFormat right = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center })
            {
                for (double v = yLo; v <= yHi + interval / 1000; v += interval)
                {
                    float y = py(v);
                    g.DrawLine(grid, plot.Left, y, plot.Right, y);
                    g.DrawString(v.ToString(CultureInfo.CurrentCulture), yFont, Brushes.Black, new RectangleF(rest.X, y - 10, yLabelW + 8, 20), right);
                }
            }
            foreach (CustomLabel l in area.AxisX.CustomLabels)
            {
                float cx = px((l.FromPosition + l.ToPosition) / 2);
                if (cx < plot.Left - 1 || cx > plot.Right + 1) continue;
                GraphicsState st = g.Save();
                g.TranslateTransform(cx, plot.Bottom + 4);
                if (area.AxisX.LabelStyle.Angle != 0)
                {
                    g.RotateTransform(-area.AxisX.LabelStyle.Angle);
                    using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center })
                        g.DrawString(l.Text, xFont, Brushes.Black, 0, 0, sf);
                }
                else
                {
                    using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center })
                        g.DrawString(l.Text, xFont, Brushes.Black, 0, 0, sf);
                }
                g.Restore(st);
            }

            float unit = Math.Abs(px(1) - px(0));
            float slot = unit * 0.8f;
            List<Series> columns = shown.FindAll(s => s.ChartType == SeriesChartType.Column);
            Dictionary<double, double> stacked = new Dictionary<double, double>();
            for (int si = 0; si < Series.Count; si++)
            {
                Series s = Series[si];
                if (!s.Enabled) continue;
                if (s.ChartType == SeriesChartType.SplineArea)
                {
                    DrawArea(g, area, s, si, px, py, slot, found);
                    continue;
                }
                for (int i = 0; i < s.Points.Count; i++)
                {
                    DataPoint p = s.Points[i];
                    double y = p.YValues.Length > 0 ? p.YValues[0] : 0;
                    RectangleF r;
                    if (s.ChartType == SeriesChartType.StackedColumn)
                    {
                        double below;
                        stacked.TryGetValue(p.XValue, out below);
                        stacked[p.XValue] = below + Math.Max(0, y);
                        r = RectangleF.FromLTRB(px(p.XValue) - slot / 2, py(below + Math.Max(0, y)), px(p.XValue) + slot / 2, py(below));
                    }
                    else
                    {
                        float w = slot / Math.Max(1, columns.Count);
                        float left = px(p.XValue) - slot / 2 + columns.IndexOf(s) * w;
                        float top = py(Math.Max(0, y)), bottom = py(Math.Min(0, y));
                        r = RectangleF.FromLTRB(left, top, left + w, bottom);
                    }
                    if (r.Height < 1) r.Height = 1;
                    using (Brush b = new SolidBrush(PointColor(p, si))) g.FillRectangle(b, r);
                    DrawPointBorder(g, p, null, r);
                    found.Add(new Hit { Type = ChartElementType.DataPoint, Series = s, PointIndex = i, Object = p, Area = area, Rect = r });
                }
            }
            using (Pen axis = new Pen(Color.Black))
            {
                g.DrawLine(axis, plot.Left, plot.Top, plot.Left, plot.Bottom);
                g.DrawLine(axis, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
            }
            DrawCursors(g, area, plot);
        }

        /// <summary>A spline area through the points down to zero; each point owns the band up to halfway to its neighbours.</summary>
        private void DrawArea(Graphics g, ChartArea area, Series s, int si, Func<double, float> px, Func<double, float> py, float slot, List<Hit> found)
        {
            if (s.Points.Count == 0) return;
            List<int> order = new List<int>();
            for (int i = 0; i < s.Points.Count; i++) order.Add(i);
            order.Sort((a, b) => s.Points[a].XValue.CompareTo(s.Points[b].XValue));
            PointF[] pts = new PointF[order.Count];
            for (int k = 0; k < order.Count; k++)
            {
                DataPoint p = s.Points[order[k]];
                pts[k] = new PointF(px(p.XValue), py(p.YValues.Length > 0 ? p.YValues[0] : 0));
            }
            float baseY = py(0);
            float tension = 0.5f;
            float t;
            if (float.TryParse(s.Points[order[0]]["LineTension"], NumberStyles.Float, CultureInfo.InvariantCulture, out t)) tension = t;
            using (GraphicsPath path = new GraphicsPath())
            {
                if (pts.Length == 1)
                {
                    path.AddRectangle(RectangleF.FromLTRB(pts[0].X - slot / 2, pts[0].Y, pts[0].X + slot / 2, baseY));
                }
                else
                {
                    path.AddLine(pts[0].X, baseY, pts[0].X, pts[0].Y);
                    path.AddCurve(pts, tension);
                    path.AddLine(pts[pts.Length - 1].X, pts[pts.Length - 1].Y, pts[pts.Length - 1].X, baseY);
                    path.CloseFigure();
                }
                using (Brush b = new SolidBrush(s.Points[order[0]].Color.IsEmpty ? PaletteColor(si) : s.Points[order[0]].Color)) g.FillPath(b, path);
                for (int k = 0; k < order.Count; k++)
                {
                    DataPoint p = s.Points[order[k]];
                    float left = k == 0 ? pts[k].X - slot / 2 : (pts[k - 1].X + pts[k].X) / 2;
                    float right = k == pts.Length - 1 ? pts[k].X + slot / 2 : (pts[k].X + pts[k + 1].X) / 2;
                    RectangleF band = RectangleF.FromLTRB(left, float.MinValue / 4, right, float.MaxValue / 4);
                    if (p.BorderWidth > 0 && !p.BorderColor.IsEmpty)
                        using (Pen pen = MakePen(p.BorderColor, p.BorderWidth, p.BorderDashStyle))
                            g.DrawLine(pen, pts[k].X, pts[k].Y, pts[k].X, baseY);
                    found.Add(new Hit { Type = ChartElementType.DataPoint, Series = s, PointIndex = order[k], Object = p, Area = area, Rect = band, Outline = Hit.Flat(path) });
                }
            }
        }

        private void DrawPie(Graphics g, ChartArea area, Series s, Rectangle rest, List<Hit> found)
        {
            double total = 0;
            float labelW = 0, labelH = 0;
            foreach (DataPoint p in s.Points)
            {
                total += Math.Max(0, p.YValues.Length > 0 ? p.YValues[0] : 0);
                SizeF sz = g.MeasureString(p.AxisLabel, p.Font);
                labelW = Math.Max(labelW, sz.Width);
                labelH = Math.Max(labelH, sz.Height);
            }
            if (total <= 0) return;
            float margin = Math.Min(labelW + 30, Math.Min(rest.Width, rest.Height) / 4f);
            float d = Math.Min(rest.Width - 2 * margin, rest.Height - 2 * Math.Max(labelH + 20, 10));
            if (d < 10) return;
            RectangleF circle = new RectangleF(rest.X + (rest.Width - d) / 2, rest.Y + (rest.Height - d) / 2, d, d);
            float start = 270;
            for (int i = 0; i < s.Points.Count; i++)
            {
                DataPoint p = s.Points[i];
                double v = p.YValues.Length > 0 ? p.YValues[0] : 0;
                if (v <= 0) continue;
                float sweep = (float)(v / total * 360);
                double mid = (start + sweep / 2) * Math.PI / 180;
                RectangleF c = circle;
                if (string.Equals(p["Exploded"], "True", StringComparison.OrdinalIgnoreCase))
                    c.Offset((float)(Math.Cos(mid) * d * 0.05), (float)(Math.Sin(mid) * d * 0.05));
                GraphicsPath path = new GraphicsPath();
                if (sweep >= 359.99f) path.AddEllipse(c); else path.AddPie(c.X, c.Y, c.Width, c.Height, start, sweep);
                using (Brush b = new SolidBrush(PointColor(p, i))) g.FillPath(b, path);
                DrawPointBorder(g, p, path, c);
                // the label outside, joined to its slice by a line
                float cx = c.X + c.Width / 2, cy = c.Y + c.Height / 2, r = c.Width / 2;
                // Labels always sit outside the slice on a leader line, whatever the point's
                // PieLabelStyle custom property says, whereas MSChart draws pie labels inside the
                // slices by default.
                PointF edge = new PointF(cx + (float)(Math.Cos(mid) * r), cy + (float)(Math.Sin(mid) * r));
                PointF outer = new PointF(cx + (float)(Math.Cos(mid) * (r + 18)), cy + (float)(Math.Sin(mid) * (r + 18)));
                Color lineColor = Color.FromName(p["PieLineColor"] == "" ? "Black" : p["PieLineColor"]);
                using (Pen lp = new Pen(lineColor)) g.DrawLine(lp, edge, outer);
                using (StringFormat sf = new StringFormat { Alignment = Math.Cos(mid) >= 0 ? StringAlignment.Near : StringAlignment.Far, LineAlignment = StringAlignment.Center })
                    g.DrawString(p.AxisLabel, p.Font, Brushes.Black, outer, sf);
                found.Add(new Hit { Type = ChartElementType.DataPoint, Series = s, PointIndex = i, Object = p, Area = area, Rect = path.GetBounds(), Outline = Hit.Flat(path) });
                path.Dispose();
                start += sweep;
            }
        }

        private static void DrawCursors(Graphics g, ChartArea area, RectangleF plot)
        {
            Cursor cx = area.CursorX, cy = area.CursorY;
            if (cx.PixelPosition.HasValue && cx.LineWidth > 0)
                using (Pen p = MakePen(cx.LineColor, cx.LineWidth, cx.LineDashStyle))
                    g.DrawLine(p, cx.PixelPosition.Value.X, plot.Top, cx.PixelPosition.Value.X, plot.Bottom);
            if (cy.PixelPosition.HasValue && cy.LineWidth > 0)
                using (Pen p = MakePen(cy.LineColor, cy.LineWidth, cy.LineDashStyle))
                    g.DrawLine(p, plot.Left, cy.PixelPosition.Value.Y, plot.Right, cy.PixelPosition.Value.Y);
        }

#endregion
    }
}
