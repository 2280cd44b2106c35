/*
 * Adds thickness, width, two areas, contour length and connector data for a grating logic item to
 * the base XML and attribute set. The constructor copies the grating's first area into m_area.
 * Every method casts the held item to BomGratingItem, so it must be one. writeDstv fills the
 * attributes and builds their token array from the parent set.
 */
using System.Xml;
using DSCROOTSCOMLib;

namespace TorviTo
{
    class BomLogicItemGrating : BomLogicItem
    {
        public BomLogicItemGrating(LogicItemType nType, BomItem bomItem) : base(nType, bomItem) 
        { 
            BomGratingItem pGratingItem = (BomGratingItem)m_myItem;
            // m_area takes Area1, not Area2.
            m_area = pGratingItem.Area1;
        }
        public override void writeXml(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            base.writeXml(ref writer, ref bomUnits, ref ParentInfo);
            BomGratingItem pGratingItem = (BomGratingItem)m_myItem;
            // Thickness is written twice, as IThick and IThickness, with the same value.
            writer.WriteElementString("IThick",                         bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.Thickness, bomUnits.TrimLastZeros));
            writer.WriteElementString("IThickness",                     bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.Thickness, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWidth",                         bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.Width, bomUnits.TrimLastZeros));
            writer.WriteElementString("IArea1",                         bomUnits.astUnitOfArea.getDisplayString(pGratingItem.Area1, bomUnits.TrimLastZeros));
            writer.WriteElementString("IArea2",                         bomUnits.astUnitOfArea.getDisplayString(pGratingItem.Area2, bomUnits.TrimLastZeros));
            writer.WriteElementString("IContourLength",                 bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.ContourLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("IGratingConnectorName",          pGratingItem.ConnectorName);
            // The connector count is written with ToString, without unit conversion.
            writer.WriteElementString("IGratingConnectorQuantity",      pGratingItem.totalNumberOfGratingConnectors.ToString());
        }

        public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
        {
            BomLogicAttributeSet attrs = new BomLogicAttributeSet(parentAttrs);
            fillAttributes(ref attrs, ref bomUnits);
            GenericString resArray;
            attrs.FillTokens(out resArray);
        }

        public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            base.fillAttributes(ref attrSet, ref bomUnits);
            BomGratingItem pGratingItem = (BomGratingItem)m_myItem;
            attrSet.AddAttr("IThickness", bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.Thickness, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IWidth", bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.Width, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IArea1", bomUnits.astUnitOfArea.getDisplayString(pGratingItem.Area1, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IArea2", bomUnits.astUnitOfArea.getDisplayString(pGratingItem.Area2, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IContourLength", bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.ContourLength, bomUnits.TrimLastZeros));
            // Contour length is added under both IContourLength and IContour.
            attrSet.AddAttr("IContour", bomUnits.astUnitOfDistance.getDisplayString(pGratingItem.ContourLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGratingConnectorName", pGratingItem.ConnectorName);
            attrSet.AddAttr("IGratingConnectorQuantity", pGratingItem.totalNumberOfGratingConnectors.ToString());
            
            // Runs last, so it sees every attribute added above, including the base ones.
            BomDbAccess.FillEmptyTokens(ref attrSet, false); // fill empty DTV tokens
        }

    }
}
