/*
 * A bolt logic item that inherits all of its behaviour unchanged.
 */
namespace TorviTo
{
	public class BomLogicItemBoltSite : BomLogicItemBolt
	{
		public BomLogicItemBoltSite(LogicItemType nType, BomItem bomItem) : base(nType, bomItem)
		{
		}
	}
}
