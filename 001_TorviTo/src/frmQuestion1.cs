/*
 * Dialog shown when a template's name already exists, letting the user rewrite the existing one,
 * skip the import or import under a new name. Each radio button handler records the choice in
 * m_ExitResult and enables the name box only for the new-name option; Cancel records Cancel. The
 * Load handler builds the message, fills in the suggested name and checks rewrite by default.
 * After the dialog closes the caller reads ExitResult and SuggestedName.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace TorviTo
{
	/// <summary>
	/// Summary description for frmQuestion1.
	/// </summary>
	public class frmQuestion1 : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox gbOptions;
		private System.Windows.Forms.TextBox tbNewName;
		private System.Windows.Forms.RadioButton rbImportWithNewName;
		private System.Windows.Forms.RadioButton rbSkip;
		private System.Windows.Forms.RadioButton rbRewriteExisting;
		private System.Windows.Forms.Button btnOK;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private string m_strTemplateName;
		private string m_strSuggestedName;
		/// <summary>
		/// Choice read through ExitResult: Yes rewrites, Ignore skips, OK imports with the new
		/// name, Cancel cancels.
		/// </summary>
		private System.Windows.Forms.DialogResult m_ExitResult;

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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (frmQuestion1));
			this.btnCancel = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.gbOptions = new System.Windows.Forms.GroupBox();
			this.tbNewName = new System.Windows.Forms.TextBox();
			this.rbImportWithNewName = new System.Windows.Forms.RadioButton();
			this.rbSkip = new System.Windows.Forms.RadioButton();
			this.rbRewriteExisting = new System.Windows.Forms.RadioButton();
			this.btnOK = new System.Windows.Forms.Button();
			this.gbOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// gbOptions
			// 
			this.gbOptions.Controls.Add(this.tbNewName);
			this.gbOptions.Controls.Add(this.rbImportWithNewName);
			this.gbOptions.Controls.Add(this.rbSkip);
			this.gbOptions.Controls.Add(this.rbRewriteExisting);
			resources.ApplyResources(this.gbOptions, "gbOptions");
			this.gbOptions.Name = "gbOptions";
			this.gbOptions.TabStop = false;
			// 
			// tbNewName
			// 
			resources.ApplyResources(this.tbNewName, "tbNewName");
			this.tbNewName.Name = "tbNewName";
			// 
			// rbImportWithNewName
			// 
			resources.ApplyResources(this.rbImportWithNewName, "rbImportWithNewName");
			this.rbImportWithNewName.Name = "rbImportWithNewName";
			this.rbImportWithNewName.TabStop = true;
			this.rbImportWithNewName.UseVisualStyleBackColor = true;
			this.rbImportWithNewName.CheckedChanged += new System.EventHandler(this.rbImportWithNewName_CheckedChanged);
			// 
			// rbSkip
			// 
			resources.ApplyResources(this.rbSkip, "rbSkip");
			this.rbSkip.Name = "rbSkip";
			this.rbSkip.TabStop = true;
			this.rbSkip.UseVisualStyleBackColor = true;
			this.rbSkip.CheckedChanged += new System.EventHandler(this.rbSkip_CheckedChanged);
			// 
			// rbRewriteExisting
			// 
			resources.ApplyResources(this.rbRewriteExisting, "rbRewriteExisting");
			this.rbRewriteExisting.Name = "rbRewriteExisting";
			this.rbRewriteExisting.TabStop = true;
			this.rbRewriteExisting.UseVisualStyleBackColor = true;
			this.rbRewriteExisting.CheckedChanged += new System.EventHandler(this.rbRewriteExisting_CheckedChanged);
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// frmQuestion1
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.gbOptions);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmQuestion1";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.frmQuestion1_Load);
			this.gbOptions.ResumeLayout(false);
			this.gbOptions.PerformLayout();
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// The names are only stored here and used once frmQuestion1_Load runs.
		/// </summary>
		public frmQuestion1(string strTemplateName, string strSuggestedName)
		{
			m_strTemplateName = strTemplateName;
			m_strSuggestedName = strSuggestedName;

			InitializeComponent();
			this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
			LocalizeGui();
		}

		private void LocalizeGui()
		{
			rbImportWithNewName.Text = BomDbAccess.getPrompt( 27085, "Import with new name");
			rbRewriteExisting.Text = BomDbAccess.getPrompt( 27086, "Rewrite existing");
			rbSkip.Text = BomDbAccess.getPrompt( 27087, "Skip import");
			btnCancel.Text = BomDbAccess.getPrompt( 27006, "&Cancel");
			btnOK.Text = BomDbAccess.getPrompt( 27005, "&OK");
			gbOptions.Text = BomDbAccess.getPrompt( 27136, "Options");
		}


		private void frmQuestion1_Load(object sender, System.EventArgs e)
		{
			this.Text = m_strTemplateName;
			string str = BomDbAccess.getPrompt(27007, "TemplateEditor");
			string str1 = BomDbAccess.getPrompt(27008, "template");
			string str2 = BomDbAccess.getPrompt(27009, "already exists");
			// With the default prompts a template named "Plan" gives "template 'Plan' already
			// exists".
			label1.Text = str1+" '"+m_strTemplateName+"' "+str2;
			
			tbNewName.Text = m_strSuggestedName;
			// Checking rewrite also raises rbRewriteExisting_CheckedChanged; the next line sets
			// Yes directly as well.
			rbRewriteExisting.Checked = true;
			m_ExitResult =  DialogResult.Yes;
			// The name box starts disabled because rewrite, not the new-name option, is checked.
			tbNewName.Enabled = rbImportWithNewName.Checked;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			m_ExitResult = DialogResult.Cancel;
			// Cancel also keeps the edited name, so SuggestedName follows the text box whichever
			// button closes the dialog.
			m_strSuggestedName = tbNewName.Text;
		}

		private void rbRewriteExisting_CheckedChanged(object sender, System.EventArgs e)
		{
			tbNewName.Enabled = rbImportWithNewName.Checked;
			if(rbRewriteExisting.Checked)
				m_ExitResult = DialogResult.Yes;
		}

		private void rbSkip_CheckedChanged(object sender, System.EventArgs e)
		{
			tbNewName.Enabled = rbImportWithNewName.Checked;
			if(rbSkip.Checked)
				m_ExitResult = DialogResult.Ignore;
		}

		private void rbImportWithNewName_CheckedChanged(object sender, System.EventArgs e)
		{			
			tbNewName.Enabled = rbImportWithNewName.Checked;
			if(rbImportWithNewName.Checked)
				m_ExitResult = DialogResult.OK;
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// The name is copied whatever option is chosen; callers decide by ExitResult whether
			// it is used.
			m_strSuggestedName = tbNewName.Text;
		}

		public DialogResult ExitResult
		{
			get{return m_ExitResult;}
			set{m_ExitResult=value;}
		}
		public string SuggestedName
		{
			get{return m_strSuggestedName;}
			set{m_strSuggestedName=value;}
		}
	}
}
