// Stand-in for the host's unit edit control (AxASTCONTROLSLib.AxAstUnitControl): a text box that shows
// DoubleValue and parses what the user types (Enter or leaving the box commits). DoubleValue is held in the
// host's base unit. With Units (the joint's units manager) the text is in its distance unit; without, the
// value is shown as it is held. Which quantity a control edits was kept in its OcxState, which is not here.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace AxASTCONTROLSLib
{
    [DefaultEvent("ValueChanged")]
    public class AxAstUnitControl : AxControlBase
    {
        readonly TextBox m_box = new TextBox();
        double m_value;

        /// <summary>Raised when the user has changed the value (Enter or leaving the box).</summary>
        public event EventHandler ValueChanged;

        public AxAstUnitControl()
        {
            m_box.Dock = DockStyle.Fill;
            m_box.TextAlign = HorizontalAlignment.Right;
            m_box.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) Commit(); };
            m_box.Leave += (s, e) => Commit();
            Controls.Add(m_box);
            Size = new Size(120, 21);
            ShowValue();
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public double DoubleValue
        {
            get { return m_value; }
            set { m_value = value; ShowValue(); }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int IntegerValue
        {
            get { return (int)Math.Round(m_value); }
            set { DoubleValue = value; }
        }

        /// <summary>The joint's units manager, which the dialogs hand on.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ValsaVel.IUnitsManager Units
        {
            get { return m_units; }
            set { m_units = value; ShowValue(); }
        }
        ValsaVel.IUnitsManager m_units;

        void ShowValue()
        {
            AstSTEELAUTOMATIONLib.IUnit unit = DistanceUnit();
            m_box.Text = unit != null ? unit.getDisplayString(m_value, 1) : Math.Round(m_value, 6).ToString("0.######", CultureInfo.CurrentCulture);
        }

        /// <summary>The distance unit of the units manager, null without one.</summary>
        AstSTEELAUTOMATIONLib.IUnit DistanceUnit()
        {
            AstSTEELAUTOMATIONLib.IUnitsManager manager = m_units as AstSTEELAUTOMATIONLib.IUnitsManager;
            if (manager == null)
                return null;
            AstSTEELAUTOMATIONLib.IUnit unit = new DSCROOTSCOMLib.UnitClass();
            manager.getUnitOfDistance(unit);
            return unit;
        }

        void Commit()
        {
            double parsed;
            if (!double.TryParse(m_box.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out parsed)
                && !double.TryParse(m_box.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out parsed))
            {
                ShowValue();
                return;
            }
            AstSTEELAUTOMATIONLib.IUnit unit = DistanceUnit();
            if (unit != null)
                parsed *= unit.getFactor();
            bool changed = parsed != m_value;
            m_value = parsed;
            ShowValue();
            if (changed && ValueChanged != null)
                ValueChanged(this, EventArgs.Empty);
        }
    }
}
