using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

using DSCROOTSCOMLib;
using DataDynamics.ActiveReports;

namespace TorviTo
{
	/// <summary>
	/// Dialog that edits the Sort or MPSort list of a report template for one section. Sorted
	/// tokens are shown by display string and turned back into token keys only when OK is pressed.
	/// </summary>
	public class frmSorting : System.Windows.Forms.Form
	{
		private System.Data.DataRowCollection m_TokenCollection;
		private System.Xml.XmlDocument m_ReportDefinitionXml;
		private bool m_bIsDetail;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label lblResult;
		private System.Windows.Forms.ListBox SortTokens;
		private System.Windows.Forms.ListBox FreeTokens;
		private System.Windows.Forms.Label lblSource;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Button btnLeft;
		private System.Windows.Forms.Button btnRight;
		private System.Windows.Forms.CheckBox checkSortDescending;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnDown;
		private System.Windows.Forms.Button btnUp;

		public frmSorting(DataDynamics.ActiveReports.Section selectedSection, XmlDocument _reportXml)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Set the program icon
			this.Icon = Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath) ;

			// Localize GUI
			LocalizeGui();

			// Store the report object template XML definition
			m_ReportDefinitionXml = _reportXml ;

			// Loads the token table from the current Ast-Bom-system database
			BomDbAccess.LoadTokensFromValvonixProject(eTokenType.kTxtDetail,
				ref m_TokenCollection) ;

			// Initialize lists
			SortTokens.Items.Clear();
			FreeTokens.Items.Clear();

			// Only a section named exactly "Detail" uses the Sorting element. Every other section
			// uses MPSorting and offers only the tokens accepted by IsMPTokenUsed4Sorting.
			m_bIsDetail = selectedSection.Name == "Detail";

			// Get the DetailSort or MPSort XML structure from the report object template
			XmlNodeList _sortNodes = null;
			if (m_bIsDetail)
				_sortNodes = m_ReportDefinitionXml.SelectNodes("//ActiveReportsLayout/ReportType/Sorting/Sort");
			else
				_sortNodes = m_ReportDefinitionXml.SelectNodes("//ActiveReportsLayout/ReportType/MPSorting/Sort");

			// Fill the 'SortTokens' list with the sort tokens
			// Get the sorting direction from the first sorting element
			bool _firstSortItem = true;
			string _tempDisplayString;
			XmlAttribute _node;
			foreach (XmlNode singleSortNode in _sortNodes)
			{
				// get and set the token
				_node = BomUtils.FindAttributeByName(singleSortNode.Attributes, "key");
				if (_node != null)
				{
					_tempDisplayString = BomDbAccess.GetTokenDisplayString(_node.InnerXml, ref m_TokenCollection);
					if (!string.IsNullOrEmpty(_tempDisplayString))
					{
						SortTokens.Items.Add(_tempDisplayString);
						if (_firstSortItem)		// if it is the first item, get and set sort direction
						{
							// The direction is read from the first Sort node even if that node had
							// no key or an unknown key. One checkbox holds the direction for the
							// whole list.
							_node = BomUtils.FindAttributeByName(_sortNodes[0].Attributes, "dir");
							if (_node != null)
							{
								checkSortDescending.Checked = _node.InnerXml.ToUpper() == "DOWN";
								// The flag is cleared only when a dir attribute is found. Until
								// then each later item reads the first node again.
								_firstSortItem = false;
							}
						}
					}
				}
			}

