// Stands in for MSChart's ChartSerializer (System.Windows.Forms.DataVisualization.Charting), whose
// Mono placeholder does nothing. Save writes the chart's content (areas with their axes and 3D
// settings, series with their points, titles) as XML; Load resets the chart, as MSChart does by
// default, and reads such a file back. Only the members the project calls.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Xml;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class ChartSerializer
    {
        private readonly Chart chart;

        internal ChartSerializer(Chart chart) { this.chart = chart; }

        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static string FontText(Font f) { return TypeDescriptor.GetConverter(typeof(Font)).ConvertToInvariantString(f); }

        private static Font ReadFont(string s) { return (Font)TypeDescriptor.GetConverter(typeof(Font)).ConvertFromInvariantString(s); }

        private static string Num(double d) { return d.ToString("R", Inv); }

        private static double ReadNum(string s) { return double.Parse(s, NumberStyles.Float, Inv); }

        /// <summary>
        /// Save writes only the properties listed here, as attributes in a layout of its own, with
        /// one element per area, axis, series, point and title. MSChart's serializer writes its own
        /// XML layout, so files from the two do not carry over between them.
        /// </summary>
        public void Save(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("Chart");
            doc.AppendChild(root);
            root.SetAttribute("BackColor", chart.BackColor.ToArgb().ToString(Inv));
            foreach (ChartArea a in chart.ChartAreas)
            {
                XmlElement ae = Add(root, "ChartArea");
                ae.SetAttribute("Name", a.Name);
                ae.SetAttribute("BackColor", a.BackColor.IsEmpty ? "" : a.BackColor.ToArgb().ToString(Inv));
                ChartArea3DStyle st = a.Area3DStyle;
                ae.SetAttribute("Enable3D", st.Enable3D.ToString());
                ae.SetAttribute("LightStyle", st.LightStyle.ToString());
                ae.SetAttribute("Perspective", st.Perspective.ToString(Inv));
                ae.SetAttribute("Inclination", st.Inclination.ToString(Inv));
                ae.SetAttribute("Rotation", st.Rotation.ToString(Inv));
                ae.SetAttribute("PointDepth", st.PointDepth.ToString(Inv));
                ae.SetAttribute("PointGapDepth", st.PointGapDepth.ToString(Inv));
                SaveAxis(Add(ae, "AxisX"), a.AxisX);
                SaveAxis(Add(ae, "AxisY"), a.AxisY);
                SaveAxis(Add(ae, "AxisY2"), a.AxisY2);
            }
            foreach (Series s in chart.Series)
            {
                XmlElement se = Add(root, "Series");
                se.SetAttribute("Name", s.Name);
                se.SetAttribute("ChartType", s.ChartType.ToString());
                se.SetAttribute("Enabled", s.Enabled.ToString());
                SaveProperties(se, s);
                foreach (DataPoint p in s.Points)
                {
                    XmlElement pe = Add(se, "DataPoint");
                    pe.SetAttribute("XValue", Num(p.XValue));
                    pe.SetAttribute("YValues", string.Join(";", Array.ConvertAll(p.YValues, Num)));
                    SaveProperties(pe, p);
                }
            }
            foreach (Title t in chart.Titles)
            {
                XmlElement te = Add(root, "Title");
                te.SetAttribute("Name", t.Name);
                te.SetAttribute("Text", t.Text);
                te.SetAttribute("Font", FontText(t.Font));
                te.SetAttribute("ForeColor", t.ForeColor.ToArgb().ToString(Inv));
                te.SetAttribute("BackColor", t.BackColor.IsEmpty ? "" : t.BackColor.ToArgb().ToString(Inv));
                te.SetAttribute("BorderColor", t.BorderColor.IsEmpty ? "" : t.BorderColor.ToArgb().ToString(Inv));
                te.SetAttribute("BorderDashStyle", t.BorderDashStyle.ToString());
                te.SetAttribute("BorderWidth", t.BorderWidth.ToString(Inv));
                te.SetAttribute("Docking", t.Docking.ToString());
                te.SetAttribute("TextStyle", t.TextStyle.ToString());
            }
            doc.Save(fileName);
        }

        public void Load(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(fileName);
            XmlElement root = doc.DocumentElement;
            chart.ChartAreas.Clear();
            chart.Series.Clear();
            chart.Titles.Clear();
            // Legends are cleared here, yet Save writes none, so a chart that has been through
            // Load is left without any legend.
            chart.Legends.Clear();
            chart.BackColor = Color.FromArgb(int.Parse(root.GetAttribute("BackColor"), Inv));
            foreach (XmlElement ae in root.SelectNodes("ChartArea"))
            {
                ChartArea a = new ChartArea { Name = ae.GetAttribute("Name") };
                chart.ChartAreas.Add(a);
                if (ae.GetAttribute("BackColor") != "") a.BackColor = Color.FromArgb(int.Parse(ae.GetAttribute("BackColor"), Inv));
                ChartArea3DStyle st = a.Area3DStyle;
                st.Enable3D = bool.Parse(ae.GetAttribute("Enable3D"));
                st.LightStyle = (LightStyle)Enum.Parse(typeof(LightStyle), ae.GetAttribute("LightStyle"));
                st.Perspective = int.Parse(ae.GetAttribute("Perspective"), Inv);
                st.Inclination = int.Parse(ae.GetAttribute("Inclination"), Inv);
                st.Rotation = int.Parse(ae.GetAttribute("Rotation"), Inv);
                st.PointDepth = int.Parse(ae.GetAttribute("PointDepth"), Inv);
                st.PointGapDepth = int.Parse(ae.GetAttribute("PointGapDepth"), Inv);
                LoadAxis((XmlElement)ae.SelectSingleNode("AxisX"), a.AxisX);
                LoadAxis((XmlElement)ae.SelectSingleNode("AxisY"), a.AxisY);
                LoadAxis((XmlElement)ae.SelectSingleNode("AxisY2"), a.AxisY2);
            }
            foreach (XmlElement se in root.SelectNodes("Series"))
            {
                Series s = new Series(se.GetAttribute("Name"));
                s.ChartType = (SeriesChartType)Enum.Parse(typeof(SeriesChartType), se.GetAttribute("ChartType"));
                s.Enabled = bool.Parse(se.GetAttribute("Enabled"));
                LoadProperties(se, s);
                chart.Series.Add(s);
                foreach (XmlElement pe in se.SelectNodes("DataPoint"))
                {
                    DataPoint p = new DataPoint();
                    s.Points.Add(p);
                    p.XValue = ReadNum(pe.GetAttribute("XValue"));
                    p.YValues = Array.ConvertAll(pe.GetAttribute("YValues").Split(';'), ReadNum);
                    LoadProperties(pe, p);
                }
            }
            foreach (XmlElement te in root.SelectNodes("Title"))
            {
                Title t = new Title { Name = te.GetAttribute("Name") };
                chart.Titles.Add(t);
                t.Text = te.GetAttribute("Text");
                t.Font = ReadFont(te.GetAttribute("Font"));
                t.ForeColor = Color.FromArgb(int.Parse(te.GetAttribute("ForeColor"), Inv));
                if (te.GetAttribute("BackColor") != "") t.BackColor = Color.FromArgb(int.Parse(te.GetAttribute("BackColor"), Inv));
                if (te.GetAttribute("BorderColor") != "") t.BorderColor = Color.FromArgb(int.Parse(te.GetAttribute("BorderColor"), Inv));
                t.BorderDashStyle = (ChartDashStyle)Enum.Parse(typeof(ChartDashStyle), te.GetAttribute("BorderDashStyle"));
                t.BorderWidth = int.Parse(te.GetAttribute("BorderWidth"), Inv);
                t.Docking = (Docking)Enum.Parse(typeof(Docking), te.GetAttribute("Docking"));
                t.TextStyle = (TextStyle)Enum.Parse(typeof(TextStyle), te.GetAttribute("TextStyle"));
            }
        }

        private static XmlElement Add(XmlElement parent, string name)
        {
            XmlElement e = parent.OwnerDocument.CreateElement(name);
            parent.AppendChild(e);
            return e;
        }

        private static void SaveAxis(XmlElement e, Axis axis)
        {
            e.SetAttribute("Interval", Num(axis.Interval));
            e.SetAttribute("Maximum", Num(axis.Maximum));
            e.SetAttribute("Minimum", Num(axis.Minimum));
            e.SetAttribute("Angle", axis.LabelStyle.Angle.ToString(Inv));
            e.SetAttribute("Font", FontText(axis.LabelStyle.Font));
            foreach (CustomLabel l in axis.CustomLabels)
            {
                XmlElement le = Add(e, "CustomLabel");
                le.SetAttribute("FromPosition", Num(l.FromPosition));
                le.SetAttribute("ToPosition", Num(l.ToPosition));
                le.SetAttribute("Text", l.Text);
            }
        }

        private static void LoadAxis(XmlElement e, Axis axis)
        {
            if (e == null) return;
            axis.Interval = ReadNum(e.GetAttribute("Interval"));
            axis.Maximum = ReadNum(e.GetAttribute("Maximum"));
            axis.Minimum = ReadNum(e.GetAttribute("Minimum"));
            axis.LabelStyle.Angle = int.Parse(e.GetAttribute("Angle"), Inv);
            axis.LabelStyle.Font = ReadFont(e.GetAttribute("Font"));
            foreach (XmlElement le in e.SelectNodes("CustomLabel"))
                axis.CustomLabels.Add(ReadNum(le.GetAttribute("FromPosition")), ReadNum(le.GetAttribute("ToPosition")), le.GetAttribute("Text"));
        }

        /// <summary>Only what the element sets itself; what a point takes from its series stays so.</summary>
        private static void SaveProperties(XmlElement e, DataPointCustomProperties props)
        {
            foreach (KeyValuePair<string, object> kv in props.SetValues)
            {
                XmlElement v = Add(e, "Property");
                v.SetAttribute("Name", kv.Key);
                object o = kv.Value;
                if (o is Color) v.SetAttribute("Color", ((Color)o).ToArgb().ToString(Inv));
                else if (o is Font) v.SetAttribute("Font", FontText((Font)o));
                else if (o is ChartDashStyle) v.SetAttribute("DashStyle", o.ToString());
                else if (o is int) v.SetAttribute("Int", ((int)o).ToString(Inv));
                else v.SetAttribute("Text", Convert.ToString(o, Inv));
            }
            if (props.SetCustomProperties.Count > 0) e.SetAttribute("CustomProperties", props.CustomProperties);
        }

        private static void LoadProperties(XmlElement e, DataPointCustomProperties props)
        {
            // Property entries are restored by the kind of value they hold. A colour named "Color"
            // goes to Color, and any other colour goes to BorderColor. Any int goes to
            // BorderWidth. Of the plain text values, only "AxisLabel" is read, so every other
            // saved text value is dropped on load.
            foreach (XmlElement v in e.SelectNodes("Property"))
            {
                string name = v.GetAttribute("Name");
                if (v.HasAttribute("Color"))
                {
                    Color c = Color.FromArgb(int.Parse(v.GetAttribute("Color"), Inv));
                    if (name == "Color") props.Color = c; else props.BorderColor = c;
                }
                else if (v.HasAttribute("Font")) props.Font = ReadFont(v.GetAttribute("Font"));
                else if (v.HasAttribute("DashStyle")) props.BorderDashStyle = (ChartDashStyle)Enum.Parse(typeof(ChartDashStyle), v.GetAttribute("DashStyle"));
                else if (v.HasAttribute("Int")) props.BorderWidth = int.Parse(v.GetAttribute("Int"), Inv);
                else if (name == "AxisLabel") props.AxisLabel = v.GetAttribute("Text");
            }
            if (e.HasAttribute("CustomProperties")) props.CustomProperties = e.GetAttribute("CustomProperties");
        }
    }
}
