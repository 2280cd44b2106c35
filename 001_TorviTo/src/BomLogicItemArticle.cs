/*
 * Writes article logic items to DSTV output: writeDstv copies the parent's attributes, adds this
 * item's own through fillAttributes, and turns the set into a token array.
 */
using DSCROOTSCOMLib;

namespace TorviTo
{
    public class BomLogicItemArticle : BomLogicItem
    {
        public BomLogicItemArticle( LogicItemType nType, BomItem bomItem ) : base( nType, bomItem ) { }

        public override void writeDstv( ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate )
        {
            BomLogicAttributeSet attrs = new BomLogicAttributeSet( parentAttrs );
            fillAttributes( ref attrs, ref bomUnits );
            GenericString resArray;
            attrs.FillTokens( out resArray );
        }
    }
}
