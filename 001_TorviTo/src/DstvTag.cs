/*
 * Holds one DSTV tag definition read from a database row: key, run name, type, editable flag,
 * field length, decimal count and value. The row constructor maps each column and the copy
 * constructor clones another tag. Every member is read-only except Value, so a caller can change a
 * copy's value without touching the source tag.
 */
using System;

namespace TorviTo
{
    public class DstvTag
    {
        private int m_nKey;
        private string m_strRunName;
        private string m_strType;
        private int m_nEditable;
        private int m_nLength;
        private int m_nDecimal;
        private string m_strValue;

        public DstvTag(System.Data.DataRow row)
        {
            // The row must have all seven columns read below. A key that is null or not an integer
            // leaves the key at 0.
            Int32.TryParse(row["Key"].ToString(), out m_nKey);

            // Database nulls in the text columns become empty strings, so RunName, Type and Value
            // are never null after this constructor.
            m_strRunName = "";
            if (!row.IsNull("RunName"))
            {

                m_strRunName = (string)row["RunName"];
            }

            m_strType = "";
            if (!row.IsNull("Type"))
            {
                m_strType = (string)row["Type"];
            }

            if (!row.IsNull("Editable"))
            {
                // This unboxes directly, so the Editable column must hold an Int32 or the cast
                // throws InvalidCastException.
                m_nEditable = (int)row["Editable"];
            }

            if (!row.IsNull("Length"))
            {
                // Length and Decimal stay 0 when null or not an integer; for example "8.5" gives
                // 0.
                Int32.TryParse(row["Length"].ToString(), out m_nLength);
            }

            if (!row.IsNull("Decimal"))
            {
                Int32.TryParse(row["Decimal"].ToString(), out m_nDecimal);
            }

            m_strValue = "";
            if (!row.IsNull("Value"))
            {
                m_strValue = (string)row["Value"];
            }

        }

        public DstvTag(DstvTag source)
        {
            m_nKey = source.Key;
            m_strRunName = source.RunName;
            m_strType = source.Type;
            m_nEditable = source.Editable;
            m_nLength = source.Length;
            m_nDecimal = source.Decimal;
            m_strValue = source.Value;
        }

        public Int32 Key
        {
            get { return m_nKey; }
        }

        public String RunName
        {
            get { return m_strRunName; }
        }

        public String Type
        {
            get { return m_strType; }
        }

        public Int32 Editable
        {
            get { return m_nEditable; }
        }

        public Boolean isEditable
        {
            // Any nonzero value counts as editable, so both 1 and -1 give true.
            get { return (m_nEditable != 0); }
        }

        public Int32 Length
        {
            get { return m_nLength; }
        }

        public Int32 Decimal
        {
            get { return m_nDecimal; }
        }

        public String Value
        {
            get { return m_strValue; }
            set { m_strValue = value; }
        }
    }
}
