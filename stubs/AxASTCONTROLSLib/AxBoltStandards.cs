// Stand-in for the host's bolt picker (AxASTCONTROLSLib.AxBoltStandards): four lists, standard, set,
// material and diameter, filled from the bolt catalogue SetOfBolts(Standard, Set, Material, Diameter);
// each list offers what the choices before it allow. A value the catalogue lacks is kept and shown.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace AxASTCONTROLSLib
{
    /// <summary>
    /// Each list offers what the lists before it allow: a user pick in one list refills every list
    /// after it, then raises that list's event, and setting BoltStandard, BoltSet or BoltMaterial
    /// selects the value and refills the later lists the same way. Diameters are held as
    /// invariant-culture text, both from the catalogue and from the setter, so the getter parses
    /// them back with that culture.
    /// </summary>
    [DefaultEvent("BoltStandardChanged")]
    public class AxBoltStandards : AxControlBase
    {
        const eDSN Catalogue = eDSN.SETSOFBOLTS;
        readonly ComboBox m_standard = NewList(), m_set = NewList(), m_material = NewList(), m_diameter = NewList();

        public event EventHandler BoltStandardChanged;
        public event EventHandler BoltSetChanged;
        public event EventHandler BoltMaterialChanged;
        public event EventHandler BoltDiameterChanged;

        public AxBoltStandards()
        {
            TableLayoutPanel panel = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, RowCount = 4 };
            panel.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            panel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            AddRow(panel, "Standard", m_standard);
            AddRow(panel, "Set", m_set);
            AddRow(panel, "Material", m_material);
            AddRow(panel, "Diameter", m_diameter);
            Controls.Add(panel);
            Size = new Size(250, 116);

            Quietly(() => Fill(m_standard, Catalogue, "SELECT DISTINCT [Standard] FROM SetOfBolts ORDER BY [Standard]"));
            OnUserChange(m_standard, () => { FillSets(); Raise(BoltStandardChanged); });
            OnUserChange(m_set, () => { FillMaterials(); Raise(BoltSetChanged); });
            OnUserChange(m_material, () => { FillDiameters(); Raise(BoltMaterialChanged); });
            OnUserChange(m_diameter, () => Raise(BoltDiameterChanged));
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string BoltStandard
        {
            get { return (string)m_standard.SelectedItem; }
            set { Quietly(() => { Select(m_standard, value); FillSets(); }); }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string BoltSet
        {
            get { return (string)m_set.SelectedItem; }
            set { Quietly(() => { Select(m_set, value); FillMaterials(); }); }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string BoltMaterial
        {
            get { return (string)m_material.SelectedItem; }
            set { Quietly(() => { Select(m_material, value); FillDiameters(); }); }
        }

        /// <summary>Diameter in millimetres, 0 when none is chosen.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public double BoltDiameter
        {
            get { return m_diameter.SelectedItem == null ? 0 : double.Parse((string)m_diameter.SelectedItem, CultureInfo.InvariantCulture); }
            set { Quietly(() => Select(m_diameter, value.ToString(CultureInfo.InvariantCulture))); }
        }

        // Each refill keeps the current choice of the list it refills (KeepOrFirst).
        void FillSets()
        {
            string current = BoltSet;
            Fill(m_set, Catalogue, "SELECT DISTINCT [Set] FROM SetOfBolts WHERE [Standard] = ? ORDER BY [Set]", BoltStandard ?? "");
            KeepOrFirst(m_set, current);
            FillMaterials();
        }

        void FillMaterials()
        {
            string current = BoltMaterial;
            Fill(m_material, Catalogue, "SELECT DISTINCT [Material] FROM SetOfBolts WHERE [Standard] = ? AND [Set] = ? ORDER BY [Material]",
                BoltStandard ?? "", BoltSet ?? "");
            KeepOrFirst(m_material, current);
            FillDiameters();
        }

        void FillDiameters()
        {
            string current = (string)m_diameter.SelectedItem;
            m_diameter.Items.Clear();
            foreach (System.Data.DataRow row in Query(Catalogue, "SELECT DISTINCT [Diameter] FROM SetOfBolts WHERE [Standard] = ? AND [Set] = ? AND [Material] = ? ORDER BY [Diameter]",
                BoltStandard ?? "", BoltSet ?? "", BoltMaterial ?? "").Rows)
                m_diameter.Items.Add(Convert.ToDouble(row[0]).ToString(CultureInfo.InvariantCulture));
            KeepOrFirst(m_diameter, current);
        }

        void Raise(EventHandler handler)
        {
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        static ComboBox NewList()
        {
            return new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Fill };
        }

        static void AddRow(TableLayoutPanel panel, string caption, ComboBox box)
        {
            panel.Controls.Add(new Label { Text = caption, AutoSize = true, Anchor = AnchorStyles.Left });
            panel.Controls.Add(box);
        }
    }
}
