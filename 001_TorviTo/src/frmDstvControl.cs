/*
 * Edits one DStV export template through whichever of three docked panels matches the selected
 * tree node: main settings, a list of child nodes, or a grid of tag values. Assigning DstvTemplate
 * or CurrentNode runs setDefaultValues. That method derives the panel from the node's depth, fills
 * it, and restores the dirty flag that filling would otherwise set. Every edit handler writes
 * straight into the shared BomDbAccess-backed template object and sets TemplateIsDirty. A static
 * token list, read once during Load, supplies the names, kernel strings and examples for the
 * grid's combo and Example columns, grouped by getTokenEquivalentCurrentNodeTag.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace TorviTo
{
    public class frmDstvControl : UserControl
    {
        #region Designer

        /// <summary>
        /// Container for designer components; Dispose releases it only on an explicit dispose, not
        /// from a finalizer.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lblUseExplodedBoltAssemblies;
        private System.Windows.Forms.ComboBox cbUseExplodedBoltAssemblies;
        /// <summary>
        /// The three outer group boxes all dock Fill at the same spot and start hidden;
        /// showHideControls makes at most one of them visible.
        /// </summary>
        private System.Windows.Forms.GroupBox gbDstvTemplateSettings;
        private System.Windows.Forms.GroupBox gbMainSettings;
        private System.Windows.Forms.TextBox tbZPart;
        private System.Windows.Forms.TextBox tbExtension;
        private System.Windows.Forms.TextBox tbSeparator;
        private System.Windows.Forms.CheckBox chkAddSpaces;
        private System.Windows.Forms.Label lblZPart;
        private System.Windows.Forms.Label lblExtension;
        private System.Windows.Forms.Label lblSeparator;
        private System.Windows.Forms.GroupBox gbDstvTemplateChildList;
        private System.Windows.Forms.GroupBox gbDstvTemplatePart;
        private System.Windows.Forms.ListView listTemplates;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        /// <summary>
        /// Grid columns by index: 0 tag name (read-only), 1 value-setting combo, 2 raw value, 3
        /// example (read-only). The handlers below address cells by these indexes, so reordering
        /// columns breaks them.
        /// </summary>
        private System.Windows.Forms.DataGridView dataGrid;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column1;
        private System.Windows.Forms.DataGridViewComboBoxColumn Column2;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column3;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column4;
        private System.Windows.Forms.TextBox tbAssembliesRangeMax;
        private System.Windows.Forms.TextBox tbAssembliesRangeMin;
        private System.Windows.Forms.Label lblAssembliesRangeMax;
        private System.Windows.Forms.Label lblAssembliesRangeMin;
        private System.Windows.Forms.CheckBox chkUseAllItems;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the control tree and wires every edit event to the handlers further down. The
        /// designer texts and combo items here are replaced by LocalizeGui when the control loads.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblUseExplodedBoltAssemblies = new System.Windows.Forms.Label();
            this.cbUseExplodedBoltAssemblies = new System.Windows.Forms.ComboBox();
            this.gbDstvTemplateSettings = new System.Windows.Forms.GroupBox();
            this.gbMainSettings = new System.Windows.Forms.GroupBox();
            this.tbZPart = new System.Windows.Forms.TextBox();
            this.tbExtension = new System.Windows.Forms.TextBox();
            this.tbSeparator = new System.Windows.Forms.TextBox();
            this.chkAddSpaces = new System.Windows.Forms.CheckBox();
            this.lblZPart = new System.Windows.Forms.Label();
            this.lblExtension = new System.Windows.Forms.Label();
            this.lblSeparator = new System.Windows.Forms.Label();
            this.gbDstvTemplateChildList = new System.Windows.Forms.GroupBox();
            this.listTemplates = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.gbDstvTemplatePart = new System.Windows.Forms.GroupBox();
            this.dataGrid = new System.Windows.Forms.DataGridView();
            this.Column1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column2 = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.Column3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chkUseAllItems = new System.Windows.Forms.CheckBox();
            this.lblAssembliesRangeMin = new System.Windows.Forms.Label();
            this.lblAssembliesRangeMax = new System.Windows.Forms.Label();
            this.tbAssembliesRangeMin = new System.Windows.Forms.TextBox();
            this.tbAssembliesRangeMax = new System.Windows.Forms.TextBox();
            this.gbDstvTemplateSettings.SuspendLayout();
            this.gbMainSettings.SuspendLayout();
            this.gbDstvTemplateChildList.SuspendLayout();
            this.gbDstvTemplatePart.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // lblUseExplodedBoltAssemblies
            // 
            this.lblUseExplodedBoltAssemblies.AutoSize = true;
            this.lblUseExplodedBoltAssemblies.Location = new System.Drawing.Point(6, 93);
            this.lblUseExplodedBoltAssemblies.Name = "lblUseExplodedBoltAssemblies";
            this.lblUseExplodedBoltAssemblies.Size = new System.Drawing.Size(146, 13);
            this.lblUseExplodedBoltAssemblies.TabIndex = 0;
            this.lblUseExplodedBoltAssemblies.Text = "Use exploded bolt assemblies";
            // 
            // cbUseExplodedBoltAssemblies
            // 
            this.cbUseExplodedBoltAssemblies.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cbUseExplodedBoltAssemblies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbUseExplodedBoltAssemblies.FormattingEnabled = true;
            this.cbUseExplodedBoltAssemblies.Items.AddRange(new object[] {
            "No",
            "Mapping items",
            "Single items"});
            this.cbUseExplodedBoltAssemblies.Location = new System.Drawing.Point(214, 90);
            this.cbUseExplodedBoltAssemblies.Name = "cbUseExplodedBoltAssemblies";
            this.cbUseExplodedBoltAssemblies.Size = new System.Drawing.Size(146, 21);
            this.cbUseExplodedBoltAssemblies.TabIndex = 1;
            this.cbUseExplodedBoltAssemblies.SelectedIndexChanged += new System.EventHandler(this.cbUseExplodedBoltAssemblies_SelectedIndexChanged);
            // 
            // gbDstvTemplateSettings
            // 
            this.gbDstvTemplateSettings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.gbDstvTemplateSettings.Controls.Add(this.tbAssembliesRangeMax);
            this.gbDstvTemplateSettings.Controls.Add(this.tbAssembliesRangeMin);
            this.gbDstvTemplateSettings.Controls.Add(this.lblAssembliesRangeMax);
            this.gbDstvTemplateSettings.Controls.Add(this.lblAssembliesRangeMin);
            this.gbDstvTemplateSettings.Controls.Add(this.chkUseAllItems);
            this.gbDstvTemplateSettings.Controls.Add(this.gbMainSettings);
            this.gbDstvTemplateSettings.Controls.Add(this.lblUseExplodedBoltAssemblies);
            this.gbDstvTemplateSettings.Controls.Add(this.cbUseExplodedBoltAssemblies);
            this.gbDstvTemplateSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbDstvTemplateSettings.Location = new System.Drawing.Point(0, 0);
            this.gbDstvTemplateSettings.Name = "gbDstvTemplateSettings";
            this.gbDstvTemplateSettings.Size = new System.Drawing.Size(500, 500);
            this.gbDstvTemplateSettings.TabIndex = 2;
            this.gbDstvTemplateSettings.TabStop = false;
            this.gbDstvTemplateSettings.Text = "Dstv Template";
            this.gbDstvTemplateSettings.Visible = false;
            // 
            // gbMainSettings
            // 
            this.gbMainSettings.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbMainSettings.Controls.Add(this.tbZPart);
            this.gbMainSettings.Controls.Add(this.tbExtension);
            this.gbMainSettings.Controls.Add(this.tbSeparator);
            this.gbMainSettings.Controls.Add(this.chkAddSpaces);
            this.gbMainSettings.Controls.Add(this.lblZPart);
            this.gbMainSettings.Controls.Add(this.lblExtension);
            this.gbMainSettings.Controls.Add(this.lblSeparator);
            this.gbMainSettings.Location = new System.Drawing.Point(6, 119);
            this.gbMainSettings.Name = "gbMainSettings";
            this.gbMainSettings.Size = new System.Drawing.Size(368, 119);
            this.gbMainSettings.TabIndex = 2;
            this.gbMainSettings.TabStop = false;
            this.gbMainSettings.Text = "Main settings";
            // 
            // tbZPart
            // 
            this.tbZPart.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tbZPart.Location = new System.Drawing.Point(208, 68);
            this.tbZPart.Name = "tbZPart";
            this.tbZPart.Size = new System.Drawing.Size(146, 20);
            this.tbZPart.TabIndex = 6;
            this.tbZPart.TextChanged += new System.EventHandler(this.tbZPart_TextChanged);
            // 
            // tbExtension
            // 
            this.tbExtension.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tbExtension.Location = new System.Drawing.Point(208, 42);
            this.tbExtension.Name = "tbExtension";
            this.tbExtension.Size = new System.Drawing.Size(146, 20);
            this.tbExtension.TabIndex = 5;
            this.tbExtension.TextChanged += new System.EventHandler(this.tbExtension_TextChanged);
            // 
            // tbSeparator
            // 
            this.tbSeparator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tbSeparator.Location = new System.Drawing.Point(208, 16);
            this.tbSeparator.Name = "tbSeparator";
            this.tbSeparator.Size = new System.Drawing.Size(146, 20);
            this.tbSeparator.TabIndex = 4;
            this.tbSeparator.TextChanged += new System.EventHandler(this.tbSeparator_TextChanged);
            // 
            // chkAddSpaces
            // 
            this.chkAddSpaces.AutoSize = true;
            this.chkAddSpaces.Location = new System.Drawing.Point(9, 96);
            this.chkAddSpaces.Name = "chkAddSpaces";
            this.chkAddSpaces.Size = new System.Drawing.Size(152, 17);
            this.chkAddSpaces.TabIndex = 3;
            this.chkAddSpaces.Text = "Give space at empty value";
            this.chkAddSpaces.UseVisualStyleBackColor = true;
            this.chkAddSpaces.CheckedChanged += new System.EventHandler(this.chkAddSpaces_CheckedChanged);
            // 
            // lblZPart
            // 
            this.lblZPart.AutoSize = true;
            this.lblZPart.Location = new System.Drawing.Point(6, 71);
            this.lblZPart.Name = "lblZPart";
            this.lblZPart.Size = new System.Drawing.Size(78, 13);
            this.lblZPart.TabIndex = 2;
            this.lblZPart.Text = "Name of Z-part";
            // 
            // lblExtension
            // 
            this.lblExtension.AutoSize = true;
            this.lblExtension.Location = new System.Drawing.Point(6, 45);
            this.lblExtension.Name = "lblExtension";
            this.lblExtension.Size = new System.Drawing.Size(53, 13);
            this.lblExtension.TabIndex = 1;
            this.lblExtension.Text = "Extension";
            // 
            // lblSeparator
            // 
            this.lblSeparator.AutoSize = true;
            this.lblSeparator.Location = new System.Drawing.Point(6, 19);
            this.lblSeparator.Name = "lblSeparator";
            this.lblSeparator.Size = new System.Drawing.Size(53, 13);
            this.lblSeparator.TabIndex = 0;
            this.lblSeparator.Text = "Separator";
            // 
            // gbDstvTemplateChildList
            // 
            this.gbDstvTemplateChildList.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.gbDstvTemplateChildList.Controls.Add(this.listTemplates);
            this.gbDstvTemplateChildList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbDstvTemplateChildList.Location = new System.Drawing.Point(0, 0);
            this.gbDstvTemplateChildList.Name = "gbDstvTemplateChildList";
            this.gbDstvTemplateChildList.Size = new System.Drawing.Size(500, 500);
            this.gbDstvTemplateChildList.TabIndex = 3;
            this.gbDstvTemplateChildList.TabStop = false;
            this.gbDstvTemplateChildList.Text = "Dstv Template list";
            this.gbDstvTemplateChildList.Visible = false;
            // 
            // listTemplates
            // 
            this.listTemplates.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
            this.listTemplates.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listTemplates.FullRowSelect = true;
            this.listTemplates.Location = new System.Drawing.Point(3, 16);
            this.listTemplates.Name = "listTemplates";
            this.listTemplates.Size = new System.Drawing.Size(494, 481);
            this.listTemplates.TabIndex = 0;
            this.listTemplates.UseCompatibleStateImageBehavior = false;
            this.listTemplates.View = System.Windows.Forms.View.Details;
            this.listTemplates.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listTemplates_MouseDoubleClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Width = 465;
            // 
            // gbDstvTemplatePart
            // 
            this.gbDstvTemplatePart.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.gbDstvTemplatePart.Controls.Add(this.dataGrid);
            this.gbDstvTemplatePart.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbDstvTemplatePart.Location = new System.Drawing.Point(0, 0);
            this.gbDstvTemplatePart.Name = "gbDstvTemplatePart";
            this.gbDstvTemplatePart.Size = new System.Drawing.Size(500, 500);
            this.gbDstvTemplatePart.TabIndex = 4;
            this.gbDstvTemplatePart.TabStop = false;
            this.gbDstvTemplatePart.Text = "Dstv Template part";
            this.gbDstvTemplatePart.Visible = false;
            // 
            // dataGrid
            // 
            this.dataGrid.AllowUserToAddRows = false;
            this.dataGrid.AllowUserToDeleteRows = false;
            this.dataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dataGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column2,
            this.Column3,
            this.Column4});
            this.dataGrid.Location = new System.Drawing.Point(3, 16);
            this.dataGrid.MultiSelect = false;
            this.dataGrid.Name = "dataGrid";
            this.dataGrid.Size = new System.Drawing.Size(494, 458);
            this.dataGrid.TabIndex = 0;
            this.dataGrid.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGrid_CellEndEdit);
            this.dataGrid.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dataGrid_EditingControlShowing);
            // 
            // Column1
            // 
            this.Column1.HeaderText = "Name";
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            // 
            // Column2
            // 
            this.Column2.HeaderText = "Setting of value";
            this.Column2.Name = "Column2";
            // 
            // Column3
            // 
            this.Column3.HeaderText = "Value";
            this.Column3.Name = "Column3";
            // 
            // Column4
            // 
            this.Column4.HeaderText = "Example";
            this.Column4.Name = "Column4";
            this.Column4.ReadOnly = true;
            // 
            // chkUseAllItems
            // 
            this.chkUseAllItems.AutoSize = true;
            this.chkUseAllItems.Location = new System.Drawing.Point(9, 19);
            this.chkUseAllItems.Name = "chkUseAllItems";
            this.chkUseAllItems.Size = new System.Drawing.Size(85, 17);
            this.chkUseAllItems.TabIndex = 3;
            this.chkUseAllItems.Text = "Use all items";
            this.chkUseAllItems.UseVisualStyleBackColor = true;
            this.chkUseAllItems.CheckedChanged += new System.EventHandler(this.chkUseAllItems_CheckedChanged);
            // 
            // lblAssembliesRangeMin
            // 
            this.lblAssembliesRangeMin.AutoSize = true;
            this.lblAssembliesRangeMin.Location = new System.Drawing.Point(6, 41);
            this.lblAssembliesRangeMin.Name = "lblAssembliesRangeMin";
            this.lblAssembliesRangeMin.Size = new System.Drawing.Size(117, 13);
            this.lblAssembliesRangeMin.TabIndex = 4;
            this.lblAssembliesRangeMin.Text = "Assemblies range - min:";
            // 
            // lblAssembliesRangeMax
            // 
            this.lblAssembliesRangeMax.AutoSize = true;
            this.lblAssembliesRangeMax.Location = new System.Drawing.Point(6, 67);
            this.lblAssembliesRangeMax.Name = "lblAssembliesRangeMax";
            this.lblAssembliesRangeMax.Size = new System.Drawing.Size(120, 13);
            this.lblAssembliesRangeMax.TabIndex = 4;
            this.lblAssembliesRangeMax.Text = "Assemblies range - max:";
            // 
            // tbAssembliesRangeMin
            // 
            this.tbAssembliesRangeMin.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tbAssembliesRangeMin.Location = new System.Drawing.Point(214, 38);
            this.tbAssembliesRangeMin.Name = "tbAssembliesRangeMin";
            this.tbAssembliesRangeMin.Size = new System.Drawing.Size(146, 20);
            this.tbAssembliesRangeMin.TabIndex = 5;
            this.tbAssembliesRangeMin.TextChanged += new System.EventHandler(this.tbAssembliesRangeMin_TextChanged);
            // 
            // tbAssembliesRangeMax
            // 
            this.tbAssembliesRangeMax.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tbAssembliesRangeMax.Location = new System.Drawing.Point(214, 64);
            this.tbAssembliesRangeMax.Name = "tbAssembliesRangeMax";
            this.tbAssembliesRangeMax.Size = new System.Drawing.Size(146, 20);
            this.tbAssembliesRangeMax.TabIndex = 6;
            this.tbAssembliesRangeMax.TextChanged += new System.EventHandler(this.tbAssembliesRangeMax_TextChanged);
            // 
            // frmDstvControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.gbDstvTemplateSettings);
            this.Controls.Add(this.gbDstvTemplatePart);
            this.Controls.Add(this.gbDstvTemplateChildList);
            this.Name = "frmDstvControl";
            this.Size = new System.Drawing.Size(500, 500);
            this.Load += new System.EventHandler(this.frmDstvControl_Load);
            this.gbDstvTemplateSettings.ResumeLayout(false);
            this.gbDstvTemplateSettings.PerformLayout();
            this.gbMainSettings.ResumeLayout(false);
            this.gbMainSettings.PerformLayout();
            this.gbDstvTemplateChildList.ResumeLayout(false);
            this.gbDstvTemplatePart.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGrid)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        #region Accessors

        /// <summary>
        /// The template being edited. Setting it repopulates the visible panel, but only once
        /// CurrentNode is also set.
        /// </summary>
        public BomDstvTemplate DstvTemplate
        {
            get
            {
                return m_DstvTemplate;
            }
            set
            {
                m_DstvTemplate = value;
                setDefaultValues();
            }
        }

        /// <summary>
        /// Which panel is shown. The setter re-applies visibility and the read-only state, so
        /// IsReadOnly takes effect on the next assignment here.
        /// </summary>
        public eDstvDisplayContent CurrentDisplay
        {
            get
            {
                return m_CurrentDisplay;
            }
            set
            {
                m_CurrentDisplay = value;
                showHideControls();
            }
        }

        /// <summary>
        /// Stored only; nothing in this control reads it back.
        /// </summary>
        public eReportLocation CurrentDsn
        {
            get
            {
                return m_CurrentDsn;
            }
            set
            {
                m_CurrentDsn = value;
            }
        }

        /// <summary>
        /// Set by each edit handler. setDefaultValues preserves its prior value across
        /// repopulation, so loading a node never marks the template dirty by itself.
        /// </summary>
        public bool TemplateIsDirty
        {
            get
            {
                return m_bTemplateIsDirty;
            }
            set
            {
                m_bTemplateIsDirty = value;
            }
        }

        /// <summary>
        /// The tree node whose content is shown. Its Level selects the panel and its Tag must hold
        /// an eDstvTemplatePart, because several methods cast it directly.
        /// </summary>
        public TreeNode CurrentNode
        {
            get
            {
                return m_CurrentTreeNode;
            }
            set
            {
                m_CurrentTreeNode = value;
                setDefaultValues();
            }
        }


        /// <summary>
        /// When true, showHideControls disables the settings and part panels but leaves the child
        /// list enabled, so double-click navigation still works.
        /// </summary>
        public bool IsReadOnly
        {
            get
            {
                return m_bIsReadOnly;
            }
            set
            {
                m_bIsReadOnly = value;
            }
        }
        #endregion

        #region LocalVariables
        /// <summary>
        /// Shared by all instances and filled only once per process by readTokens, so a later
        /// control reuses the tokens loaded by the first one.
        /// </summary>
        static ArrayList DstvTokens = new ArrayList();
        /// <summary>
        /// One selectable token for one template group. A single source row can yield up to three
        /// entries, one each for beam, plate and bolt.
        /// </summary>
        struct TokenData
        {
            /// <summary>
            /// Group key, always one of kDstvTag_Header, kDstvTagH_Beam, kDstvTagH_Plate or
            /// kDstvTagA_Bolt, matching what getTokenEquivalentCurrentNodeTag returns.
            /// </summary>
            public eDstvTemplatePart eTemplPart;
            public string sRunName;
            /// <summary>
            /// The text that is placed in a tag value and searched for inside existing values.
            /// </summary>
            public string sKernel;
            public string sExample;
        };

        private BomDstvTemplate m_DstvTemplate;
        private eDstvDisplayContent m_CurrentDisplay;
        private bool m_bTemplateIsDirty;
        private eReportLocation m_CurrentDsn;
        private TreeNode m_CurrentTreeNode;
        private bool m_bIsReadOnly;
        #endregion LocalVariables        
        
        #region Constructor

        public frmDstvControl()
        {
            InitializeComponent();
        }
        #endregion
        #region Initial_Localization

        /// <summary>
        /// Replaces every caption with a prompt looked up by number, using the second argument as
        /// the fallback text. It then loads the tokens, so token-dependent grid content is only
        /// complete after the first Load.
        /// </summary>
        void LocalizeGui()
        {
            gbDstvTemplateSettings.Text = BomDbAccess.getPrompt(27170, "DStV Template");
            gbMainSettings.Text = BomDbAccess.getPrompt(27171, "Main setting");

            gbDstvTemplateChildList.Text = "";
            gbDstvTemplatePart.Text = "";

            lblSeparator.Text = BomDbAccess.getPrompt(27172, "Separator");
            lblExtension.Text = BomDbAccess.getPrompt(27173, "Extension");
            lblZPart.Text = BomDbAccess.getPrompt(27174, "Name of Z-part");
            lblUseExplodedBoltAssemblies.Text = BomDbAccess.getPrompt(27176, "Use exploded bolt assemblies");
            chkAddSpaces.Text = BomDbAccess.getPrompt(27175, "Give space at empty value");

            chkUseAllItems.Text = BomDbAccess.getPrompt(27183, "Use all items");
            lblAssembliesRangeMin.Text = BomDbAccess.getPrompt(27184, "Assemblies range - min:");
            lblAssembliesRangeMax.Text = BomDbAccess.getPrompt(27185, "Assemblies range - max:");


            // The combo's SelectedIndex is stored as an integer in the template, so the order of
            // these three additions defines what each stored number means.
            cbUseExplodedBoltAssemblies.Items.Clear();
            cbUseExplodedBoltAssemblies.Items.Add(BomDbAccess.getPrompt(27177, "No"));
            cbUseExplodedBoltAssemblies.Items.Add(BomDbAccess.getPrompt(27179, "Single items"));
            cbUseExplodedBoltAssemblies.Items.Add(BomDbAccess.getPrompt(27178, "Mapping items"));

            listTemplates.Columns[0].Text = BomDbAccess.getPrompt(27130, "Name");
            // Keeps the single column just narrower than the list so no horizontal scrollbar
            // appears.
            listTemplates.Columns[0].Width = listTemplates.Width-5;

            dataGrid.Columns[0].HeaderText = BomDbAccess.getPrompt(27130, "Name");
            dataGrid.Columns[1].HeaderText = BomDbAccess.getPrompt(27180, "Setting of value");
            dataGrid.Columns[2].HeaderText = BomDbAccess.getPrompt(27181, "Value");
            dataGrid.Columns[3].HeaderText = BomDbAccess.getPrompt(27182, "Example");
            readTokens();
        }

        /// <summary>
        /// Shows only the panel equal to CurrentDisplay. A value matching none of the three hides
        /// all of them.
        /// </summary>
        void showHideControls()
        {
            gbDstvTemplateSettings.Visible = (CurrentDisplay == eDstvDisplayContent.kDstvTemplateSettings);
            gbDstvTemplateChildList.Visible = (CurrentDisplay == eDstvDisplayContent.kDstvTemplateChildList);
            gbDstvTemplatePart.Visible = (CurrentDisplay == eDstvDisplayContent.kDstvTemplatePart);

            gbDstvTemplateSettings.Enabled = !IsReadOnly;
            gbDstvTemplatePart.Enabled = !IsReadOnly;
            // Grays the grid's default text. Rows added later in setDstvTemplatePart keep this
            // colour, because per-row colours are only set when the control is not read-only.
            if(IsReadOnly)
            {
                dataGrid.DefaultCellStyle.ForeColor = Color.Gray;
            }
        }

        #endregion

        #region Default_Settings

        /// <summary>
        /// Returns early until both the template and the node are present, so the two setters may
        /// be assigned in either order.
        /// </summary>
        void setDefaultValues()
        {
            if ((DstvTemplate == null) || (CurrentNode == null)) return;

            // Filling the controls fires their TextChanged and CheckedChanged handlers, which set
            // the dirty flag. It is saved here and restored at the end.
            bool bDirty = TemplateIsDirty;
            // The panel comes from tree depth. For example, a node with Level 4 gives the value 1,
            // and that value picks the panel through the switch below. Assigning the property also
            // updates visibility.
            CurrentDisplay = (eDstvDisplayContent)(CurrentNode.Level - 3);

            switch (CurrentDisplay)
            {
                case eDstvDisplayContent.kDstvTemplateSettings:
                    {
                        setDstvTemplateSettings();
                        break;
                    }
                case eDstvDisplayContent.kDstvTemplateChildList:
                    {
                        setDstvTemplateChildList();
                        break;
                    }
                case eDstvDisplayContent.kDstvTemplatePart:
                    {
                        setDstvTemplatePart();
                        break;
                    }
            }
            this.TemplateIsDirty = bDirty;
        }
        #endregion

        #region GUIControl_And_Settings

        /// <summary>
        /// Localisation and token loading happen here rather than in the constructor, so they run
        /// only once the control is first shown.
        /// </summary>
        void frmDstvControl_Load(object sender, EventArgs e)
        {
            LocalizeGui();
            showHideControls();
        }

        /// <summary>
        /// Copies the template's main settings into the controls. Each assignment fires its change
        /// handler, which writes the same value back.
        /// </summary>
        private void setDstvTemplateSettings()
        {
            if ((DstvTemplate == null) || (CurrentNode == null)) return;

            tbSeparator.Text = DstvTemplate.Separator;
            tbExtension.Text = DstvTemplate.Extension;
            tbZPart.Text = DstvTemplate.ZPart;
            chkAddSpaces.Checked = DstvTemplate.PutSpaceForEmptyValues;
            // Throws if the stored index is outside -1 to 2, since the combo holds three items.
            cbUseExplodedBoltAssemblies.SelectedIndex = DstvTemplate.UseExplodedBoltAssemblies;

            // Only the exact string "All" checks the box. Any other Range value leaves the min and
            // max fields in use.
            chkUseAllItems.Checked = (DstvTemplate.Range == "All");
            tbAssembliesRangeMin.Text = DstvTemplate.Min.ToString();
            tbAssembliesRangeMax.Text = DstvTemplate.Max.ToString();
        }

        /// <summary>
        /// Lists the current node's children by text and keeps each TreeNode in the item's Tag for
        /// double-click navigation.
        /// </summary>
        private void setDstvTemplateChildList()
        {
            if ((DstvTemplate == null) || (CurrentNode == null)) return;
            listTemplates.Items.Clear();
            int iLoopCount = 0;
            foreach (TreeNode aTreeNode in CurrentNode.Nodes)
            {
                ListViewItem aLvwItem = listTemplates.Items.Add(aTreeNode.Text);
                aLvwItem.Tag = aTreeNode;
                // Alternates row colours by position: item 0 is white, item 1 beige, item 2 white,
                // and so on.
                if ((iLoopCount++ % 2) == 1)
                {
                    aLvwItem.BackColor = Color.Beige;
                }
                else
                {
                    aLvwItem.BackColor = Color.White;
                }
            }
        }

        /// <summary>
        /// Shows one row per tag of the node's template part. Rows whose tag is not editable are
        /// read-only.
        /// </summary>
        private void setDstvTemplatePart()
        {
            if ((DstvTemplate == null) || (CurrentNode == null)) return;

            dataGrid.Rows.Clear();
            DstvTag[] pDstvTagsArray = DstvTemplate.getDstvTagAt((eDstvTemplatePart)(CurrentNode.Tag));
             
            // With no tags the grid is left empty and the combo items are not rebuilt.
            if (pDstvTagsArray.Length <= 0) 
            {
                return;
            }
            // The combo items must be loaded before any cell value is set, because a
            // DataGridViewComboBoxCell whose value is not among its items raises a DataError.
            fillCombo_ValueSettings();
            int iRowIndex;
            foreach (DstvTag aDstvTag in pDstvTagsArray)
            {
                iRowIndex = dataGrid.Rows.Add();
                dataGrid.Rows[iRowIndex].Cells[0].Value = aDstvTag.RunName;
                // The combo shows the name of the first token whose kernel appears in the value,
                // or "None" if there is no match.
                dataGrid.Rows[iRowIndex].Cells[1].Value = findComboCellText(aDstvTag.Value);
                dataGrid.Rows[iRowIndex].Cells[2].Value = aDstvTag.Value;
                // An empty value leaves the Example cell blank rather than running the kernel
                // substitution.
                if (aDstvTag.Value != "")
                {
                    dataGrid.Rows[iRowIndex].Cells[3].Value = getExampleFromValue(aDstvTag.Value);
                }
                dataGrid.Rows[iRowIndex].ReadOnly = !aDstvTag.isEditable;
                // Row colours are set only when editable; in read-only mode the grid-wide gray
                // from showHideControls applies.
                if (!IsReadOnly)
                {
                    if (!aDstvTag.isEditable)
                    {
                        dataGrid.Rows[iRowIndex].DefaultCellStyle.ForeColor = Color.Gray;
                    }
                    else
                    {
                        dataGrid.Rows[iRowIndex].DefaultCellStyle.ForeColor = Color.Black;
                    }
                }
                dataGrid.Rows[iRowIndex].Cells[0].Style.ForeColor = Color.Gray;
                dataGrid.Rows[iRowIndex].Cells[3].Style.ForeColor = Color.Gray;
            }
        }

        /// <summary>
        /// Matches by substring, not equality. For example, a value "x K1 y" matches a token with
        /// kernel "K1", and the earliest such token in the static list wins.
        /// </summary>
        private string findComboCellText(string strValue)
        {
            string sReturnedValue = BomDbAccess.getPrompt(27139, "None");
            eDstvTemplatePart eTokenEquivalent = getTokenEquivalentCurrentNodeTag();
            for (int iLoopIndex = 0; iLoopIndex < (int)(DstvTokens.Count); iLoopIndex++)
            {
                TokenData tmpData = (TokenData)(DstvTokens[iLoopIndex]);
                if ((tmpData.eTemplPart == eTokenEquivalent) && (strValue.Contains(tmpData.sKernel)))
                {
                    sReturnedValue = tmpData.sRunName;
                    break;
                }
            }
            return (sReturnedValue);
        }

        /// <summary>
        /// Rebuilds the value-setting combo: "None" first, then the names of the tokens in the
        /// current node's group, in load order.
        /// </summary>
        private void fillCombo_ValueSettings()
        {
            if ((DstvTemplate == null) || (CurrentNode == null)) return;

            eDstvTemplatePart eTokenEquivalent = getTokenEquivalentCurrentNodeTag();

            DataGridViewComboBoxColumn aComboColumn = (DataGridViewComboBoxColumn)(dataGrid.Columns[1]);
            aComboColumn.Items.Clear();
            aComboColumn.Items.Add(BomDbAccess.getPrompt(27139, "None"));
            for (int iLoopIndex = 0; iLoopIndex < (int)(DstvTokens.Count); iLoopIndex++)
            {
                if (((TokenData)(DstvTokens[iLoopIndex])).eTemplPart == eTokenEquivalent)
                {
                    aComboColumn.Items.Add(((TokenData)(DstvTokens[iLoopIndex])).sRunName);
                }
            }
        }

        /// <summary>
        /// Collapses the many template parts into the four groups that tokens are stored under.
        /// Header and Z header share header tokens, the four beam parts share H_Beam, and the three
        /// plate parts share H_Plate.
        /// </summary>
        private eDstvTemplatePart getTokenEquivalentCurrentNodeTag()
        {
            eDstvTemplatePart eTokenEquivalent;
            switch ((eDstvTemplatePart)(CurrentNode.Tag))
            {
                case eDstvTemplatePart.kDstvTag_Header:
                case eDstvTemplatePart.kDstvTagZ_Header:
                    {
                        eTokenEquivalent = eDstvTemplatePart.kDstvTag_Header;
                        break;
                    }
                case eDstvTemplatePart.kDstvTagH_Beam:
                case eDstvTemplatePart.kDstvTagW_Beam:
                case eDstvTemplatePart.kDstvTagN_Beam:
                case eDstvTemplatePart.kDstvTagA_Beam:
                    {
                        eTokenEquivalent = eDstvTemplatePart.kDstvTagH_Beam;
                        break;
                    }
                case eDstvTemplatePart.kDstvTagH_Plate:
                case eDstvTemplatePart.kDstvTagW_Plate:
                case eDstvTemplatePart.kDstvTagA_Plate:
                    {
                        eTokenEquivalent = eDstvTemplatePart.kDstvTagH_Plate;
                        break;
                    }
                // Every other part, including any part not listed, is treated as a bolt.
                default:
                    {
                        eTokenEquivalent = eDstvTemplatePart.kDstvTagA_Bolt;
                        break;
                    }
            }
            return (eTokenEquivalent);
        }

        private void readTokens()
        {
            // The token list is static and is filled once per process. The detail and header tokens
            // are only loaded on the first call.
            if (DstvTokens.Count == 0)
            {
                BomDbAccess.LoadTokensFromValvonixProject(eTokenType.kTxtDetail, ref BomDbAccess.m_TokensCollection);
                BomDbAccess.LoadTokensFromValvonixProject(eTokenType.kTxtHeader, ref BomDbAccess.m_HeaderTokensCollection);
                // A detail row qualifies only if DStV, Kernel and RunName are non-null and DStV is
                // 1. The casts require these fields to hold boxed int and string values.
                foreach (DataRow dr in BomDbAccess.m_TokensCollection)
                {
                    if ((dr["DStV"] != System.DBNull.Value) && (dr["Kernel"] != System.DBNull.Value) &&
                        (dr["RunName"] != System.DBNull.Value) && ((int)(dr["DStV"]) == 1))
                    {
                        // Each of the beam, plate and bolt checks is independent, so one
                        // qualifying row can add up to three tokens that share a name and kernel
                        // but have different examples.
                        if ((dr["ExampleBeam"] != System.DBNull.Value) && (dr["Beam"] != System.DBNull.Value) &&
                            ((int)(dr["Beam"]) == 1))
                        {
                            TokenData tmpData = new TokenData();
                            tmpData.eTemplPart = eDstvTemplatePart.kDstvTagH_Beam;
                            tmpData.sRunName = (string)(dr["RunName"]);
                            tmpData.sKernel = (string)(dr["Kernel"]);
                            tmpData.sExample = (string)(dr["ExampleBeam"]);
                            DstvTokens.Add(tmpData);
                        }
                        if ((dr["ExamplePlate"] != System.DBNull.Value) && (dr["Plate"] != System.DBNull.Value) &&
                            ((int)(dr["Plate"]) == 1))
                        {
                            TokenData tmpData = new TokenData();
                            tmpData.eTemplPart = eDstvTemplatePart.kDstvTagH_Plate;
                            tmpData.sRunName = (string)(dr["RunName"]);
                            tmpData.sKernel = (string)(dr["Kernel"]);
                            tmpData.sExample = (string)(dr["ExamplePlate"]);
                            DstvTokens.Add(tmpData);
                        }
                        if ((dr["ExampleBolt"] != System.DBNull.Value) && (dr["Bolt"] != System.DBNull.Value) &&
                            ((int)(dr["Bolt"]) == 1))
                        {
                            TokenData tmpData = new TokenData();
                            tmpData.eTemplPart = eDstvTemplatePart.kDstvTagA_Bolt;
                            tmpData.sRunName = (string)(dr["RunName"]);
                            tmpData.sKernel = (string)(dr["Kernel"]);
                            tmpData.sExample = (string)(dr["ExampleBolt"]);
                            DstvTokens.Add(tmpData);
                        }
                    }
                }               

                // Header rows add at most one token each, taking their example from a single
                // Example column.
                foreach (DataRow dr in BomDbAccess.m_HeaderTokensCollection)
                {
                    if ((dr["DStV"] != System.DBNull.Value) && (dr["Kernel"] != System.DBNull.Value) &&
                        (dr["RunName"] != System.DBNull.Value) && (dr["Example"] != System.DBNull.Value) &&
                        ((int)(dr["DStV"]) == 1))
                    {
                        TokenData tmpData = new TokenData();
                        tmpData.eTemplPart = eDstvTemplatePart.kDstvTag_Header;
                        tmpData.sRunName = (string)(dr["RunName"]);
                        tmpData.sKernel = (string)(dr["Kernel"]);
                        tmpData.sExample = (string)(dr["Example"]);
                        DstvTokens.Add(tmpData);
                    }
                }
            }
        }

        /// <summary>
        /// Builds a sample by replacing every kernel of the current group with its example, in list
        /// order. For example, with kernels A to "12" and B to "X", the value "A_B" becomes "12_X".
        /// Text matching no kernel passes through unchanged.
        /// </summary>
        string getExampleFromValue(string strValue)
        {
            string sReturnedValue = strValue;
            eDstvTemplatePart eTokenEquivalent = getTokenEquivalentCurrentNodeTag();
            for (int iLoopIndex = 0; iLoopIndex < (int)(DstvTokens.Count); iLoopIndex++)
            {
                TokenData tmpData = (TokenData)(DstvTokens[iLoopIndex]);
                if (tmpData.eTemplPart == eTokenEquivalent)
                {
                    // Replacements chain, so if one kernel contains another, the earlier token in
                    // the list decides the result.
                    sReturnedValue = sReturnedValue.Replace(tmpData.sKernel, tmpData.sExample);
                }
            }
            return (sReturnedValue);
        }

        /// <summary>
        /// Stores the raw index, so the item order set in LocalizeGui decides which option each
        /// number means.
        /// </summary>
        void cbUseExplodedBoltAssemblies_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;
            DstvTemplate.UseExplodedBoltAssemblies = cbUseExplodedBoltAssemblies.SelectedIndex;
            TemplateIsDirty = true;
        }

        /// <summary>
        /// Each keystroke writes the whole text back to the template and marks it dirty.
        /// </summary>
        void tbSeparator_TextChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;
            DstvTemplate.Separator = tbSeparator.Text;
            TemplateIsDirty = true;
        }

        void tbExtension_TextChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;
            DstvTemplate.Extension = tbExtension.Text;
            TemplateIsDirty = true;
        }

        void tbZPart_TextChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;
            DstvTemplate.ZPart = tbZPart.Text;
            TemplateIsDirty = true;
        }

        void chkAddSpaces_CheckedChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;
            DstvTemplate.PutSpaceForEmptyValues = chkAddSpaces.Checked;
            TemplateIsDirty = true;
        }

        /// <summary>
        /// Opens the double-clicked child. The CurrentNode setter repopulates this control, and the
        /// tree selection is then moved to the same node.
        /// </summary>
        void listTemplates_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if ((sender != null) && (listTemplates.SelectedItems.Count > 0) && (listTemplates.SelectedItems[0] != null))
            {
                CurrentNode = (TreeNode)(listTemplates.SelectedItems[0].Tag);
                CurrentNode.TreeView.SelectedNode = CurrentNode;
            }
        }

        /// <summary>
        /// DataGridView reuses its editing control across edits, so the handler is removed before
        /// being added to keep it attached exactly once.
        /// </summary>
        private void dataGrid_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox cb = e.Control as ComboBox;
            if (cb != null)
            {
                cb.SelectionChangeCommitted -= new EventHandler(ComboBox_SelectionChangeCommitted);
                cb.SelectionChangeCommitted += new EventHandler(ComboBox_SelectionChangeCommitted);
            }
        }

        /// <summary>
        /// Handles a choice in the combo column only. It fills the value and example cells from the
        /// chosen token and writes the value into the matching tag.
        /// </summary>
        void ComboBox_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (dataGrid.CurrentCell == null) return;
            int iColumnIndex = dataGrid.CurrentCell.ColumnIndex;
            if (iColumnIndex != 1) return;
            if (((ComboBox)(sender)).SelectedItem == null) return;

            eDstvTemplatePart eTokenEquivalent = getTokenEquivalentCurrentNodeTag();
            string sSelectedValue = ((ComboBox)(sender)).SelectedItem.ToString();
            // Both cells are cleared first, so choosing "None", or a name with no matching token,
            // leaves them empty.
            dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[2].Value = "";
            dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[3].Value = "";
            // The comparison is case-sensitive against the localised "None" prompt. In that case
            // the tag receives the just-cleared empty value.
            if (string.Compare(sSelectedValue, BomDbAccess.getPrompt(27139, "None"), false) == 0)
            {
                TemplateIsDirty = true;
                DstvTag[] pDstvTagsArray = DstvTemplate.getDstvTagAt((eDstvTemplatePart)(CurrentNode.Tag));
                foreach (DstvTag aDstvTag in pDstvTagsArray)
                {
                    // Tags are matched to the row by RunName against column 0, and the first match
                    // is updated.
                    if (aDstvTag.RunName == dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[0].Value.ToString())
                    {
                        aDstvTag.Value = dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[2].Value.ToString();
                        return;
                    }
                }
            }
            else
            {
                for (int iLoopIndex = 0; iLoopIndex < (int)(DstvTokens.Count); iLoopIndex++)
                {
                    TokenData tmpData = (TokenData)(DstvTokens[iLoopIndex]);
                    // The token must belong to the current group as well as match the name,
                    // because the same name can occur in several groups.
                    if ((tmpData.eTemplPart == eTokenEquivalent) && (tmpData.sRunName == sSelectedValue))
                    {
                        dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[2].Value = tmpData.sKernel;
                        dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[3].Value = tmpData.sExample;
                        TemplateIsDirty = true;
                        DstvTag[] pDstvTagsArray = DstvTemplate.getDstvTagAt((eDstvTemplatePart)(CurrentNode.Tag));
                        if (pDstvTagsArray.Length <= 0) return;
                        foreach (DstvTag aDstvTag in pDstvTagsArray)
                        {
                            if (aDstvTag.RunName == dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[0].Value.ToString())
                            {
                                aDstvTag.Value = dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[2].Value.ToString();
                                break;
                            }
                        }
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Handles hand edits in the Value column only. It recomputes the example and the combo
        /// text, then writes the typed value into the matching tag.
        /// </summary>
        private void dataGrid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (dataGrid.CurrentCell == null) return;
            int iColumnIndex = dataGrid.CurrentCell.ColumnIndex;
            if (iColumnIndex != 2) return;

            string sExample = "";
            string sValue = "";
            // A cleared cell yields an empty value and example, and the combo then shows "None".
            if (dataGrid.CurrentCell.Value != null)
            {
                sValue = dataGrid.CurrentCell.Value.ToString();
                sExample = getExampleFromValue(sValue);
            }
            dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[3].Value = sExample;
            dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[1].Value = findComboCellText(sValue);
            TemplateIsDirty = true;
            DstvTag[] pDstvTagsArray = DstvTemplate.getDstvTagAt((eDstvTemplatePart)(CurrentNode.Tag));
            if (pDstvTagsArray.Length <= 0) return;
            foreach (DstvTag aDstvTag in pDstvTagsArray)
            {
                if (aDstvTag.RunName == dataGrid.Rows[dataGrid.CurrentCell.RowIndex].Cells[0].Value.ToString())
                {
                    aDstvTag.Value = sValue;
                    break;
                }
            }
        }

        /// <summary>
        /// Stores "All" or "Range" in the template; setDstvTemplateSettings reads this back by
        /// comparing with "All". The min and max fields are disabled while all items are used.
        /// </summary>
        void chkUseAllItems_CheckedChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;

            if (chkUseAllItems.Checked)
            {
                DstvTemplate.Range = "All";
            }
            else
            {
                DstvTemplate.Range = "Range";
            }
            TemplateIsDirty = true;

            if (chkUseAllItems.Checked)
            {
                lblAssembliesRangeMin.Enabled = false;
                lblAssembliesRangeMax.Enabled = false;
                tbAssembliesRangeMin.Enabled = false;
                tbAssembliesRangeMax.Enabled = false;
            }
            else
            {
                lblAssembliesRangeMin.Enabled = true;
                lblAssembliesRangeMax.Enabled = true;
                tbAssembliesRangeMin.Enabled = true;
                tbAssembliesRangeMax.Enabled = true;
            }
        }

        /// <summary>
        /// Only text that parses as a 64-bit integer updates Min and marks the template dirty. For
        /// example, typing "12" then "12a" leaves Min at 12.
        /// </summary>
        void tbAssembliesRangeMin_TextChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;

            long lTempValue = 0;
            if (Int64.TryParse(tbAssembliesRangeMin.Text, out lTempValue))
            {
                DstvTemplate.Min = lTempValue;
                TemplateIsDirty = true;
            }
        }

        /// <summary>
        /// Same rule as the minimum: empty or non-numeric text keeps the previous Max and does not
        /// set the dirty flag.
        /// </summary>
        void tbAssembliesRangeMax_TextChanged(object sender, EventArgs e)
        {
            if (DstvTemplate == null) return;

            long lTempValue = 0;
            if (Int64.TryParse(tbAssembliesRangeMax.Text, out lTempValue))
            {
                DstvTemplate.Max = lTempValue;
                TemplateIsDirty = true;
            }
        }
        #endregion
    }
}
