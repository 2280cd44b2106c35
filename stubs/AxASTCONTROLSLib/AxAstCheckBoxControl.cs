// Stand-in for the host's check box control (AxASTCONTROLSLib.AxAstCheckBoxControl): a check box whose
// Value the pages read and set; ClickEvent is raised when the user clicks it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AxASTCONTROLSLib
{
    [DefaultEvent("ClickEvent")]
    public class AxAstCheckBoxControl : AxControlBase
    {
        readonly CheckBox m_box = new CheckBox();

        /// <summary>Raised after the user has toggled the box.</summary>
        public event EventHandler ClickEvent;

        public AxAstCheckBoxControl()
        {
            m_box.Dock = DockStyle.Fill;
            m_box.Click += (s, e) => { if (ClickEvent != null) ClickEvent(this, EventArgs.Empty); };
            Controls.Add(m_box);
            Size = new Size(120, 21);
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Value
        {
            get { return m_box.Checked; }
            set { m_box.Checked = value; }
        }
    }
}
