/*
 * Window that shows either an ActiveReports document or DSTV text, chosen by file extension or by
 * the template, and lets the user open, save and export it. Built from a file path, it loads that
 * file; built from a BomTemplate, it shows the result held in memory. The Load event runs
 * LoadDocument and then UpdateUI. While m_Template is set, the result counts as unsaved, so
 * closing asks to save. A successful save writes the file, records it in the database and clears
 * m_Template.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DataDynamics.ActiveReports.Document;
using DSCROOTSCOMLib;

namespace TorviTo
{
    /// <summary>
    /// Form used to display the result of bom generationfor templates
    /// Rdf or Dstv
    /// </summary>
    public class frmViewerForm : System.Windows.Forms.Form
    {
        #region GUI definition:

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Shows .rdf reports, while richTextBox1 shows DSTV text; UpdateUI makes exactly one of
        /// the two visible.
        /// </summary>
        public DataDynamics.ActiveReports.Viewer.Viewer viewer1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButtonOpen;
        private System.Windows.Forms.ToolStripButton toolStripButtonSave;
        private System.Windows.Forms.ToolStripButton toolStripExport;
        private System.Windows.Forms.RichTextBox richTextBox1;
        #endregion GUI definition:

        /// <summary>
        /// Property used to check if the report was maybe saved by the user
        /// to avoid saving it on database in the case this form is called from $ASTBOM
        /// </summary>
        public string SavedFileFullPath
        {
            // Holds the last path written by SaveReport, so code that showed the form can tell
            // whether the user already saved the report.
            get { return m_strSavedFileFullPath;  }
            set { m_strSavedFileFullPath = value; }
        }

        #region Members
        private string m_strSavedFileFullPath;
        private string m_strFilePath = "";
        /// <summary>
        /// Localized title text, used as the window name and as the error box caption.
        /// </summary>
        private string m_ViewerName;
        /// <summary>
        /// Non-null only for a generated result that has not been saved; SaveReport and the Open
        /// button clear it.
        /// </summary>
        private BomTemplate m_Template;
        /// <summary>
        /// Starts true, so a form whose file is missing shows the empty text box rather than the
        /// report viewer.
        /// </summary>
        private bool m_bIsDstv = true;
        #endregion Members


        /// <summary>
        /// Constructor used to open an existing report located in the filepath
        /// </summary>
        /// <param name="_filePath"></param>
        public frmViewerForm(string _filePath)
        {
            InitializeComponent();
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);

            LocalizeGui();

            // A missing file leaves the path empty, which later disables Save and Export and gives
            // the bare viewer title.
            if (!File.Exists(_filePath))
                return;
            m_strFilePath = _filePath;

            string strExtension = Path.GetExtension(m_strFilePath);
            // Anything not ending in .rdf, compared without case, counts as DSTV: ".RDF" opens in
            // the report viewer, while ".dat", ".kni", ".txt" or no extension at all open as text.
            m_bIsDstv = (0 != String.Compare(strExtension, ".rdf", StringComparison.InvariantCultureIgnoreCase));
            m_Template = null;
        }
        /// <summary>
        /// Constructor used for Template generation
        /// </summary>
        /// <param name="_template"></param>
        public frmViewerForm(BomTemplate _template)
        {
            InitializeComponent();
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
            LocalizeGui();

            m_Template = _template;
            m_bIsDstv = m_Template.IsDstvTemplate;
            // This path only serves as the default save name, directory and location; for example,
            // model directory ModelDir, model Tower, run Plates and extension nc1 give
            // ModelDir\Tower\Dstv\Plates.nc1, and a non-DSTV run gives
            // ModelDir\Tower\BOM\Plates.rdf.
            m_strFilePath = m_Template.ModelDirectory + "\\" + m_Template.ModelName;
            if (m_bIsDstv)
                m_strFilePath += ("\\Dstv\\" + m_Template.TemplateRunName + "." + m_Template.m_DstvTemplate.Extension);
            else
                m_strFilePath += ("\\BOM\\" + m_Template.TemplateRunName + ".rdf");
        }
        /// <summary>
        /// Update the UI based on the state of the viewed report
        /// </summary>
        private void UpdateUI()
        {
            // Export is hidden for DSTV text, matching toolStripExport_Click, which also ignores
            // DSTV.
            viewer1.Visible = !m_bIsDstv;
            richTextBox1.Visible = m_bIsDstv;

            toolStripExport.Visible = !m_bIsDstv;
            UpdateWindowName();
        }
        /// <summary>
        /// Update the GUI after a localization change
        /// </summary>
        private void LocalizeGui()
        {
            m_ViewerName = BomDbAccess.getPrompt(27084, "Rdf Viewer");
            toolStripExport.Text = BomDbAccess.getPrompt(24120, "Export");
            toolStripButtonSave.Text = BomDbAccess.getPrompt(27106, "Save");
            toolStripButtonOpen.Text = BomDbAccess.getPrompt(27105, "Open");
        }
        private void UpdateWindowName()
        {
            // Without a template, the title shows the file path, and Save and Export are usable
            // only when a path is known; a generated result always allows them.
            if (m_Template == null)
            {
                if (string.IsNullOrEmpty(m_strFilePath))
                {
                    this.Text = m_ViewerName;
                    toolStripButtonSave.Enabled = false;
                    toolStripExport.Enabled = false;
                }
                else
                {
                    this.Text = m_ViewerName  + " - [" + m_strFilePath + "]";
                    toolStripButtonSave.Enabled = true;
                    toolStripExport.Enabled = true;
                }
            }
            else
            {
                this.Text = m_Template.TemplateRunName;
                toolStripButtonSave.Enabled = true;
                toolStripExport.Enabled = true;
            }
        }
        private void ViewerForm_Load(object sender, System.EventArgs e)
        {
            LoadDocument();
            UpdateUI();
        }
        private void LoadDocument()
        {
            // With no template and no file there is nothing to load, so the current content stays.
            if (m_Template == null && !File.Exists(m_strFilePath))
                return;
            try
            {
                if (m_bIsDstv)
                {
                    // A file is read from disk as plain text, while a generated result comes from
                    // the template's in-memory DSTV string; likewise, the report viewer either
                    // loads the .rdf file or takes the template's document object.
                    if (m_Template == null)
                    {
                        richTextBox1.LoadFile(m_strFilePath, RichTextBoxStreamType.PlainText);
                    }
                    else
                    {
                        richTextBox1.Text = m_Template.m_strDstvResult;
                    }
                    richTextBox1.Update();
                }
                else
                {
                    if (m_Template == null)
                    {
                        viewer1.Document.Load(m_strFilePath);
                    }
                    else
                    {
                        viewer1.Document = m_Template.ARDocument;
                    }
                    viewer1.Update();
                }
            }
            catch
            {
            }
        }
        public string getBomDirectory()
        {
            string strDirectory = "";
            // Returns an empty string when there is no path or Path.GetDirectoryName throws, so
            // the Open dialog then starts in its default folder.
            if( !string.IsNullOrEmpty( m_strFilePath ) )
            {
                try
                {
                    strDirectory = Path.GetDirectoryName(m_strFilePath);
                }
                catch
                {
                }
            }
            return strDirectory;
        }
        public string getFileNameWithoutExtension()
        {
            string strFileName = "";
            // Same guards as getBomDirectory: an empty path or a failing Path call gives an empty
            // name.
            if( !string.IsNullOrEmpty( m_strFilePath ) )
            {
                try
                {
                    strFileName = Path.GetFileNameWithoutExtension(m_strFilePath);
                }
                catch
                {
                }
            }
            return strFileName;
        }
        private void frmViewerForm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Files opened from disk close without a prompt; only an unsaved generated result
            // asks.
            if (m_Template == null)// means we just open the file
                return;

            DialogResult res;
            string strTitle = BomDbAccess.getPrompt(27084, "Rfd Viewer");
            string strBody = BomDbAccess.getPrompt(27110, "Do you want to save the report ?");
            res = MessageBox.Show(strBody, strTitle,MessageBoxButtons.YesNoCancel,
                                    MessageBoxIcon.Exclamation);

            switch (res)
            {
                case DialogResult.Yes:
                    // SaveReport clears m_Template only after a successful write, so the check
                    // below keeps the form open when the user cancelled the save dialog or the
                    // save failed, and lets it close otherwise.
                    SaveReport();
                    // save report and exit, or stay open if the report was not saved
                    if (m_Template != null)
                        e.Cancel = true;
                    break;
                case DialogResult.No:
                    // quit without saving
                    break;
                case DialogResult.Cancel:
                    //cancel the closing
                    e.Cancel = true;
                    break;
            }
        }
        private void SaveReport()
        {
            SaveFileDialog saveDlg = new SaveFileDialog();
            saveDlg.CheckPathExists = true;
            saveDlg.SupportMultiDottedExtensions = true;
            saveDlg.FileName = m_strFilePath;
            if (m_bIsDstv)
                saveDlg.Filter = "(*.dat)|*.dat|(*.kni)|*.kni|(*.txt)|*.txt|All Dstv files(*.dat;*.kni;*.txt)|*.dat;*.kni;*.txt";
            else
                saveDlg.Filter = "Bom Files (*.rdf)|*.rdf";



            if (DialogResult.OK == saveDlg.ShowDialog(this))
            {
                try
                {
                    string strSavedFileFullPath = saveDlg.FileName;
                    if (m_bIsDstv)
                        richTextBox1.SaveFile(strSavedFileFullPath, RichTextBoxStreamType.PlainText);
                    else
                    {
                        // Adds the extension when the chosen name lacks it; for example, "Plates"
                        // becomes "Plates.rdf".
                        if (!strSavedFileFullPath.EndsWith(".rdf"))
                            strSavedFileFullPath += ".rdf";
                        viewer1.Document.Save(strSavedFileFullPath, RdfFormat.CompleteRdfFormat);
                    }
                    // Must run before m_Template is cleared below, because SaveReportToDatabase
                    // returns at once when there is no template.
                    SaveReportToDatabase(strSavedFileFullPath);
                    // backup file path
                    m_strSavedFileFullPath = strSavedFileFullPath;
                    m_Template = null; // prevent saving on database when user clicks on X close of form
                    // The form now treats the saved file like one opened from disk, so the title
                    // switches to the path and closing no longer prompts.
                    m_strFilePath = strSavedFileFullPath;
                    UpdateWindowName();

                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message, m_ViewerName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
        private void SaveReportToDatabase(string strFullPathFileName)
        {
            if (m_Template == null)
                return;

            // Keeps only the file name; with no backslash, LastIndexOf gives -1 and the whole
            // string is kept.
            int nSlashPos = strFullPathFileName.LastIndexOf('\\');
            string strFileName = strFullPathFileName.Substring(nSlashPos + 1);

            int nTemplateKey = BomDbAccess.templateNameExists(eReportLocation.kProject, m_Template.TemplateRunName);
            // The project lookup is by the template's run name; when it finds none, the report
            // type and the template definition are saved to the project first, so SaveReport gets
            // a valid template key.
            if (-1 == nTemplateKey)// means the template doesn't exist in database, we need to save it
            {
                int nReportTypeKey = BomDbAccess.saveReportTypeToProject(m_Template.Location, m_Template.TemplateKey);
                // need to give the parameters the displayed name
                nTemplateKey =
                    BomDbAccess.SaveTemplate(eReportLocation.kProject,
                                                m_Template.ReportDefinitionXml.InnerXml,
                                                nReportTypeKey,
                                                m_Template.TemplateRunName,//backup the displayed name
                                                -1);
            }
            BomDbAccess.SaveReport(-1, m_Template.ModelExtractKey, nTemplateKey, strFileName);
        }

        public DataDynamics.ActiveReports.Document.Document GetReportDoc
        {
            get { return viewer1.Document; }
        }

        private void toolStripExport_Click(object sender, System.EventArgs e)
        {
            // DSTV text cannot be exported; for reports, frmExport is given this form as ParentFrm
            // and shown modally.
            if (m_bIsDstv)
                return;
            frmExport frmExport = new frmExport();
            frmExport.ParentFrm = this;
            frmExport.ShowDialog();
        }

        private void toolStripButtonOpen_Click(object sender, EventArgs e)
        {
            OpenFileDialog openDlg = new OpenFileDialog();
            // Starts browsing in the folder of the current file.
            openDlg.InitialDirectory = getBomDirectory();
            openDlg.FileName = "";
            openDlg.Filter = "All BOM Files (*.rdf;*.dat;*.kni;*.txt)|*.rdf;*.dat;*.kni;*.txt|Bom Files (*.rdf)|*.rdf|Dstv Files (*.dat;*.kni;*.txt)|*.dat;*.kni;*.txt";

            if ( DialogResult.OK == openDlg.ShowDialog(this) )
            {
                m_strFilePath = openDlg.FileName;
                string strExtension = Path.GetExtension(m_strFilePath);
                // Uses the same extension rule as the file-path constructor, and clearing
                // m_Template turns off the save prompt on close for the newly opened file.
                m_bIsDstv = (0 != String.Compare(strExtension, ".rdf", StringComparison.InvariantCultureIgnoreCase));
                m_Template = null; // prevent saving on database when user clicks on X close of form
                LoadDocument();
                UpdateUI();
            }
        }

        private void toolStripButtonSave_Click(object sender, EventArgs e)
        {
            SaveReport();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmViewerForm));
            this.viewer1 = new DataDynamics.ActiveReports.Viewer.Viewer();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonOpen = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonSave = new System.Windows.Forms.ToolStripButton();
            this.toolStripExport = new System.Windows.Forms.ToolStripButton();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // viewer1
            // 
            resources.ApplyResources(this.viewer1, "viewer1");
            this.viewer1.BackColor = System.Drawing.SystemColors.Control;
            this.viewer1.Document = new DataDynamics.ActiveReports.Document.Document("ARNet Document");
            this.viewer1.Name = "viewer1";
            this.viewer1.ReportViewer.BackColor = System.Drawing.SystemColors.Control;
            this.viewer1.ReportViewer.CurrentPage = 0;
            this.viewer1.ReportViewer.MultiplePageCols = 3;
            this.viewer1.ReportViewer.MultiplePageRows = 2;
            this.viewer1.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Normal;
            this.viewer1.TableOfContents.Text = "Table Of Contents";
            this.viewer1.TableOfContents.Width = 200;
            this.viewer1.TabTitleLength = 35;
            this.viewer1.Toolbar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // toolStrip1
            // 
            this.toolStrip1.BackColor = System.Drawing.SystemColors.ControlLight;
            this.toolStrip1.CanOverflow = false;
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonOpen,
            this.toolStripButtonSave,
            this.toolStripExport});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // toolStripButtonOpen
            // 
            this.toolStripButtonOpen.BackColor = System.Drawing.SystemColors.ControlLight;
            this.toolStripButtonOpen.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.toolStripButtonOpen, "toolStripButtonOpen");
            this.toolStripButtonOpen.Name = "toolStripButtonOpen";
            this.toolStripButtonOpen.Click += new System.EventHandler(this.toolStripButtonOpen_Click);
            // 
            // toolStripButtonSave
            // 
            resources.ApplyResources(this.toolStripButtonSave, "toolStripButtonSave");
            this.toolStripButtonSave.Name = "toolStripButtonSave";
            this.toolStripButtonSave.Click += new System.EventHandler(this.toolStripButtonSave_Click);
            // 
            // toolStripExport
            // 
            this.toolStripExport.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(this.toolStripExport, "toolStripExport");
            this.toolStripExport.Name = "toolStripExport";
            this.toolStripExport.Click += new System.EventHandler(this.toolStripExport_Click);
            // 
            // richTextBox1
            // 
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.ReadOnly = true;
            // 
            // frmViewerForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.viewer1);
            this.Controls.Add(this.richTextBox1);
            this.Controls.Add(this.toolStrip1);
            this.Name = "frmViewerForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmViewerForm_FormClosing);
            this.Load += new System.EventHandler(this.ViewerForm_Load);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}
