// Stand-in for the host's static database text control (AxASTCONTROLSLib.AxAstStaticDBTextControl): a
// label. Which text of the database it shows was kept in the control's OcxState, which is not here, so it
// shows its Text (empty unless set).
using System.Drawing;
using System.Windows.Forms;

namespace AxASTCONTROLSLib
{
    public class AxAstStaticDBTextControl : AxControlBase
    {
        readonly Label m_label = new Label();

        public AxAstStaticDBTextControl()
        {
            m_label.Dock = DockStyle.Fill;
            m_label.TextAlign = ContentAlignment.MiddleLeft;
            Controls.Add(m_label);
            TextChanged += (s, e) => m_label.Text = Text;
            Size = new Size(200, 21);
        }
    }
}
