/*
 * Detail-drawing group that writes the base class's group attributes and then adds MName and
 * MGroup, both taken from the drawing type name of m_myItem.
 */
using System.Windows.Forms;
using System.Xml;
using DSCROOTSCOMLib;

namespace TorviTo
{
    /// <summary>
    /// Summary description for BomLogicGroupDetailDrawingWithSections.
    /// </summary>
    public class BomLogicGroupDetailDrawingWithSections : BomLogicGroupDetailDrawing
    {
        /// <summary>
        /// Public index that starts at 0; this class only sets it in the constructor.
        /// </summary>
        public int CurrentDetailObjIndex; 

        public BomLogicGroupDetailDrawingWithSections(LogicGroupType nType)
			:base(nType)
		{
			this.CurrentDetailObjIndex = 0; 
		}

        public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer,
            ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            // The base attributes are written first, so the two elements below follow them in the
            // output.
            base.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
            writer.WriteElementString("MName", m_myItem.DrawingTypeName);
            writer.WriteElementString("MGroup", m_myItem.DrawingTypeName);
        }
    }
}
