/*
 * Renders a joint's moment-rotation characteristic as a JPEG image written to a given path. The
 * constructor only stores the resistance, rotation and stiffness values with default sizes, and
 * DrawDiagram does all the work in one pass. It formats the labels, measures them on a throwaway
 * bitmap to size the left and right margins, then draws on a second, larger bitmap. Moment and
 * rotation values are rescaled by powers of ten into small integers so they fit a 300 by 300 pixel
 * plot area, and some label positions shift where they would overlap. The moment unit symbol comes
 * from the joint's units manager, reached through the stored module.
 */
using System;
using System.Linq;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace EC3JointDesign
{
    // EC3 - Diagram of moment-rotation characteristic of the joint
    internal class MomentRotationDiagram
    {
        #region Variables

        /// <summary>
        /// Design moment resistance; its full and two-thirds values set the heights of the two
        /// levels of the plotted characteristic.
        /// </summary>
        private double m_dMjRd;
        /// <summary>
        /// Multiplied by 10000 during drawing before being scaled to pixel offsets along the
        /// x-axis.
        /// </summary>
        private double m_dPhiEl;
        private double m_dPhiPl;
        /// <summary>
        /// Secant and initial stiffness values appear only in labels; the slopes of the drawn
        /// stiffness lines come from the rotation and moment points instead.
        /// </summary>
        private double m_dSj;
        private double m_dSjIni;
        private string m_sOutputPath;

        /// <summary>
        /// Plot size in pixels. DiagramDrawing adds the measured margins to these fields in place,
        /// so after a call they hold the full image size and a later call starts from that larger
        /// size.
        /// </summary>
        private int m_nDimX;
        private int m_nDimY;
        private int m_nLineThickness;
        /// <summary>
        /// Fixed top and bottom margin; the left and right margins start at the same value but are
        /// replaced by label widths during drawing.
        /// </summary>
        private int m_nMargins;
        private int m_nMargins_Left;
        private int m_nMargins_Right;

        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Used only to reach the joint whose units manager supplies the moment unit symbol.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

        #endregion

        #region Constructor

        /// <summary>
        /// Only stores arguments and sets defaults; nothing is drawn until DrawDiagram is called.
        /// </summary>
        public MomentRotationDiagram(AstSTEELAUTOMATIONLib.INodeStressAppModule _pCurSMRule, UnitsManager UM, string _sOutputPath, double _dMjRd, double _dPhiEl, double _dPhiPl, double _dSj, double _dSjIni)
        {
            m_sOutputPath = _sOutputPath;
            m_dMjRd = _dMjRd;
            m_dPhiEl = _dPhiEl;
            m_dPhiPl = _dPhiPl;
            m_dSj = _dSj;
            m_dSjIni = _dSjIni;

            // Default dimensions of the diagram (without the margins)
            m_nDimX = 300;
            m_nDimY = 300;

            // Default margins
            m_nMargins = 40;
            m_nMargins_Left = m_nMargins;
            m_nMargins_Right = m_nMargins;

            // Default line thickness
            m_nLineThickness = 2;

            m_UnitFormattableString = new UnitFormattableString(UM);
            m_pCurSMRule = _pCurSMRule;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Builds and saves the whole image in one call; exceptions from drawing or file creation
        /// reach the caller.
        /// </summary>
        public void DrawDiagram()
        {
            DiagramDrawing();
        }

        #endregion

        #region Properties

        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        #endregion

        #region Methods

        private void DiagramDrawing()
        {
            try
            {
                // Definition of the diagram's fonts
                Font Ft_Normal = new Font("Arial", 8f);
                Font Ft_ForMoment = new Font("Arial", 9f, FontStyle.Bold);

                // Create a bitmap of the desired size
                Bitmap img = new Bitmap(m_nDimX, m_nDimY);

                // Draw on graphic plane of the created bitmap
                Graphics gr = Graphics.FromImage(img);

                // Store original dimensions of the diagram
                int iDimX_Org = m_nDimX;
                int iDimY_Org = m_nDimY;

                // *******************************************************************
                // Store the required values in strings
                // *******************************************************************

                #region Store values

                // Force units
                AstSTEELAUTOMATIONLib.IStressModuleJoint Joint = m_pCurSMRule.Joint;
                AstSTEELAUTOMATIONLib.IUnitsManager UnitsManager = Joint.Units;
                // A fresh unit object is passed to getUnitOfMoment and then read for its symbol.
                AstSTEELAUTOMATIONLib.IUnit Unit_Moment = (AstSTEELAUTOMATIONLib.IUnit)new DSCROOTSCOMLib.UnitClass();
                UnitsManager.getUnitOfMoment(Unit_Moment);

                // String regarding the unit of bending moments
                string sMoment = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_M"], Unit_Moment.getSymbol());

                // String for the design bending resistance of the joint
                string sMjRd = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_MjRD"], m_dMjRd).Replace(Unit_Moment.getSymbol(), "");

                // String for an 2/3 value of the design bending resistance of the joint
                string sMjRd_2_3 = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_MjRD2"], 2.0 / 3.0 * m_dMjRd).Replace(Unit_Moment.getSymbol(), "");

                // String for the ultimate plastic resistance of the joint
                string sPhi = Prompts.Instance["JMomentRotationDiagram_PHI"];
                // The prompts use the placeholder PHI, which is swapped here for the Greek letter.
                sPhi = sPhi.Replace("PHI", "Φ");

                // String for the plastic rotation capacity of the joint
                string sPhi_jPl = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_PHI_jPl"], m_dPhiPl);
                sPhi_jPl = sPhi_jPl.Replace("PHI", "Φ");

                // String for the elastic rotation capacity of the joint
                string sPhi_jEl = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_PHI_jEl"], m_dPhiEl);
                sPhi_jEl = sPhi_jEl.Replace("PHI", "Φ");

                // String for the secant rotational stiffness of the joint
                string sSj = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_Sj"], m_dSj);

                // String for the initial rotational stiffness of the joint
                string sSjIni = GenericString.Format(Prompts.Instance["JMomentRotationDiagram_SjIni"], m_dSjIni);

                #endregion
                
                // *******************************************************************
                // Calculate and update dimensions of the diagram
                // *******************************************************************

                #region Calculate and update dimensions

                double fMoment = gr.MeasureString(sMoment, Ft_ForMoment).Width;
                double fMjRd = gr.MeasureString(sMjRd, Ft_Normal).Width;
                double fMjRd_2_3 = gr.MeasureString(sMjRd_2_3, Ft_Normal).Width;
                double fPhi = gr.MeasureString(sPhi, Ft_ForMoment).Width;
                double fSjIni = gr.MeasureString(sSjIni, Ft_Normal).Width;

                // Find the largest left indent
                m_nMargins_Left = ((int)Math.Max(fMoment, Math.Max(fMjRd, fMjRd_2_3))) + 1;
                m_nMargins_Right = ((int)(fPhi) + (int)fSjIni);

                // Calculate new dimensions of the diagram
                m_nDimX += m_nMargins_Left + m_nMargins_Right;
                m_nDimY += 2 * m_nMargins;

                // Update the object to new dimensions. Clear the graphic object from the previous drawing.
                img = new Bitmap(m_nDimX, m_nDimY);
                gr = Graphics.FromImage(img);
                gr.CompositingQuality = CompositingQuality.HighSpeed;

                #endregion
                
                // *******************************************************************
                // Graph drawing
                // *******************************************************************

                #region Diagram drawing

                // Clear the diagram's background by white color
                SolidBrush sBrush_Background = new SolidBrush(Color.White);
                gr.FillRectangle(sBrush_Background, 0, 0, m_nDimX, m_nDimY); // Fill the blank diagram with white color

                // GDI+ y grows downward, so the origin is the bottom-left corner of the plot and
                // larger moments get smaller y values.
                Point pDiagramBase = new Point(m_nMargins_Left, m_nDimY - m_nMargins);      // Point of the diagram base
                Point pDiagramBaseMaxX = new Point(m_nDimX - m_nMargins_Right, m_nDimY - m_nMargins); // Maximum coordinates of the diagram (X)
                Point pDiagramBaseMaxY = new Point(m_nMargins_Left, m_nMargins); // Maximum coordinates of the diagram (Y)

                // Integer division happens before conversion, so 300/100 gives exactly 3 pixels
                // per scaled unit; a size not divisible by 100 would be truncated.
                double fScaleX = iDimX_Org / 100;
                double fScaleY = iDimY_Org / 100;

                int iMjRD = (int)m_dMjRd;
                int iMjRD_2_3 = (int)(2.0 / 3.0 * m_dMjRd);

                // Modify the scaling coefficients to maximize the drawing (use it if only values of the same order are used)
                if (iMjRD > 9999)
                {
                    iMjRD /= 1000;
                    iMjRD_2_3 /= 1000;
                }
                else if (iMjRD > 999)
                {
                    iMjRD /= 100;
                    iMjRD_2_3 /= 100;
                }
                else if (iMjRD > 99)
                {
                    iMjRD /= 10;
                    iMjRD_2_3 /= 10;

                    // Adjust while changing dividors
                    if ((int)(10 / (iMjRD / 10 + 1)) == 1)
                    {
                        fScaleY = fScaleY + (iMjRD / 10 + 1) / fScaleY;
                    }
                    else
                        fScaleY = fScaleY * (int)(10 / (iMjRD / 10 + 1));
                }
                else if (iMjRD >= 0 && iMjRD < 10)
                {
                    iMjRD *= 10;
                    iMjRD_2_3 *= 10;
                }

                // Points for the bending moment
                Point pMjRD = new Point (pDiagramBase.X, (int)Math.Abs(pDiagramBase.Y - (iMjRD * fScaleY)));
                Point pMjRD_2_3 = new Point(pDiagramBase.X, (int)Math.Abs(pDiagramBase.Y - (iMjRD_2_3 * fScaleY)));

                // Values for the bending moment on y-axis
                SolidBrush sBrush_Black = new SolidBrush(Color.Black);
                // Labels are right-aligned against the left margin and vertically centred on their
                // level.
                gr.DrawString(sMjRd, Ft_Normal, sBrush_Black, (float)m_nMargins_Left - ((int)fMjRd),
                    Math.Abs(pMjRD.Y - gr.MeasureString(sMjRd, Ft_Normal).Height / 2));
                gr.DrawString(sMjRd_2_3, Ft_Normal, sBrush_Black, (float)m_nMargins_Left - ((int)fMjRd_2_3),
                    Math.Abs(pMjRD_2_3.Y - gr.MeasureString(sMjRd_2_3, Ft_Normal).Height / 2));
                // iYMoment is the lower on screen of the two label tops. When it lies above where
                // a centred axis title would start, the title is centred on the top margin line.
                // Otherwise the title is lifted so its bottom ends two pixels above that line.
                int iYMoment = Math.Max(pMjRD.Y - ((int)gr.MeasureString(sMjRd, Ft_Normal).Height / 2), pMjRD_2_3.Y - (int)gr.MeasureString(sMjRd_2_3, Ft_Normal).Height / 2);

                // Set new graphics if collision is on
                if(iYMoment < m_nMargins - gr.MeasureString(sMoment, Ft_ForMoment).Height / 2)
                {
                    gr.DrawString(sMoment, Ft_ForMoment, sBrush_Black, (float)m_nMargins_Left - ((int)fMoment),
                    Math.Abs(m_nMargins - gr.MeasureString(sMoment, Ft_ForMoment).Height / 2));
                }
                else
                {                    
                    gr.DrawString(sMoment, Ft_ForMoment, sBrush_Black, (float)m_nMargins_Left - ((int)fMoment),
                    Math.Abs(m_nMargins - gr.MeasureString(sMoment, Ft_ForMoment).Height - 2));
                }

                // Scale for rotations
                int iPhiEl = (int)(m_dPhiEl * 10000);
                int iPhiPl = (int)(m_dPhiPl * 10000);

                // Modify the scale to maximize the drawing
                if (iPhiPl > 9999)
                {
                    iPhiPl /= 1000;
                    iPhiEl /= 1000;
                }
                else if (iPhiPl > 999)
                {
                    iPhiPl /= 100;
                    iPhiEl /= 100;
                }
                else if (iPhiPl > 99)
                {
                    iPhiPl /= 10;
                    iPhiEl /= 10;
                }
                else if (iPhiPl >= 0 && iPhiPl < 10)
                {
                    iPhiPl *= 10;
                    iPhiEl *= 10;
                }

                // Points for the rotation capacities
                int iTest = (int)(gr.MeasureString(sPhi_jEl, Ft_Normal).Width - (fScaleX * iPhiPl - (fScaleX * iPhiEl)));

                int iShiftPhiPl = 8;
                if (iTest < 0)
                {
                    iTest = 8;
                }
                else
                {
                    iTest = iTest + 8;
                    iShiftPhiPl = 8;
                }
                Point pPhiElPoint = new Point((int)Math.Abs(pDiagramBase.X + fScaleX * iPhiEl), pDiagramBase.Y);
                Point pPhiPlPoint = new Point((int)Math.Abs(pDiagramBase.X + fScaleX * iPhiPl), pDiagramBase.Y);

                // Values for the rotation capacities on the x-axis
                gr.DrawString(sPhi_jEl, Ft_Normal, sBrush_Black, pPhiElPoint.X - iTest, pDiagramBase.Y + 4);
                gr.DrawString(sPhi_jPl, Ft_Normal, sBrush_Black, pPhiPlPoint.X - iShiftPhiPl, pDiagramBase.Y + 4);
                // This is the right end of whichever rotation label reaches further. If it stays
                // left of the plot's right edge, the Φ title shares their row; otherwise the title
                // drops one label height lower.
                int iXRotation = Math.Max(pPhiElPoint.X - iTest + (int)gr.MeasureString(sPhi_jEl, Ft_Normal).Width, pPhiPlPoint.X - iShiftPhiPl + (int)gr.MeasureString(sPhi_jPl, Ft_Normal).Width);

                // Write a new header if the previous overlaps 
                if(iXRotation < m_nDimX - m_nMargins_Right)
                {
                    gr.DrawString(sPhi, Ft_ForMoment, sBrush_Black, m_nDimX - m_nMargins_Right, pDiagramBase.Y + 4);                    
                }
                else
                {
                    gr.DrawString(sPhi, Ft_ForMoment, sBrush_Black, m_nDimX - m_nMargins_Right, pDiagramBase.Y + 4 + gr.MeasureString(sPhi_jPl, Ft_Normal).Height);
                }

                // Required lines
                Point pLine1_P1 = new Point(pPhiElPoint.X, pMjRD_2_3.Y);
                Point pLine1_P2 = new Point(pPhiPlPoint.X, pMjRD.Y);

                Pen pDashedLinePen = new Pen(Color.Black, m_nLineThickness);
                pDashedLinePen.DashStyle = DashStyle.Dash;
                gr.DrawLine(pDashedLinePen, pPhiElPoint, pLine1_P1);
                gr.DrawLine(pDashedLinePen, pMjRD_2_3, pLine1_P1);
                gr.DrawLine(pDashedLinePen, pPhiPlPoint, pLine1_P2);
                gr.DrawLine(pDashedLinePen, pMjRD, pLine1_P2);

                // X max is the plot boarder of the points are outside it
                int iXMaxPoint = pDiagramBaseMaxY.Y;
                if (Math.Abs(iXMaxPoint - pLine1_P2.Y) < 10) iXMaxPoint -= 10;

                // Extends the line from the origin through P1 to that height in integer
                // arithmetic, throwing DivideByZeroException if P1 lies on the x-axis. Example:
                // origin (50,340), P1 (80,196) and target y 40 give x = 50 + (-300·30)/(-144) =
                // 112.
                int iXMax_Line1 = pDiagramBase.X + (iXMaxPoint - pDiagramBase.Y) * (pLine1_P1.X - pDiagramBase.X) / (pLine1_P1.Y - pDiagramBase.Y);
                // The secant line normally ends two label heights below the top of the plot. If
                // the plastic corner is higher than that, the end moves to two label heights above
                // the top, and x is recomputed along the line from the origin through P2.
                int iMargin = pDiagramBaseMaxY.Y + (int)((float)2 * gr.MeasureString(sSj, Ft_Normal).Height);

                // Secent stifness
                int iYMax_Line2 = pDiagramBase.X + (iMargin - pDiagramBase.Y) * (pLine1_P2.X - pDiagramBase.X) / (pLine1_P2.Y - pDiagramBase.Y);

                // Try to write the secant stifness above the previous line
                if (pMjRD.Y < iMargin)
                {
                    iMargin = pDiagramBaseMaxY.Y - (int)((float)2 * gr.MeasureString(sSj, Ft_Normal).Height);
                    iYMax_Line2 = pDiagramBase.X + (iMargin - pDiagramBase.Y) * (pLine1_P2.X - pDiagramBase.X) / (pLine1_P2.Y - pDiagramBase.Y);
                }

                // Secant stifness is outside the diaram area
                if (iYMax_Line2 + 3 > (m_nMargins_Left + iDimX_Org))
                {
                    int iYMax_Line2_Temp = pDiagramBase.Y + (pDiagramBaseMaxX.X - pDiagramBase.X) * (pLine1_P2.Y - pDiagramBase.Y) / (pLine1_P2.X - pDiagramBase.X);
                    if (iYMax_Line2_Temp > 0)
                    {
                        iYMax_Line2 = pDiagramBaseMaxX.X;
                        iMargin = iYMax_Line2_Temp;
                    }

                }

                // Initial stifness is outside the diaram area
                if (iXMax_Line1 + 3 > (m_nMargins_Left + iDimX_Org))
                {
                    int iXMax_Line1_Temp = pDiagramBase.Y + (pDiagramBaseMaxX.X - pDiagramBase.X) * (pLine1_P1.Y - pDiagramBase.Y) / (pLine1_P1.X - pDiagramBase.X);
                    int iYMaxPointTemp = iXMax_Line1_Temp;
                    if (iXMax_Line1_Temp > 0)
                    {
                        iXMax_Line1 = pDiagramBaseMaxX.X;
                        iXMaxPoint = iYMaxPointTemp;
                    }
                }

                iXMax_Line1 = Math.Abs(iXMax_Line1);
                iYMax_Line2 = Math.Abs(iYMax_Line2);

                // Max points of the lines
                Point pLine2MaxPoint_Sj_Ini = new Point(iXMax_Line1, iXMaxPoint);
                Point pLine2MaxPoint_Sj_Sec = new Point(iYMax_Line2, iMargin);

                // Grey lines show the stiffnesses: the initial one continues from P1, and the
                // secant one runs from the origin through P2 to its end point. Each label is
                // written just right of its line end, centred vertically.
                Pen pLinePen = new Pen(Color.DarkGray, m_nLineThickness);
                gr.DrawLine(pLinePen, pLine1_P1, pLine2MaxPoint_Sj_Ini);
                gr.DrawLine(pLinePen, pDiagramBase, pLine1_P2);
                gr.DrawLine(pLinePen, pLine1_P2, pLine2MaxPoint_Sj_Sec);

                gr.DrawString(sSjIni, Ft_Normal, sBrush_Black, pLine2MaxPoint_Sj_Ini.X + 1, Math.Abs(pLine2MaxPoint_Sj_Ini.Y - (int)(gr.MeasureString(sSjIni, Ft_Normal).Height / 2)));
                gr.DrawString(sSj, Ft_Normal, sBrush_Black, pLine2MaxPoint_Sj_Sec.X + 1, Math.Abs(pLine2MaxPoint_Sj_Sec.Y - (int)(gr.MeasureString(sSj, Ft_Normal).Height / 2)));

                // The red polyline is the characteristic itself: straight to the elastic corner,
                // straight to the plastic corner, then flat at the resistance to the plot's right
                // edge.
                Pen pLine3Pen = new Pen(Color.Red, m_nLineThickness);
                gr.DrawLine(pLine3Pen, pDiagramBase, pLine1_P1);
                gr.DrawLine(pLine3Pen, pLine1_P1, pLine1_P2);
                gr.DrawLine(pLine3Pen, pLine1_P2, new Point(pDiagramBaseMaxX.X, pMjRD.Y));

                // Axis drawing
                Pen pAxisPen = new Pen(Color.Black, m_nLineThickness);
                AdjustableArrowCap customCap = new AdjustableArrowCap(5, 5, false);
                pAxisPen.StartCap = LineCap.Square;
                pAxisPen.CustomEndCap = customCap;
                gr.DrawLine(pAxisPen, pDiagramBase, pDiagramBaseMaxX); // x-Axis
                gr.DrawLine(pAxisPen, pDiagramBase, pDiagramBaseMaxY); // y-Axis

                #endregion

                // Save diagram with the specified name and path
                System.IO.FileStream fs = System.IO.File.Create(m_sOutputPath);
                img.Save(fs, ImageFormat.Jpeg);
                fs.Close();

                // Dispose variables
                sBrush_Background.Dispose();
                pAxisPen.Dispose();
                sBrush_Black.Dispose();
                customCap.Dispose();
                pDashedLinePen.Dispose();
                pLine3Pen.Dispose();
                pLinePen.Dispose();
                gr.Dispose();
            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion
    }
}
