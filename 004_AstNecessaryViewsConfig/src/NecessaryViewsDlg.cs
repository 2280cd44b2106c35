/*
 * Loads the six view check boxes from the user settings when the dialog is built and writes all
 * six back on OK. Cancel closes without writing, so the stored choice stays as it was.
 */
using System;
using System.Windows.Forms;

namespace AstNecessaryViewsConfig
{
    /// <summary>
    /// The standard views of a part, each with a check box; the choice is kept in the user's settings.
    /// </summary>
    public partial class NecessaryViewsDlg : Form
    {
        public NecessaryViewsDlg()
        {
            InitializeComponent();
            checkBoxFront.Checked = Properties.Settings.Default.FrontView;
            checkBoxTop.Checked = Properties.Settings.Default.TopView;
            checkBoxBottom.Checked = Properties.Settings.Default.BottomView;
            checkBoxLeft.Checked = Properties.Settings.Default.LeftView;
            checkBoxRight.Checked = Properties.Settings.Default.RightView;
            checkBoxBack.Checked = Properties.Settings.Default.BackView;
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            Properties.Settings.Default.FrontView = checkBoxFront.Checked;
            Properties.Settings.Default.TopView = checkBoxTop.Checked;
            Properties.Settings.Default.BottomView = checkBoxBottom.Checked;
            Properties.Settings.Default.LeftView = checkBoxLeft.Checked;
            Properties.Settings.Default.RightView = checkBoxRight.Checked;
            Properties.Settings.Default.BackView = checkBoxBack.Checked;
            // Save persists the user-scoped values so the next dialog, even in a new session,
            // starts with them; without it the changes would last only in this process.
            Properties.Settings.Default.Save();
            this.Close();
        }
    }
}
