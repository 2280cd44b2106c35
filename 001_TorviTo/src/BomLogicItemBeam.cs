/*
 * Turns one beam entry of a bill of materials into two kinds of output: a list of XML elements,
 * and DStV record lines appended to a string. Both outputs use the same beam quantities, each
 * converted to a display string by the unit objects in BomUnits under their trailing-zero setting.
 * fillAttributes gathers these quantities as named attributes on top of those the base class adds.
 * writeDstv builds a fresh attribute set from them before it evaluates each record's template
 * tags. In writeXml and fillAttributes the base implementation runs first and the beam values
 * follow.
 */
using DSCROOTSCOMLib;
using System.Xml;

namespace TorviTo {
    /// <summary>
    /// Beam variant of a bill-of-materials logic item; every member casts the inherited m_myItem to
    /// BomBeamItem, so a non-beam item makes each of them throw InvalidCastException.
    /// </summary>
    public class BomLogicItemBeam : BomLogicItem {
        public BomLogicItemBeam(LogicItemType nType, BomItem bomItem)
            : base(nType, bomItem) {

            // A non-beam item fails here with InvalidCastException before m_sawLength is assigned.
            BomBeamItem beam = (BomBeamItem)m_myItem;

            // At this moment, the only offered default sawed length for extruded items is SysLength
            // If in the future the template is defined with other options the following line of code
            // might need to be moved to the writeXml() and writeDstv() methods
            this.m_sawLength = beam.SawLength;
        }

        /// <summary>
        /// Writes the base item's elements first, then one element per beam value; the element
        /// names match the attribute keys in fillAttributes, apart from IBevelledNote, which is
        /// written only here.
        /// </summary>
        public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo) {
            base.writeXml(ref writer, ref bomUnits, ref ParentInfo);
            BomBeamItem beamItem = (BomBeamItem)m_myItem;
            // Lengths and the radius use the distance unit, angles the angle unit, weight per
            // metre the weight unit and paint per metre the area unit.
            writer.WriteElementString("ISysLength", bomUnits.astUnitOfDistance.getDisplayString(beamItem.SysLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("ISawLength", bomUnits.astUnitOfDistance.getDisplayString(beamItem.SawLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("IAngleX1", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleX1, bomUnits.TrimLastZeros));
            writer.WriteElementString("IAngleY1", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleY1, bomUnits.TrimLastZeros));
            writer.WriteElementString("IAngleX2", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleX2, bomUnits.TrimLastZeros));
            writer.WriteElementString("IAngleY2", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleY2, bomUnits.TrimLastZeros));
            writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Radius, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWeightMetre", bomUnits.astUnitOfWeight.getDisplayString(beamItem.MetreWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IMetrePaint", bomUnits.astUnitOfArea.getDisplayString(beamItem.MetrePaint, bomUnits.TrimLastZeros));
            // The bevelled note is written as plain text, with no unit conversion.
            writer.WriteElementString("IBevelledNote", beamItem.BevelledNote);

