/*
 * Dialog that asks for a copy name and whether the copy goes to the model or to the active
 * project. OK is enabled only while the name is unused at the chosen destination. The caller
 * supplies the existing names for each destination as dictionaries, and ValidateText rechecks them
 * on form load, on every edit of the name and on every radio click. After the dialog closes with
 * OK, the caller reads the choice back through copyName and Destination.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Remoting.Lifetime;
using System.Windows.Forms;
using System.Data.Odbc;

namespace AutoConnectionConfig
{
    /// <summary>
    /// Dialog asking for the name and the destination of a copy.
    /// </summary>
    /// <seealso cref=" System.Windows.Forms.Form" />
    public class Copy : Form
    {
        /// <summary>
        /// Names already used in the model; checked when radioButton1 is selected.
        /// </summary>
        private Dictionary<int, string> m_dicUsrNames;
        /// <summary>
        /// Names already used in the active project; checked when radioButton2, the default choice,
        /// is selected.
        /// </summary>
        private Dictionary<int, string> m_dicProjNames;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.RadioButton radioButton2;
        private System.Windows.Forms.RadioButton radioButton1;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btnCancel;

        public string copyName
        {
            get { return this.txtName.Text; }
            protected set { this.txtName.Text = value; }
        }

        /// <summary>
        /// A checked radioButton1 maps to the model and any other state to the active project; the
        /// setter keeps the two buttons opposite.
        /// </summary>
        public DSCROOTSCOMLib.eDSN Destination
        {
            get
            {
                if (radioButton1.Checked)
                    return DSCROOTSCOMLib.eDSN.dsn_MODEL;
                else
                    return DSCROOTSCOMLib.eDSN.dsn_ACTIVEPROJECT;
            }
            protected set
            {
                this.radioButton1.Checked = value == DSCROOTSCOMLib.eDSN.dsn_MODEL;
                this.radioButton2.Checked = !this.radioButton1.Checked;
            }
        }

        public Copy(Dictionary<int, string> _dicUsrNames, Dictionary<int, string> _dicProjNames, string _name)
        {
            this.InitializeComponent();

            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);

            m_dicUsrNames = _dicUsrNames;
            m_dicProjNames = _dicProjNames;
            txtName.Text = _name;
            Localize();
        }

        private void Localize()
        {
            lblName.Text = dbReaderUtility.get_GUIPRP(35114);
            btnOk.Text = dbReaderUtility.get_GUIPRP(35102);
            btnCancel.Text = dbReaderUtility.get_GUIPRP(35103);
            groupBox1.Text = dbReaderUtility.get_GUIPRP(35123);
            radioButton1.Text = dbReaderUtility.get_GUIPRP(35112);
            radioButton2.Text = dbReaderUtility.get_GUIPRP(35113);
        }

        private void txtName_TextChanged(object sender, EventArgs e)
        {
            ValidateText();
        }

        private void ValidateText()
        {
            // Matching is against the dictionary values with default string equality, so it is
            // case-sensitive. With "Pipe" among the user names and the model selected, "Pipe"
            // disables OK but "pipe" leaves it enabled.
            bool found = false;

            if (this.radioButton1.Checked)
            {
                found = m_dicUsrNames.ContainsValue(txtName.Text);
            }
            else
            {
                found = m_dicProjNames.ContainsValue(txtName.Text);
            }
            this.btnOk.Enabled = !found; //in AddOpsDesc the form is diabled if you exist the name.
        }

        private void radio_Click(object sender, EventArgs e)
        {
            ValidateText();
        }

        /// <summary>
        /// Forces the model destination. Setting Checked from code raises no Click event, so the
        /// name is rechecked by Copy_Load only if this runs before the form is shown.
        /// </summary>
        public void disableProjectCombo()
        {
            this.radioButton2.Enabled = false;
            this.radioButton1.Checked = true;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // btnOk carries DialogResult.OK, so ShowDialog still returns OK after this Close.
            this.Close();
        }

        private void Copy_Load(object sender, EventArgs e)
        {
            this.ValidateText();
        }

        #region Wizard generated code!!
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Copy));
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radioButton2 = new System.Windows.Forms.RadioButton();
            this.radioButton1 = new System.Windows.Forms.RadioButton();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            this.txtName.TextChanged += new System.EventHandler(this.txtName_TextChanged);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.radioButton2);
            this.groupBox1.Controls.Add(this.radioButton1);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // radioButton2
            // 
            resources.ApplyResources(this.radioButton2, "radioButton2");
            this.radioButton2.Checked = true;
            this.radioButton2.Name = "radioButton2";
            this.radioButton2.TabStop = true;
            this.radioButton2.UseVisualStyleBackColor = true;
            this.radioButton2.Click += new System.EventHandler(this.radio_Click);
            // 
            // radioButton1
            // 
            resources.ApplyResources(this.radioButton1, "radioButton1");
            this.radioButton1.Name = "radioButton1";
            this.radioButton1.UseVisualStyleBackColor = true;
            this.radioButton1.Click += new System.EventHandler(this.radio_Click);
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // Copy
            // 
            this.AcceptButton = this.btnOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.lblName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Copy";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.Copy_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
