// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): IProfType, the section of
// a beam. The values come from the host's profile database (eDSN.kPROFILES): ProfileMasterTable names
// the table of each section class, which holds one row per section. (The outline, gauge lines and
// DSTV values are in Stress/IProfType.Stress.cs.)
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IProfType
    {
        void createProfType(string sectionClass, string sectionName);
        string getSectionName();
        void getSectionClass(ref string sectionType, ref string sectionName, ref string typeNameText);
        string getSectionClass();
        string getRunname();
        string getKey();
        double getGeometricalData(eProfCommonData data);
        Point3d getTopFlangeCentroid(ICS3d physicalCS);
    }

    /// <summary>A section as the profile database gives it (read once per class and name).</summary>
    internal sealed partial class SectionData
    {
        // Columns of the section tables in the order of eProfCommonData 1..8.
        static readonly string[] s_columns =
        {
            "h = Height", "b = Width", "tw = Web thickness", "tf = Flange thickness",
            "r = Root radius", "A = Sectional Area", null, "G = Weight",
        };
        static readonly Dictionary<string, SectionData> s_cache = new Dictionary<string, SectionData>();

        internal string ClassName, TypeName, SectionName;
        internal readonly double[] Values = new double[s_columns.Length + 1];
        internal double W1, W2, W3;
        internal bool Exists;

        internal static SectionData Find(string sectionClass, string sectionName)
        {
            string key = sectionClass + "|" + sectionName;
            SectionData data;
            lock (s_cache)
            {
                if (!s_cache.TryGetValue(key, out data))
                {
                    data = new SectionData { ClassName = sectionClass ?? "", TypeName = sectionClass ?? "", SectionName = sectionName ?? "" };
                    data.Read();
                    s_cache[key] = data;
                }
            }
            return data;
        }

        void Read()
        {
            string connection = DotNetRoots.DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.kPROFILES);
            using (OdbcConnection con = new OdbcConnection(connection))
            {
                con.Open();
                string table = null;
                // Beams are created by class name or by its type name text.
                using (OdbcCommand cmd = new OdbcCommand("SELECT ClassName, TypeNameText, TableName FROM ProfileMasterTable WHERE ClassName = ? OR TypeNameText = ?", con))
                {
                    cmd.Parameters.AddWithValue("@c", ClassName);
                    cmd.Parameters.AddWithValue("@t", ClassName);
                    using (OdbcDataReader reader = cmd.ExecuteReader())
                    {
                        if (!reader.Read())
                            return;
                        ClassName = reader.GetString(0);
                        TypeName = reader.GetString(1);
                        table = reader.GetString(2);
                    }
                }
                using (OdbcCommand cmd = new OdbcCommand("SELECT * FROM [" + table + "] WHERE SectionName = ?", con))
                {
                    cmd.Parameters.AddWithValue("@s", SectionName);
                    using (OdbcDataReader reader = cmd.ExecuteReader())
                    {
                        if (!reader.Read())
                            return;
                        Exists = true;
                        for (int i = 0; i < s_columns.Length; i++)
                            if (s_columns[i] != null)
                                Values[i + 1] = Number(reader, s_columns[i]);
                        W1 = Number(reader, "W1");
                        W2 = Number(reader, "W2");
                        W3 = Number(reader, "W3");
                    }
                }
            }
        }

        static double Number(OdbcDataReader reader, string column)
        {
            int ordinal = reader.GetOrdinal(column);
            return reader.IsDBNull(ordinal) ? 0.0 : Convert.ToDouble(reader.GetValue(ordinal));
        }

        internal double H { get { return Values[1]; } }
        internal double B { get { return Values[2]; } }
        internal double Tf { get { return Values[4]; } }
        internal double Tw { get { return Values[3]; } }
        internal double Area { get { return Values[6]; } }

    }

    public partial class HostProfType : IProfType
    {
        SectionData m_data;

        string m_class { get { return m_data.ClassName; } }
        string m_section { get { return m_data.SectionName; } }

        /// <summary>The section of a class (internal name or type name text); a section the database
        /// does not hold has all values 0.</summary>
        public HostProfType(string sectionClass, string sectionName)
        {
            m_data = SectionData.Find(sectionClass, sectionName);
        }

        /// <summary>True when the profile database holds the section.</summary>
        public bool Exists { get { return m_data.Exists; } }

        /// <summary>Makes this object describe another section.</summary>
        public void createProfType(string sectionClass, string sectionName)
        {
            m_data = SectionData.Find(sectionClass, sectionName);
        }

        public string getSectionName() { return m_data.SectionName; }
        public string getSectionClass() { return m_data.ClassName; }
        public string getRunname() { return m_data.SectionName; }
        public string getKey() { return m_data.ClassName + "#" + m_data.SectionName; }

        /// <summary>The section's type code (I, U channel, W angle; R and O tubes), the section name and
        /// the class's type name text.</summary>
        public void getSectionClass(ref string sectionType, ref string sectionName, ref string typeNameText)
        {
            sectionType = "IUWRO".Substring((int)SectionShape, 1);
            sectionName = m_data.SectionName;
            typeNameText = m_data.TypeName;
        }

        /// <summary>The value of the section (mm, mm2, kg/m); 0 for data the section has not.</summary>
        public double getGeometricalData(eProfCommonData data)
        {
            int index = (int)data;
            return index > 0 && index < m_data.Values.Length ? m_data.Values[index] : 0.0;
        }

        /// <summary>The centre of the top flange's cross section, in the world, for a beam's physical
        /// coordinate system (z is the height direction).</summary>
        public Point3d getTopFlangeCentroid(ICS3d physicalCS)
        {
            double[] o = M.Of(physicalCS.Origin), z = M.Unit(M.Of(physicalCS.ZAxis));
            return M.Point(M.Add(o, M.Mul(z, m_data.H / 2.0 - m_data.Tf / 2.0)));
        }

        internal double Height { get { return m_data.H; } }
        internal double Width { get { return m_data.B; } }
        internal double Area { get { return m_data.Area; } }
    }
}
