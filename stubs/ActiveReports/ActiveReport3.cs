// Stand-in for the DataDynamics ActiveReports report engine: it reads a plain layout XML
// (sections of positioned controls), runs the data source's records through the sections
// (group headers/footers on value changes, text boxes filled from their DataField, summaries)
// and breaks the result into the pages of its Document.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using DataDynamics.ActiveReports.DataSources;
using DataDynamics.ActiveReports.Document;

namespace DataDynamics.ActiveReports
{
    public class ActiveReport3 : IDisposable
    {
        public class FetchEventArgs : EventArgs
        {
            public bool EOF { get; set; }
        }

        public delegate void FetchEventHandler(object sender, FetchEventArgs eArgs);

        private readonly SectionCollection m_sections = new SectionCollection();
        private readonly FieldCollection m_fields = new FieldCollection();
        private readonly PageSettings m_pageSettings = new PageSettings();
        private Document.Document m_document = new Document.Document();

        public SectionCollection Sections { get { return m_sections; } }
        public FieldCollection Fields { get { return m_fields; } }
        public PageSettings PageSettings { get { return m_pageSettings; } }
        public Document.Document Document { get { return m_document; } }
        public float PrintWidth { get; set; } = 7.27f;
        public object DataSource { get; set; }
        public bool IsDirty { get; set; }

        public event EventHandler ReportStart;
        public event EventHandler DataInitialize;
        public event FetchEventHandler FetchData;

        /// <summary>
        /// The licence key is ignored in this stub, while ActiveReports uses the key passed here to
        /// license the report.
        /// </summary>
        public void SetLicense(string licence) { }

        public void Dispose() { m_document = new Document.Document(); }

        #region Layout
        /// <summary>Reads the layout: the root's PrintWidth, PageSettings and Sections/Section/Control.</summary>
        public void LoadLayout(Stream stream)
        {
            byte[] bytes = new byte[stream.Length - stream.Position];
            stream.Read(bytes, 0, bytes.Length);
            string text = bytes.Length > 1 && bytes[1] == 0 ? Encoding.Unicode.GetString(bytes) : Encoding.UTF8.GetString(bytes);
            XmlDocument doc = new XmlDocument();
            try { doc.LoadXml(text.TrimStart('\uFEFF')); }
            catch (XmlException ex) { throw new ReportException(ex.Message); }

            XmlElement root = doc.DocumentElement;
            m_sections.Clear();
            PrintWidth = Num(root, "PrintWidth", PrintWidth);
            XmlElement ps = root["PageSettings"];
            if (ps != null)
            {
                m_pageSettings.Orientation = ps.GetAttribute("Orientation") == "Landscape" ? PageOrientation.Landscape : PageOrientation.Portrait;
                m_pageSettings.PaperWidth = Num(ps, "PaperWidth", m_pageSettings.PaperWidth);
                m_pageSettings.PaperHeight = Num(ps, "PaperHeight", m_pageSettings.PaperHeight);
                m_pageSettings.Margins.Left = Num(ps, "LeftMargin", m_pageSettings.Margins.Left);
                m_pageSettings.Margins.Right = Num(ps, "RightMargin", m_pageSettings.Margins.Right);
                m_pageSettings.Margins.Top = Num(ps, "TopMargin", m_pageSettings.Margins.Top);
                m_pageSettings.Margins.Bottom = Num(ps, "BottomMargin", m_pageSettings.Margins.Bottom);
            }
            foreach (XmlElement s in root.SelectNodes("Sections/Section"))
            {
                SectionType type;
                if (!Enum.TryParse(s.GetAttribute("Type"), out type))
                    throw new ReportException("Unknown section type " + s.GetAttribute("Type"));
                Section section = Section.Create(type);
                section.Name = s.GetAttribute("Name");
                section.Height = Num(s, "Height", 0.25f);
                if (section is GroupHeader && s.HasAttribute("DataField"))
                    ((GroupHeader)section).DataField = s.GetAttribute("DataField");
                foreach (XmlElement c in s.SelectNodes("Control"))
                    section.Controls.Add(ReadControl(c));
                m_sections.Add(section);
            }
        }

