// Stands in for MSChart (System.Windows.Forms.DataVisualization.Charting, part of the .NET Framework
// on Windows). Mono's assembly of that name is an unfinished placeholder: Chart.BeginInit, HitTest and
// SaveImage throw NotImplementedException, so a chart window cannot even be built with it.
// This file: the chart's elements (areas, axes, series, points, titles) with only the members the
// project calls. As in MSChart, a point's appearance (axis label, colour, border, font, custom
// properties) falls back to its series' values where the point sets none, and a change to an element
// repaints its chart.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Column = 10, StackedColumn = 11, SplineArea = 14, Pie = 17 }

    public enum ChartElementType { Nothing = 0, Title = 1, PlottingArea = 2, DataPoint = 16, LegendItem = 23 }

    public enum ChartDashStyle { NotSet = 0, Dash = 1, DashDot = 2, Dot = 4, Solid = 5 }

    public enum LightStyle { None = 0, Simplistic = 1, Realistic = 2 }

    public enum Docking { Top = 0, Right = 1, Bottom = 2, Left = 3 }

    public enum TextStyle { Default = 0, Shadow = 1 }

    public enum ChartColorPalette { None = 0, BrightPastel = 5 }

    public enum ChartImageFormat { Jpeg = 0, Png = 1, Bmp = 2 }

    /// <summary>Base of every element: knows its owner, so that a change repaints the chart.</summary>
    public abstract class ChartElement
    {
        internal ChartElement Owner;

        internal virtual Chart Chart { get { return Owner == null ? null : Owner.Chart; } }

        internal void Changed()
        {
            Chart c = Chart;
            if (c != null) c.ModelChanged();
        }

        internal void Set<T>(ref T field, T value)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return;
            field = value;
            Changed();
        }
    }

    /// <summary>A collection of elements that takes ownership of what is added and repaints on change.</summary>
    public class ChartElementCollection<T> : Collection<T> where T : ChartElement
    {
        internal readonly ChartElement Owner;

        internal ChartElementCollection(ChartElement owner) { Owner = owner; }

        protected override void InsertItem(int index, T item)
        {
            item.Owner = Owner;
            base.InsertItem(index, item);
            Owner.Changed();
        }

        protected override void SetItem(int index, T item)
        {
            item.Owner = Owner;
            base.SetItem(index, item);
            Owner.Changed();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            Owner.Changed();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            Owner.Changed();
        }
    }

    /// <summary>Named elements: a name is unique in its collection (MSChart throws on a repeat) and an empty one is made up.</summary>
    public class ChartNamedElementCollection<T> : ChartElementCollection<T> where T : ChartElement, INamedElement
    {
        private readonly string prefix;

        internal ChartNamedElementCollection(ChartElement owner, string prefix) : base(owner) { this.prefix = prefix; }

        public T this[string name]
        {
            get
            {
                foreach (T item in this)
                    if (item.Name == name) return item;
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "A chart element with the name '{0}' could not be found in the '{1}'.", name, GetType().Name));
            }
        }

        public T FindByName(string name)
        {
            foreach (T item in this)
                if (item.Name == name) return item;
            return null;
        }

        protected override void InsertItem(int index, T item)
        {
            if (string.IsNullOrEmpty(item.Name))
            {
                int n = Count + 1;
                while (Contains(prefix + n)) n++;
                item.Name = prefix + n;
            }
            else if (Contains(item.Name))
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "A chart element with the name '{0}' already exists in the '{1}'.", item.Name, GetType().Name));
            }
            base.InsertItem(index, item);
        }

        private bool Contains(string name)
        {
            foreach (T item in this)
                if (item.Name == name) return true;
            return false;
        }
    }

    public interface INamedElement
    {
        string Name { get; set; }
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea>
    {
        internal ChartAreaCollection(ChartElement owner) : base(owner, "ChartArea") { }
    }

    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        internal SeriesCollection(ChartElement owner) : base(owner, "Series") { }
    }

    public class TitleCollection : ChartNamedElementCollection<Title>
    {
        internal TitleCollection(ChartElement owner) : base(owner, "Title") { }
    }

    public class LegendCollection : ChartNamedElementCollection<Legend>
    {
        internal LegendCollection(ChartElement owner) : base(owner, "Legend") { }
    }

    public class NamedImagesCollection : ChartNamedElementCollection<NamedImage>
    {
        internal NamedImagesCollection(ChartElement owner) : base(owner, "Image") { }
    }

    public class NamedImage : ChartElement, INamedElement
    {
        public NamedImage(string name, Image image)
        {
            Name = name;
            Image = image;
        }

        public string Name { get; set; }
        public Image Image { get; set; }
    }

    public class BorderSkin : ChartElement
    {
        private Color pageColor = Color.White;
        public Color PageColor { get { return pageColor; } set { Set(ref pageColor, value); } }
    }

    public class ChartArea : ChartElement, INamedElement
    {
        private Color backColor = Color.Empty;

        public ChartArea()
        {
            Area3DStyle = new ChartArea3DStyle { Owner = this };
            CursorX = new Cursor { Owner = this };
            CursorY = new Cursor { Owner = this };
            AxisX = new Axis { Owner = this };
            AxisY = new Axis { Owner = this };
            AxisY2 = new Axis { Owner = this };
        }

        /// <summary>
        /// Renaming an element after it has been added is not checked against its collection, so
        /// two elements can end up with one name. MSChart rejects a rename to a name that is
        /// already in use.
        /// </summary>
        public string Name { get; set; }
        public Color BackColor { get { return backColor; } set { Set(ref backColor, value); } }
        public ChartArea3DStyle Area3DStyle { get; private set; }
        public Cursor CursorX { get; private set; }
        public Cursor CursorY { get; private set; }
        public Axis AxisX { get; private set; }
        public Axis AxisY { get; private set; }
        public Axis AxisY2 { get; private set; }
    }

    /// <summary>The 3D settings are kept (and saved); the chart is drawn flat.</summary>
    public class ChartArea3DStyle : ChartElement
    {
        private bool enable3D;
        private LightStyle lightStyle = LightStyle.Simplistic;
        private int perspective;
        private int inclination = 30;
        private int rotation = 30;
        private int pointDepth = 100;
        private int pointGapDepth = 100;

        public bool Enable3D { get { return enable3D; } set { Set(ref enable3D, value); } }
        public LightStyle LightStyle { get { return lightStyle; } set { Set(ref lightStyle, value); } }
        public int Perspective { get { return perspective; } set { Set(ref perspective, value); } }
        public int Inclination { get { return inclination; } set { Set(ref inclination, value); } }
        public int Rotation { get { return rotation; } set { Set(ref rotation, value); } }
        public int PointDepth { get { return pointDepth; } set { Set(ref pointDepth, value); } }
        public int PointGapDepth { get { return pointGapDepth; } set { Set(ref pointGapDepth, value); } }
    }

    /// <summary>The cursor line of an axis, drawn at the pixel position last set.</summary>
    public class Cursor : ChartElement
    {
        private int lineWidth = 1;
        private ChartDashStyle lineDashStyle = ChartDashStyle.Solid;
        private Color lineColor = Color.Red;
        internal PointF? PixelPosition;

        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
        public int LineWidth { get { return lineWidth; } set { Set(ref lineWidth, value); } }
        public ChartDashStyle LineDashStyle { get { return lineDashStyle; } set { Set(ref lineDashStyle, value); } }
        public Color LineColor { get { return lineColor; } set { Set(ref lineColor, value); } }

        /// <summary>
        /// Here roundToBoundary is ignored and no axis value is derived: the pixel point is only
        /// stored and the chart repainted. MSChart also turns the pixel into the cursor's axis
        /// Position.
        /// </summary>
        public void SetCursorPixelPosition(PointF point, bool roundToBoundary)
        {
            PixelPosition = point;
            Changed();
        }
    }

    public class Axis : ChartElement
    {
        private double interval;
        private double maximum = double.NaN;
        private double minimum = double.NaN;

        public Axis()
        {
            LabelStyle = new LabelStyle { Owner = this };
            CustomLabels = new CustomLabelsCollection(this);
        }

        /// <summary>0 is automatic.</summary>
        public double Interval { get { return interval; } set { Set(ref interval, value); } }
        /// <summary>NaN is automatic.</summary>
        public double Maximum { get { return maximum; } set { Set(ref maximum, value); } }
        public double Minimum { get { return minimum; } set { Set(ref minimum, value); } }
        public LabelStyle LabelStyle { get; private set; }
        public CustomLabelsCollection CustomLabels { get; private set; }
    }

    public class LabelStyle : ChartElement
    {
        private Font font = new Font("Microsoft Sans Serif", 8f);
        private int angle;

        public Font Font { get { return font; } set { Set(ref font, value); } }
        public int Angle { get { return angle; } set { Set(ref angle, value); } }
    }

    public class CustomLabel : ChartElement
    {
        private string text = "";

        /// <summary>
        /// Unlike Text, these two setters do not call Changed, so moving a label's range does not
        /// repaint the chart.
        /// </summary>
        public double FromPosition { get; set; }
        public double ToPosition { get; set; }
        public string Text { get { return text; } set { Set(ref text, value); } }
    }

    public class CustomLabelsCollection : ChartElementCollection<CustomLabel>
    {
        internal CustomLabelsCollection(ChartElement owner) : base(owner) { }

        public CustomLabel Add(double fromPosition, double toPosition, string text)
        {
            CustomLabel label = new CustomLabel { FromPosition = fromPosition, ToPosition = toPosition, Text = text ?? "" };
            Add(label);
            return label;
        }
    }

    /// <summary>
    /// What a series and its points share: on a point, what it does not set is read from its series.
    /// </summary>
    public abstract class DataPointCustomProperties : ChartElement
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>();
        private readonly Dictionary<string, string> custom = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        internal abstract DataPointCustomProperties Parent { get; }

        private T Get<T>(string key, T defaultValue)
        {
            object v;
            if (values.TryGetValue(key, out v)) return (T)v;
            if (Parent != null) return Parent.Get(key, defaultValue);
            return defaultValue;
        }

        private void Put(string key, object value)
        {
            object old;
            if (values.TryGetValue(key, out old) && Equals(old, value)) return;
            values[key] = value;
            Changed();
        }

        public string AxisLabel { get { return Get("AxisLabel", ""); } set { Put("AxisLabel", value ?? ""); } }
        public Color Color { get { return Get("Color", Color.Empty); } set { Put("Color", value); } }
        public Color BorderColor { get { return Get("BorderColor", Color.Empty); } set { Put("BorderColor", value); } }
        public int BorderWidth { get { return Get("BorderWidth", 1); } set { Put("BorderWidth", value); } }
        public ChartDashStyle BorderDashStyle { get { return Get("BorderDashStyle", ChartDashStyle.NotSet); } set { Put("BorderDashStyle", value); } }
        public Font Font { get { return Get<Font>("Font", null) ?? new Font("Microsoft Sans Serif", 8f); } set { Put("Font", value); } }

        /// <summary>A custom property by name ("Exploded", "PieLabelStyle", "DrawingStyle"...); "" when not set.</summary>
        public string this[string name]
        {
            get
            {
                string v;
                if (custom.TryGetValue(name, out v)) return v;
                return Parent != null ? Parent[name] : "";
            }
            set
            {
                string old;
                if (custom.TryGetValue(name, out old) && old == value) return;
                if (value == null) custom.Remove(name); else custom[name] = value;
                Changed();
            }
        }

        /// <summary>The custom properties of this element as "name=value, name=value".</summary>
        public string CustomProperties
        {
            get
            {
                List<string> parts = new List<string>();
                foreach (KeyValuePair<string, string> kv in custom) parts.Add(kv.Key + "=" + kv.Value);
                return string.Join(", ", parts.ToArray());
            }
            set
            {
                custom.Clear();
                foreach (string part in (value ?? "").Split(','))
                {
                    int eq = part.IndexOf('=');
                    if (eq > 0) custom[part.Substring(0, eq).Trim()] = part.Substring(eq + 1).Trim();
                }
                Changed();
            }
        }

        internal Dictionary<string, object> SetValues { get { return values; } }

        internal Dictionary<string, string> SetCustomProperties { get { return custom; } }
    }

    public class Series : DataPointCustomProperties, INamedElement
    {
        private SeriesChartType chartType = SeriesChartType.Column;
        private bool enabled = true;

        public Series()
        {
            Points = new DataPointCollection(this);
        }

        public Series(string name) : this() { Name = name; }

        internal override DataPointCustomProperties Parent { get { return null; } }

        public string Name { get; set; }
        public SeriesChartType ChartType { get { return chartType; } set { Set(ref chartType, value); } }
        public bool Enabled { get { return enabled; } set { Set(ref enabled, value); } }
        public DataPointCollection Points { get; private set; }
    }

    public class DataPoint : DataPointCustomProperties
    {
        private double xValue;
        private double[] yValues = new double[] { 0 };

        public DataPoint() { }

        internal Series Series { get { return Owner as Series; } }

        internal override DataPointCustomProperties Parent { get { return Series; } }

        public double XValue { get { return xValue; } set { Set(ref xValue, value); } }

        public double[] YValues { get { return yValues; } set { Set(ref yValues, value ?? new double[] { 0 }); } }

        public void SetValueY(params object[] yValue)
        {
            double[] ys = new double[yValue.Length];
            for (int i = 0; i < yValue.Length; i++) ys[i] = Convert.ToDouble(yValue[i], CultureInfo.InvariantCulture);
            YValues = ys;
        }
    }

    public class DataPointCollection : ChartElementCollection<DataPoint>
    {
        internal DataPointCollection(Series series) : base(series) { }

        /// <summary>Adds a point at x with its y values and gives its index.</summary>
        public int AddXY(object xValue, params object[] yValue)
        {
            DataPoint p = new DataPoint();
            p.XValue = Convert.ToDouble(xValue, CultureInfo.InvariantCulture);
            p.SetValueY(yValue);
            Add(p);
            return Count - 1;
        }
    }

    public class Title : ChartElement, INamedElement
    {
        private string text = "";
        private Font font = new Font("Microsoft Sans Serif", 8f);
        private Color foreColor = Color.Black;
        private Color backColor = Color.Empty;
        private Color borderColor = Color.Empty;
        private ChartDashStyle borderDashStyle = ChartDashStyle.Solid;
        private int borderWidth = 1;
        private Docking docking = Docking.Top;
        private TextStyle textStyle = TextStyle.Default;

        public string Name { get; set; }
        public string Text { get { return text; } set { Set(ref text, value ?? ""); } }
        public Font Font { get { return font; } set { Set(ref font, value); } }
        public Color ForeColor { get { return foreColor; } set { Set(ref foreColor, value); } }
        public Color BackColor { get { return backColor; } set { Set(ref backColor, value); } }
        public Color BorderColor { get { return borderColor; } set { Set(ref borderColor, value); } }
        public ChartDashStyle BorderDashStyle { get { return borderDashStyle; } set { Set(ref borderDashStyle, value); } }
        public int BorderWidth { get { return borderWidth; } set { Set(ref borderWidth, value); } }
        public Docking Docking { get { return docking; } set { Set(ref docking, value); } }
        public TextStyle TextStyle { get { return textStyle; } set { Set(ref textStyle, value); } }
    }

    /// <summary>A legend of the chart: one item per enabled series (per point for a pie), drawn at the right.</summary>
    public class Legend : ChartElement, INamedElement
    {
        private Font font = new Font("Microsoft Sans Serif", 8f);

        public string Name { get; set; }
        public Font Font { get { return font; } set { Set(ref font, value); } }
    }

    /// <summary>An item of a drawn legend: its cells are the colour mark and the text; Tag holds its series.</summary>
    public class LegendItem
    {
        public LegendItem()
        {
            Cells = new LegendCellCollection();
        }

        public LegendCellCollection Cells { get; private set; }
        public object Tag { get; set; }
    }

    public class LegendCellCollection : Collection<LegendCell> { }

    public class LegendCell
    {
        public string Text { get; set; }
        /// <summary>The name of a NamedImage of the chart.</summary>
        public string Image { get; set; }
    }

    public class HitTestResult
    {
        public HitTestResult()
        {
            PointIndex = -1;
            ChartElementType = ChartElementType.Nothing;
        }

        public ChartElementType ChartElementType { get; internal set; }
        public Series Series { get; internal set; }
        public int PointIndex { get; internal set; }
        public object Object { get; internal set; }
        public ChartArea ChartArea { get; internal set; }
    }

    public class ToolTipEventArgs : EventArgs
    {
        public ToolTipEventArgs(int x, int y, string text, HitTestResult result)
        {
            X = x;
            Y = y;
            Text = text;
            HitTestResult = result;
        }

        public int X { get; private set; }
        public int Y { get; private set; }
        public string Text { get; set; }
        public HitTestResult HitTestResult { get; private set; }
    }
}
