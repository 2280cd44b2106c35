namespace CyvaBex
{
    partial class NAStandardDlg
    {
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NAStandardDlg));
            this.cbBoltThreadCond = new System.Windows.Forms.ComboBox();
            this.lblBoltThreadCondition = new System.Windows.Forms.Label();
            this.lblWeldElectrode = new System.Windows.Forms.Label();
            this.cbWeldElectrode = new System.Windows.Forms.ComboBox();
            this.cbDesignStandard = new System.Windows.Forms.ComboBox();
            this.lblDesignStandard = new System.Windows.Forms.Label();
            this.lblUniformLoad = new System.Windows.Forms.Label();
            this.cbUniformLoad = new System.Windows.Forms.ComboBox();
            this.lblUFLType = new System.Windows.Forms.Label();
            this.cbUFLType = new System.Windows.Forms.ComboBox();
            this.lblMomentType = new System.Windows.Forms.Label();
            this.cbMomentType = new System.Windows.Forms.ComboBox();
            this.gbMoment = new System.Windows.Forms.GroupBox();
            this.gbShear = new System.Windows.Forms.GroupBox();
            this.lblBoltCheckingMethod = new System.Windows.Forms.Label();
            this.cbBoltCheckingMethod = new System.Windows.Forms.ComboBox();
            this.lblAxialType = new System.Windows.Forms.Label();
            this.gbAxial = new System.Windows.Forms.GroupBox();
            this.cbAxialType = new System.Windows.Forms.ComboBox();
            this.gbReport = new System.Windows.Forms.GroupBox();
            this.lbReportFormat = new System.Windows.Forms.Label();
            this.cbReportFormat = new System.Windows.Forms.ComboBox();
            this.gbMoment.SuspendLayout();
            this.gbShear.SuspendLayout();
            this.gbAxial.SuspendLayout();
            this.gbReport.SuspendLayout();
            this.SuspendLayout();
            // 
            // cbBoltThreadCond
            // 
            this.cbBoltThreadCond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBoltThreadCond.FormattingEnabled = true;
            this.cbBoltThreadCond.Items.AddRange(new object[] {
            resources.GetString("cbBoltThreadCond.Items"),
            resources.GetString("cbBoltThreadCond.Items1")});
            resources.ApplyResources(this.cbBoltThreadCond, "cbBoltThreadCond");
            this.cbBoltThreadCond.Name = "cbBoltThreadCond";
            this.cbBoltThreadCond.SelectedIndexChanged += new System.EventHandler(this.cbBoltThreadCond_SelectedIndexChanged);
            // 
            // lblBoltThreadCondition
            // 
            resources.ApplyResources(this.lblBoltThreadCondition, "lblBoltThreadCondition");
            this.lblBoltThreadCondition.Name = "lblBoltThreadCondition";
            // 
            // lblWeldElectrode
            // 
            resources.ApplyResources(this.lblWeldElectrode, "lblWeldElectrode");
            this.lblWeldElectrode.Name = "lblWeldElectrode";
            // 
            // cbWeldElectrode
            // 
            this.cbWeldElectrode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbWeldElectrode.FormattingEnabled = true;
            this.cbWeldElectrode.Items.AddRange(new object[] {
            resources.GetString("cbWeldElectrode.Items"),
            resources.GetString("cbWeldElectrode.Items1"),
            resources.GetString("cbWeldElectrode.Items2"),
            resources.GetString("cbWeldElectrode.Items3"),
            resources.GetString("cbWeldElectrode.Items4"),
            resources.GetString("cbWeldElectrode.Items5")});
            resources.ApplyResources(this.cbWeldElectrode, "cbWeldElectrode");
            this.cbWeldElectrode.Name = "cbWeldElectrode";
            this.cbWeldElectrode.SelectedIndexChanged += new System.EventHandler(this.cbWeldElectrode_SelectedIndexChanged);
            // 
            // cbDesignStandard
            // 
            this.cbDesignStandard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbDesignStandard.FormattingEnabled = true;
            this.cbDesignStandard.Items.AddRange(new object[] {
            resources.GetString("cbDesignStandard.Items"),
            resources.GetString("cbDesignStandard.Items1")});
            resources.ApplyResources(this.cbDesignStandard, "cbDesignStandard");
            this.cbDesignStandard.Name = "cbDesignStandard";
            this.cbDesignStandard.SelectedIndexChanged += new System.EventHandler(this.cbDesignStandard_SelectedIndexChanged);
            // 
            // lblDesignStandard
            // 
            resources.ApplyResources(this.lblDesignStandard, "lblDesignStandard");
            this.lblDesignStandard.Name = "lblDesignStandard";
            // 
            // lblUniformLoad
            // 
            resources.ApplyResources(this.lblUniformLoad, "lblUniformLoad");
            this.lblUniformLoad.Name = "lblUniformLoad";
            // 
            // cbUniformLoad
            // 
            this.cbUniformLoad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbUniformLoad.FormattingEnabled = true;
            this.cbUniformLoad.Items.AddRange(new object[] {
            resources.GetString("cbUniformLoad.Items"),
            resources.GetString("cbUniformLoad.Items1")});
            resources.ApplyResources(this.cbUniformLoad, "cbUniformLoad");
            this.cbUniformLoad.Name = "cbUniformLoad";
            this.cbUniformLoad.SelectedIndexChanged += new System.EventHandler(this.cbUniformLoad_SelectedIndexChanged);
            // 
            // lblUFLType
            // 
            resources.ApplyResources(this.lblUFLType, "lblUFLType");
            this.lblUFLType.Name = "lblUFLType";
            // 
            // cbUFLType
            // 
            this.cbUFLType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbUFLType.FormattingEnabled = true;
            this.cbUFLType.Items.AddRange(new object[] {
            resources.GetString("cbUFLType.Items"),
            resources.GetString("cbUFLType.Items1")});
            resources.ApplyResources(this.cbUFLType, "cbUFLType");
            this.cbUFLType.Name = "cbUFLType";
            this.cbUFLType.SelectedIndexChanged += new System.EventHandler(this.cbUFLType_SelectedIndexChanged);
            // 
            // lblMomentType
            // 
            resources.ApplyResources(this.lblMomentType, "lblMomentType");
            this.lblMomentType.Name = "lblMomentType";
            // 
            // cbMomentType
            // 
            this.cbMomentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbMomentType.FormattingEnabled = true;
            this.cbMomentType.Items.AddRange(new object[] {
            resources.GetString("cbMomentType.Items"),
            resources.GetString("cbMomentType.Items1")});
            resources.ApplyResources(this.cbMomentType, "cbMomentType");
            this.cbMomentType.Name = "cbMomentType";
            this.cbMomentType.SelectedIndexChanged += new System.EventHandler(this.cbMomentType_SelectedIndexChanged);
            // 
            // gbMoment
            // 
            this.gbMoment.Controls.Add(this.lblMomentType);
            this.gbMoment.Controls.Add(this.cbMomentType);
            resources.ApplyResources(this.gbMoment, "gbMoment");
            this.gbMoment.Name = "gbMoment";
            this.gbMoment.TabStop = false;
            // 
            // gbShear
            // 
            this.gbShear.Controls.Add(this.lblUniformLoad);
            this.gbShear.Controls.Add(this.cbUniformLoad);
            this.gbShear.Controls.Add(this.lblUFLType);
            this.gbShear.Controls.Add(this.cbUFLType);
            resources.ApplyResources(this.gbShear, "gbShear");
            this.gbShear.Name = "gbShear";
            this.gbShear.TabStop = false;
            // 
            // lblBoltCheckingMethod
            // 
            resources.ApplyResources(this.lblBoltCheckingMethod, "lblBoltCheckingMethod");
            this.lblBoltCheckingMethod.Name = "lblBoltCheckingMethod";
            // 
            // cbBoltCheckingMethod
            // 
            this.cbBoltCheckingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBoltCheckingMethod.FormattingEnabled = true;
            this.cbBoltCheckingMethod.Items.AddRange(new object[] {
            resources.GetString("cbBoltCheckingMethod.Items"),
            resources.GetString("cbBoltCheckingMethod.Items1")});
            resources.ApplyResources(this.cbBoltCheckingMethod, "cbBoltCheckingMethod");
            this.cbBoltCheckingMethod.Name = "cbBoltCheckingMethod";
            this.cbBoltCheckingMethod.SelectedIndexChanged += new System.EventHandler(this.cbBoltCheckingMethod_SelectedIndexChanged);
            // 
            // lblAxialType
            // 
            resources.ApplyResources(this.lblAxialType, "lblAxialType");
            this.lblAxialType.Name = "lblAxialType";
            // 
            // gbAxial
            // 
            this.gbAxial.Controls.Add(this.lblAxialType);
            this.gbAxial.Controls.Add(this.cbAxialType);
            resources.ApplyResources(this.gbAxial, "gbAxial");
            this.gbAxial.Name = "gbAxial";
            this.gbAxial.TabStop = false;
            // 
            // cbAxialType
            // 
            this.cbAxialType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAxialType.FormattingEnabled = true;
            this.cbAxialType.Items.AddRange(new object[] {
            resources.GetString("cbAxialType.Items"),
            resources.GetString("cbAxialType.Items1")});
            resources.ApplyResources(this.cbAxialType, "cbAxialType");
            this.cbAxialType.Name = "cbAxialType";
            // 
            // gbReport
            // 
            this.gbReport.Controls.Add(this.lbReportFormat);
            this.gbReport.Controls.Add(this.cbReportFormat);
            this.gbReport.Controls.Add(this.lblDesignStandard);
            this.gbReport.Controls.Add(this.cbDesignStandard);
            resources.ApplyResources(this.gbReport, "gbReport");
            this.gbReport.Name = "gbReport";
            this.gbReport.TabStop = false;
            // 
            // lbReportFormat
            // 
            resources.ApplyResources(this.lbReportFormat, "lbReportFormat");
            this.lbReportFormat.Name = "lbReportFormat";
            // 
            // cbReportFormat
            // 
            this.cbReportFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbReportFormat.FormattingEnabled = true;
            this.cbReportFormat.Items.AddRange(new object[] {
            resources.GetString("cbReportFormat.Items"),
            resources.GetString("cbReportFormat.Items1")});
            resources.ApplyResources(this.cbReportFormat, "cbReportFormat");
            this.cbReportFormat.Name = "cbReportFormat";
            this.cbReportFormat.SelectedIndexChanged += new System.EventHandler(this.cbReportFormat_SelectedIndexChanged);
            // 
            // NAStandardDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.gbReport);
            this.Controls.Add(this.gbAxial);
            this.Controls.Add(this.cbBoltCheckingMethod);
            this.Controls.Add(this.lblBoltCheckingMethod);
            this.Controls.Add(this.gbShear);
            this.Controls.Add(this.gbMoment);
            this.Controls.Add(this.lblWeldElectrode);
            this.Controls.Add(this.cbWeldElectrode);
            this.Controls.Add(this.lblBoltThreadCondition);
            this.Controls.Add(this.cbBoltThreadCond);
            this.Name = "NAStandardDlg";
            this.gbMoment.ResumeLayout(false);
            this.gbMoment.PerformLayout();
            this.gbShear.ResumeLayout(false);
            this.gbShear.PerformLayout();
            this.gbAxial.ResumeLayout(false);
            this.gbAxial.PerformLayout();
            this.gbReport.ResumeLayout(false);
            this.gbReport.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ComboBox cbBoltThreadCond;
        private System.Windows.Forms.Label lblBoltThreadCondition;
        private System.Windows.Forms.Label lblWeldElectrode;
        private System.Windows.Forms.ComboBox cbWeldElectrode;
        private System.Windows.Forms.ComboBox cbDesignStandard;
        private System.Windows.Forms.Label lblDesignStandard;
        private System.Windows.Forms.Label lblUniformLoad;
        private System.Windows.Forms.ComboBox cbUniformLoad;
        private System.Windows.Forms.Label lblUFLType;
        private System.Windows.Forms.ComboBox cbUFLType;
        private System.Windows.Forms.Label lblMomentType;
        private System.Windows.Forms.ComboBox cbMomentType;
        private System.Windows.Forms.GroupBox gbMoment;
        private System.Windows.Forms.GroupBox gbShear;
        private System.Windows.Forms.Label lblBoltCheckingMethod;
        private System.Windows.Forms.ComboBox cbBoltCheckingMethod;
        private System.Windows.Forms.Label lblAxialType;
        private System.Windows.Forms.GroupBox gbAxial;
        private System.Windows.Forms.ComboBox cbAxialType;
        private System.Windows.Forms.GroupBox gbReport;
        private System.Windows.Forms.Label lbReportFormat;
        private System.Windows.Forms.ComboBox cbReportFormat;
    }
}