        public void SaveLayout(Stream stream)
        {
            XmlWriterSettings settings = new XmlWriterSettings { Encoding = new UnicodeEncoding(false, true), Indent = true };
            using (XmlWriter w = XmlWriter.Create(stream, settings))
            {
                w.WriteStartElement("ActiveReportsLayout");
                w.WriteAttributeString("PrintWidth", F(PrintWidth));
                w.WriteStartElement("PageSettings");
                w.WriteAttributeString("Orientation", m_pageSettings.Orientation == PageOrientation.Landscape ? "Landscape" : "Portrait");
                w.WriteAttributeString("PaperWidth", F(m_pageSettings.PaperWidth));
                w.WriteAttributeString("PaperHeight", F(m_pageSettings.PaperHeight));
                w.WriteAttributeString("LeftMargin", F(m_pageSettings.Margins.Left));
                w.WriteAttributeString("RightMargin", F(m_pageSettings.Margins.Right));
                w.WriteAttributeString("TopMargin", F(m_pageSettings.Margins.Top));
                w.WriteAttributeString("BottomMargin", F(m_pageSettings.Margins.Bottom));
                w.WriteEndElement();
                w.WriteStartElement("Sections");
                foreach (Section section in m_sections)
                {
                    w.WriteStartElement("Section");
                    w.WriteAttributeString("Type", section.Type.ToString());
                    w.WriteAttributeString("Name", section.Name);
                    w.WriteAttributeString("Height", F(section.Height));
                    if (section is GroupHeader && ((GroupHeader)section).DataField != null)
                        w.WriteAttributeString("DataField", ((GroupHeader)section).DataField);
                    foreach (ARControl control in section.Controls)
                        WriteControl(w, control);
                    w.WriteEndElement();
                }
                w.WriteEndElement();
                w.WriteEndElement();
            }
        }

        internal static ARControl CreateControl(string type)
        {
            switch (type)
            {
                case "Label": return new Label();
                case "CheckBox": return new CheckBox();
                case "Picture": return new Picture();
                case "Line": return new Line();
                // Any other type name, such as a Shape or SubReport, becomes a TextBox in this
                // stub, while ActiveReports creates a control of the type the layout names.
                default: return new TextBox();
            }
        }

        private static ARControl ReadControl(XmlElement c)
        {
            ARControl control = CreateControl(c.GetAttribute("Type"));
            control.Name = c.GetAttribute("Name");
            if (c.HasAttribute("DataField")) control.DataField = c.GetAttribute("DataField");
            control.Left = Num(c, "Left", 0); control.Top = Num(c, "Top", 0);
            control.Width = Num(c, "Width", 1); control.Height = Num(c, "Height", 0.2f);
            control.Border.Visible = c.GetAttribute("Border") == "1";
            bool bold = c.GetAttribute("Bold") == "1";
            float size = Num(c, "FontSize", 8f);
            // Every control gets Arial in this stub, whatever the layout holds, while
            // ActiveReports keeps the font family set in each control's style.
            Font font = new Font("Arial", size, bold ? FontStyle.Bold : FontStyle.Regular);
            TextBox tb = control as TextBox;
            if (tb != null)
            {
                tb.Text = Attr(c, "Text"); tb.OutputFormat = Attr(c, "OutputFormat"); tb.Font = font;
                tb.SummaryType = (SummaryType)(int)Num(c, "SummaryType", 0);
                tb.SummaryRunning = (SummaryRunning)(int)Num(c, "SummaryRunning", 0);
                tb.SummaryFunc = (SummaryFunc)(int)Num(c, "SummaryFunc", 0);
            }
            Label lbl = control as Label;
            if (lbl != null) { lbl.Text = Attr(c, "Text"); lbl.Font = font; }
            CheckBox cb = control as CheckBox;
            if (cb != null) { cb.Text = Attr(c, "Text"); cb.Font = font; }
            return control;
        }

        private static void WriteControl(XmlWriter w, ARControl control)
        {
            w.WriteStartElement("Control");
            w.WriteAttributeString("Type", control.GetType().Name);
            w.WriteAttributeString("Name", control.Name ?? "");
            if (control.DataField != null) w.WriteAttributeString("DataField", control.DataField);
            w.WriteAttributeString("Left", F(control.Left));
            w.WriteAttributeString("Top", F(control.Top));
            w.WriteAttributeString("Width", F(control.Width));
            w.WriteAttributeString("Height", F(control.Height));
            if (control.Border.Visible) w.WriteAttributeString("Border", "1");
            Font font = FontOf(control);
            if (font != null)
            {
                w.WriteAttributeString("FontSize", F(font.Size));
                if (font.Bold) w.WriteAttributeString("Bold", "1");
            }
            string text = TextOf(control);
            if (text != null) w.WriteAttributeString("Text", text);
            TextBox tb = control as TextBox;
            if (tb != null)
            {
                if (tb.OutputFormat != null) w.WriteAttributeString("OutputFormat", tb.OutputFormat);
                if (tb.SummaryType != SummaryType.None) w.WriteAttributeString("SummaryType", ((int)tb.SummaryType).ToString());
                if (tb.SummaryRunning != SummaryRunning.None) w.WriteAttributeString("SummaryRunning", ((int)tb.SummaryRunning).ToString());
                if (tb.SummaryFunc != SummaryFunc.Sum) w.WriteAttributeString("SummaryFunc", ((int)tb.SummaryFunc).ToString());
            }
            w.WriteEndElement();
        }

