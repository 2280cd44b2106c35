// Stand-in for the host's bitmap control (AxASTCONTROLSLib.AxAstControls): it shows the picture that Key
// names. The host's pictures are resources of its own program, which are not here, so the box draws a
// frame with the key it would show.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AxASTCONTROLSLib
{
    public class AxAstControls : AxControlBase
    {
        int m_key;

        public AxAstControls()
        {
            SetStyle(ControlStyles.ResizeRedraw, true);
            Size = new Size(200, 200);
        }

        /// <summary>Number of the picture shown.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Key
        {
            get { return m_key; }
            set { m_key = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle frame = ClientRectangle;
            frame.Width -= 1;
            frame.Height -= 1;
            e.Graphics.DrawRectangle(SystemPens.ControlDark, frame);
            if (m_key != 0)
                TextRenderer.DrawText(e.Graphics, "Bitmap " + m_key, Font, ClientRectangle, SystemColors.GrayText,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}
