using System;
using System.Xml;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Document;
using DSCROOTSCOMLib;
using System.Collections;

namespace TorviTo
{
	/// <summary>
	/// Copies the data field from any control, and the text, output format and the three summary
	/// settings only from a TextBox, so the values can be kept apart from the control.
	/// </summary>
	public class fieldContentStruct
	{
		/// <summary>
		/// The test is an exact match on the runtime type name, so an object of a class derived
		/// from TextBox gives false and keeps only its data field.
		/// </summary>
		public bool   m_bIsTextBox;
		public string m_Text = "";
		/// <summary>
		/// The constructor never sets this, so it stays empty here.
		/// </summary>
		public string m_strUserText = "";
		public string m_DataField = "";
		public string m_OutputFormat = "";
		/// <summary>
		/// The three summary fields stay at -1 for any control that is not a TextBox; for a TextBox
		/// they hold the enum values cast to int.
		/// </summary>
		public int    m_SummaryFunc = -1;
		public int    m_SummaryRunning = -1;
		public int    m_SummaryType = -1;
		public fieldContentStruct(ARControl ctrl)
		{
			m_bIsTextBox = ctrl.GetType().ToString() == "DataDynamics.ActiveReports.TextBox";
			// A null or empty DataField leaves the field at "" rather than null.
			if(!String.IsNullOrEmpty(ctrl.DataField))
			{
				m_DataField = ctrl.DataField;
			}
			if(m_bIsTextBox)
			{
				if(!String.IsNullOrEmpty(((DataDynamics.ActiveReports.TextBox)ctrl).Text))
				{
					m_Text = ((DataDynamics.ActiveReports.TextBox)ctrl).Text;
				}
				if(!String.IsNullOrEmpty(((DataDynamics.ActiveReports.TextBox)ctrl).OutputFormat))
				{
					m_OutputFormat = ((DataDynamics.ActiveReports.TextBox)ctrl).OutputFormat;
				}
				m_SummaryFunc    = (int)((DataDynamics.ActiveReports.TextBox)ctrl).SummaryFunc;
				m_SummaryRunning = (int)((DataDynamics.ActiveReports.TextBox)ctrl).SummaryRunning;
				m_SummaryType    = (int)((DataDynamics.ActiveReports.TextBox)ctrl).SummaryType;
			}
		} // end of construct
	} // end of class fieldContentStruct


	// for connector patterns
	internal class BomConnectorPatternItem : BomItem
	{
		/// <summary>
		/// These are raw numbers from the XML; they are converted to display units only in
		/// WriteXml.
		/// </summary>
		public double   Diameter;
		public double   Radius;
		public double   BoltLength;
		public string   StandardKey = "";

		//construct 1
		public BomConnectorPatternItem()
		{
			m_nType = eSteelObjects.kConnectorPattern;
		}

		//construct 2
		public BomConnectorPatternItem(XmlNode XmlSrc, long mainPartQuantity)
		{
			// The main-part quantity is stored here and multiplied into Quantity only later, when
			// WriteXml produces unstructured output.
			m_nType = eSteelObjects.kConnectorPattern;
			m_mainPartQuantity = mainPartQuantity;

			XmlAttribute xmlAtt;
			XmlNodeList attList;

			// id
			xmlAtt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "id");
			// The id is also stored as UpdReqUsedIds, which WriteXml writes as its own element.
			if(xmlAtt != null)
			{
				Id = xmlAtt.Value;
				UpdReqUsedIds = xmlAtt.Value;
			}

			// name
			xmlAtt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "name");
			if(xmlAtt != null)
			{
				Name = xmlAtt.Value;
			}

