/*
 * Writes bent-beam logic items to XML and to DSTV lines, adding system length, bend radius, weight
 * per metre and paint per metre to the beam values from the base class. writeDstv fills an
 * attribute set through fillAttributes and turns it into tokens. It then evaluates the template's
 * tag lists against those tokens and records the evaluated tokens for the item. Both writers cast
 * the held item to BomBentBeamItem, so it must be one.
 */
using System.Xml;
using DSCROOTSCOMLib;

namespace TorviTo
{
    public class BomLogicItemBeamBent : BomLogicItem
    {
        public BomLogicItemBeamBent(LogicItemType nType, BomItem bomItem) : base(nType, bomItem) { }

        public override void writeXml( ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            base.writeXml(ref writer, ref bomUnits, ref ParentInfo);

            BomBentBeamItem pBeamBentItem = (BomBentBeamItem)m_myItem;

            // These elements follow the base ones and use the distance, weight and area units.
            writer.WriteElementString("ISysLength",     bomUnits.astUnitOfDistance.getDisplayString(pBeamBentItem.SysLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("IRadius",        bomUnits.astUnitOfDistance.getDisplayString(pBeamBentItem.BentRadius, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWeightMetre",   bomUnits.astUnitOfWeight.getDisplayString(pBeamBentItem.MetreWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IMetrePaint",    bomUnits.astUnitOfArea.getDisplayString(pBeamBentItem.MetrePaint, bomUnits.TrimLastZeros));
        }

        public override void writeDstv( ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate )
        {
            BomLogicAttributeSet attrs = new BomLogicAttributeSet(parentAttrs);
            fillAttributes(ref attrs, ref bomUnits);
            GenericString resArray;
            // resArray is filled here and read by every tag evaluation below.
            attrs.FillTokens( out resArray );

            // A main part writes one H line, then an N line when an NC file exists; a sub-part
            // writes a W line, then that N line, then an A line.
            if (m_myItem.IsMainPart)
            {
                DstvTag[] H_tags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagH_Beam); // for main part
                // Each line starts on a new line with its letter, followed by one separator and
                // token per tag; with separator ';' and three tags giving a, b and c, the line
                // reads H;a;b;c.
                writer += "\n" + "H";
                for (int jj = 0; jj < H_tags.Length; jj++)
                {
                    string strOneToken = attrs.EvaluateDstvTagItem(ref resArray, ref H_tags[jj], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + strOneToken;
                }
                
                // Part for tag BO,BU:  isPartNCFilePresent

                if (!string.IsNullOrEmpty(m_myItem.NCFile))
                {
                    // The N line is written only when the item names an NC file, and both branches
                    // use the same N tag list.
                    DstvTag[] N_tags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
                    writer += "\n" + "N";
                    for (int jj = 0; jj < N_tags.Length; jj++)
                    {
                        string strOneToken = attrs.EvaluateDstvTagItem(ref resArray, ref N_tags[jj], _dstvTemplate.PutSpaceForEmptyValues);
                        writer += _dstvTemplate.Separator + strOneToken;
                    }
                }
            }
            else
            {
                // W part (which contains A part as well)
                writer += "\n" + "W";
                DstvTag[] W_tags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagW_Beam); // for sub-part
                for (int jj = 0; jj < W_tags.Length; jj++)
                {
                    string strOneToken = attrs.EvaluateDstvTagItem(ref resArray, ref W_tags[jj], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + strOneToken;
                }

                // Part for tag BO,BU:  isPartNCFilePresent
                if (!string.IsNullOrEmpty(m_myItem.NCFile))
                {
                    DstvTag[] N_tags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
                    writer += "\n" + "N";
                    for (int jj = 0; jj < N_tags.Length; jj++)
                    {
                        string strOneToken = attrs.EvaluateDstvTagItem(ref resArray, ref N_tags[jj], _dstvTemplate.PutSpaceForEmptyValues);
                        writer += _dstvTemplate.Separator + strOneToken;
                    }
                }

                // ...for A lines
                writer += "\n" + "A";
                DstvTag[] A_tags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Beam);
                for (int jj = 0; jj < A_tags.Length; jj++)
                {
                    string strOneToken = attrs.EvaluateDstvTagItem(ref resArray, ref A_tags[jj], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + strOneToken;
                }
            }
            // Runs for main parts and sub-parts alike, after all lines are appended, with the
            // tokens evaluated for this item.
            BomUpdReqUsedObjDataTracker.addTokensFromItem(m_myItem, attrs.EvaluatedDstvTokens);
        }
        
        public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            // Base attributes come first; the four bent-beam values then use the same names as
            // writeXml, so DSTV tags can refer to them.
            base.fillAttributes(ref attrSet, ref bomUnits);
            BomBentBeamItem pBeamBentItem = (BomBentBeamItem)m_myItem;
            attrSet.AddAttr("ISysLength", bomUnits.astUnitOfDistance.getDisplayString(pBeamBentItem.SysLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IRadius", bomUnits.astUnitOfDistance.getDisplayString(pBeamBentItem.BentRadius, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IWeightMetre", bomUnits.astUnitOfWeight.getDisplayString(pBeamBentItem.MetreWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IMetrePaint", bomUnits.astUnitOfArea.getDisplayString(pBeamBentItem.MetrePaint, bomUnits.TrimLastZeros));
        }
    }
}
