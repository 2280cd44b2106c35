/*
 * Runs the template editor window. A tree holds report templates from up to three storage
 * locations. Beside it sits either the ActiveReports designer, a list of child entries, or a DSTV
 * control, depending on the selected node. Selecting a node goes through ReportList_BeforeSelect,
 * which offers to save the outgoing template, loads the new one into m_BomTemplate and enables
 * commands to match. Designer selection changes set the layout toolbar mode, the property grid and
 * the context menu. Edits feed the TemplateIsDirty flag, which save, copy, rename, import and
 * close consult before writing through BomDbAccess.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;

using System.Drawing;
using System.Collections.Generic;

using System.Windows.Forms;

using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.DataSources;
using DataDynamics.ActiveReports.Design;

namespace TorviTo
{
	using System.Data;
	using System.Globalization;

	/// <summary>
	/// Summary description for frmDesignerForm.
	/// </summary>
	public partial class frmDesignerForm : Form
	{
        /// <summary>
        /// Template currently shown. It is replaced when another template node is selected or a
        /// copy is made, and most handlers read it, so it must be non-null from construction on.
        /// </summary>
        private BomTemplate m_BomTemplate;
        /// <summary>
        /// Local modified flag. For report templates the setter keeps it in step with the
        /// designer's own flag. For DSTV templates it is overwritten from the DSTV control on every
        /// read.
        /// </summary>
        private bool m_bTemplateIsDirty;

        /// <summary>
        /// Combined modified state. Reading returns true if the designer report is dirty, otherwise
        /// the local flag. For a DSTV template the local flag is first replaced by the DSTV
        /// control's flag, so a value set here gives way to the control's flag on the next read.
        /// </summary>
        public bool TemplateIsDirty
        {
            get
            {
                if (m_BomTemplate.IsDstvTemplate)
                {
                    m_bTemplateIsDirty = frmDstvControl.TemplateIsDirty;
                }

                if (ardMain.Report.IsDirty)
                {
                    return true;
                }
                
                return m_bTemplateIsDirty;
            }
            set
            {
                m_bTemplateIsDirty = value;
                // Only report templates push the value into the designer, and only when it
                // differs. DSTV templates keep their state in frmDstvControl, whose flag
                // writeTemplateToDatabase and ReportList_BeforeSelect clear directly.
                if (!m_BomTemplate.IsDstvTemplate && m_bTemplateIsDirty != ardMain.Report.IsDirty)
                {
                    ardMain.Report.IsDirty = m_bTemplateIsDirty;
                }
            }
        }

        /// <summary>
        /// Read by ardMain_LayoutChanging. It is set to false when a report fails to load, so the
        /// emptied designer refuses layout changes until another template loads cleanly.
        /// </summary>
        private bool m_AllowChangesInDesigner;

        /// <summary>
        /// Result of the Use button: the template key times 16 plus the location number. It stays
        /// -1 until Use is clicked.
        /// </summary>
        private int m_nKeyToUse;
        public  int KeyToUse
		{ 
			get { return m_nKeyToUse; } 
		}

        /// <summary>
        /// Caption built by UpdateMainWindowName and reused as the title of the save prompt. It is
        /// null before the first tree selection.
        /// </summary>
        private string m_strWindowName;
        /// <summary>
        /// Header text of the key column, captured in the constructor before LocalizeGui replaces
        /// it. ReportList_BeforeSelect uses it when it re-adds that column for a type node.
        /// </summary>
        private string m_strKeyName;
        /// <summary>
        /// Last import file path. It is seeded from settings and written back to settings only by
        /// btnOk_Click.
        /// </summary>
        private string m_strPathImport;

        /// <summary>
        /// Context menu handed to the designer. ardMain_Load creates it with the four items below,
        /// and selChangeMenuItems refills it on every selection change, so the designer's Load must
        /// come before its first selection event.
        /// </summary>
        private ContextMenu m_ContextMenu;
        private MenuItem m_MenuContent;
        private MenuItem m_MenuBorders;
        private MenuItem m_MenuSorting;
        private MenuItem m_MenuInsertGroup;

        /// <summary>
        /// Needs a non-null template, because the final TemplateIsDirty assignment reads its
        /// IsDstvTemplate. The key column text is read before LocalizeGui rewrites the column
        /// headers, so m_strKeyName keeps the resource text.
        /// </summary>
        public frmDesignerForm(BomTemplate tTemplate)
		{
			InitializeComponent();
			Icon=Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath);
			
			m_BomTemplate            = tTemplate;

			m_nKeyToUse              = -1;
            m_strKeyName             = listTemplates.Columns[1].Text;
			m_AllowChangesInDesigner = true;
            // Designer rulers and measurements are shown in centimetres.
            ardMain.DesignUnits      = MeasurementUnits.Cm;

            // Starting folder or file for the import dialog, kept between sessions through
            // application settings.
            m_strPathImport = TorviTo.Properties.Settings.Default.PathImport;

			LocalizeGui();
			// Clears the local flag and, for report templates, the designer's own flag, so the
			// form opens unmodified.
			TemplateIsDirty = false;
		}

		/// <summary>
		/// Every change of the designer selection refreshes the report toolbar, layout toolbar,
		/// property grid and context menu, in that order.
		/// </summary>
		private void ardMain_SelectionChanged()
		{
			selChangeReportToolbar();
			selChangeLayoutToolbar();
			selChangePropGrid();
            selChangeMenuItems();
		}

		#region Selections
        /// <summary>
        /// Rebuilds the designer context menu from scratch. It stays empty for zero or several
        /// selected items and for read-only templates, since every menu flag is tied to the
        /// template being writable.
        /// </summary>
        private void selChangeMenuItems()
        {
            m_ContextMenu.MenuItems.Clear();
            if (ardMain.Selection.Count != 1) { return; }

            bool mnuEditable = false;
            bool mnuBorder = false;
            bool mnuSorting = false;
            bool mnuInsertGroup = false;

            // Only the direct base type is compared. An object whose class reaches Section or
            // ARControl through another class matches neither branch and gets no items.
            string baseType = ardMain.Selection[0].GetType().BaseType.FullName;
            string type = ardMain.Selection[0].GetType().FullName;

            if (baseType == "DataDynamics.ActiveReports.Section")
            {
                string sectionName = ((Section)ardMain.Selection[0]).Name;
                // The Detail section and sections whose name starts with "GroupHead" offer Sorting
                // and Insert Group. Other sections, such as page headers, offer nothing.
                if ("Detail" == sectionName || sectionName.StartsWith("GroupHead")) 
                {
                    mnuSorting = !m_BomTemplate.IsReadOnly;
                    mnuInsertGroup = !m_BomTemplate.IsReadOnly;
                }
            }
            else if (baseType == "DataDynamics.ActiveReports.ARControl")
            {
                // Every control offers Borders, while Content is limited to the exact TextBox and
                // Picture types.
                mnuBorder = !m_BomTemplate.IsReadOnly;
                if ("DataDynamics.ActiveReports.TextBox" == type || "DataDynamics.ActiveReports.Picture" == type)
                {
                    mnuEditable = !m_BomTemplate.IsReadOnly;
                }
            }
            if (mnuEditable) { m_ContextMenu.MenuItems.Add(m_MenuContent); }
            if (mnuBorder) { m_ContextMenu.MenuItems.Add(m_MenuBorders); }
            if (mnuSorting) { m_ContextMenu.MenuItems.Add(m_MenuSorting); }
            if (mnuInsertGroup) { m_ContextMenu.MenuItems.Add(m_MenuInsertGroup); }
            // Assigned even when empty. ardMain_ContextMenuOpen assigns it again before the menu
            // opens.
            ardMain.ContextMenu = m_ContextMenu;

        }

        private int getImbricationDepthOfCurrentGroup()
        {
            int result = 0;
            string nameControl = Convert.ToString(ardMain.Selection[0].GetType(), CultureInfo.CurrentCulture);
            if (nameControl.IndexOf("GroupHeader") == -1) { return -1; }

            GroupHeader currGroup = (GroupHeader)ardMain.Selection[0];
            foreach (Section currSection in this.ardMain.Report.Sections)
            {
                if (currSection.Type == SectionType.GroupHeader) { ++result; }
                if (currSection == currGroup) { return result; }
            }
            return -1;
        }


        private void selChangeReportToolbar()
        {
            ArrayList aryFontName = new ArrayList();
            ArrayList aryFontSize = new ArrayList();
            ArrayList aryClassName = new ArrayList();
            string strFontName;
            string strFontSize;
            string strClassName;

            for (int i = 0; i < ardMain.Selection.Count; i++)
            {
                string nameControl = Convert.ToString(ardMain.Selection[i].GetType(), CultureInfo.CurrentCulture);
                if (nameControl.IndexOf("TextBox") > 0 || nameControl.IndexOf("CheckBox") > 0 || nameControl.IndexOf("Label") > 0)
                {
                    switch (nameControl)
                    {
                        case "DataDynamics.ActiveReports.TextBox":
                            strFontName = ((DataDynamics.ActiveReports.TextBox)(ardMain.Selection[i])).Font.Name.ToString(CultureInfo.CurrentCulture);
                            strFontSize = ((DataDynamics.ActiveReports.TextBox)(ardMain.Selection[i])).Font.Size.ToString(CultureInfo.CurrentCulture);
                            strClassName = ((DataDynamics.ActiveReports.TextBox)(ardMain.Selection[i])).ClassName.ToString(CultureInfo.CurrentCulture);

                            if (!aryFontName.Contains(strFontName)) { aryFontName.Add(strFontName); }
                            if (!aryFontSize.Contains(strFontSize)) { aryFontSize.Add(strFontSize); }
                            if (!aryClassName.Contains(strClassName)) { aryClassName.Add(strClassName); }
                            break;
                        case "DataDynamics.ActiveReports.Label":
                            strFontName = ((DataDynamics.ActiveReports.Label)(ardMain.Selection[i])).Font.Name.ToString(CultureInfo.CurrentCulture);
                            strFontSize = ((DataDynamics.ActiveReports.Label)(ardMain.Selection[i])).Font.Size.ToString(CultureInfo.CurrentCulture);
                            strClassName = ((DataDynamics.ActiveReports.Label)(ardMain.Selection[i])).ClassName.ToString(CultureInfo.CurrentCulture);

                            if (!aryFontName.Contains(strFontName)) { aryFontName.Add(strFontName); }
                            if (!aryFontSize.Contains(strFontSize)) { aryFontSize.Add(strFontSize); }
                            if (!aryClassName.Contains(strClassName)) { aryClassName.Add(strClassName); }
                            break;
                        case "DataDynamics.ActiveReports.CheckBox":
                            strFontName = ((DataDynamics.ActiveReports.CheckBox)(ardMain.Selection[i])).Font.Name.ToString(CultureInfo.CurrentCulture);
                            strFontSize = ((DataDynamics.ActiveReports.CheckBox)(ardMain.Selection[i])).Font.Size.ToString(CultureInfo.CurrentCulture);
                            strClassName = ((DataDynamics.ActiveReports.CheckBox)(ardMain.Selection[i])).ClassName.ToString(CultureInfo.CurrentCulture);

                            if (!aryFontName.Contains(strFontName)) { aryFontName.Add(strFontName); }
                            if (!aryFontSize.Contains(strFontSize)) { aryFontSize.Add(strFontSize); }
                            if (!aryClassName.Contains(strClassName)) { aryClassName.Add(strClassName); }

                            break;
                    }
                }
            }
        }

		/// <summary>
		/// Maps the selection size to a ToolbarMode: 0 gives NoControls, 2 gives TwoControls, and 3
		/// or more gives MultiControls. One item gives SingleControl only when its base type is
		/// neither Section nor Object. A single selected section matches no branch and leaves the
		/// previous mode in place.
		/// </summary>
		private void selChangeLayoutToolbar()
		{
			int  selectionCount = ardMain.Selection.Count;

			if (selectionCount == 0)
			{
				setModes(ToolbarMode.NoControls);
				return;
			}
            if (1 == selectionCount && 
                ardMain.Selection[0].GetType().BaseType.ToString() != "DataDynamics.ActiveReports.Section" &&
                ardMain.Selection[0].GetType().BaseType.ToString() != "System.Object")
            {
                setModes(ToolbarMode.SingleControl);
                return;
            }
            if (2 == selectionCount)
            {
                setModes(ToolbarMode.TwoControls);
                return;
            }
            if (selectionCount > 2)
            {
                setModes(ToolbarMode.MultiControls);
                return;
            }
		}		//selChangeLayoutToolbar

		/// <summary>
		/// Hands every selected object to the property grid as an array, so several selected items
		/// show their shared properties. An empty selection yields an empty array.
		/// </summary>
		private void selChangePropGrid()
		{
            int  selCount = ardMain.Selection.Count;
            object[] selArrayOfObjects = new object[selCount];

            for (int i = 0; i < ardMain.Selection.Count; i++)
            {
                selArrayOfObjects.SetValue(ardMain.Selection[i], i);
            }

            pgMain.SelectedObjects = selArrayOfObjects;
        }
		
		#endregion Selections

		#region Events
		
        #region Menu
		/// <summary>
		/// The button tag decides the designer tool. "Pointer" clears the toolbox item and
		/// "Content" is ignored. Any other tag is handed to the designer as the name of the control
		/// to place next.
		/// </summary>
		private void tlbARToolbox_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			if (e.Button.Tag.ToString() != "Pointer")
			{
				if (e.Button.Tag.ToString() == "Content")
				{
					return;
				}
				
				ardMain.ToolBoxItem =  e.Button.Tag.ToString();
			}
			else
			{
				ardMain.ToolBoxItem =  null;
			}
		}

		/// <summary>
		/// Report toolbar clicks are dispatched on the button's tag string.
		/// </summary>
		private void tlbReport_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
            executeReportAction(e.Button.Tag.ToString());
		}
        
        /// <summary>
        /// Runs the designer action matching the tag and marks the template modified for formatting
        /// actions. EditScript and ViewGrid leave the flag alone, and unknown tags do nothing.
        /// </summary>
        private void executeReportAction(string action)
        {
            switch (action)
			{
				case "Bold":
					ardMain.ExecuteAction(DesignerAction.ReportControlBold);
					TemplateIsDirty = true;
					break;
				case "Italic":
					ardMain.ExecuteAction(DesignerAction.ReportControlItalic);
					TemplateIsDirty = true;
					break;
				case "Underline":
					ardMain.ExecuteAction(DesignerAction.ReportControlUnderline);
					TemplateIsDirty = true;
					break;
				case "Bullets":
					ardMain.ExecuteAction(DesignerAction.ReportControlBullets);
					TemplateIsDirty = true;
					break;
				case "IncreaseIndent":
					ardMain.ExecuteAction(DesignerAction.ReportControlIncreaseIndent);
					TemplateIsDirty = true;
					break;
				case "DecreaseIndent":
					ardMain.ExecuteAction(DesignerAction.ReportControlDecreaseIndent);
					TemplateIsDirty = true;
					break;
				case "EditScript":
					ardMain.ExecuteAction(DesignerAction.ReportEditorScript);
					break;
				case "ReorderGroups":
					ardMain.ExecuteAction(DesignerAction.ReorderGroups);
					TemplateIsDirty = true;
					break;
				case "ViewGrid":
					ardMain.ExecuteAction(DesignerAction.ReportViewGrid);
					break;
				// The four alignment buttons act as a radio group: AlignLeft ends up pushed and
				// the other three are released.
				case "AlignLeft":
					ardMain.ExecuteAction(DesignerAction.ReportControlAlignLeft);
					if (!tbbAlignLeft.Pushed)
					{ 
						tbbAlignLeft.Pushed = true;
					}

					tbbCenter.Pushed     = false;
					tbbAlignRight.Pushed = false;
					tbbJustify.Pushed    = false;
					TemplateIsDirty = true;
					break;
				case "Center":
					ardMain.ExecuteAction(DesignerAction.ReportControlAlignCenter);
					// Left alignment is shown pushed whenever Center is not, so releasing Center
					// falls back to left. Right and Justify below follow the same rule.
					tbbAlignLeft.Pushed  = !tbbCenter.Pushed;
					tbbAlignRight.Pushed = false;
					tbbJustify.Pushed    = false;
					TemplateIsDirty = true;
					break;
				case "AlignRight":
					ardMain.ExecuteAction(DesignerAction.ReportControlAlignRight);
					tbbAlignLeft.Pushed = !tbbAlignRight.Pushed;
					tbbCenter.Pushed    = false;
					tbbJustify.Pushed   = false;
					TemplateIsDirty = true;
					break;
				case "Justify":
					ardMain.ExecuteAction(DesignerAction.ReportControlAlignJustify);
					tbbAlignLeft.Pushed =  !tbbJustify.Pushed;
					tbbCenter.Pushed    = false;
					tbbAlignRight.Pushed= false;
					TemplateIsDirty = true;
					break;
			}

        } // executeReportAction

        /// <summary>
        /// Brings every tagged report toolbar button in line with the designer's view of which
        /// actions are available and which are currently on. Separators without a tag are skipped.
        /// </summary>
        private void ardMain_StatusChanged(object sender, System.EventArgs e)
		{
			for (int i = 0; i < tlbReport.Buttons.Count; i++)
			{
				ToolBarButton b = (ToolBarButton)tlbReport.Buttons[i];
				
				if (b.Tag != null)
				{
					setStatus(b.Tag.ToString(),  b);
				}
			}
		}

        /// <summary>
        /// Enabled and Pushed both come from the designer, replacing any pushed state
        /// executeReportAction set by hand whenever StatusChanged is raised.
        /// </summary>
        private void setStatus(string action, ToolBarButton toolButton)
		{
			DesignerAction iAction = getActionFromString(action);
			toolButton.Enabled     = ardMain.QueryActionEnabled(iAction);
			toolButton.Pushed      = ardMain.QueryActionChecked(iAction);
		}

        /// <summary>
        /// Holds the value getActionFromString returns. It is a field, not a local variable.
        /// </summary>
        DesignerAction result;
        /// <summary>
        /// Maps a tag string to the designer action of the same meaning, covering the same tags
        /// that executeReportAction handles.
        /// </summary>
        private DesignerAction getActionFromString(string action)
        {
            switch (action)
            {

                case "Bold":
                    result = DesignerAction.ReportControlBold;
                    break;
                case "Italic":
                    result = DesignerAction.ReportControlItalic;
                    break;
                case "Underline":
                    result = DesignerAction.ReportControlUnderline;
                    break;
                case "Bullets":
                    result = DesignerAction.ReportControlBullets;
                    break;
                case "IncreaseIndent":
                    result = DesignerAction.ReportControlIncreaseIndent;
                    break;
                case "DecreaseIndent":
                    result = DesignerAction.ReportControlDecreaseIndent;
                    break;
                case "EditScript":
                    result = DesignerAction.ReportEditorScript;
                    break;
                case "ReorderGroups":
                    result = DesignerAction.ReorderGroups;
                    break;
                case "ViewGrid":
                    result = DesignerAction.ReportViewGrid;
                    break;
                case "AlignLeft":
                    result = DesignerAction.ReportControlAlignLeft;
                    break;
                case "Center":
                    result = DesignerAction.ReportControlAlignCenter;
                    break;
                case "AlignRight":
                    result = DesignerAction.ReportControlAlignRight;
                    break;
                case "Justify":
                    result = DesignerAction.ReportControlAlignJustify;
                    break;
                default:
                    break;
            }
			return result;
		} // getActionFromString

        /// <summary>
        /// Starts with all layout buttons disabled, then builds the tree, and only then focuses the
        /// designer. FillReportList selects the node of the template passed to the constructor,
        /// which loads it through ReportList_BeforeSelect.
        /// </summary>
        private void frmDesignerForm_Load(object sender, System.EventArgs e)
		{
			setModes(ToolbarMode.NoControls);
			FillReportList();
			ardMain.Focus();
		}

		/// <summary>
		/// Enables layout buttons according to how many items are selected. Layout is suspended so
		/// the many Enabled changes are applied together at the end.
		/// </summary>
		private void setModes(ToolbarMode tbModes)
		{
			this.SuspendLayout();

			switch (tbModes)
			{
				// Three or more controls: everything except single-field Content is on, including
				// the make-equal, increase and decrease spacing commands that TwoControls turns
				// off.
				case ToolbarMode.MultiControls:
					fieldContent.Enabled           = false;
					tbbAlignBottoms.Enabled        = true;
					tbbAlignCenters.Enabled        = true;
					tbbAlignLefts.Enabled          = true;
					tbbAlignMiddles.Enabled        = true;
					tbbAlignRights.Enabled         = true;
					tbbAlignToGrid.Enabled         = true;
					tbbAlignTops.Enabled           = true;
					tbbBringToFront.Enabled        = true;
					tbbCenterHoriz.Enabled         = true;
					tbbDecreaseHorizSpace.Enabled  = true;
					tbbDecreaseVertSpace.Enabled   = true;
					tbbIncreaseHorizSpace.Enabled  = true;
					tbbIncreaseVertSpace.Enabled   = true;
					tbbMakeHorizSpaceEqual.Enabled = true;
					tbbMakeSameHeight.Enabled      = true;
					tbbMakeSameSize.Enabled        = true;
					tbbMakeSameWidth.Enabled       = true;
					tbbMakeVertSpaceEqual.Enabled  = true;
					tbbRemoveHorizSpace.Enabled    = true;
					tbbRemoveVertSpace.Enabled     = true;
					tbbSendToBack.Enabled          = true;
					tbbSizeToGrid.Enabled          = true;
					break;
				// Two controls: alignment, sizing and remove-spacing stay on, but the make-equal,
				// increase and decrease spacing commands are off.
				case ToolbarMode.TwoControls:
					fieldContent.Enabled           = false;
					tbbAlignBottoms.Enabled        = true;
					tbbAlignCenters.Enabled        = true;
					tbbAlignLefts.Enabled          = true;
					tbbAlignMiddles.Enabled        = true;
					tbbAlignRights.Enabled         = true;
					tbbAlignToGrid.Enabled         = true;
					tbbAlignTops.Enabled           = true;
					tbbBringToFront.Enabled        = true;
					tbbCenterHoriz.Enabled         = true;
					tbbDecreaseHorizSpace.Enabled  = false;
					tbbDecreaseVertSpace.Enabled   = false;
					tbbIncreaseHorizSpace.Enabled  = false;
					tbbIncreaseVertSpace.Enabled   = false;
					tbbMakeHorizSpaceEqual.Enabled = false;
					tbbMakeSameHeight.Enabled      = true;
					tbbMakeSameSize.Enabled        = true;
					tbbMakeSameWidth.Enabled       = true;
					tbbMakeVertSpaceEqual.Enabled  = false;
					tbbRemoveHorizSpace.Enabled    = true;
					tbbRemoveVertSpace.Enabled     = true;
					tbbSendToBack.Enabled          = true;
					tbbSizeToGrid.Enabled          = true;
					break;
				// One control: only Content, AlignToGrid, SizeToGrid, CenterHoriz and the two
				// z-order buttons are on. Every alignment or spacing between controls is off.
				case ToolbarMode.SingleControl:
					fieldContent.Enabled           = true;
					tbbAlignBottoms.Enabled        = false;
					tbbAlignCenters.Enabled        = false;
					tbbAlignLefts.Enabled          = false;
					tbbAlignMiddles.Enabled        = false;
					tbbAlignRights.Enabled         = false;
					tbbAlignToGrid.Enabled         = true;
					tbbAlignTops.Enabled           = false;
					tbbBringToFront.Enabled        = true;
					tbbCenterHoriz.Enabled         = true;
					tbbDecreaseHorizSpace.Enabled  = false;
					tbbDecreaseVertSpace.Enabled   = false;
					tbbIncreaseHorizSpace.Enabled  = false;
					tbbIncreaseVertSpace.Enabled   = false;
					tbbMakeHorizSpaceEqual.Enabled = false;
					tbbMakeSameHeight.Enabled      = false;
					tbbMakeSameSize.Enabled        = false;
					tbbMakeSameWidth.Enabled       = false;
					tbbMakeVertSpaceEqual.Enabled  = false;
					tbbRemoveHorizSpace.Enabled    = false;
					tbbRemoveVertSpace.Enabled     = false;
					tbbSendToBack.Enabled          = true;
					tbbSizeToGrid.Enabled          = true;
					break;
				// Nothing selected, including right after the form loads: every layout button is
				// off.
				case ToolbarMode.NoControls:
					fieldContent.Enabled           = false;
					tbbAlignBottoms.Enabled        = false;
					tbbAlignCenters.Enabled        = false;
					tbbAlignLefts.Enabled          = false;
					tbbAlignMiddles.Enabled        = false;
					tbbAlignRights.Enabled         = false;
					tbbAlignToGrid.Enabled         = false;
					tbbAlignTops.Enabled           = false;
					tbbBringToFront.Enabled        = false;
					tbbCenterHoriz.Enabled         = false;
					tbbDecreaseHorizSpace.Enabled  = false;
					tbbDecreaseVertSpace.Enabled   = false;
					tbbIncreaseHorizSpace.Enabled  = false;
					tbbIncreaseVertSpace.Enabled   = false;
					tbbMakeHorizSpaceEqual.Enabled = false;
					tbbMakeSameHeight.Enabled      = false;
					tbbMakeSameSize.Enabled        = false;
					tbbMakeSameWidth.Enabled       = false;
					tbbMakeVertSpaceEqual.Enabled  = false;
					tbbRemoveHorizSpace.Enabled    = false;
					tbbRemoveVertSpace.Enabled     = false;
					tbbSendToBack.Enabled          = false;
					tbbSizeToGrid.Enabled          = false;
					break;
			}
			this.ResumeLayout();
		}

        /// <summary>
        /// Selection categories used by setModes to choose which layout buttons are enabled.
        /// </summary>
        protected enum ToolbarMode
        {
            SingleControl,
            TwoControls,
            MultiControls,
            NoControls
        }



        #endregion Menu

        #region Localize GUI
        /// <summary>
        /// Replaces visible captions and tooltips with prompts fetched by number from BomDbAccess.
        /// Several toolbar tooltips and menu captions share a prompt number, so one prompt text
        /// sets both.
        /// </summary>
        private void LocalizeGui()
		{
            this.Text            = BomDbAccess.getPrompt(27007, "TemplateEditor");

            // Runs after the constructor has already copied the original key column text into
            // m_strKeyName.
            listTemplates.Columns[0].Text      = BomDbAccess.getPrompt(27130, "Name");
            listTemplates.Columns[1].Text      = BomDbAccess.getPrompt(27129, "Template Key");
            btnUse.Text = BomDbAccess.getPrompt(27023, "&Use");
            button1.Text = BomDbAccess.getPrompt(27024, "&Cancel");
            btnOk.Text = BomDbAccess.getPrompt(27122, "&OK");

            tbbViewGrid.ToolTipText                     = BomDbAccess.getPrompt(27025, "View Grid ?");
			tbbBold.ToolTipText                         = BomDbAccess.getPrompt(27026, "Bold");
			tbbItalic.ToolTipText                       = BomDbAccess.getPrompt(27027, "Italic");
			tbbUnderline.ToolTipText                    = BomDbAccess.getPrompt(27028, "Underline");

			tbbAlignLeft.ToolTipText                    = BomDbAccess.getPrompt(27029, "Align left");
			tbbCenter.ToolTipText                       = BomDbAccess.getPrompt(27030, "Center");
			tbbAlignRight.ToolTipText                   = BomDbAccess.getPrompt(27031, "Align right");
			tbbJustify.ToolTipText                      = BomDbAccess.getPrompt(27032, "Justify");
			tbbBullets.ToolTipText                      = BomDbAccess.getPrompt(27033, "Bullets");
			tbbDecreaseIndent.ToolTipText               = BomDbAccess.getPrompt(27034, "Decrease indent");
			tbbIncreaseIndent.ToolTipText               = BomDbAccess.getPrompt(27035, "Increase indent");
			tbbAlignToGrid.ToolTipText                  = BomDbAccess.getPrompt(27036, "Align to grid");
			tbbAlignLefts.ToolTipText                   = BomDbAccess.getPrompt(27037, "Align lefts");
			tbbAlignRights.ToolTipText                  = BomDbAccess.getPrompt(27038, "Align rights");
			tbbAlignCenters.ToolTipText                 = BomDbAccess.getPrompt(27039, "Align centers");
			tbbAlignTops.ToolTipText                    = BomDbAccess.getPrompt(27040, "Align tops");
			tbbAlignMiddles.ToolTipText                 = BomDbAccess.getPrompt(27041, "Align middles");
			tbbAlignBottoms.ToolTipText                 = BomDbAccess.getPrompt(27042, "Align bottoms");
			tbbMakeSameWidth.ToolTipText                = BomDbAccess.getPrompt(27043, "Make same width");
			tbbSizeToGrid.ToolTipText                   = BomDbAccess.getPrompt(27044, "Size to grid");
			tbbMakeSameHeight.ToolTipText               = BomDbAccess.getPrompt(27045, "Make same height");
			tbbMakeSameSize.ToolTipText                 = BomDbAccess.getPrompt(27046, "Make same size");
			tbbMakeHorizSpaceEqual.ToolTipText          = BomDbAccess.getPrompt(27047, "Make horizontal space equal");
			tbbIncreaseHorizSpace.ToolTipText           = BomDbAccess.getPrompt(27048, "Increase horizontal space");
			tbbDecreaseHorizSpace.ToolTipText           = BomDbAccess.getPrompt(27049, "Decrease horizontal space");
			tbbRemoveHorizSpace.ToolTipText             = BomDbAccess.getPrompt(27050, "Remove horizontal space");
			tbbMakeVertSpaceEqual.ToolTipText           = BomDbAccess.getPrompt(27051, "Make vertical space equal");
			tbbRemoveVertSpace.ToolTipText              = BomDbAccess.getPrompt(27052, "Remove vertical space");
			tbbIncreaseVertSpace.ToolTipText            = BomDbAccess.getPrompt(27053, "Increase vertical space");
			tbbDecreaseVertSpace.ToolTipText            = BomDbAccess.getPrompt(27054, "Decrease vertical space");
			tbbCenterHoriz.ToolTipText                  = BomDbAccess.getPrompt(27055, "Center horizontal");
			tbbBringToFront.ToolTipText                 = BomDbAccess.getPrompt(27057, "Bring to front");
			tbbSendToBack.ToolTipText                   = BomDbAccess.getPrompt(27058, "Send to back");
			fieldContent.ToolTipText                    = BomDbAccess.getPrompt(27059, "Field content");

			saveTemplate.ToolTipText                    = BomDbAccess.getPrompt(27060, "Save template");
			copyTemplate.ToolTipText                    = BomDbAccess.getPrompt(27061, "Copy template");
			templateUnits.ToolTipText                   = BomDbAccess.getPrompt(27062, "Units of template");
			pageSetup.ToolTipText                       = BomDbAccess.getPrompt(27063, "Page setup");
			reportContent.ToolTipText                   = BomDbAccess.getPrompt(27064, "Report contains..");
			toolImport.ToolTipText                      = BomDbAccess.getPrompt(27065, "Import templates");
			toolExport.ToolTipText                      = BomDbAccess.getPrompt(27066, "Export templates");
			btnZoomIn.ToolTipText                       = BomDbAccess.getPrompt(27067, "Zoom in");
			zoomOut.ToolTipText                         = BomDbAccess.getPrompt(27068, "Zoom out");
			deleteTemplate.ToolTipText                  = BomDbAccess.getPrompt(27121, "Delete template");
            btnSelectXSLFile.ToolTipText                = BomDbAccess.getPrompt(27138, "Select XSL-file");

            tbbPointer.ToolTipText                      = BomDbAccess.getPrompt(27069, "Pointer");
			tbbLabel.ToolTipText                        = BomDbAccess.getPrompt(27070, "Label");
			tbbTextBox.ToolTipText                      = BomDbAccess.getPrompt(27071, "Textbox");
			tbbCheckBox.ToolTipText                     = BomDbAccess.getPrompt(27072, "Checkbox");
			tbbPicture.ToolTipText                      = BomDbAccess.getPrompt(27073, "Picture");
			tbbShape.ToolTipText                        = BomDbAccess.getPrompt(27074, "Shape");
			tbbBarcode.ToolTipText                      = BomDbAccess.getPrompt(27075, "Barcode");

			mnuFile.Text                                = BomDbAccess.getPrompt(27114, "File");
			mnuSaveLayout.Text                          = BomDbAccess.getPrompt(27060, "Save Template");
            mnuCopyTemplate.Text                        = BomDbAccess.getPrompt(27061, "Copy Template");
			mnuPageSetup.Text                           = BomDbAccess.getPrompt(27063, "Page Setup");
			mnuExit.Text                                = BomDbAccess.getPrompt(27123, "Exit");
			menuItem1.Text                              = BomDbAccess.getPrompt(27116, "Edit");
			menuUnitsOfTemplate.Text                    = BomDbAccess.getPrompt(27062, "Units of Template");
			mnuReportContent.Text                       = BomDbAccess.getPrompt(27064, "Report Content");
			menuImportTemplates.Text                    = BomDbAccess.getPrompt(27065, "Import Template");
			menuExportTemplates.Text                    = BomDbAccess.getPrompt(27066, "Export Template");


			copyToolStripMenuItem.Text = BomDbAccess.getPrompt(27061, "Copy template");
			renameToolStripMenuItem.Text = BomDbAccess.getPrompt(27135, "Rename template");
			deleteToolStripMenuItem.Text = BomDbAccess.getPrompt(27121, "Delete template");
			templateUnitsToolStripMenuItem.Text = BomDbAccess.getPrompt(27062, "Units of template");
			pageSetupToolStripMenuItem.Text = BomDbAccess.getPrompt(27063, "Page setup");
			reportContentsToolStripMenuItem.Text = BomDbAccess.getPrompt(27064, "Report contains..");
        } // LocalizeGui
        #endregion


        #region Layout Toolbar Events

        /// <summary>
        /// Layout toolbar clicks are routed on the button tag to executeLayoutAction, which the
        /// template toolbar also uses.
        /// </summary>
        private void tlbLayout_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			string actionTool = e.Button.Tag.ToString();
			if (actionTool == null)
			{
				return;
			}

			executeLayoutAction(e.Button.Tag.ToString(), e);

        } // tlbLayout_ButtonClick

        /// <summary>
        /// Shared dispatcher for the layout and template-properties toolbars, keyed by button tag.
        /// The designer format and arrange actions here do not set TemplateIsDirty themselves. The
        /// template commands call helpers that manage the flag on their own. The e argument is not
        /// read.
        /// </summary>
        private void executeLayoutAction(string actionTool, ToolBarButtonClickEventArgs e)
        {
            switch (actionTool)
			{
				case "BringToFront":
					ardMain.ExecuteAction(DesignerAction.ArrangeBringToFront);
					break;
				case "SendToBack":
					ardMain.ExecuteAction(DesignerAction.ArrangeSendToBack);
					break;
				case "MakeSameHeight":
					ardMain.ExecuteAction(DesignerAction.FormatMakeSameHeight);
					break;
				case "MakeSameWidth":
					ardMain.ExecuteAction(DesignerAction.FormatMakeSameWidth);
					break;
				case "MakeSameSize":
					ardMain.ExecuteAction(DesignerAction.FormatMakeSameSize);
					break;
				case "AlignTops":
					ardMain.ExecuteAction(DesignerAction.FormatAlignTops);
					break;
				case "AlignBottoms":
					ardMain.ExecuteAction(DesignerAction.FormatAlignBottoms);
					break;
				case "AlignLefts":
					ardMain.ExecuteAction(DesignerAction.FormatAlignLefts);
					break;
				case "AlignRights":
					ardMain.ExecuteAction(DesignerAction.FormatAlignRights);
					break;
				case "AlignMiddles":
					ardMain.ExecuteAction(DesignerAction.FormatAlignMiddles);
					break;
				case "AlignCenters":
					ardMain.ExecuteAction(DesignerAction.FormatAlignCenters);
					break;
				case "SizeToGrid":
					ardMain.ExecuteAction(DesignerAction.FormatSizeToGrid);
					break;
				case "MakeHorizSpaceEqual":
					ardMain.ExecuteAction(DesignerAction.FormatMakeHorizontalSpacingEqual);
					break;
				case "IncreaseHorizSpace":
					ardMain.ExecuteAction(DesignerAction.FormatIncreaseHorizontalSpacing);
					break;
				case "DecreaseHorizSpace":
					ardMain.ExecuteAction(DesignerAction.FormatDecreaseHorizontalSpacing);
					break;
				case "MakeVertSpaceEqual":
					ardMain.ExecuteAction(DesignerAction.FormatMakeVerticalSpacingEqual);
					break;
				case "IncreaseVertSpace":
					ardMain.ExecuteAction(DesignerAction.FormatIncreaseVerticalSpacing);
					break;
				case "DecreaseVertSpace":
					ardMain.ExecuteAction(DesignerAction.FormatDecreaseVerticalSpacing);
					break;
				case "CenterHoriz":
					ardMain.ExecuteAction(DesignerAction.FormatCenterHorizontally);
					break;
				case "RemoveHorizSpace":
					ardMain.ExecuteAction(DesignerAction.FormatRemoveHorizontalSpacing);
					break;
				case "RemoveVertSpace":
					ardMain.ExecuteAction(DesignerAction.FormatRemoveVerticalSpacing);
					break;
                case "TemplateUnits":
                    editTemplateUnits();
					break;
				case "PageSetup":
                    editReportSettings();
					break;
				case "SaveTemplate":
                    writeTemplateToDatabase();
					break;
                case "CopyTemplate":
					copyTemplateToDatabase();
					break;
				case "DeleteTemplate":
                    deleteTemplateFromDatabase();
					break;
				case "ReportContent":
					editReportContent();
					break;
				case "ExportTemplates":
					exportTemplates();
					break;
				case "ImportTemplates":
					importTemplates();
					break;
				// Zoom moves in steps of 0.5 and never passes 8. At 7.5 zoom-in gives 8.0, and at
				// 8.0 it is refused because 8.5 exceeds 8.
				case "ZoomIn":
                    float currZoom = ardMain.Zoom;
                    if (currZoom + .5 > 8) { return; }
					ardMain.Zoom += .5f;
					break;
				case "ZoomOut":
                    float zoom = ardMain.Zoom;
                    // Zoom-out is refused if the result would drop below 0.9. At 1.5 it gives 1.0,
                    // but at 1.0 it is refused because 0.5 is below 0.9.
                    if (zoom - .5 < .9f) { return; }
                    ardMain.Zoom -= .5f;
					break;
				// Passes null sender and arguments. onFieldContent reads neither and works on the
				// first selected control.
				case "SingleFieldContent":
                    onFieldContent(null, null);
					break;
                case "SelectXSLFile":
                    onSelectXSLFile();
                    break;
			}
        }

        /// <summary>
        /// Opens the XSL file picker, editable only for writable templates. The template is marked
        /// modified only when OK is pressed and the chosen file name differs from the current one.
        /// </summary>
        private void onSelectXSLFile()
        {
            frmSelectXSLFile xslDlg = new frmSelectXSLFile(m_BomTemplate.XSLFileName, !m_BomTemplate.IsReadOnly);
            if (DialogResult.OK == xslDlg.ShowDialog())
            {
                if (xslDlg.XSLFileName != m_BomTemplate.XSLFileName)
                {
                    m_BomTemplate.setNewXSLFile(xslDlg.XSLFileName);
                    TemplateIsDirty = true;
                }
            }
        }

        /// <summary>
        /// Menu route to the same save that the toolbar's SaveTemplate tag triggers.
        /// </summary>
        private void mnuSaveLayout_Click(object sender, System.EventArgs e)
		{
			writeTemplateToDatabase();
		}

		private void mnuPageSetup_Click(object sender, System.EventArgs e)
		{
			editReportSettings();
		}

		/// <summary>
		/// Close goes through frmDesignerForm_FormClosing, which may prompt to save and can cancel
		/// the close.
		/// </summary>
		private void mnuExit_Click(object sender, System.EventArgs e)
		{
            Close();
		}
		#endregion


		#region ActiveReport Designer control

		/// <summary>
		/// Creates the context menu and its four items once, with localized captions and click
		/// handlers. selChangeMenuItems only adds and removes these same instances.
		/// </summary>
		private void ardMain_Load(object sender, EventArgs e)
		{
            m_ContextMenu = new ContextMenu();
			m_ContextMenu = new ContextMenu();
            string mnuText = BomDbAccess.getPrompt(27010, "Content");
            m_MenuContent = new MenuItem(mnuText, new EventHandler(onFieldContent));
            mnuText = BomDbAccess.getPrompt(27011, "Borders");
            m_MenuBorders = new MenuItem(mnuText, new EventHandler(onFieldBorders));
            mnuText = BomDbAccess.getPrompt(27012, "Sorting");
            m_MenuSorting = new MenuItem(mnuText, new EventHandler(onSorting));
            mnuText = BomDbAccess.getPrompt(27013, "Insert GroupHeader/Footer");
            m_MenuInsertGroup = new MenuItem(mnuText, new EventHandler(onAddGroupHeader));

		}

        /// <summary>
        /// Edits what the first selected control shows, and needs a control rather than a section
        /// to be selected. The context menu offers this only for TextBox and Picture, and the
        /// toolbar button is enabled only in SingleControl mode.
        /// </summary>
        private void onFieldContent(object sender, System.EventArgs e)
        {
            ARControl obj = (ARControl)ardMain.Selection[0];

            // Set true when the control lies in the report or page header or footer rather than in
            // a data section. The checks stop at the first match, and sections the report lacks
            // are skipped.
            bool bDetailCtrl = false;
            if (!bDetailCtrl && ardMain.Report.Sections["ReportHeader"] != null)
            {
                bDetailCtrl = ardMain.Report.Sections["ReportHeader"].Controls.Contains(obj);
            }
            if (!bDetailCtrl && ardMain.Report.Sections["ReportFooter"] != null)
            {
                bDetailCtrl = ardMain.Report.Sections["ReportFooter"].Controls.Contains(obj);
            }
            if (!bDetailCtrl && ardMain.Report.Sections["PageHeader"] != null)
            {
                bDetailCtrl = ardMain.Report.Sections["PageHeader"].Controls.Contains(obj);
            }
            if (!bDetailCtrl && ardMain.Report.Sections["PageFooter"] != null)
            {
                bDetailCtrl = ardMain.Report.Sections["PageFooter"].Controls.Contains(obj);
            }

            // The dialog works on a snapshot of the control and writes back only after OK.
            fieldContentStruct ctrlData = new fieldContentStruct(obj);
            frmFieldContent dlg = new frmFieldContent(bDetailCtrl, ctrlData, m_BomTemplate.IsReadOnly);

            if (DialogResult.OK == dlg.ShowDialog(this))
            {
                // DataField is set for every control type. Text, output format and summary
                // settings apply to text boxes only, with the dialog's stored values cast to the
                // designer's summary enums.
                obj.DataField = dlg.Field.m_DataField;
                if (ctrlData.m_bIsTextBox)
                {
                    ((DataDynamics.ActiveReports.TextBox)obj).Text = dlg.Field.m_Text;
                    ((DataDynamics.ActiveReports.TextBox)obj).DataField = dlg.Field.m_DataField;
                    ((DataDynamics.ActiveReports.TextBox)obj).OutputFormat = dlg.Field.m_OutputFormat;
                    ((DataDynamics.ActiveReports.TextBox)obj).SummaryType = (SummaryType)dlg.Field.m_SummaryType;
                    ((DataDynamics.ActiveReports.TextBox)obj).SummaryRunning = (SummaryRunning)dlg.Field.m_SummaryRunning;
                    ((DataDynamics.ActiveReports.TextBox)obj).SummaryFunc = (SummaryFunc)dlg.Field.m_SummaryFunc;
                }

                TemplateIsDirty = true;
                // Both views are refreshed so the grid and the design surface show the values
                // written directly to the control.
                pgMain.Refresh();
                ardMain.Refresh();
            }
        }

		/// <summary>
		/// Opens the designer's border dialog for a TextBox or Label. The border is turned into a
		/// string before and after, so the template is marked modified only if the dialog changed
		/// it.
		/// </summary>
		private void onFieldBorders(object sender, System.EventArgs e)
		{
			int cntElements		= ardMain.Selection.Count;
			string nameControl	= Convert.ToString(ardMain.Selection[0].GetType(), CultureInfo.CurrentCulture);
			// Testing IndexOf above zero works on the namespace-qualified type name, where the
			// class name never starts at position 0.
			if (nameControl.IndexOf("TextBox") > 0 || nameControl.IndexOf("Label") > 0)
			{
				string oldBorder = ((ARControl)ardMain.Selection[0]).Border.ToString();
				ardMain.ExecuteAction(DesignerAction.ReportFormatBorders);

				if (oldBorder != ((ARControl)ardMain.Selection[0]).Border.ToString())
				{
					TemplateIsDirty = true;
				}
			}
		}

        /// <summary>
        /// Asks the designer to insert a group header and footer pair for the selected section.
        /// </summary>
        private void onAddGroupHeader(object sender, System.EventArgs e)
        {
            ardMain.ExecuteAction(DesignerAction.ReportGroup);
        }
        private void onSorting(object sender, System.EventArgs e)
        {
            // The cast holds because the Sorting item is only added for Detail and GroupHead
            // sections. The dialog also receives the template's definition XML.
            Section currSection = (Section)ardMain.Selection[0];
            frmSorting sortingDlg = new frmSorting(currSection, m_BomTemplate.ReportDefinitionXml);
            DialogResult result = sortingDlg.ShowDialog();
            // OK from the sorting dialog marks the template modified.
            if (result == DialogResult.OK) { TemplateIsDirty = true; }
        }

        /// <summary>
        /// Any layout change the designer reports marks the template modified.
        /// </summary>
        private void ardMain_LayoutChanged(object sender, LayoutChangedArgs e)
		{
			TemplateIsDirty = true;
		}
		#endregion

		#region Import, Export, Create, Use
		/// <summary>
		/// Prompts with Yes, No and Cancel, and Cancel keeps the form open. The last template is
		/// recorded either way, as location number and key joined by a slash, for example "1/37".
		/// </summary>
		private void frmDesignerForm_FormClosing(object sender, FormClosingEventArgs e)
		{
            bool bDialogOK = SaveTemplateIfModified(MessageBoxButtons.YesNoCancel);
            if (!bDialogOK) { e.Cancel = true; }

            int dsn = (int)m_BomTemplate.Location;
            RegistryUtility.LastOpenTemplate = dsn.ToString() + "/" + m_BomTemplate.TemplateKey.ToString();
		}

        /// <summary>
        /// Returns false only when the user picks Cancel. Read-only or unmodified templates return
        /// true without asking, and with YesNo buttons the result is always true.
        /// </summary>
        private bool SaveTemplateIfModified(MessageBoxButtons buttons)
        {
            bool result = true;
            if (!m_BomTemplate.IsReadOnly && TemplateIsDirty)
            {
                string strPrompt;
                DialogResult dlgResult;

                strPrompt = BomDbAccess.getPrompt(27016, "Do you want to save template");

                // The prompt text is followed by the template's run name in quotes and a question
                // mark.
                strPrompt = strPrompt + " '" + m_BomTemplate.TemplateRunName + "' ?";
                dlgResult = MessageBox.Show(strPrompt, m_strWindowName, buttons, MessageBoxIcon.Question);
                switch (dlgResult)
                {
                    case DialogResult.Yes:
                        writeTemplateToDatabase();
                        result = true;
                        break;
                    case DialogResult.No:
                        result = true;
                        break;
                    case DialogResult.Cancel:
                        result = false;
                        break;
                }
            }
            return result;
        }

        /// <summary>
        /// Copies the current template under a new name into a location chosen in the dialog. It
        /// only acts when a template node (level 3) is selected.
        /// </summary>
        private void copyTemplateToDatabase()
		{
			if (ReportList.SelectedNode == null || ReportList.SelectedNode.Level != 3)
			{
				return;
			}
			
			// The dialog proposes "Copy of" plus the current run name and receives the current DSC
			// mode from BomDbAccess.
			frmCloneTemplate cloneDlg = new frmCloneTemplate("Copy of " + m_BomTemplate.TemplateRunName, BomDbAccess.DSCMode);
			DialogResult      copyDlg = cloneDlg.ShowDialog();

			if (copyDlg == DialogResult.OK)
			{
				// Saving first puts unsaved designer edits into ReportDefinitionXml, which is what
				// the copy writes.
				if (TemplateIsDirty)
				{
					writeTemplateToDatabase();
				}
				// Passing key -1 asks SaveTemplate for a new record. A returned -1 means nothing
				// was stored, and the form keeps the current template.
				int newKey = BomDbAccess.SaveTemplate(cloneDlg.getDestinationDSN(), m_BomTemplate.ReportDefinitionXml.InnerXml, m_BomTemplate.ReportTypeKey, cloneDlg.getTemplateName(), -1); 

				if (newKey != -1)
				{
					// The copy becomes the current template, and the rebuilt tree selects its
					// node.
					m_BomTemplate = new BomTemplate(newKey, cloneDlg.getDestinationDSN(), -1, m_BomTemplate.ModelDirectory, m_BomTemplate.ModelName);
					FillReportList();
				}
			}
		}

		/// <summary>
		/// Deletes the current template after confirmation, with No as the default button. It
		/// refuses for non-template nodes and for invalid or read-only templates.
		/// </summary>
		private bool deleteTemplateFromDatabase()
		{
			TreeNode selectedNode = ReportList.SelectedNode;
			if (selectedNode == null || selectedNode.Level != 3 || !m_BomTemplate.isValid || m_BomTemplate.IsReadOnly) 
			{ 
				return false; 
			}

			string strPrompt = BomDbAccess.getPrompt(27107, "Do you want to delete template");
			strPrompt        = strPrompt + " " + m_BomTemplate.TemplateKey.ToString() + " " + m_BomTemplate.TemplateRunName + " ?";

			DialogResult dlgDelete = MessageBox.Show(strPrompt, m_BomTemplate.TemplateRunName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);

			if (dlgDelete == DialogResult.No)
			{ 
				return false; 
			}

			int ikey         = -1;
			string strIndex = (string)selectedNode.Tag;
			int.TryParse(strIndex, out ikey);

			int nkey = m_BomTemplate.TemplateKey;
			// The key comes from m_BomTemplate, not from the node's tag. The tree changes only
			// when the database reports success, and selection moves to the parent type node
			// before the template node is removed.
			if (BomDbAccess.RemoveTemplateFromDatabase(m_BomTemplate.Location, nkey))
			{
				ReportList.SelectedNode = selectedNode.Parent;
				selectedNode.Remove();
			}
            return true;
		}

		/// <summary>
		/// Writes the current template back under its own key. It does nothing when the template is
		/// read-only or unmodified.
		/// </summary>
		private void writeTemplateToDatabase()
		{
			if (m_BomTemplate.IsReadOnly || !TemplateIsDirty)
			{
				return;
			}

			int newKey = -1;
            if (m_BomTemplate.IsDstvTemplate)
            {
                // DSTV templates store the DSTV template's XML as it stands.
                newKey = BomDbAccess.SaveTemplate(m_BomTemplate.Location, 
                                                  m_BomTemplate.m_DstvTemplate.XML, 
                                                  m_BomTemplate.ReportTypeKey, 
                                                  m_BomTemplate.TemplateRunName, 
                                                  m_BomTemplate.TemplateKey);
            }
            else
            {
                // Report templates: the designer serializes its layout into memory, which is
                // re-read as XML and extended before saving.
                MemoryStream newStream = new MemoryStream();
                ardMain.SaveReport(newStream);

                XmlDocument newDoc = new XmlDocument();
                // Parsing starts two bytes into the saved stream rather than at its start.
                newStream.Seek(2, SeekOrigin.Begin);
                newDoc.Load(newStream);
                // Appends a copy of the template's ReportType content to the document's last
                // child, so the stored definition carries its type data alongside the layout.
                XmlNode typeNode = newDoc.CreateNode(XmlNodeType.Element, "ReportType", "");
                typeNode.InnerXml = m_BomTemplate.ReportTypeNode.InnerXml;
                newDoc.LastChild.AppendChild(typeNode);

                // Empties the first DataSources element, so the designer's data source settings
                // are not stored.
                if (newDoc.SelectNodes("//DataSources").Count > 0)
                {
                    newDoc.SelectNodes("//DataSources").Item(0).RemoveAll();
                }

                // The NodesD list inside ReportType is rebuilt from scratch: one Key element per
                // non-empty DataField of each control in Detail sections, in section and control
                // order. Controls in headers and footers are not listed.
                XmlNode nodeD = newDoc.SelectSingleNode("//ReportType//NodesD");
                if (nodeD != null)
                {
                    nodeD.RemoveAll();
                    foreach (Section currSection in ardMain.Report.Sections)
                    {
                        if (currSection.Type == SectionType.Detail)
                        {
                            foreach (ARControl currField in currSection.Controls)
                            {
                                if (currField.DataField != null && currField.DataField.Length > 0)
                                {
                                    XmlNode nodeKey = newDoc.CreateNode(XmlNodeType.Element, "Key", "");
                                    nodeKey.InnerText = currField.DataField;
                                    nodeD.AppendChild(nodeKey);
                                }
                            }
                        }
                    }
                }

                // ReportDefinitionXml is updated before the database write, so the in-memory
                // template holds the new layout whether or not the save succeeds.
                m_BomTemplate.ReportDefinitionXml.InnerXml = newDoc.InnerXml;
                newKey = BomDbAccess.SaveTemplate(m_BomTemplate.Location, 
                                                  m_BomTemplate.ReportDefinitionXml.InnerXml, 
                                                  m_BomTemplate.ReportTypeKey, 
                                                  m_BomTemplate.TemplateRunName, 
                                                  m_BomTemplate.TemplateKey); 
                newStream.Close();
            }
			// Flags are cleared only after a successful save. For DSTV templates the control's own
			// flag is cleared too, because the getter would otherwise copy it back.
			if (-1 != newKey)
			{
				TemplateIsDirty = false;
                if (m_BomTemplate.IsDstvTemplate)
                {
                    frmDstvControl.TemplateIsDirty = false;
                }
			}
        }

        /// <summary>
        /// Runs before any tree node is selected. Levels are 0 location, 1 category, 2 report type,
        /// 3 template, and 4 or deeper DSTV parts. It decides whether to reload and loads the
        /// template into the designer or DSTV control. It then sets which commands are available
        /// and fills the list view for levels 0 to 2.
        /// </summary>
        private void ReportList_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            bool needRefresh = true;

            TreeNode currNode = e.Node;
            eReportLocation locationNode = getDsnForNode(ref currNode);
           
            if (ReportList.SelectedNode != null)
            {
                TreeNode selectedNode = ReportList.SelectedNode;
                eReportLocation locationSelectedNode = getDsnForNode(ref selectedNode);
                // Same location, both nodes at template level or deeper, and the same Name means
                // the same template. Every DSTV sub-node carries its template id as Name, so
                // moving between parts of one template does not reload it.
                if (locationSelectedNode == locationNode)
                {
                    if (selectedNode.Level >= 3 && currNode.Level >= 3 && currNode.Name == selectedNode.Name)
                    {
                        needRefresh = false;
                    }
                }
            }
            if (needRefresh && currNode.Level >= 3)
            {
                // Offers to save the outgoing template. YesNo allows no cancel, so the selection
                // always goes ahead.
                SaveTemplateIfModified(MessageBoxButtons.YesNo);

                // A node's Name holds the template id, set by FillReportListByDbLevel for template
                // nodes and every node beneath them.
                int iKey = int.Parse(e.Node.Name);
                m_BomTemplate = new BomTemplate(iKey, locationNode, -1, m_BomTemplate.ModelDirectory, m_BomTemplate.ModelName);

                m_AllowChangesInDesigner = true;
                if (m_BomTemplate.isValid && !m_BomTemplate.IsDstvTemplate)
                {
                    MemoryStream reportStream = m_BomTemplate.ReportStream;

                    try
                    {
                        // The designer is cleared before loading so no sections remain from the
                        // previous template. The example extract is then written and processed,
                        // and the report's data source is pointed at the resulting XML file with
                        // the template's record pattern.
                        ardMain.NewReport();
                        ardMain.LoadReport(reportStream);

                        string strFullPath = BomDbAccess.saveExtractExample();
                        m_BomTemplate.ProcessModelExtract(strFullPath);

                        string strNameXML      = BomUtils.GetProcessXMLFullPath();
                        XMLDataSource oDSource = new XMLDataSource();
                        oDSource.FileURL       = strNameXML;
                        oDSource.RecordsetPattern = m_BomTemplate.RecordsetPattern;
                        ardMain.Report.DataSource = oDSource;
                    }
                    catch (ReportException ee)
                    {
                        // On a ReportException the message is shown and the sections are removed.
                        // Layout changes are then refused until another template loads cleanly.
                        MessageBox.Show(ee.Message);
                        ardMain.Report.Sections.Clear();
                        m_AllowChangesInDesigner = false;
                    }
                    // A freshly loaded template starts out unmodified.
                    TemplateIsDirty = false;
                }
            }

            if (currNode.Level >= 3)
            {
                // At template level or deeper, the designer or the DSTV control is shown, never
                // both, and commands follow the template's kind and read-only state. The save,
                // delete and copy toolbar buttons work at any depth, but the Save and Copy menu
                // items only on the template node itself.
                ardMain.Visible = !m_BomTemplate.IsDstvTemplate;
                frmDstvControl.Visible = m_BomTemplate.IsDstvTemplate;

                tlbReport.Enabled                = !m_BomTemplate.IsDstvTemplate;
                tlbLayout.Enabled                = !m_BomTemplate.IsDstvTemplate;
                tlbARToolbox.Enabled = !m_BomTemplate.IsDstvTemplate;
                mnuSaveLayout.Enabled = !m_BomTemplate.IsReadOnly && 3 == currNode.Level;
                saveTemplate.Enabled = !m_BomTemplate.IsReadOnly && 3 <= currNode.Level;
                deleteTemplate.Enabled = !m_BomTemplate.IsReadOnly && 3 <= currNode.Level;
                copyTemplate.Enabled = !m_BomTemplate.IsReadOnly && 3 <= currNode.Level;
                mnuCopyTemplate.Enabled = !m_BomTemplate.IsReadOnly && 3 == currNode.Level;
                mnuPageSetup.Enabled = !m_BomTemplate.IsDstvTemplate;
                pageSetup.Enabled = !m_BomTemplate.IsDstvTemplate;
                mnuReportContent.Enabled = !m_BomTemplate.IsDstvTemplate;
                reportContent.Enabled = !m_BomTemplate.IsDstvTemplate;
                menuItem1.Enabled                = !m_BomTemplate.IsDstvTemplate;
                templateUnits.Enabled = !m_BomTemplate.IsDstvTemplate;
                btnZoomIn.Enabled         = !m_BomTemplate.IsDstvTemplate;
                zoomOut.Enabled         = !m_BomTemplate.IsDstvTemplate;
                btnSelectXSLFile.Enabled         = !m_BomTemplate.IsDstvTemplate;
                pgMain.Enabled = !m_BomTemplate.IsDstvTemplate && !m_BomTemplate.IsReadOnly;
                listTemplates.Visible=false;
                btnUse.Enabled=true;
            }
            else
            {
                // Above template level nothing is editable: the designer is hidden, commands are
                // disabled, and the list view is cleared and shown. The key column is dropped here
                // and re-added only for type nodes.
                ardMain.Visible = false;
                tlbReport.Enabled                = false;
                tlbLayout.Enabled                = false;
                tlbARToolbox.Enabled = false;
                mnuSaveLayout.Enabled = false;
                saveTemplate.Enabled = false;
                deleteTemplate.Enabled = false;
                copyTemplate.Enabled = false;
                mnuCopyTemplate.Enabled = false;
                mnuPageSetup.Enabled = false;
                pageSetup.Enabled = false;
                mnuReportContent.Enabled = false;
                reportContent.Enabled = false;
                menuItem1.Enabled = false;
                templateUnits.Enabled = false;
                
                btnZoomIn.Enabled         = false;
                zoomOut.Enabled         = false;
                btnSelectXSLFile.Enabled         = false;
                pgMain.Enabled = false;
                listTemplates.Visible=true;
                listTemplates.Items.Clear();
                if (listTemplates.Columns.Count > 1)
                {
                    listTemplates.Columns.RemoveAt(1);
                }
                btnUse.Enabled=false;
            }
            // DSTV data is handed to the control, with its dirty flag reset, only on a real
            // reload. Read-only state, node and displayed part are updated on every selection.
            if (m_BomTemplate.IsDstvTemplate)
            {
                if (needRefresh)
                {
                    frmDstvControl.TemplateIsDirty = false;
                    frmDstvControl.DstvTemplate = m_BomTemplate.m_DstvTemplate;
                }
                frmDstvControl.IsReadOnly = m_BomTemplate.IsReadOnly;
                frmDstvControl.CurrentNode = currNode;
                // The displayed part follows depth below the template node: level 3 gives value 0,
                // and a level-5 part node gives 2.
                frmDstvControl.CurrentDisplay = (eDstvDisplayContent)(currNode.Level - 3);
            }

            // Fills the list view with the children of the chosen node. Image 26 marks folder rows
            // and 25 marks template rows.
            switch(e.Node.Level)
            {
                // Root: lists the categories of that location.
                case 0: // Root
                    int catagoryID = 0;
                    int.TryParse((string)e.Node.Tag, out catagoryID);
                    BomDbKeyNamePair[] catagories = BomDbAccess.GetReportCategories(locationNode);
                    foreach (BomDbKeyNamePair catagory in catagories)
                    {
                        listTemplates.Items.Add(catagory.Name, 26);
                    }
                break;
            
                // Category: the node's tag holds the category id, used to list its report types.
                case 1: // Catagory
                    int typeID = 0;
                    int.TryParse((string)e.Node.Tag, out typeID);
                    BomDbKeyNamePair[] rttypes = BomDbAccess.GetReportTypesByCategory(locationNode, typeID);
                    foreach (BomDbKeyNamePair rttype in rttypes)
                    {
                        listTemplates.Items.Add(rttype.Name, 26);
                    }       
                break;
            
                // Type: the key column is added back, and templates are listed with their key as
                // second column and the location number in the row tag. btnUse_Click reads both,
                // and only these rows have the key sub-item that enables Use.
                case 2: // Type
                    ColumnHeader col = new ColumnHeader();
                    col.Text = m_strKeyName;
                    listTemplates.Columns.Add(col);

                    int templateID = 0;
                    int.TryParse((string)e.Node.Tag, out templateID);
                    
                    BomDbKeyNamePair[] templates = BomDbAccess.GetTemplatesByType(locationNode, templateID);
                    foreach (BomDbKeyNamePair template in templates)
                    {       
                        ListViewItem Item = listTemplates.Items.Add(template.Name, 25);
                        Item.Tag = ((int)locationNode).ToString();
                        Item.SubItems.Add(template.id.ToString());
                    }       
                break;
            }

            UpdateMainWindowName();

        } // ReportList_BeforeSelect

        /// <summary>
        /// The title is the base caption, plus run name and key when the template is valid. The
        /// result is also cached as the save prompt's caption.
        /// </summary>
        private void UpdateMainWindowName()
        {
            string strText   = BomDbAccess.getPrompt(27007, "TemplateEditor");
            if (m_BomTemplate.isValid)
            {
                strText = strText + " : " + m_BomTemplate.TemplateRunName + " - " + m_BomTemplate.TemplateKey.ToString();
            }
            m_strWindowName = strText;
            this.Text       = m_strWindowName;
        } // UpdateMainWindowName
        #endregion

        #region Fill report list
        /// <summary>
        /// Rebuilds the whole tree: roots for Advance and User templates, plus Project templates
        /// only when that database is available. Root order must stay Advance, User, Project,
        /// because getDsnForNode maps a root's index to a location.
        /// </summary>
        private void FillReportList()
		{
            ReportList.Nodes.Clear();

            string strAdvanteDB = BomDbAccess.getPrompt(27017, "Advance templates");
            TreeNode treeNode    = ReportList.Nodes.Add(strAdvanteDB);
			treeNode.ImageIndex  = 26;
			treeNode.SelectedImageIndex = 26;
			// Root tags are the location numbers written as strings.
			treeNode.Tag         = ((int)0).ToString();
			FillReportListByDbLevel(eReportLocation.kAdvance, ref treeNode);

            string strUserDB   = BomDbAccess.getPrompt(27018, "User templates");
            TreeNode treeNode1 = ReportList.Nodes.Add(strUserDB);
			treeNode1.ImageIndex = 26;
			treeNode1.SelectedImageIndex = 26;
			treeNode1.Tag        = ((int)1).ToString();
			FillReportListByDbLevel(eReportLocation.kUser, ref treeNode1);

			if (BomDbAccess.IsProjectDbAvailable)
			{
				string strAstorDB   = BomDbAccess.getPrompt(27019, "Project templates");
				TreeNode treeNode2  = ReportList.Nodes.Add(strAstorDB);
				treeNode2.ImageIndex = 26;
				treeNode2.SelectedImageIndex = 26;
				treeNode2.Tag       = ((int)2).ToString();
				FillReportListByDbLevel(eReportLocation.kProject, ref treeNode2);
			}

        } // FillReportList

        /// <summary>
        /// Adds category, type and template levels under one root from BomDbAccess. Each node's key
        /// and tag are its id as text, and templates in category 2 get a DSTV subtree.
        /// </summary>
        private void FillReportListByDbLevel(eReportLocation currLevel, ref TreeNode node)
		{
			BomDbKeyNamePair[] catagories = BomDbAccess.GetReportCategories(currLevel);
            foreach (BomDbKeyNamePair catagory in catagories)  // Root
			{ 
				TreeNode catagoryNode = node.Nodes.Add(catagory.id.ToString(), catagory.Name, 26, 26);
				catagoryNode.Tag      = catagory.id.ToString();

				BomDbKeyNamePair[] rttypes = BomDbAccess.GetReportTypesByCategory(currLevel, catagory.id);
                foreach (BomDbKeyNamePair rttype in rttypes)      // Catagory
				{ 
					TreeNode typeNode = catagoryNode.Nodes.Add(rttype.id.ToString(), rttype.Name, 26, 26);
					typeNode.Tag      = rttype.id.ToString();

					BomDbKeyNamePair[] templates = BomDbAccess.GetTemplatesByType(currLevel, rttype.id);
                    foreach (BomDbKeyNamePair template in templates)  // Type
					{
						TreeNode templateNode = typeNode.Nodes.Add(template.id.ToString(), template.Name, 25, 25);
						templateNode.Tag      = template.id.ToString();

						// Category id 2 holds DSTV templates. Beneath each one come a Main node
						// with Header and Z parts, then one node per DSTV object row with the
						// parts for its kind. Every sub-node is keyed by the template id for
						// ReportList_BeforeSelect, part tags record which template section they
						// edit, and images 46 and 47 mark unselected and selected.
						if (2 == catagory.id)
						{
                            string strTreeName = BomDbAccess.getPrompt(27141, "Main");
                            TreeNode tnMain = templateNode.Nodes.Add(template.id.ToString(), strTreeName, 39, 39);
                            TreeNode tnPart = tnMain.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kHeader), 46, 47);
                            tnPart.Tag = eDstvTemplatePart.kDstvTag_Header;
                            tnPart = tnMain.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kZ), 46, 47);
                            tnPart.Tag = eDstvTemplatePart.kDstvTagZ_Header;
                            foreach (DataRow row in BomDbAccess.DstvObjects)
                            {
                                TreeNode tnObject = templateNode.Nodes.Add(template.id.ToString(), row["RunName"].ToString());
                                // A row whose NameObject matches no case still gets a node, but
                                // with no part nodes and the default image.
                                switch (row["NameObject"].ToString())
                                {
                                    case "Beam":
                                        tnObject.SelectedImageIndex = 40;
                                        tnObject.ImageIndex = 40;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kH), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagH_Beam;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kW), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagW_Beam;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kN), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagN_Beam;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_Beam;
                                        break;
                                    case "Plate":
                                        tnObject.SelectedImageIndex = 41;
                                        tnObject.ImageIndex = 41;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kH), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagH_Plate;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kW), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagW_Plate;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_Plate;
                                        break;
                                    case "BoltPattern":
                                        tnObject.SelectedImageIndex = 42;
                                        tnObject.ImageIndex = 42;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kS), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagS_Bolt;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_Bolt;
                                        break;
                                    case "BoltPatternOnSite":
                                        tnObject.SelectedImageIndex = 43;
                                        tnObject.ImageIndex = 43;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kS), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagS_BoltS;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_BoltS;
                                        break;
                                    case "ExplodedBolt":
                                        tnObject.SelectedImageIndex = 44;
                                        tnObject.ImageIndex = 44;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kS), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagS_BoltE;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_BoltE;
                                        break;
                                    case "Connector" :
                                        tnObject.SelectedImageIndex = 45;
                                        tnObject.ImageIndex = 45;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kS), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagS_Other;
                                        tnPart = tnObject.Nodes.Add(template.id.ToString(), BomDbAccess.getDstvPartName(eDstvPart.kA), 46, 47);
                                        tnPart.Tag = eDstvTemplatePart.kDstvTagA_Other;
                                        break;
                                }
                            }
                        }

						// Selecting the current template's node here runs ReportList_BeforeSelect,
						// which loads it. This is how the form opens on its template and how copy,
						// rename and import reselect after rebuilding.
						if (m_BomTemplate.isValid && m_BomTemplate.TemplateKey == template.id && m_BomTemplate.Location == currLevel)
						{
							ReportList.SelectedNode = templateNode;
						}
					}   // foreach (template)
				} // foreach (rttype)
			} // foreach (catagory)
		}
		#endregion Fill report list

		/// <summary>
		/// Edits which items the template presents, as a mask. The template is marked modified only
		/// when OK is pressed and the mask changed.
		/// </summary>
		private void editReportContent()
		{
			if (ReportList.SelectedNode == null || ReportList.SelectedNode.Level != 3)
			{
				return;
			}

			frmReportContent reportDlg = new frmReportContent(m_BomTemplate.PresentItemMask, m_BomTemplate.IsReadOnly);
            if (DialogResult.OK == reportDlg.ShowDialog() && reportDlg.PresentItemMask != m_BomTemplate.PresentItemMask)
			{
				TemplateIsDirty = true;
				m_BomTemplate.PresentItemMask = reportDlg.PresentItemMask;
			}
		}

        /// <summary>
        /// Opens the template's unit editor for a template node and marks the template modified
        /// whether or not anything changed.
        /// </summary>
        private void editTemplateUnits()
        {
            if (ReportList.SelectedNode == null || ReportList.SelectedNode.Level != 3)
            {
                return;
            }
            m_BomTemplate.EditUnits();
            TemplateIsDirty = true;
        }

		/// <summary>
		/// The template-properties toolbar shares executeLayoutAction with the layout toolbar, so
		/// its commands are handled there by tag.
		/// </summary>
		private void tlbTemplateProp_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			string actionTool = e.Button.Tag.ToString();
			if (actionTool == null)
			{
				return;
			}

            executeLayoutAction(e.Button.Tag.ToString(), e);
		}

        private void mnuCopyTemplate_Click(object sender, EventArgs e)
        {
            copyTemplateToDatabase();
        }

		private void menuUnitsOfTemplate_Click(object sender, EventArgs e)
		{
			editTemplateUnits();
		}

        private void mnuReportContent_Click(object sender, EventArgs e)
        {
            editReportContent();
        }

        private void menuImportTemplates_Click(object sender, EventArgs e)
        {
            importTemplates();
        }

        /// <summary>
        /// Offers to save first, asks for an export file, then runs the import dialog on it. The
        /// tree is rebuilt only when the import reports OK, and the chosen path is remembered even
        /// if the import is cancelled.
        /// </summary>
        private void importTemplates()
        {
            SaveTemplateIfModified(MessageBoxButtons.YesNo);

            OpenFileDialog dlgImport = new OpenFileDialog();
            dlgImport.FileName = m_strPathImport;
            dlgImport.Filter = "Advance exports (*.temp)|*.temp|All files (*.*)|*.*";
            DialogResult rslt = dlgImport.ShowDialog();
            if (rslt != DialogResult.OK) { return; }

            m_strPathImport = dlgImport.FileName;
            frmImportTemplates importer = new frmImportTemplates(m_strPathImport);
            rslt = importer.ShowDialog();
            if (rslt == DialogResult.OK)
            {
                FillReportList();
            }
        }

        /// <summary>
        /// Hands the whole tree and the model's directory and name to the export dialog. Nothing
        /// here depends on its result.
        /// </summary>
        private void exportTemplates()
        {
            TreeNodeCollection nodes = ReportList.Nodes;
            frmExportTemplates exportingDialog = new frmExportTemplates(m_BomTemplate.ModelDirectory, m_BomTemplate.ModelName, nodes);
            exportingDialog.ShowDialog();
        }

        private void menuExportTemplates_Click(object sender, EventArgs e)
        {
            exportTemplates();
        }

        /// <summary>
        /// Use is allowed only for a selected row that has a key column, which only template rows
        /// listed under a type node have.
        /// </summary>
        private void listTemplates_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnUse.Enabled = listTemplates.SelectedItems.Count > 0 && listTemplates.SelectedItems[0].SubItems.Count > 1;
        }

        /// <summary>
        /// Produces the key for the caller, taken from the selected list row when the list is shown
        /// and from the open template otherwise. Key and location are packed as key * 16 +
        /// location, so key 37 at location 1 gives 593.
        /// </summary>
        private void btnUse_Click(object sender, EventArgs e)
        {
            m_nKeyToUse = -1;
            int nDsn = 0;
            if (listTemplates.Visible)
            {
                string strKey = listTemplates.SelectedItems[0].SubItems[1].Text;
                int.TryParse(strKey, out m_nKeyToUse);
                string strDsn = (string)listTemplates.SelectedItems[0].Tag;
                int.TryParse(strDsn, out nDsn);
            }
            else
            {
                m_nKeyToUse = m_BomTemplate.TemplateKey;
                nDsn = (int)m_BomTemplate.Location;
            }

            m_nKeyToUse *= 16;
            m_nKeyToUse += nDsn;

            // Yes rather than OK tells the caller that Use was chosen. Closing still runs the save
            // prompt in frmDesignerForm_FormClosing.
            DialogResult = DialogResult.Yes;
            Close();
        }

        /// <summary>
        /// Refuses every designer layout change after a failed load.
        /// </summary>
        private void ardMain_LayoutChanging(object sender, LayoutChangingArgs e)
        {
            e.AllowChange = m_AllowChangesInDesigner;
        }

        /// <summary>
        /// Suppresses the designer's own context menu in favour of the one built by
        /// selChangeMenuItems.
        /// </summary>
        private void ardMain_ContextMenuOpen(object sender, ContextMenuOpenArgs e)
        {
            e.Cancel = true;
            ardMain.ContextMenu = m_ContextMenu;
        }

        private void pgMain_Leave(object sender, EventArgs e)
        {
            pgMain.Enabled = true;
        }

        /// <summary>
        /// While focused, the grid is disabled for read-only templates. Leaving focus re-enables
        /// it, and ReportList_BeforeSelect sets it again on the next selection.
        /// </summary>
        private void pgMain_Enter(object sender, EventArgs e)
        {
            pgMain.Enabled = !m_BomTemplate.IsReadOnly;
        }

        /// <summary>
        /// Cancel closes the form, but FormClosing still offers to save a modified template.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private int getGroupingOfCurrentSection(ref string groupingRunname, ref string groupingXPath)
        {
            GroupHeader groupSection = (GroupHeader)ardMain.Selection[0];
            string strGroupCriterion = groupSection.DataField;
            if (strGroupCriterion != null)
            {
                if (strGroupCriterion.IndexOf("../MGroup") > -1)
                {
                    strGroupCriterion = "../MName";
                }
                int posCrit = strGroupCriterion.LastIndexOf("../");
                if (posCrit > -1)
                {
                    strGroupCriterion = strGroupCriterion.Substring(posCrit + 1);
                }
            }

            DataRowCollection rowsAlias = null;
            BomDbAccess.LoadTokensFromValvonixProject(eTokenType.kTxtDetail, ref rowsAlias);
            string runName = BomDbAccess.GetTokenDisplayString(strGroupCriterion, ref rowsAlias);
            groupingRunname = runName;
            groupingXPath = groupSection.DataField;

            return 1;
        }

        /// <summary>
        /// Saves when a template node or deeper is selected, persists the import path, and closes
        /// with OK. FormClosing then finds the template unmodified unless the save returned -1.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            if (ReportList.SelectedNode != null && ReportList.SelectedNode.Level >= 3)
            {
                writeTemplateToDatabase();
            }

            TorviTo.Properties.Settings.Default.PathImport = m_strPathImport;
            TorviTo.Properties.Settings.Default.Save();

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// The template menu opens only on a right-click on the already selected template node with
        /// a valid template. Delete and rename need write access, page setup needs a writable
        /// report template, and contents and units need a report template.
        /// </summary>
        private void ReportList_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            if (MouseButtons.Right == e.Button && 3 == e.Node.Level && ReportList.SelectedNode == e.Node && m_BomTemplate.isValid)
            {
                deleteToolStripMenuItem.Enabled = !m_BomTemplate.IsReadOnly;
                renameToolStripMenuItem.Enabled = !m_BomTemplate.IsReadOnly;
                pageSetupToolStripMenuItem.Enabled = !m_BomTemplate.IsReadOnly && !m_BomTemplate.IsDstvTemplate;
                reportContentsToolStripMenuItem.Enabled = !m_BomTemplate.IsDstvTemplate;
                templateUnitsToolStripMenuItem.Enabled = !m_BomTemplate.IsDstvTemplate;
                treeMenuStrip.Show(ReportList, e.Location);
            }
        }

        private void copyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            copyTemplateToDatabase();
        }

        /// <summary>
        /// Renames by saving the current definition under the existing key with the new run name.
        /// Pending edits are saved first so they are part of the stored definition, and the rebuilt
        /// tree reselects the template.
        /// </summary>
        private void renameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (ReportList.SelectedNode == null || ReportList.SelectedNode.Level != 3 || m_BomTemplate.IsReadOnly)
            {
                return;
            }

            frmRenameTemplate renameDlg = new frmRenameTemplate(m_BomTemplate.Location, m_BomTemplate.TemplateRunName);
            DialogResult copyDlg = renameDlg.ShowDialog();

            if (copyDlg == DialogResult.OK)
            {
                if (TemplateIsDirty)
                {
                    writeTemplateToDatabase();
                }
                int newKey = BomDbAccess.SaveTemplate(m_BomTemplate.Location, m_BomTemplate.ReportDefinitionXml.InnerXml, m_BomTemplate.ReportTypeKey, renameDlg.RunName, m_BomTemplate.TemplateKey); 

                if (-1 != newKey)
                {
                    FillReportList();
                }
            }
        }

        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            deleteTemplateFromDatabase();
        }

        private void templateUnitsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editTemplateUnits();
        }

        private void pageSetupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editReportSettings();
        }

        private void reportContentsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editReportContent();
        }

        /// <summary>
        /// Finds the storage location by walking up to the root and using its index: 1 is User, 2
        /// is Project, and anything else is Advance. This relies on FillReportList adding the roots
        /// in that order.
        /// </summary>
        private eReportLocation getDsnForNode(ref TreeNode node)
        {
            eReportLocation result = eReportLocation.kAdvance;
            TreeNode parentNode = node.Parent;
            TreeNode rootNode = node;
            while (parentNode != null) 
            { 
                rootNode = parentNode; 
                parentNode = parentNode.Parent;
            }

            switch ((eReportLocation)rootNode.Index)
            {
                case eReportLocation.kUser: 
                    result = eReportLocation.kUser; 
                    break;
                case eReportLocation.kProject: 
                    result = eReportLocation.kProject; 
                    break;
            }

            return result;
        }

        /// <summary>
        /// Opens the designer's page setup for a template node and marks the template modified
        /// whatever the outcome.
        /// </summary>
        private void editReportSettings()
        {
            if (ReportList.SelectedNode == null || ReportList.SelectedNode.Level != 3)
            {
                return;
            }
            ardMain.ExecuteAction(DesignerAction.ReportSetup);
            TemplateIsDirty = true;
        }

		#endregion
    }
}
