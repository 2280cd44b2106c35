/*
 * Adds an MGroup element ahead of the detail drawing elements written by its base.
 */
namespace TorviTo
{
	public class BomLogicGroupDetailDrawingWithMGroup : BomLogicGroupDetailDrawing
	{
		public BomLogicGroupDetailDrawingWithMGroup(LogicGroupType nType) : base(nType)
		{
		}

		public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			// The drawing file name is written twice, first as MGroup and again as DDrawingName by
			// the base call.
			writer.WriteElementString("MGroup", m_myItem.FileName);
			base.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
		}
	}
}
