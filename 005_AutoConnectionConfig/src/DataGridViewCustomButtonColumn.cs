using System;
using System.Windows.Forms;
using System.Drawing;

namespace AutoConnectionConfig
{
    /// <summary>
    /// DataGridViewButtonColumn that is visible but not enabled.
    /// </summary>
    public class DataGridViewCustomButtonColumn : DataGridViewButtonColumn
    {

        /// <summary>
        /// Constructs a new DataGridViewCustomButtonColumn.
        /// </summary>
        public DataGridViewCustomButtonColumn()
        {
            // Every cell in this column is created by cloning this template, so each one gets the
            // Enabled property and the custom painting.
            this.CellTemplate = new DataGridViewCustomButtonCell();
        }
    }

    /// <summary>
    /// DataGridViewButtonCell that is visible but may not be enabled.
    /// </summary>
    public class DataGridViewCustomButtonCell : DataGridViewButtonCell
    {

        /// <summary>
        /// Set to true in the constructor, so a new cell starts enabled.
        /// </summary>
        private bool enabledValue;

        /// <summary>
        /// Gets or sets whether the button is enabled.
        /// </summary>
        public bool Enabled
        {
            get
            {
                return enabledValue;
            }
            set
            {
                // Long hard-coding because of bug with column resizing in DataGridView.
                if (enabledValue != value)
                {
                    enabledValue = value;
                    // Writing a placeholder and then an empty string makes the Value really
                    // change, which makes the grid repaint the cell after Enabled flips.
                    this.Value = "-";
                    this.Value = "";
                    // A disabled button is also made read-only so the grid won't treat it as
                    // editable.
                    this.ReadOnly = !value; //ReadOnly controls if the DataGrid can be selected...
                }
            }
        }

        /// <summary>
        /// Clones a DataGridViewCustomButtonCell
        /// </summary>
        /// <returns>A clone of the cell.</returns>
        public override object Clone()
        {
            // base.Clone copies only the fields the base cell knows about, so Enabled is copied
            // here by hand.
            DataGridViewCustomButtonCell cell = (DataGridViewCustomButtonCell)base.Clone();
            cell.Enabled = this.Enabled;
            return cell;
        }


        /// <summary>
        /// Constructs a new DataGridViewCustomButtonCell.
        /// </summary>
        public DataGridViewCustomButtonCell()
        {
            enabledValue = true;
        }

        /// <summary>
        /// Paints a DataGridViewCustomButtonCell.
        /// </summary>
        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates elementState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            // This is a square of side cellBounds.Height - 3, centred horizontally in the cell.
            // For a cell 80 wide and 20 high at X = 0, the square is 17 by 17 with X = 40 - 10 =
            // 30 and Y = cellBounds.Y + 1.
            Rectangle warningIconPlacement = new Rectangle();
            warningIconPlacement.Height = cellBounds.Height - 3;
            warningIconPlacement.Width = cellBounds.Height - 3;
            warningIconPlacement.X = cellBounds.X + (cellBounds.Width / 2) - (cellBounds.Height / 2);
            warningIconPlacement.Y = cellBounds.Y + 1;

            // A disabled cell is painted entirely here, and the base paint is skipped so the
            // normal clickable look never appears.
            if (!enabledValue)
            {
                // Pretty much copy mostly what the base class does:
                if ((paintParts & DataGridViewPaintParts.Background) == DataGridViewPaintParts.Background)
                {
                    SolidBrush cellBackground = new SolidBrush(cellStyle.BackColor);
                    graphics.FillRectangle(cellBackground, cellBounds);
                    cellBackground.Dispose();
                }
                if ((paintParts & DataGridViewPaintParts.Border) == DataGridViewPaintParts.Border)
                {
                    PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle);
                }

                // Update the cellBounds to account for adjustments in painting the button
                Rectangle buttonArea = cellBounds;
                // The button is inset by the border widths, so it does not paint over the border
                // drawn just above.
                Rectangle buttonAdjustment = this.BorderWidths(advancedBorderStyle);
                buttonArea.X += buttonAdjustment.X;
                buttonArea.Y += buttonAdjustment.Y;
                buttonArea.Height -= buttonAdjustment.Height;
                buttonArea.Width -= buttonAdjustment.Width;

                // Draw the disabled button.                
                ButtonRenderer.DrawButton(graphics, buttonArea, System.Windows.Forms.VisualStyles.PushButtonState.Disabled);

                // Draw the disabled button text. 
                if (this.FormattedValue is String)
                {
                    TextRenderer.DrawText(graphics, (string)this.FormattedValue, this.DataGridView.Font, buttonArea, SystemColors.GrayText);
                }
                // The icon is drawn last so it sits on top of the button face and its text.
                // Disabled cells get the error icon and enabled cells get the WinLogo icon.
                graphics.DrawIcon(System.Drawing.SystemIcons.Error, warningIconPlacement);
            }
            else
            {
                // Draw the cell as usual.
                base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
                graphics.DrawIcon(System.Drawing.SystemIcons.WinLogo, warningIconPlacement);
            }
        }
    }
}