            // The remaining eight values are all distances formatted with the distance unit.
            writer.WriteElementString("IEf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Ef, bomUnits.TrimLastZeros));
            writer.WriteElementString("IEw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Ew, bomUnits.TrimLastZeros));
            writer.WriteElementString("IDf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Df, bomUnits.TrimLastZeros));
            writer.WriteElementString("IDw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Dw, bomUnits.TrimLastZeros));
            writer.WriteElementString("IBf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Bf, bomUnits.TrimLastZeros));
            writer.WriteElementString("IBw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Bw, bomUnits.TrimLastZeros));
            writer.WriteElementString("ICf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Cf, bomUnits.TrimLastZeros));
            writer.WriteElementString("ICw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Cw, bomUnits.TrimLastZeros));
        }

        /// <summary>
        /// Appends DStV lines to writer, each on a new line that starts with a one-letter record
        /// code followed by that record's template tags. A main part gets an H line. Other parts
        /// get a W line and an A line. Either kind gets an N line after H or W, but only when the
        /// item has an NC file name. Example: with Separator ";" and an H record of two tags
        /// evaluating to "A" and "B", writer gains "\nH;A;B", since the separator goes before every
        /// value, including the first.
        /// </summary>
        public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate) {
            // A new set built from the parent's attributes, so the beam's own attributes are added
            // to it and not to parentAttrs.
            BomLogicAttributeSet attrSet = new BomLogicAttributeSet(parentAttrs);
            fillAttributes(ref attrSet, ref bomUnits);
            GenericString tokenCollection;
            // Tokens are produced once from the filled set and reused to evaluate every tag of
            // every record below.
            attrSet.FillTokens(out tokenCollection);
            //Acquire the Tag for this part....
            if (m_myItem.IsMainPart) {
                // The tag list's length decides how many separator-value pairs the line gets; an
                // empty list leaves just the record letter.
                DstvTag[] dTag = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagH_Beam);
                writer += "\nH";
                for (int i = 0; i < dTag.Length; i++) {
                    string tagValue = attrSet.EvaluateDstvTagItem(ref tokenCollection, ref dTag[i], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + tagValue;
                }
                // A null or empty NC file name leaves out the N line entirely.
                if (!string.IsNullOrEmpty(m_myItem.NCFile)) {
                    DstvTag[] dnTag = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
                    writer += "\nN";
                    for (int i = 0; i < dnTag.Length; i++) {
                        string tagValue = attrSet.EvaluateDstvTagItem(ref tokenCollection, ref dnTag[i], _dstvTemplate.PutSpaceForEmptyValues);
                        writer += _dstvTemplate.Separator + tagValue;
                    }
                }
            }
            else {
                // Non-main parts are written in the order W, the optional N, then A.
                writer += "\nW";
                DstvTag[] dTag = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagW_Beam);
                for (int i = 0; i < dTag.Length; i++) {
                    string tagValue = attrSet.EvaluateDstvTagItem(ref tokenCollection, ref dTag[i], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + tagValue;
                }
                if (!string.IsNullOrEmpty(m_myItem.NCFile)) {
                    DstvTag[] dnTag = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
                    writer += "\nN";
                    for (int i = 0; i < dnTag.Length; i++) {
                        string tagValue = attrSet.EvaluateDstvTagItem(ref tokenCollection, ref dnTag[i], _dstvTemplate.PutSpaceForEmptyValues);
                        writer += _dstvTemplate.Separator + tagValue;
                    }
                }

                writer += "\nA";
                DstvTag[] dTagA = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Beam);
                for (int i = 0; i < dTagA.Length; i++) {
                    string tagValue = attrSet.EvaluateDstvTagItem(ref tokenCollection, ref dTagA[i], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + tagValue;
                }
            }

            // Runs after all records are written, so the set's evaluated tokens include those used
            // by every line above.
            BomUpdReqUsedObjDataTracker.addTokensFromItem(m_myItem, attrSet.EvaluatedDstvTokens);
        }

        /// <summary>
        /// Adds the base attributes, then the beam values under the same keys and unit formatting
        /// as writeXml, then has BomDbAccess fill the set's empty tokens; writeDstv calls this
        /// before evaluating any tag.
        /// </summary>
        public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits) {
            base.fillAttributes(ref attrSet, ref bomUnits);
            BomBeamItem beamItem = (BomBeamItem)m_myItem;
            attrSet.AddAttr("ISysLength", bomUnits.astUnitOfDistance.getDisplayString(beamItem.SysLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ISawLength", bomUnits.astUnitOfDistance.getDisplayString(beamItem.SawLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IAngleX1", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleX1, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IAngleY1", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleY1, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IAngleX2", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleX2, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IAngleY2", bomUnits.astUnitOfAngle.getDisplayString(beamItem.AngleY2, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IRadius", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Radius, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IWeightMetre", bomUnits.astUnitOfWeight.getDisplayString(beamItem.MetreWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IMetrePaint", bomUnits.astUnitOfArea.getDisplayString(beamItem.MetrePaint, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IEf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Ef, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IEw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Ew, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IDf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Df, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IDw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Dw, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IBf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Bf, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IBw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Bw, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ICf", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Cf, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ICw", bomUnits.astUnitOfDistance.getDisplayString(beamItem.Cw, bomUnits.TrimLastZeros));

            // Runs last so it works on the complete set built above.
            BomDbAccess.FillEmptyTokens(ref attrSet, false);
        }
    }
}
