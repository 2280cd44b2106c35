/*
 * Shop-bolt logic item that gets all its attribute filling from BomLogicItemBolt; its
 * fillAttributes override only calls the base.
 */
using DSCROOTSCOMLib;

namespace TorviTo
{
    public class BomLogicItemBoltShop : BomLogicItemBolt
    {
        public BomLogicItemBoltShop( LogicItemType nType, BomItem bomItem ) : base( nType, bomItem ) { }

        public override void fillAttributes( ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits )
        {
            base.fillAttributes(ref attrSet, ref bomUnits);
        }
    }
}
