/*
 * Dialog that lets the user pick which of up to 25 steel object kinds a report contains, stored as
 * a bit mask where bit i stands for slot i of BomDbAccess.SteelObjectNames. The constructor lists
 * each named slot with its bit's check state. btnOK_Click folds the final checks back into the
 * mask, which is read through PresentItemMask. The ItemCheck handler keeps plain beams exclusive
 * of beams with saw cuts or holes.
 */
using System;
using System.Windows.Forms;

namespace TorviTo
{
	public class frmReportContent : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.CheckedListBox clbReportContent;

        /// <summary>
        /// Set while the code itself changes check states, so clbReportContent_ItemCheck ignores
        /// those changes instead of reacting to its own updates.
        /// </summary>
        private bool m_bSkipItemCheckEvent;
        private int m_nPresentItemMask;

        /// <summary>
        /// List positions of the three beam entries; they stay -1 when the name for that slot is
        /// empty, which switches the exclusion off.
        /// </summary>
        private int m_idxBeam = -1;
        private int m_idxBeamWithHoles = -1;
        private int m_idxBeamWithSawCuts = -1;

        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmReportContent));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.clbReportContent = new System.Windows.Forms.CheckedListBox();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(245, 157);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(326, 157);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // clbReportContent
            // 
            this.clbReportContent.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.clbReportContent.CheckOnClick = true;
            this.clbReportContent.FormattingEnabled = true;
            this.clbReportContent.HorizontalScrollbar = true;
            this.clbReportContent.Location = new System.Drawing.Point(12, 12);
            this.clbReportContent.MultiColumn = true;
            this.clbReportContent.Name = "clbReportContent";
            this.clbReportContent.Size = new System.Drawing.Size(389, 139);
            this.clbReportContent.TabIndex = 23;
            this.clbReportContent.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.clbReportContent_ItemCheck);
            // 
            // frmReportContent
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(413, 192);
            this.Controls.Add(this.clbReportContent);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmReportContent";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Report content";
            this.ResumeLayout(false);

        }
		#endregion


        #region Accessors
        public int PresentItemMask { get { return m_nPresentItemMask; } }
        #endregion Accessors

        #region Constructors / Destructors
        public frmReportContent(int nPresentItemMask, bool bReadOnly)
		{
			//
			// Required for Windows Form Designer support
			//

			InitializeComponent();
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath);
            m_nPresentItemMask = nPresentItemMask;

            this.Text = BomDbAccess.getPrompt(27064, "Report Content");
            btnOK.Text = BomDbAccess.getPrompt(27005, "&OK");
            btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");
            btnOK.Enabled = !bReadOnly;
            clbReportContent.Enabled = !bReadOnly;

            // Only slots with a non-empty name get a row, so list positions can differ from bit
            // numbers; for example, if slot 1 has no name, slot 2 is row 1.
            m_bSkipItemCheckEvent = true;
            for (int i = 0; i < 25; i++)
            {
                if (!string.IsNullOrEmpty(BomDbAccess.SteelObjectNames[i]))
                {
                    CheckState astCheckState = BomUtils.IsItemPresent(m_nPresentItemMask, i) ? CheckState.Checked : CheckState.Unchecked;
                    int index = clbReportContent.Items.Add(BomDbAccess.SteelObjectNames[i], astCheckState);
                    // Remembers where slots 0, 22 and 23 landed, so the ItemCheck handler can find
                    // them by row.
                    switch (i)
                    {
                        case 0: // beam
                            m_idxBeam = index;
                            break;
                        case 22: // beam with saw cuts
                            m_idxBeamWithSawCuts = index;
                            break;
                        case 23: // beam with holes
                            m_idxBeamWithHoles = index;
                            break;
                    }
                }
            }
            m_bSkipItemCheckEvent = false;
		}
        #endregion Constructors / Destructors

        #region Eventhandlers
        private void btnOK_Click(object sender, System.EventArgs e)
        {
			int index = 0;
            // Walks the slots in the same order as the constructor, so the counter index matches
            // each row's position in the list.
            for (int i = 0; i < 25; i++)
            {
                if (!string.IsNullOrEmpty(BomDbAccess.SteelObjectNames[i]))
                {
                    bool bWasPresent = BomUtils.IsItemPresent(m_nPresentItemMask, i);
                    // Only changed rows touch the mask, so adding or subtracting the bit is exact:
                    // unchecking a present slot 3 subtracts 8, and checking it adds 8.
                    if (clbReportContent.GetItemChecked(index) != bWasPresent)
                    {
                        if (bWasPresent)//then must delete
                            m_nPresentItemMask -= (1 << i);
                        else//must add it
                            m_nPresentItemMask += (1 << i);
                    }
                    index++;
                }
            }
        }
        private void clbReportContent_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (m_bSkipItemCheckEvent)
                return;
            if (-1 == m_idxBeam ||
                -1 == m_idxBeamWithHoles ||
                -1 == m_idxBeamWithSawCuts)
                return;
            m_bSkipItemCheckEvent = true;
            // The exclusion runs whichever way the clicked row is changing, so checking or
            // unchecking a plain beam clears both variants, and any change to a variant clears the
            // plain beam.
            if (m_idxBeam == e.Index)
            {
                clbReportContent.SetItemChecked(m_idxBeamWithSawCuts, false);
                clbReportContent.SetItemChecked(m_idxBeamWithHoles, false);
            }
            else if (e.Index == m_idxBeamWithSawCuts || e.Index == m_idxBeamWithHoles)
            {
                clbReportContent.SetItemChecked(m_idxBeam, false);
            }
            m_bSkipItemCheckEvent = false;
        }
        #endregion Eventhandlers
    }
}