			// Fill the 'FreeTokens' list with the missing tokens
			foreach (ARControl _reportControl in selectedSection.Controls)
			{
				// Checks if the active control (element) has a data field asigned
				if (!string.IsNullOrEmpty(_reportControl.DataField))
				{
					// Checks if the token is supported by the selected report
					if (m_bIsDetail || IsMPTokenUsed4Sorting(_reportControl.DataField))
					{
						_tempDisplayString = BomDbAccess.GetTokenDisplayString(_reportControl.DataField, ref m_TokenCollection);
						// A field already in the sorted list is left out of the free list, so a
						// token never appears in both lists. Fields with no display string are
						// dropped.
						if (!string.IsNullOrEmpty(_tempDisplayString) && SortTokens.Items.IndexOf(_tempDisplayString) < 0)
							FreeTokens.Items.Add(_tempDisplayString);
					}
				}
			}
		}

		// Localizes the forms prompts
		private void LocalizeGui()
		{
			this.Text = BomDbAccess.getPrompt(27095, "Sorting of template");
			btnOk.Text = BomDbAccess.getPrompt(27005, "&OK");
			btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");
			lblSource.Text = BomDbAccess.getPrompt(27096, "Source");
			lblResult.Text = BomDbAccess.getPrompt(27097, "Result");
			checkSortDescending.Text = BomDbAccess.getPrompt(27098, "Sort descending");
		}

		//
		// The OK button was pressed
		//
		// Stores the selected sorting tokens in the bom report template
		private void btnOk_Click(
			object						sender,
			System.EventArgs			e)
		{
			XmlNode sortingNode = null;
			if (this.m_bIsDetail)
			{
				// If there is no ReportType element, OK returns without changing anything. The
				// dialog still closes with OK, because btnOk has DialogResult set.
				sortingNode = m_ReportDefinitionXml.SelectSingleNode("//ActiveReportsLayout/ReportType/Sorting");
				if (sortingNode == null)	// create the Sorting element
				{
					XmlNode reportTypeNode = m_ReportDefinitionXml.SelectSingleNode("//ActiveReportsLayout/ReportType");

					if (reportTypeNode == null)
						return;

					sortingNode = m_ReportDefinitionXml.CreateNode(XmlNodeType.Element, "Sorting", "");
					reportTypeNode.AppendChild(sortingNode);
				}
			}
			else
			{
				sortingNode = m_ReportDefinitionXml.SelectSingleNode("//ActiveReportsLayout/ReportType/MPSorting");
				if (sortingNode == null)	// create the MPSorting element
				{
					XmlNode reportTypeNode = m_ReportDefinitionXml.SelectSingleNode("//ActiveReportsLayout/ReportType");

					if (reportTypeNode == null)
						return;

					sortingNode = m_ReportDefinitionXml.CreateNode(XmlNodeType.Element, "MPSorting", "");
					reportTypeNode.AppendChild(sortingNode);
				}
			}

			// clear all the elements of the Sorting element
			sortingNode.RemoveAll();
			
			// Gets the selected sort direction
			eSortingDirection dir = eSortingDirection.kUp;
			if (this.checkSortDescending.Checked)
				dir = eSortingDirection.kDown;

			// Assemble xml string with new sorting nodes
			string tmp = "";
			for (int i = 0; i < SortTokens.Items.Count; i++)
			{
				string normalItem = BomDbAccess.GetTokenByDisplayString(SortTokens.Items[i].ToString(),
					ref m_TokenCollection);

				if (!string.IsNullOrEmpty(normalItem))
				{
					// Keys reached through the parent node, written as "../MX", are stored as
					// "MX". So a key read back may not match the section control's DataField.
					if (normalItem.StartsWith("../"))
						normalItem = normalItem.Substring(3);

					// The key is put into the markup without escaping. A key containing a quote or
					// '<' would break the InnerXml assignment.
					tmp = tmp + "<Sort key=\"" + normalItem + "\"";

					if (dir == eSortingDirection.kUp)
						tmp = tmp + " dir=\"Up\"/>";
					else
						tmp = tmp + " dir=\"Down\"/>";
				}
			}
			sortingNode.InnerXml = tmp;
		}
		
		//
		// Moves the selected item to the result list
		//
		private void btnLeft_Click(
			object							sender,
			System.EventArgs				e)
		{
			// After a move, selection goes to the first remaining item, not the neighbour, so
			// repeated clicks take items from the top.
			if (this.FreeTokens.SelectedIndex != -1)
			{
				string data = (string) this.FreeTokens.Items[this.FreeTokens.SelectedIndex];
				this.SortTokens.Items.Add(data);
				this.FreeTokens.Items.Remove(data);

				if (this.FreeTokens.Items.Count > 0)
					this.FreeTokens.SelectedIndex = 0;
			}
		}
		//
		// Moves the selected item to the source list
		//
		private void btnRight_Click(
			object							sender,
			System.EventArgs				e)
		{
			if (this.SortTokens.SelectedIndex != -1)
			{
				string data = (string)this.SortTokens.Items[this.SortTokens.SelectedIndex];
				this.FreeTokens.Items.Add(data);
				this.SortTokens.Items.Remove(data);

				if (this.SortTokens.Items.Count > 0)
					this.SortTokens.SelectedIndex = 0;
			}
		}
		//
		// Enables the move buttons for the selected sort token
		//
		private void SortTokens_SelectedIndexChanged(
			object							sender,
			System.EventArgs				e)
		{
			if (this.SortTokens.SelectedIndex != -1)
			{
				this.btnRight.Enabled = true;
				// Up is disabled on the first item and Down on the last. The move handlers depend
				// on this, because they do not check the bounds themselves.
				if (this.SortTokens.SelectedIndex == 0)
					this.btnUp.Enabled = false;
				else
					this.btnUp.Enabled = true;
				
				if (this.SortTokens.SelectedIndex == (this.SortTokens.Items.Count - 1))
					this.btnDown.Enabled = false;
				else
					this.btnDown.Enabled = true;
			}
			else
			{
				this.btnRight.Enabled = false;
				this.btnUp.Enabled = false;
				this.btnDown.Enabled = false;
			}

		}
		//
		// Enables the move button for the selected free token
		//
		private void FreeTokens_SelectedIndexChanged(
			object							sender,
			System.EventArgs				e)
		{
			if (this.FreeTokens.SelectedIndex != -1)
				this.btnLeft.Enabled = true;
			else
				this.btnLeft.Enabled = false;
		}
		//
		// Moves the seclectes sort token up to the top
		//
		private void btnUp_Click(
			object							sender,
			System.EventArgs				e)
		{
			// Sort up
			int idx = this.SortTokens.SelectedIndex;
			string token = (string) this.SortTokens.Items[idx];

			// The item is removed before it is inserted, so idx-1 is its new place. Example: with
			// idx 2, the item ends at index 1.
			this.SortTokens.Items.RemoveAt(idx);
			this.SortTokens.Items.Insert((idx - 1), token);
			this.SortTokens.SelectedIndex = (idx - 1);
		}
		//
		// Moves the seclectes sort token down to the bottom
		//
		private void btnDown_Click(
			object							sender,
			System.EventArgs				e)
		{
			// Sort down
			int idx = this.SortTokens.SelectedIndex;
			string token = (string) this.SortTokens.Items[idx];

			// Once the item is removed, inserting at idx+1 places it one below its old place.
			// Example: with idx 0 in a list of 3, it ends at index 1.
			this.SortTokens.Items.RemoveAt(idx);
			this.SortTokens.Items.Insert((idx + 1), token);
			this.SortTokens.SelectedIndex = (idx + 1);
		}

		// Test access to normal MP's token.
		private bool IsMPTokenUsed4Sorting(
			string				strToken)

		{
			bool result = false;

			switch(strToken)
			{
				case "../MX":					// PROT5 project extension token "MX"
				case "../MY":					// PROT5 project extension token "MY"
				case "../MZ":					// PROT5 project extension token "MZ"
				case "../MUnitWeight":			// PROT5 project extension token "MUnitWeight"
                case "../MUnitPaint":			// PROT5 project extension token "MUnitPaint"
                case "../MUnitAmount":			// PROT5 project extension token "MUnitNum"
				case "../MTotalExactWeight":	// PROT5 project extension token "MTotalExactWeight"
				case "../MTotalWeight":			// PROT5 project extension token "MTotalWeight"
				case "../MTotalPrice":			// PROT5 project extension token "MTotalPrice"
                case "../MTotalPaint":			// PROT5 project extension token "MTotalPaint"
                case "../MTotalBoltsAmount":	// PROT5 project extension token "MTotalBoltsNum"
                case "../MTotalAmount":			// PROT5 project extension token "MTotalAmount"
                case "../MQuantity":			// PROT5 project extension token "MQuantity"
                case "../MPrice":				// PROT5 project extension token "MPrice"
                case "../MNum":					// PROT5 project extension token "MNum"
                case "../MName":				// PROT5 project extension token "MName"
                case "../MAssembly":			// PROT5 project extension token "MAssembly"
				case "IMX":
				case "IMY":
				case "IMZ":
				case "IMUnitWeight":
                case "IMUnitPaint":
                case "IMUnitAmount":
				case "IMTotalExactWeight":
				case "IMTotalWeight":
				case "IMTotalPrice":
                case "IMTotalPaint":
				case "IMTotalBoltsAmount":
                case "IMTotalAmount":
                case "IMQuantity":
                case "IMPrice":
                case "IMNum":
                case "IMName":
                case "IMAssembly":

				case "../DDrawingName":			// PROT5 project extension token "PrototypeDrawingName"
				case "DDrawingName":
				case "../DDrawingPath":			// PROT5 project extension token "PrototypeDrawingPath"
				case "DDrawingPath":
				case "../DDrawingType":			// PROT5 project extension token "PrototypeDrawingType"
				case "DDrawingType":
				case "../DDrawingNumber":		// PROT5 project extension token "PrototypeDrawingNumber"
				case "DDrawingNumber":
                case "../DPrototypeName":		// PROT5 project extension token "PrototypeName"
                case "DPrototypeName":
                case "../DDrawingDate":			// PROT5 project extension token "PrototypeDrawingDate"
                case "DDrawingDate":
                case "../DDrawingUpdateStatus":	// PROT5 project extension token "PrototypeDrawingUpdateStatus"
                case "DDrawingUpdateStatus":
                case "../DRevisionMark":		// PROT5 project extension token "PrototypeRevisionMark"
                case "DRevisionMark":
                case "../DRevisionDate":		// PROT5 project extension token "PrototypeRevisionDate"
                case "DRevisionDate":
                case "../DRevisionAuthor":		// PROT5 project extension token "PrototypeRevisionAuthor"
                case "DRevisionAuthor":
                case "../DRevisionDescription":	// PROT5 project extension token "PrototypeRevisionDescription"
                case "DRevisionDescription":
					result = true;
					break;
            }

			return result;
		}

		/// <summary>
		/// Clean up any resources being used.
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
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSorting));
			this.lblResult = new System.Windows.Forms.Label();
			this.SortTokens = new System.Windows.Forms.ListBox();
			this.FreeTokens = new System.Windows.Forms.ListBox();
			this.lblSource = new System.Windows.Forms.Label();
			this.btnOk = new System.Windows.Forms.Button();
			this.checkSortDescending = new System.Windows.Forms.CheckBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnRight = new System.Windows.Forms.Button();
			this.btnLeft = new System.Windows.Forms.Button();
			this.btnDown = new System.Windows.Forms.Button();
			this.btnUp = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lblResult
			// 
			resources.ApplyResources(this.lblResult, "lblResult");
			this.lblResult.Name = "lblResult";
			// 
			// SortTokens
			// 
			this.SortTokens.FormattingEnabled = true;
			resources.ApplyResources(this.SortTokens, "SortTokens");
			this.SortTokens.Name = "SortTokens";
			this.SortTokens.SelectedIndexChanged += new System.EventHandler(this.SortTokens_SelectedIndexChanged);
			// 
			// FreeTokens
			// 
			this.FreeTokens.FormattingEnabled = true;
			resources.ApplyResources(this.FreeTokens, "FreeTokens");
			this.FreeTokens.Name = "FreeTokens";
			this.FreeTokens.SelectedIndexChanged += new System.EventHandler(this.FreeTokens_SelectedIndexChanged);
			// 
			// lblSource
			// 
			resources.ApplyResources(this.lblSource, "lblSource");
			this.lblSource.Name = "lblSource";
			// 
			// btnOk
			// 
			this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnOk, "btnOk");
			this.btnOk.Name = "btnOk";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// checkSortDescending
			// 
			resources.ApplyResources(this.checkSortDescending, "checkSortDescending");
			this.checkSortDescending.Name = "checkSortDescending";
			this.checkSortDescending.UseVisualStyleBackColor = true;
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnRight
			// 
			resources.ApplyResources(this.btnRight, "btnRight");
			this.btnRight.Name = "btnRight";
			this.btnRight.UseVisualStyleBackColor = false;
			this.btnRight.Click += new System.EventHandler(this.btnRight_Click);
			// 
			// btnLeft
			// 
			resources.ApplyResources(this.btnLeft, "btnLeft");
			this.btnLeft.Name = "btnLeft";
			this.btnLeft.UseVisualStyleBackColor = false;
			this.btnLeft.Click += new System.EventHandler(this.btnLeft_Click);
			// 
			// btnDown
			// 
			resources.ApplyResources(this.btnDown, "btnDown");
			this.btnDown.Name = "btnDown";
			this.btnDown.UseVisualStyleBackColor = false;
			this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
			// 
			// btnUp
			// 
			resources.ApplyResources(this.btnUp, "btnUp");
			this.btnUp.Name = "btnUp";
			this.btnUp.UseVisualStyleBackColor = false;
			this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
			// 
			// frmSorting
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.btnDown);
			this.Controls.Add(this.btnUp);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.checkSortDescending);
			this.Controls.Add(this.btnRight);
			this.Controls.Add(this.btnLeft);
			this.Controls.Add(this.btnOk);
			this.Controls.Add(this.lblSource);
			this.Controls.Add(this.lblResult);
			this.Controls.Add(this.SortTokens);
			this.Controls.Add(this.FreeTokens);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmSorting";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
