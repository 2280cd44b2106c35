// Stand-in for the host's profile picker (AxASTCONTROLSLib.AxAstComboProfile): section classes and their
// sections from the profile catalogue, ProfileMasterTable (TypeNameText = class, TableName = its section
// table) and the section tables (SectionName). The classes offered are those given with
// AppendAcceptedClass, or all classes of the catalogue when none is given. With UseFilterClass a class
// list is shown and the section list offers that class's sections; without it the section list offers
// the sections of every class offered. A class or section the catalogue lacks is kept and shown.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace AxASTCONTROLSLib
{
    [DefaultEvent("ProfileChanged")]
    public class AxAstComboProfile : AxControlBase
    {
        const eDSN Catalogue = eDSN.kPROFILES;
        readonly ComboBox m_class = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Left, Width = 150, Visible = false };
        readonly ComboBox m_section = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Fill };
        readonly List<string> m_accepted = new List<string>();
        // class of each section in the section list
        readonly Dictionary<string, string> m_classOfSection = new Dictionary<string, string>();
        bool m_useFilterClass;

        /// <summary>Raised when the user picks another class or section.</summary>
        public event EventHandler ProfileChanged;

        public AxAstComboProfile()
        {
            Controls.Add(m_section);
            Controls.Add(m_class);
            Size = new Size(300, 21);
            Quietly(FillClasses);
            OnUserChange(m_class, () => { FillSections(null); Raise(); });
            OnUserChange(m_section, Raise);
        }

        public void AppendAcceptedClass(string newAcceptedClass)
        {
            if (!m_accepted.Contains(newAcceptedClass))
                m_accepted.Add(newAcceptedClass);
            Quietly(FillClasses);
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool UseFilterClass
        {
            get { return m_useFilterClass; }
            set { m_useFilterClass = value; m_class.Visible = value; Quietly(() => FillSections(CurrentSection)); }
        }

        /// <summary>Kept for the pages; the section list always offers every section of its classes.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool ShowHideAllSections { get; set; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string CurrentClass
        {
            get
            {
                string cls;
                if (!m_useFilterClass && CurrentSection != null && m_classOfSection.TryGetValue(CurrentSection, out cls))
                    return cls;
                return (string)m_class.SelectedItem;
            }
            set { Quietly(() => { Select(m_class, value); FillSections(CurrentSection); }); }
        }

        /// <summary>Section name; a section of another class offered selects that class.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string CurrentSection
        {
            get { return (string)m_section.SelectedItem; }
            set { Quietly(() => SetSection(value)); }
        }

        void SetSection(string value)
        {
            if (m_useFilterClass && !string.IsNullOrEmpty(value) && !m_section.Items.Contains(value))
                foreach (string cls in m_class.Items)
                    if (Sections(cls).Contains(value))
                    {
                        Select(m_class, cls);
                        FillSections(null);
                        break;
                    }
            Select(m_section, value);
        }

        void FillClasses()
        {
            string current = (string)m_class.SelectedItem;
            if (m_accepted.Count > 0)
            {
                m_class.Items.Clear();
                m_class.Items.AddRange(m_accepted.ToArray());
            }
            else
                Fill(m_class, Catalogue, "SELECT [TypeNameText] FROM ProfileMasterTable ORDER BY [TypeNameText]");
            KeepOrFirst(m_class, current);
            FillSections(CurrentSection);
        }

        void FillSections(string current)
        {
            m_section.Items.Clear();
            m_classOfSection.Clear();
            foreach (string cls in m_class.Items)
                if (!m_useFilterClass || cls == (string)m_class.SelectedItem)
                    foreach (string section in Sections(cls))
                        if (!m_classOfSection.ContainsKey(section))
                        {
                            m_classOfSection.Add(section, cls);
                            m_section.Items.Add(section);
                        }
            KeepOrFirst(m_section, current);
        }

        // sections of each class, read once per program run
        static readonly Dictionary<string, List<string>> s_sections = new Dictionary<string, List<string>>();

        static List<string> Sections(string sectionClass)
        {
            List<string> sections;
            if (s_sections.TryGetValue(sectionClass, out sections))
                return sections;
            s_sections[sectionClass] = sections = new List<string>();
            DataTable master = Query(Catalogue, "SELECT [TableName] FROM ProfileMasterTable WHERE [TypeNameText] = ?", sectionClass);
            if (master.Rows.Count > 0)
                foreach (DataRow row in Query(Catalogue, "SELECT [SectionName] FROM [" + Convert.ToString(master.Rows[0][0]).Replace("]", "") + "]").Rows)
                    sections.Add(Convert.ToString(row[0]));
            return sections;
        }

        void Raise()
        {
            if (ProfileChanged != null)
                ProfileChanged(this, EventArgs.Empty);
        }
    }
}
