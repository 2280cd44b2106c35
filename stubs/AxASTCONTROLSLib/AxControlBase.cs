// Stand-in for the host's ActiveX control library as the AxImp namespace AxASTCONTROLSLib: managed
// WinForms controls (an AxHost cannot be shown under Mono). This file holds what every control shares:
// OcxState, which the designers set from their .resx (null when the .resx holds none; the stand-ins keep
// no state in it), ISupportInitialize for the designers' BeginInit/EndInit, and the database read.
using System;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace AxASTCONTROLSLib
{
    public class AxControlBase : UserControl, ISupportInitialize
    {
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public void BeginInit() { }

        public void EndInit() { }

        int m_quiet;

        /// <summary>Makes a change of the control's own lists that raises no event.</summary>
        internal void Quietly(Action change)
        {
            m_quiet++;
            try { change(); }
            finally { m_quiet--; }
        }

        /// <summary>Calls onUser when the user (not the control or the page) changes a list's choice.</summary>
        internal void OnUserChange(ComboBox box, Action onUser)
        {
            box.SelectedIndexChanged += (s, e) => { if (m_quiet == 0) Quietly(onUser); };
        }

        /// <summary>Rows of a query on a host database (ODBC, parameters by position). A database or
        /// table that is not there gives no rows, so the control stays usable and keeps its value.</summary>
        internal static DataTable Query(eDSN dsn, string sql, params object[] args)
        {
            DataTable table = new DataTable();
            try
            {
                using (OdbcConnection conn = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(dsn)))
                using (OdbcCommand cmd = new OdbcCommand(sql, conn))
                {
                    foreach (object arg in args)
                        cmd.Parameters.AddWithValue("p" + cmd.Parameters.Count, arg);
                    conn.Open();
                    using (OdbcDataReader reader = cmd.ExecuteReader())
                        table.Load(reader);
                }
            }
            catch (OdbcException ex)
            {
                System.Diagnostics.Trace.WriteLine("AxASTCONTROLSLib: " + ex.Message + " (" + sql + ")");
            }
            return table;
        }

        /// <summary>Fills a list with the distinct first-column values of a query.</summary>
        internal static void Fill(ComboBox box, eDSN dsn, string sql, params object[] args)
        {
            box.Items.Clear();
            foreach (DataRow row in Query(dsn, sql, args).Rows)
                if (row[0] != DBNull.Value && !box.Items.Contains(Convert.ToString(row[0])))
                    box.Items.Add(Convert.ToString(row[0]));
        }

        /// <summary>Selects a text in a list; a text the list lacks is added, so a stored value is kept.</summary>
        internal static void Select(ComboBox box, string text)
        {
            if (string.IsNullOrEmpty(text)) { box.SelectedIndex = -1; return; }
            int index = box.Items.IndexOf(text);
            if (index < 0) index = box.Items.Add(text);
            box.SelectedIndex = index;
        }

        /// <summary>Keeps a list's choice where the list offers it, else takes the first entry (or keeps
        /// the choice when the list is empty).</summary>
        internal static void KeepOrFirst(ComboBox box, string current)
        {
            if (current != null && box.Items.Contains(current) || box.Items.Count == 0)
                Select(box, current);
            else
                box.SelectedIndex = 0;
        }
    }
}
