// Stand-in for the DataDynamics ActiveReports document: the pages a report run produced, each a
// list of placed texts and pictures, drawn with GDI+ and kept as .rdf in a plain XML form.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Xml;

namespace DataDynamics.ActiveReports.Document
{
    public enum PageOrientation { Default, Portrait, Landscape }

    public enum RdfFormat { ARNet, CompleteRdfFormat }

    public class Printer
    {
        public string PrinterName { get; set; }
        public System.Drawing.Printing.PaperSize PaperSize { get; set; }
    }

    /// <summary>One placed element of a page, position and size in inches.</summary>
    public class PageItem
    {
        public float Left, Top, Width, Height;
        public string Text;
        public bool Bold;
        public float FontSize = 8f;
        public bool Border;
        public Image Image;
    }

    public class Page
    {
        private readonly List<PageItem> m_items = new List<PageItem>();
        public float Width { get; set; }
        public float Height { get; set; }
        public List<PageItem> Items { get { return m_items; } }

        /// <summary>Draws the page scaled into the rectangle.</summary>
        public void Draw(Graphics g, RectangleF rect)
        {
            float sx = rect.Width / Width, sy = rect.Height / Height;
            g.FillRectangle(Brushes.White, rect);
            foreach (PageItem item in m_items)
            {
                RectangleF r = new RectangleF(rect.X + item.Left * sx, rect.Y + item.Top * sy, item.Width * sx, item.Height * sy);
                if (item.Image != null)
                    g.DrawImage(item.Image, r);
                if (!string.IsNullOrEmpty(item.Text))
                {
                    float size = Math.Max(1f, item.FontSize / 72f * sy);
                    using (Font font = new Font("Arial", size, item.Bold ? FontStyle.Bold : FontStyle.Regular, GraphicsUnit.Pixel))
                        g.DrawString(item.Text, font, Brushes.Black, r);
                }
                if (item.Border)
                    g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height);
            }
        }

        /// <summary>The page's texts as lines: items sharing a top position form one line, left to right.</summary>
        public List<List<PageItem>> Lines()
        {
            List<PageItem> texts = m_items.FindAll(i => !string.IsNullOrEmpty(i.Text));
            texts.Sort((a, b) => a.Top != b.Top ? a.Top.CompareTo(b.Top) : a.Left.CompareTo(b.Left));
            List<List<PageItem>> lines = new List<List<PageItem>>();
            foreach (PageItem item in texts)
            {
                if (lines.Count == 0 || Math.Abs(lines[lines.Count - 1][0].Top - item.Top) > 0.01f)
                    lines.Add(new List<PageItem>());
                lines[lines.Count - 1].Add(item);
            }
            return lines;
        }
    }

    public class PagesCollection : IEnumerable
    {
        private readonly List<Page> m_pages = new List<Page>();
        public int Count { get { return m_pages.Count; } }
        public Page this[int index] { get { return m_pages[index]; } }
        public void Add(Page page) { m_pages.Add(page); }
        public void Clear() { m_pages.Clear(); }
        public IEnumerator GetEnumerator() { return m_pages.GetEnumerator(); }
    }

    public class Document
    {
        private readonly PagesCollection m_pages = new PagesCollection();
        private readonly Printer m_printer = new Printer();

        public Document() : this("ARNet Document") { }
        public Document(string name) { Name = name; }

        public string Name { get; set; }
        public PagesCollection Pages { get { return m_pages; } }
        public Printer Printer { get { return m_printer; } }

        public void Save(string path, RdfFormat format)
        {
            XmlWriterSettings settings = new XmlWriterSettings { Indent = true };
            using (XmlWriter w = XmlWriter.Create(path, settings))
            {
                w.WriteStartElement("Document");
                w.WriteAttributeString("Name", Name);
                foreach (Page page in m_pages)
                {
                    w.WriteStartElement("Page");
                    w.WriteAttributeString("Width", F(page.Width));
                    w.WriteAttributeString("Height", F(page.Height));
                    foreach (PageItem item in page.Items)
                    {
                        w.WriteStartElement("Item");
                        w.WriteAttributeString("Left", F(item.Left));
                        w.WriteAttributeString("Top", F(item.Top));
                        w.WriteAttributeString("Width", F(item.Width));
                        w.WriteAttributeString("Height", F(item.Height));
                        w.WriteAttributeString("FontSize", F(item.FontSize));
                        if (item.Bold) w.WriteAttributeString("Bold", "1");
                        if (item.Border) w.WriteAttributeString("Border", "1");
                        if (item.Image != null && format == RdfFormat.CompleteRdfFormat)
                        {
                            using (MemoryStream ms = new MemoryStream())
                            {
                                item.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                                w.WriteAttributeString("Image", Convert.ToBase64String(ms.ToArray()));
                            }
                        }
                        w.WriteString(item.Text ?? "");
                        w.WriteEndElement();
                    }
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }
        }

        /// <summary>
        /// Reads only the XML that Save above writes; a binary .rdf written by ActiveReports makes
        /// XmlDocument.Load throw, whereas the library's Load reads such files.
        /// </summary>
        public void Load(string path)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(path);
            if (doc.DocumentElement == null || doc.DocumentElement.Name != "Document")
                throw new ReportException("Not a report document: " + path);
            m_pages.Clear();
            Name = doc.DocumentElement.GetAttribute("Name");
            foreach (XmlElement p in doc.DocumentElement.SelectNodes("Page"))
            {
                Page page = new Page { Width = P(p, "Width"), Height = P(p, "Height") };
                foreach (XmlElement i in p.SelectNodes("Item"))
                {
                    PageItem item = new PageItem
                    {
                        Left = P(i, "Left"), Top = P(i, "Top"), Width = P(i, "Width"), Height = P(i, "Height"),
                        FontSize = P(i, "FontSize"), Bold = i.GetAttribute("Bold") == "1",
                        Border = i.GetAttribute("Border") == "1", Text = i.InnerText
                    };
                    if (i.HasAttribute("Image"))
                        item.Image = Image.FromStream(new MemoryStream(Convert.FromBase64String(i.GetAttribute("Image"))));
                    page.Items.Add(item);
                }
                m_pages.Add(page);
            }
        }

        private static string F(float value) { return value.ToString(CultureInfo.InvariantCulture); }
        private static float P(XmlElement e, string name)
        {
            float value;
            float.TryParse(e.GetAttribute(name), NumberStyles.Float, CultureInfo.InvariantCulture, out value);
            return value;
        }
    }
}
