namespace CyvaBex
{
    partial class DoubleGussetParametersDlg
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DoubleGussetParametersDlg));
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axCutBack1 = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckCutBack1 = new System.Windows.Forms.CheckBox();
            this.button1 = new System.Windows.Forms.Button();
            this.axCutBack2 = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckCutBack2 = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack2)).BeginInit();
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
            // axCutBack1
            // 
            this.axCutBack1.Location = new System.Drawing.Point(12, 89);
            this.axCutBack1.Name = "axCutBack1";
            this.axCutBack1.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCutBack1.OcxState")));
            this.axCutBack1.Size = new System.Drawing.Size(300, 22);
            this.axCutBack1.TabIndex = 6;
            this.axCutBack1.ValueChanged += new System.EventHandler(this.axCutBack1_ValueChanged);
            // 
            // axCheckCutBack1
            // 
            this.axCheckCutBack1.AutoSize = true;
            this.axCheckCutBack1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckCutBack1.Location = new System.Drawing.Point(318, 89);
            this.axCheckCutBack1.Name = "axCheckCutBack1";
            this.axCheckCutBack1.Size = new System.Drawing.Size(15, 14);
            this.axCheckCutBack1.TabIndex = 7;
            this.axCheckCutBack1.UseVisualStyleBackColor = true;
            this.axCheckCutBack1.CheckedChanged += new System.EventHandler(this.axCheckCutBack1_CheckedChanged);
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
            // axCutBack2
            // 
            this.axCutBack2.Location = new System.Drawing.Point(12, 111);
            this.axCutBack2.Name = "axCutBack2";
            this.axCutBack2.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCutBack2.OcxState")));
            this.axCutBack2.Size = new System.Drawing.Size(300, 22);
            this.axCutBack2.TabIndex = 9;
            this.axCutBack2.ValueChanged += new System.EventHandler(this.axCutBack2_ValueChanged);
            // 
            // axCheckCutBack2
            // 
            this.axCheckCutBack2.AutoSize = true;
            this.axCheckCutBack2.Location = new System.Drawing.Point(318, 116);
            this.axCheckCutBack2.Name = "axCheckCutBack2";
            this.axCheckCutBack2.Size = new System.Drawing.Size(80, 17);
            this.axCheckCutBack2.TabIndex = 10;
            this.axCheckCutBack2.Text = "checkBox1";
            this.axCheckCutBack2.UseVisualStyleBackColor = true;
            this.axCheckCutBack2.CheckedChanged += new System.EventHandler(this.axCheckCutBack2_CheckedChanged);
            // 
            // DoubleGussetParametersDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(337, 218);
            this.Controls.Add(this.axCheckCutBack2);
            this.Controls.Add(this.axCutBack2);
            this.Controls.Add(this.axCheckCutBack1);
            this.Controls.Add(this.axCutBack1);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DoubleGussetParametersDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Double Gusset Settings";
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private AxASTCONTROLSLib.AxAstUnitControl axCutBack1;
        private System.Windows.Forms.CheckBox axCheckCutBack1;
        private System.Windows.Forms.Button button1;
        private AxASTCONTROLSLib.AxAstUnitControl axCutBack2;
        private System.Windows.Forms.CheckBox axCheckCutBack2;
    }
}
