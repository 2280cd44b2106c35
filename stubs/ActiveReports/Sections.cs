// Stand-in for the sections and report controls of the DataDynamics ActiveReports engine:
// only the members the project calls, kept as plain data that ActiveReport3 lays out.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace DataDynamics.ActiveReports
{
    public enum SectionType { ReportHeader, PageHeader, GroupHeader, Detail, GroupFooter, PageFooter, ReportFooter }

    public enum SummaryType { None, GrandTotal, SubTotal, PageTotal, PageCount }

    public enum SummaryRunning { None, Group, All }

    public enum SummaryFunc { Sum, Avg, Count, Min, Max }

    public class ReportException : Exception
    {
        public ReportException(string message) : base(message) { }
    }

    /// <summary>A report section: a band of controls, laid out once per occurrence.</summary>
    public abstract class Section
    {
        private readonly ControlCollection m_controls = new ControlCollection();
        public string Name { get; set; }
        public float Height { get; set; }
        public abstract SectionType Type { get; }
        public ControlCollection Controls { get { return m_controls; } }
        public event EventHandler Format;

        internal void RaiseFormat() { if (Format != null) Format(this, EventArgs.Empty); }

        internal static Section Create(SectionType type)
        {
            switch (type)
            {
                case SectionType.ReportHeader: return new ReportHeader();
                case SectionType.PageHeader: return new PageHeader();
                case SectionType.GroupHeader: return new GroupHeader();
                case SectionType.GroupFooter: return new GroupFooter();
                case SectionType.PageFooter: return new PageFooter();
                case SectionType.ReportFooter: return new ReportFooter();
                default: return new Detail();
            }
        }
    }

    public class ReportHeader : Section { public override SectionType Type { get { return SectionType.ReportHeader; } } }
    public class PageHeader : Section { public override SectionType Type { get { return SectionType.PageHeader; } } }
    public class Detail : Section { public override SectionType Type { get { return SectionType.Detail; } } }
    public class GroupFooter : Section { public override SectionType Type { get { return SectionType.GroupFooter; } } }
    public class PageFooter : Section { public override SectionType Type { get { return SectionType.PageFooter; } } }
    public class ReportFooter : Section { public override SectionType Type { get { return SectionType.ReportFooter; } } }

    public class GroupHeader : Section
    {
        public override SectionType Type { get { return SectionType.GroupHeader; } }
        /// <summary>A new group starts whenever this field's value changes between records.</summary>
        public string DataField { get; set; }
    }

    public class SectionCollection : IEnumerable
    {
        private readonly List<Section> m_list = new List<Section>();
        public int Count { get { return m_list.Count; } }
        public Section this[int index] { get { return m_list[index]; } }
        public Section this[string name] { get { return m_list.Find(s => s.Name == name); } }
        public void Add(Section section) { m_list.Add(section); }
        public void Insert(int index, Section section) { m_list.Insert(index, section); }
        public void RemoveAt(int index) { m_list.RemoveAt(index); }
        public void Clear() { m_list.Clear(); }
        public int IndexOf(Section section) { return m_list.IndexOf(section); }
        public IEnumerator GetEnumerator() { return m_list.GetEnumerator(); }
    }

    public class ControlCollection : IEnumerable
    {
        private readonly List<ARControl> m_list = new List<ARControl>();
        public int Count { get { return m_list.Count; } }
        public ARControl this[int index] { get { return m_list[index]; } }
        public void Add(ARControl control) { m_list.Add(control); }
        public void Remove(ARControl control) { m_list.Remove(control); }
        public bool Contains(ARControl control) { return m_list.Contains(control); }
        public IEnumerator GetEnumerator() { return m_list.GetEnumerator(); }
    }

    /// <summary>Line style of a control's frame; ToString lets a caller see a change.</summary>
    public class Border
    {
        public bool Visible { get; set; }
        public override string ToString() { return Visible ? "Solid" : "None"; }
    }

    /// <summary>A positioned control; positions and sizes are in inches.</summary>
    public abstract class ARControl
    {
        private readonly Border m_border = new Border();
        public string Name { get; set; }
        public virtual string DataField { get; set; }
        public Border Border { get { return m_border; } }
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
    }

    public class TextBox : ARControl
    {
        private Font m_font = new Font("Arial", 8f);
        public string Text { get; set; }
        public string OutputFormat { get; set; }
        public SummaryType SummaryType { get; set; }
        public SummaryRunning SummaryRunning { get; set; }
        public SummaryFunc SummaryFunc { get; set; }
        public Font Font { get { return m_font; } set { m_font = value; } }
        public string ClassName { get; set; } = "Normal";
        public StringAlignment Alignment { get; set; }
    }

    public class Label : ARControl
    {
        private Font m_font = new Font("Arial", 8f);
        public string Text { get; set; }
        public Font Font { get { return m_font; } set { m_font = value; } }
        public string ClassName { get; set; } = "Normal";
        public StringAlignment Alignment { get; set; }
    }

    public class CheckBox : ARControl
    {
        private Font m_font = new Font("Arial", 8f);
        public string Text { get; set; }
        public Font Font { get { return m_font; } set { m_font = value; } }
        public string ClassName { get; set; } = "Normal";
    }

    public class Picture : ARControl
    {
        public Image Image { get; set; }
    }

    public class Line : ARControl { }

    /// <summary>A calculated field of the report; FetchData fills its value per record.</summary>
    public class Field
    {
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class FieldCollection
    {
        private readonly Dictionary<string, Field> m_fields = new Dictionary<string, Field>();
        public Field this[string name] { get { Field f; m_fields.TryGetValue(name, out f); return f; } }
        public void Add(string name) { if (!m_fields.ContainsKey(name)) m_fields.Add(name, new Field { Name = name }); }
    }

    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class Margins
    {
        public float Left { get; set; } = 0.5f;
        public float Right { get; set; } = 0.5f;
        public float Top { get; set; } = 0.5f;
        public float Bottom { get; set; } = 0.5f;
    }

    /// <summary>Paper of the report in inches.</summary>
    public class PageSettings
    {
        private readonly Margins m_margins = new Margins();
        public Document.PageOrientation Orientation { get; set; }
        public float PaperWidth { get; set; } = 8.27f;
        public float PaperHeight { get; set; } = 11.69f;
        public System.Drawing.Printing.PaperKind PaperKind { get; set; } = System.Drawing.Printing.PaperKind.A4;
        public Margins Margins { get { return m_margins; } }
    }
}
