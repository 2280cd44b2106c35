namespace AutoConnectionConfig {
    partial class MainForm {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.treeImageList = new System.Windows.Forms.ImageList(this.components);
            this.listView1 = new System.Windows.Forms.ListView();
            this.treeMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.propertiesMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.useMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.copyMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.importMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.helpMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.propertiesStripButton = new System.Windows.Forms.ToolStripButton();
            this.useStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.copyStripButton = new System.Windows.Forms.ToolStripButton();
            this.deleteStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.importStripButton = new System.Windows.Forms.ToolStripButton();
            this.exportStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.helpStripButton = new System.Windows.Forms.ToolStripButton();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.toolStripImageList = new System.Windows.Forms.ImageList(this.components);
            this.btnUse = new System.Windows.Forms.Button();
            this.autoConnectionProfilesTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionProfilesTableAdapter();
            this.autoConnectionCategoriesTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionCategoriesTableAdapter();
            this.autoConnectionCategoriesItemsDescTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionCategoriesItemsDescTableAdapter();
            this.autoConnectionConfigTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionConfigTableAdapter();
            this.autoConnectionGeomConditionsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionGeomConditionsTableAdapter();
            this.autoConnectionInputObjectCondItemsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionInputObjectCondItemsTableAdapter();
            this.autoConnectionInputObjectCondSetTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionInputObjectCondSetTableAdapter();
            this.autoConnectionInputObjectsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionInputObjectsTableAdapter();
            this.autoConnectionInputSetTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionInputSetTableAdapter();
            this.autoConnectionModelRolesTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionModelRolesTableAdapter();
            this.autoConnectionModelRolesItemsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionModelRolesItemsTableAdapter();
            this.autoConnectionObjectsOrderForJointsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionObjectsOrderForJointsTableAdapter();
            this.autoConnectionParamSetItemsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionParamSetItemsTableAdapter();
            this.autoConnectionCategoriesItemsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionCategoriesItemsTableAdapter();
            this.autoConnectionRuleSettingsGeneralTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionRuleSettingsGeneralTableAdapter();
            this.autoConnectionRuleSettingsProfilesTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionRuleSettingsProfilesTableAdapter();
            this.autoConnectionRuleSettingsCategoriesTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionRuleSettingsCategoriesTableAdapter();
            this.autoConnectionRuleSettingsConfigurationsTableAdapter = new AutoConnectionConfig.dsAdvanceTableAdapters.AutoConnectionRuleSettingsConfigurationsTableAdapter();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.toolStrip2.SuspendLayout();
            this.treeMenuStrip.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.toolStrip2);
            this.splitContainer1.Panel1.Controls.Add(this.treeView1);
            // 
            // splitContainer1.Panel2
            // 
            resources.ApplyResources(this.splitContainer1.Panel2, "splitContainer1.Panel2");
            this.splitContainer1.Panel2.Controls.Add(this.listView1);
            // 
            // toolStrip2
            // 
            resources.ApplyResources(this.toolStrip2, "toolStrip2");
            this.toolStrip2.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.toolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton1,
            this.toolStripButton2});
            this.toolStrip2.Name = "toolStrip2";
            // 
            // toolStripButton1
            // 
            resources.ApplyResources(this.toolStripButton1, "toolStripButton1");
            this.toolStripButton1.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripButton1.Checked = true;
            this.toolStripButton1.CheckOnClick = true;
            this.toolStripButton1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton1.Margin = new System.Windows.Forms.Padding(2);
            this.toolStripButton1.Name = "toolStripButton1";
            this.toolStripButton1.Click += new System.EventHandler(this.toolStripButton_Click);
            // 
            // toolStripButton2
            // 
            resources.ApplyResources(this.toolStripButton2, "toolStripButton2");
            this.toolStripButton2.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripButton2.CheckOnClick = true;
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton2.Margin = new System.Windows.Forms.Padding(2);
            this.toolStripButton2.Name = "toolStripButton2";
            this.toolStripButton2.Click += new System.EventHandler(this.toolStripButton_Click);
            // 
            // treeView1
            // 
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.ImageList = this.treeImageList;
            this.treeView1.Name = "treeView1";
            this.treeView1.PathSeparator = "##%##";
            this.treeView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeView1.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeView1_NodeMouseClick);
            // 
            // treeImageList
            // 
            this.treeImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("treeImageList.ImageStream")));
            this.treeImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.treeImageList.Images.SetKeyName(0, "icon_det.ico");
            this.treeImageList.Images.SetKeyName(1, "AdvanceSteel.ico");
            this.treeImageList.Images.SetKeyName(2, "DetailStyleGroup.ico");
            this.treeImageList.Images.SetKeyName(3, "ico00007.ico");
            this.treeImageList.Images.SetKeyName(4, "ast22c632a.bmp");
            // 
            // listView1
            // 
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.Name = "listView1";
            this.listView1.SmallImageList = this.treeImageList;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // treeMenuStrip
            // 
            this.treeMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.propertiesMenuItem,
            this.useMenuItem,
            this.toolStripSeparator1,
            this.copyMenuItem,
            this.deleteMenuItem,
            this.toolStripSeparator2,
            this.importMenuItem,
            this.exportMenuItem,
            this.toolStripSeparator3,
            this.helpMenuItem});
            this.treeMenuStrip.Name = "contextMenuStrip1";
            resources.ApplyResources(this.treeMenuStrip, "treeMenuStrip");
            this.treeMenuStrip.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.treeMenuStrip_ItemClicked);
            // 
            // propertiesMenuItem
            // 
            resources.ApplyResources(this.propertiesMenuItem, "propertiesMenuItem");
            this.propertiesMenuItem.Name = "propertiesMenuItem";
            // 
            // useMenuItem
            // 
            resources.ApplyResources(this.useMenuItem, "useMenuItem");
            this.useMenuItem.Name = "useMenuItem";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // copyMenuItem
            // 
            resources.ApplyResources(this.copyMenuItem, "copyMenuItem");
            this.copyMenuItem.Name = "copyMenuItem";
            // 
            // deleteMenuItem
            // 
            resources.ApplyResources(this.deleteMenuItem, "deleteMenuItem");
            this.deleteMenuItem.Name = "deleteMenuItem";
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // importMenuItem
            // 
            resources.ApplyResources(this.importMenuItem, "importMenuItem");
            this.importMenuItem.Name = "importMenuItem";
            // 
            // exportMenuItem
            // 
            resources.ApplyResources(this.exportMenuItem, "exportMenuItem");
            this.exportMenuItem.Name = "exportMenuItem";
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // helpMenuItem
            // 
            resources.ApplyResources(this.helpMenuItem, "helpMenuItem");
            this.helpMenuItem.Name = "helpMenuItem";
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.propertiesStripButton,
            this.useStripButton,
            this.toolStripSeparator4,
            this.copyStripButton,
            this.deleteStripButton,
            this.toolStripSeparator5,
            this.importStripButton,
            this.exportStripButton,
            this.toolStripSeparator6,
            this.helpStripButton});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // propertiesStripButton
            // 
            this.propertiesStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.propertiesStripButton, "propertiesStripButton");
            this.propertiesStripButton.Name = "propertiesStripButton";
            this.propertiesStripButton.Click += new System.EventHandler(this.propertiesStripButton_Click);
            // 
            // useStripButton
            // 
            this.useStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.useStripButton, "useStripButton");
            this.useStripButton.Name = "useStripButton";
            this.useStripButton.Click += new System.EventHandler(this.OnUse);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            // 
            // copyStripButton
            // 
            this.copyStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.copyStripButton, "copyStripButton");
            this.copyStripButton.Name = "copyStripButton";
            this.copyStripButton.Click += new System.EventHandler(this.copyStripButton_Click);
            // 
            // deleteStripButton
            // 
            this.deleteStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.deleteStripButton, "deleteStripButton");
            this.deleteStripButton.Name = "deleteStripButton";
            this.deleteStripButton.Click += new System.EventHandler(this.deleteStripButton_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
            // 
            // importStripButton
            // 
            this.importStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.importStripButton, "importStripButton");
            this.importStripButton.Name = "importStripButton";
            this.importStripButton.Click += new System.EventHandler(this.importStripButton_Click);
            // 
            // exportStripButton
            // 
            this.exportStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.exportStripButton, "exportStripButton");
            this.exportStripButton.Name = "exportStripButton";
            this.exportStripButton.Click += new System.EventHandler(this.exportStripButton_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
            // 
            // helpStripButton
            // 
            this.helpStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.helpStripButton, "helpStripButton");
            this.helpStripButton.Name = "helpStripButton";
            this.helpStripButton.Click += new System.EventHandler(this.helpStripButton_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            resources.ApplyResources(this.btnApply, "btnApply");
            this.btnApply.Name = "btnApply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // toolStripImageList
            // 
            this.toolStripImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.toolStripImageList, "toolStripImageList");
            this.toolStripImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // btnUse
            // 
            resources.ApplyResources(this.btnUse, "btnUse");
            this.btnUse.Name = "btnUse";
            this.btnUse.UseVisualStyleBackColor = true;
            this.btnUse.Click += new System.EventHandler(this.OnUse);
            // 
            // autoConnectionProfilesTableAdapter
            //
            this.autoConnectionProfilesTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionCategoriesTableAdapter
            // 
            this.autoConnectionCategoriesTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionCategoriesItemsDescTableAdapter
            // 
            this.autoConnectionCategoriesItemsDescTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionConfigTableAdapter
            // 
            this.autoConnectionConfigTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionGeomConditionsTableAdapter
            // 
            this.autoConnectionGeomConditionsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionInputObjectCondItemsTableAdapter
            // 
            this.autoConnectionInputObjectCondItemsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionInputObjectCondSetTableAdapter
            // 
            this.autoConnectionInputObjectCondSetTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionInputObjectsTableAdapter
            // 
            this.autoConnectionInputObjectsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionInputSetTableAdapter
            // 
            this.autoConnectionInputSetTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionModelRolesTableAdapter
            // 
            this.autoConnectionModelRolesTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionModelRolesItemsTableAdapter
            // 
            this.autoConnectionModelRolesItemsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionObjectsOrderForJointsTableAdapter
            // 
            this.autoConnectionObjectsOrderForJointsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionParamSetItemsTableAdapter
            // 
            this.autoConnectionParamSetItemsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionCategoriesItemsTableAdapter
            // 
            this.autoConnectionCategoriesItemsTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionRuleSettingsGeneralTableAdapter
            // 
            this.autoConnectionRuleSettingsGeneralTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionRuleSettingsProfilesTableAdapter
            // 
            this.autoConnectionRuleSettingsProfilesTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionRuleSettingsCategoriesTableAdapter
            // 
            this.autoConnectionRuleSettingsCategoriesTableAdapter.ClearBeforeFill = true;
            // 
            // autoConnectionRuleSettingsConfigurationsTableAdapter
            // 
            this.autoConnectionRuleSettingsConfigurationsTableAdapter.ClearBeforeFill = true;
            // 
            // MainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnUse);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.toolStrip1);
            this.Controls.Add(this.splitContainer1);
            this.HelpButton = true;
            this.MinimizeBox = false;
            this.Name = "MainForm";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            this.treeMenuStrip.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton propertiesStripButton;
        private System.Windows.Forms.TreeView treeView1;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnApply;
        private dsAdvanceTableAdapters.AutoConnectionProfilesTableAdapter autoConnectionProfilesTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionCategoriesTableAdapter autoConnectionCategoriesTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionCategoriesItemsDescTableAdapter autoConnectionCategoriesItemsDescTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionConfigTableAdapter autoConnectionConfigTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionGeomConditionsTableAdapter autoConnectionGeomConditionsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionInputObjectCondItemsTableAdapter autoConnectionInputObjectCondItemsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionInputObjectCondSetTableAdapter autoConnectionInputObjectCondSetTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionInputObjectsTableAdapter autoConnectionInputObjectsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionInputSetTableAdapter autoConnectionInputSetTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionModelRolesTableAdapter autoConnectionModelRolesTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionModelRolesItemsTableAdapter autoConnectionModelRolesItemsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionObjectsOrderForJointsTableAdapter autoConnectionObjectsOrderForJointsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionParamSetItemsTableAdapter autoConnectionParamSetItemsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionCategoriesItemsTableAdapter autoConnectionCategoriesItemsTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionRuleSettingsGeneralTableAdapter autoConnectionRuleSettingsGeneralTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionRuleSettingsProfilesTableAdapter autoConnectionRuleSettingsProfilesTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionRuleSettingsCategoriesTableAdapter autoConnectionRuleSettingsCategoriesTableAdapter;
        private dsAdvanceTableAdapters.AutoConnectionRuleSettingsConfigurationsTableAdapter autoConnectionRuleSettingsConfigurationsTableAdapter;
        private System.Windows.Forms.ToolStripButton useStripButton;
        private System.Windows.Forms.ToolStripButton copyStripButton;
        private System.Windows.Forms.ToolStripButton deleteStripButton;
        private System.Windows.Forms.ToolStripButton importStripButton;
        private System.Windows.Forms.ToolStripButton exportStripButton;
        private System.Windows.Forms.ToolStripButton helpStripButton;
        private System.Windows.Forms.ImageList treeImageList;
        private System.Windows.Forms.Button btnUse;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ContextMenuStrip treeMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem useMenuItem;
        private System.Windows.Forms.ToolStripMenuItem propertiesMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem copyMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem exportMenuItem;
        private System.Windows.Forms.ToolStripMenuItem importMenuItem;
        private System.Windows.Forms.ToolStripMenuItem helpMenuItem;
        private System.Windows.Forms.ImageList toolStripImageList;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStrip toolStrip2;
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
    }
}
