/*
 * A COM-visible WinForms control that hosts an ActiveReports viewer filling the whole control, so
 * a COM host can embed it and show report documents. Registration adds the extra CLSID subkeys a
 * host looks for to treat the class as an ActiveX control. Unregistration deletes the class's
 * whole CLSID tree. Once created, the host drives the control through ShowReport and two special
 * key codes: one loads the file path read from the registry utility, and the other refreshes the
 * viewer.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DataDynamics.ActiveReports.Document;
using Microsoft.Win32;

namespace ReportViewerAccessor
{
    [ComVisible(true), Guid("E6C84034-DF5C-49F1-8965-CEEB6233DE71")]
    public class ReportViewerAccessorControl : UserControl, IReportViewerAccessor
    {
        private string m_strRdfFileName;
        private IContainer components = null;
        public DataDynamics.ActiveReports.Viewer.Viewer reportViewer;

        // Must use static because runtime calls these functions without instantiating the class.
        [ComRegisterFunction]
        private static void ComRegister(Type t)
        {
            // The "B" format gives the braced GUID form that keys under CLSID use.
            string str = @"CLSID\" + t.GUID.ToString("B");
            RegistryKey clsidKey = Registry.ClassesRoot.OpenSubKey(str, true);
            try
            {
                // The empty Control subkey marks the class as a control that hosts may offer for
                // insertion.
                clsidKey.CreateSubKey("Control").Close();
                using (RegistryKey rk = clsidKey.CreateSubKey("MiscStatus"))
                {
                    rk.SetValue("", "131457");
                }
                using (RegistryKey rk = clsidKey.CreateSubKey("TypeLib"))
                {
                    Guid typelibGuid = Marshal.GetTypeLibGuidForAssembly(t.Assembly);
                    rk.SetValue("", typelibGuid.ToString("B"));
                }

                using (RegistryKey rk = clsidKey.CreateSubKey("Version"))
                {
                    Version v = t.Assembly.GetName().Version;
                    string vdata = string.Format("{0}.{1}", v.Major, v.Minor);
                    if (vdata == "0.0") vdata = "1.0";
                    rk.SetValue("", vdata);
                }
            }
            finally
            {
                // Closes the CLSID key even when a subkey write throws.
                if (clsidKey != null) clsidKey.Close();
            }
        }

        [ComUnregisterFunction]
        private static void ComUnregister(Type t)
        {
            string str = @"CLSID\" + t.GUID.ToString("B");
            // Removes the key along with every subkey written by ComRegister.
            Registry.ClassesRoot.DeleteSubKeyTree(str);
        }

        public ReportViewerAccessorControl()
        {
            // InitializeComponent has to run first, because it creates reportViewer, which the
            // toolbar line below uses.
            InitializeComponent();
            //notification tool does not work with the signage rdf viewer so turn it off.
            reportViewer.Toolbar.Tools.ToolById(6).Visible = false;
        }

        public void LoadReport(string strFullPathReportName)
        {
        }

        public void ShowReport()
        {
            reportViewer.Show();
        }

        private void ReportViewerAccessorControl_KeyPress(object sender, KeyPressEventArgs e)
        {
            //255 is loadRdf function key, 256 is refreshRdf function key
            string strRdfFileName = TorviTo.RegistryUtility.RdfViewerFileName;
            if (e.KeyChar == 255)
            {
                // Only an absolute path to an existing file is loaded. A relative or missing path
                // leaves the current document as it is.
                if (System.IO.Path.IsPathRooted(strRdfFileName))
                {
                    if (System.IO.File.Exists(strRdfFileName))
                    {
                        reportViewer.Document.Load(strRdfFileName);
                        // The name is stored only after Load returns, so a throwing load leaves
                        // the previous name in place.
                        m_strRdfFileName = strRdfFileName;
                    }
                }
            }
            else if (e.KeyChar == 256)
            {
                reportViewer.Refresh();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Creates the viewer with a blank document, docks it to fill the control at 686x674, and
        /// attaches the KeyPress handler that the key commands depend on.
        /// </summary>
        private void InitializeComponent()
        {
            this.reportViewer = new DataDynamics.ActiveReports.Viewer.Viewer();
            this.SuspendLayout();

            this.reportViewer.BackColor = System.Drawing.SystemColors.Control;
            this.reportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportViewer.Document = new DataDynamics.ActiveReports.Document.Document("ARNet Document");
            this.reportViewer.Location = new System.Drawing.Point(0, 0);
            this.reportViewer.Name = "reportViewer";
            // 
            // reportViewer.ReportViewer
            // 
            this.reportViewer.ReportViewer.BackColor = System.Drawing.SystemColors.Control;
            this.reportViewer.ReportViewer.CurrentPage = 0;
            this.reportViewer.ReportViewer.MultiplePageCols = 3;
            this.reportViewer.ReportViewer.MultiplePageRows = 2;
            this.reportViewer.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Document;
            this.reportViewer.Size = new System.Drawing.Size(686, 674);
            this.reportViewer.TabIndex = 2;
            this.reportViewer.TableOfContents.Text = "Table Of Contents";
            this.reportViewer.TableOfContents.Width = 200;
            this.reportViewer.TabTitleLength = 35;
            // 
            // reportViewer.Toolbar
            // 
            this.reportViewer.Toolbar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            // 
            // ReportViewerAccessorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.reportViewer);
            this.Name = "ReportViewerAccessorControl";
            this.Size = new System.Drawing.Size(686, 674);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ReportViewerAccessorControl_KeyPress);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
