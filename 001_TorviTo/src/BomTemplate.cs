using System;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace TorviTo
{
    /// <summary>
    /// Summary description for BomTemplate.
    /// </summary>
    public class BomTemplate : IDisposable
    {
        /// <summary>
        /// The order of steps matters here: the template row must be loaded before
        /// readReportTypeInfo runs, because that method needs both the parsed definition and
        /// m_nReportCategory to choose between the DSTV and the layout settings.
        /// </summary>
        public BomTemplate(int nTemplateKey, eReportLocation _Location, int nExtractKey, string strDirectory, string strName)
        {

            // Clears the static token collection held by BomDbAccess before this template is
            // loaded.
            BomDbAccess.m_TokensCollection = null;

            // Both arrays start empty rather than null, so the later Array.Resize growth and the
            // foreach loops over them work without null checks.
            m_SectionTokens = new System.Collections.ArrayList[0];
            m_UpdReqObjData = new UpdReqUsedObjData[0];

            // Strips a ".dwg" suffix in any letter case, for example "Frame.DWG" becomes "Frame".
            // ModelName is later joined into folder paths such as
            // ModelDirectory\ModelName\extracts.
            if (strName.EndsWith(".dwg",StringComparison.InvariantCultureIgnoreCase))
                strName = strName.Remove(strName.Length-4);

            m_strModelName = strName;
            m_strModelDirectory = strDirectory;
            m_Location = _Location;
            m_nTemplateKey = nTemplateKey;
            m_nModelExtractKey = nExtractKey;

            string strReportDefinition;

            // Fills the run name, the report-type key, the definition XML text and the category
            // from the stored template for this location and key.
            BomDbAccess.loadTemplate(_Location, m_nTemplateKey, out m_strTemplateRunName, out m_nReportTypeKey, out strReportDefinition, out m_nReportCategory);

            // An empty definition leaves m_ReportDefinitionXml null, so isValid is false and
            // readReportTypeInfo returns at once, leaving every setting at its default.
            if (strReportDefinition.Length > 0)
            {
                m_ReportDefinitionXml = new XmlDocument();
                try
                {
                    m_ReportDefinitionXml.LoadXml(strReportDefinition);
                }
                catch (XmlException)
                {
                    // A malformed definition is treated like an empty one: the document is
                    // dropped, and isValid reports false.
                    m_ReportDefinitionXml = null;
                }
            }

            readReportTypeInfo();
        }

            #region Class Properties
        public int TemplateKey
        {
            get
            {
                return this.m_nTemplateKey;
            }
        }
        public string TemplateRunName
        {
            get
            {
                return this.m_strTemplateRunName;
            }
        }
        /// <summary>
        /// System-location templates can't be edited unless BomDbAccess.DSCMode is on. Templates
        /// from any other location are always editable.
        /// </summary>
        public bool IsReadOnly
        {
            get
            {
                return (Location == eReportLocation.kSystem && !TorviTo.BomDbAccess.DSCMode);
            }
        }
        public string SavedFilePath
        {
            get
            {
                return m_SavedFilePath;
            }
            set
            {
                m_SavedFilePath = value;
            }
        }
        public string ModelName
        {
            get
            {
                return m_strModelName;
            }
        }
        public string ModelDirectory
        {
            get
            {
                return m_strModelDirectory;
            }
        }
        /// <summary>
        /// Category 2 selects the DSTV path in readReportTypeInfo, ProcessModelExtract,
        /// readTemplateMappings and ShowBom.
        /// </summary>
        public bool IsDstvTemplate
        {
            get
            {
                return m_nReportCategory == 2;
            }
        }
        public DataDynamics.ActiveReports.Document.Document ARDocument 
        {
            // Reads the document of whichever report ShowBom created last, because ShowBom
            // replaces rpt on every call.
            get { return rpt.Document; }
        }
        public eReportLocation Location
        {
            set { m_Location = value; }
            get { return m_Location; }
        }
        /// <summary>
        /// Structured and main-parts lists read SItem records and every other type reads item
        /// records. ShowBom chooses its own pattern from BomModelExtractRepr.isTemplateStructured
        /// and does not read this property.
        /// </summary>
        public string RecordsetPattern
        {
            get
            {
                if (m_nTemplateType == eTemplateType.kStructuredList ||
                    m_nTemplateType == eTemplateType.kMainPartsList)
                    return "//SItem";

                return "//item";
            }
        }

        public bool isValid
        {
            get
            {
                // Requires both a parsed document and a root element. Callers such as
                // readReportTypeInfo and readTemplateMappings check this before they touch the
                // XML.
                return (this.m_ReportDefinitionXml != null && this.m_ReportDefinitionXml.DocumentElement != null);
            }
        }

        public XmlNode ReportTypeNode
        {
            get
            {
                // The XPath starts at the document root, so this returns null when the layout has
                // no ReportType element. It throws when the definition failed to load, because
                // m_ReportDefinitionXml is then null.
                return m_ReportDefinitionXml.SelectSingleNode("//ActiveReportsLayout/ReportType");
            }
        }
        public XmlDocument ReportDefinitionXml
        {
            get
            {
                return m_ReportDefinitionXml;
            }
        }
        public MemoryStream ReportStream
        {
            get
            {
                // Works on a clone so that removing the ReportType element, which holds this
                // program's own settings, leaves the stored definition whole. Only the plain
                // layout is handed to ActiveReports.
                XmlDocument reportDefinitionXmlForStream = (XmlDocument)m_ReportDefinitionXml.Clone();

                XmlNode reportTypeNodeForRemoving = reportDefinitionXmlForStream.SelectSingleNode("//ActiveReportsLayout/ReportType");
                if (reportTypeNodeForRemoving != null)
                    reportTypeNodeForRemoving.ParentNode.RemoveChild(reportTypeNodeForRemoving);

                // Each get builds a new stream with the XML encoded as UTF-16 (Encoding.Unicode),
                // and the caller must close it.
                return new MemoryStream(System.Text.Encoding.Unicode.GetBytes(reportDefinitionXmlForStream.InnerXml));
            }
        }

        public int PresentItemMask
        {
            get
            {
                return m_nPresentItemMask;
            }
            set
            {
                // Besides keeping the mask in memory, the setter writes it into the VisibleItems
                // element, so the value is saved with the definition. The "//" search covers the
                // whole document, not just ReportTypeNode, and a new element is appended under
                // ReportTypeNode only when none exists anywhere.
                m_nPresentItemMask = value;

                XmlNode nodeForVisibleItems = ReportTypeNode.SelectSingleNode("//" + BomDbAccess.kVisibleItemsNode);
                if (null == nodeForVisibleItems)
                {
                    nodeForVisibleItems = ReportDefinitionXml.CreateNode(XmlNodeType.Element, BomDbAccess.kVisibleItemsNode, "");
                    ReportTypeNode.AppendChild(nodeForVisibleItems);
                }

                nodeForVisibleItems.InnerXml = m_nPresentItemMask.ToString();
            }
        }

        public int ModelExtractKey
        {
            get
            {
                return m_nModelExtractKey;
            }
        }

        public int ReportTypeKey
        {
            get
            {
                return m_nReportTypeKey;
            }
        }

        public int ReportCategory
        {
            get
            {
                return m_nReportCategory;
            }
        }
        #endregion

        #region Class members
        private int m_nTemplateKey;
        private string m_strTemplateRunName;
        private string m_SavedFilePath;
        private string m_strModelName;
        private string m_strModelDirectory;
        private XmlDocument m_ReportDefinitionXml;
        /// <summary>
        /// Each element is a list whose entry 0 is a section name and whose other entries are the
        /// DataField values of that section's token text boxes. getTokens4EachSection fills it, and
        /// Section_Format matches sections against it by name.
        /// </summary>
        private System.Collections.ArrayList[] m_SectionTokens;
        /// <summary>
        /// Holds one entry per object id with the data fields that object was shown with.
        /// Section_Format and addTokensForItemsInAssembly grow it, and
        /// processTokensFromUpdReqObjData normalises its tokens.
        /// </summary>
        private UpdReqUsedObjData[] m_UpdReqObjData;
        private int m_nReportTypeKey;
        private int m_nReportCategory;

        /// <summary>
        /// Holds the DSTV text produced by writeDstv. In RDF mode ShowBom writes it next to the
        /// saved RDF path.
        /// </summary>
        public string m_strDstvResult = "";
        /// <summary>
        /// ShowBom replaces this report on every run. Dispose releases whichever instance is held
        /// at that time.
        /// </summary>
        private DataDynamics.ActiveReports.ActiveReport3 rpt = new DataDynamics.ActiveReports.ActiveReport3();

        private BomUnits m_BomUnits = new BomUnits();

        /// <summary>
        /// Read from the template's start-level node. The value 2 on structured or main-parts lists
        /// turns m_bAssemblyLevelPresent off.
        /// </summary>
        private int m_nStartLevel = 1;
        /// <summary>
        /// Set to kDstv for DSTV templates, otherwise read from the report-type node. It decides
        /// the recordset, the layout adjustments and the token mapping.
        /// </summary>
        private eTemplateType m_nTemplateType = eTemplateType.kNormal;
        private bool m_bAssemblyLevelPresent = true;
        /// <summary>
        /// Default summation names for beams and gratings. A template node of the same kind
        /// overrides each one, and all three are passed to FillModelExtractRepr.
        /// </summary>
        private string m_strSumBeam = "%" + BomDbAccess.kIName;
        private string m_strSumPlate = BomDbAccess.DefaultSumPlate;
        private string m_strSumGrating = "%" + BomDbAccess.kIName;
        private string m_strXSL = "";
        private string m_strTag = "";

        /// <summary>
        /// Keys are running numbers as strings ("0", "1", ...) and values are mapping keys found in
        /// control data fields. The map is passed by ref into FillModelExtractRepr.
        /// </summary>
        private Dictionary<string, object> m_TemplateMappings = new Dictionary<string, object>();

        public BomDstvTemplate m_DstvTemplate;
        private eReportLocation m_Location;
        private int m_nModelExtractKey;
        /// <summary>
        /// Turned on when any NodesD element holds a key node reading IPNUM, in any letter case.
        /// </summary>
        private bool m_bUseIPNumFromMp = false;
        /// <summary>
        /// A sum of ePresenteItemOptions flags. It comes from the VisibleItems node, or is built in
        /// code for DSTV templates.
        /// </summary>
        private int m_nPresentItemMask;

        /// <summary>
        /// A COM object that collects selection objects and used tokens. ShowBom creates a new one
        /// at the start of each run.
        /// </summary>
        private DSCROOTSCOMLib.UpdReqDerivedObject m_UpdDerivedObject
            = new DSCROOTSCOMLib.UpdReqDerivedObjectClass();
        /// <summary>
        /// The root of the logic group tree returned by WriteXml or writeDstv. findAllUsedTokens
        /// walks it to learn each object's main part.
        /// </summary>
        public BomLogicGroupTop m_LogicGroupTop = null;
        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        public void Dispose()
        {
            // Passing true lets rpt be disposed, and SuppressFinalize stops the finalizer from
            // running the cleanup a second time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (! disposed)
            {
                // When called from the finalizer, disposing is false and the managed report is not
                // touched, since it may already have been finalised.
                if (disposing)
                {
                    rpt.Dispose();
                }
            }
            disposed = true;
        }
        private bool disposed = false;

        ~BomTemplate()
        {
            Dispose(false);
        }

        public DSCROOTSCOMLib.UpdReqDerivedObject UpdDerivedObject()
        {
            // Returns the object held right now. ShowBom swaps in a new one, so the tokens of a
            // run can only be read after that run.
            return m_UpdDerivedObject;
        }


        #region Model Extract methods

        /// <summary>
        /// Returns false only when the extract file is missing. A failed XSL transform throws; a
        /// failed XML load still goes on and returns true.
        /// </summary>
        public bool ProcessModelExtract(string _extractFilePath)
        {
            // Stays false only on the missing-file branch. Every path through the File.Exists
            // branch that does not throw sets it to true.
            bool success = false;

            if (File.Exists(_extractFilePath))
            {
                XmlDocument extractRepr = new XmlDocument();

                // When no XSL file exists, TransformXSL returns the input path unchanged, so the
                // original extract is loaded directly.
                string strTransformedPath = TransformXSL(_extractFilePath);
                try
                {
                    extractRepr.Load(strTransformedPath);
                }
                catch (XmlException)
                {
                }

                // Receives both the original extract path and the loaded, possibly transformed,
                // document, along with the settings read by readReportTypeInfo. The mapping
                // dictionary goes in by ref.
                BomModelExtractRepr.FillModelExtractRepr(_extractFilePath, extractRepr, m_nPresentItemMask, m_nTemplateType, m_bAssemblyLevelPresent, m_bUseIPNumFromMp, m_strSumBeam, m_strSumPlate, m_strSumGrating, ref m_TemplateMappings, m_strTag);

                // Copies every selection object found in the extract onto the derived object
                // before the tokens are collected.
                foreach (string strObjId in BomModelExtractRepr.m_SelectionObjs)
                    m_UpdDerivedObject.AddSelectionObj(strObjId);

                BomModelExtractRepr.SetTemplateName(m_strTemplateRunName);

                if (IsDstvTemplate)
                {
                    // The two trackers are static, so they are cleared before writeDstv refills
                    // them. Otherwise data from an earlier run would leak into
                    // findAllDstvUsedTokens.
                    BomDstvGlobalItemTracker.resetAll();
                    BomUpdReqUsedObjDataTracker.resetAll();

                    // writeDstv fills m_DstvTemplate and the DSTV text, and it also returns the
                    // logic tree.
                    m_LogicGroupTop = BomModelExtractRepr.writeDstv(ref this.m_BomUnits, ref this.m_DstvTemplate, out this.m_strDstvResult);
                }
                else
                {
                	
                    // Summary names are filled in before WriteXml, whose logic tree
                    // findAllUsedTokens later walks.
                    BomModelExtractRepr.FillSummaryNameForGlobalObjects(ref this.m_BomUnits);

                    m_LogicGroupTop = BomModelExtractRepr.WriteXml(ref m_BomUnits);
                }
                success = true;

                // Only the TemporaryXML.xml written by TransformXSL is deleted. When no transform
                // ran, the paths are equal and the original extract stays.
                if (strTransformedPath!=_extractFilePath)
                    File.Delete(strTransformedPath);
            }

			return success;
        }

        private void readReportTypeInfo()
        {
            if (! this.isValid)
                return;

            // Stays null on the DSTV branch, so ReadUnits and the three BomSorting constructors at
            // the end receive null for DSTV templates.
            XmlNode reportTypeNode = null;

            if(IsDstvTemplate)
            {
                    this.m_DstvTemplate = new TorviTo.BomDstvTemplate(this.m_ReportDefinitionXml);
                    this.m_nTemplateType = eTemplateType.kDstv;

                    // The mask is built by adding flag values. It always includes the listed
                    // options and then at most one bolt-assembly option: 2 selects special
                    // exploding, 1 selects plain exploding, and any other value adds neither.
                    m_nPresentItemMask = 1; //position number.
                    m_nPresentItemMask += (int)ePresenteItemOptions.kItemQuantityOption;
                    m_nPresentItemMask += (int)ePresenteItemOptions.kItemMaterialOption;
                    m_nPresentItemMask += (int)ePresenteItemOptions.kItemAssemblyPosNum;
                    m_nPresentItemMask += (int)ePresenteItemOptions.kRemoveItemDuplicate;
                    m_nPresentItemMask += (int)ePresenteItemOptions.kVisibleProfileSurface;
                    m_nPresentItemMask += (int)ePresenteItemOptions.kSummationOption;
                    if (this.m_DstvTemplate.UseExplodedBoltAssemblies == 2)
                        m_nPresentItemMask += (int)ePresenteItemOptions.kUseSpecialBoltAssemblyExploding;
                    else if (this.m_DstvTemplate.UseExplodedBoltAssemblies == 1)
                        m_nPresentItemMask += (int)ePresenteItemOptions.kUseExplodedBoltAssemblyOption;
            }
            else
            {
                // Without a ReportType element the method returns before the units and sorters are
                // set, so the static sorters from an earlier template stay in place.
                reportTypeNode = ReportTypeNode;
                if (null == reportTypeNode)
                    return;

                // A "//" query searches the whole document, not only below reportTypeNode.
                // int.Parse throws if the node text is not a whole number.
                XmlNode startLevel = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kStartLevelNode);
                if (null != startLevel)
                    m_nStartLevel = int.Parse(startLevel.InnerXml);

                XmlNode templateType = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kReportTypeType);
                if (null != templateType)
                    m_nTemplateType = (eTemplateType)int.Parse(templateType.InnerXml);

                // The template type must be read before this check. Start level 2 on a structured
                // or main-parts list means the report has no assembly level, and that flag is
                // passed on to FillModelExtractRepr.
                if (m_nTemplateType == eTemplateType.kStructuredList ||
                    m_nTemplateType == eTemplateType.kMainPartsList)
                {
                    if (m_nStartLevel == 2)
                        m_bAssemblyLevelPresent = false;
                }

                XmlNode SumBeam = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kSumBeamNode);
                if (null != SumBeam) m_strSumBeam = SumBeam.InnerXml;

                XmlNode SumPlate = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kSumPlateNode);
                if (null != SumPlate) m_strSumPlate = SumPlate.InnerXml;

                XmlNode SumGrating = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kSumGratingNode);
                if (null != SumGrating) m_strSumGrating = SumGrating.InnerXml;

                // The names are read only while SteelObjectNames is empty. The array is then made
                // as long as the template's list and written by index.
                if (BomDbAccess.SteelObjectNames.Length == 0)
                {
                    // SteelObjectNames is static, so the first template read fills it for all
                    // later templates.
                    XmlNodeList ObjectNodes = reportTypeNode.SelectNodes("//" + BomDbAccess.kObjectNamesNode + "/" + BomDbAccess.kObjectNode);
                    // The array gets one slot per object node. A node without the name attribute
                    // leaves its slot null.
                    BomDbAccess.SteelObjectNames = new string[ObjectNodes.Count];
                    for (int i = 0; i < ObjectNodes.Count; i++)
                    {
                        XmlAttribute attribute = BomUtils.FindAttributeByName(ObjectNodes[i].Attributes, BomDbAccess.kNameAttribute);
                        if (null != attribute)
                            BomDbAccess.SteelObjectNames[i] = attribute.InnerXml;
                    }
                }

                // The search stops at the first key node reading IPNUM, in any letter case. The
                // inner break leaves the key loop, and the outer check leaves the NodesD loop.
                XmlNodeList nodesD = reportTypeNode.SelectNodes("//NodesD");

                foreach (XmlNode node in nodesD)
                {
                    XmlNodeList keyNodes = node.SelectNodes(BomDbAccess.kKeyNode);
                    foreach (XmlNode keyNode in keyNodes)
                    {
                        if (keyNode.InnerXml.Length > 0 && keyNode.InnerXml.ToUpper() == "IPNUM")
                        {
                            m_bUseIPNumFromMp = true;
                            break;
                        }
                    }

                    if (m_bUseIPNumFromMp)
                        break;
                }

                XmlNode XSLNode = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kXSLNode);
                if (null != XSLNode)
                   m_strXSL = XSLNode.InnerXml;

                XmlNode nodeTag = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kTagNode);
                if (null != nodeTag)
                    m_strTag = nodeTag.InnerXml;

                // An explicit VisibleItems node sets the whole mask. Without one, the mask keeps
                // its earlier value.
                XmlNode VisibleItemsNode = reportTypeNode.SelectSingleNode("//" + BomDbAccess.kVisibleItemsNode);
                if (null != VisibleItemsNode)
                    m_nPresentItemMask = int.Parse(VisibleItemsNode.InnerXml);
            }

            // Runs for both branches. The item sorter is built with false and the main-part and
            // detail sorters with true, and all three are static fields shared by every template.
            this.m_BomUnits.ReadUnits(reportTypeNode);
            BomItem.SPSorting = new BomSorting(reportTypeNode, false);
            BomMainPart.  MPSorting = new BomSorting(reportTypeNode, true);
            BomItem      .DSorting = new BomSorting(reportTypeNode, true);
        }

        #endregion

        #region Template methods
        /// <summary>
        /// The output always goes to TemporaryXML.xml beside the extract, overwriting any earlier
        /// one. A transform error is passed on to the caller, so a returned path holds the
        /// transformed data.
        /// </summary>
        private string TransformXSL(string modelExtractPath)
        {
            // An empty m_strXSL produces a path ending in a backslash, which names a folder, so
            // File.Exists is false and the input path is returned untransformed.
            string strToReturn = modelExtractPath;
            string XSLFullPath = RegistryUtility.XSLTPath + "\\" + m_strXSL;

            bool bFileExists = File.Exists(XSLFullPath);
            if (bFileExists)
            {
                // The COM helper is released on both the success and the failure path. The catch
                // releases it before rethrowing so that no reference is left behind.
                DSCROOTSCOMLib.XsltUtils util = new DSCROOTSCOMLib.XsltUtilsClass();
                util.searchPath = RegistryUtility.XSLTPath;
                // The output file name is fixed, so each transform replaces the file left by the
                // previous one in the same folder.
                strToReturn = Path.GetDirectoryName(modelExtractPath) + "\\TemporaryXML.xml";

                try
                {
                    util.transform(modelExtractPath, m_strXSL, strToReturn);
                }
                catch (Exception)
                {
                    Marshal.ReleaseComObject(util);
                    throw;
                }

                Marshal.ReleaseComObject(util);
            }
            return strToReturn;
        }

        private void makeNecessaryTemplateAdjustemens()
        {
             // Sections without controls are collapsed to zero height for every template type,
             // before the early return for normal templates.
             foreach (DataDynamics.ActiveReports.Section section in rpt.Sections)
             {
                 if (section.Controls.Count == 0)
                     section.Height = 0;
             }

            if (m_nTemplateType == eTemplateType.kNormal)
                return;

            // Without an assembly level, a layout with two or more group headers loses its second
            // group header and the first group footer at or after that index. Example:
            // [PageHeader, GH0, GH1, Detail, GF1, GF0] drops GH1 at index 2. The search from index
            // 2 then finds GF1 at index 3 in [PageHeader, GH0, Detail, GF1, GF0], giving
            // [PageHeader, GH0, Detail, GF0].
            if (!BomModelExtractRepr.isAssemblyLevelPresent())
            {
                int nCounter = 0;
                foreach (DataDynamics.ActiveReports.Section section in rpt.Sections)
                {
                    if (section.Type == DataDynamics.ActiveReports.SectionType.GroupHeader)
                        nCounter++;
                }

                if (nCounter > 1)
                {
                    bool bSkipOne = false;

                    int i = 0;
                    // After the break, i is the index of the removed header, which is where the
                    // footer search below begins. If no second header was found, i equals the
                    // section count and the footer loop does nothing.
                    for (i = 0; i < rpt.Sections.Count; i++)
                    {
                        if (rpt.Sections[i].Type == DataDynamics.ActiveReports.SectionType.GroupHeader)
                        {

                            if (bSkipOne)
                            {
                                rpt.Sections.RemoveAt(i);
                                break;
                            }

                            bSkipOne = true;
                        }
                    }

                    for (int j = i; j < rpt.Sections.Count; j++)
                    {
                        if (rpt.Sections[j].Type == DataDynamics.ActiveReports.SectionType.GroupFooter)
                        {
                            rpt.Sections.RemoveAt(j);
                            break;
                        }
                    }
                }
            }
            // Group headers are counted again because the block above may have removed one.
            int nFirstGroupHeader = -1;
            int nGroupHeadersCount = 0;
            for (int i = 0; i < rpt.Sections.Count; i++)
            {
                if (rpt.Sections[i].Type == DataDynamics.ActiveReports.SectionType.GroupHeader)
                {
                    nGroupHeadersCount++;
                    if (nFirstGroupHeader == -1)
                        nFirstGroupHeader = i;
                }
            }

            // With several headers and an assembly level, the first header is grouped on the
            // assembly field three levels up. Its controls with a single-level relative field are
            // moved two levels further up, for example "../X" becomes "../../../X". Fields that
            // already contain "../../" are left as they are.
            if (nGroupHeadersCount > 1)
            {
                if(nFirstGroupHeader >= 0)
                {
                    DataDynamics.ActiveReports.GroupHeader gh = (DataDynamics.ActiveReports.GroupHeader)rpt.Sections[nFirstGroupHeader];
                    string strDF = gh.DataField;
                    if (strDF!=null && BomModelExtractRepr.isAssemblyLevelPresent())
                    {
                        gh.DataField = "../../../" + BomDbAccess.kMAssembly;
                        foreach(DataDynamics.ActiveReports.ARControl control in rpt.Sections[nFirstGroupHeader].Controls)
                        {
                            string strDataField = control.DataField;
                                if (strDataField != null && strDataField.IndexOf("../../")==-1 && strDataField.IndexOf("..")!=-1)
                                    control.DataField = "../../" + control.DataField;
                        }
                    }
                }
            }
            else
            {
                // With exactly one header, it is grouped on the group field one level up. Its
                // controls and every group footer's controls whose field contains "../../../" lose
                // their first six characters, so "../../../X" becomes "../X".
                if(nGroupHeadersCount == 1 && nFirstGroupHeader >= 0)
                {
                    DataDynamics.ActiveReports.GroupHeader gh = (DataDynamics.ActiveReports.GroupHeader)rpt.Sections[nFirstGroupHeader];
                    string strDF = gh.DataField;
                    if (strDF != null)
                    {
                        gh.DataField = "../" + BomDbAccess.kMGroup;
                        foreach (DataDynamics.ActiveReports.ARControl control in rpt.Sections[nFirstGroupHeader].Controls)
                        {
                            string strDataField = control.DataField;
                            if (strDataField != null && strDataField.IndexOf("../../../")!=-1)
                                control.DataField = control.DataField.Substring(6);
                        }
                    }

                    for (int i = 0; i < rpt.Sections.Count; i++)
                    {
                        if (rpt.Sections[i].Type == DataDynamics.ActiveReports.SectionType.GroupFooter)
                        {
                            foreach (DataDynamics.ActiveReports.ARControl control in rpt.Sections[i].Controls)
                            {
                                string strDataField = control.DataField;
                                if (strDataField != null && strDataField.IndexOf("../../../") != -1)
                                    control.DataField = control.DataField.Substring(6);
                            }
                        }
                    }
                }
            }
        }

        public void ShowBom(eModelExtractOptions _option, eOperation _operation, string _strLicence)
        {
            // If _option matches none of the three cases, the path stays null. File.Exists(null)
            // is false, so ProcessModelExtract does nothing.
            string extractFilePath = null;
            switch (_option)
            {
                case eModelExtractOptions.kUseFromDb:
                    {
                        string extractName = BomDbAccess.getModelExtractFileName(m_nModelExtractKey);
                        // Builds ModelDirectory\ModelName\<extracts folder>\<stored file name>.
                        // ModelName has already lost any ".dwg" suffix.
                        extractFilePath = ModelDirectory + "\\" + ModelName + "\\" + BomDbAccess.kExtractsDirectory + "\\" + extractName;
                    }
                    break;

                case eModelExtractOptions.kUseDetailDwg:
                    extractFilePath = ModelDirectory + "\\" + ModelName + "\\" + BomDbAccess.kExtractsDirectory + "\\DetailDwgExtract.xml";
                    break;

                case eModelExtractOptions.kUseExtractExample:
                    extractFilePath = BomDbAccess.saveExtractExample();
                    break;
            }

            // A new derived object per run keeps selection objects and tokens from earlier runs
            // out of this result.
            this.m_UpdDerivedObject = new DSCROOTSCOMLib.UpdReqDerivedObjectClass();

            MemoryStream _reportStream = ReportStream;

            // A new report is created for each run, so the handlers added by AddEvents are
            // attached once per report. A layout that fails to load ends the method with no output
            // and no message.
            rpt = new DataDynamics.ActiveReports.ActiveReport3();

            try 
            {
                rpt.LoadLayout(_reportStream);
            }
            catch (SystemException)
            {
                _reportStream.Close();
                return;
            }

            // Reads the controls of the layout that was just loaded, so it must come after
            // LoadLayout. It must also come before ProcessModelExtract, which receives the
            // collected mappings.
            readTemplateMappings();

            ProcessModelExtract(extractFilePath);

            //View of DSTV-file.
            if (this.IsDstvTemplate)
            {
                // In RDF mode the DSTV text is written to SavedFilePath with ".rdf" replaced by
                // the template's extension, for example list.rdf becomes list.txt when Extension
                // is "txt". Write errors are ignored. Otherwise a viewer is shown and its saved
                // path is kept.
                if (_operation == eOperation.kRdf)
                {
                    //RDF Template.
                    if (!String.IsNullOrEmpty(this.SavedFilePath))
                    {
                        string strFileName = this.SavedFilePath.Replace(".rdf", "." + this.m_DstvTemplate.Extension);
                        try
                        {
                            StreamWriter sw = new StreamWriter(strFileName);
                            sw.Write(this.m_strDstvResult);
                            sw.Close();
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                else
                {
                    frmViewerForm viewForm = new frmViewerForm(this);
                    viewForm.ShowDialog();
                    this.m_SavedFilePath = viewForm.SavedFileFullPath;
                }

                // DSTV templates read their tokens from the trackers filled by writeDstv, and the
                // method returns before the report run and the export switch.
                this.findAllDstvUsedTokens();
                return;
            }

            //doing an acrive report export usin the file from the Model Extract.
            double MaxPaperWidth = 10.0;

            // MaxPaperWidth is read only in the WMF branch, which always sets it from the page
            // settings first.
            try
            {
                // The recordset follows the structure found by BomModelExtractRepr, not the
                // RecordsetPattern property.
                string recordSetPattern = "//item";
                if (BomModelExtractRepr.isTemplateStructured())
                    recordSetPattern = "//SItem";
                
                DataDynamics.ActiveReports.DataSources.XMLDataSource ds = new DataDynamics.ActiveReports.DataSources.XMLDataSource();
                ds.FileURL = BomUtils.GetProcessXMLFullPath();
                ds.RecordsetPattern = recordSetPattern;
                rpt.DataSource = ds;

                //making the needed adjustments.
                makeNecessaryTemplateAdjustemens();

                // This runs after the layout adjustments, so removed sections are not recorded.
                // Entries are appended to whatever m_SectionTokens already holds.
                getTokens4EachSection(ref rpt, ref m_SectionTokens);
                
                rpt.Document.Printer.PrinterName = "";

                // The real paper width is kept in millimetres (inches × 25.4) before the page is
                // widened. A landscape page uses PaperHeight as its width. For example, a portrait
                // page 8.27 inches wide gives 210.058.
                if (_operation == eOperation.kWmf)
                {
                	
                    if (rpt.PageSettings.Orientation == DataDynamics.ActiveReports.Document.PageOrientation.Landscape)
                        MaxPaperWidth = 25.4*rpt.PageSettings.PaperHeight;
                    else
                        MaxPaperWidth = 25.4*rpt.PageSettings.PaperWidth;

                    rpt.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.Custom;
                    // PaperSize is measured in hundredths of an inch, so 10000 × 10000 matches the
                    // 100 × 100 inch page set just below.
                    rpt.Document.Printer.PaperSize = new System.Drawing.Printing.PaperSize("VeryBigPageSize", 10000, 10000);
                    rpt.PageSettings.PaperHeight = 100;
                    rpt.PageSettings.PaperWidth = 100;
                    // The printable width is the 100-inch page minus the left and right margins.
                    rpt.PrintWidth = 100 - rpt.PageSettings.Margins.Left - rpt.PageSettings.Margins.Right;
                }

                // The events must be attached before Run, because Section_Format fills
                // m_UpdReqObjData while the sections format.
                rpt.SetLicense(_strLicence);
                this.AddEvents();
                rpt.Run(false);

            }
            catch (DataDynamics.ActiveReports.ReportException ex)
            {
                // A report error is shown to the user, and the method returns with no export and
                // no token collection.
                MessageBox.Show(ex.Message);
                _reportStream.Close();
                return;
            }

            switch (_operation)
            {
                case eOperation.kWmf:
                    // The hidden form only supplies a screen device context that the metafiles use
                    // as their reference.
                    System.Windows.Forms.Form f = new System.Windows.Forms.Form(); //using form only for creating graphics
                    System.Drawing.Graphics g = f.CreateGraphics();

                    IntPtr hdc = g.GetHdc();

                    // Deletes old temp metafiles from index 0 up to the first missing one,
                    // checking at most 100. For example, if files 0, 1 and 2 exist and 3 does not,
                    // three files are removed.
                    for (int i = 0; i < 100; i++)
                    {
                        string strFileName = BomUtils.GetGrWmfTempFullPath(i);
                        if (!File.Exists(strFileName))
                            break;

                        File.Delete(strFileName);
                    }

                    // Writes one metafile per rendered page, using the same index scheme as the
                    // cleanup above.
                    for (int i = 0; i < rpt.Document.Pages.Count; i++)
                    {
                        string strFileName = BomUtils.GetGrWmfTempFullPath(i);

                        System.Drawing.Imaging.Metafile wmf = new System.Drawing.Imaging.Metafile(strFileName, hdc);
                        System.Drawing.Graphics gr = System.Drawing.Graphics.FromImage(wmf);
                        // The drawing rectangle is the page size multiplied by 1000.
                        System.Drawing.RectangleF rect = new System.Drawing.RectangleF(0, 0, (float)rpt.Document.Pages[i].Width * 1000, (float)rpt.Document.Pages[i].Height * 1000);

                        int iMaxPaperWidth = (int)MaxPaperWidth;
                        string strMaxPaperWidth = iMaxPaperWidth.ToString();

                        // Pads the millimetre width to four digits and puts GRTC in front, so 210
                        // becomes "0210" and then "GRTC0210". Widths of 10000 or more keep all
                        // their digits.
                        while (strMaxPaperWidth.Length < 4)
                            strMaxPaperWidth = strMaxPaperWidth.Insert(0, "0");

                        strMaxPaperWidth = strMaxPaperWidth.Insert(0, "GRTC");

                        char[] chMaxPaperWidth = strMaxPaperWidth.ToCharArray();

                        Byte[] arrMaxPaperWidth = new System.Text.ASCIIEncoding().GetBytes(chMaxPaperWidth);

                        // Mono's GDI+ records no metafile comments (nor any metafile content).
                        try { gr.AddMetafileComment(arrMaxPaperWidth); }
                        catch (NotImplementedException) { }

                        // The width comment is written into the metafile before the page is drawn
                        // into it.
                        rpt.Document.Pages[i].Draw(gr, rect);

                        gr.Dispose();
                        wmf.Dispose();
                    }

                    // The device context is released before the graphics object and the helper
                    // form are disposed.
                    g.ReleaseHdc(hdc);
                    g.Dispose();
                    f.Dispose();

                    break;

                case eOperation.kRdf:
                    // The report is saved as RDF only when a target path has been set. Otherwise
                    // nothing is written.
                    if (!String.IsNullOrEmpty(this.SavedFilePath))
                        rpt.Document.Save(this.SavedFilePath, DataDynamics.ActiveReports.Document.RdfFormat.ARNet);
                    break;

                case eOperation.kExcel:
                    {
                        // The export folder is ModelDirectory\<model name up to its first
                        // dot>\<BOM folder>\.
                        string directoryPath = m_strModelDirectory + "\\";
                        if (m_strModelName.IndexOf(".") > -1)
                            directoryPath += m_strModelName.Substring(0, m_strModelName.IndexOf('.'));
                        else
                            directoryPath += m_strModelName;

                        directoryPath += "\\" + BomDbAccess.kBOMDirectory + "\\";

                        string xlsFilePath = directoryPath + BomDbAccess.kXlsExport;
                        int i = 0;
                        // Takes the first free numbered name from 1 to 999, for example export1
                        // exists and export2 does not, so export2 is used. When all 999 are taken,
                        // i reaches 1000 and the method returns without exporting.
                        for (i = 1; i < 1000; i++)
                        {
                            xlsFilePath = directoryPath + BomDbAccess.kXlsExport + i.ToString() + BomDbAccess.kXlsExtension;
                            if (!File.Exists(xlsFilePath))
                                break;
                        }

                        if (i == 1000)
                            return;

                        try
                        {
                            DataDynamics.ActiveReports.Export.Xls.XlsExport xls = new DataDynamics.ActiveReports.Export.Xls.XlsExport();
                            xls.Export(rpt.Document, xlsFilePath);

                            string caption = BomDbAccess.getPrompt(27111, "Spreadsheet has been saved to");
                            string exportLabel = BomDbAccess.getPrompt(27099, "Report export");
                            MessageBox.Show(caption + " " + xlsFilePath, exportLabel, MessageBoxButtons.OK);
                        }
                        catch
                        {
                            MessageBox.Show(xlsFilePath + " is already open !", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        break;
                    }

                // Uses the same folder rule and 1–999 numbering as the Excel export, with an .html
                // extension.
                case eOperation.kHtml:
                    {
                        string directoryPath = m_strModelDirectory + "\\";
                        if (m_strModelName.IndexOf(".") > -1)
                            directoryPath += m_strModelName.Substring(0, m_strModelName.IndexOf('.'));
                        else
                            directoryPath += m_strModelName;

                        directoryPath += "\\" + BomDbAccess.kBOMDirectory + "\\";

                        string HtmlFilePath = directoryPath + BomDbAccess.kHtmlExport;
                        int i = 0;
                        for (i = 1; i < 1000; i++)
                        {
                            HtmlFilePath = directoryPath + BomDbAccess.kHtmlExport + i.ToString() + ".html";
                            if (!File.Exists(HtmlFilePath))
                                break;
                        }

                        if (i == 1000)
                            return;

                        DataDynamics.ActiveReports.Export.Html.HtmlExport Html = new DataDynamics.ActiveReports.Export.Html.HtmlExport();
                        Html.Export(rpt.Document, HtmlFilePath);
                        break;
                    }

                case eOperation.kTxt:
                    {
                        string directoryPath = m_strModelDirectory + "\\";
                        if (m_strModelName.IndexOf(".") > -1)
                            directoryPath += m_strModelName.Substring(0, m_strModelName.IndexOf('.'));
                        else
                            directoryPath += m_strModelName;

                        directoryPath += "\\" + BomDbAccess.kBOMDirectory + "\\";

                        // Text export names include the template key, as <name>_<key>_<n>, so each
                        // template numbers its own files.
                        string strTextFilePath = directoryPath + BomDbAccess.kTextExport + "_" + TemplateKey.ToString();
                        int i = 0;
                        for (i = 1; i < 1000; i++)
                        {
                            strTextFilePath = directoryPath + BomDbAccess.kTextExport + "_" + TemplateKey.ToString() + "_" + i.ToString() + BomDbAccess.kTextExtension;
                            if (!File.Exists(strTextFilePath))
                                break;
                        }

                        if (i == 1000)
                            return;

                        DataDynamics.ActiveReports.Export.Text.TextExport txt = new DataDynamics.ActiveReports.Export.Text.TextExport();
                        txt.Export(rpt.Document, strTextFilePath);
                        break;
                    }
                default:
                    {
                        frmViewerForm viewForm = new frmViewerForm(this);
                        viewForm.ShowDialog();
                        this.m_SavedFilePath = viewForm.SavedFileFullPath;

                        break;
                    }
            }

            // m_UpdReqObjData has now been filled by Section_Format during Run, so the tokens can
            // be resolved against the logic tree.
            _reportStream.Close();
            this.findAllUsedTokens(ref m_LogicGroupTop);
        }

        private void ReportStartFnc(object sender, System.EventArgs eArgs)
        {
        	
            // Landscape swaps the stored paper width and height. Portrait sets the print width to
            // paper width minus both margins, for example 8.5 − (1 + 1) = 6.5.
            if (rpt.PageSettings.Orientation == DataDynamics.ActiveReports.Document.PageOrientation.Landscape)
            {
                float width = rpt.PageSettings.PaperWidth;
                rpt.PageSettings.PaperWidth = rpt.PageSettings.PaperHeight;
                rpt.PageSettings.PaperHeight = width;
            }
            else
                rpt.PrintWidth = rpt.PageSettings.PaperWidth - (rpt.PageSettings.Margins.Left + rpt.PageSettings.Margins.Right);
        }

        public void EditUnits()
        {
            // After the modal units dialog closes, the edited units are written back into the
            // report-type node of the definition.
            m_BomUnits.astUnitsManager.doModalWithCaption(BomDbAccess.getPrompt(27062, "Units of template"));
            XmlNode reportTypeNode = this.ReportTypeNode;
            m_BomUnits.writeUnits(reportTypeNode);
        }

        /// <summary>
        /// Scans every control of the loaded layout for the template-mapping key in its DataField,
        /// in any letter case. Everything from the key onward, with the key replaced by "#",
        /// becomes the mapping key. It is kept only when TemplateMapping has a non-empty value for
        /// it and it is not already a stored value. Stored keys count up from "0".
        /// </summary>
        public void readTemplateMappings()
        {
            if (!this.isValid)
                return;

            // DSTV templates take no mappings from the layout.
            if (this.IsDstvTemplate)
                return;

            int nCountSections = 0;
            int nCounter = 0;

            nCountSections = rpt.Sections.Count;

            for (int i = 0; i < nCountSections; i++)
            {
                for (int j = 0; j < rpt.Sections[i].Controls.Count; j++)
                {
                    DataDynamics.ActiveReports.ARControl control = rpt.Sections[i].Controls[j];
                    if (control.DataField == null)
                        continue;

                    int nIndex = control.DataField.IndexOf(BomDbAccess.kXXXTemplateMappingKey, StringComparison.InvariantCultureIgnoreCase);
                    if (nIndex == -1)
                        continue;

                    string strMappingKey = control.DataField.Substring(nIndex);
                    strMappingKey = strMappingKey.Replace(BomDbAccess.kXXXTemplateMappingKey, "#");

                    string strCorrectMapping = TemplateMapping.FindMappingValue(strMappingKey, 0);

                    if (strCorrectMapping.Length > 0)
                    {
                        if (!m_TemplateMappings.ContainsValue(strMappingKey))
                        {
                            m_TemplateMappings.Add(nCounter.ToString(), strMappingKey);
                            nCounter++;
                        }
                    }
                }
            }
        }

        public bool findAllUsedTokens(ref BomLogicGroupTop LogicGroupTop)
        {
            bool success = true;
            // CurrTemplate gathers the token list per object id for this template. AllTemplates
            // maps each id found in the logic tree to its main part and quantity flag.
            Dictionary<string, UpdReqUsedObjData> usedObjsInfo_CurrTemplate = new Dictionary<string, UpdReqUsedObjData>();
            Dictionary<string, UpdReqUsedObjData> usedObjsInfo_AllTemplates = new Dictionary<string, UpdReqUsedObjData>();

            BomLogicGroup group = LogicGroupTop;
            // Walks the whole logic tree. success turns false only when the tree is null.
            success &= getObjectsInfo(ref group, ref usedObjsInfo_AllTemplates);

            // For assembly lists other than compound-beam and general-parts lists, an attached
            // part's entry is renamed to its main part id when that main part has no entry of its
            // own. For example, parts P and Q under main part M, with no entry for M, are both
            // renamed to M. Q skips the search because M is already in alreadyAddedMPs.
            if (isAssemblyList && m_nTemplateType != eTemplateType.kCompoundBeamsList && m_nTemplateType != eTemplateType.kGeneralPartsList)
            {
                ArrayList alreadyAddedMPs = new ArrayList();

                foreach(UpdReqUsedObjData updReqUsedObjData in m_UpdReqObjData)
                {
                	UpdReqUsedObjData objInfo;
                    if (usedObjsInfo_AllTemplates.TryGetValue(updReqUsedObjData.id, out objInfo))
                    {
                        bool isAttached = !String.IsNullOrEmpty(objInfo.MainPartId);
                        // Without a main-part level, every object counts as attached.
                        if (!BomModelExtractRepr.isMainPartLevelPresent())
                            isAttached = true; //If the Main Part level does not exist then it should find all the used tokens.
                        if (updReqUsedObjData.id != objInfo.MainPartId)
                        {
                            if (isAttached)
                            {
                                bool foundMPInModel = false;
                                if (!alreadyAddedMPs.Contains(objInfo.MainPartId))
                                {
                                    int i;
                                    for (i = 0; i < m_UpdReqObjData.Length; i++)
                                    {
                                        if (objInfo.MainPartId == m_UpdReqObjData[i].id)
                                        {
                                            foundMPInModel = true;
                                            break;
                                        }
                                    }
                                }

                                if (!foundMPInModel)
                                {
                                    // Without a main-part level, the AllTemplates entry for this
                                    // object is changed to name itself as its own main part. The
                                    // entry's id then stays the same, and the loop below treats
                                    // the object as a main element.
                                    if (!BomModelExtractRepr.isMainPartLevelPresent())
                                    {
                                        objInfo.MainPartId = updReqUsedObjData.id;
                                    }
                                    alreadyAddedMPs.Add(objInfo.MainPartId);
                                    updReqUsedObjData.id = objInfo.MainPartId;
                                }
                            }
                        }
                    }
                }
            }
            
            
            // Runs after the renaming above. It normalises the tokens, copies header and parent
            // fields to every entry and adds entries for attached parts.
            processTokensFromUpdReqObjData();

            m_UpdDerivedObject.TemplateKey = TemplateKey;
            m_UpdDerivedObject.TemplateLocation = (int)Location;

            bool bIsMainElement = false;
            // Entries whose id is not in the logic tree are skipped. Each remaining entry's fields
            // are mapped to tokens for the object itself and for its main part.
            foreach (UpdReqUsedObjData updReqObjData in m_UpdReqObjData)
            {
            	UpdReqUsedObjData objInfo;
                if (!usedObjsInfo_AllTemplates.TryGetValue(updReqObjData.id, out objInfo))
                    continue;

                // Existing lists are updated in place. New ones are added to CurrTemplate at the
                // end of the iteration only if they turn out non-empty.
                bool bExistInc = true;
                bool bExistMPINC = true;
				UpdReqUsedObjData incObjInfo;
                if (!usedObjsInfo_CurrTemplate.TryGetValue(updReqObjData.id, out incObjInfo))
                {
                    incObjInfo = new UpdReqUsedObjData();
                    bExistInc = false;
                }
                UpdReqUsedObjData mpIncObjInfo;
                if (!usedObjsInfo_CurrTemplate.TryGetValue(objInfo.MainPartId, out mpIncObjInfo))
                {
                    mpIncObjInfo = new UpdReqUsedObjData();
                    bExistMPINC = false;
                }

                // An object is a main element when it is its own main part. getUpdReqToken then
                // puts main-part tokens into the object's own list.
                bIsMainElement = (updReqObjData.id == objInfo.MainPartId);
                bool HasGeometryTokens = false;
                bool bMainElementHasGeometryTokens = false;
                // The geometry flags are only ever set to true, so one geometry field among an
                // object's fields marks the object for the rest of the loop.
                for (int l = 0; l < updReqObjData.tokens.Count; l++)
                {
                    ArrayList tokensForMainElement = new ArrayList();
                    ArrayList newTokens = getUpdReqToken((string)updReqObjData.tokens[l], bIsMainElement, objInfo.m_bQuantityIsUsedAsSPQuantInModel, tokensForMainElement, ref HasGeometryTokens, ref bMainElementHasGeometryTokens);
                	
                    int j;
                    for (j = 0; j < newTokens.Count; j++)
                    {
                        // Duplicates are skipped, so a token needed by several fields is listed
                        // once per object.
                        if (!incObjInfo.tokens.Contains((string)newTokens[j]))
                            incObjInfo.tokens.Add((string)newTokens[j]);
                    }

                    for (j = 0; j < tokensForMainElement.Count; j++)
                    {
                        if (!mpIncObjInfo.tokens.Contains((string)tokensForMainElement[j]))
                            mpIncObjInfo.tokens.Add((string)tokensForMainElement[j]);
                    }

                    //This is used for template mode(GA etc.)
                    if (HasGeometryTokens)
                        incObjInfo.m_bHasGeometryTokens = HasGeometryTokens;
                    if (bMainElementHasGeometryTokens)
                        mpIncObjInfo.m_bHasGeometryTokens = bMainElementHasGeometryTokens;
                    //end.
                }

                // The lot quantity tokens are added after all fields are mapped, because they
                // depend on the final token list.
                addNeccessaryLotTokens(incObjInfo);
                addNeccessaryLotTokens(mpIncObjInfo);

                if (!bExistInc)
                {
                    // Objects without an id, or with neither tokens nor geometry, are not
                    // registered.
                    if (!String.IsNullOrEmpty(updReqObjData.id) && ((incObjInfo.tokens.Count != 0) || incObjInfo.m_bHasGeometryTokens) )
                        usedObjsInfo_CurrTemplate.Add(updReqObjData.id, incObjInfo);
                }

                // When the object is its own main part, its tokens already went into its own
                // entry, and the main-part entry is not added.
                if (!bExistMPINC && !bIsMainElement)
                {
                    if (!String.IsNullOrEmpty(objInfo.MainPartId) && ((mpIncObjInfo.tokens.Count != 0) || mpIncObjInfo.m_bHasGeometryTokens))
                        usedObjsInfo_CurrTemplate.Add(objInfo.MainPartId, mpIncObjInfo);
                }
            }

            // Each collected object becomes one COM used-object with its id, a 1 or 0 geometry
            // flag and its tokens, and is added to the derived object.
            foreach (KeyValuePair<string, UpdReqUsedObjData> objInfo in usedObjsInfo_CurrTemplate)
            {
                DSCROOTSCOMLib.UpdReqUsedObj obj = new DSCROOTSCOMLib.UpdReqUsedObjClass();
                obj.ObjectId = objInfo.Key;

                if (objInfo.Value.m_bHasGeometryTokens)
                    obj.HasGeometryTokens = 1;
                else
                    obj.HasGeometryTokens = 0;

                foreach (string strAttr in objInfo.Value.tokens)
                {
                    obj.addToken(strAttr);
                }

                m_UpdDerivedObject.AddUsedObj(obj);
            }
            
            return success;
        }

        public void findAllDstvUsedTokens()
        {
            // This follows the token-building steps of findAllUsedTokens. The objects come from
            // the DSTV tracker, each record carries its own main part id, and there is no renaming
            // or normalisation step.
            Dictionary<string, UpdReqUsedObjData> usedObjsInfo_CurrTemplate = new Dictionary<string, UpdReqUsedObjData>();

            bool bIsMainElement = false;
            // The tracker's header tokens are appended to every record's own token list, which
            // changes the tracker data itself.
            foreach (UpdReqUsedObjData updReqObjData in BomUpdReqUsedObjDataTracker.m_ObjsInfo.Values)
            {
                //this has to be the items token since we have candy collection support. The items are everything in that category.
                updReqObjData.tokens.AddRange(BomUpdReqUsedObjDataTracker.m_UsedHeaderTokens);

                bool bExistInc = true;
                bool bExistMPINC = true;
                UpdReqUsedObjData incObjInfo;
				UpdReqUsedObjData mpIncObjInfo;
                
				if (!usedObjsInfo_CurrTemplate.TryGetValue(updReqObjData.id, out incObjInfo))
                {
                    incObjInfo = new UpdReqUsedObjData();
                    bExistInc = false;
                }
                if (!usedObjsInfo_CurrTemplate.TryGetValue(updReqObjData.MainPartId, out mpIncObjInfo))
                {
                    mpIncObjInfo = new UpdReqUsedObjData();
                    bExistMPINC = false;
                }

                bIsMainElement = (updReqObjData.id == updReqObjData.MainPartId);
                bool HasGeometryTokens = false;
                bool bMainElementHasGeometryTokens = false;
                for (int l = 0; l < updReqObjData.tokens.Count; l++)
                {
                    ArrayList tokensForMainElement = new ArrayList();
                    ArrayList newTokens = getUpdReqToken((string)updReqObjData.tokens[l], bIsMainElement, updReqObjData.m_bQuantityIsUsedAsSPQuantInModel, tokensForMainElement, ref HasGeometryTokens, ref bMainElementHasGeometryTokens);
                    
                    int j;
                    for (j = 0; j < newTokens.Count; j++)
                    {
                        if (!incObjInfo.tokens.Contains((string)newTokens[j]))
                            incObjInfo.tokens.Add((string)newTokens[j]);
                    }

                    for (j = 0; j < tokensForMainElement.Count; j++)
                    {
                        if (!mpIncObjInfo.tokens.Contains((string)tokensForMainElement[j]))
                            mpIncObjInfo.tokens.Add((string)tokensForMainElement[j]);
                    }

                    //This is used for template mode(GA etc.)
                    if (HasGeometryTokens)
                        incObjInfo.m_bHasGeometryTokens = HasGeometryTokens;
                    if (bMainElementHasGeometryTokens)
                        mpIncObjInfo.m_bHasGeometryTokens = bMainElementHasGeometryTokens;
                    //end.
                }

                addNeccessaryLotTokens(incObjInfo);
                addNeccessaryLotTokens(mpIncObjInfo);

                if (!bExistInc)
                {
                    if (!String.IsNullOrEmpty(updReqObjData.id) && ((incObjInfo.tokens.Count != 0) || incObjInfo.m_bHasGeometryTokens))
                        usedObjsInfo_CurrTemplate.Add(updReqObjData.id, incObjInfo);
                }

                if (!bExistMPINC && !bIsMainElement)
                {
                    if (!String.IsNullOrEmpty(updReqObjData.MainPartId) && ((mpIncObjInfo.tokens.Count != 0) || mpIncObjInfo.m_bHasGeometryTokens))
                        usedObjsInfo_CurrTemplate.Add(updReqObjData.MainPartId, mpIncObjInfo);
                }
            }


            foreach (KeyValuePair<string, UpdReqUsedObjData> objInfo in usedObjsInfo_CurrTemplate)
            {
                DSCROOTSCOMLib.UpdReqUsedObj obj = new DSCROOTSCOMLib.UpdReqUsedObjClass();
                obj.ObjectId = objInfo.Key;

                if (objInfo.Value.m_bHasGeometryTokens)
                    obj.HasGeometryTokens = 1;
                else
                    obj.HasGeometryTokens = 0;

                foreach (string strAttr in objInfo.Value.tokens)
                {
                    obj.addToken(strAttr);
                }

                m_UpdDerivedObject.AddUsedObj(obj);
            }
        }

        private void addNeccessaryLotTokens(UpdReqUsedObjData objInfo)
        {
            // When an object uses the lot, each quantity-in-model token gets its quantity-in-lot
            // partner. For example, [kLot, kSPQuantInModel] gains kSPQuantInLot.
            if (objInfo.tokens.Contains("kLot"))
            {
                //We need the lot´s quantity too.
                if (objInfo.tokens.Contains("kSPQuantInModel") &&
                    !objInfo.tokens.Contains("kSPQuantInLot"))
                    objInfo.tokens.Add("kSPQuantInLot");
                if (objInfo.tokens.Contains("kMPQuantInModel") &&
                    !objInfo.tokens.Contains("kMPQuantInLot"))
                    objInfo.tokens.Add("kMPQuantInLot");
            }
        }

        private void addTokensForItemsInAssembly(ArrayList generalTokens)
        {
            int pos = -1;

            // Applies only to assembly lists. Each attached part of each main part gets an entry,
            // or its existing entry is reused, with the main part's BasePart as its main part and
            // the given tokens appended without a duplicate check.
            if (isAssemblyList)
            {
                foreach (BomMainPart currMainPart in BomModelExtractRepr.MainParts)
                {
                    if (currMainPart.m_strAttachedPartsIDs != null)
                    {
                        foreach (string strID in currMainPart.m_strAttachedPartsIDs)
                        {
                            pos = -1;
                            for (int j = 0; j < m_UpdReqObjData.Length; j++)
                            {
                                if (m_UpdReqObjData[j].id == strID)
                                {
                                    pos = j;
                                    break;
                                }
                            }

                            // An unseen part id grows the array by one new entry, using the same
                            // linear search and resize pattern as Section_Format.
                            if (pos == -1)
                            {
                                Array.Resize(ref m_UpdReqObjData, (m_UpdReqObjData.Length + 1));
                                m_UpdReqObjData[m_UpdReqObjData.Length - 1] = new UpdReqUsedObjData();
                                pos = m_UpdReqObjData.Length - 1;
                            }

                            m_UpdReqObjData[pos].id = strID;
                            m_UpdReqObjData[pos].MainPartId = currMainPart.BasePart;
                            m_UpdReqObjData[pos].tokens.AddRange(generalTokens);
                        }
                    }
                }

            }
        }

        public static bool getTokens4EachSection(ref DataDynamics.ActiveReports.ActiveReport3 report,
                                                 ref System.Collections.ArrayList[] sectionTokens)
        {
            // Returns true when at least one token text box was found in any section.
            bool success = false;
            bool bLastTokenIsAdded = false;
            int nTotalSections = report.Sections.Count;

            for (int i = 0; i < nTotalSections; i++)
            {
                bLastTokenIsAdded = false;
                for (int j = 0; j < report.Sections[i].Controls.Count; j++)
                {
                    DataDynamics.ActiveReports.ARControl control = report.Sections[i].Controls[j];
                    // Only controls whose type name is exactly the ActiveReports TextBox are
                    // checked.
                    if (control.ToString() == "DataDynamics.ActiveReports.TextBox")
                    {
                        DataDynamics.ActiveReports.TextBox textBox = ((DataDynamics.ActiveReports.TextBox)control);
                        string strText = textBox.Text;

                        string strStartToken = BomDbAccess.kStartToken + " ";
                        string strEndToken = " " + BomDbAccess.kEndToken;
                        // A token box's text starts with the start token plus a space and ends
                        // with a space plus the end token. The box's DataField, not its text, is
                        // what gets stored.
                        if ((!String.IsNullOrEmpty(strText)) && strText.StartsWith(strStartToken) && 
                             strText.EndsWith(strEndToken))
                        {
                            // A section gets one list, created at its first token box, with its
                            // name as entry 0. For example, a Detail section with two token boxes
                            // gives [Detail, field1, field2]. Sections without token boxes add
                            // nothing.
                            if (!bLastTokenIsAdded)
                            {
                                Array.Resize(ref sectionTokens, (sectionTokens.Length + 1));
                                sectionTokens[sectionTokens.Length - 1] = new System.Collections.ArrayList();
                                sectionTokens[sectionTokens.Length - 1].Add(report.Sections[i].Name);
                                bLastTokenIsAdded = true;
                            }

                            sectionTokens[sectionTokens.Length - 1].Add(textBox.DataField);
                            success = true;
                        }
                    }
                }
            }
            return success;
        }

        /// <summary>
        /// Collects the text of every TextBox whose text begins with '_', across all sections, and
        /// appends it to the caller's array.
        /// </summary>
        public static bool getTokens(ref DataDynamics.ActiveReports.ActiveReport3 report, 
                                     ref string[] foundTokens)
        {
            bool success = false;

            int nTotalSections = report.Sections.Count;

            for (int i = 0; i < nTotalSections; i++)
            {
                for (int j = 0; j < report.Sections[i].Controls.Count; j++)
                {
                    DataDynamics.ActiveReports.ARControl control = report.Sections[i].Controls[j];
                    if (control.ToString() == "DataDynamics.ActiveReports.TextBox")
                    {
                        DataDynamics.ActiveReports.TextBox textBox = ((DataDynamics.ActiveReports.TextBox)control);
                        string strText = textBox.Text;

                        if ((!String.IsNullOrEmpty(strText)) && ('_' == strText[0]))
                        {
                            Array.Resize(ref foundTokens, (foundTokens.Length + 1));
                            foundTokens[foundTokens.Length - 1] = strText;
                            success = true;
                        }
                    }
                }

            }
            return success;
        }

        /// <summary>
        /// Scans only Detail sections. It strips as many characters from the end as the start
        /// marker plus space takes from the front, so the inner text comes out whole when kEndToken
        /// is as long as kStartToken.
        /// </summary>
        public bool getTokensFromDetailSection(ref string[] detailTokens)
        {
            bool success = false;

            int nTotalSections = rpt.Sections.Count;

            for (int i = 0; i < nTotalSections; i++)
            {
                if (rpt.Sections[i].Type == DataDynamics.ActiveReports.SectionType.Detail)
                {
                    for (int j = 0; j < rpt.Sections[i].Controls.Count; j++)
                    {
                        DataDynamics.ActiveReports.ARControl control = rpt.Sections[i].Controls[j];
                        if (control.ToString() == "DataDynamics.ActiveReports.TextBox")
                        {
                            DataDynamics.ActiveReports.TextBox textBox = ((DataDynamics.ActiveReports.TextBox)control);
                            string strText = textBox.Text;

                            string strStartToken = BomDbAccess.kStartToken + " ";
                            string strEndToken = " " + BomDbAccess.kEndToken;
                            if ((!String.IsNullOrEmpty(strText)) && strText.StartsWith(strStartToken) &&
                                 strText.EndsWith(strEndToken))
                            {
                                Array.Resize(ref detailTokens, (detailTokens.Length + 1));
                                detailTokens[detailTokens.Length - 1] = strText.Substring(strStartToken.Length, strText.Length - (2 * strStartToken.Length));
                                success = true;
                            }
                        }
                    }
                }
            }

            return success;
        }

        /// <summary>
        /// Walks the group tree depth first. Each item's comma-separated used ids become entries
        /// carrying the item's main part and quantity flag, and the first occurrence of an id wins.
        /// For example, "12,13" adds entries 12 and 13. An empty id string adds one entry with an
        /// empty id.
        /// </summary>
        public static bool getObjectsInfo(ref BomLogicGroup LogicGroupTop, ref Dictionary<string, UpdReqUsedObjData> objsInfo)
        {
            int i = 0;

            if (LogicGroupTop == null)
                return false;

            ArrayList items = LogicGroupTop.getItems();

            for (i = 0; i < items.Count; i++)
            {
                BomLogicItem IL = (BomLogicItem)(items[i]);
                BomItem item = IL.getItem();

                string[] usedIds = item.UpdReqUsedIds.Split(',');
                foreach(string strObjId in usedIds)
                {
                    UpdReqUsedObjData objData = new UpdReqUsedObjData();
                    objData.id = strObjId;
                    objData.MainPartId = item.MainPartId;
                    objData.m_bQuantityIsUsedAsSPQuantInModel = item.m_bQuantityIsUsedAsSPQuantInModel;

                    if (!objsInfo.ContainsKey(strObjId))
                        objsInfo.Add(strObjId, objData);
                }
            }

            ArrayList groups = LogicGroupTop.getGroups();
            for (i = 0; i < groups.Count; i++)
            {
                BomLogicGroup group = (BomLogicGroup)(groups[i]);
                // The result of the recursive call is ignored, so only a null root makes the
                // method return false.
                getObjectsInfo(ref group, ref objsInfo);
            }
            return true;
        }

        /// <summary>
        /// Runs as each section is formatted, while the data source points at the current record,
        /// and records which fields each shown object appears with.
        /// </summary>
        private void Section_Format(object sender, System.EventArgs eArgs)
        {
            DataDynamics.ActiveReports.DataSources.XMLDataSource ds = rpt.DataSource as DataDynamics.ActiveReports.DataSources.XMLDataSource;
            if (ds == null)
                return;

            // Reads the current record's used-ids field as a node list. Only its first node is
            // split below.
            System.Xml.XmlNodeList ids = ds.Field(BomDbAccess.kUpdReqUsedIds, true) as XmlNodeList;
            if (ids == null)
                return;

            if (ids.Count > 0)
            {
                char[] delim = {','};

                foreach (ArrayList sectionTokens in m_SectionTokens)
                {
                    // Only sections that getTokens4EachSection recorded as holding token boxes are
                    // handled.
                    if (((DataDynamics.ActiveReports.Section)sender).Name == (string)sectionTokens[0])
                    {
                        string[] tokens = ids.Item(0).InnerXml.Split(delim);

                        //Temporary workaround for the composite beams.
                        //Should be removed when there is a better NewID corresponding to Id:s
                        //Now only one item will be found when searching for attributes,
                        //and then this is used instead of the others.
                        //see the UpdReqUsedIds in Module BomUpdReqUsedObjDataTracker.
                        int nTokensMax = 1;
                        // For other lists every id in the record is used.
                        if (!isAssemblyList)
                        {
                            nTokensMax = tokens.Length;
                        }

                        // For example, in a non-assembly list, ids "5,6" and section tokens [GH,
                        // "../a"] give entries 5 and 6 each a "../a" field.
                        for (int ii = 0; ii < nTokensMax; ii++)
                        {
                            int pos = -1;
                            for (int j = 0; j < m_UpdReqObjData.Length; j++)
                            {
                                if (m_UpdReqObjData[j].id == tokens[ii])
                                {
                                    pos = j;
                                    break;
                                }
                            }

                            if (pos == -1)
                            {
                                Array.Resize(ref m_UpdReqObjData, (m_UpdReqObjData.Length + 1));
                                m_UpdReqObjData[m_UpdReqObjData.Length - 1] = new UpdReqUsedObjData();
                                pos = m_UpdReqObjData.Length - 1;
                            }

                            m_UpdReqObjData[pos].id = tokens[ii];
                            // Index 0 holds the section name, so copying starts at 1, and fields
                            // already listed for the object are skipped.
                            for (int i = 1; i < sectionTokens.Count; i++)
                            {
                                if (!m_UpdReqObjData[pos].tokens.Contains(sectionTokens[i]))
                                {
                                    m_UpdReqObjData[pos].tokens.Add(sectionTokens[i]);
                                }
                            }
                        }
                    }
                }
            }
        }



        private void processTokensFromUpdReqObjData()
        {
            ArrayList parentAttrs = new ArrayList();
            //the m_UpdReqObjData[i].tokens list can be changed due the delete operation
            foreach (UpdReqUsedObjData updReqUsedObjData in m_UpdReqObjData)
            {
                // An indexed loop is used because empty entries are removed in place, and i--
                // revisits the item that shifts into the freed slot.
                for (int i = 0; i < updReqUsedObjData.tokens.Count; i++)
                {
                    string parentToken = (string)updReqUsedObjData.tokens[i];

                    if (!String.IsNullOrEmpty(parentToken))
                    {
                        string strToken = parentToken;
                        string strParents = "//report/header/";

                        // Header fields lose their "//report/header/" prefix, so
                        // "//report/header/Title" is stored as "Title".
                        if (parentToken.StartsWith(strParents))
                        {
                            int nIndx = strParents.Length;
                            strToken = parentToken.Substring(nIndx);
                        }

                        updReqUsedObjData.tokens[i] = strToken;

                        // The test uses the raw token, so header fields and relative "../" fields
                        // are collected as parent fields in their normalised form.
                        if (IsNotTokenDetail(parentToken))
                        {
                            parentAttrs.Add(strToken);
                        }
                    }
                    else
                    {
                        updReqUsedObjData.tokens.RemoveAt(i);
                        i--;
                    }
                }
            }

            // Every parent field is added to every entry that lacks it. For example, A [Title, x]
            // and B [y] leave B as [y, Title].
            foreach (string parentToken in parentAttrs)
            {
                foreach (UpdReqUsedObjData updReqUsedObjData in m_UpdReqObjData)
                {
                    if (!updReqUsedObjData.tokens.Contains(parentToken))
                        updReqUsedObjData.tokens.Add(parentToken);
                }
            }

            // Attached parts of main parts get the parent fields too, through entries added or
            // extended after the copy above.
            addTokensForItemsInAssembly(parentAttrs);
        }

        private bool IsNotTokenDetail(string token)
        {
            bool result = false;
            if (token.StartsWith("../") ||
                token.StartsWith("//report/header/"))
                result = true;
            return result;
        }

        /// <summary>
        /// Normalises a data field by removing every "../" and "%", for example "../../../%Name"
        /// becomes "../%Name", then "%Name", then "Name". It then maps the field to update tokens.
        /// Tokens the current object needs go to the returned list, and tokens its main part needs
        /// go to tokensForMainElement. Unknown fields add nothing.
        /// </summary>
        private ArrayList getUpdReqToken(string strDataField, bool bIsMainElement, bool bQuantityIsUsedAsSPQuantInModel, ArrayList tokensForMainElement,
                                         ref bool bHasGeometryTokens, ref bool bMainElementHasGeometryTokens)
        {
            ArrayList tokens = new ArrayList();

            //remove "../../"
            while (strDataField.Contains("../../"))
                strDataField = strDataField.Replace("../../", "");

            //remove "../"
            strDataField = strDataField.Replace("../", "");

            //remove "%"
            strDataField = strDataField.Replace("%", "");

            // The case labels are BomDbAccess constants, so a field matches only when its
            // normalised text equals one of them exactly.
            switch (strDataField)
            {
                case BomDbAccess.kIDStV:
                case BomDbAccess.kIExternal1:
                case BomDbAccess.kIExternal2:
                case BomDbAccess.kIExternal3:
                case BomDbAccess.kIExternal4:
                case BomDbAccess.kIName:
                    tokens.Add("kName");
                    break;
                case BomDbAccess.kIQuantity:
                    // The per-main-part quantity is used only when a main-part level exists and
                    // the item is not flagged as using its model quantity.
                    if (!bQuantityIsUsedAsSPQuantInModel && BomModelExtractRepr.isMainPartLevelPresent())
                        tokens.Add("kSPQuantInMP");
                    else
                        tokens.Add("kSPQuantInModel");
                    break;
                case BomDbAccess.kINum:
                    tokens.Add("kSPNum");
                    break;
                case BomDbAccess.kIPNum:
                    tokens.Add("kPosNum");
                    break;
                case BomDbAccess.kIMaterial:
                    tokens.Add("kMaterial");
                    break;
                case BomDbAccess.kICoatingInside:
                case BomDbAccess.kICoatingOutside:
                    tokens.Add("kItemNumber");
                    break;
                case BomDbAccess.kICoating:
                    tokens.Add("kCoating");
                    break;
                case BomDbAccess.kIGlobalQuantity:
                    // In assembly lists, flagged items need a main-part token: general-parts lists
                    // use the quantity across all current main parts, and other lists use the main
                    // part's part count. Unflagged items need the quantity within the main part.
                    if (isAssemblyList)
                    {
                        if (bQuantityIsUsedAsSPQuantInModel)
                        {
                            if (m_nTemplateType == eTemplateType.kGeneralPartsList)
                            {
                                if (bIsMainElement)
                                    tokens.Add("kSPQuantInAllCurrMPs");
                                else
                                    tokensForMainElement.Add("kSPQuantInAllCurrMPs");
                            }
                            else
                            {
                                if (bIsMainElement)
                                    tokens.Add("kMP_SPPartsNr");
                                else
                                    tokensForMainElement.Add("kMP_SPPartsNr");
                            }
                        }
                        else
                            tokens.Add("kSPQuantInMP");

                    }
                    else
                    {
                        if (!bQuantityIsUsedAsSPQuantInModel)
                            tokens.Add("kSPQuantInMP");
                        else
                            tokens.Add("kSPQuantInModel");
                    }
                    break;
                case BomDbAccess.kISet:
                    tokens.Add("kSet");
                    break;
                case BomDbAccess.kIStandard:
                    tokens.Add("kNorm");
                    break;
                case BomDbAccess.kICommodity:
                    tokens.Add("kItemNumber");
                    break;
                case BomDbAccess.kIDenotation:
                    tokens.Add("kDenotation");
                    break;
                case BomDbAccess.kIAnnotation:
                    tokens.Add("kAnnot");
                    break;
                case BomDbAccess.kIRole:
                    tokens.Add("kRole");
                    break;
                case BomDbAccess.kMName:
                case BomDbAccess.kIMName:
                    // Derived-document lists keep the name on the object itself even when it is
                    // not a main part.
                    if(bIsMainElement || 
                        m_nTemplateType == eTemplateType.kDerivedDocumentsList ||
                        m_nTemplateType == eTemplateType.kDerivedDocumentsSectionsList ||
                        m_nTemplateType == eTemplateType.kDerivedDocumentsStructuredList ||
                        m_nTemplateType == eTemplateType.kDerivedDocumentsObjectsList)
                        tokens.Add("kName");
                    else
                        tokensForMainElement.Add("kName");
                    break;
                case BomDbAccess.kMNum:
                case BomDbAccess.kIMNum:
                    // Compound-beam lists number main parts by their single-part number, and other
                    // lists use the main-part number.
                    if (m_nTemplateType == eTemplateType.kCompoundBeamsList)
                    {
                        if (bIsMainElement)
                            tokens.Add("kSPNum");
                        else
                            tokensForMainElement.Add("kSPNum");
                    }
                    else
                    {
                        if (bIsMainElement)
                            tokens.Add("kMPNum");
                        else
                            tokensForMainElement.Add("kMPNum");
                    }
                    break;
                case BomDbAccess.kMQuantity:
                case BomDbAccess.kIMQuantity:
                    if (bIsMainElement)
                        tokens.Add("kMPQuantInModel");
                    else
                        tokensForMainElement.Add("kMPQuantInModel");
                    break;
                case BomDbAccess.kMUnitAmount:
                case BomDbAccess.kIMUnitAmount:
                    if (isAssemblyList)
                    {
                        tokens.Add("kSPQuantInMP");
                    }
                    else
                    {
                        if (!bQuantityIsUsedAsSPQuantInModel)
                        {
                            if (bIsMainElement)
                                tokens.Add("kSPQuantInMP");
                            else
                                tokensForMainElement.Add("kSPQuantInMP");
                        }
                        else
                            tokens.Add("kSPQuantInModel");
                    }
                    break;
                case BomDbAccess.kMTotalAmount:
                case BomDbAccess.kIMTotalAmount:
                    // A total amount needs both the quantity within the main part and the main
                    // part's model quantity, or the model quantity alone for flagged items.
                    if (!bQuantityIsUsedAsSPQuantInModel)
                    {
                        if (bIsMainElement)
                        {
                            tokens.Add("kSPQuantInMP");
                            tokens.Add("kMPQuantInModel");
                        }
                        else
                        {
                            tokensForMainElement.Add("kSPQuantInMP");
                            tokensForMainElement.Add("kMPQuantInModel");
                        }
                    }
                    else
                        tokens.Add("kSPQuantInModel");
                    
                    break;
                case BomDbAccess.kMAssembly:
                case BomDbAccess.kIMAssembly:
                    if (bIsMainElement)
                        tokens.Add("kLot");
                    else
                        tokensForMainElement.Add("kLot");
                    break;
                case BomDbAccess.kMAAmount:
                case BomDbAccess.kIMAAmount:
                    if (!bQuantityIsUsedAsSPQuantInModel)
                    {
                        if (bIsMainElement)
                        {
                            tokens.Add("kSPQuantInMP");
                            tokens.Add("kMPQuantInModel");
                        }
                        else
                        {
                            tokensForMainElement.Add("kSPQuantInMP");
                            tokensForMainElement.Add("kMPQuantInModel");
                        }
                    }
                    else
                        tokens.Add("kSPQuantInModel");
                    break;
                case BomDbAccess.kMAMainAmount:
                case BomDbAccess.kIMAMainAmount:
                    if (!bQuantityIsUsedAsSPQuantInModel)
                    {
                        if (bIsMainElement)
                        {
                            tokens.Add("kMPQuantInModel");
                        }
                        else
                        {
                            tokensForMainElement.Add("kMPQuantInModel");
                        }
                    }
                    else
                        tokens.Add("kSPQuantInModel");
                    break;
                case BomDbAccess.kMNote:
                case BomDbAccess.kIMNote:
                    if (bIsMainElement)
                        tokens.Add("kNote");
                    else
                        tokensForMainElement.Add("kNote");
                    break;
                case BomDbAccess.kMAttachedParts:
                case BomDbAccess.kIMAttachedParts:
                    if (bIsMainElement)
                        tokens.Add("kMPGroupSPs");
                    else
                        tokensForMainElement.Add("kMPGroupSPs");
                    break;
                case BomDbAccess.kIMainPartNum:
                    if (bIsMainElement)
                        tokens.Add("kMPNum");
                    else
                        tokensForMainElement.Add("kMPNum");
                    break;
                case BomDbAccess.kIElementID:
                    tokens.Add("kElemId");
                    break;

                case BomDbAccess.kIUserAttr1:
                case BomDbAccess.kIUserAttr2:
                case BomDbAccess.kIUserAttr3:
                case BomDbAccess.kIUserAttr4:
                case BomDbAccess.kIUserAttr5:
                case BomDbAccess.kIUserAttr6:
                case BomDbAccess.kIUserAttr7:
                case BomDbAccess.kIUserAttr8:
                case BomDbAccess.kIUserAttr9:
                case BomDbAccess.kIUserAttr10:
                    tokens.Add("kUserAttr");
                    break;

                case BomDbAccess.kAmount:
                    if (isAssemblyList)
                    {
                        tokens.Add("kSPQuantInMP");
                    }
                    else
                    {
                        tokens.Add("kSPQuantInModel");
                    }
                    break;
                case BomDbAccess.kMainAmount:
                    if (bIsMainElement)
                        tokens.Add("kMPQuantInModel");
                    else
                        tokensForMainElement.Add("kMPQuantInModel");
                    break;
                
                #region Server
                case BomDbAccess.kIMNumConnOnSite:
                    // The on-site number is requested for both the object and its main part.
                    tokens.Add("kMPNum");
                    tokensForMainElement.Add("kMPNum");
                    break;
                #endregion

                #region Subtotals
                case BomDbAccess.kILength:
                case BomDbAccess.kISawLength:
                case BomDbAccess.kISysLength:
                case BomDbAccess.kIWidth:
                case BomDbAccess.kIThick:
                case BomDbAccess.kIWeight:
                case BomDbAccess.kIPaint:
                case BomDbAccess.kIWeightMetre:
                case BomDbAccess.kIPaintMetre:
                case BomDbAccess.kIArea1:
                case BomDbAccess.kIArea2:
                case BomDbAccess.kIContour:
                case BomDbAccess.kIDiameter:
                case BomDbAccess.kIRadius:
                case BomDbAccess.kIAngleX1:
                case BomDbAccess.kIAngleX2:
                case BomDbAccess.kIAngleY1:
                case BomDbAccess.kIAngleY2:
                case BomDbAccess.kIB:
                case BomDbAccess.kIC:
                case BomDbAccess.kID:
                case BomDbAccess.kIE:
                case BomDbAccess.kIExactWeight:
                case BomDbAccess.kIGlobalWeight:
                case BomDbAccess.kIGlobalPaint:
                case BomDbAccess.kIGlobalExactWeight:
                case BomDbAccess.kSLength:
                case BomDbAccess.kSSawLength:
                case BomDbAccess.kSArea:
                case BomDbAccess.kITotalWeight:
                case BomDbAccess.kITotalPaint:
                case BomDbAccess.kIBevelledNote:
                    // Geometry fields add no token. They only set the flag, which turns into
                    // HasGeometryTokens on the COM object.
                    bHasGeometryTokens = true;
                    break;
                case BomDbAccess.kMUnitWeight:
                case BomDbAccess.kMUnitPaint:
                case BomDbAccess.kMTotalWeight:
                case BomDbAccess.kMTotalPaint:
                case BomDbAccess.kMX:
                case BomDbAccess.kMY:
                case BomDbAccess.kMZ:
                case BomDbAccess.kMAWeight:
                case BomDbAccess.kMAPaint:
				case BomDbAccess.kMUnitExactWeight:
                case BomDbAccess.kMTotalExactWeight:
                case BomDbAccess.kMAExactWeight:
                    // For main-part geometry fields, the flag goes to the object's own entry when
                    // this object is the main part, and to its main part's entry otherwise.
                    if (bIsMainElement)
                    {
                        bHasGeometryTokens = true;
                    }
                    else
                    {
                        bMainElementHasGeometryTokens = true;
                    }
                    break;
                #endregion
		
			    #region Detail Attributes
                case BomDbAccess.kDDrawingDate:
                    tokens.Add("kDDrawingDate");
                    break;
                case BomDbAccess.kDDrawingIssueDate:
                    tokens.Add("kDDrawingIssueDate");
                    break;
                case BomDbAccess.kDDrawingMPs:
                    tokens.Add("kDDrawingMPs");
                    break;
                case BomDbAccess.kDDrawingName:
                    tokens.Add("kDDrawingName");
                    break;
                case BomDbAccess.kDDrawingNumber:
                    tokens.Add("kDDrawingNumber");
                    break;
                case BomDbAccess.kDDrawingPath:
                    tokens.Add("kDDrawingPath");
                    break;
                case BomDbAccess.kDDrawingSPs:
                    tokens.Add("kDDrawingSPs");
                    break;
                case BomDbAccess.kDDrawingType:
                    tokens.Add("kDDrawingType");
                    break;
                case BomDbAccess.kDDrawingUpdateStatus:
                    tokens.Add("kDDrawingUpdateStatus");
                    break;
                case BomDbAccess.kDPrototypeName:
                    tokens.Add("kDPrototypeName");
                    break;
                case BomDbAccess.kDRevisionAuthor:
                    tokens.Add("kDRevisionAuthor");
                    break;
                case BomDbAccess.kDRevisionDate:
                    tokens.Add("kDRevisionDate");
                    break;
                case BomDbAccess.kDRevisionDescription:
                    tokens.Add("kDRevisionDescription");
                    break;
                case BomDbAccess.kDRevisionMark:
                    tokens.Add("kDRevisionMark");
                    break;
                case BomDbAccess.kDDetailChangedOn:
                    tokens.Add("kDDetailChangedOn");
                    break;
                case BomDbAccess.kDDetailedObject:
                    tokens.Add("kDDetailedObject");
                    break;
                case BomDbAccess.kDDetailedObjectType:
                    tokens.Add("kDDetailedObjectType");
                    break;
                case BomDbAccess.kDDetailMP:
                    tokens.Add("kDDetailMP");
                    break;
                case BomDbAccess.kDDetailScale:
                    tokens.Add("kDDetailScale");
                    break;
                case BomDbAccess.kDDetailSP:
                    tokens.Add("kDDetailSP");
                    break;
                case BomDbAccess.kDDetailStatus:
                    tokens.Add("kDDetailStatus");
                    break;
                case BomDbAccess.kDDetailStyle:
                    tokens.Add("kDDetailStyle");
                    break;
                case BomDbAccess.kDDetailTitle:
                    tokens.Add("kDDetailTitle");
                    break;
                case BomDbAccess.kDDetailType:
                    tokens.Add("kDDetailType");
                    break;
                case BomDbAccess.kDDwgList:
                    tokens.Add("kDDwgList");
                    break;
                case BomDbAccess.kDProcessName:
                    tokens.Add("kDProcessName");
                    break;
                #endregion
            }

            // A second pass runs over the same normalised field. In assembly lists that have a
            // main-part level, and are not general-parts lists, numbering fields also need the
            // main part's list of single parts.
            switch (strDataField)
            {
                case BomDbAccess.kIMainPartNum:
                case BomDbAccess.kMNum:
                case BomDbAccess.kIMNum:
                case BomDbAccess.kINum:
                case BomDbAccess.kIPNum:
                    {
                        //Because of the lack of SP-Quantity when mainpart level
                        //doesn´t exist which means that we always have to use these attributes.
                        if (isAssemblyList && BomModelExtractRepr.isMainPartLevelPresent() && m_nTemplateType != eTemplateType.kGeneralPartsList)
                        {
                            if (bIsMainElement)
                                tokens.Add("kMPGroupSPs");
                            else
                                tokensForMainElement.Add("kMPGroupSPs");
                        }
                        break;
                    }
            }
            return tokens;
        }
        #endregion

        #region Class Methods & Properties
        /// <summary>
        /// Updates the XSL node only when it exists, and does not create one, unlike the
        /// PresentItemMask setter.
        /// </summary>
        public void setNewXSLFile(string strXSLFileName)
        {
            this.m_strXSL = strXSLFileName;
            XmlNode nd = this.ReportTypeNode.SelectSingleNode("//" + BomDbAccess.kXSLNode);
            if (null != nd)
                nd.InnerXml = this.m_strXSL;
        }

        public string XSLFileName
        {
            get { return m_strXSL; }
        }

        public bool isAssemblyList
        {
            get
            {
                // These six template types take the assembly paths for tokens, Section_Format and
                // getUpdReqToken.
                return (m_nTemplateType == eTemplateType.kGeneralList ||
                        m_nTemplateType == eTemplateType.kStructuredList ||
                        m_nTemplateType == eTemplateType.kMainPartsList ||
                        m_nTemplateType == eTemplateType.kCompoundBeamsList ||
                        m_nTemplateType == eTemplateType.kGeneralPartsList ||
                        m_nTemplateType == eTemplateType.kDerivedDocumentsStructuredList);
            }
        }

        private void SawList_FetchData(object sender, DataDynamics.ActiveReports.ActiveReport3.FetchEventArgs eArgs)
        {
            try
            {
                DataDynamics.ActiveReports.DataSources.XMLDataSource ds = (DataDynamics.ActiveReports.DataSources.XMLDataSource)rpt.DataSource;
                object oClassName = ds.Field(BomDbAccess.kIClass, false);
                object oName = ds.Field(BomDbAccess.kIName, false);
                // Only beam records get saw-cut pictures. Every other class leaves the two fields
                // untouched.
                if (oClassName.ToString() != "Beam")
                    return;

                DataDynamics.ActiveReports.Field SawCutWebField = rpt.Fields[BomDbAccess.kSawCutWeb];
                DataDynamics.ActiveReports.Field SawCutFlangeField = rpt.Fields[BomDbAccess.kSawCutFlange];

                double dAngleX1 = 0, dAngleX2 = 0;
                double dAngleY1 = 0, dAngleY2 = 0;

                string strAngleX1 = ds.Field(BomDbAccess.kIAngleX1, false).ToString();
                string strAngleX2 = ds.Field(BomDbAccess.kIAngleX2, false).ToString();

                BeamSawBitmaps bsb = new BeamSawBitmaps(oName.ToString());

                // Both angles must parse with the current culture. The flange picture uses the
                // negated X angles, and the web picture uses the Y angles as read.
                if (Double.TryParse(strAngleX1, out dAngleX1) && Double.TryParse(strAngleX2, out dAngleX2))
                {
                    System.Drawing.Bitmap bmp = bsb.getBitmap(true, -dAngleX1, -dAngleX2);
                    SawCutFlangeField.Value = bmp;
                }
                
                string strAngleY1 = ds.Field(BomDbAccess.kIAngleY1, false).ToString();
                string strAngleY2 = ds.Field(BomDbAccess.kIAngleY2, false).ToString();

                if (Double.TryParse(strAngleY1, out dAngleY1) && Double.TryParse(strAngleY2, out dAngleY2))
                {
                    System.Drawing.Bitmap bmp = bsb.getBitmap(false, dAngleY1, dAngleY2);
                    SawCutWebField.Value = bmp;
                }
            }
            catch
            {
                // Any failure while reading fields or drawing ends the data fetch by marking end
                // of file.
                eArgs.EOF = true;
            }
        }

        private void SawList_DataInitialize(object sender, System.EventArgs eArgs)
        {
            // The two calculated picture fields must exist before FetchData assigns their values.
            rpt.Fields.Add(BomDbAccess.kSawCutWeb);
            rpt.Fields.Add(BomDbAccess.kSawCutFlange);
        }

        private void AddEvents()
        {
            rpt.ReportStart += new System.EventHandler(this.ReportStartFnc);

            int nSectionCount;
            nSectionCount = rpt.Sections.Count;
            for (int i = 0; i < nSectionCount; i++)
            {
                // Every section gets Section_Format, which itself ignores sections without
                // recorded tokens.
                rpt.Sections[i].Format += new System.EventHandler(this.Section_Format);
            }

            bool bSawListProfilingReport = false;

            int nTotalSections = rpt.Sections.Count;

            // The saw-list handlers are added only when a Detail section holds a Picture bound to
            // one of the two saw-cut fields. The outer loop stops as soon as one is found.
            for (int i = 0; i < nTotalSections && !bSawListProfilingReport; i++)
            {
                if (rpt.Sections[i].Type == DataDynamics.ActiveReports.SectionType.Detail)
                {
                    for (int j = 0; j < rpt.Sections[i].Controls.Count; j++)
                    {
                        DataDynamics.ActiveReports.ARControl control = rpt.Sections[i].Controls[j];
                        if (control.ToString() == "DataDynamics.ActiveReports.Picture")
                        {
                            DataDynamics.ActiveReports.Picture pic = ((DataDynamics.ActiveReports.Picture)control);
                            if (pic.DataField == BomDbAccess.kSawCutWeb || pic.DataField == BomDbAccess.kSawCutFlange)
                            {
                                bSawListProfilingReport = true;
                                break;
                            }
                        }
                    }
                }
            }

            if (bSawListProfilingReport)
            {
                rpt.DataInitialize += new System.EventHandler(this.SawList_DataInitialize);
                rpt.FetchData += new DataDynamics.ActiveReports.ActiveReport3.FetchEventHandler(this.SawList_FetchData);
            }
        }
        #endregion
    }
}
