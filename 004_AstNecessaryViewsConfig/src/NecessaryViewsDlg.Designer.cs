namespace AstNecessaryViewsConfig
{
    partial class NecessaryViewsDlg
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
            this.groupBoxViews = new System.Windows.Forms.GroupBox();
            this.checkBoxFront = new System.Windows.Forms.CheckBox();
            this.checkBoxTop = new System.Windows.Forms.CheckBox();
            this.checkBoxBottom = new System.Windows.Forms.CheckBox();
            this.checkBoxLeft = new System.Windows.Forms.CheckBox();
            this.checkBoxRight = new System.Windows.Forms.CheckBox();
            this.checkBoxBack = new System.Windows.Forms.CheckBox();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.groupBoxViews.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxViews
            // 
            this.groupBoxViews.Controls.Add(this.checkBoxFront);
            this.groupBoxViews.Controls.Add(this.checkBoxTop);
            this.groupBoxViews.Controls.Add(this.checkBoxBottom);
            this.groupBoxViews.Controls.Add(this.checkBoxLeft);
            this.groupBoxViews.Controls.Add(this.checkBoxRight);
            this.groupBoxViews.Controls.Add(this.checkBoxBack);
            this.groupBoxViews.Location = new System.Drawing.Point(12, 12);
            this.groupBoxViews.Name = "groupBoxViews";
            this.groupBoxViews.Size = new System.Drawing.Size(260, 112);
            this.groupBoxViews.TabIndex = 0;
            this.groupBoxViews.TabStop = false;
            this.groupBoxViews.Text = "Necessary views";
            // 
            // checkBoxFront
            // 
            this.checkBoxFront.Location = new System.Drawing.Point(16, 24);
            this.checkBoxFront.Name = "checkBoxFront";
            this.checkBoxFront.Size = new System.Drawing.Size(110, 24);
            this.checkBoxFront.TabIndex = 0;
            this.checkBoxFront.Text = "Front view";
            this.checkBoxFront.UseVisualStyleBackColor = true;
            // 
            // checkBoxTop
            // 
            this.checkBoxTop.Location = new System.Drawing.Point(136, 24);
            this.checkBoxTop.Name = "checkBoxTop";
            this.checkBoxTop.Size = new System.Drawing.Size(110, 24);
            this.checkBoxTop.TabIndex = 1;
            this.checkBoxTop.Text = "Top view";
            this.checkBoxTop.UseVisualStyleBackColor = true;
            // 
            // checkBoxBottom
            // 
            this.checkBoxBottom.Location = new System.Drawing.Point(16, 52);
            this.checkBoxBottom.Name = "checkBoxBottom";
            this.checkBoxBottom.Size = new System.Drawing.Size(110, 24);
            this.checkBoxBottom.TabIndex = 2;
            this.checkBoxBottom.Text = "Bottom view";
            this.checkBoxBottom.UseVisualStyleBackColor = true;
            // 
            // checkBoxLeft
            // 
            this.checkBoxLeft.Location = new System.Drawing.Point(136, 52);
            this.checkBoxLeft.Name = "checkBoxLeft";
            this.checkBoxLeft.Size = new System.Drawing.Size(110, 24);
            this.checkBoxLeft.TabIndex = 3;
            this.checkBoxLeft.Text = "Left view";
            this.checkBoxLeft.UseVisualStyleBackColor = true;
            // 
            // checkBoxRight
            // 
            this.checkBoxRight.Location = new System.Drawing.Point(16, 80);
            this.checkBoxRight.Name = "checkBoxRight";
            this.checkBoxRight.Size = new System.Drawing.Size(110, 24);
            this.checkBoxRight.TabIndex = 4;
            this.checkBoxRight.Text = "Right view";
            this.checkBoxRight.UseVisualStyleBackColor = true;
            // 
            // checkBoxBack
            // 
            this.checkBoxBack.Location = new System.Drawing.Point(136, 80);
            this.checkBoxBack.Name = "checkBoxBack";
            this.checkBoxBack.Size = new System.Drawing.Size(110, 24);
            this.checkBoxBack.TabIndex = 5;
            this.checkBoxBack.Text = "Back view";
            this.checkBoxBack.UseVisualStyleBackColor = true;
            // 
            // buttonOK
            // 
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.Location = new System.Drawing.Point(116, 136);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 25);
            this.buttonOK.TabIndex = 1;
            this.buttonOK.Text = "OK";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(197, 136);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 25);
            this.buttonCancel.TabIndex = 2;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // NecessaryViewsDlg
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(284, 173);
            this.Controls.Add(this.groupBoxViews);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NecessaryViewsDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Necessary views";
            this.groupBoxViews.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBoxViews;
        private System.Windows.Forms.CheckBox checkBoxFront;
        private System.Windows.Forms.CheckBox checkBoxTop;
        private System.Windows.Forms.CheckBox checkBoxBottom;
        private System.Windows.Forms.CheckBox checkBoxLeft;
        private System.Windows.Forms.CheckBox checkBoxRight;
        private System.Windows.Forms.CheckBox checkBoxBack;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
    }
}
