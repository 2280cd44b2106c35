// Stand-in for the host's DSCROOTSCOMLib type library: token evaluation (GenericString, StringArray,
// StringWrap, eEntry). A GenericString holds named tokens with values; create() replaces every
// "%Name" in a StringWrap's text (Name: letters, digits, '_') by the value of token Name. A token
// that holds no value, or is not known, stays as written; "%%" gives "%".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace DSCROOTSCOMLib
{
    public enum eEntry
    {
        STR_ADEF_NONE = 0,
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00012"), CoClass(typeof(StringWrapClass))]
    public partial interface StringWrap
    {
        string text { get; set; }
    }

    public partial class StringWrapClass : StringWrap
    {
        public virtual string text { get; set; }
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00014"), CoClass(typeof(StringArrayClass))]
    public partial interface StringArray
    {
        void setLength(int length);
        void sAppend(ref string value);
    }

    public partial class StringArrayClass : StringArray
    {
        internal readonly List<string> m_items = new List<string>();

        public virtual void setLength(int length)
        {
            while (m_items.Count > length)
                m_items.RemoveAt(m_items.Count - 1);
            while (m_items.Count < length)
                m_items.Add("");
        }

        public virtual void sAppend(ref string value)
        {
            m_items.Add(value);
        }
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00016"), CoClass(typeof(GenericStringClass))]
    public partial interface GenericString
    {
        void addToken(ref string token);
        void setStringsArray(StringArray tokens);
        void sAddSEntry(ref string token, ref string value, eEntry entry);
        void sAddLEntry(ref string token, ref int value, eEntry entry);
        void sAddDEntry(ref string token, ref double value, eEntry entry, ref string format);
        void create(StringWrap text);
    }

    public partial class GenericStringClass : GenericString
    {
        // token -> value; null while a token is declared but holds no value
        readonly Dictionary<string, string> m_values = new Dictionary<string, string>();

        public virtual void addToken(ref string token)
        {
            if (!m_values.ContainsKey(token))
                m_values[token] = null;
        }

        public virtual void setStringsArray(StringArray tokens)
        {
            foreach (string token in ((StringArrayClass)tokens).m_items)
            {
                string name = token;
                addToken(ref name);
            }
        }

        public virtual void sAddSEntry(ref string token, ref string value, eEntry entry)
        {
            m_values[token] = value ?? "";
        }

        public virtual void sAddLEntry(ref string token, ref int value, eEntry entry)
        {
            m_values[token] = value.ToString(CultureInfo.InvariantCulture);
        }

        public virtual void sAddDEntry(ref string token, ref double value, eEntry entry, ref string format)
        {
            m_values[token] = string.IsNullOrEmpty(format) ? value.ToString(CultureInfo.InvariantCulture) : value.ToString(format, CultureInfo.InvariantCulture);
        }

        public virtual void create(StringWrap text)
        {
            string source = text.text ?? "";
            StringBuilder result = new StringBuilder();
            int i = 0;
            while (i < source.Length)
            {
                if (source[i] != '%')
                {
                    result.Append(source[i++]);
                    continue;
                }
                if (i + 1 < source.Length && source[i + 1] == '%')
                {
                    result.Append('%');
                    i += 2;
                    continue;
                }
                int end = i + 1;
                while (end < source.Length && (char.IsLetterOrDigit(source[end]) || source[end] == '_'))
                    end++;
                string name = source.Substring(i + 1, end - i - 1);
                string value;
                if (name.Length > 0 && m_values.TryGetValue(name, out value) && value != null)
                    result.Append(value);
                else
                    result.Append(source, i, end - i);
                i = end;
            }
            text.text = result.ToString();
        }
    }
}
