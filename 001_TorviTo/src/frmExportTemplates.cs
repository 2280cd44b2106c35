/*
 * Dialog that lets the user pick report templates from a tree and export them into one XML file.
 * The constructor clones the caller's tree nodes, and the Load handler shows the clones in
 * ReportList. The left and right buttons, or double clicks, move level-3 nodes between the tree
 * and ExportList, keeping m_SelectedIDsDSNDic in step by node text. On OK the user picks a file,
 * and each selected template is loaded by id and location. Its DStV or ActiveReports layout is
 * copied under a Template element, and the document is written as UTF-16. The chosen path is
 * stored in the application settings and offered again next time.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Windows.Forms;

namespace TorviTo
{
    public class frmExportTemplates : System.Windows.Forms.Form
    {
        private string m_modelDirectory;
        private string m_modelName;
        private string m_strAdvanceTemplates;
        private string m_strUserTemplates;
        private string m_strProjectTemplates;
        /// <summary>
        /// Export file path: starts from the saved setting, is replaced by the file chosen in the
        /// save dialog, and is saved back after writing.
        /// </summary>
        private string m_strPathExport;

        /// <summary>
        /// Clones of the caller's root nodes, because a TreeNode can belong to only one TreeView at
        /// a time.
        /// </summary>
        private TreeNode[] m_TreeNodes;
        /// <summary>
        /// Template id and report location of one selected node, the two values BomTemplate needs
        /// to load it.
        /// </summary>
        internal class BomIDsDSNPair
        {
            public int id;
            public eReportLocation dsn;

            public BomIDsDSNPair(int _id, eReportLocation _dsn)
            {
                id = _id;
                dsn = _dsn;
            }
        }
        /// <summary>
        /// Mirrors ExportList: one entry per listed item, keyed by the node text shown in the list.
        /// </summary>
        Dictionary<string, BomIDsDSNPair> m_SelectedIDsDSNDic;

        private System.ComponentModel.IContainer components;

        //constructor
        public frmExportTemplates(string modelDirectory, string modelName, TreeNodeCollection nodes)
        {
            m_modelDirectory = modelDirectory;
            m_modelName = modelName;

            m_strPathExport = TorviTo.Properties.Settings.Default.PathExport;

            InitializeComponent();
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
            ReportList.Nodes.Clear();

            // TreeNode.Clone copies each node together with its subtree, so the full hierarchy is
            // shown.
            m_TreeNodes = new TreeNode[nodes.Count];
            for (int i = 0; i < nodes.Count; i++)
            {
                m_TreeNodes[i] = (TreeNode)nodes[i].Clone();
            }

            m_SelectedIDsDSNDic = new Dictionary<string, BomIDsDSNPair>();
            LocalizeGui();
        }

        private void LocalizeGui()
        {
            lblTemplates.Text = BomDbAccess.getPrompt(27078, "Available templates");
            lblSelected.Text = BomDbAccess.getPrompt(27079, "Selected templates");
            Text = BomDbAccess.getPrompt(27080, "Export");
            btnOk.Text = BomDbAccess.getPrompt(27005, "&OK");
            btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");

            m_strAdvanceTemplates = BomDbAccess.getPrompt(27118, "Advance templates");
            m_strUserTemplates = BomDbAccess.getPrompt(27119, "User templates");
            m_strProjectTemplates = BomDbAccess.getPrompt(27120, "Project templates");
        }

        //service functions
        private void frmExportTemplates_Load(object sender, System.EventArgs e)
        {
            ReportList.Nodes.Clear();
            ReportList.Nodes.AddRange(m_TreeNodes);
        }

        /// <summary>
        /// Adds the selected tree node to the export list; also wired to the tree's DoubleClick.
        /// </summary>
        private void btnLeft_Click(System.Object sender, System.EventArgs e)
        {
            TreeNode curSel = ReportList.SelectedNode;
            if (curSel != null)
            {
                // Root nodes are never added, and a node whose text is already listed is ignored,
                // which also keeps Dictionary.Add below from throwing on a duplicate key.
                if (curSel.Parent != null)
                {
                    foreach (string s in ExportList.Items)
                        if (s == curSel.Text)
                            return;
                }
                else
                    return;

                // Only nodes at depth 3 are added; nodes at levels 1 and 2 pass the checks above
                // but add nothing.
                if (curSel.Level == 3)
                {
                    ExportList.Items.Add(curSel.Text);
                    // The Tag must hold integer text or int.Parse throws; e.g. a node tagged "15"
                    // under a root tagged "2" is stored as id 15 with location (eReportLocation)2.
                    m_SelectedIDsDSNDic.Add(curSel.Text, new BomIDsDSNPair(int.Parse(curSel.Tag.ToString()), getNodeReportLocation(curSel)));
                }
            }

            // OK is enabled once at least one item is listed; only btnRight_Click disables it
            // again.
            if (ExportList.Items.Count > 0)
                btnOk.Enabled = true;
        }

        /// <summary>
        /// Removes the selected list item and its dictionary entry; also wired to ExportList's
        /// DoubleClick.
        /// </summary>
        private void btnRight_Click(System.Object sender, System.EventArgs e)
        {
            if (ExportList.SelectedItem == null)
                return;
            // The dictionary entry goes first, while SelectedItem still refers to the item being
            // removed.
            m_SelectedIDsDSNDic.Remove(ExportList.SelectedItem.ToString());
            ExportList.Items.Remove(ExportList.SelectedItem);

            if (ExportList.Items.Count > 0)
            {
                // Selecting the first remaining item lets repeated clicks keep removing; an
                // emptied list disables OK instead.
                ExportList.SelectedIndex = 0;
            }
            else
            {
                btnOk.Enabled = false;
            }
        }

        /// <summary>
        /// Builds an Export document whose Templates element holds one Template element per
        /// loadable selection, then writes it to the chosen file; cancelling the save dialog writes
        /// nothing.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            SaveFileDialog dlgSave = new SaveFileDialog();
            dlgSave.FileName = m_strPathExport;
            dlgSave.Filter = @"Advance exports (*.temp)|*.temp|All files (*.*)|*.*";
            dlgSave.CheckFileExists = false;
            DialogResult res = dlgSave.ShowDialog();
            if (res != DialogResult.OK)
                return;

            m_strPathExport = dlgSave.FileName;

            XmlDocument xmlDocEx = new XmlDocument();
            XmlNode elementExportEx;
            XmlAttribute nodeAtt;
            elementExportEx = xmlDocEx.CreateNode("element", "Export", "");
            nodeAtt = xmlDocEx.CreateAttribute("Type");
            nodeAtt.InnerXml = "Welvidex";
            elementExportEx.Attributes.Append(nodeAtt);
 
            XmlNode eTemplates = xmlDocEx.CreateNode("element", "Templates", "");
            elementExportEx.AppendChild(eTemplates);
            //Generate xml file
            foreach (KeyValuePair<string, BomIDsDSNPair> pair in m_SelectedIDsDSNDic)
            {
                BomTemplate template = new BomTemplate(pair.Value.id, pair.Value.dsn, -1, m_modelDirectory, m_modelName);
                // Templates that fail to load are skipped and leave no element.
                if (!template.isValid)
                    continue;

                XmlNode nodeReport = xmlDocEx.CreateNode("element", "Template", "");
                nodeAtt = xmlDocEx.CreateAttribute("name");
                nodeAtt.Value = template.TemplateRunName;
                nodeReport.Attributes.Append(nodeAtt);
                nodeAtt = xmlDocEx.CreateAttribute("type");
                // The type and typeName attributes come from this one lookup, as the pair's id and
                // Name.
                BomDbKeyNamePair nodeType = BomDbAccess.getTypeOfTemplate(template.Location, template.TemplateKey);
                nodeAtt.InnerXml = nodeType.id.ToString();
                nodeReport.Attributes.Append(nodeAtt);
                nodeAtt = xmlDocEx.CreateAttribute("typeName");
                nodeAtt.Value = nodeType.Name.ToString();
                nodeReport.Attributes.Append(nodeAtt);
                nodeAtt = xmlDocEx.CreateAttribute("Category");
                nodeAtt.InnerXml = BomDbAccess.getCategoryOfTemplate(template.Location, template.TemplateKey).ToString();
                nodeReport.Attributes.Append(nodeAtt);

                XmlNode nodeRepDef = null;
                XmlNode newNodeRepDef = null;
                // DStV templates export their DStV node, and all others their ActiveReportsLayout
                // node, each looked up as the root element of the definition document.
                if (template.IsDstvTemplate)
                {
                    nodeRepDef = template.ReportDefinitionXml.SelectSingleNode("DStV");

                    newNodeRepDef = xmlDocEx.CreateNode("element", "DStV", "");
                    if (nodeRepDef != null)
                    {
                        // Setting InnerXml to the source node's OuterXml parses a copy into
                        // xmlDocEx, because the source node belongs to another document; the copy
                        // becomes the wrapper's first child, and the wrapper itself is never
                        // written.
                        newNodeRepDef.InnerXml = nodeRepDef.OuterXml;
                    }
                }
                else
                {
                    nodeRepDef = template.ReportDefinitionXml.SelectSingleNode("ActiveReportsLayout");

                    newNodeRepDef = xmlDocEx.CreateNode("element", "ActiveReportsLayout2", "");
                    if (nodeRepDef != null)
                    {
                        newNodeRepDef.InnerXml = nodeRepDef.OuterXml;
                    }
                }
                // If the definition node was not found, FirstChild is null and the template is
                // skipped like one that fails to load.
                if (newNodeRepDef.FirstChild == null)
                    continue;
                // AppendChild moves that copy out of the wrapper and into the Template element.
                nodeReport.AppendChild(newNodeRepDef.FirstChild);
                eTemplates.AppendChild(nodeReport);
                elementExportEx.AppendChild(eTemplates);
            }

            xmlDocEx.AppendChild(elementExportEx);
            // Encoding.Unicode writes the file as UTF-16.
            XmlWriter writer = new XmlTextWriter(m_strPathExport, Encoding.Unicode);
            xmlDocEx.WriteTo(writer);
            writer.Flush();
            writer.Close();

            // Stored only after the write has finished, so the next export starts from this file.
            TorviTo.Properties.Settings.Default.PathExport = m_strPathExport;
            TorviTo.Properties.Settings.Default.Save();
        }

        /// <summary>
        /// Returns the location held as integer text in the root node's Tag, reached by walking up
        /// from any non-root node; a null or root node gives (eReportLocation)(-1).
        /// </summary>
        private eReportLocation getNodeReportLocation(TreeNode curSel)
        {
            int iValue = -1;

            if (curSel != null)
            {
                int iLevel = curSel.Level;
                if (iLevel >= 1)
                {
                    TreeNode node = curSel;
                    // For a level-3 node this climbs three parents.
                    while (node.Level > 0)
                        node = node.Parent;
                    iValue = int.Parse(node.Tag.ToString());
                }
            }
            return (eReportLocation)iValue;
        }



        /// <summary>
        /// Disposes the designer-created components, such as the image list, together with the
        /// form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Creates the controls, applies their resources and wires the click, double-click and Load
        /// handlers used above.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmExportTemplates));
            this.ReportList = new System.Windows.Forms.TreeView();
            this.ExportList = new System.Windows.Forms.ListBox();
            this.lblTemplates = new System.Windows.Forms.Label();
            this.lblSelected = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnRight = new System.Windows.Forms.Button();
            this.btnLeft = new System.Windows.Forms.Button();
            this.imgLayout = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // ReportList
            // 
            this.ReportList.HideSelection = false;
            resources.ApplyResources(this.ReportList, "ReportList");
            this.ReportList.ImageList = this.imgLayout;
            this.ReportList.Name = "ReportList";
            this.ReportList.DoubleClick += new System.EventHandler(this.btnLeft_Click);
            // 
            // ExportList
            // 
            this.ExportList.FormattingEnabled = true;
            resources.ApplyResources(this.ExportList, "ExportList");
            this.ExportList.Name = "ExportList";
            this.ExportList.Sorted = true;
            this.ExportList.DoubleClick += new System.EventHandler(this.btnRight_Click);
            // 
            // lblTemplates
            // 
            resources.ApplyResources(this.lblTemplates, "lblTemplates");
            this.lblTemplates.Name = "lblTemplates";
            // 
            // lblSelected
            // 
            resources.ApplyResources(this.lblSelected, "lblSelected");
            this.lblSelected.Name = "lblSelected";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnRight
            // 
            resources.ApplyResources(this.btnRight, "btnRight");
            this.btnRight.ForeColor = System.Drawing.SystemColors.Control;
            this.btnRight.Name = "btnRight";
            this.btnRight.UseVisualStyleBackColor = false;
            this.btnRight.Click += new System.EventHandler(this.btnRight_Click);
            // 
            // btnLeft
            // 
            this.btnLeft.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.btnLeft, "btnLeft");
            this.btnLeft.ForeColor = System.Drawing.SystemColors.Control;
            this.btnLeft.Name = "btnLeft";
            this.btnLeft.UseVisualStyleBackColor = false;
            this.btnLeft.Click += new System.EventHandler(this.btnLeft_Click);
            // 
            // imgLayout
            // 
            this.imgLayout.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgLayout.ImageStream")));
            this.imgLayout.TransparentColor = System.Drawing.Color.Transparent;
            this.imgLayout.Images.SetKeyName(0, "");
            this.imgLayout.Images.SetKeyName(1, "");
            this.imgLayout.Images.SetKeyName(2, "");
            this.imgLayout.Images.SetKeyName(3, "");
            this.imgLayout.Images.SetKeyName(4, "");
            this.imgLayout.Images.SetKeyName(5, "");
            this.imgLayout.Images.SetKeyName(6, "");
            this.imgLayout.Images.SetKeyName(7, "");
            this.imgLayout.Images.SetKeyName(8, "");
            this.imgLayout.Images.SetKeyName(9, "");
            this.imgLayout.Images.SetKeyName(10, "");
            this.imgLayout.Images.SetKeyName(11, "");
            this.imgLayout.Images.SetKeyName(12, "");
            this.imgLayout.Images.SetKeyName(13, "");
            this.imgLayout.Images.SetKeyName(14, "");
            this.imgLayout.Images.SetKeyName(15, "");
            this.imgLayout.Images.SetKeyName(16, "");
            this.imgLayout.Images.SetKeyName(17, "");
            this.imgLayout.Images.SetKeyName(18, "");
            this.imgLayout.Images.SetKeyName(19, "");
            this.imgLayout.Images.SetKeyName(20, "");
            this.imgLayout.Images.SetKeyName(21, "");
            this.imgLayout.Images.SetKeyName(22, "");
            this.imgLayout.Images.SetKeyName(23, "");
            this.imgLayout.Images.SetKeyName(24, "");
            this.imgLayout.Images.SetKeyName(25, "");
            this.imgLayout.Images.SetKeyName(26, "");
            this.imgLayout.Images.SetKeyName(27, "");
            this.imgLayout.Images.SetKeyName(28, "");
            this.imgLayout.Images.SetKeyName(29, "");
            this.imgLayout.Images.SetKeyName(30, "");
            this.imgLayout.Images.SetKeyName(31, "");
            this.imgLayout.Images.SetKeyName(32, "");
            this.imgLayout.Images.SetKeyName(33, "");
            this.imgLayout.Images.SetKeyName(34, "");
            this.imgLayout.Images.SetKeyName(35, "");
            this.imgLayout.Images.SetKeyName(36, "fcontent.bmp");
            this.imgLayout.Images.SetKeyName(37, "tlb_btndel.bmp");
            // 
            // frmExportTemplates
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.lblSelected);
            this.Controls.Add(this.lblTemplates);
            this.Controls.Add(this.btnRight);
            this.Controls.Add(this.btnLeft);
            this.Controls.Add(this.ExportList);
            this.Controls.Add(this.ReportList);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmExportTemplates";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.frmExportTemplates_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.TreeView ReportList;
        public System.Windows.Forms.ListBox ExportList;
        private System.Windows.Forms.Button btnRight;
        private System.Windows.Forms.Button btnLeft;
        private System.Windows.Forms.Label lblTemplates;
        private System.Windows.Forms.Label lblSelected;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.ImageList imgLayout;
    }
}
