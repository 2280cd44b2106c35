// Stand-in for the DataDynamics ActiveReports export filters: each writes the texts of a
// Document's pages, line by line, into a plain file of its format (TIFF draws the pages).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Text;
using DataDynamics.ActiveReports.Document;

namespace DataDynamics.ActiveReports.Export.Text
{
    public class TextExport
    {
        public Encoding Encoding { get; set; } = new UTF8Encoding(false);

        /// <summary>One text line per page line, items padded to their column (10 characters per inch).</summary>
        public void Export(Document.Document document, string filePath)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(filePath)));
            using (StreamWriter w = new StreamWriter(filePath, false, Encoding))
            {
                foreach (Page page in document.Pages)
                {
                    foreach (List<PageItem> line in page.Lines())
                    {
                        StringBuilder sb = new StringBuilder();
                        foreach (PageItem item in line)
                        {
                            int column = (int)Math.Round(item.Left * 10);
                            if (sb.Length < column) sb.Append(' ', column - sb.Length);
                            else if (sb.Length > 0) sb.Append(' ');
                            sb.Append(item.Text);
                        }
                        w.WriteLine(sb.ToString());
                    }
                    w.WriteLine("\f");
                }
            }
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Html
{
    /// <summary>
    /// Writes texts only, as bare table rows, dropping positions and images, while the library's
    /// HTML export keeps the page layout and its pictures.
    /// </summary>
    public class HtmlExport
    {
        /// <summary>One table per page, one row per page line.</summary>
        public void Export(Document.Document document, string filePath)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(filePath)));
            using (StreamWriter w = new StreamWriter(filePath, false, new UTF8Encoding(false)))
            {
                w.WriteLine("<html><head><meta charset=\"utf-8\"><title>" + WebUtility.HtmlEncode(document.Name) + "</title></head><body>");
                foreach (Page page in document.Pages)
                {
                    w.WriteLine("<table>");
                    foreach (List<PageItem> line in page.Lines())
                    {
                        w.Write("<tr>");
                        foreach (PageItem item in line)
                            w.Write(item.Bold ? "<td><b>" + WebUtility.HtmlEncode(item.Text) + "</b></td>" : "<td>" + WebUtility.HtmlEncode(item.Text) + "</td>");
                        w.WriteLine("</tr>");
                    }
                    w.WriteLine("</table><hr/>");
                }
                w.WriteLine("</body></html>");
            }
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Xls
{
    /// <summary>
    /// Writes SpreadsheetML text, while the library's XlsExport writes a binary Excel workbook, so
    /// a file from this stub is XML whatever its extension.
    /// </summary>
    public class XlsExport
    {
        public bool RemoveVerticalSpace { get; set; }
        /// <summary>
        /// Export never reads this in the stub, so setting it has no effect, whereas in the library
        /// it lets rows size to their content.
        /// </summary>
        public bool AutoRowHeight { get; set; }

        /// <summary>A SpreadsheetML workbook: one worksheet row per page line, one cell per item.</summary>
        public void Export(Document.Document document, string filePath)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(filePath)));
            using (StreamWriter w = new StreamWriter(filePath, false, new UTF8Encoding(false)))
            {
                w.WriteLine("<?xml version=\"1.0\"?>");
                w.WriteLine("<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">");
                w.WriteLine("<Worksheet ss:Name=\"Report\"><Table>");
                foreach (Page page in document.Pages)
                {
                    foreach (List<PageItem> line in page.Lines())
                    {
                        w.Write("<Row>");
                        foreach (PageItem item in line)
                        {
                            double number;
                            bool isNumber = double.TryParse(item.Text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out number);
                            w.Write("<Cell><Data ss:Type=\"" + (isNumber ? "Number" : "String") + "\">" + WebUtility.HtmlEncode(item.Text) + "</Data></Cell>");
                        }
                        w.WriteLine("</Row>");
                    }
                    if (!RemoveVerticalSpace) w.WriteLine("<Row/>");
                }
                w.WriteLine("</Table></Worksheet></Workbook>");
            }
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Rtf
{
    public class RtfExport
    {
        public void Export(Document.Document document, string filePath)
        {
            using (StreamWriter w = new StreamWriter(filePath, false, Encoding.ASCII))
            {
                w.WriteLine(@"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\fs16");
                foreach (Page page in document.Pages)
                {
                    foreach (List<PageItem> line in page.Lines())
                    {
                        StringBuilder sb = new StringBuilder();
                        foreach (PageItem item in line)
                            sb.Append(Escape(item.Text)).Append(@"\tab ");
                        w.WriteLine(sb.ToString() + @"\par");
                    }
                    w.WriteLine(@"\page");
                }
                w.WriteLine("}");
            }
        }

        private static string Escape(string text)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c > 127) sb.Append(@"\u" + (int)c + "?");
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Pdf
{
    /// <summary>
    /// Writes only texts, all in Helvetica, and drops images, borders and bold, while the library's
    /// PDF export draws the whole page.
    /// </summary>
    public class PdfExport
    {
        /// <summary>A PDF with one page per document page, its texts in Helvetica at their positions.</summary>
        public void Export(Document.Document document, string filePath)
        {
            List<string> objects = new List<string>();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add(null); // page tree, written when the pages are known
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>");
            List<int> pageIds = new List<int>();
            foreach (Page page in document.Pages)
            {
                StringBuilder content = new StringBuilder();
                foreach (PageItem item in page.Items)
                {
                    if (string.IsNullOrEmpty(item.Text)) continue;
                    float x = item.Left * 72, y = (page.Height - item.Top) * 72 - item.FontSize;
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "BT /F1 {0} Tf {1:0.##} {2:0.##} Td ({3}) Tj ET\n",
                        item.FontSize, x, y, item.Text.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)"));
                }
                objects.Add("<< /Length " + Encoding.GetEncoding(1252).GetByteCount(content.ToString()) + " >>\nstream\n" + content + "endstream");
                objects.Add(string.Format(System.Globalization.CultureInfo.InvariantCulture,
                    "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0:0.##} {1:0.##}] /Resources << /Font << /F1 3 0 R >> >> /Contents {2} 0 R >>",
                    page.Width * 72, page.Height * 72, objects.Count));
                pageIds.Add(objects.Count);
            }
            objects[1] = "<< /Type /Pages /Kids [" + string.Join(" ", pageIds.ConvertAll(id => id + " 0 R")) + "] /Count " + pageIds.Count + " >>";

            Encoding enc = Encoding.GetEncoding(1252);
            using (FileStream fs = new FileStream(filePath, FileMode.Create))
            {
                List<long> offsets = new List<long>();
                Action<string> write = s => { byte[] b = enc.GetBytes(s); fs.Write(b, 0, b.Length); };
                write("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++)
                {
                    offsets.Add(fs.Position);
                    write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
                }
                long xref = fs.Position;
                write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
                foreach (long offset in offsets) write(offset.ToString("0000000000") + " 00000 n \n");
                write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Tiff
{
    /// <summary>
    /// Writes a separate single-page file for each page, while the library's TiffExport puts all
    /// pages into one multipage TIFF at filePath.
    /// </summary>
    public class TiffExport
    {
        /// <summary>Draws every page at 100 dpi; one .tif per page after the first gets a page number suffix.</summary>
        public void Export(Document.Document document, string filePath)
        {
            for (int i = 0; i < document.Pages.Count; i++)
            {
                Page page = document.Pages[i];
                using (Bitmap bmp = new Bitmap(Math.Max(1, (int)(page.Width * 100)), Math.Max(1, (int)(page.Height * 100))))
                {
                    using (Graphics g = Graphics.FromImage(bmp))
                        page.Draw(g, new RectangleF(0, 0, bmp.Width, bmp.Height));
                    string path = i == 0 ? filePath : Path.ChangeExtension(filePath, null) + "_" + (i + 1) + Path.GetExtension(filePath);
                    bmp.Save(path, ImageFormat.Tiff);
                }
            }
        }
    }
}
