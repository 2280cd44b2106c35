// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the filers. IFiler holds a
// rule's saved data in memory: a version and a flat list of items (a named item is stored as its
// name followed by its value), read back in order; item attributes are kept by name.
// IRuleExportFiler records what a rule exports (each value with its kind).
using System;
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IFiler
    {
        void writeVersion(int version);
        int readVersion();
        void writeItem(object value, string name = null);
        object readItem(string name = null);
        int Length();
        object getData(int index);
        void setItemAttr(int attribute, string name);
        int getItemAttr(string name);
    }

    public partial class FilerClass : IFiler
    {
        readonly List<object> m_items = new List<object>();
        readonly Dictionary<string, int> m_attributes = new Dictionary<string, int>();
        int m_version;
        int m_readPosition;

        public void writeVersion(int version) { m_version = version; }
        public int readVersion() { return m_version; }

        public void writeItem(object value, string name = null)
        {
            if (name != null)
            {
                int at = IndexOfName(name);
                if (at >= 0)
                {
                    m_items[at + 1] = value;
                    return;
                }
                m_items.Add(name);
            }
            m_items.Add(value);
        }

        /// <summary>The next item in the order written; with a name, the value written under it.</summary>
        public object readItem(string name = null)
        {
            if (name != null)
            {
                int at = IndexOfName(name);
                if (at < 0)
                    throw new KeyNotFoundException("No item " + name + " in the filer.");
                return m_items[at + 1];
            }
            if (m_readPosition >= m_items.Count)
                throw new InvalidOperationException("Read past the end of the filer.");
            return m_items[m_readPosition++];
        }

        int IndexOfName(string name)
        {
            for (int i = 0; i + 1 < m_items.Count; i++)
                if (m_items[i] is string && (string)m_items[i] == name)
                    return i;
            return -1;
        }

        public int Length() { return m_items.Count; }
        public object getData(int index) { return m_items[index]; }
        public void setItemAttr(int attribute, string name) { m_attributes[name] = attribute; }

        public int getItemAttr(string name)
        {
            int attribute;
            m_attributes.TryGetValue(name, out attribute);
            return attribute;
        }

        /// <summary>Starts reading from the first item again.</summary>
        public void Rewind() { m_readPosition = 0; }
    }

    public partial interface IRuleExportFiler
    {
        void ExportData(object data, eRuleExportDataType dataType);
    }

    public partial class RuleExportFilerClass : IRuleExportFiler
    {
        public readonly List<KeyValuePair<object, eRuleExportDataType>> Items = new List<KeyValuePair<object, eRuleExportDataType>>();

        public void ExportData(object data, eRuleExportDataType dataType)
        {
            Items.Add(new KeyValuePair<object, eRuleExportDataType>(data, dataType));
        }
    }
}
