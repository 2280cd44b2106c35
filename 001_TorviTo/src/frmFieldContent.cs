/*
 * Dialog for choosing what one report field shows. A text box field can show a data token, a
 * mapping entry or free user text, and a picture field shows a picture token. The constructor
 * loads the token rows from BomDbAccess, plus the mapping list for text boxes. The Load handler
 * then fills TokenList and preselects the entry that matches the incoming field. Each TokenList
 * selection rewrites the working copy crtField and, for token rows naming an output format table,
 * refills OutputFormatList. Clicking OK finalizes text, header path and output format, and the
 * caller reads the result back through Field.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

namespace TorviTo
{
	/// <summary>
	/// Summary description for frmFieldContent.
	/// </summary>
	public class frmFieldContent : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.ListBox TokenList;
		private System.Windows.Forms.ListBox OutputFormatList;
		/// <summary>
		/// Format strings parallel to OutputFormatList: entry i holds the OutputFormat column of
		/// the row shown at list index i, rebuilt on each token selection.
		/// </summary>
		private string[] m_OutputFormats;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label labelUserText;
		private System.Windows.Forms.TextBox txtUserText;
		private System.Windows.Forms.PictureBox pictureBox1;
		/// <summary>
		/// True for report header fields: selects header tokens in the constructor and the
		/// "//report/header/" prefix in btnOK_Click.
		/// </summary>
		private bool m_bHeader;
		/// <summary>
		/// Working copy of the edited field; the handlers change it in place and the caller reads
		/// it through Field.
		/// </summary>
		private fieldContentStruct crtField;
		private bool m_bReadOnly;
		/// <summary>
		/// Token rows matched by their RunName column; a Key of "1" marks the user text row.
		/// </summary>
		private DataRowCollection m_tokenCollection;
		private DataRowCollection m_OutputFormatCollection;
		/// <summary>
		/// Run name/value pairs listed after the tokens; loaded only for text box fields.
		/// </summary>
		private BomDbRunnameValuePair[] m_MappingList;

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (frmFieldContent));
			this.TokenList = new System.Windows.Forms.ListBox();
			this.OutputFormatList = new System.Windows.Forms.ListBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.labelUserText = new System.Windows.Forms.Label();
			this.txtUserText = new System.Windows.Forms.TextBox();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// TokenList
			// 
			this.TokenList.FormattingEnabled = true;
			resources.ApplyResources(this.TokenList, "TokenList");
			this.TokenList.Name = "TokenList";
			this.TokenList.SelectedIndexChanged += new System.EventHandler(this.TokenList_SelectedIndexChanged);
			// 
			// OutputFormatList
			// 
			this.OutputFormatList.FormattingEnabled = true;
			resources.ApplyResources(this.OutputFormatList, "OutputFormatList");
			this.OutputFormatList.Name = "OutputFormatList";
			this.OutputFormatList.SelectedIndexChanged += new System.EventHandler(this.OutputFormatList_SelectedIndexChanged);
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// labelUserText
			// 
			resources.ApplyResources(this.labelUserText, "labelUserText");
			this.labelUserText.Name = "labelUserText";
			// 
			// txtUserText
			// 
			resources.ApplyResources(this.txtUserText, "txtUserText");
			this.txtUserText.Name = "txtUserText";
			// 
			// pictureBox1
			// 
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			// 
			// frmFieldContent
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.txtUserText);
			this.Controls.Add(this.labelUserText);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.OutputFormatList);
			this.Controls.Add(this.TokenList);
			this.Controls.Add(this.pictureBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmFieldContent";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.frmFieldContent_Load);
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion


		public fieldContentStruct Field
		{
			get{return crtField;}
		}

		/// <summary>
		/// The data is loaded here, before the Load event, because frmFieldContent_Load reads
		/// m_tokenCollection and m_MappingList.
		/// </summary>
		public frmFieldContent(bool bHeader, fieldContentStruct fldContent, bool bReadOnly)
		{
			InitializeComponent();
			this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
			LocalizeGui();

			crtField = fldContent;
			m_bHeader = bHeader;
			m_bReadOnly = bReadOnly;
			if (crtField.m_bIsTextBox)
			{
				eTokenType kType = (m_bHeader) ? eTokenType.kReportHeader : eTokenType.kReportDetail;
				BomDbAccess.LoadTokensFromValvonixProject(kType, ref m_tokenCollection);
				m_MappingList = BomDbAccess.getMappingsRunNameList();
			}
			else
			{
				// Picture fields hide every text control and show the picture box instead.
				labelUserText.Visible = false;
				label1.Visible = false;
				OutputFormatList.Visible = false;
				txtUserText.Visible = false;
				pictureBox1.Image = pictureBox1.InitialImage;
				pictureBox1.Visible = true;
				BomDbAccess.LoadTokensFromValvonixProject(eTokenType.kPicture, ref m_tokenCollection);
			}

		}

		/// <summary>
		/// Each caption comes from BomDbAccess.getPrompt by prompt id, with an English default text
		/// passed along.
		/// </summary>
		private void LocalizeGui()
		{
			labelUserText.Text = BomDbAccess.getPrompt( 27081, "User Text");
			label1.Text = BomDbAccess.getPrompt( 27082, "Output format");
			this.Text = BomDbAccess.getPrompt( 27010, "Content of the field");
			btnOK.Text = BomDbAccess.getPrompt( 27005, "&OK");
			btnCancel.Text = BomDbAccess.getPrompt( 27006, "&Cancel");
		}


		/// <summary>
		/// Linear search by exact run name; true at the first pair whose strRunname matches.
		/// </summary>
		private bool isMappingField(string mappRunName)
		{
			foreach (BomDbRunnameValuePair pair in m_MappingList)
			{
				if( mappRunName == pair.strRunname)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Only the first matching pair is applied: run name "Width" gives m_Text "_ Width _", the
		/// data field takes the pair's value with "#" turned into "XXX", and format and summary
		/// settings are reset.
		/// </summary>
		private void setValuesToMappingField(string mappRunName)
		{
			foreach (BomDbRunnameValuePair pair in m_MappingList)
			{
				if( mappRunName == pair.strRunname)
				{				
					crtField.m_Text = "_ "+ mappRunName +" _";
					crtField.m_strUserText = "";
					crtField.m_DataField = pair.strValue.Replace("#","XXX");
					crtField.m_OutputFormat = "";
					crtField.m_SummaryFunc = 0;
					crtField.m_SummaryRunning = 0;
					crtField.m_SummaryType = 0;
					
					break;
				}
			}
		}
		/// <summary>
		/// Also raised when frmFieldContent_Load sets SelectedIndex, so preselecting the incoming
		/// field runs this same path and rewrites crtField from the chosen entry.
		/// </summary>
		private void TokenList_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!m_bReadOnly)
			
				btnOK.Enabled = true;
			string strLBValue = TokenList.Items[TokenList.SelectedIndex].ToString();
			if (crtField.m_bIsTextBox)
			{
				bool bUserText = false;
				string strDataField = null;
				int iSummaryRunning = 0;
				int iSummaryType = 0;
				int iSummaryFunc = 0;
				DataRow row = null;
				// The first row with a matching RunName wins; a user text row contributes no data
				// field or summary values, and DBNull columns leave null or 0.
				foreach (DataRow rw in m_tokenCollection)
				{
					if (strLBValue == rw["RunName"].ToString())
					{
						if (rw["Key"].ToString() == "1")  //is USER TEXT
							bUserText = true;
						else 
						{
							if (!Convert.IsDBNull(rw["DataField"]))
								strDataField = (string)rw["DataField"];
							if (rw["SummaryRunning"] != DBNull.Value)
								iSummaryRunning = (int)rw["SummaryRunning"];
							if (rw["SummaryType"] != DBNull.Value)
								iSummaryType = (int)rw["SummaryType"];
							if (rw["SummaryFunc"] != DBNull.Value)
								iSummaryFunc = (int)rw["SummaryFunc"];
						}
						row = rw;
						break;
					}
				}
				// No token row: a mapping name fills crtField and returns early with the text box
				// emptied and disabled; any other name is treated as user text.
				if (row == null)  //maybe is mapping field ->  only userText field is editable
				{
					if( this.isMappingField( strLBValue ))
					{
						setValuesToMappingField(strLBValue);						
						this.txtUserText.Enabled = false;
						this.txtUserText.Text="";
						return;
					}
					else
						bUserText = true;
				}
				else
				{
					// An empty OutputFormatTable clears the earlier format rows so the list stays
					// empty; otherwise that table's formats are loaded.
					string strOutputFormatTable = row["OutputFormatTable"].ToString();
					if ( strOutputFormatTable == "")
					{
						if (m_OutputFormatCollection != null)
							m_OutputFormatCollection.Clear();
					}
					else
						m_OutputFormatCollection = BomDbAccess.LoadTokensFormatFromValvonixProject(strOutputFormatTable);
					OutputFormatList.Items.Clear();
					if (m_OutputFormatCollection != null)
					{
						// m_OutputFormats[index] is filled before SelectedIndex is set, because
						// setting it raises OutputFormatList_SelectedIndexChanged, which reads
						// that entry.
						m_OutputFormats = new string[m_OutputFormatCollection.Count];
						foreach (DataRow rw in m_OutputFormatCollection)
						{
							string strDisplayText = rw["DisplayText"].ToString();
							int index = OutputFormatList.Items.Add(strDisplayText);
							m_OutputFormats[index] = rw["OutputFormat"].ToString();
							// Preselects the format already stored in the field, if it has one.
							if (crtField.m_OutputFormat != null && crtField.m_OutputFormat.Length > 0 && 
								rw["OutputFormat"].ToString() == crtField.m_OutputFormat)
							{
								OutputFormatList.SelectedIndex = index;
							}
						}
					}
				}

				if (bUserText)  //selected User Text or mapping
				{
					foreach (DataRow rw in m_tokenCollection)
					{
						if ("1" == rw["Key"].ToString() )
						{
							row= rw;
							break;
						}
					}
					if (row != null)  //search user text
					{
						foreach (object lbItem in TokenList.Items) //lb values
						{
							if (row["RunName"].ToString() == lbItem.ToString())  //user text selected
							{	
								txtUserText.Text = crtField.m_Text;
								break;
							}
						}
					}
					// The text box shows the user text saved by frmFieldContent_Load. A null data
					// field with all summary values 0 is what btnOK_Click treats as user text.
					txtUserText.Text = crtField.m_strUserText;
					crtField.m_DataField = null;
					crtField.m_SummaryFunc = 0;
					crtField.m_SummaryRunning = 0;
					crtField.m_SummaryType = 0;
				}
				else 
				{
					txtUserText.Text = "";
					if (strLBValue  != null)
					{
						// The run name is wrapped as token text, e.g. "Qty" becomes "_ Qty _", the
						// form frmFieldContent_Load recognises when the dialog is reopened.
						crtField.m_Text = "_ "+ strLBValue +" _";
						crtField.m_DataField = strDataField;
						crtField.m_SummaryFunc = iSummaryFunc;
						crtField.m_SummaryRunning = iSummaryRunning;
						crtField.m_SummaryType = iSummaryType;
					}
				}
				// The text box is editable only for user text and only when not read-only.
				txtUserText.Enabled = m_bReadOnly ? false : bUserText;
			}
			else
			{
				// Picture fields take the matching row's data field and preview the bitmap named
				// in its Example column.
				foreach (DataRow rw in m_tokenCollection)
				{
					if (strLBValue == rw["RunName"].ToString())
					{
						if (DBNull.Value != rw["DataField"])
							crtField.m_DataField = rw["DataField"].ToString();
						if (DBNull.Value != rw["Example"])
						{
							string	strFileName = rw["Example"].ToString();
							pictureBox1.Image = BeamSawBitmaps.getBitmap( strFileName );
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Runs before the dialog closes with OK. A null m_DataField with all summary values 0
		/// copies the text box into m_Text. A data field longer than one character gets its header
		/// path and output format. An empty or one-character data field also takes the text box
		/// text.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			if (crtField.m_DataField == null)  //edit box or mapping field
			{
				if (crtField.m_SummaryFunc == 0 && crtField.m_SummaryRunning == 0 
					&& crtField.m_SummaryType == 0)  //edit box -> not mapping field
				crtField.m_Text = txtUserText.Text;
			}
			else if (crtField.m_DataField.Length > 1)
			{
				// Header paths not starting with "/" become absolute, e.g. "Date" becomes
				// "//report/header/Date".
				if (m_bHeader && crtField.m_DataField.Substring(0, 1) != "/")
					crtField.m_DataField = "//report/header/" + crtField.m_DataField;
				if (OutputFormatList.SelectedIndex > -1)
					crtField.m_OutputFormat = m_OutputFormats[OutputFormatList.SelectedIndex].ToString();
			}
			else
				crtField.m_Text = txtUserText.Text;
		}

		/// <summary>
		/// Keeps crtField.m_OutputFormat in step with the chosen entry through the parallel
		/// m_OutputFormats array.
		/// </summary>
		private void OutputFormatList_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!m_bReadOnly)
				btnOK.Enabled = true;
			if (OutputFormatList.SelectedIndex > -1)
				crtField.m_OutputFormat = m_OutputFormats[OutputFormatList.SelectedIndex].ToString();

		}

		/// <summary>
		/// Fills TokenList and preselects the entry matching the incoming field; each preselection
		/// raises TokenList_SelectedIndexChanged.
		/// </summary>
		private void frmFieldContent_Load(object sender, System.EventArgs e)
		{
			bool bFound = false;
			string strRunNameToSearch = (crtField.m_bIsTextBox) ? "" : crtField.m_DataField;
			if (crtField.m_bIsTextBox)
			{
				bool bUserText = false;
				// Token text needs more than four characters: "_ ", a name, then " _". For example
				// "_ Qty _" counts as a token, while "Hello" counts as user text.
				if (crtField.m_Text.Length > 4)
				{		
					if(crtField.m_DataField!=null)
					{
						// Only the last path segment is compared, so "//report/header/Date"
						// searches for "Date".
						if (crtField.m_DataField.LastIndexOf("/") > -1)
							strRunNameToSearch = crtField.m_DataField.Substring(crtField.m_DataField.LastIndexOf("/") + 1);
						else
							strRunNameToSearch = crtField.m_DataField;
					}
					if (crtField.m_Text.Substring(0, 2) == "_ " && crtField.m_Text.Substring(crtField.m_Text.Length - 2) == " _")
					{
						bFound = true;
						string strTokenToSearch = crtField.m_Text.Substring(2, crtField.m_Text.Length - 4);
					}
					else
						bUserText = true;  //"_"  are for tokens
				}
				else
					bUserText = true;
				// Saved before TokenList is filled, because selecting the user text entry below
				// shows m_strUserText in the text box.
				if (bUserText)
					crtField.m_strUserText = crtField.m_Text;
				foreach (DataRow rw in m_tokenCollection)
				{
					string strRunName = rw["RunName"].ToString();
					string strDataField = rw["DataField"].ToString();
					string str = "";
					if (strDataField.LastIndexOf("/") > -1)
						str = strDataField.Substring(strDataField.LastIndexOf("/") + 1);
					else
						str = strDataField;
					int index = TokenList.Items.Add(strRunName);
					// A token field is matched by the last segment of each row's DataField; in
					// user text mode the Key "1" row is selected. With several matches the last
					// one added stays selected.
					if (bFound)
					{
						if ( strRunNameToSearch == str)
										TokenList.SelectedIndex = index;
					}
					else if (bUserText && rw["Key"].ToString() == "1")  //is UserText
					{
						TokenList.SelectedIndex = index;
					}
				}
				// Mapping pairs are appended after the tokens and matched the same way, with "#"
				// replaced by "XXX" as in setValuesToMappingField.
				foreach (BomDbRunnameValuePair pair in m_MappingList)
				{
					string strDataField = pair.strValue.Replace("#","XXX");
					string str = "";
					if (strDataField.LastIndexOf("/") > -1)
						str = strDataField.Substring(strDataField.LastIndexOf("/") + 1);
					else
						str = strDataField;
					int index = TokenList.Items.Add(pair.strRunname);
					if (bFound)
					{
						if ( strRunNameToSearch == str)
							TokenList.SelectedIndex = index;
					}
				}
				
				// OK starts enabled only for user text; any later selection enables it unless the
				// dialog is read-only.
				btnOK.Enabled = (bUserText && !m_bReadOnly);
				if(m_bReadOnly)
				{
					TokenList.Enabled = false; 
					txtUserText.Enabled = false; 
					OutputFormatList.Enabled = false; 
				}
			}
			else
			{
				// Picture fields compare the whole DataField, not only its last segment; an empty
				// data field selects nothing.
				bFound = crtField.m_DataField.Length > 0;
				foreach (DataRow rw in m_tokenCollection)
				{
					string strRunName = rw["RunName"].ToString();
					string strDataField = rw["DataField"].ToString();
					int index = TokenList.Items.Add(strRunName);
					if (bFound && strDataField == crtField.m_DataField)
						TokenList.SelectedIndex = index;
				}

			}
		}
	}
}
