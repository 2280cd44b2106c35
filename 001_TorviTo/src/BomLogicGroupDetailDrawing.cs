/*
 * Writes the detail drawing stored in DetailDrawing as a flat run of XML elements for a logic
 * group. writeGroupAttributes reads m_myItem, so the drawing must be assigned through the property
 * before any output is written.
 */
namespace TorviTo
{
	public class BomLogicGroupDetailDrawing : BomLogicGroup
	{
		protected BomDetailDrawing m_myItem;

		public BomLogicGroupDetailDrawing(LogicGroupType nType) : base(nType)
		{
		}

		public BomDetailDrawing DetailDrawing
		{
		set
		{
			m_myItem = value;
		}
		get
		{
			return m_myItem;
		}
		}

		/// <summary>
		/// Elements are written in a fixed order, each as a child of whatever element the caller
		/// has open; none of them gets unit formatting.
		/// </summary>
		public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			writer.WriteElementString("DDrawingName", m_myItem.FileName);
			writer.WriteElementString("DDrawingIssueDate", m_myItem.IssueDate);
			writer.WriteElementString("DDrawingType", m_myItem.DrawingTypeName);
			writer.WriteElementString("DRevisionMark", m_myItem.RevisionMark);
			writer.WriteElementString("DRevisionDate", m_myItem.RevisionDate);
			writer.WriteElementString("DDrawingPath", m_myItem.FileLocation);
			writer.WriteElementString("DDrawingNumber", m_myItem.DrawingNumber);
			writer.WriteElementString("DPrototypeName", m_myItem.PrototypeName);
			// DDrawingMPs and DDrawingSPs are always written empty, so the elements are present
			// but carry no value.
			writer.WriteElementString("DDrawingMPs", "");
			writer.WriteElementString("DDrawingSPs", "");
			writer.WriteElementString("DDrawingDate", m_myItem.FileDate);
			writer.WriteElementString("DDrawingUpdateStatus", m_myItem.UpdateStatus);
			// MTOC takes the group class name kept by the base group, not a value from the
			// drawing.
			writer.WriteElementString("MTOC", m_strClassName);
			writer.WriteElementString("DRevisionAuthor", m_myItem.RevisionAuthor);
			writer.WriteElementString("DRevisionDescription", m_myItem.RevisionDescription);
		}
	}
}
