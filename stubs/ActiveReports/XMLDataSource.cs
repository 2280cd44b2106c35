// Stand-in for the DataDynamics ActiveReports XML data source: the records are the nodes that
// RecordsetPattern selects in the FileURL document; a field is an XPath relative to the record.
using System.Xml;

namespace DataDynamics.ActiveReports.DataSources
{
    public class XMLDataSource
    {
        private XmlNodeList m_records;
        private int m_current = -1;

        public string FileURL { get; set; }
        public string RecordsetPattern { get; set; }

        internal int Open()
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(FileURL);
            m_records = doc.SelectNodes(RecordsetPattern);
            m_current = -1;
            return m_records.Count;
        }

        internal void MoveTo(int index) { m_current = index; }

        /// <summary>
        /// The nodes the XPath selects from the current record when asNodeList is true,
        /// otherwise the text of the first of them ("" when none).
        /// </summary>
        public object Field(string name, bool asNodeList)
        {
            if (m_records == null || m_current < 0 || m_current >= m_records.Count || string.IsNullOrEmpty(name))
                return asNodeList ? null : "";
            XmlNodeList nodes;
            try { nodes = m_records[m_current].SelectNodes(name); }
            catch (System.Xml.XPath.XPathException) { return asNodeList ? null : ""; }
            if (asNodeList)
                return nodes;
            return nodes.Count > 0 ? nodes[0].InnerText : "";
        }
    }
}
