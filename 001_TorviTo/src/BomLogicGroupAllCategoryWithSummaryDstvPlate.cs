/*
 * Adds an SArea element after everything the DSTV summary base group writes, formatted with the
 * area unit and its trim-last-zeros setting.
 */
namespace TorviTo
{
	public class BomLogicGroupAllCategoryWithSummaryDstvPlate : BomLogicGroupAllCategoryWithSummaryDstv
	{
		public BomLogicGroupAllCategoryWithSummaryDstvPlate(LogicGroupType nType) : base(nType)
		{
		}

		public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			base.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
			// m_SArea comes from the base class; it is written after the base call, so SArea is
			// the last element of the group.
			writer.WriteElementString("SArea", bomUnits.astUnitOfArea.getDisplayString(m_SArea, bomUnits.TrimLastZeros));
		}
	}
}
