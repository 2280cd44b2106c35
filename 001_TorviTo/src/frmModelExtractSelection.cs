/*
 * Shows the given model extracts in a single-select list, one row per extract, and hands back the
 * id of the row the user confirms. The constructor fills the list in array order and selects the
 * first row; OK or a double-click maps the selected row index back into the same array and closes
 * the dialog, while Cancel leaves the key at -1.
 */
using System;
using System.Windows.Forms;

namespace TorviTo
{
    /// <summary>
    /// A form to choose the model extract (ModelExtracts of the project database) a template is run on
    /// </summary>
    public class frmModelExtractSelection : Form
    {
        private BomDbModelExtractData[] m_Extracts;
        private int m_nModelExtractKey = -1;
        private ListView lvExtracts;
        private Button btnOk;
        private Button btnCancel;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="strProjectFullPath">model the extracts belong to, shown in the title</param>
        /// <param name="extracts">the extracts to choose from</param>
        public frmModelExtractSelection(string strProjectFullPath, BomDbModelExtractData[] extracts)
        {
            InitializeComponent();
            m_Extracts = extracts;

            Text = BomDbAccess.getPrompt(27127, "Selection") + " - " + strProjectFullPath;
            btnOk.Text = BomDbAccess.getPrompt(27005, "&OK");
            btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");
            // Columns must stay in the order of the cell array built below: id, Name,
            // SelectionApplication, date.
            lvExtracts.Columns.Add("Id", 50);
            lvExtracts.Columns.Add(BomDbAccess.getPrompt(27130, "Name"), 180);
            lvExtracts.Columns.Add(BomDbAccess.getPrompt(27127, "Selection"), 120);
            lvExtracts.Columns.Add("Date", 120);

            foreach (BomDbModelExtractData extract in extracts)
                lvExtracts.Items.Add(new ListViewItem(new string[] { extract.id.ToString(), extract.Name, extract.SelectionApplication, extract.date }));
            if (lvExtracts.Items.Count > 0)
                lvExtracts.Items[0].Selected = true;
        }

        /// <summary>
        /// The key of the chosen extract, -1 when none was chosen
        /// </summary>
        public int getModelExtractKey()
        {
            return m_nModelExtractKey;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // With no row selected, OK does nothing and the dialog stays open.
            if (lvExtracts.SelectedIndices.Count == 0)
                return;
            // Row index equals array index only because rows are added in array order and the list
            // is not sorted; sorting the view would break this mapping.
            m_nModelExtractKey = m_Extracts[lvExtracts.SelectedIndices[0]].id;
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            this.lvExtracts = new ListView();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lvExtracts.Location = new System.Drawing.Point(12, 12);
            this.lvExtracts.Size = new System.Drawing.Size(480, 200);
            this.lvExtracts.View = View.Details;
            this.lvExtracts.FullRowSelect = true;
            this.lvExtracts.MultiSelect = false;
            this.lvExtracts.HideSelection = false;
            this.lvExtracts.DoubleClick += new EventHandler(this.btnOk_Click);
            this.btnOk.Location = new System.Drawing.Point(336, 222);
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(417, 222);
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(504, 257);
            this.Controls.AddRange(new Control[] { this.lvExtracts, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ResumeLayout(false);
        }
    }
}
