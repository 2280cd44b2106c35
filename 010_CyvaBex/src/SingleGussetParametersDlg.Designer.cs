namespace CyvaBex
{
    partial class SingleGussetParametersDlg
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SingleGussetParametersDlg));
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axCutBack = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckCutBack = new System.Windows.Forms.CheckBox();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack)).BeginInit();
            this.SuspendLayout();
            // 
            // axBolts
            // 
            this.axBolts.Location = new System.Drawing.Point(12, 12);
            this.axBolts.Name = "axBolts";
            this.axBolts.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBolts.OcxState")));
            this.axBolts.Size = new System.Drawing.Size(300, 77);
            this.axBolts.TabIndex = 4;
            this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_BoltDiameterChanged);
            this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
            this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_BoltMaterialChanged);
            this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
            // 
            // axCheckBolts
            // 
            this.axCheckBolts.AutoSize = true;
            this.axCheckBolts.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckBolts.Location = new System.Drawing.Point(318, 12);
            this.axCheckBolts.Name = "axCheckBolts";
            this.axCheckBolts.Size = new System.Drawing.Size(15, 14);
            this.axCheckBolts.TabIndex = 5;
            this.axCheckBolts.UseVisualStyleBackColor = true;
            this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
            // 
            // axCutBack
            // 
            this.axCutBack.Location = new System.Drawing.Point(12, 89);
            this.axCutBack.Name = "axCutBack";
            this.axCutBack.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCutBack.OcxState")));
            this.axCutBack.Size = new System.Drawing.Size(300, 22);
            this.axCutBack.TabIndex = 6;
            this.axCutBack.ValueChanged += new System.EventHandler(this.axCutBack_ValueChanged);
            // 
            // axCheckCutBack
            // 
            this.axCheckCutBack.AutoSize = true;
            this.axCheckCutBack.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckCutBack.Location = new System.Drawing.Point(318, 89);
            this.axCheckCutBack.Name = "axCheckCutBack";
            this.axCheckCutBack.Size = new System.Drawing.Size(15, 14);
            this.axCheckCutBack.TabIndex = 7;
            this.axCheckCutBack.UseVisualStyleBackColor = true;
            this.axCheckCutBack.CheckedChanged += new System.EventHandler(this.axCheckCutBack_CheckedChanged);
            // 
            // button1
            // 
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.button1.Location = new System.Drawing.Point(159, 36);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(46, 19);
            this.button1.TabIndex = 8;
            this.button1.TabStop = false;
            this.button1.Text = "Cancel";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // SingleGussetParametersDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(337, 218);
            this.Controls.Add(this.axCheckCutBack);
            this.Controls.Add(this.axCutBack);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SingleGussetParametersDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Single Gusset Settings";
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private AxASTCONTROLSLib.AxAstUnitControl axCutBack;
        private System.Windows.Forms.CheckBox axCheckCutBack;
        private System.Windows.Forms.Button button1;
    }
}
