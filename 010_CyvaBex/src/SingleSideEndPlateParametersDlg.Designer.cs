namespace CyvaBex
{
	partial class SingleSideEndPlateParametersDlg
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SingleSideEndPlateParametersDlg));
			this.axCheckClearance = new System.Windows.Forms.CheckBox();
			this.axCheckBolts = new System.Windows.Forms.CheckBox();
			this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
			this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
			this.button1 = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
			this.SuspendLayout();
			// 
			// axCheckClearance
			// 
			resources.ApplyResources(this.axCheckClearance, "axCheckClearance");
			this.axCheckClearance.Name = "axCheckClearance";
			this.axCheckClearance.UseVisualStyleBackColor = true;
			this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
			// 
			// axCheckBolts
			// 
			resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
			this.axCheckBolts.Name = "axCheckBolts";
			this.axCheckBolts.UseVisualStyleBackColor = true;
			this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
			// 
			// axClearance
			// 
			resources.ApplyResources(this.axClearance, "axClearance");
			this.axClearance.Name = "axClearance";
			this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
			this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
			// 
			// axBolts
			// 
			resources.ApplyResources(this.axBolts, "axBolts");
			this.axBolts.Name = "axBolts";
			this.axBolts.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBolts.OcxState")));
			this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_BoltDiameterChanged);
			this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_BoltStandardChanged);
			this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_BoltMaterialChanged);
			this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
			// 
			// button1
			// 
			this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.button1, "button1");
			this.button1.Name = "button1";
			this.button1.TabStop = false;
			this.button1.UseVisualStyleBackColor = true;
			// 
			// SingleSideEndPlateParametersDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.button1;
			this.Controls.Add(this.axCheckClearance);
			this.Controls.Add(this.axCheckBolts);
			this.Controls.Add(this.axClearance);
			this.Controls.Add(this.axBolts);
			this.Controls.Add(this.button1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SingleSideEndPlateParametersDlg";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private System.Windows.Forms.CheckBox axCheckClearance;
		private System.Windows.Forms.CheckBox axCheckBolts;
		private AxASTCONTROLSLib.AxAstUnitControl axClearance;
		private AxASTCONTROLSLib.AxBoltStandards axBolts;
		private System.Windows.Forms.Button button1;
	}
}
