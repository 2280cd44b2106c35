/*
 * Builds the XML for a DSTV summary group, with a beam variant that adds lengths.
 * calculateQuantitiesForItems first runs the base calculation and then scales each item's counts
 * by its main-part quantity, so the counts written later are model totals rather than per-assembly
 * counts. writeXml writes the group's own fields into whatever element is open on the writer. It
 * then writes an item element for each visible item and recurses into the child groups, which
 * write into that same element.
 */
using DSCROOTSCOMLib;
using System.Xml;

namespace TorviTo
{
    /// <summary>
    /// This type of group adds a summary at the end of each group
    /// the summary contains info related to the full model of the user
    /// Prior to summarizing, the logic performs the same as for BomLogicGroupAllWithSummary
    /// With the additional flagging of the group type
    /// </summary>
    public class BomLogicGroupAllCategoryWithSummaryDstv : BomLogicGroup
    {
        /// <summary>
        /// Only forwards the group type to the base constructor; all state lives in the base class.
        /// </summary>
        public BomLogicGroupAllCategoryWithSummaryDstv(LogicGroupType nType)
            :
            base(nType)
        {
        }
        #region Overrides

        public override void calculateQuantitiesForItems()
        {
            // The base pass has to run first, because the loop below scales the quantities it
            // leaves on each item.
            base.calculateQuantitiesForItems();
            // Scaling is done in place on the stored fields, so each call multiplies again: a
            // quantity of 2 per main part with a main-part quantity of 5 becomes 10, and a second
            // call would make it 50.
            for (int i = 0; i < childItems.Count; i++)
            {
                BomLogicItem myLogicItem = (BomLogicItem)childItems[i];
                //assign the full quantities to both quantity and explicit quantity so the totals
                // will be calculated properly
                myLogicItem.m_nExplicitQuantity = myLogicItem.m_nExplicitQuantity * myLogicItem.m_nMainPartQuantity;
                myLogicItem.m_nQuantity = myLogicItem.m_nQuantity * myLogicItem.m_nMainPartQuantity;
                // Sets this flag on the underlying item once its quantity has been scaled to the
                // whole-model value.
                myLogicItem.getItem().m_bQuantityIsUsedAsSPQuantInModel = true;
            }
        }

        public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits,
                                                  ref LogicSummaryInfo ParentInfo)
        {
            // The group's name is repeated under the name, summary, group and TOC elements, and
            // the note is always written empty.
            writer.WriteElementString("MName", m_strNameForXml);
            writer.WriteElementString("MNote", "");
            writer.WriteElementString("SSummary", m_strNameForXml);
            writer.WriteElementString("MGroup", m_strNameForXml);
            writer.WriteElementString("MClass", m_strClassName);
            writer.WriteElementString("MTOC", m_strNameForXml);

            // Weights and paint areas are formatted by the weight and area unit objects of
            // bomUnits, which receive the TrimLastZeros setting.
            writer.WriteElementString("MUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MUnitExactWeight", bomUnits.astUnitOfWeight
                .getDisplayString(m_dfUnitExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint,
                                                                                          bomUnits.TrimLastZeros));
            writer.WriteElementString("MTotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight,
                                                                                              bomUnits.TrimLastZeros));
            writer.WriteElementString("MTotalExactWeight", bomUnits.astUnitOfWeight
                .getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MTotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint,
                                                                                           bomUnits.TrimLastZeros));
            // Amounts and prices use plain ToString, so they get no unit formatting and follow the
            // current culture's number format.
            writer.WriteElementString("MUnitAmount", m_nUnitAmount.ToString());
            writer.WriteElementString("MTotalAmount", m_nTotalAmount.ToString());
            writer.WriteElementString("MUnitPrice", m_dfUnitPrice.ToString());
            writer.WriteElementString("MTotalPrice", m_dfTotalPrice.ToString());
        }

        public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits,
                                  ref LogicSummaryInfo ParentInfo)
        {
            // An empty group produces no output at all, not even its name elements.
            if (childGroups.Count == 0 &&
                childItems.Count == 0)
            {
                return;
            }
            // xml for group and summary
            this.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
            for (int i = 0; i < childItems.Count; i++)
            {
                BomLogicItem myLogicItem = (BomLogicItem)childItems[i];
                // Skip if hidden
                if (!myLogicItem.m_myItem.bHideFromOutput)
                {
                    // Items are written before child groups, each wrapped in its own item element.
                    writer.WriteStartElement("item");
                    myLogicItem.writeXml(ref writer, ref bomUnits, ref ParentInfo);
                    writer.WriteEndElement();
                }
            }
            for (int i = 0; i < childGroups.Count; i++)
            {
                // Child groups are not wrapped here, so their name and total elements land in the
                // same open element as this group's, after its items.
                BomLogicGroup bomGroup = (BomLogicGroup)childGroups[i];
                bomGroup.writeXml(ref writer, ref bomUnits, ref ParentInfo);
            }
        }
        #endregion Overrides
    }
    public class BomLogicGroupAllCategoryWithSummaryDstvBeam : BomLogicGroupAllCategoryWithSummaryDstv
    {
        /// <summary>
        /// Beam groups reuse the summary logic and only add the two length fields.
        /// </summary>
        public BomLogicGroupAllCategoryWithSummaryDstvBeam(LogicGroupType nType)
            :
            base(nType)
        {
        }
        #region Overrides

        public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, 
                                                  ref LogicSummaryInfo ParentInfo)
        {
            base.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
            // The lengths are written after all base fields and use the distance unit formatting,
            // so SLength and SSawLength are the last elements of a beam group.
            writer.WriteElementString("SLength", bomUnits.astUnitOfDistance.getDisplayString(m_SLength,
                                                                                       bomUnits.TrimLastZeros));
            writer.WriteElementString("SSawLength", bomUnits.astUnitOfDistance.getDisplayString(m_SSawLength,
                                                                                               bomUnits.TrimLastZeros));
        }
        #endregion Overrides
    }
}
