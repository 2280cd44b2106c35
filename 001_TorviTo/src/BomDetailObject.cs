/*
 * Holds descriptive text fields for one detail drawing as a BOM item; the constructor sets the
 * item's type to the detail object kind.
 */
namespace TorviTo
{
	public class BomDetailObject : BomItem
	{
		public BomDetailObject()
		{	
			m_nType = eSteelObjects.kDetail;
		}

		public string DetailScale;
		public string Title;
		public string Status;
		public string ChangedOn;
		public string DetailName;
		public eDrawingType DrawingType;
		public string DrawingTypeName;
		public string DrawingStyle;
		public string ProcessName;
		public string ParentDrawingName;
		public string ObjectMPNum;
		public string ObjectSPNum;
	}
}
