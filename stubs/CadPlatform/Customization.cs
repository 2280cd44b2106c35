// Stand-in for the CAD platform's customization file (the main menu file with the partial menu
// files it loads). The file is a small XML document:
//   <CustomizationSection><PartialCuiFile>C:\Menus\Extra.cuix</PartialCuiFile>...</CustomizationSection>
using System.Collections.Specialized;
using System.Xml;

namespace Autodesk.AutoCAD.Customization
{
    public class CustomizationSection
    {
        private readonly string m_FileName;
        private readonly XmlDocument m_Document = new XmlDocument();
        private readonly StringCollection m_PartialCuiFiles = new StringCollection();
        private bool m_IsModified;

        /// <summary>Opens a customization file; throws when it is missing or unreadable.</summary>
        public CustomizationSection(string fileName)
        {
            m_FileName = fileName;
            m_Document.Load(fileName);
            foreach (XmlNode node in m_Document.DocumentElement.SelectNodes("PartialCuiFile"))
                m_PartialCuiFiles.Add(node.InnerText);
        }

        public StringCollection PartialCuiFiles
        {
            get { return m_PartialCuiFiles; }
        }

        public bool IsModified
        {
            get { return m_IsModified; }
        }

        /// <summary>Unloads a partial menu file; false when this file does not load it.</summary>
        public bool RemovePartialMenu(string fileName)
        {
            if (!m_PartialCuiFiles.Contains(fileName))
                return false;
            m_PartialCuiFiles.Remove(fileName);
            foreach (XmlNode node in m_Document.DocumentElement.SelectNodes("PartialCuiFile"))
                if (node.InnerText == fileName)
                {
                    m_Document.DocumentElement.RemoveChild(node);
                    break;
                }
            m_IsModified = true;
            return true;
        }

        public void Save()
        {
            m_Document.Save(m_FileName);
            m_IsModified = false;
        }
    }
}
