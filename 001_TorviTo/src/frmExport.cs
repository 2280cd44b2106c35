/*
 * Dialog that exports the parent viewer's report with an ActiveReports export component. Choosing
 * a format creates the matching component and puts it in a property grid, where its options are
 * edited. OK asks for a file name with a save dialog and exports ParentFrm.GetReportDoc to that
 * file. A cancelled save dialog is signalled with a private exception. On the OK path the form
 * closes in every case. Open it through Show(frmViewerForm) so that ParentFrm is set.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DataDynamics.ActiveReports.Export;
using DataDynamics.ActiveReports.Export.Pdf;
using DataDynamics.ActiveReports.Export.Html;
using DataDynamics.ActiveReports.Export.Text;
using DataDynamics.ActiveReports.Export.Xls;
using DataDynamics.ActiveReports.Export.Tiff;
using DataDynamics.ActiveReports.Export.Rtf;
using System.Text;
using System.Threading;
using System.Globalization;
using System.ComponentModel;

namespace TorviTo
{
	/// <summary>
	/// Summary description for frmExport.
	/// </summary>
	public class frmExport : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label lblExport;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.ComboBox cboExportFormat;
		private System.Windows.Forms.Label lblExportFormat;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Label lblPDFFilename;
		private System.Windows.Forms.TextBox txtPDFFilename;
		/// <summary>
		/// Set only by cboExportFormat_SelectedIndexChanged; its runtime type picks the branch in
		/// btnOK_Click.
		/// </summary>
		private object exportComponent;
		private frmViewerForm _Parent;
		private System.Windows.Forms.TextBox txtHTMLFolder;
		private System.Windows.Forms.Label lblHTMLFolder;
		private System.Windows.Forms.Button btnHTMLFolder;
		private System.Windows.Forms.TextBox txtHTMLTitle;
		private System.Windows.Forms.Label lblHTMLTitle;
		private System.Windows.Forms.Label lblHTMLCharset;
		private System.Windows.Forms.CheckBox chkCreateFrames;
		private System.Windows.Forms.Panel pBanner;
		private System.Windows.Forms.Label lblExportOptions;
		private System.Windows.Forms.Button btnPDFFileName;
		private System.Windows.Forms.ComboBox cboHTMLCharSet;
		private System.Windows.Forms.CheckBox chkMultiPageOutput;
		private System.Windows.Forms.ComboBox cboHTMLBookMark;
		private System.Windows.Forms.Label lblHTMLBookMArk;
        private CheckBox chkHTMLIncludeHtmlHeader;
        private CheckBox chkHTMLIncludePageMargins;
        private CheckBox chkHTMLRemoveVerticalSpace;
		private System.Windows.Forms.ComboBox cboPDFVersion;
		private System.Windows.Forms.Label lblPDFVersion;
		private System.Windows.Forms.CheckBox chkPDFShowBookmarks;
		private System.Windows.Forms.CheckBox chkExportBookmarks;
        private SaveFileDialog dlgSaveFile;
        private PropertyGrid pgOptions;
        private CheckedListBox lstFonts;

		public frmViewerForm ParentFrm
		{
			set { this._Parent = value; }
			get { return this._Parent; }
		}

		public frmExport()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // The window uses the icon of the running executable.
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath);
			LocalizeGui();
			// Changing the index from its initial -1 raises SelectedIndexChanged, so an export
			// component exists and is shown in the grid before the user picks anything.
			cboExportFormat.SelectedIndex = 1;
		}

		private void LocalizeGui()
		{
			// Each caption is looked up by numeric prompt id, with the English text as the
			// fallback.
			this.Text = BomDbAccess.getPrompt(27099, "Sorting of template");
			btnOK.Text = BomDbAccess.getPrompt(27005, "&OK");
			btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");
			lblExport.Text = BomDbAccess.getPrompt(27100, "Export");
			lblDescription.Text = BomDbAccess.getPrompt(27101, "Select the export file format options");
			lblExportFormat.Text = BomDbAccess.getPrompt(27109, "Export Format");
			lblExportOptions.Text = BomDbAccess.getPrompt(27102, "Export Options");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmExport));
            this.pBanner = new System.Windows.Forms.Panel();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblExport = new System.Windows.Forms.Label();
            this.cboExportFormat = new System.Windows.Forms.ComboBox();
            this.lblExportFormat = new System.Windows.Forms.Label();
            this.lblExportOptions = new System.Windows.Forms.Label();
            this.dlgSaveFile = new System.Windows.Forms.SaveFileDialog();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkExportBookmarks = new System.Windows.Forms.CheckBox();
            this.chkPDFShowBookmarks = new System.Windows.Forms.CheckBox();
            this.lstFonts = new System.Windows.Forms.CheckedListBox();
            this.cboPDFVersion = new System.Windows.Forms.ComboBox();
            this.lblPDFVersion = new System.Windows.Forms.Label();
            this.lblPDFFilename = new System.Windows.Forms.Label();
            this.btnPDFFileName = new System.Windows.Forms.Button();
            this.txtPDFFilename = new System.Windows.Forms.TextBox();
            this.chkHTMLRemoveVerticalSpace = new System.Windows.Forms.CheckBox();
            this.chkMultiPageOutput = new System.Windows.Forms.CheckBox();
            this.chkHTMLIncludePageMargins = new System.Windows.Forms.CheckBox();
            this.chkCreateFrames = new System.Windows.Forms.CheckBox();
            this.chkHTMLIncludeHtmlHeader = new System.Windows.Forms.CheckBox();
            this.cboHTMLBookMark = new System.Windows.Forms.ComboBox();
            this.lblHTMLBookMArk = new System.Windows.Forms.Label();
            this.cboHTMLCharSet = new System.Windows.Forms.ComboBox();
            this.lblHTMLCharset = new System.Windows.Forms.Label();
            this.txtHTMLTitle = new System.Windows.Forms.TextBox();
            this.lblHTMLTitle = new System.Windows.Forms.Label();
            this.btnHTMLFolder = new System.Windows.Forms.Button();
            this.lblHTMLFolder = new System.Windows.Forms.Label();
            this.txtHTMLFolder = new System.Windows.Forms.TextBox();
            this.pgOptions = new System.Windows.Forms.PropertyGrid();
            this.pBanner.SuspendLayout();
            this.SuspendLayout();
            // 
            // pBanner
            // 
            resources.ApplyResources(this.pBanner, "pBanner");
            this.pBanner.BackColor = System.Drawing.Color.White;
            this.pBanner.Controls.Add(this.lblDescription);
            this.pBanner.Controls.Add(this.lblExport);
            this.pBanner.Name = "pBanner";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // lblExport
            // 
            resources.ApplyResources(this.lblExport, "lblExport");
            this.lblExport.Name = "lblExport";
            // 
            // cboExportFormat
            // 
            resources.ApplyResources(this.cboExportFormat, "cboExportFormat");
            this.cboExportFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboExportFormat.Items.AddRange(new object[] {
            resources.GetString("cboExportFormat.Items"),
            resources.GetString("cboExportFormat.Items1"),
            resources.GetString("cboExportFormat.Items2"),
            resources.GetString("cboExportFormat.Items3"),
            resources.GetString("cboExportFormat.Items4"),
            resources.GetString("cboExportFormat.Items5")});
            this.cboExportFormat.Name = "cboExportFormat";
            this.cboExportFormat.SelectedIndexChanged += new System.EventHandler(this.cboExportFormat_SelectedIndexChanged);
            // 
            // lblExportFormat
            // 
            resources.ApplyResources(this.lblExportFormat, "lblExportFormat");
            this.lblExportFormat.Name = "lblExportFormat";
            // 
            // lblExportOptions
            // 
            resources.ApplyResources(this.lblExportOptions, "lblExportOptions");
            this.lblExportOptions.Name = "lblExportOptions";
            // 
            // dlgSaveFile
            // 
            this.dlgSaveFile.FileName = "ReportExport";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkExportBookmarks
            // 
            resources.ApplyResources(this.chkExportBookmarks, "chkExportBookmarks");
            this.chkExportBookmarks.Name = "chkExportBookmarks";
            // 
            // chkPDFShowBookmarks
            // 
            resources.ApplyResources(this.chkPDFShowBookmarks, "chkPDFShowBookmarks");
            this.chkPDFShowBookmarks.Name = "chkPDFShowBookmarks";
            // 
            // lstFonts
            // 
            resources.ApplyResources(this.lstFonts, "lstFonts");
            this.lstFonts.Name = "lstFonts";
            // 
            // cboPDFVersion
            // 
            resources.ApplyResources(this.cboPDFVersion, "cboPDFVersion");
            this.cboPDFVersion.Name = "cboPDFVersion";
            // 
            // lblPDFVersion
            // 
            resources.ApplyResources(this.lblPDFVersion, "lblPDFVersion");
            this.lblPDFVersion.Name = "lblPDFVersion";
            // 
            // lblPDFFilename
            // 
            resources.ApplyResources(this.lblPDFFilename, "lblPDFFilename");
            this.lblPDFFilename.Name = "lblPDFFilename";
            // 
            // btnPDFFileName
            // 
            resources.ApplyResources(this.btnPDFFileName, "btnPDFFileName");
            this.btnPDFFileName.Name = "btnPDFFileName";
            // 
            // txtPDFFilename
            // 
            resources.ApplyResources(this.txtPDFFilename, "txtPDFFilename");
            this.txtPDFFilename.Name = "txtPDFFilename";
            // 
            // chkHTMLRemoveVerticalSpace
            // 
            resources.ApplyResources(this.chkHTMLRemoveVerticalSpace, "chkHTMLRemoveVerticalSpace");
            this.chkHTMLRemoveVerticalSpace.Name = "chkHTMLRemoveVerticalSpace";
            // 
            // chkMultiPageOutput
            // 
            resources.ApplyResources(this.chkMultiPageOutput, "chkMultiPageOutput");
            this.chkMultiPageOutput.Name = "chkMultiPageOutput";
            // 
            // chkHTMLIncludePageMargins
            // 
            resources.ApplyResources(this.chkHTMLIncludePageMargins, "chkHTMLIncludePageMargins");
            this.chkHTMLIncludePageMargins.Name = "chkHTMLIncludePageMargins";
            // 
            // chkCreateFrames
            // 
            resources.ApplyResources(this.chkCreateFrames, "chkCreateFrames");
            this.chkCreateFrames.Name = "chkCreateFrames";
            // 
            // chkHTMLIncludeHtmlHeader
            // 
            resources.ApplyResources(this.chkHTMLIncludeHtmlHeader, "chkHTMLIncludeHtmlHeader");
            this.chkHTMLIncludeHtmlHeader.Name = "chkHTMLIncludeHtmlHeader";
            // 
            // cboHTMLBookMark
            // 
            resources.ApplyResources(this.cboHTMLBookMark, "cboHTMLBookMark");
            this.cboHTMLBookMark.Name = "cboHTMLBookMark";
            // 
            // lblHTMLBookMArk
            // 
            resources.ApplyResources(this.lblHTMLBookMArk, "lblHTMLBookMArk");
            this.lblHTMLBookMArk.Name = "lblHTMLBookMArk";
            // 
            // cboHTMLCharSet
            // 
            resources.ApplyResources(this.cboHTMLCharSet, "cboHTMLCharSet");
            this.cboHTMLCharSet.Name = "cboHTMLCharSet";
            // 
            // lblHTMLCharset
            // 
            resources.ApplyResources(this.lblHTMLCharset, "lblHTMLCharset");
            this.lblHTMLCharset.Name = "lblHTMLCharset";
            // 
            // txtHTMLTitle
            // 
            resources.ApplyResources(this.txtHTMLTitle, "txtHTMLTitle");
            this.txtHTMLTitle.Name = "txtHTMLTitle";
            // 
            // lblHTMLTitle
            // 
            resources.ApplyResources(this.lblHTMLTitle, "lblHTMLTitle");
            this.lblHTMLTitle.Name = "lblHTMLTitle";
            // 
            // btnHTMLFolder
            // 
            resources.ApplyResources(this.btnHTMLFolder, "btnHTMLFolder");
            this.btnHTMLFolder.Name = "btnHTMLFolder";
            // 
            // lblHTMLFolder
            // 
            resources.ApplyResources(this.lblHTMLFolder, "lblHTMLFolder");
            this.lblHTMLFolder.Name = "lblHTMLFolder";
            // 
            // txtHTMLFolder
            // 
            resources.ApplyResources(this.txtHTMLFolder, "txtHTMLFolder");
            this.txtHTMLFolder.Name = "txtHTMLFolder";
            // 
            // pgOptions
            // 
            resources.ApplyResources(this.pgOptions, "pgOptions");
            this.pgOptions.LineColor = System.Drawing.SystemColors.ScrollBar;
            this.pgOptions.Name = "pgOptions";
            // 
            // frmExport
            // 
            resources.ApplyResources(this, "$this");
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pgOptions);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lblExportOptions);
            this.Controls.Add(this.lblExportFormat);
            this.Controls.Add(this.cboExportFormat);
            this.Controls.Add(this.pBanner);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmExport";
            this.ShowInTaskbar = false;
            this.pBanner.ResumeLayout(false);
            this.pBanner.PerformLayout();
            this.ResumeLayout(false);

        }

		/// <summary>
		/// ParentFrm is set before showing because btnOK_Click and PromptSaveFile use it for the
		/// report, the file name and the folder.
		/// </summary>
		public void Show(frmViewerForm parent)
		{
			ParentFrm = parent;
			this.Show();
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			try
			{
                this.Cursor = Cursors.WaitCursor;
                // If exportComponent is null or of none of these types, nothing is exported and
                // the finally block still closes the form.
                if (exportComponent is HtmlExport)
                {
                    string filename = PromptSaveFile("HTML Files", ".html");
                    ((HtmlExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                }
                else if (exportComponent is PdfExport)
                {
                    string filename = PromptSaveFile("Portable Document Format", ".pdf");
                    ((PdfExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                }
                else if (exportComponent is RtfExport)
                {
                    string filename = PromptSaveFile("Rich Text Format", ".rtf");
                    ((RtfExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                }
                else if (exportComponent is TextExport)
                {
                    string filename = PromptSaveFile("Plain Text Format", ".txt");
                    ((TextExport)exportComponent).Encoding = Encoding.Default;
                    ((TextExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                }
                else if (exportComponent is TiffExport)
                {
                    string filename = PromptSaveFile("TIFF Format", ".tiff");
                    ((TiffExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                }
                else if (exportComponent is XlsExport)
                {
                    // The culture is cloned so that the finally block can restore it after the
                    // number format is swapped. The restore happens even when the save dialog is
                    // cancelled or the export throws.
                    CultureInfo prevCulture = (CultureInfo)Thread.CurrentThread.CurrentCulture.Clone();
                    System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat = BomUtils.m_OriginalNumberFormat;
                    try
                    {
                        string filename = PromptSaveFile("Excel File Format", ".xls");
                        ((XlsExport)exportComponent).Export(ParentFrm.GetReportDoc, filename);
                    }
                    finally
                    {
                        System.Threading.Thread.CurrentThread.CurrentCulture = prevCulture;
                    }
                }

            }
            catch (UserCanceledDialogException)
            {
                // Returning still runs the finally block, so a cancelled save dialog also closes
                // the form without exporting.
                return;
            }
            catch (System.IO.IOException ex)
            {

                // Only IOException is reported to the user. Other exceptions leave the method
                // after the finally block has reset the cursor and closed the form.
                System.Console.WriteLine(ex.ToString());
                string prompt = BomDbAccess.getPrompt(27103, "An Error ocured during the export.  This window will be closed.");
                string msg = BomDbAccess.getPrompt(27104, "Export Error");

                MessageBox.Show(this, prompt, msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                Close();
            }
            finally
            {
                this.Cursor = Cursors.Default;
                // Close runs on success, cancel and error alike.
                Close();
            }
        }



		private string PromptSaveFile(string caption, string fileExtension)
		{
			// Example: "Rich Text Format" and ".rtf" give the filter "Rich Text Format
			// (*.rtf)|*.rtf".
			dlgSaveFile.Filter = string.Format(CultureInfo.CurrentCulture,
				"{0} (*{1})|*{1}", caption, fileExtension);
			// The suggested name is the parent's file name without extension plus this extension,
			// and the dialog starts in the parent's BOM directory.
			dlgSaveFile.FileName = ParentFrm.getFileNameWithoutExtension() + fileExtension;
			dlgSaveFile.FilterIndex = 0;
			dlgSaveFile.RestoreDirectory = true;
			dlgSaveFile.DefaultExt = fileExtension;
			dlgSaveFile.InitialDirectory = ParentFrm.getBomDirectory();
			if (dlgSaveFile.ShowDialog() == DialogResult.OK)
			{
				return dlgSaveFile.FileName;
			}
			// Any result other than OK throws, so callers never receive an empty file name.
			throw new UserCanceledDialogException();
		}

		private void cboExportFormat_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Matching is on the item's display text, so these literals must equal the resource
			// strings exactly. Any other text leaves the previous component in place.
			switch (cboExportFormat.SelectedItem.ToString())
			{
				case "Text":
					exportComponent = new TextExport();
					break;
				case "Portable Document Format (PDF)":
					exportComponent = new PdfExport();
					break;
				case "Rich Text Format (RTF)":
					exportComponent = new RtfExport();
					break;
				case "Microsoft Excel WorkSheet (XLS)":
                    // These Excel defaults are set before the grid shows the component, so the
                    // user sees them and can change them.
                    XlsExport xlsExport = new XlsExport();
                    xlsExport.RemoveVerticalSpace = true;
                    xlsExport.AutoRowHeight = true;
					exportComponent = xlsExport;
					break;
				case "HTML":
					exportComponent = new HtmlExport();
					break;
				case "Tagged Image Format (TIF)":
					exportComponent = new TiffExport();
					break;
			}
            // The grid edits the live component, so option changes are used directly by the export
            // in btnOK_Click.
            pgOptions.SelectedObject = exportComponent;
		}



		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Used only to carry a cancelled save dialog from PromptSaveFile back to btnOK_Click.
		/// </summary>
		private class UserCanceledDialogException : System.ApplicationException
		{
			public UserCanceledDialogException()
			{
			}
		}
	}
}