			// class
			xmlAtt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "class");
			if(xmlAtt != null)
			{
				ItemClass = xmlAtt.Value;
			}

			// DStV
			xmlAtt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "dstvName");
			if(xmlAtt != null)
			{
				DStV = xmlAtt.Value;
			}

			// standard	
			attList = XmlSrc.SelectNodes("standard");
			// Only the first standard child is read; any further ones are ignored.
			if(attList.Count > 0)
			{
				xmlAtt = BomUtils.FindAttributeByName(attList.Item(0).Attributes, "key");
				if(xmlAtt != null)
				{
					StandardKey = xmlAtt.Value;
				}
			}

			//diameter
			attList = XmlSrc.SelectNodes("diameter");
			if(attList.Count > 0)
			{
				// TryParse uses the current culture and writes 0 when parsing fails, so a bad
				// value acts like a missing one; Radius is then half of it, e.g. diameter 20 gives
				// radius 10 and a missing diameter gives 0.
				double.TryParse(attList.Item(0).InnerXml, out Diameter);
			}
			Radius = Diameter/2.0;

			//material	
			attList = XmlSrc.SelectNodes("material");
			if(attList.Count > 0)
			{
				xmlAtt = BomUtils.FindAttributeByName(attList.Item(0).Attributes, "key");
				if(xmlAtt != null)
				{
					MaterialKey = xmlAtt.Value;
				}

				xmlAtt = BomUtils.FindAttributeByName(attList.Item(0).Attributes, "name");
				if(xmlAtt != null)
				{
					MaterialName = xmlAtt.Value;
				}
			}

			//displayRestriction	
			bHideFromOutput = false;
			xmlAtt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "displayRestriction");
			if(xmlAtt != null)
			{
				// Only the exact value "1" hides the pattern; any other value, or no attribute,
				// keeps it visible.
				bHideFromOutput = (xmlAtt.Value == "1");
			}

			//length
			attList = XmlSrc.SelectNodes("boltLength");
			if(attList.Count > 0)
			{
				double.TryParse(attList.Item(0).InnerXml, out BoltLength);
			}

			//numBolts	
			attList = XmlSrc.SelectNodes("numBolts");
			if(attList.Count > 0)
			{
				// The bolt count becomes Quantity; if it fails to parse, Quantity is 0 and every
				// derived weight is 0 too.
				long.TryParse(attList.Item(0).InnerXml, out Quantity);
			}

			//weight
			attList = XmlSrc.SelectNodes("weight");
			if(attList.Count > 0)
			{
				// UnitWeight is the weight of one bolt; below it is multiplied by Quantity, e.g. 8
				// bolts at 0.25 give a TotalWeight of 2.0, and that value is also used as the
				// global and exact weights.
				double.TryParse(attList.Item(0).InnerXml, out UnitWeight);
			}

			// externalName	
			attList = XmlSrc.SelectNodes("externalName");
			if(attList.Count > 0)
			{
				// At most four external names are kept, e.g. six externalName children fill
				// External[0] to External[3]; a child without a name attribute stores "".
				int max = 4;
				if(attList.Count < max)
					max = attList.Count;
				for(int ii = 0; ii < max; ++ii)
				{
					xmlAtt = BomUtils.FindAttributeByName(attList.Item(ii).Attributes,"name");
					string ext = "";
					if(xmlAtt != null)
					{
						ext = xmlAtt.Value;
					}
					External[ii] = ext;
				}
			}
			else
			// for DSTV templates the DStV name is used as a default if the external name has not been set.
			{
				if(BomModelExtractRepr.IsDstvTemplate())
				{
					// Only External[0] is filled here, with the DStV name first and the item name
					// when DStV is empty.
					if(!String.IsNullOrEmpty(DStV))
					{
						External[0] = DStV;
					}
					else
					{
						External[0] = Name;
					}
				}
			}

			// total weight
			TotalWeight = Quantity*UnitWeight;

			// total global
			GlobalWeight = TotalWeight;

			// exact values are set by default they can be adjusted by steel parts with lower versions.
			UnitExactWeight = UnitWeight;
			TotalExactWeight = TotalWeight;
			GlobalExactWeight = GlobalWeight;
		} // end of construct 2

		// construct 3 - copy construct
		public BomConnectorPatternItem(BomConnectorPatternItem src) : base(src)
		{
			// The base constructor copies the BomItem fields; only the four pattern-specific
			// fields are copied here.
			this.StandardKey = src.StandardKey;
			this.Diameter    = src.Diameter;
			this.Radius      = src.Radius;
			this.BoltLength  = src.BoltLength;
		}

		// methods
		
		public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
		{
			// Writes one flat element per value. Diameter, length and radius go through the
			// distance unit, weights through the weight unit and paint through the area unit, each
			// honouring TrimLastZeros. The local summary is merged into ParentInfo at the end.
			var me = new LogicSummaryInfo();

			writer.WriteElementString("id",	         Id);
			writer.WriteElementString("IName",       Name);
			writer.WriteElementString("IClass",      ItemClass);
			writer.WriteElementString("IDStV",       DStV);
			writer.WriteElementString("IStandard",   StandardKey);
			writer.WriteElementString("IDiameter",   bomUnits.astUnitOfDistance.getDisplayString(Diameter,   bomUnits.TrimLastZeros));
			writer.WriteElementString("ILength",     bomUnits.astUnitOfDistance.getDisplayString(BoltLength, bomUnits.TrimLastZeros));
			writer.WriteElementString("IRadius",     bomUnits.astUnitOfDistance.getDisplayString(Radius,     bomUnits.TrimLastZeros));

			if(!isStructured)
			{
				// For unstructured output, the count per main part is scaled to the whole model,
				// in place, e.g. 4 bolts on a main part used 3 times are written as 12.
				Quantity *= GetMainpartQuantity();
			}

			// The flag is true exactly when Quantity was multiplied above, so it records that
			// Quantity now holds the model-wide count.
			m_bQuantityIsUsedAsSPQuantInModel = !isStructured;

			writer.WriteElementString("IQuantity",          Quantity.ToString());
			writer.WriteElementString("IWeight",            bomUnits.astUnitOfWeight.getDisplayString(UnitWeight,      bomUnits.TrimLastZeros));
			writer.WriteElementString("ITotalWeight",       bomUnits.astUnitOfWeight.getDisplayString(TotalWeight,     bomUnits.TrimLastZeros));
			writer.WriteElementString("ITotalExactWeight",  bomUnits.astUnitOfWeight.getDisplayString(TotalExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IUnitWeight",        bomUnits.astUnitOfWeight.getDisplayString(UnitWeight,      bomUnits.TrimLastZeros));
			writer.WriteElementString("IUnitExactWeight",   bomUnits.astUnitOfWeight.getDisplayString(UnitExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalWeight",      bomUnits.astUnitOfWeight.getDisplayString(GlobalWeight,    bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(GlobalExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalPaint",       bomUnits.astUnitOfArea.getDisplayString(GlobalPaint,    bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalQuantity",    GlobalQuantity.ToString());
			writer.WriteElementString("IMaterial",          MaterialName);
			writer.WriteElementString("UpdReqUsedIds",      UpdReqUsedIds);

			// Template-specific elements are written after the common ones and before the summary
			// is merged.
			writeXml_TemplateSpecificData(ref writer, ref bomUnits);
			ParentInfo.AddValuesFrom(me);
		}
		
	} // end of class BomConnectorPatternItem

	// represent a list of main parts relative to the same assembly
	internal class BomAssembly
	{
		/// <summary>
		/// Name is also the key compared with each main part's AssemblyName when items are written.
		/// </summary>
		public string Name;
		public bool   bXslContainsSingleparts = false;

		//construct 1 - init by name
		public BomAssembly(string _assName)
		{
			Name = _assName;
		}

		//construct 2 - init by xml node
		public BomAssembly(XmlNode node)
		{
			Name = "";
			XmlAttribute xmlAtt = BomUtils.FindAttributeByName(node.Attributes, "name");
			if(xmlAtt != null)
			{
				Name = xmlAtt.InnerXml;
			}
			bXslContainsSingleparts = false;
		}

		// methods

		public void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			// An assembly without a name is skipped only when there is more than one assembly; if
			// it is the only one, it is written with empty MGroup and MAssembly.
			if(Name == "" && BomModelExtractRepr.Assemblies.Length > 1)
				return;

			var me = new LogicSummaryInfo();
	
			writer.WriteStartElement("Assembly");
			writer.WriteElementString("MGroup", Name);
			writer.WriteElementString("MAssembly", Name);
			if(bXslContainsSingleparts)
			{
				var sHeapMain = new BomMainPart(Name);

				writer.WriteStartElement("item");
				sHeapMain.WriteXml(ref writer, ref bomUnits, BomModelExtractRepr.m_XslHeapMainpartName, ref me);
				writer.WriteEndElement();
			}
			else
			{
				// Every main part is scanned for each assembly, and matches are written in
				// MainParts order; a main part whose AssemblyName matches no written assembly
				// appears under none of them.
				foreach(BomMainPart mainPart in BomModelExtractRepr.MainParts)
				{
					if(Name == mainPart.AssemblyName)
					{
						writer.WriteStartElement("item");
						mainPart.WriteXml(ref writer, ref bomUnits, "MainPart", ref me);
						writer.WriteEndElement();
					}
				}	
			}
			writer.WriteEndElement();
			// The totals gathered from all items of this assembly are passed up once, after the
			// Assembly element is closed.
			ParentInfo.AddValuesFrom(me);
		} // end of WriteXml

	} // end of class BomAssembly

	/// <summary>
	/// Both grouping flags start true, so items are compared by main-part number and also by
	/// single-part number until a setter turns one off.
	/// </summary>
	public class BomLogicGroupAllCategoryGlobal: BomLogicGroupAllCategory
	{
		private bool m_bGroupByMainPartNumber;
		private bool m_bGroupBySinglePartNumber;

		// constructor
		public BomLogicGroupAllCategoryGlobal( LogicGroupType nType) : base(nType)
		{
			m_bGroupByMainPartNumber   = true;
			m_bGroupBySinglePartNumber = true;
		}

		// global parts ( subassemblies, connector profiles, connector pattern ) could be grouped by main part number and by single part number
		public override string getPositionNumberToTestIfEqual(BomLogicItem item)
		{  
			// Returns the main-part number when grouping by main part, and NumP otherwise.
			return m_bGroupByMainPartNumber ? item.m_myItem.MainPartNum : item.m_myItem.NumP;
		}

		public override bool getAdditionalPositionNumberToTestIfEqual(BomLogicItem item, out string posNum)  { 
				// When single-part grouping is off, posNum is "" and the method returns false.
				posNum = m_bGroupBySinglePartNumber ? item.m_myItem.Num : ""; 
				return m_bGroupBySinglePartNumber; 
		}

		public bool GroupByMainPartNumber
		{
			get	{ return m_bGroupByMainPartNumber; }
			set	{ m_bGroupByMainPartNumber = value; }
		}

		public bool GroupBySinglePartNumber
		{
			get	{ return m_bGroupBySinglePartNumber; }
			set	{ m_bGroupBySinglePartNumber = value; }
		}
	}

	// algorithms for that are specific for BOLTS
	public class BomLogicGroupAllCategoryBolts: BomLogicGroup
	{
		// constructor
		public BomLogicGroupAllCategoryBolts( LogicGroupType nType) : base(nType)
		{
		}

		public override void calculateQuantitiesForItems()
		{
			// The base class computes the counts first; each child's explicit and total quantity
			// is then scaled by its main-part quantity, e.g. 6 bolts with a main-part quantity of
			// 2 become 12, and the item is flagged as holding a model-wide count.
			base.calculateQuantitiesForItems();

			for(var i=0; i < childItems.Count; ++i)
			{
				var childItem = (BomLogicItem)childItems[i];
				childItem.m_nExplicitQuantity *= childItem.m_nMainPartQuantity;
				childItem.m_nQuantity         *= childItem.m_nMainPartQuantity;
				childItem.getItem().m_bQuantityIsUsedAsSPQuantInModel = true;
			}
		}
	}

	/// <summary>
	/// The constructor stores the file path, Load fills the list from that file with every entry
	/// checked, and OK imports the checked entries to the chosen destination using the chosen
	/// conflict behaviour.
	/// </summary>
	public class frmImportTemplates : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckedListBox TemplatesList;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.GroupBox groupAction;
		private System.Windows.Forms.RadioButton radioOverwrite;
		private System.Windows.Forms.RadioButton radioCreateNew;
		private System.Windows.Forms.RadioButton radioSkip;
		private System.Windows.Forms.CheckBox ckAskForEach;
		private System.Windows.Forms.GroupBox groupImport;
		private System.Windows.Forms.RadioButton radioProject;
		private System.Windows.Forms.RadioButton radioUser;
		private System.Windows.Forms.Label labelSelection;
		private System.Windows.Forms.RadioButton radioAdvance;

		private string m_strFileName = null;
		/// <summary>
		/// Set by LoadAvailableTemplates and searched by FindTemplateNode; stays null if loading
		/// fails.
		/// </summary>
		private XmlNodeList m_TemplateXmlList = null;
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmImportTemplates));
			this.TemplatesList = new System.Windows.Forms.CheckedListBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			this.groupAction = new System.Windows.Forms.GroupBox();
			this.radioOverwrite = new System.Windows.Forms.RadioButton();
			this.radioCreateNew = new System.Windows.Forms.RadioButton();
			this.radioSkip = new System.Windows.Forms.RadioButton();
			this.ckAskForEach = new System.Windows.Forms.CheckBox();
			this.groupImport = new System.Windows.Forms.GroupBox();
			this.radioAdvance = new System.Windows.Forms.RadioButton();
			this.radioProject = new System.Windows.Forms.RadioButton();
			this.radioUser = new System.Windows.Forms.RadioButton();
			this.labelSelection = new System.Windows.Forms.Label();
			this.groupAction.SuspendLayout();
			this.groupImport.SuspendLayout();
			this.SuspendLayout();
			// 
			// TemplatesList
			// 
			this.TemplatesList.FormattingEnabled = true;
			resources.ApplyResources(this.TemplatesList, "TemplatesList");
			this.TemplatesList.Name = "TemplatesList";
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
			// groupAction
			// 
			this.groupAction.Controls.Add(this.radioOverwrite);
			this.groupAction.Controls.Add(this.radioCreateNew);
			this.groupAction.Controls.Add(this.radioSkip);
			this.groupAction.Controls.Add(this.ckAskForEach);
			resources.ApplyResources(this.groupAction, "groupAction");
			this.groupAction.Name = "groupAction";
			this.groupAction.TabStop = false;
			// 
			// radioOverwrite
			// 
			resources.ApplyResources(this.radioOverwrite, "radioOverwrite");
			this.radioOverwrite.Name = "radioOverwrite";
			this.radioOverwrite.UseVisualStyleBackColor = true;
			// 
			// radioCreateNew
			// 
			resources.ApplyResources(this.radioCreateNew, "radioCreateNew");
			this.radioCreateNew.Name = "radioCreateNew";
			this.radioCreateNew.UseVisualStyleBackColor = true;
			// 
			// radioSkip
			// 
			resources.ApplyResources(this.radioSkip, "radioSkip");
			this.radioSkip.Checked = true;
			this.radioSkip.Name = "radioSkip";
			this.radioSkip.TabStop = true;
			this.radioSkip.UseVisualStyleBackColor = true;
			// 
			// ckAskForEach
			// 
			resources.ApplyResources(this.ckAskForEach, "ckAskForEach");
			this.ckAskForEach.Checked = true;
			this.ckAskForEach.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ckAskForEach.Name = "ckAskForEach";
			this.ckAskForEach.UseVisualStyleBackColor = true;
			this.ckAskForEach.CheckedChanged += new System.EventHandler(this.ckAskForEach_CheckedChanged);
			// 
			// groupImport
			// 
			this.groupImport.Controls.Add(this.radioAdvance);
			this.groupImport.Controls.Add(this.radioProject);
			this.groupImport.Controls.Add(this.radioUser);
			resources.ApplyResources(this.groupImport, "groupImport");
			this.groupImport.Name = "groupImport";
			this.groupImport.TabStop = false;
			// 
			// radioAdvance
			// 
			resources.ApplyResources(this.radioAdvance, "radioAdvance");
			this.radioAdvance.Name = "radioAdvance";
			this.radioAdvance.UseVisualStyleBackColor = true;
			// 
			// radioProject
			// 
			resources.ApplyResources(this.radioProject, "radioProject");
			this.radioProject.Name = "radioProject";
			this.radioProject.TabStop = true;
			this.radioProject.UseVisualStyleBackColor = true;
			// 
			// radioUser
			// 
			resources.ApplyResources(this.radioUser, "radioUser");
			this.radioUser.Checked = true;
			this.radioUser.Name = "radioUser";
			this.radioUser.TabStop = true;
			this.radioUser.UseVisualStyleBackColor = true;
			// 
			// labelSelection
			// 
			resources.ApplyResources(this.labelSelection, "labelSelection");
			this.labelSelection.Name = "labelSelection";
			// 
			// frmImportTemplates
			// 
			this.AcceptButton = this.btnOk;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.labelSelection);
			this.Controls.Add(this.groupImport);
			this.Controls.Add(this.groupAction);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOk);
			this.Controls.Add(this.TemplatesList);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmImportTemplates";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.frmImportTemplates_Load);
			this.groupAction.ResumeLayout(false);
			this.groupAction.PerformLayout();
			this.groupImport.ResumeLayout(false);
			this.groupImport.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		// constructor
		public frmImportTemplates(string strFileName)
		{
			// The controls must exist before LocalizeGui sets their captions, so this call comes
			// first.
			InitializeComponent();

			this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
			
			LocalizeGui();

			m_strFileName = strFileName;
		}

		/// <summary>
		/// Each caption is fetched from BomDbAccess.getPrompt with a numeric id and a default
		/// English text.
		/// </summary>
		private void LocalizeGui()
		{
		  // Text = "Import templates"
		  this.Text = BomDbAccess.getPrompt(27089, "Import templates");
		  radioAdvance.Text = BomDbAccess.getPrompt(27124,"Advance");
		  radioUser.Text = BomDbAccess.getPrompt(27125, "User");
		  radioProject.Text = BomDbAccess.getPrompt(27126, "Project");
		  labelSelection.Text = BomDbAccess.getPrompt(27127,"Selection");
		  
		  // If existing
		  groupAction.Text = BomDbAccess.getPrompt(27090, "If existing");
		  
		  // Ask for each
		  ckAskForEach.Text = BomDbAccess.getPrompt(27091, "Ask for each");

		  // Skip Import	
		  radioSkip.Text = BomDbAccess.getPrompt(27092, "Skip import");
		  
		  // Create new
		  radioCreateNew.Text = BomDbAccess.getPrompt(27093, "Create new");
		  
		  // Overwrite
		  radioOverwrite.Text = BomDbAccess.getPrompt(27094, "Overwrite");
		  
		  // "&OK"
		  btnOk.Text = BomDbAccess.getPrompt(27005, "&OK" );
		  
		  // "&Cancel"
		  btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel" );

		  // destination
		  groupImport.Text = BomDbAccess.getPrompt(27128, "Destination");
		}

		private void ckAskForEach_CheckedChanged(object sender, EventArgs e)
		{
			// While Ask for each is checked, the three fixed choices are disabled, because the
			// choice is then made per template in a question dialog.
			radioSkip.Enabled = !ckAskForEach.Checked;
			radioCreateNew.Enabled = !ckAskForEach.Checked;
			radioOverwrite.Enabled = !ckAskForEach.Checked;
		}

		private void btnOk_Click(object sender, EventArgs e)
		{
			// Determine where to store the report templates
			eReportLocation location = eReportLocation.kProject;
			// The destination is Project unless User or Advance is checked; User is checked by
			// default.
			if(radioUser.Checked)
				location = eReportLocation.kUser;
			if(radioAdvance.Checked)
				location = eReportLocation.kAdvance;

			// Determine behaviour if the template name already exists
			bool bAskEach = ckAskForEach.Checked;
			// The chosen behaviour is copied into currBehaviour for each template, because a
			// per-template answer must not carry over to the next one.
			eBehaviour skipBehaviour = eBehaviour.kSkipImport;
			if(radioCreateNew.Checked)
				skipBehaviour = eBehaviour.kCreateNew;
			if(radioOverwrite.Checked)
				skipBehaviour = eBehaviour.kOverwriteOld;
			eBehaviour currBehaviour = skipBehaviour;
			
			for(int idx = 0; idx < TemplatesList.Items.Count; ++idx)
			{
				// Import all checked items
				currBehaviour = skipBehaviour;

				if(TemplatesList.GetItemCheckState(idx) == CheckState.Checked)
				{
					string syncFileName    = (string) TemplatesList.Items[idx];
					string suggestedName = syncFileName;
					// The result is -1 when the name is free at the destination; any other value
					// is passed to SaveTemplate when the template is overwritten.
					int iExistingTypeNum = BomDbAccess.templateNameExists(location, syncFileName);

					// get the Tag type from the xml file
					int tagType = -1;
					string typeName = "?";
					int category = -1;
					// The template node is looked up by name, because the list skips duplicates
					// and nameless nodes; for a duplicate name the first node is used.
					XmlNode templateNode = FindTemplateNode(syncFileName);
					// Every listed name came from a node in m_TemplateXmlList, so the lookup finds
					// a node.
					XmlAttribute xmlAtt = BomUtils.FindAttributeByName(templateNode.Attributes, "type");
					if(xmlAtt != null)
						int.TryParse(xmlAtt.InnerXml, out tagType);
					xmlAtt = BomUtils.FindAttributeByName(templateNode.Attributes, "typeName");
					if(xmlAtt != null)
						typeName = xmlAtt.InnerXml;
					xmlAtt = BomUtils.FindAttributeByName(templateNode.Attributes, "Category");
					if(xmlAtt != null)
						int.TryParse(xmlAtt.InnerXml, out category);

					// template name already exists at the destination
					bool bAlreadyExists = (-1 != iExistingTypeNum);
					if(bAlreadyExists)
					{
						if(bAskEach)
						{
							// Ask for each
							string strBasicSuggestedname = (string)TemplatesList.Items[idx];
							// The first free name is searched as "Copy 1 X", "Copy 2 X" and so on,
							// e.g. if "Copy 1 Beams" already exists the suggestion is "Copy 2
							// Beams".
							int iCopyCount = 1;
							suggestedName = "Copy " + iCopyCount + " " + strBasicSuggestedname;
							while(-1 != BomDbAccess.templateNameExists(location, suggestedName))
							{
								++iCopyCount;
								suggestedName = "Copy " + iCopyCount + " " + strBasicSuggestedname;
							}
							
							bool bOK = false;
							// The question is shown again only when the user picks create-new with
							// a name that is already taken.
							while(!bOK)
							{
								bOK = true;
								frmQuestion1 tmp = new frmQuestion1(syncFileName, suggestedName);
								tmp.ShowDialog();
								DialogResult exitCode = tmp.ExitResult;
								switch(exitCode)
								{
								case DialogResult.Cancel:
									// Cancel closes the dialog and stops the import; templates
									// saved earlier in this loop stay saved.
									Close();
									return;
								case DialogResult.Ignore:
									currBehaviour = eBehaviour.kSkipImport;
									break;
								case DialogResult.Yes:
									currBehaviour = eBehaviour.kOverwriteOld;
									break;
								case DialogResult.OK:
									currBehaviour = eBehaviour.kCreateNew;
									if(-1 != BomDbAccess.templateNameExists(location, tmp.SuggestedName))
									{
										bOK = false;
									}
									else
										suggestedName = tmp.SuggestedName;
									break;
								}
							}
						}
						else if(eBehaviour.kCreateNew == currBehaviour) // and a second import
						{
							// give it a new name
							string strBasicSuggestedname = (string)TemplatesList.Items[idx];
							// Without asking, create-new gets a generated copy name; with
							// overwrite the list name is kept, and with skip nothing is saved.
							int iCopyCount = 1;
							suggestedName ="Copy " + iCopyCount + " " + strBasicSuggestedname;
							while(-1 != BomDbAccess.templateNameExists(location, suggestedName))
							{
								++iCopyCount;
								suggestedName = "Copy " + iCopyCount + " " + strBasicSuggestedname;
							}
						}
					}
					else
					{
						//  nothing to overwrite
						currBehaviour = eBehaviour.kCreateNew;
					}
					
					// import template
					string copyContents = "<?xml version=\"1.0\" encoding=\"utf-16\"?>" + templateNode.InnerXml;
					// The saved content is an XML declaration followed by the template node's
					// inner XML; skip falls to default and saves nothing, and create-new first
					// makes a report type whose number is passed on.
					switch(currBehaviour)
					{
					case eBehaviour.kOverwriteOld:
						BomDbAccess.SaveTemplate(location, copyContents, category, (string)TemplatesList.Items[idx], iExistingTypeNum);
						break;

					case eBehaviour.kCreateNew:
						// create report type
						int ReportTypeNum = BomDbAccess.CreateReportType(location, tagType, typeName, category);
						BomDbAccess.SaveTemplate(location, copyContents, ReportTypeNum, suggestedName, -1);
						break;

					default:
						break;
					}
				} //if(TemplatesList.GetItemCheckState(idx) == CheckState.Checked)
			} // for(int idx = 0; idx < TemplatesList.Items.Count; ++idx)
		} //void btnOk_Click(object sender, EventArgs e)

		// first template node with the given name attribute
		private XmlNode FindTemplateNode(string name)
		{
			// The list is scanned in document order, so the first node whose name matches is
			// returned; null means no match.
			foreach(XmlNode node in m_TemplateXmlList)
			{
				XmlAttribute nameAtt = BomUtils.FindAttributeByName(node.Attributes, "name");
				if(nameAtt != null && nameAtt.InnerText == name)
					return node;
			}
			return null;
		}

		private void frmImportTemplates_Load(object sender, EventArgs e)
		{
			// The list is filled on Load, so a file that fails the checks closes the dialog before
			// it is used.
			LoadAvailableTemplates();

			// Advance is available only in DSC mode, and Project only when a project database
			// exists.
			radioAdvance.Enabled = BomDbAccess.DSCMode;

			radioProject.Enabled = BomDbAccess.IsProjectDbAvailable;
		}

		// fill templates list
		private void LoadAvailableTemplates()
		{
			string wrongFileType = BomDbAccess.getPrompt(27022, "Wrong type of file");
			XmlDocument xmlDoc = new XmlDocument();
			// With no resolver, Load does not fetch external resources such as DTDs referenced by
			// the file.
			xmlDoc.XmlResolver = null;
			try
			{
				xmlDoc.Load(m_strFileName);
			}
			catch(System.Xml.XmlException e)
			{
				MessageBox.Show(wrongFileType + " - " + e.Message);
				this.Close();
				return;
			}
			// Export is searched anywhere in the document, but only the first match is checked for
			// its Type attribute.
			XmlNodeList ndList = xmlDoc.SelectNodes("//Export");
			if(ndList.Count == 0)
			{
				MessageBox.Show(wrongFileType);
				this.Close();
				return;
			}
			
			XmlAttribute xmlAtt = BomUtils.FindAttributeByName(ndList[0].Attributes, "Type");
			if(xmlAtt == null)
			{
				MessageBox.Show(wrongFileType);
				this.Close();
				return;
			}
			// Only an export whose first Export node has Type "Welvidex" is accepted; anything else
			// closes the dialog.
			if(xmlAtt.Value != "Welvidex")
			{
				MessageBox.Show(wrongFileType);
				this.Close();
				return;
			}
			// The list is cleared before it is filled, so loading again does not duplicate
			// entries.
			TemplatesList.Items.Clear();

			// export file of the expected type found
			m_TemplateXmlList = xmlDoc.SelectNodes("//Template");
			foreach(XmlNode node in m_TemplateXmlList)
			{
				xmlAtt = BomUtils.FindAttributeByName(node.Attributes, "name");
				if(xmlAtt != null)
				{
					// Each entry is added checked; nameless templates are skipped and a repeated
					// name is shown once.
					if(!TemplatesList.Items.Contains(xmlAtt.InnerText))
					{
						TemplatesList.Items.Add(xmlAtt.InnerText, true);
					}
				}
			}
		}
	}

	// detail lines
	public class BomLogicItemDetail: BomLogicItem
	{
		/// <summary>
		/// False until cumulate merges another item; after that, the per-detail columns are no
		/// longer written.
		/// </summary>
		private bool m_isDetailsList;
		/// <summary>
		/// The single-part number is used, and the main-part number only when the single-part
		/// number is null.
		/// </summary>
		public  string m_detailedObject;
		public  string m_detailedObjectType;
		/// <summary>
		/// Starts with this item's parent drawing and grows with each new name that cumulate brings
		/// in, so it never has fewer than one entry.
		/// </summary>
		protected ArrayList m_dwgList;

		public BomLogicItemDetail(LogicItemType nType, BomItem bomItem) : base(nType, bomItem)
		{
			// The cast expects a BomDetailObject; any other item type throws InvalidCastException.
			BomDetailObject bomDetail = (BomDetailObject)m_myItem;
			m_isDetailsList = false;
			m_detailedObject = ( bomDetail.ObjectSPNum != null ) ? bomDetail.ObjectSPNum : bomDetail.ObjectMPNum;
			m_detailedObjectType = bomDetail.DrawingTypeName;
			m_dwgList = new ArrayList(1);
			m_dwgList.Add(bomDetail.ParentDrawingName);
		}

        public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
			BomDetailObject bomDetail = (BomDetailObject)m_myItem;

			// detail sheet specifics (sadly not none-detail sheets)
			if(!m_isDetailsList)
			{
				writer.WriteElementString("DDetailTitle", bomDetail.Title);
				writer.WriteElementString("DDetailScale", bomDetail.DetailScale);
				writer.WriteElementString("DDetailStatus", bomDetail.Status);
				writer.WriteElementString("DDetailChangedOn", bomDetail.ChangedOn);
				writer.WriteElementString("DDetailType", bomDetail.DrawingTypeName);
				writer.WriteElementString("DDetailStyle", bomDetail.DrawingStyle);
				writer.WriteElementString("DProcessName", bomDetail.ProcessName);
				writer.WriteElementString("DDetailMP", bomDetail.ObjectMPNum);
				writer.WriteElementString("DDetailSP", bomDetail.ObjectSPNum);
			}

			writer.WriteElementString("DDetailedObject", m_detailedObject);

			// The names are joined with ", ", e.g. a list of D1 and D2 gives "D1, D2".
			string strDwgList = (string)(m_dwgList[0]);
			for(int idx=1; idx < m_dwgList.Count; ++idx)
			{
				strDwgList += ", ";
				strDwgList += (string)(m_dwgList[idx]);
			}
			writer.WriteElementString("DDwgList", strDwgList);
			writer.WriteElementString("DDetailedObjectType", m_detailedObjectType);
			writer.WriteElementString("UpdReqUsedIds", bomDetail.UpdReqUsedIds);
        }

		public override void cumulate( BomLogicItem other )
		{
			// Adds each of the other item's drawing names not yet held, compared as strings and
			// kept in order, e.g. [A] merged with [A, B] gives [A, B]; the item is marked as a
			// list item.
			m_isDetailsList = true;
			for (int i = 0; i < ((BomLogicItemDetail)other).m_dwgList.Count; ++i)
			{
				bool bFound = false;
				for (int j = 0; j < m_dwgList.Count; ++j)
				{
					if ((string)((BomLogicItemDetail)other).m_dwgList[i] == (string)m_dwgList[j])
					{
						bFound = true; break;
					}
				}
				if (!bFound)
				{
					m_dwgList.Add(((BomLogicItemDetail)other).m_dwgList[i]);
				}
			}
		}
	} // end of class BomLogicItemDetail
} // end of namespace TorviTo
