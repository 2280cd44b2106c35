/*
 * Groups bill-of-materials items into sub-groups that share the same Summary text and writes the
 * result as nested XML "Summary" elements. calculateQuantitiesForItems first lets the base class
 * compute quantities, then scales each child item by its main part quantity. createSubGroups moves
 * every item out of childItems into a child group whose first item has the same Summary. A new
 * group's type depends on the item kind. It then asks each child group to group its identical
 * children. writeXml writes this group's own items under one Summary element and then each child
 * group under its own.
 */
using System.Xml;
using System.Windows.Forms;
using DSCROOTSCOMLib;


namespace TorviTo
{
	/// <summary>
	/// Summary description for BomLogicGroupAllCategoryWithSummary.
	/// </summary>
	public class BomLogicGroupAllCategoryWithSummary : BomLogicGroup
	{
		public BomLogicGroupAllCategoryWithSummary(LogicGroupType nType) : base(nType)
		{
		}

		public override void calculateQuantitiesForItems() 
		{
			// The base calculation runs first, so the scaling below applies to the quantities it
			// produced; calling this method again would multiply them a second time.
			base.calculateQuantitiesForItems();
			for (int i = 0; i < this.childItems.Count; i++)
			{
				BomLogicItem item = (BomLogicItem)(this.childItems[i]);
				// Example: an explicit quantity of 2 on an item whose main part quantity is 3
				// becomes 6, and the plain quantity is scaled the same way.
				item.m_nExplicitQuantity *= item.m_nMainPartQuantity;
				item.m_nQuantity *= item.m_nMainPartQuantity;
				// The flag is set on the underlying item returned by getItem, not on the logic
				// item.
				item.getItem().m_bQuantityIsUsedAsSPQuantInModel = true;
			}
		}

		/// <summary>
		/// This method groups the identical members of BomLogicItem::m_childItems into
		/// BomLogicGroupCompare objects. Next it creates a new member of
		/// this BomLogicGroup's m_childGroups.  Please only invoke this method on
		/// BomLogicGroups whose m_childItems contain ONLY BomLogicItems of a single
		/// type.
		/// </summary>
		public override void createSubGroups()
		{
			// Each pass either moves childItems[0] somewhere and removes it, or hits the break for
			// an unsupported type; that break leaves that item and every later one in childItems.
			while (this.childItems.Count > 0)
			{
				bool bTaken = false;
				BomLogicItem testItem = (BomLogicItem) (this.childItems[0]);
				// Only the first item of each existing child group is compared, and empty child
				// groups are skipped, so each child group is keyed by the Summary of its first
				// item.
				for (int i = 0; i < this.childGroups.Count; i++)
				{
					BomLogicGroup logicGroup = (BomLogicGroup)(this.childGroups[i]);
					if (logicGroup.childItems.Count > 0)
					{
						BomLogicItem item = (BomLogicItem)(logicGroup.childItems[0]);
						if (item.m_myItem.Summary == testItem.m_myItem.Summary)
						{
							bTaken = true;
							logicGroup.AddItem(testItem);
							// The XML and class names are reset on every match, but always to the
							// same Summary and class name the group already carries.
							logicGroup.setNameForXml(testItem.m_myItem.Summary);
							logicGroup.setNameForClass(this.m_strClassName);
							// Index 0 is removed only after it is placed, so the next pass tests
							// the next item.
							this.childItems.RemoveAt(0);
							break;
						}
					}
				}
				if (bTaken == false)    // It goes into a new child
				{
					BomLogicGroup newLogicGroup = null;
					// Plain, bent and compound beams all share the beam group type.
					if (testItem.getType() == LogicItemType.kBeam ||
						testItem.getType() == LogicItemType.kBeamBent ||
						testItem.getType() == LogicItemType.kBeamCompound)
					{
						newLogicGroup = BomLogicGroup.createGroup(LogicGroupType.kCategAllWithSummaryDstvBeam);
					}
					else if (testItem.getType() == LogicItemType.kPlate)
					{ 
						newLogicGroup = BomLogicGroup.createGroup(LogicGroupType.kCategAllWithSummaryDstvPlate);
					}
					else if (testItem.getType() == LogicItemType.kGrating)
					{ 
						newLogicGroup = BomLogicGroup.createGroup(LogicGroupType.kCategAllWithSummaryDstvGrating);
					}
					else
					{
						// Items that are not beams, plates or gratings end the whole loop rather
						// than being skipped.
						break;
					}
					if (newLogicGroup != null)
					{
						newLogicGroup.AddItem(testItem);
						newLogicGroup.setNameForXml(testItem.m_myItem.Summary);
						newLogicGroup.setNameForClass(this.m_strClassName);
						this.childItems.RemoveAt(0);
						this.AddSubGroup(newLogicGroup);
					}
				}
			}

			// Now go look for grandchildren.  ..er check if each of the subgroups should be
			// divided further.
			for (int i = 0; i < this.childGroups.Count; i++)
			{
				((BomLogicGroup)(this.childGroups[i])).groupIdenticalChildren();
			}
		}

