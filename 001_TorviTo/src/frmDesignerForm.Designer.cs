namespace TorviTo
{
	partial class frmDesignerForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDesignerForm));
            this.tbbIncreaseVertSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbMakeVertSpaceEqual = new System.Windows.Forms.ToolBarButton();
            this.tbbRemoveVertSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbDecreaseVertSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbDecreaseHorizSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbIncreaseHorizSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbLine5 = new System.Windows.Forms.ToolBarButton();
            this.tbbRemoveHorizSpace = new System.Windows.Forms.ToolBarButton();
            this.tbbLine6 = new System.Windows.Forms.ToolBarButton();
            this.fieldContent = new System.Windows.Forms.ToolBarButton();
            this.tbbSendToBack = new System.Windows.Forms.ToolBarButton();
            this.pnlPropertiesMain = new System.Windows.Forms.Panel();
            this.pnlProperties = new System.Windows.Forms.Panel();
            this.ReportList = new System.Windows.Forms.TreeView();
            this.imgLayout = new System.Windows.Forms.ImageList(this.components);
            this.sptProperties = new System.Windows.Forms.Splitter();
            this.pnlReportContents = new System.Windows.Forms.Panel();
            this.pgMain = new System.Windows.Forms.PropertyGrid();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.pnlTools = new System.Windows.Forms.Panel();
            this.tlbARToolbox = new System.Windows.Forms.ToolBar();
            this.tbbPointer = new System.Windows.Forms.ToolBarButton();
            this.tbbLabel = new System.Windows.Forms.ToolBarButton();
            this.tbbTextBox = new System.Windows.Forms.ToolBarButton();
            this.tbbCheckBox = new System.Windows.Forms.ToolBarButton();
            this.tbbPicture = new System.Windows.Forms.ToolBarButton();
            this.tbbShape = new System.Windows.Forms.ToolBarButton();
            this.tbbLine = new System.Windows.Forms.ToolBarButton();
            this.tbbRichTextBox = new System.Windows.Forms.ToolBarButton();
            this.tbbSubreport = new System.Windows.Forms.ToolBarButton();
            this.tbbPageBreak = new System.Windows.Forms.ToolBarButton();
            this.tbbBarcode = new System.Windows.Forms.ToolBarButton();
            this.tbbChart = new System.Windows.Forms.ToolBarButton();
            this.imgToolbox = new System.Windows.Forms.ImageList(this.components);
            this.tlbTemplateProp = new System.Windows.Forms.ToolBar();
            this.saveTemplate = new System.Windows.Forms.ToolBarButton();
            this.copyTemplate = new System.Windows.Forms.ToolBarButton();
            this.deleteTemplate = new System.Windows.Forms.ToolBarButton();
            this.templateUnits = new System.Windows.Forms.ToolBarButton();
            this.pageSetup = new System.Windows.Forms.ToolBarButton();
            this.reportContent = new System.Windows.Forms.ToolBarButton();
            this.toolImport = new System.Windows.Forms.ToolBarButton();
            this.toolExport = new System.Windows.Forms.ToolBarButton();
            this.toolBarSeparator = new System.Windows.Forms.ToolBarButton();
            this.btnZoomIn = new System.Windows.Forms.ToolBarButton();
            this.zoomOut = new System.Windows.Forms.ToolBarButton();
            this.btnSelectXSLFile = new System.Windows.Forms.ToolBarButton();
            this.btnOk = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.btnUse = new System.Windows.Forms.Button();
            this.ardMain = new DataDynamics.ActiveReports.Design.Designer();
            this.listTemplates = new System.Windows.Forms.ListView();
            this.name = new System.Windows.Forms.ColumnHeader();
            this.key = new System.Windows.Forms.ColumnHeader();
            this.tbbCenterHoriz = new System.Windows.Forms.ToolBarButton();
            this.tbbBringToFront = new System.Windows.Forms.ToolBarButton();
            this.tbbLine7 = new System.Windows.Forms.ToolBarButton();
            this.tbbMakeHorizSpaceEqual = new System.Windows.Forms.ToolBarButton();
            this.tbbLine2 = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignRights = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignLefts = new System.Windows.Forms.ToolBarButton();
            this.tbbLine1 = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignCenters = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignTops = new System.Windows.Forms.ToolBarButton();
            this.tbbMakeSameHeight = new System.Windows.Forms.ToolBarButton();
            this.tbbSizeToGrid = new System.Windows.Forms.ToolBarButton();
            this.tbbLine4 = new System.Windows.Forms.ToolBarButton();
            this.tbbMakeSameSize = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignBottoms = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignMiddles = new System.Windows.Forms.ToolBarButton();
            this.tbbMakeSameWidth = new System.Windows.Forms.ToolBarButton();
            this.tbbLine3 = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignToGrid = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton21 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton20 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton23 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton22 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton19 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton24 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton30 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton29 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton32 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton31 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton26 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton25 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton28 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton27 = new System.Windows.Forms.ToolBarButton();
            this.mnuSaveLayout = new System.Windows.Forms.MenuItem();
            this.mnuPageSetup = new System.Windows.Forms.MenuItem();
            this.mnuSep2 = new System.Windows.Forms.MenuItem();
            this.mnuSep3 = new System.Windows.Forms.MenuItem();
            this.menuUnitsOfTemplate = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.mnuReportContent = new System.Windows.Forms.MenuItem();
            this.tlbReport = new System.Windows.Forms.ToolBar();
            this.tbbLine8 = new System.Windows.Forms.ToolBarButton();
            this.tbbViewGrid = new System.Windows.Forms.ToolBarButton();
            this.tbbLine9 = new System.Windows.Forms.ToolBarButton();
            this.tbbBold = new System.Windows.Forms.ToolBarButton();
            this.tbbItalic = new System.Windows.Forms.ToolBarButton();
            this.tbbUnderline = new System.Windows.Forms.ToolBarButton();
            this.tbbLine10 = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignLeft = new System.Windows.Forms.ToolBarButton();
            this.tbbCenter = new System.Windows.Forms.ToolBarButton();
            this.tbbAlignRight = new System.Windows.Forms.ToolBarButton();
            this.tbbJustify = new System.Windows.Forms.ToolBarButton();
            this.tbbLine11 = new System.Windows.Forms.ToolBarButton();
            this.tbbBullets = new System.Windows.Forms.ToolBarButton();
            this.tbbDecreaseIndent = new System.Windows.Forms.ToolBarButton();
            this.tbbIncreaseIndent = new System.Windows.Forms.ToolBarButton();
            this.imgReport = new System.Windows.Forms.ImageList(this.components);
            this.mnuFile = new System.Windows.Forms.MenuItem();
            this.mnuCopyTemplate = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.menuImportTemplates = new System.Windows.Forms.MenuItem();
            this.menuExportTemplates = new System.Windows.Forms.MenuItem();
            this.mnuExit = new System.Windows.Forms.MenuItem();
            this.mnuMain = new System.Windows.Forms.MainMenu(this.components);
            this.toolBarButton33 = new System.Windows.Forms.ToolBarButton();
            this.tlbLayout = new System.Windows.Forms.ToolBar();
            this.toolBarButton39 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton38 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton41 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton40 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton35 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton34 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton37 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton36 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton47 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton46 = new System.Windows.Forms.ToolBarButton();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.toolBarButton48 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton43 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton42 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton45 = new System.Windows.Forms.ToolBarButton();
            this.toolBarButton44 = new System.Windows.Forms.ToolBarButton();
            this.treeMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.copyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.renameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.templateUnitsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.pageSetupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.reportContentsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.frmDstvControl = new TorviTo.frmDstvControl();
            this.pnlPropertiesMain.SuspendLayout();
            this.pnlProperties.SuspendLayout();
            this.pnlReportContents.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.pnlTools.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.treeMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // tbbIncreaseVertSpace
            // 
            resources.ApplyResources(this.tbbIncreaseVertSpace, "tbbIncreaseVertSpace");
            this.tbbIncreaseVertSpace.Name = "tbbIncreaseVertSpace";
            this.tbbIncreaseVertSpace.Tag = "IncreaseVertSpace";
            // 
            // tbbMakeVertSpaceEqual
            // 
            resources.ApplyResources(this.tbbMakeVertSpaceEqual, "tbbMakeVertSpaceEqual");
            this.tbbMakeVertSpaceEqual.Name = "tbbMakeVertSpaceEqual";
            this.tbbMakeVertSpaceEqual.Tag = "MakeVertSpaceEqual";
            // 
            // tbbRemoveVertSpace
            // 
            resources.ApplyResources(this.tbbRemoveVertSpace, "tbbRemoveVertSpace");
            this.tbbRemoveVertSpace.Name = "tbbRemoveVertSpace";
            this.tbbRemoveVertSpace.Tag = "RemoveVertSpace";
            // 
            // tbbDecreaseVertSpace
            // 
            resources.ApplyResources(this.tbbDecreaseVertSpace, "tbbDecreaseVertSpace");
            this.tbbDecreaseVertSpace.Name = "tbbDecreaseVertSpace";
            this.tbbDecreaseVertSpace.Tag = "DecreaseVertSpace";
            // 
            // tbbDecreaseHorizSpace
            // 
            resources.ApplyResources(this.tbbDecreaseHorizSpace, "tbbDecreaseHorizSpace");
            this.tbbDecreaseHorizSpace.Name = "tbbDecreaseHorizSpace";
            this.tbbDecreaseHorizSpace.Tag = "DecreaseHorizSpace";
            // 
            // tbbIncreaseHorizSpace
            // 
            resources.ApplyResources(this.tbbIncreaseHorizSpace, "tbbIncreaseHorizSpace");
            this.tbbIncreaseHorizSpace.Name = "tbbIncreaseHorizSpace";
            this.tbbIncreaseHorizSpace.Tag = "IncreaseHorizSpace";
            // 
            // tbbLine5
            // 
            this.tbbLine5.Name = "tbbLine5";
            this.tbbLine5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbRemoveHorizSpace
            // 
            resources.ApplyResources(this.tbbRemoveHorizSpace, "tbbRemoveHorizSpace");
            this.tbbRemoveHorizSpace.Name = "tbbRemoveHorizSpace";
            this.tbbRemoveHorizSpace.Tag = "RemoveHorizSpace";
            // 
            // tbbLine6
            // 
            this.tbbLine6.Name = "tbbLine6";
            this.tbbLine6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // fieldContent
            // 
            resources.ApplyResources(this.fieldContent, "fieldContent");
            this.fieldContent.Name = "fieldContent";
            this.fieldContent.Tag = "SingleFieldContent";
            // 
            // tbbSendToBack
            // 
            resources.ApplyResources(this.tbbSendToBack, "tbbSendToBack");
            this.tbbSendToBack.Name = "tbbSendToBack";
            this.tbbSendToBack.Tag = "SendToBack";
            // 
            // pnlPropertiesMain
            // 
            this.pnlPropertiesMain.Controls.Add(this.pnlProperties);
            this.pnlPropertiesMain.Controls.Add(this.sptProperties);
            this.pnlPropertiesMain.Controls.Add(this.pnlReportContents);
            resources.ApplyResources(this.pnlPropertiesMain, "pnlPropertiesMain");
            this.pnlPropertiesMain.Name = "pnlPropertiesMain";
            // 
            // pnlProperties
            // 
            this.pnlProperties.Controls.Add(this.ReportList);
            resources.ApplyResources(this.pnlProperties, "pnlProperties");
            this.pnlProperties.Name = "pnlProperties";
            // 
            // ReportList
            // 
            resources.ApplyResources(this.ReportList, "ReportList");
            this.ReportList.HideSelection = false;
            this.ReportList.ImageList = this.imgLayout;
            this.ReportList.Name = "ReportList";
            this.ReportList.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.ReportList_NodeMouseClick);
            this.ReportList.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.ReportList_BeforeSelect);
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
            this.imgLayout.Images.SetKeyName(23, "OK.png");
            this.imgLayout.Images.SetKeyName(24, "empty.png");
            this.imgLayout.Images.SetKeyName(25, "");
            this.imgLayout.Images.SetKeyName(26, "");
            this.imgLayout.Images.SetKeyName(27, "reportContents.png");
            this.imgLayout.Images.SetKeyName(28, "copyTemplate.png");
            this.imgLayout.Images.SetKeyName(29, "toolExport.png");
            this.imgLayout.Images.SetKeyName(30, "toolImport.png");
            this.imgLayout.Images.SetKeyName(31, "pageSetup.png");
            this.imgLayout.Images.SetKeyName(32, "saveTemplate.png");
            this.imgLayout.Images.SetKeyName(33, "templateUnits.png");
            this.imgLayout.Images.SetKeyName(34, "zoomIn.png");
            this.imgLayout.Images.SetKeyName(35, "zoomOut.png");
            this.imgLayout.Images.SetKeyName(36, "fContent.png");
            this.imgLayout.Images.SetKeyName(37, "deleteTemplate.png");
            this.imgLayout.Images.SetKeyName(38, "xsl2.png");
            this.imgLayout.Images.SetKeyName(39, "arrow.ico");
            this.imgLayout.Images.SetKeyName(40, "Beams.ico");
            this.imgLayout.Images.SetKeyName(41, "Plates.ico");
            this.imgLayout.Images.SetKeyName(42, "Bolts.ico");
            this.imgLayout.Images.SetKeyName(43, "BoltsOnSite.ico");
            this.imgLayout.Images.SetKeyName(44, "ExplodedBolts.ico");
            this.imgLayout.Images.SetKeyName(45, "Connectors.ico");
            this.imgLayout.Images.SetKeyName(46, "Unselect.ico");
            this.imgLayout.Images.SetKeyName(47, "Select.ico");
            // 
            // sptProperties
            // 
            resources.ApplyResources(this.sptProperties, "sptProperties");
            this.sptProperties.Name = "sptProperties";
            this.sptProperties.TabStop = false;
            // 
            // pnlReportContents
            // 
            this.pnlReportContents.Controls.Add(this.pgMain);
            resources.ApplyResources(this.pnlReportContents, "pnlReportContents");
            this.pnlReportContents.Name = "pnlReportContents";
            // 
            // pgMain
            // 
            resources.ApplyResources(this.pgMain, "pgMain");
            this.pgMain.LineColor = System.Drawing.SystemColors.ScrollBar;
            this.pgMain.Name = "pgMain";
            this.pgMain.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
            this.pgMain.Enter += new System.EventHandler(this.pgMain_Enter);
            this.pgMain.Leave += new System.EventHandler(this.pgMain_Leave);
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.pnlPropertiesMain);
            this.splitContainer2.Panel1.Controls.Add(this.pnlTools);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.btnOk);
            this.splitContainer2.Panel2.Controls.Add(this.button1);
            this.splitContainer2.Panel2.Controls.Add(this.btnUse);
            this.splitContainer2.Panel2.Controls.Add(this.ardMain);
            this.splitContainer2.Panel2.Controls.Add(this.listTemplates);
            this.splitContainer2.Panel2.Controls.Add(this.frmDstvControl);
            this.splitContainer2.TabStop = false;
            // 
            // pnlTools
            // 
            this.pnlTools.Controls.Add(this.tlbARToolbox);
            this.pnlTools.Controls.Add(this.tlbTemplateProp);
            resources.ApplyResources(this.pnlTools, "pnlTools");
            this.pnlTools.Name = "pnlTools";
            // 
            // tlbARToolbox
            // 
            resources.ApplyResources(this.tlbARToolbox, "tlbARToolbox");
            this.tlbARToolbox.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbbPointer,
            this.tbbLabel,
            this.tbbTextBox,
            this.tbbCheckBox,
            this.tbbPicture,
            this.tbbShape,
            this.tbbLine,
            this.tbbRichTextBox,
            this.tbbSubreport,
            this.tbbPageBreak,
            this.tbbBarcode,
            this.tbbChart});
            this.tlbARToolbox.ImageList = this.imgToolbox;
            this.tlbARToolbox.Name = "tlbARToolbox";
            this.tlbARToolbox.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tlbARToolbox_ButtonClick);
            // 
            // tbbPointer
            // 
            resources.ApplyResources(this.tbbPointer, "tbbPointer");
            // 
            // tbbLabel
            // 
            resources.ApplyResources(this.tbbLabel, "tbbLabel");
            // 
            // tbbTextBox
            // 
            resources.ApplyResources(this.tbbTextBox, "tbbTextBox");
            // 
            // tbbCheckBox
            // 
            resources.ApplyResources(this.tbbCheckBox, "tbbCheckBox");
            // 
            // tbbPicture
            // 
            resources.ApplyResources(this.tbbPicture, "tbbPicture");
            // 
            // tbbShape
            // 
            resources.ApplyResources(this.tbbShape, "tbbShape");
            // 
            // tbbLine
            // 
            resources.ApplyResources(this.tbbLine, "tbbLine");
            // 
            // tbbRichTextBox
            // 
            resources.ApplyResources(this.tbbRichTextBox, "tbbRichTextBox");
            // 
            // tbbSubreport
            // 
            resources.ApplyResources(this.tbbSubreport, "tbbSubreport");
            // 
            // tbbPageBreak
            // 
            resources.ApplyResources(this.tbbPageBreak, "tbbPageBreak");
            // 
            // tbbBarcode
            // 
            resources.ApplyResources(this.tbbBarcode, "tbbBarcode");
            // 
            // tbbChart
            // 
            resources.ApplyResources(this.tbbChart, "tbbChart");
            // 
            // imgToolbox
            // 
            this.imgToolbox.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgToolbox.ImageStream")));
            this.imgToolbox.TransparentColor = System.Drawing.Color.Transparent;
            this.imgToolbox.Images.SetKeyName(0, "");
            this.imgToolbox.Images.SetKeyName(1, "");
            this.imgToolbox.Images.SetKeyName(2, "");
            this.imgToolbox.Images.SetKeyName(3, "");
            this.imgToolbox.Images.SetKeyName(4, "");
            this.imgToolbox.Images.SetKeyName(5, "");
            this.imgToolbox.Images.SetKeyName(6, "");
            this.imgToolbox.Images.SetKeyName(7, "");
            this.imgToolbox.Images.SetKeyName(8, "");
            this.imgToolbox.Images.SetKeyName(9, "");
            this.imgToolbox.Images.SetKeyName(10, "");
            this.imgToolbox.Images.SetKeyName(11, "");
            // 
            // tlbTemplateProp
            // 
            resources.ApplyResources(this.tlbTemplateProp, "tlbTemplateProp");
            this.tlbTemplateProp.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.saveTemplate,
            this.copyTemplate,
            this.deleteTemplate,
            this.templateUnits,
            this.pageSetup,
            this.reportContent,
            this.toolImport,
            this.toolExport,
            this.toolBarSeparator,
            this.btnZoomIn,
            this.zoomOut,
            this.btnSelectXSLFile});
            this.tlbTemplateProp.ImageList = this.imgLayout;
            this.tlbTemplateProp.Name = "tlbTemplateProp";
            this.tlbTemplateProp.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tlbTemplateProp_ButtonClick);
            // 
            // saveTemplate
            // 
            resources.ApplyResources(this.saveTemplate, "saveTemplate");
            // 
            // copyTemplate
            // 
            resources.ApplyResources(this.copyTemplate, "copyTemplate");
            // 
            // deleteTemplate
            // 
            resources.ApplyResources(this.deleteTemplate, "deleteTemplate");
            // 
            // templateUnits
            // 
            resources.ApplyResources(this.templateUnits, "templateUnits");
            //
            // pageSetup
            // 
            resources.ApplyResources(this.pageSetup, "pageSetup");
            // 
            // reportContent
            // 
            resources.ApplyResources(this.reportContent, "reportContent");
            // 
            // toolImport
            // 
            resources.ApplyResources(this.toolImport, "toolImport");
            // 
            // toolExport
            // 
            resources.ApplyResources(this.toolExport, "toolExport");
            // 
            // toolBarSeparator
            // 
            resources.ApplyResources(this.toolBarSeparator, "toolBarSeparator");
            // 
            // btnZoomIn
            // 
            resources.ApplyResources(this.btnZoomIn, "btnZoomIn");
            // 
            // zoomOut
            // 
            resources.ApplyResources(this.zoomOut, "zoomOut");
            // 
            // btnSelectXSLFile
            // 
            resources.ApplyResources(this.btnSelectXSLFile, "btnSelectXSLFile");
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // btnUse
            // 
            resources.ApplyResources(this.btnUse, "btnUse");
            this.btnUse.Name = "btnUse";
            this.btnUse.UseVisualStyleBackColor = true;
            this.btnUse.Click += new System.EventHandler(this.btnUse_Click);
            // 
            // ardMain
            // 
            resources.ApplyResources(this.ardMain, "ardMain");
            this.ardMain.EnableScripting = false;
            this.ardMain.IsDirty = false;
            this.ardMain.LockControls = false;
            this.ardMain.Name = "ardMain";
            this.ardMain.PropertyGrid = null;
            this.ardMain.ReportTabsVisible = true;
            this.ardMain.ShowDataSourceIcon = false;
            this.ardMain.Toolbox = null;
            this.ardMain.ToolBoxItem = null;
            this.ardMain.LayoutChanging += new DataDynamics.ActiveReports.Design.LayoutChangingEventHandler(this.ardMain_LayoutChanging);
            this.ardMain.SelectionChanged += new DataDynamics.ActiveReports.Design.SelectionChangedEventHandler(this.ardMain_SelectionChanged);
            this.ardMain.Load += new System.EventHandler(this.ardMain_Load);
            this.ardMain.StatusChanged += new DataDynamics.ActiveReports.Design.StatusChangedEventHandler(this.ardMain_StatusChanged);
            this.ardMain.ContextMenuOpen += new DataDynamics.ActiveReports.Design.ContextMenuOpenEventHandler(this.ardMain_ContextMenuOpen);
            this.ardMain.LayoutChanged += new DataDynamics.ActiveReports.Design.LayoutChangedEventHandler(this.ardMain_LayoutChanged);
            // 
            // listTemplates
            // 
            this.listTemplates.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.name,
            this.key});
            resources.ApplyResources(this.listTemplates, "listTemplates");
            this.listTemplates.FullRowSelect = true;
            this.listTemplates.Name = "listTemplates";
            this.listTemplates.SmallImageList = this.imgLayout;
            this.listTemplates.UseCompatibleStateImageBehavior = false;
            this.listTemplates.View = System.Windows.Forms.View.Details;
            this.listTemplates.SelectedIndexChanged += new System.EventHandler(this.listTemplates_SelectedIndexChanged);
            // 
            // name
            // 
            resources.ApplyResources(this.name, "name");
            // 
            // key
            // 
            resources.ApplyResources(this.key, "key");
            // 
            // tbbCenterHoriz
            // 
            resources.ApplyResources(this.tbbCenterHoriz, "tbbCenterHoriz");
            this.tbbCenterHoriz.Name = "tbbCenterHoriz";
            this.tbbCenterHoriz.Tag = "CenterHoriz";
            // 
            // tbbBringToFront
            // 
            resources.ApplyResources(this.tbbBringToFront, "tbbBringToFront");
            this.tbbBringToFront.Name = "tbbBringToFront";
            this.tbbBringToFront.Tag = "BringToFront";
            // 
            // tbbLine7
            // 
            this.tbbLine7.Name = "tbbLine7";
            this.tbbLine7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbMakeHorizSpaceEqual
            // 
            resources.ApplyResources(this.tbbMakeHorizSpaceEqual, "tbbMakeHorizSpaceEqual");
            this.tbbMakeHorizSpaceEqual.Name = "tbbMakeHorizSpaceEqual";
            this.tbbMakeHorizSpaceEqual.Tag = "MakeHorizSpaceEqual";
            // 
            // tbbLine2
            // 
            this.tbbLine2.Name = "tbbLine2";
            this.tbbLine2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbAlignRights
            // 
            resources.ApplyResources(this.tbbAlignRights, "tbbAlignRights");
            this.tbbAlignRights.Name = "tbbAlignRights";
            this.tbbAlignRights.Tag = "AlignRights";
            // 
            // tbbAlignLefts
            // 
            resources.ApplyResources(this.tbbAlignLefts, "tbbAlignLefts");
            this.tbbAlignLefts.Name = "tbbAlignLefts";
            this.tbbAlignLefts.Tag = "AlignLefts";
            // 
            // tbbLine1
            // 
            this.tbbLine1.Name = "tbbLine1";
            this.tbbLine1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbAlignCenters
            // 
            resources.ApplyResources(this.tbbAlignCenters, "tbbAlignCenters");
            this.tbbAlignCenters.Name = "tbbAlignCenters";
            this.tbbAlignCenters.Tag = "AlignCenters";
            // 
            // tbbAlignTops
            // 
            resources.ApplyResources(this.tbbAlignTops, "tbbAlignTops");
            this.tbbAlignTops.Name = "tbbAlignTops";
            this.tbbAlignTops.Tag = "AlignTops";
            // 
            // tbbMakeSameHeight
            // 
            resources.ApplyResources(this.tbbMakeSameHeight, "tbbMakeSameHeight");
            this.tbbMakeSameHeight.Name = "tbbMakeSameHeight";
            this.tbbMakeSameHeight.Tag = "MakeSameHeight";
            // 
            // tbbSizeToGrid
            // 
            resources.ApplyResources(this.tbbSizeToGrid, "tbbSizeToGrid");
            this.tbbSizeToGrid.Name = "tbbSizeToGrid";
            this.tbbSizeToGrid.Tag = "SizeToGrid";
            // 
            // tbbLine4
            // 
            this.tbbLine4.Name = "tbbLine4";
            this.tbbLine4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbMakeSameSize
            // 
            resources.ApplyResources(this.tbbMakeSameSize, "tbbMakeSameSize");
            this.tbbMakeSameSize.Name = "tbbMakeSameSize";
            this.tbbMakeSameSize.Tag = "MakeSameSize";
            // 
            // tbbAlignBottoms
            // 
            resources.ApplyResources(this.tbbAlignBottoms, "tbbAlignBottoms");
            this.tbbAlignBottoms.Name = "tbbAlignBottoms";
            this.tbbAlignBottoms.Tag = "AlignBottoms";
            // 
            // tbbAlignMiddles
            // 
            resources.ApplyResources(this.tbbAlignMiddles, "tbbAlignMiddles");
            this.tbbAlignMiddles.Name = "tbbAlignMiddles";
            this.tbbAlignMiddles.Tag = "AlignMiddles";
            // 
            // tbbMakeSameWidth
            // 
            resources.ApplyResources(this.tbbMakeSameWidth, "tbbMakeSameWidth");
            this.tbbMakeSameWidth.Name = "tbbMakeSameWidth";
            this.tbbMakeSameWidth.Tag = "MakeSameWidth";
            // 
            // tbbLine3
            // 
            this.tbbLine3.Name = "tbbLine3";
            this.tbbLine3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // tbbAlignToGrid
            // 
            resources.ApplyResources(this.tbbAlignToGrid, "tbbAlignToGrid");
            this.tbbAlignToGrid.Name = "tbbAlignToGrid";
            this.tbbAlignToGrid.Tag = "AlignToGrid";
            // 
            // toolBarButton21
            // 
            this.toolBarButton21.Name = "toolBarButton21";
            // 
            // toolBarButton20
            // 
            this.toolBarButton20.Name = "toolBarButton20";
            // 
            // toolBarButton23
            // 
            this.toolBarButton23.Name = "toolBarButton23";
            // 
            // toolBarButton22
            // 
            this.toolBarButton22.Name = "toolBarButton22";
            // 
            // toolBarButton19
            // 
            this.toolBarButton19.Name = "toolBarButton19";
            // 
            // toolBarButton24
            // 
            this.toolBarButton24.Name = "toolBarButton24";
            // 
            // toolBarButton30
            // 
            this.toolBarButton30.Name = "toolBarButton30";
            // 
            // toolBarButton29
            // 
            this.toolBarButton29.Name = "toolBarButton29";
            // 
            // toolBarButton32
            // 
            this.toolBarButton32.Name = "toolBarButton32";
            // 
            // toolBarButton31
            // 
            this.toolBarButton31.Name = "toolBarButton31";
            // 
            // toolBarButton26
            // 
            this.toolBarButton26.Name = "toolBarButton26";
            // 
            // toolBarButton25
            // 
            this.toolBarButton25.Name = "toolBarButton25";
            // 
            // toolBarButton28
            // 
            this.toolBarButton28.Name = "toolBarButton28";
            // 
            // toolBarButton27
            // 
            this.toolBarButton27.Name = "toolBarButton27";
            // 
            // mnuSaveLayout
            // 
            this.mnuSaveLayout.Index = 0;
            resources.ApplyResources(this.mnuSaveLayout, "mnuSaveLayout");
            this.mnuSaveLayout.Click += new System.EventHandler(this.mnuSaveLayout_Click);
            // 
            // mnuPageSetup
            // 
            this.mnuPageSetup.Index = 6;
            resources.ApplyResources(this.mnuPageSetup, "mnuPageSetup");
            this.mnuPageSetup.Click += new System.EventHandler(this.mnuPageSetup_Click);
            // 
            // mnuSep2
            // 
            this.mnuSep2.Index = 5;
            resources.ApplyResources(this.mnuSep2, "mnuSep2");
            // 
            // mnuSep3
            // 
            this.mnuSep3.Index = 7;
            resources.ApplyResources(this.mnuSep3, "mnuSep3");
            // 
            // menuUnitsOfTemplate
            // 
            this.menuUnitsOfTemplate.Index = 0;
            resources.ApplyResources(this.menuUnitsOfTemplate, "menuUnitsOfTemplate");
            this.menuUnitsOfTemplate.Click += new System.EventHandler(this.menuUnitsOfTemplate_Click);
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 1;
            this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuUnitsOfTemplate,
            this.mnuReportContent});
            resources.ApplyResources(this.menuItem1, "menuItem1");
            // 
            // mnuReportContent
            // 
            this.mnuReportContent.Index = 1;
            resources.ApplyResources(this.mnuReportContent, "mnuReportContent");
            this.mnuReportContent.Click += new System.EventHandler(this.mnuReportContent_Click);
            // 
            // tlbReport
            // 
            resources.ApplyResources(this.tlbReport, "tlbReport");
            this.tlbReport.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbbLine8,
            this.tbbViewGrid,
            this.tbbLine9,
            this.tbbBold,
            this.tbbItalic,
            this.tbbUnderline,
            this.tbbLine10,
            this.tbbAlignLeft,
            this.tbbCenter,
            this.tbbAlignRight,
            this.tbbJustify,
            this.tbbLine11,
            this.tbbBullets,
            this.tbbDecreaseIndent,
            this.tbbIncreaseIndent});
            this.tlbReport.ImageList = this.imgReport;
            this.tlbReport.Name = "tlbReport";
            this.tlbReport.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tlbReport_ButtonClick);
            // 
            // tbbLine8
            // 
            resources.ApplyResources(this.tbbLine8, "tbbLine8");
            // 
            // tbbViewGrid
            // 
            resources.ApplyResources(this.tbbViewGrid, "tbbViewGrid");
            // 
            // tbbLine9
            // 
            resources.ApplyResources(this.tbbLine9, "tbbLine9");
            // 
            // tbbBold
            // 
            resources.ApplyResources(this.tbbBold, "tbbBold");
            // 
            // tbbItalic
            // 
            resources.ApplyResources(this.tbbItalic, "tbbItalic");
            // 
            // tbbUnderline
            // 
            resources.ApplyResources(this.tbbUnderline, "tbbUnderline");
            // 
            // tbbLine10
            // 
            resources.ApplyResources(this.tbbLine10, "tbbLine10");
            // 
            // tbbAlignLeft
            // 
            resources.ApplyResources(this.tbbAlignLeft, "tbbAlignLeft");
            // 
            // tbbCenter
            // 
            resources.ApplyResources(this.tbbCenter, "tbbCenter");
            // 
            // tbbAlignRight
            // 
            resources.ApplyResources(this.tbbAlignRight, "tbbAlignRight");
            // 
            // tbbJustify
            // 
            resources.ApplyResources(this.tbbJustify, "tbbJustify");
            // 
            // tbbLine11
            // 
            resources.ApplyResources(this.tbbLine11, "tbbLine11");
            // 
            // tbbBullets
            // 
            resources.ApplyResources(this.tbbBullets, "tbbBullets");
            // 
            // tbbDecreaseIndent
            // 
            resources.ApplyResources(this.tbbDecreaseIndent, "tbbDecreaseIndent");
            // 
            // tbbIncreaseIndent
            // 
            resources.ApplyResources(this.tbbIncreaseIndent, "tbbIncreaseIndent");
            // 
            // imgReport
            // 
            this.imgReport.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgReport.ImageStream")));
            this.imgReport.TransparentColor = System.Drawing.Color.Transparent;
            this.imgReport.Images.SetKeyName(0, "");
            this.imgReport.Images.SetKeyName(1, "");
            this.imgReport.Images.SetKeyName(2, "");
            this.imgReport.Images.SetKeyName(3, "");
            this.imgReport.Images.SetKeyName(4, "");
            this.imgReport.Images.SetKeyName(5, "");
            this.imgReport.Images.SetKeyName(6, "");
            this.imgReport.Images.SetKeyName(7, "");
            this.imgReport.Images.SetKeyName(8, "");
            this.imgReport.Images.SetKeyName(9, "");
            this.imgReport.Images.SetKeyName(10, "");
            this.imgReport.Images.SetKeyName(11, "");
            this.imgReport.Images.SetKeyName(12, "");
            this.imgReport.Images.SetKeyName(13, "App.ico");
            this.imgReport.Images.SetKeyName(14, "rpx.ico");
            this.imgReport.Images.SetKeyName(15, "export.bmp");
            // 
            // mnuFile
            // 
            this.mnuFile.Index = 0;
            this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuSaveLayout,
            this.mnuCopyTemplate,
            this.menuItem3,
            this.menuImportTemplates,
            this.menuExportTemplates,
            this.mnuSep2,
            this.mnuPageSetup,
            this.mnuSep3,
            this.mnuExit});
            resources.ApplyResources(this.mnuFile, "mnuFile");
            // 
            // mnuCopyTemplate
            // 
            this.mnuCopyTemplate.Index = 1;
            resources.ApplyResources(this.mnuCopyTemplate, "mnuCopyTemplate");
            this.mnuCopyTemplate.Click += new System.EventHandler(this.mnuCopyTemplate_Click);
            // 
            // menuItem3
            // 
            this.menuItem3.Index = 2;
            resources.ApplyResources(this.menuItem3, "menuItem3");
            // 
            // menuImportTemplates
            // 
            this.menuImportTemplates.Index = 3;
            resources.ApplyResources(this.menuImportTemplates, "menuImportTemplates");
            this.menuImportTemplates.Click += new System.EventHandler(this.menuImportTemplates_Click);
            // 
            // menuExportTemplates
            // 
            this.menuExportTemplates.Index = 4;
            resources.ApplyResources(this.menuExportTemplates, "menuExportTemplates");
            this.menuExportTemplates.Click += new System.EventHandler(this.menuExportTemplates_Click);
            // 
            // mnuExit
            // 
            this.mnuExit.Index = 8;
            resources.ApplyResources(this.mnuExit, "mnuExit");
            this.mnuExit.Click += new System.EventHandler(this.mnuExit_Click);
            // 
            // mnuMain
            // 
            this.mnuMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuFile,
            this.menuItem1});
            // 
            // toolBarButton33
            // 
            this.toolBarButton33.Name = "toolBarButton33";
            // 
            // tlbLayout
            // 
            this.tlbLayout.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbbAlignToGrid,
            this.tbbLine1,
            this.tbbAlignLefts,
            this.tbbAlignCenters,
            this.tbbAlignRights,
            this.tbbLine2,
            this.tbbAlignTops,
            this.tbbAlignMiddles,
            this.tbbAlignBottoms,
            this.tbbLine3,
            this.tbbMakeSameWidth,
            this.tbbSizeToGrid,
            this.tbbMakeSameHeight,
            this.tbbMakeSameSize,
            this.tbbLine4,
            this.tbbMakeHorizSpaceEqual,
            this.tbbIncreaseHorizSpace,
            this.tbbDecreaseHorizSpace,
            this.tbbRemoveHorizSpace,
            this.tbbLine5,
            this.tbbMakeVertSpaceEqual,
            this.tbbIncreaseVertSpace,
            this.tbbDecreaseVertSpace,
            this.tbbRemoveVertSpace,
            this.tbbLine6,
            this.tbbCenterHoriz,
            this.tbbLine7,
            this.tbbBringToFront,
            this.tbbSendToBack,
            this.fieldContent});
            resources.ApplyResources(this.tlbLayout, "tlbLayout");
            this.tlbLayout.ImageList = this.imgLayout;
            this.tlbLayout.Name = "tlbLayout";
            this.tlbLayout.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tlbLayout_ButtonClick);
            // 
            // toolBarButton39
            // 
            this.toolBarButton39.Name = "toolBarButton39";
            // 
            // toolBarButton38
            // 
            this.toolBarButton38.Name = "toolBarButton38";
            // 
            // toolBarButton41
            // 
            this.toolBarButton41.Name = "toolBarButton41";
            // 
            // toolBarButton40
            // 
            this.toolBarButton40.Name = "toolBarButton40";
            // 
            // toolBarButton35
            // 
            this.toolBarButton35.Name = "toolBarButton35";
            // 
            // toolBarButton34
            // 
            this.toolBarButton34.Name = "toolBarButton34";
            // 
            // toolBarButton37
            // 
            this.toolBarButton37.Name = "toolBarButton37";
            // 
            // toolBarButton36
            // 
            this.toolBarButton36.Name = "toolBarButton36";
            // 
            // toolBarButton47
            // 
            this.toolBarButton47.Name = "toolBarButton47";
            // 
            // toolBarButton46
            // 
            this.toolBarButton46.Name = "toolBarButton46";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.tlbLayout);
            this.splitContainer1.Panel1.Controls.Add(this.tlbReport);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.splitContainer2);
            this.splitContainer1.TabStop = false;
            // 
            // toolBarButton48
            // 
            this.toolBarButton48.Name = "toolBarButton48";
            // 
            // toolBarButton43
            // 
            this.toolBarButton43.Name = "toolBarButton43";
            // 
            // toolBarButton42
            // 
            this.toolBarButton42.Name = "toolBarButton42";
            // 
            // toolBarButton45
            // 
            this.toolBarButton45.Name = "toolBarButton45";
            // 
            // toolBarButton44
            // 
            this.toolBarButton44.Name = "toolBarButton44";
            // 
            // treeMenuStrip
            // 
            this.treeMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.copyToolStripMenuItem,
            this.renameToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.toolStripSeparator1,
            this.templateUnitsToolStripMenuItem,
            this.toolStripSeparator2,
            this.pageSetupToolStripMenuItem,
            this.toolStripSeparator3,
            this.reportContentsToolStripMenuItem});
            this.treeMenuStrip.Name = "treeMenuStrip";
            this.treeMenuStrip.ShowImageMargin = false;
            resources.ApplyResources(this.treeMenuStrip, "treeMenuStrip");
            // 
            // copyToolStripMenuItem
            // 
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            resources.ApplyResources(this.copyToolStripMenuItem, "copyToolStripMenuItem");
            this.copyToolStripMenuItem.Click += new System.EventHandler(this.copyToolStripMenuItem_Click);
            // 
            // renameToolStripMenuItem
            // 
            this.renameToolStripMenuItem.Name = "renameToolStripMenuItem";
            resources.ApplyResources(this.renameToolStripMenuItem, "renameToolStripMenuItem");
            this.renameToolStripMenuItem.Click += new System.EventHandler(this.renameToolStripMenuItem_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // templateUnitsToolStripMenuItem
            // 
            this.templateUnitsToolStripMenuItem.Name = "templateUnitsToolStripMenuItem";
            resources.ApplyResources(this.templateUnitsToolStripMenuItem, "templateUnitsToolStripMenuItem");
            this.templateUnitsToolStripMenuItem.Click += new System.EventHandler(this.templateUnitsToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // pageSetupToolStripMenuItem
            // 
            this.pageSetupToolStripMenuItem.Name = "pageSetupToolStripMenuItem";
            resources.ApplyResources(this.pageSetupToolStripMenuItem, "pageSetupToolStripMenuItem");
            this.pageSetupToolStripMenuItem.Click += new System.EventHandler(this.pageSetupToolStripMenuItem_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // reportContentsToolStripMenuItem
            // 
            this.reportContentsToolStripMenuItem.Name = "reportContentsToolStripMenuItem";
            resources.ApplyResources(this.reportContentsToolStripMenuItem, "reportContentsToolStripMenuItem");
            this.reportContentsToolStripMenuItem.Click += new System.EventHandler(this.reportContentsToolStripMenuItem_Click);
            // 
            // frmDstvControl
            // 
            resources.ApplyResources(this.frmDstvControl, "frmDstvControl");
            this.frmDstvControl.CurrentDisplay = TorviTo.eDstvDisplayContent.kDstvTemplateSettings;
            this.frmDstvControl.CurrentDsn = TorviTo.eReportLocation.kAdvance;
            this.frmDstvControl.CurrentNode = null;
            this.frmDstvControl.DstvTemplate = null;
            this.frmDstvControl.IsReadOnly = false;
            this.frmDstvControl.Name = "frmDstvControl";
            this.frmDstvControl.TemplateIsDirty = false;
            // 
            // frmDesignerForm
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.splitContainer1);
            this.Menu = this.mnuMain;
            this.Name = "frmDesignerForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmDesignerForm_FormClosing);
            this.Load += new System.EventHandler(this.frmDesignerForm_Load);
            this.pnlPropertiesMain.ResumeLayout(false);
            this.pnlProperties.ResumeLayout(false);
            this.pnlReportContents.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            this.splitContainer2.ResumeLayout(false);
            this.pnlTools.ResumeLayout(false);
            this.pnlTools.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.treeMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);

        }

		#endregion

		private System.Windows.Forms.ToolBarButton tbbIncreaseVertSpace;
		private System.Windows.Forms.ToolBarButton tbbMakeVertSpaceEqual;
		private System.Windows.Forms.ToolBarButton tbbRemoveVertSpace;
		private System.Windows.Forms.ToolBarButton tbbDecreaseVertSpace;
		private System.Windows.Forms.ToolBarButton tbbDecreaseHorizSpace;
		private System.Windows.Forms.ToolBarButton tbbIncreaseHorizSpace;
		private System.Windows.Forms.ToolBarButton tbbLine5;
		private System.Windows.Forms.ToolBarButton tbbRemoveHorizSpace;
		private System.Windows.Forms.ToolBarButton tbbLine6;
		private System.Windows.Forms.ToolBarButton fieldContent;
		private System.Windows.Forms.ToolBarButton tbbSendToBack;
		private System.Windows.Forms.Panel pnlPropertiesMain;
		private System.Windows.Forms.Panel pnlProperties;
		private System.Windows.Forms.TreeView ReportList;
		private System.Windows.Forms.ImageList imgLayout;
		private System.Windows.Forms.Splitter sptProperties;
		private System.Windows.Forms.Panel pnlReportContents;
		private System.Windows.Forms.PropertyGrid pgMain;
		private System.Windows.Forms.SplitContainer splitContainer2;
		private System.Windows.Forms.Panel pnlTools;
		private System.Windows.Forms.ToolBar tlbARToolbox;
		private System.Windows.Forms.ToolBarButton tbbPointer;
		private System.Windows.Forms.ToolBarButton tbbLabel;
		private System.Windows.Forms.ToolBarButton tbbTextBox;
		private System.Windows.Forms.ToolBarButton tbbCheckBox;
		private System.Windows.Forms.ToolBarButton tbbPicture;
		private System.Windows.Forms.ToolBarButton tbbShape;
		private System.Windows.Forms.ToolBarButton tbbLine;
		private System.Windows.Forms.ToolBarButton tbbRichTextBox;
		private System.Windows.Forms.ToolBarButton tbbSubreport;
		private System.Windows.Forms.ToolBarButton tbbPageBreak;
		private System.Windows.Forms.ToolBarButton tbbBarcode;
		private System.Windows.Forms.ToolBarButton tbbChart;
		private System.Windows.Forms.ImageList imgToolbox;
		private System.Windows.Forms.ToolBar tlbTemplateProp;
		private System.Windows.Forms.ToolBarButton saveTemplate;
		private System.Windows.Forms.ToolBarButton copyTemplate;
        private System.Windows.Forms.ToolBarButton templateUnits;
		private System.Windows.Forms.ToolBarButton pageSetup;
		private System.Windows.Forms.ToolBarButton reportContent;
		private System.Windows.Forms.ToolBarButton toolImport;
		private System.Windows.Forms.ToolBarButton toolExport;
		private System.Windows.Forms.ToolBarButton toolBarSeparator;
		private System.Windows.Forms.ToolBarButton btnZoomIn;
		private System.Windows.Forms.ToolBarButton zoomOut;
        private System.Windows.Forms.ToolBarButton btnSelectXSLFile;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Button btnUse;
		private System.Windows.Forms.ListView listTemplates;
		private System.Windows.Forms.ColumnHeader name;
		private System.Windows.Forms.ColumnHeader key;
		private DataDynamics.ActiveReports.Design.Designer ardMain;
		private System.Windows.Forms.ToolBarButton tbbCenterHoriz;
		private System.Windows.Forms.ToolBarButton tbbBringToFront;
		private System.Windows.Forms.ToolBarButton tbbLine7;
		private System.Windows.Forms.ToolBarButton tbbMakeHorizSpaceEqual;
		private System.Windows.Forms.ToolBarButton tbbLine2;
		private System.Windows.Forms.ToolBarButton tbbAlignRights;
		private System.Windows.Forms.ToolBarButton tbbAlignLefts;
		private System.Windows.Forms.ToolBarButton tbbLine1;
		private System.Windows.Forms.ToolBarButton tbbAlignCenters;
		private System.Windows.Forms.ToolBarButton tbbAlignTops;
		private System.Windows.Forms.ToolBarButton tbbMakeSameHeight;
		private System.Windows.Forms.ToolBarButton tbbSizeToGrid;
		private System.Windows.Forms.ToolBarButton tbbLine4;
		private System.Windows.Forms.ToolBarButton tbbMakeSameSize;
		private System.Windows.Forms.ToolBarButton tbbAlignBottoms;
        private System.Windows.Forms.ToolBarButton tbbAlignMiddles;
		private System.Windows.Forms.ToolBarButton tbbMakeSameWidth;
		private System.Windows.Forms.ToolBarButton tbbLine3;
		private System.Windows.Forms.ToolBarButton tbbAlignToGrid;
		private System.Windows.Forms.ToolBarButton toolBarButton21;
		private System.Windows.Forms.ToolBarButton toolBarButton20;
		private System.Windows.Forms.ToolBarButton toolBarButton23;
		private System.Windows.Forms.ToolBarButton toolBarButton22;
		private System.Windows.Forms.ToolBarButton toolBarButton19;
		private System.Windows.Forms.ToolBarButton toolBarButton24;
		private System.Windows.Forms.ToolBarButton toolBarButton30;
		private System.Windows.Forms.ToolBarButton toolBarButton29;
		private System.Windows.Forms.ToolBarButton toolBarButton32;
		private System.Windows.Forms.ToolBarButton toolBarButton31;
		private System.Windows.Forms.ToolBarButton toolBarButton26;
		private System.Windows.Forms.ToolBarButton toolBarButton25;
		private System.Windows.Forms.ToolBarButton toolBarButton28;
		private System.Windows.Forms.ToolBarButton toolBarButton27;
		private System.Windows.Forms.MenuItem mnuSaveLayout;
		private System.Windows.Forms.MenuItem mnuPageSetup;
		private System.Windows.Forms.MenuItem mnuSep2;
		private System.Windows.Forms.MenuItem mnuSep3;
		private System.Windows.Forms.MenuItem menuUnitsOfTemplate;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem mnuReportContent;
		private System.Windows.Forms.ToolBar tlbReport;
		private System.Windows.Forms.ToolBarButton tbbLine8;
		private System.Windows.Forms.ToolBarButton tbbViewGrid;
		private System.Windows.Forms.ToolBarButton tbbLine9;
		private System.Windows.Forms.ToolBarButton tbbBold;
		private System.Windows.Forms.ToolBarButton tbbItalic;
		private System.Windows.Forms.ToolBarButton tbbUnderline;
		private System.Windows.Forms.ToolBarButton tbbLine10;
		private System.Windows.Forms.ToolBarButton tbbAlignLeft;
		private System.Windows.Forms.ToolBarButton tbbCenter;
		private System.Windows.Forms.ToolBarButton tbbAlignRight;
		private System.Windows.Forms.ToolBarButton tbbJustify;
		private System.Windows.Forms.ToolBarButton tbbLine11;
		private System.Windows.Forms.ToolBarButton tbbBullets;
		private System.Windows.Forms.ToolBarButton tbbDecreaseIndent;
		private System.Windows.Forms.ToolBarButton tbbIncreaseIndent;
		private System.Windows.Forms.ImageList imgReport;
		private System.Windows.Forms.MenuItem mnuFile;
        private System.Windows.Forms.MenuItem mnuCopyTemplate;
		private System.Windows.Forms.MenuItem mnuExit;
		private System.Windows.Forms.MainMenu mnuMain;
		private System.Windows.Forms.ToolBarButton toolBarButton33;
		private System.Windows.Forms.ToolBar tlbLayout;
		private System.Windows.Forms.ToolBarButton toolBarButton39;
		private System.Windows.Forms.ToolBarButton toolBarButton38;
		private System.Windows.Forms.ToolBarButton toolBarButton41;
		private System.Windows.Forms.ToolBarButton toolBarButton40;
		private System.Windows.Forms.ToolBarButton toolBarButton35;
		private System.Windows.Forms.ToolBarButton toolBarButton34;
		private System.Windows.Forms.ToolBarButton toolBarButton37;
		private System.Windows.Forms.ToolBarButton toolBarButton36;
		private System.Windows.Forms.ToolBarButton toolBarButton47;
		private System.Windows.Forms.ToolBarButton toolBarButton46;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.ToolBarButton toolBarButton48;
		private System.Windows.Forms.ToolBarButton toolBarButton43;
		private System.Windows.Forms.ToolBarButton toolBarButton42;
		private System.Windows.Forms.ToolBarButton toolBarButton45;
		private System.Windows.Forms.ToolBarButton toolBarButton44;
		private System.Windows.Forms.ToolBarButton deleteTemplate;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.MenuItem menuItem3;
		private System.Windows.Forms.MenuItem menuImportTemplates;
		private System.Windows.Forms.MenuItem menuExportTemplates;
		private System.Windows.Forms.ContextMenuStrip treeMenuStrip;
		private System.Windows.Forms.ToolStripMenuItem copyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem renameToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripMenuItem templateUnitsToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolStripMenuItem pageSetupToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripMenuItem reportContentsToolStripMenuItem;

        private frmDstvControl frmDstvControl;
	}
}
