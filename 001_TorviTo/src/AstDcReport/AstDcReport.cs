/*
 * Builds an in-memory report of named sections, each holding an ordered list of text lines, and
 * serializes it as XML. AstDcReportWriter owns the section array, so StartReport must run first
 * because it creates that array. After that, addSection appends a section and addLine appends to
 * the most recently added one. writeXml renders everything into a UTF-16 string, and the file
 * overload writes that string to disk.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;


namespace AstDcReport
{
    class DcReportSection
    {

        string m_sectionName;
        string[] m_sectionLines;

        public DcReportSection(string sectionName)
        {
            m_sectionName = sectionName;
            m_sectionLines = new string[0];
        }

        /// <summary>
        /// Grows the array by one on each call, so adding n lines copies O(n²) elements in total;
        /// returns the new line count, e.g. 3 after the third call.
        /// </summary>
        public int addLine(string text)
        {
            Array.Resize<string>(ref m_sectionLines, m_sectionLines.Length + 1);
            m_sectionLines[m_sectionLines.Length - 1] = text;
            return m_sectionLines.Length;
        }

        /// <summary>
        /// Emits one Section element with a name child followed by one item child per line, in
        /// insertion order.
        /// </summary>
        public void writeXml(XmlTextWriter writer)
        {
            writer.WriteStartElement("Section");
            writer.WriteElementString("name", m_sectionName);
            foreach (string s in m_sectionLines)
            {
                writer.WriteElementString("item", s);
            }
            writer.WriteEndElement();
        }
    }
    
    public class AstDcReportWriter : AstDcReportInterface
    {
        DcReportSection[] m_sections;

        string m_ReportName;

        public int StartReport(string reportName)
        {
            m_ReportName = reportName;
            m_sections = new DcReportSection[0];

            return 0;
        }

        public int addSection(string sectionName)
        {
            DcReportSection newSection = new DcReportSection(sectionName);
            Array.Resize<DcReportSection>(ref m_sections, m_sections.Length + 1);
            m_sections[m_sections.Length - 1] = newSection;
            return 0;
        }

        public int addLine(string text)
        {
            // A line has nowhere to go until addSection has run, so -1 signals that the call was
            // dropped.
            if(m_sections.Length == 0)
            {
                return -1;
            }
            return m_sections[m_sections.Length-1].addLine(text);
        }

        public string writeXml()
        {
            MemoryStream stream = new MemoryStream();

            XmlTextWriter writer = new XmlTextWriter(stream, Encoding.Unicode);

            writer.WriteStartDocument();
            writer.WriteComment("Xml by Welvidex");
            writer.WriteStartElement("DcReport"); // Root Element

            foreach (DcReportSection section in m_sections)
            {
                section.writeXml(writer);
            }


            writer.WriteEndElement();
            writer.WriteEndDocument();

            writer.Flush();
            // Rewinds so the reader starts at the beginning of the flushed UTF-16 bytes rather
            // than at the end.
            stream.Position = 0;
            String bufferstr = new StreamReader(stream, Encoding.Unicode).ReadToEnd();
            writer.Close();
            return bufferstr;
        }

        public int writeXml(string fileName)
        {
            string xmlString = writeXml();
            if (xmlString == null)
            {
                return -1;
            }

            FileStream fileStream;
            fileStream = File.Create(fileName);
            byte[] bArray = (new UnicodeEncoding()).GetBytes(xmlString);

            fileStream.Write(bArray, 0, bArray.Length);
            fileStream.Close();
            // Returns the character count of the XML string, not the number of bytes written,
            // which is twice as many under UnicodeEncoding.
            return xmlString.Length;
        }

    }

}