		/// <summary>
		/// This function writes a specific element for ExactWeight
		/// </summary>
		public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, 
			ref BomUnits bomUnits,
			ref LogicSummaryInfo ParentInfo)
		{
			// For Group by Cat With Summary,  the name, group, and class are all the same.
			// Add them below.
			writer.WriteElementString("MName", this.m_strClassName);
			// MNote is always written empty; MName, SSummary, MGroup, MClass and MTOC all carry
			// the class name.
			writer.WriteElementString("MNote", "");
			writer.WriteElementString("SSummary", m_strClassName);
			writer.WriteElementString("MGroup", m_strClassName);
			writer.WriteElementString("MClass", m_strClassName);
			writer.WriteElementString("MTOC", m_strClassName);
			writer.WriteElementString("MUnitWeight", 
				((IUnit)(bomUnits.astUnitOfWeight)).getDisplayString(this.m_dfUnitWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MUnitExactWeight", 
				((IUnit)(bomUnits.astUnitOfWeight)).getDisplayString(this.m_dfUnitExactWeight, bomUnits.TrimLastZeros));
			// Unit paint is written only when positive, while MTotalPaint below is written even
			// when it is zero.
			if (m_dfUnitPaint > 0)
			{
				writer.WriteElementString("MUnitPaint", 
					((IUnit)(bomUnits.astUnitOfArea)).getDisplayString(this.m_dfUnitPaint, bomUnits.TrimLastZeros));
			}
			writer.WriteElementString("MTotalWeight", 
				((IUnit)(bomUnits.astUnitOfWeight)).getDisplayString(this.m_dfTotalWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MTotalExactWeight", 
				((IUnit)(bomUnits.astUnitOfWeight)).getDisplayString(this.m_dfTotalExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MTotalPaint", 
				((IUnit)(bomUnits.astUnitOfArea)).getDisplayString(this.m_dfTotalPaint, bomUnits.TrimLastZeros));
			// Amounts and prices use plain ToString under the current culture, not the unit
			// display strings used for weight and area.
			writer.WriteElementString("MUnitAmount", this.m_nUnitAmount.ToString());
			writer.WriteElementString("MTotalAmount", this.m_nTotalAmount.ToString());
			writer.WriteElementString("MUnitPrice", this.m_dfUnitPrice.ToString());
			writer.WriteElementString("MTotalPrice", this.m_dfTotalPrice.ToString());
		}


		public override void writeXml(ref System.Xml.XmlTextWriter writer, 
			ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			// Prevent empty nodes.
			if (this.childGroups.Count == 0 && this.childItems.Count == 0)
				return;
			// The outer element takes the name set through setNameForXml, which createSubGroups
			// sets to the items' Summary.
			writer.WriteStartElement(m_strNameForXml);
			if (this.childItems.Count > 0)
			{
				writer.WriteStartElement("Summary");
				writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
				// Items flagged bHideFromOutput produce no item element, but the enclosing Summary
				// element and its attributes are still written.
				for (int i = 0; i < this.childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem)(this.childItems[i]);
					// Add child element to the current writerNode!
					if (item.m_myItem.bHideFromOutput == false)
					{
						writer.WriteStartElement("item");
						item.writeXml(ref writer, ref bomUnits, ref ParentInfo);
						writer.WriteEndElement();
					}
				}
				writer.WriteEndElement();
			}

			for (int i = 0; i < this.childGroups.Count; i++)
			{
				// Each child group sits inside its own Summary wrapper and writes its own named
				// element inside it; ParentInfo is passed down unchanged.
				writer.WriteStartElement("Summary");
				((BomLogicGroup)(this.childGroups[i])).writeXml(ref writer, ref bomUnits, ref ParentInfo);
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
		}
	}
}
