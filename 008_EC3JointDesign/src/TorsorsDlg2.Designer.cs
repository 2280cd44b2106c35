namespace EC3JointDesign
{
    partial class TorsorsDlg2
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TorsorsDlg2));
            this.btnDelLoading2 = new System.Windows.Forms.Button();
            this.btnAddLoading2 = new System.Windows.Forms.Button();
            this.btnDelLoading = new System.Windows.Forms.Button();
            this.btnAddLoading = new System.Windows.Forms.Button();
            this.axTorsors2 = new AxASTCONTROLSLib.AxAstOCXGrid();
            this.axTorsors = new AxASTCONTROLSLib.AxAstOCXGrid();
            this.btnDelLoading3 = new System.Windows.Forms.Button();
            this.btnAddLoading3 = new System.Windows.Forms.Button();
            this.axTorsors3 = new AxASTCONTROLSLib.AxAstOCXGrid();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors3)).BeginInit();
            this.SuspendLayout();
            // 
            // btnDelLoading2
            // 
            resources.ApplyResources(this.btnDelLoading2, "btnDelLoading2");
            this.btnDelLoading2.Name = "btnDelLoading2";
            this.btnDelLoading2.UseVisualStyleBackColor = true;
            this.btnDelLoading2.Click += new System.EventHandler(this.btnDelLoading2_Click);
            // 
            // btnAddLoading2
            // 
            resources.ApplyResources(this.btnAddLoading2, "btnAddLoading2");
            this.btnAddLoading2.Name = "btnAddLoading2";
            this.btnAddLoading2.UseVisualStyleBackColor = true;
            this.btnAddLoading2.Click += new System.EventHandler(this.btnAddLoading2_Click);
            // 
            // btnDelLoading
            // 
            resources.ApplyResources(this.btnDelLoading, "btnDelLoading");
            this.btnDelLoading.Name = "btnDelLoading";
            this.btnDelLoading.UseVisualStyleBackColor = true;
            this.btnDelLoading.Click += new System.EventHandler(this.btnDelLoading_Click);
            // 
            // btnAddLoading
            // 
            resources.ApplyResources(this.btnAddLoading, "btnAddLoading");
            this.btnAddLoading.Name = "btnAddLoading";
            this.btnAddLoading.UseVisualStyleBackColor = true;
            this.btnAddLoading.Click += new System.EventHandler(this.btnAddLoading_Click);
            // 
            // axTorsors2
            // 
            resources.ApplyResources(this.axTorsors2, "axTorsors2");
            this.axTorsors2.Name = "axTorsors2";
            this.axTorsors2.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors2.OcxState")));
            this.axTorsors2.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors2_OnGridCellEdited);
            // 
            // axTorsors
            // 
            resources.ApplyResources(this.axTorsors, "axTorsors");
            this.axTorsors.Name = "axTorsors";
            this.axTorsors.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors.OcxState")));
            this.axTorsors.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors_OnGridCellEdited);
            // 
            // btnDelLoading3
            // 
            resources.ApplyResources(this.btnDelLoading3, "btnDelLoading3");
            this.btnDelLoading3.Name = "btnDelLoading3";
            this.btnDelLoading3.UseVisualStyleBackColor = true;
            this.btnDelLoading3.Click += new System.EventHandler(this.btnDelLoading3_Click);
            // 
            // btnAddLoading3
            // 
            resources.ApplyResources(this.btnAddLoading3, "btnAddLoading3");
            this.btnAddLoading3.Name = "btnAddLoading3";
            this.btnAddLoading3.UseVisualStyleBackColor = true;
            this.btnAddLoading3.Click += new System.EventHandler(this.btnAddLoading3_Click);
            // 
            // axTorsors3
            // 
            resources.ApplyResources(this.axTorsors3, "axTorsors3");
            this.axTorsors3.Name = "axTorsors3";
            this.axTorsors3.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors3.OcxState")));
            this.axTorsors3.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors3_OnGridCellEdited);
            // 
            // TorsorsDlg2
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.btnDelLoading3);
            this.Controls.Add(this.btnAddLoading3);
            this.Controls.Add(this.axTorsors3);
            this.Controls.Add(this.btnDelLoading2);
            this.Controls.Add(this.btnAddLoading2);
            this.Controls.Add(this.btnDelLoading);
            this.Controls.Add(this.btnAddLoading);
            this.Controls.Add(this.axTorsors2);
            this.Controls.Add(this.axTorsors);
            this.Name = "TorsorsDlg2";
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors3)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnDelLoading2;
        private System.Windows.Forms.Button btnAddLoading2;
        private System.Windows.Forms.Button btnDelLoading;
        private System.Windows.Forms.Button btnAddLoading;
        private AxASTCONTROLSLib.AxAstOCXGrid axTorsors2;
        private AxASTCONTROLSLib.AxAstOCXGrid axTorsors;
        private System.Windows.Forms.Button btnDelLoading3;
        private System.Windows.Forms.Button btnAddLoading3;
        private AxASTCONTROLSLib.AxAstOCXGrid axTorsors3;



    }
}