        internal static Font FontOf(ARControl c)
        {
            if (c is TextBox) return ((TextBox)c).Font;
            if (c is Label) return ((Label)c).Font;
            if (c is CheckBox) return ((CheckBox)c).Font;
            return null;
        }

        internal static string TextOf(ARControl c)
        {
            if (c is TextBox) return ((TextBox)c).Text;
            if (c is Label) return ((Label)c).Text;
            if (c is CheckBox) return ((CheckBox)c).Text;
            return null;
        }

        private static string Attr(XmlElement e, string name) { return e.HasAttribute(name) ? e.GetAttribute(name) : null; }
        private static string F(float value) { return value.ToString(CultureInfo.InvariantCulture); }
        private static float Num(XmlElement e, string name, float fallback)
        {
            float value;
            return float.TryParse(e.GetAttribute(name), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : fallback;
        }
        #endregion

        #region Run
        private Page m_page;
        private float m_y;
        private int m_pageNumber;
        private readonly Dictionary<TextBox, List<double>> m_summaries = new Dictionary<TextBox, List<double>>();

        /// <summary>Runs every record of the data source through the sections into Document.Pages.</summary>
        public void Run(bool syncDocument)
        {
            if (ReportStart != null) ReportStart(this, EventArgs.Empty);
            m_document.Pages.Clear();
            m_summaries.Clear();
            m_pageNumber = 0;

            // Only an XMLDataSource supplies records in this stub, so a DataTable, DataSet or any
            // other DataSource gives a run with no records, while ActiveReports binds those
            // sources as well.
            XMLDataSource ds = DataSource as XMLDataSource;
            int count = 0;
            if (ds != null)
            {
                try { count = ds.Open(); }
                catch (Exception ex) { throw new ReportException(ex.Message); }
            }
            if (DataInitialize != null) DataInitialize(this, EventArgs.Empty);

            List<GroupHeader> headers = new List<GroupHeader>();
            List<Section> footers = new List<Section>();
            foreach (Section s in m_sections)
            {
                if (s is GroupHeader) headers.Add((GroupHeader)s);
                else if (s.Type == SectionType.GroupFooter) footers.Add(s);
            }
            footers.Reverse(); // footers stand innermost first: footers[i] closes headers[i]

            // Headers show the values of the first record, footers those of the last.
            if (count > 0) ds.MoveTo(0);
            NewPage(ds, Find(SectionType.ReportHeader));

            string[] keys = null;
            int records = 0;
            for (int r = 0; r < count; r++)
            {
                ds.MoveTo(r);
                FetchEventArgs fetch = new FetchEventArgs();
                if (FetchData != null) FetchData(this, fetch);
                if (fetch.EOF) break;

                string[] current = new string[headers.Count];
                for (int g = 0; g < headers.Count; g++)
                    current[g] = headers[g].DataField == null ? "" : (string)ds.Field(headers[g].DataField, false);
                int changed = 0;
                if (keys != null)
                {
                    changed = headers.Count;
                    for (int g = 0; g < headers.Count; g++)
                        if (current[g] != keys[g]) { changed = g; break; }
                    if (changed < headers.Count)
                    {
                        ds.MoveTo(r - 1);
                        for (int g = headers.Count - 1; g >= changed; g--)
                            if (g < footers.Count) Emit(footers[g], ds);
                        ds.MoveTo(r);
                    }
                }
                for (int g = changed; g < headers.Count; g++)
                {
                    ResetGroup(headers[g]);
                    if (g < footers.Count) ResetGroup(footers[g]);
                    Emit(headers[g], ds);
                }
                keys = current;
                Accumulate(ds);
                Emit(Find(SectionType.Detail), ds);
                records++;
            }
            if (records > 0)
            {
                ds.MoveTo(records - 1);
                for (int g = headers.Count - 1; g >= 0; g--)
                    if (g < footers.Count) Emit(footers[g], ds);
            }
            Emit(Find(SectionType.ReportFooter), ds);
            ClosePage(ds);
        }

        internal Section Find(SectionType type)
        {
            foreach (Section s in m_sections)
                if (s.Type == type) return s;
            return null;
        }

        private float PageHeight { get { return m_pageSettings.PaperHeight; } }
        private float Bottom
        {
            get
            {
                Section footer = Find(SectionType.PageFooter);
                return PageHeight - m_pageSettings.Margins.Bottom - (footer == null ? 0 : footer.Height);
            }
        }

        private void NewPage(XMLDataSource ds, Section reportHeader = null)
        {
            m_pageNumber++;
            m_page = new Page { Width = m_pageSettings.PaperWidth, Height = PageHeight };
            m_document.Pages.Add(m_page);
            m_y = m_pageSettings.Margins.Top;
            foreach (KeyValuePair<TextBox, List<double>> s in m_summaries)
                if (s.Key.SummaryType == SummaryType.PageTotal) s.Value.Clear();
            Place(reportHeader, ds);
            Place(Find(SectionType.PageHeader), ds);
        }

        private void ClosePage(XMLDataSource ds)
        {
            m_y = Bottom;
            Place(Find(SectionType.PageFooter), ds);
        }

        private void Emit(Section section, XMLDataSource ds)
        {
            if (section == null) return;
            if (m_y + section.Height > Bottom && m_y > m_pageSettings.Margins.Top + 0.001f)
            {
                ClosePage(ds);
                NewPage(ds);
            }
            Place(section, ds);
        }

        /// <summary>Raises Format, then places the section's controls with their values at the current height.</summary>
        private void Place(Section section, XMLDataSource ds)
        {
            if (section == null) return;
            section.RaiseFormat();
            if (section.Height > 0)
            {
                foreach (ARControl control in section.Controls)
                {
                    PageItem item = new PageItem
                    {
                        Left = m_pageSettings.Margins.Left + control.Left, Top = m_y + control.Top,
                        Width = control.Width, Height = control.Height, Border = control.Border.Visible
                    };
                    Font font = FontOf(control);
                    if (font != null) { item.FontSize = font.Size; item.Bold = font.Bold; }
                    if (control is Picture)
                    {
                        Field field = control.DataField == null ? null : m_fields[control.DataField];
                        item.Image = field != null ? field.Value as Image : ((Picture)control).Image;
                    }
                    else
                        item.Text = ValueOf(control, ds);
                    m_page.Items.Add(item);
                }
            }
            m_y += section.Height;
        }

        private string ValueOf(ARControl control, XMLDataSource ds)
        {
            TextBox tb = control as TextBox;
            if (tb == null || string.IsNullOrEmpty(tb.DataField))
                return TextOf(control);
            if (tb.SummaryType == SummaryType.PageCount)
                return m_pageNumber.ToString(CultureInfo.CurrentCulture);
            object value;
            if (tb.SummaryType != SummaryType.None)
                value = Summary(tb);
            else
            {
                Field field = m_fields[tb.DataField];
                value = field != null ? field.Value : (ds == null ? null : ds.Field(tb.DataField, false));
            }
            double number;
            if (!string.IsNullOrEmpty(tb.OutputFormat) && value is string &&
                double.TryParse((string)value, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                value = number;
            if (!string.IsNullOrEmpty(tb.OutputFormat) && value is double)
                return ((double)value).ToString(tb.OutputFormat, CultureInfo.CurrentCulture);
            return value == null ? "" : value.ToString();
        }

        private void Accumulate(XMLDataSource ds)
        {
            foreach (Section s in m_sections)
                foreach (ARControl c in s.Controls)
                {
                    TextBox tb = c as TextBox;
                    if (tb == null || tb.SummaryType == SummaryType.None || tb.SummaryType == SummaryType.PageCount || string.IsNullOrEmpty(tb.DataField))
                        continue;
                    List<double> values;
                    if (!m_summaries.TryGetValue(tb, out values))
                        m_summaries.Add(tb, values = new List<double>());
                    double number;
                    if (double.TryParse((string)ds.Field(tb.DataField, false), NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                        values.Add(number);
                    else if (tb.SummaryFunc == SummaryFunc.Count)
                        values.Add(0);
                }
        }

        private void ResetGroup(Section section)
        {
            foreach (ARControl c in section.Controls)
            {
                TextBox tb = c as TextBox;
                if (tb != null && m_summaries.ContainsKey(tb) && (tb.SummaryType == SummaryType.SubTotal || tb.SummaryRunning == SummaryRunning.Group))
                    m_summaries[tb].Clear();
            }
        }

        private double Summary(TextBox tb)
        {
            List<double> values;
            if (!m_summaries.TryGetValue(tb, out values) || values.Count == 0)
                return 0;
            double sum = 0, min = double.MaxValue, max = double.MinValue;
            foreach (double v in values) { sum += v; min = Math.Min(min, v); max = Math.Max(max, v); }
            switch (tb.SummaryFunc)
            {
                case SummaryFunc.Avg: return sum / values.Count;
                case SummaryFunc.Count: return values.Count;
                case SummaryFunc.Min: return min;
                case SummaryFunc.Max: return max;
                // Any other summary function, such as standard deviation or variance, falls back
                // to the plain sum in this stub, while ActiveReports computes each summary
                // function it defines.
                default: return sum;
            }
        }
        #endregion
    }
}
