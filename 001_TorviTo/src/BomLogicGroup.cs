/*
 * Builds a tree of bill-of-materials groups and runs the processing steps on it.
 * createAllStructure chooses a layout for the current template type. It wraps the model objects
 * from BomModelExtractRepr in logic items and hangs them under a top group, through category,
 * assembly, main-part or drawing subgroups made by createGroup. groupIdenticalChildren then walks
 * the tree bottom-up: it prunes items, merges equal ones, sorts, and lets subclasses form
 * subgroups. calculateValuesForItems and calculateValues fill in item quantities and roll totals
 * up from subgroups and items, and writeXml or writeDstv serialize the tree recursively. The
 * static template type in BomModelExtractRepr is read throughout, and it changes both how items
 * are compared and whether groups are sorted.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using System.Collections;
using System.Reflection;
using System.Resources;
using System.Collections.Generic;

using TorviTo;

namespace TorviTo
{
	/// <summary>
	/// A node of the report tree. It owns its child groups and logic items and adds their numbers
	/// into its own totals. Subclasses change the equality keys, grouping members, subgroup
	/// building, item quantities and attribute output by overriding the virtual hooks.
	/// </summary>
	public class BomLogicGroup
	{
			// data
			protected System.Collections.ArrayList childGroups;
			/// <summary>
			/// Holds BomLogicItem entries. AddItem also points each item back to this group, but
			/// AddItems and outside code writing to this public list do not.
			/// </summary>
			public System.Collections.ArrayList childItems ;
			/// <summary>
			/// Back link to the owning group. AddSubGroup sets it, and it stays null for the top
			/// group.
			/// </summary>
			protected BomLogicGroup parent;
			/// <summary>
			/// Fixed at construction. It picks the default names, keeps an empty top group in the
			/// output, drops paint elements for kCategAllBolts, and tells addGroupsValues which
			/// subgroups are main-part groups.
			/// </summary>
			protected LogicGroupType	m_nType;
			/// <summary>
			/// Element name that writeXml opens for this group, for example "Beams" for
			/// kCategAllBeams.
			/// </summary>
			protected string m_strNameForXml;
			/// <summary>
			/// Written to the MName, MGroup, MClass and MTOC elements. For category types it is
			/// taken from BomDbAccess.SteelObjectNames.
			/// </summary>
			protected string m_strClassName;
			/// <summary>
			/// The Unit* fields add up the items' m_dfTotal* values, and the Total* fields add up
			/// the items' m_dfGroup* values (see addChildrenValues). Subgroups add their own fields
			/// one to one.
			/// </summary>
			public double m_dfUnitWeight;
			public double m_dfUnitExactWeight;
			public double m_dfUnitPaint;
			public double m_dfTotalWeight;
			public double m_dfTotalExactWeight;
			public double m_dfTotalPaint;
			public double m_dfUnitPrice;
			public double m_dfTotalPrice;
			/// <summary>
			/// Sum of the items' m_nQuantity. m_nTotalAmount below is the sum of their
			/// m_nGroupQuantity.
			/// </summary>
			public long m_nUnitAmount;
			public long m_nTotalAmount;
			public double m_SLength;
			public double m_SArea;
			public double m_SSawLength;
			/// <summary>
			/// Only addGroupsValues changes it here, adding subgroup counts but skipping main-part
			/// groups whose main part is a dummy.
			/// </summary>
			public long m_mainAmount;
			/// <summary>
			/// Accumulates totalNumberOfBolts times the group quantity for each item, so 4 bolts
			/// per item at group quantity 3 adds 12.
			/// </summary>
			public long m_nAmountBolts;
			public long m_nAmountOfGratingConnectors;
	
			/// <summary>
			/// Makes empty child lists and derives both names from the type. A type with no case in
			/// the switch leaves both names null, so its element name must be set with
			/// setNameForXml before writeXml.
			/// </summary>
			public BomLogicGroup (LogicGroupType nType)
			{														
				childGroups = new System.Collections.ArrayList(); 
				childItems = new System.Collections.ArrayList();
				parent = null;
				m_nType = nType;										

				// create names
				switch (m_nType)
				{
					// The top group is written as the root element "report".
					case LogicGroupType.kTopGroup:	m_strNameForXml = m_strClassName = "report";	break;															
					case LogicGroupType.kCategAll:  m_strNameForXml = m_strClassName = "Global";	break;															
					// The XML name is a fixed English label, while the class name comes from the
					// indexed steel-object name table.
					case LogicGroupType.kCategAllBeams:  m_strNameForXml = "Beams";	m_strClassName = BomDbAccess.SteelObjectNames[0];	break;
					case LogicGroupType.kCategAllBentBeams:  m_strNameForXml = "BentBeams";	m_strClassName = BomDbAccess.SteelObjectNames[1];	break;
					case LogicGroupType.kCategAllCompoundBeams:  m_strNameForXml = "CompoundBeams";	m_strClassName = BomDbAccess.SteelObjectNames[15];	break;
					case LogicGroupType.kCategAllPlates: m_strNameForXml = "Plates";	m_strClassName = BomDbAccess.SteelObjectNames[2];	break;
					case LogicGroupType.kCategAllGratings: m_strNameForXml = "Gratings";	m_strClassName = BomDbAccess.SteelObjectNames[21];	break;
					case LogicGroupType.kCategAllBolts: m_strNameForXml = "Bolts";	m_strClassName = BomDbAccess.SteelObjectNames[3];	break;															
					case LogicGroupType.kCategAllArticles: m_strNameForXml = "Articles";	m_strClassName = BomDbAccess.SteelObjectNames[7];	break;															
					case LogicGroupType.kCategAllConnectorPatterns: m_strNameForXml = "ConnectorPatterns";	m_strClassName = BomDbAccess.SteelObjectNames[6];	break;
					case LogicGroupType.kAssembly: m_strNameForXml = m_strClassName = "Assembly";	break;															
					case LogicGroupType.kMainPart: m_strNameForXml = m_strClassName = "MainPart";	break;															
					// Summary categories reuse the same names as their plain counterparts. Only
					// the factory below tells them apart by creating a different subclass.
					case LogicGroupType.kCategAllWithSummaryBeams:  m_strNameForXml = "Beams";	m_strClassName = BomDbAccess.SteelObjectNames[0];	break;															
					case LogicGroupType.kCategAllWithSummaryBentBeams:  m_strNameForXml = "BentBeams";	m_strClassName = BomDbAccess.SteelObjectNames[1];	break;															
					case LogicGroupType.kCategAllWithSummaryCompoundBeams:  m_strNameForXml = "CompoundBeams";	m_strClassName = BomDbAccess.SteelObjectNames[15];	break;															
					case LogicGroupType.kCategAllWithSummaryPlates: m_strNameForXml = "Plates";	m_strClassName = BomDbAccess.SteelObjectNames[2];	break;															
					case LogicGroupType.kCategAllFoldedElements: m_strNameForXml = "FoldedElements";	m_strClassName = BomDbAccess.SteelObjectNames[25];	break;															
					case LogicGroupType.kCategAllWithSummaryGratings: m_strNameForXml = "Gratings";	m_strClassName = BomDbAccess.SteelObjectNames[21];	break;															
					case LogicGroupType.kCategAllWithSummaryBolts: m_strNameForXml = "BoltPaterns";	m_strClassName = BomDbAccess.SteelObjectNames[3];	break;															
					case LogicGroupType.kCategAllWithSummaryArticles: m_strNameForXml = "Articles";	m_strClassName = BomDbAccess.SteelObjectNames[7];	break;															
					case LogicGroupType.kCategAllWithSummaryConnectors: m_strNameForXml = "Connectors";	m_strClassName = BomDbAccess.SteelObjectNames[6];	break;
					case LogicGroupType.kCategAllWithSummaryDstv: m_strNameForXml = m_strClassName = "Dstv";	break;															
					case LogicGroupType.kCategAllWithSummaryDstvBeam: m_strNameForXml = "Beams";	m_strClassName =  BomDbAccess.SteelObjectNames[0];	break;															
					case LogicGroupType.kCategAllWithSummaryDstvPlate:m_strNameForXml = "Plates";	m_strClassName = BomDbAccess.SteelObjectNames[2];	break;															
					case LogicGroupType.kCategAllWithSummaryDstvGrating: m_strNameForXml = "Gratings";	m_strClassName = BomDbAccess.SteelObjectNames[21];	break;															
					case LogicGroupType.kCategCompoundBeam: m_strNameForXml = "CompoundBeams";	m_strClassName = BomDbAccess.SteelObjectNames[15];	break;
					// All five drawing-related types share the name "Drawing", and their
					// subclasses write drawing-specific attributes instead.
					case LogicGroupType.kCategDetailDrawing: 
					case LogicGroupType.kCategDetailDrawingsForObject:
					case LogicGroupType.kCategDetailDrawingWithMGroup:
					case LogicGroupType.kCategDetailDrawingWithSections:
					case LogicGroupType.kCategAllDetails:
						m_strNameForXml = m_strClassName = "Drawing";
						break;
					case LogicGroupType.kCategAllObjectsCustom:	m_strNameForXml = m_strClassName = "AllObjectsCustom";	break;
			    }
			    
			    // set empty totals
			    m_dfUnitWeight = 0.0;
				// Totals start at zero because calculateValues only ever adds to them. Calling
				// calculateValues twice on the same group doubles every total.
				m_dfUnitExactWeight = 0.0;
				m_dfUnitPaint = 0.0;
				m_dfTotalWeight = 0.0;
				m_dfTotalExactWeight = 0.0;
				m_dfTotalPaint = 0.0;
				m_dfUnitPrice = 0.0; 
				m_dfTotalPrice = 0.0; 
				m_nUnitAmount = 0;
				m_nTotalAmount = 0;
				m_SLength = 0.0;
				m_SArea = 0.0;
				m_SSawLength = 0.0;
				m_mainAmount=0;	
				m_nAmountBolts = 0;
				m_nAmountOfGratingConnectors = 0;
			}

			/// <summary>
			/// Appends the child and sets its parent link. Adding the same group twice lists it
			/// twice, and it is then summed and written twice.
			/// </summary>
			public void AddSubGroup(BomLogicGroup childGroup)
			{
				childGroups.Add (childGroup);
				childGroup.parent = this;
			}

			/// <summary>
			/// Sets the item's owning group before storing it, so the item can find this group
			/// later.
			/// </summary>
			public void AddItem(BomLogicItem item)
			{
				item.m_ParentGroup = this;
				childItems.Add(item);
			}

			/// <summary>
			/// Appends in array order and does not set m_ParentGroup on the items. A null array
			/// throws on items.Length.
			/// </summary>
			public void AddItems(BomLogicItem[] items)
			{
				for (int i = 0; i < items.Length; i++)
					childItems.Add(items[i]);
			}

			/// <summary>
			/// Returns the live list, not a copy, so callers that change it change the tree.
			/// </summary>
			public ArrayList getGroups () { return childGroups; }

			public ArrayList getItems () { return childItems; }

			/// <summary>
			/// Renames the XML element. createAllStructure uses it to label the three
			/// detail-drawing sections.
			/// </summary>
			public void setNameForXml(string name) { m_strNameForXml = name; }

			/// <summary>
			/// Changes the name written to the MName, MGroup, MClass and MTOC elements, as done for
			/// compound beam groups.
			/// </summary>
			public void setNameForClass(string name ) { m_strClassName = name; }

			/// <summary>
			/// Every item gets its lexicographic sort key built before the quicksort runs over the
			/// full index range, because the comparison relies on those keys.
			/// </summary>
			public void sortItems ()
			{
				// first: create lex sort string for each item
				for (int i=0; i<childItems.Count; i++)
				{
					// set add inst. refs to true for detail drawings
					((BomLogicItem) childItems[i]).BuildLexSortingString(true);	
				}
				
				BomUtils.QSortBomLogicItems(childItems, 0, childItems.Count - 1);
			}

			/// <summary>
			/// Acts only for the four derived-document template types. It builds a sort string for
			/// each child detail-drawing group and then quicksorts the children. For other
			/// templates the child order stays the order in which groups were added.
			/// </summary>
			public void sortGroups ()
			{
				if (BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsStructuredList ||
					BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsList ||
					BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsSectionsList ||
					BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsObjectsList)
				{
					// Instance references are replaced in the sort strings except for the
					// structured list. There they are kept, so drawings of the same object sort
					// apart.
					bool replaceInstRef = true;
					if (BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsStructuredList)
						replaceInstRef = false;
					for (int i = 0; i<childGroups.Count; i++)
					{
						// Both "as" casts give null for groups of other classes. tempSec is
						// non-null only for BomLogicGroupDetailDrawingWithSections children.
						BomLogicGroupDetailDrawing group = childGroups[i] as BomLogicGroupDetailDrawing;
							BomLogicGroupDetailDrawingWithSections tempSec = childGroups[i] as BomLogicGroupDetailDrawingWithSections;
					
						// In the sections list the top group's children are
						// BomLogicGroupAllDetails, so the cast fails and the top level returns at
						// once. Inside each AllDetails group the children are section groups, and
						// those do get sorted.
						if (group != null && group.DetailDrawing != null)
						{
							// during sorting and creation of instance references we need to know the
							// index of the current detail
							if (BomModelExtractRepr.m_BomTemplateType == eTemplateType.kDerivedDocumentsSectionsList)
								group.DetailDrawing.CurrentDetailIndex = tempSec.CurrentDetailObjIndex;

							// build the sorting strings (add inst refs for structured drawings view)
							group.DetailDrawing.BuildLexSortingString(replaceInstRef);
						}
						else
						{
							// Leaves the whole method at the first child that is not a
							// detail-drawing group or has no drawing. No sorting happens at all,
							// even for sort strings already built.
							return;
						}
					}
				
					// Sorts only when every child passed the check above. The same replaceInstRef
					// flag is passed so the comparison matches the strings just built.
					BomUtils.QSortBomLogicGroupDetailDrawings(childGroups, 0, childGroups.Count - 1, replaceInstRef);
				}
			}

			/// <summary>Sums up identical items and removes the duplicates.</summary> 
			public void cummulateIdenticalItems()
			{
				// Compares every pair once and folds each later match into the earlier item, which
				// keeps the first occurrence's position. For A, B, A' the list becomes A, B, with
				// A carrying A' added in. An empty or single-item list skips the loop.
				for (int i = 0; i < childItems.Count - 1;i++)
				{
					for (int j = i+1;j < childItems.Count;j++)
					{
						BomLogicItem item1 = (BomLogicItem) childItems[i];
						BomLogicItem item2 = (BomLogicItem) childItems[j];
						 
						if (itemsAreEqual(item1, item2))
						{
							// sum them up
							item1.cumulate(item2);
							// remove item2
							childItems.RemoveAt(j);
							// The removal shifts the next item into slot j, so the index steps
							// back to test that item against item1 too.
							j--;
						}
					}
				}
			}

			/// <summary>
			/// Lets the subclass hook write grouping members into each item before itemsAreEqual
			/// compares them. A replacement the hook assigns through ref reaches only the local
			/// variable, not childItems.
			/// </summary>
			public void setGroupingMembersForItems()
			{
				for (int i=0; i<childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem) childItems[i];
					setGroupingMembersForItem(ref item);
				}

			}

			/// <summary>
			/// Calls calculateValues on each subgroup before reading its totals, so one call on the
			/// top group rolls values up through the whole tree.
			/// </summary>
			public void addGroupsValues()
			{
				for (int i=0; i<childGroups.Count; i++)
				{
					BomLogicGroup subGroup = (BomLogicGroup) childGroups [i];
					subGroup.calculateValues();

					m_dfUnitWeight += subGroup.m_dfUnitWeight;
					m_dfUnitExactWeight += subGroup.m_dfUnitExactWeight;
					m_dfUnitPaint += subGroup.m_dfUnitPaint;
					m_dfTotalWeight += subGroup.m_dfTotalWeight;
					m_dfTotalExactWeight += subGroup.m_dfTotalExactWeight;
					m_dfTotalPaint += subGroup.m_dfTotalPaint;
					m_dfUnitPrice += subGroup.m_dfUnitPrice;
					m_dfTotalPrice += subGroup.m_dfTotalPrice;
					m_nUnitAmount += subGroup.m_nUnitAmount;
					m_nTotalAmount += subGroup.m_nTotalAmount;
					m_SLength += subGroup.m_SLength;
					m_SArea += subGroup.m_SArea;
					m_SSawLength += subGroup.m_SSawLength;
					// Main-part counts are carried up unless the subgroup is a main part whose
					// MainPart is a dummy. Other group types always pass their count through.
					bool countMain = true;
					if (subGroup.m_nType == LogicGroupType.kMainPart)
						countMain = !((BomLogicGroupMp)subGroup).MainPart.IsDummy;
					if (countMain)
						m_mainAmount += subGroup.m_mainAmount;
					m_nAmountBolts += subGroup.m_nAmountBolts;
					m_nAmountOfGratingConnectors += subGroup.m_nAmountOfGratingConnectors;
				}
			}

			/// <summary>
			/// Depth first: subgroups finish before this group. Here quantities are computed for
			/// all items first, and only then does each item compute its values.
			/// </summary>
			public void calculateValuesForItems()
			{					
				// calc values for subgroups
				for (int i=0; i<childGroups.Count; i++)
				{
					BomLogicGroup subGroup = (BomLogicGroup) childGroups [i];
					subGroup.calculateValuesForItems();
				}

				// calc values for this group itmes				
				calculateQuantitiesForItems();
				for (int i=0; i<childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem)childItems[i];
					item.calculateValues();
				}
				
			}

			/// <summary>
			/// Default key for equality in itemsAreEqual is the item's own position number.
			/// Overrides return a main-part number or null instead.
			/// </summary>
			public virtual string getPositionNumberToTestIfEqual (BomLogicItem item) { return item.m_myItem.NumP; }

			/// <summary>
			/// By default no second number exists, so an equal primary position number alone makes
			/// two items equal.
			/// </summary>
			public virtual bool getAdditionalPositionNumberToTestIfEqual (BomLogicItem item, out string posNum)
			{
				posNum = "";
				return false;
			}
		
			// LogicItems are equal if
			//  - bolts or connector patterns have equal relevant values
			//  - other items have equal position numbers or, without position numbers,
			//	  equal lexicographic sorting keys
			public bool itemsAreEqual(BomLogicItem item1, BomLogicItem item2)
			{
				// Stays false unless one of the branches below proves the two items equal.
				bool sEqual = false;

				// if both items are bolts, we have to compare only certain values
				if (item1.m_myItem.IsBolt && item2.m_myItem.IsBolt)
				{
					// Two bolts are equal when name, set, standard, diameter, length, material,
					// coating and AllSiteConnMPs all match. Position numbers play no part.
					BomBoltItem b1 = (BomBoltItem) item1.m_myItem;
					BomBoltItem b2 = (BomBoltItem) item2.m_myItem;

					sEqual = b1.Name == b2.Name &&
						b1.SetName == b2.SetName &&
						b1.Standard == b2.Standard &&
						b1.Diameter == b2.Diameter &&
						b1.BoltLength == b2.BoltLength &&
						b1.MaterialName == b2.MaterialName &&
						b1.CoatingName == b2.CoatingName &&
						b1.AllSiteConnMPs == b2.AllSiteConnMPs;
				}
				else if (item1.m_myItem.IsConnectorPattern && item2.m_myItem.IsConnectorPattern)
				{
					// Connector patterns compare six geometric and material fields. A bolt paired
					// with a connector pattern matches neither branch and falls through to the
					// general rule.
					BomConnectorPatternItem cp1 = (BomConnectorPatternItem) item1.m_myItem;
					BomConnectorPatternItem cp2 = (BomConnectorPatternItem) item2.m_myItem;

					sEqual = cp1.Name == cp2.Name &&
						cp1.StandardKey == cp2.StandardKey &&
						cp1.Diameter == cp2.Diameter &&
						cp1.Radius == cp2.Radius &&
						cp1.BoltLength == cp2.BoltLength &&
						cp1.MaterialName == cp2.MaterialName;
				}
				else
				{
					// Goes through the virtual hook, so a subclass such as a main-part group can
					// compare by its own number.
					string posNum1 = getPositionNumberToTestIfEqual(item1);
                    string posNum2 = getPositionNumberToTestIfEqual(item2);
                    // Position numbers decide only when both are non-empty and the template is not
                    // kNormal. Under kNormal, or when either number is null or empty, the sort
                    // keys below are compared instead.
                    if (posNum1 != null && posNum2 != null && posNum1.Length > 0 && posNum2.Length > 0 && BomModelExtractRepr.m_BomTemplateType != eTemplateType.kNormal)
					{
						if (posNum1.CompareTo(posNum2) == 0)
						{
							string additionalPosNum1, additionalPosNum2;
							// Only the first item's return value decides whether a second number
							// must match. If it reports one, both second numbers must be non-empty
							// and equal, so "A" against "" is not equal.
							bool hasAdditionalPosNum = getAdditionalPositionNumberToTestIfEqual(item1, out additionalPosNum1);
							getAdditionalPositionNumberToTestIfEqual(item2, out additionalPosNum2);
							if (!hasAdditionalPosNum)
								sEqual = true;
							else
							{
								if (additionalPosNum1 != null && additionalPosNum2 != null && additionalPosNum1.Length > 0 && additionalPosNum2.Length > 0)
								{
									if (additionalPosNum1.CompareTo(additionalPosNum2) == 0)
										sEqual = true;
								}
							}
						}
					}			
					// this code cannot handle correctly the case when an item has less sorting keys 
					// than the other item
					else
					{
						// Positions where either key is null are skipped. The items are equal only
						// if at least one pair was compared and every compared pair matched. For
						// {"A", null, "C"} against {"A", "X", "C"} the result is true, and if
						// every position is skipped the result stays false.
						string[] strSort1 = item1.m_myItem.strLexSort;
						string[] strSort2 = item2.m_myItem.strLexSort;

						// If either item has no sort keys at all, the items count as different.
						if (strSort1 != null && strSort2 != null)
						{
							for (int i=0; i<strSort1.Length; i++)
							{
								// compare each key
								if (strSort1[i] != null && strSort2[i] != null)
								{
									if (strSort1[i] == strSort2[i])
									{
										sEqual = true;
									}
									else
									{
										sEqual = false;
										break;
									}
								}
							}
						}
					}	
				}
					
				return sEqual;

			}


			/// <summary>
			/// Works bottom-up: children are finished before this group. The order of the steps
			/// matters. Pruning runs before merging, so removed compound-beam members are never
			/// folded into other items. Grouping members are set before equality is tested. Sorting
			/// runs on the merged list, and createSubGroups runs last because the global-category
			/// override stops scanning early on the assumption that items are already sorted.
			/// </summary>
			public void groupIdenticalChildren()
			{
				for ( int i=0 ; i<childGroups.Count ; i++ )
					((BomLogicGroup)childGroups[i]).groupIdenticalChildren();

				removeUnnecessaryItems();
				setGroupingMembersForItems();
				cummulateIdenticalItems();
				sortItems();
				sortGroups();
				createSubGroups();
			}

			/// <summary>
			/// Drops beam items that belong to a compound beam whose behavior is "OneBeam". The
			/// compound is then reported in their place. The lookup table is rebuilt from all model
			/// compound beams on every call, once per group in the tree.
			/// </summary>
			public virtual void removeUnnecessaryItems() 
			{
				// compound beam: remove the member beams of compound beams
				// that behave as one beam
				Hashtable compoundBeamsWithObjectBehavior = new Hashtable();
				// The indexer check keeps Add from being called for an Id already stored with a
				// non-null behavior, so the first such compound beam wins.
				foreach (BomCompoundBeamItem compBeam in BomModelExtractRepr.BomCompoundBeams)
					if (compoundBeamsWithObjectBehavior[compBeam.Id] == null)
						compoundBeamsWithObjectBehavior.Add(compBeam.Id, compBeam.behavior);

				for (int i = 0; i < childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem) childItems[i];

					// remove members of compound beams when object behavior is chosen
					if (item.getType() == LogicItemType.kBeam)
					{
						BomLogicItemBeam itemBeam = (BomLogicItemBeam) item;
						if (itemBeam.m_myItem.CompoundId != null && itemBeam.m_myItem.CompoundId != "")
						{
							// is it a compound beam member
							string behavior = (string)compoundBeamsWithObjectBehavior[itemBeam.m_myItem.CompoundId];
							if (behavior != null)
							{
								if (behavior == "OneBeam")
								{
									// Removing the beam and stepping the index back makes the loop
									// test the item that moved into slot i.
									childItems.RemoveAt(i);
									i--;
								}
							}
						}
					}
				}
			}

			/// <summary>
			/// Hook called last in groupIdenticalChildren, after sorting. The base version builds
			/// no subgroups.
			/// </summary>
			public virtual void createSubGroups() {}	// called for identical object tags

			/// <summary>
			/// Per-item removal test. Overrides return true for items that a summary should absorb.
			/// </summary>
			public virtual bool itemShouldBeRemoved(ref BomLogicItem item) { return false; } // base class does not remove item

			/// <summary>
			/// Hook that fills m_GroupingMember before equality testing. The base version leaves
			/// grouping members untouched.
			/// </summary>
			public virtual void setGroupingMembersForItem(ref BomLogicItem item) { }				// base version does nothing

			/// <summary>
			/// Each item computes its own quantities here. Overrides can change how quantities are
			/// derived before calculateValuesForItems asks each item for its values.
			/// </summary>
			public virtual void calculateQuantitiesForItems()
			{
				for (int i=0; i<childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem)childItems[i];
					item.calculateQuantities();
				}
			}

			/// <summary>
			/// Maps each item's per-piece totals into the Unit* fields and its group values into
			/// the Total* fields. Hidden items are included, because bHideFromOutput is checked
			/// only when writing.
			/// </summary>
			public virtual void addChildrenValues()
			{
				for (int i=0; i<childItems.Count; i++)
				{
					BomLogicItem item = (BomLogicItem)childItems[i];

					m_dfUnitWeight += item.m_dfTotalWeight;
					m_dfUnitExactWeight += item.m_dfTotalExactWeight;
					m_dfUnitPaint += item.m_dfTotalPaint;
					m_dfTotalWeight += item.m_dfGroupWeight;
					m_dfTotalExactWeight += item.m_dfGroupExactWeight;
					m_dfTotalPaint += item.m_dfGroupPaint;
					m_dfUnitPrice += item.m_dfTotalPrice;
					m_dfTotalPrice += item.m_dfGroupPrice;
					m_nUnitAmount += item.m_nQuantity;
					m_nTotalAmount += item.m_nGroupQuantity;
					m_SLength += item.m_GroupLength;
					m_SArea += item.m_GroupArea;
					m_SSawLength += item.m_GroupSawLength;
					m_nAmountBolts += item.m_myItem.totalNumberOfBolts * item.m_nGroupQuantity;
					m_nAmountOfGratingConnectors += item.m_myItem.totalNumberOfGratingConnectors * item.m_nGroupQuantity;
				}
			}

			/// <summary>
			/// Subgroup totals are added before item totals. Since both only add, the fields must
			/// still hold their zero start values when this is called.
			/// </summary>
			public virtual void calculateValues()
			{
				addGroupsValues();
				addChildrenValues();
			}

			/// <summary>
			/// The class name goes into four elements. Weights and paint are formatted through the
			/// unit objects with their trailing-zero setting, while counts and prices use plain
			/// ToString, which follows the current culture.
			/// </summary>
			public virtual void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
			{
				writer.WriteElementString("MName", m_strClassName);
				writer.WriteElementString("MGroup", m_strClassName);
				writer.WriteElementString("MClass", m_strClassName);
				writer.WriteElementString("MTOC", m_strClassName);
 
				// The "exact" weights are written next to the plain ones and go through the same
				// weight unit.
				writer.WriteElementString("MUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitWeight,bomUnits.TrimLastZeros));
				writer.WriteElementString("MUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitExactWeight,bomUnits.TrimLastZeros));
				writer.WriteElementString("MTotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight,bomUnits.TrimLastZeros));
				writer.WriteElementString("MTotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight,bomUnits.TrimLastZeros));
				
				// no paint for bolts, because there is no surface for bolts
				if( m_nType != LogicGroupType.kCategAllBolts)
				{
					// individual areas don't make sense
					writer.WriteElementString("MUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint,bomUnits.TrimLastZeros));
					// Skipped only for kCategAllBolts. Bolt summary groups of type
					// kCategAllWithSummaryBolts still get paint elements.
					writer.WriteElementString("MTotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint,bomUnits.TrimLastZeros));
				}

				// Unit and total amounts come from the items' m_nQuantity and m_nGroupQuantity
				// sums.
				writer.WriteElementString("MUnitAmount", m_nUnitAmount.ToString());
				writer.WriteElementString("MTotalAmount", m_nTotalAmount.ToString());
				writer.WriteElementString("MUnitPrice", m_dfUnitPrice.ToString());
				writer.WriteElementString("MTotalPrice", m_dfTotalPrice.ToString());
				writer.WriteElementString("MTotalBoltsAmount", m_nAmountBolts.ToString());
				writer.WriteElementString("MGratingConnectorTotalAmount", m_nAmountOfGratingConnectors.ToString());
			}

			/// <summary>
			/// Writes one element per group: attributes first, then visible items wrapped in
			/// "item", then subgroups recursively. A non-top group with no items and no subgroups
			/// writes nothing.
			/// </summary>
			public virtual void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
			{
				// leaf nodes that are empty will be omitted
				// this is not true for the TopGroup type
				if (m_nType != LogicGroupType.kTopGroup && childGroups.Count == 0 && childItems.Count == 0) return;

				// A group whose items are all hidden is not empty by the check above, so its
				// element and totals are still written.
				writer.WriteStartElement(m_strNameForXml);

				// write own data
					writeGroupAttributes (ref writer, ref bomUnits, ref ParentInfo);

				// write items
				for(int i=0; i<childItems.Count; i++)
				{
					// Hidden items are left out of the output but still count in the group's
					// totals.
					BomLogicItem item = ((BomLogicItem) childItems[i]);
					// skip this item, when it should not be forwarded to output
					if (item.m_myItem.bHideFromOutput)
						continue;

					writer.WriteStartElement("item");
						item.writeXml (ref writer, ref bomUnits, ref ParentInfo);
					writer.WriteEndElement();
				}

				// write subgroups
				for(int i=0; i<childGroups.Count; i++)
				{
					// Subgroups are written inside this group's element, after all of its items.
					BomLogicGroup grp = ((BomLogicGroup) childGroups[i]);
					grp.writeXml (ref writer, ref bomUnits, ref ParentInfo);
				}


				// Closes the element opened above, so the XML stays well formed at every level.
				writer.WriteEndElement();
			}

			// called in DSTV export
			public virtual void writeGroupAttributesDstv(ref string writer, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
			{ }

			/// <summary>
			/// Skips empty non-top leaves. It writes this group's DSTV attributes through the hook
			/// and then recurses into subgroups, passing parentAttrs on unchanged. Items are not
			/// written at this level. The output builds up in the string passed by ref.
			/// </summary>
			public virtual void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
			{
				// do not write anything for empty leaf nodes
				if (m_nType != LogicGroupType.kTopGroup && childGroups.Count == 0 && childItems.Count == 0) return;

				// write g r p attributes
				writeGroupAttributesDstv(ref writer, ref bomUnits, ref _dstvTemplate);

				// write subgroups
				for(int i=0; i<childGroups.Count; i++)
				{
					BomLogicGroup grp = ((BomLogicGroup) childGroups[i]);
					grp.writeDstv(ref writer, parentAttrs, ref bomUnits, ref _dstvTemplate);
				}
			}

			public virtual void evaluateTokens(string[] mappingList, ref BomUnits bomUnits)
			{
				// A null mapping list stops the walk for the whole subtree.
				if (mappingList == null)
					return;

				// Items of this group get their tokens replaced before the subgroups do.
				for (int i=0; i<childItems.Count; i++)
					((BomLogicItem) childItems[i]).evaluateTokens(mappingList, ref bomUnits);

				for (int i=0; i<childGroups.Count; i++)
					((BomLogicGroup) childGroups[i]).evaluateTokens(mappingList, ref bomUnits);
			}

			/// <summary>Factory method</summary> 
			public static BomLogicGroup createGroup(LogicGroupType nGroupType)
			{ BomLogicGroup ret;
				switch (nGroupType) 
				{
					case LogicGroupType.kTopGroup:	             ret = new BomLogicGroupTop(nGroupType); break;
					// kCategAll gets the global subclass because createAllStructure sets its
					// grouping flags through a cast.
					case LogicGroupType.kCategAll:	  			 ret = new BomLogicGroupAllCategoryGlobal(nGroupType);  break;
					case LogicGroupType.kCategAllBeams:	         ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllBentBeams:	     ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllCompoundBeams:	 ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllPlates:		 ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllFoldedElements: ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllGratings:		 ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllBolts:		     ret = new BomLogicGroupAllCategoryBolts(nGroupType);  break;
					case LogicGroupType.kCategAllArticles:		 ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllConnectorPatterns:ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kCategAllObjectsCustom:  ret = new BomLogicGroupAllCategory(nGroupType);  break;
					case LogicGroupType.kAssembly:	             ret = new BomLogicGroupAssembly(nGroupType);  break;
					case LogicGroupType.kMainPart:	             ret = new BomLogicGroupMp(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryBeams: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryBentBeams: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryCompoundBeams: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryPlates: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryGratings: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryBolts: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryArticles: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryConnectors: ret = new BomLogicGroupAllCategoryWithSummary(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryDstv: ret = new BomLogicGroupAllCategoryWithSummaryDstv(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryDstvBeam: ret = new BomLogicGroupAllCategoryWithSummaryDstvBeam(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryDstvPlate: ret = new BomLogicGroupAllCategoryWithSummaryDstvPlate(nGroupType);  break;
					case LogicGroupType.kCategAllWithSummaryDstvGrating: ret = new BomLogicGroupAllCategoryWithSummaryDstvGrating(nGroupType);  break;
					case LogicGroupType.kCategCompoundBeam : ret = new BomLogicGroupCompoundBeam(nGroupType);  break;
					case LogicGroupType.kCategDetailDrawing: ret = new BomLogicGroupDetailDrawing(nGroupType); break;
					case LogicGroupType.kCategDetailDrawingWithMGroup:	ret = new BomLogicGroupDetailDrawingWithMGroup(nGroupType); break;
					case LogicGroupType.kCategDetailDrawingWithSections:	ret = new BomLogicGroupDetailDrawingWithSections(nGroupType); break;
					case LogicGroupType.kCategAllDetails : ret = new BomLogicGroupAllDetails(nGroupType); break;
					case LogicGroupType.kCategDetailDrawingsForObject:	ret = new BomLogicGroupDetailDrawingsForObject(nGroupType); 	break;
					default:										ret = null;	break;
				}
			    return ret;
			}

    
			/// <summary>
			/// Builds the full group tree for one template type from the extracted model data and
			/// returns its root. A template type without a case returns a top group with no
			/// children.
			/// </summary>
			public static BomLogicGroupTop createAllStructure( eTemplateType nBomTemplateType)
			{
				// The top group is created first, so every template returns a root, and writeXml
				// keeps it even when it is empty.
				BomLogicGroupTop top = (BomLogicGroupTop) createGroup(LogicGroupType.kTopGroup);
		
				switch (nBomTemplateType)
				{
						/* with general templates every part is put in one category,
	     				 regarding of its type */
					case eTemplateType.kNormal:		// custom made template
					{
						BomLogicGroup all;
						// Custom templates put every kind of object, connectors included, into one
						// category and leave grouping to the template.
						all = createGroup(LogicGroupType.kCategAllObjectsCustom);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBentBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomCompoundBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomPlates));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomGratings));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBolts));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBoltsSite));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomConnectors));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomArticles));
						top.AddSubGroup(all);
						break;
					}
					case eTemplateType.kDstv:	// dstv
					{

						// One flat list of all model objects. Each main-part group below picks its
						// members from it by main-part id.
						ArrayList objects = new ArrayList();
						objects.AddRange(BomModelExtractRepr.BomBeams);
						objects.AddRange(BomModelExtractRepr.BomBentBeams);
						objects.AddRange(BomModelExtractRepr.BomCompoundBeams);
						objects.AddRange(BomModelExtractRepr.BomPlates);
						objects.AddRange(BomModelExtractRepr.BomGratings);
						objects.AddRange(BomModelExtractRepr.BomBolts);
						objects.AddRange(BomModelExtractRepr.BomBoltsSite);
						objects.AddRange(BomModelExtractRepr.BomArticles);
						objects.AddRange(BomModelExtractRepr.BomConnectors);

						// Named assemblies are written first and an unnamed first assembly last.
						// With assemblies "", "A", "B", the first pass covers indices 1..2 and
						// gives groups A and B. The second pass covers index 0 only and then ends
						// the loop. If the first assembly is named, one pass covers all of them.
						if (BomModelExtractRepr.Assemblies.Length > 0)
						{
							// if first assembly has no name, we assume the file is not JcfCommonInterface
							//  and there should be top level main part groups also.
							bool firstIsTop = false;

							int first = 0;
							int last = BomModelExtractRepr.Assemblies.Length;
							if (BomModelExtractRepr.Assemblies[0].Name == "")
							{
								first = 1;
							}
							else
							{
								firstIsTop = true;
							}

							do
							{
								// Marks the single-index second pass as the final one so the
								// do-while ends after it.
								if (first == 0 && last == 1)
									firstIsTop = true;
								for (int i = first; i < last; i++)
								{
									BomAssembly assy = BomModelExtractRepr.Assemblies[i];
									BomLogicGroupAssembly assyGroup = (BomLogicGroupAssembly) createGroup(LogicGroupType.kAssembly);
									assyGroup.AssemblyName = assy.Name;
									assyGroup.bGetSetXslContainsSingleparts = assy.bXslContainsSingleparts;

									// A main part joins the assembly whose name equals its
									// AssemblyName. A main part matching no assembly name gets no
									// group.
									for (int mainPartCount = 0; mainPartCount < BomModelExtractRepr.MainParts.Length; mainPartCount++)
									{
										BomMainPart mp = BomModelExtractRepr.MainParts[mainPartCount];
										if (mp.AssemblyName == assy.Name)
										{
											BomLogicGroupMp mainPartGroup = (BomLogicGroupMp) createGroup(LogicGroupType.kMainPart);
											mainPartGroup.BasePart = mp.BasePart;
											mainPartGroup.BasePartName = mp.BasePartName;
											mainPartGroup.Id = mp.Id ;
											mainPartGroup.Num = mp.Num;
											mainPartGroup.NCFile = mp.NCFile;
											mainPartGroup.Assembly = assy.Name;
											mainPartGroup.Quantity = mp.XQuantity;

											// The orphan-nodes main part is labelled "Unconnected
											// parts" with number 60000 and quantity 1. The number
											// is also written back onto the shared model main
											// part.
											if (mp.BasePart == "OrphanNodes")
											{
												mp.Num = "60000";
												mainPartGroup.BasePartName = "Unconnected parts";
												mainPartGroup.Num = "60000";
												mainPartGroup.Quantity = 1;
											}
											// XML-Quantity BomItems are created in ctor BomLogicGroupMp
											mainPartGroup.MainPart = mp;
											// add corresponding boms
											foreach (BomItem bomitem in objects)
											{
												// Objects are matched by main-part id, and the whole
												// object list is scanned for each main part. An
												// object can also land in more than one group if
												// several main parts share a BasePart.
												if (mainPartGroup.BasePart == bomitem.MainPartId)
												{
													// The object that is itself the main part takes the
													// group's NC file name, which changes the model
													// object.
													if (bomitem.IsMainPart)
														bomitem.NCFile = mainPartGroup.NCFile;
													mainPartGroup.AddItem(BomLogicItem.createLogicItem(bomitem));
												}
											}
											assyGroup.AddSubGroup(mainPartGroup);
										}
									}
									// singleparts are not assigned to main part groups, so build separate group
									if (BomModelExtractRepr.MainParts.Length == 0)
									{
										BomLogicGroupMp mainPartGroup = (BomLogicGroupMp) createGroup(LogicGroupType.kMainPart);
										BomMainPart mp = new BomMainPart("");
										mp.Num = "60000";
										mainPartGroup.MainPart = mp;
										mainPartGroup.BasePartName = "Unconnected parts";
										mainPartGroup.Num = "60000";
										mainPartGroup.Quantity = 1;

										foreach (BomItem bomitem in objects)
										{
											mainPartGroup.AddItem(BomLogicItem.createLogicItem(bomitem));
										}
										assyGroup.AddSubGroup(mainPartGroup);
									} // end of boms with no main part
									top.AddSubGroup(assyGroup);
								}
								// Prepares the second run, which covers index 0 only. It matters
								// only when the first assembly was unnamed.
								first = 0;
								last = 1;

							}
							while (!firstIsTop); // create second run for mainparts with no assembly
						}
						break;
					}
					// Both general lists use one global category, filled in the same order as the
					// custom template except that connectors are not added.
					case eTemplateType.kGeneralList:	// 2000
					case eTemplateType.kGeneralPartsList://3000
					{
						BomLogicGroup all = createGroup(LogicGroupType.kCategAll);
						// set detailed (3000) or not
						bool groupByEqualSinglePartNumber = false;
						// Grouping by single-part number applies only when the first sort key is
						// "INum". An empty sort list leaves it off.
						if (BomItem.SPSorting.Sort.Length > 0)
						{
							if (BomItem.SPSorting.Sort[0] == "INum")
								groupByEqualSinglePartNumber = true;
						}
						((BomLogicGroupAllCategoryGlobal) all).GroupByMainPartNumber = (nBomTemplateType == eTemplateType.kGeneralPartsList);
						((BomLogicGroupAllCategoryGlobal) all).GroupBySinglePartNumber = groupByEqualSinglePartNumber;
						
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBentBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomCompoundBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomPlates));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomGratings));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBolts));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBoltsSite));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomArticles));
						top.AddSubGroup(all);
						break;
					}

					/* with category templates the parts are categorized according to their
					 * type. The categories have names like in the IPart object */ 
					case eTemplateType.kPartsList:		// 5000
					case eTemplateType.kTypesList:		// 7000
					{
						// Beams and plates are split by the model into unfolded and folded kinds.
						// Only folded plates get their own category here.
						BomItem[] unfoldedBeams;
						BomItem[] unfoldedPlates;
						BomItem[] foldedPlates;

						BomModelExtractRepr.getUnfoldedElements(out unfoldedBeams, out unfoldedPlates, out foldedPlates);

						BomLogicGroup BeamGroup = createGroup(LogicGroupType.kCategAllBeams);
						BeamGroup.AddItems(BomLogicItem.createLogicItems(unfoldedBeams));
						// Compound beams are listed in the beams category, next to the unfolded
						// beams.
						BeamGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomCompoundBeams));
						top.AddSubGroup(BeamGroup);

						BomLogicGroup BentBeamGroup = createGroup(LogicGroupType.kCategAllBentBeams);
						BentBeamGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBentBeams)); 
						top.AddSubGroup(BentBeamGroup);
						
						BomLogicGroup PlateGroup = createGroup(LogicGroupType.kCategAllPlates);
						PlateGroup.AddItems(BomLogicItem.createLogicItems(unfoldedPlates));
						top.AddSubGroup(PlateGroup);

						BomLogicGroup FoldedPlateGroup = createGroup(LogicGroupType.kCategAllFoldedElements);
						FoldedPlateGroup.AddItems(BomLogicItem.createLogicItems(foldedPlates));
						top.AddSubGroup(FoldedPlateGroup);

						BomLogicGroup GratingGroup = createGroup(LogicGroupType.kCategAllGratings);
						GratingGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomGratings));
						top.AddSubGroup(GratingGroup);

						// Shop bolts and site bolts share one bolt category, which writes no paint
						// elements.
						BomLogicGroup BoltGroup = createGroup(LogicGroupType.kCategAllBolts);
						BoltGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBolts));
						BoltGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBoltsSite));
						top.AddSubGroup(BoltGroup);

						BomLogicGroup ConnectorPatternGroup = createGroup(LogicGroupType.kCategAllConnectorPatterns);
						ConnectorPatternGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomConnectors));
						top.AddSubGroup(ConnectorPatternGroup);

						BomLogicGroup ArticleGroup = createGroup(LogicGroupType.kCategAllArticles);
						ArticleGroup.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomArticles));
						top.AddSubGroup(ArticleGroup);

						// All eight categories are added even when empty, and writeXml later drops
						// the empty ones.
						break;
					}

					case eTemplateType.kStructuredList:	// part- and assyslist 4000
					case eTemplateType.kMainPartsList:	// mainparts		8000
					{
						// Uses the same assembly and main-part walk as the DSTV case. There is no
						// orphan renumbering and no fallback group when the model has no main
						// parts.
						ArrayList objects = new ArrayList();

						objects.AddRange(BomModelExtractRepr.BomBeams);
						objects.AddRange(BomModelExtractRepr.BomBentBeams);
						objects.AddRange(BomModelExtractRepr.BomCompoundBeams);
						objects.AddRange(BomModelExtractRepr.BomPlates);
						objects.AddRange(BomModelExtractRepr.BomGratings);
						objects.AddRange(BomModelExtractRepr.BomBolts);
						objects.AddRange(BomModelExtractRepr.BomBoltsSite);
						objects.AddRange(BomModelExtractRepr.BomArticles);
						objects.AddRange(BomModelExtractRepr.BomConnectors);

						if (BomModelExtractRepr.Assemblies.Length > 0)
						{
							// if first assembly has no name, we assume the file is not JcfCommonInterface
							//  and there should be top level main part groups also.
							bool firstIsTop = false;

							int first = 0;
							int last = BomModelExtractRepr.Assemblies.Length;
							if (BomModelExtractRepr.Assemblies[0].Name == "")
							{
								first = 1;
							}
							else
							{
								firstIsTop = true;
							}

							do
							{
								if (first == 0 && last == 1)
									firstIsTop = true;
								for (int i = first; i < last; i++)
								{
									BomAssembly assy = BomModelExtractRepr.Assemblies[i];
									BomLogicGroupAssembly assyGroup = (BomLogicGroupAssembly) createGroup(LogicGroupType.kAssembly);
									assyGroup.AssemblyName = assy.Name;
									assyGroup.bGetSetXslContainsSingleparts = assy.bXslContainsSingleparts;

									for (int mainPartCount = 0; mainPartCount < BomModelExtractRepr.MainParts.Length; mainPartCount++)
									{
										BomMainPart mp = BomModelExtractRepr.MainParts[mainPartCount];
										if (mp.AssemblyName == assy.Name)
										{
											BomLogicGroupMp mainPartGroup = (BomLogicGroupMp) createGroup(LogicGroupType.kMainPart);
											mainPartGroup.BasePart = mp.BasePart;
											mainPartGroup.BasePartName = mp.BasePartName;
											mainPartGroup.Id = mp.Id ;
											mainPartGroup.Num = mp.Num;
											mainPartGroup.NCFile = mp.NCFile;
											mainPartGroup.Assembly = assy.Name;
											mainPartGroup.Quantity = mp.XQuantity;
											// XML-Quantity BomItems are created in ctor BomLogicGroupMp
											mainPartGroup.MainPart = mp;
											// add corresponding boms
											foreach (BomItem bomitem in objects)
											{
												if (mainPartGroup.BasePart == bomitem.MainPartId)
												{
													// A bolt tied to a first connected object lands only
													// in the main-part group whose m_strEqualPartIDs
													// contain that object. If the bolt's main-part id
													// matches groups X and Y but the connected object is
													// among X's equal parts, only X lists it. The
													// orphan-nodes group accepts such bolts directly.
													if (bomitem.IsBolt && (!string.IsNullOrEmpty(((BomBoltItem)bomitem).FirstConnObjId)) && "OrphanNodes" != mainPartGroup.BasePart)
													{
														// dont't add bolt in mainpart group of connected part,
														// bolt will be added in mainpart group of first connected part
														if (mainPartGroup.MainPart.m_strEqualPartIDs.Contains(((BomBoltItem)bomitem).FirstConnObjId))
															mainPartGroup.AddItem(BomLogicItem.createLogicItem(bomitem));

													}
													else
													{
														// Only objects reaching this branch can inherit the
														// group's NC file name. Bolts handled above never
														// do.
														if (bomitem.IsMainPart)
															bomitem.NCFile = mainPartGroup.NCFile;
														mainPartGroup.AddItem(BomLogicItem.createLogicItem(bomitem));
													}
												}
											}
											assyGroup.AddSubGroup(mainPartGroup);
										}
									}
 									top.AddSubGroup(assyGroup);
								}
								first = 0;
								last = 1;

							}
							while (!firstIsTop); // create second run for mainparts with no assembly
						}

						break;
					}

					/* with summary templates the parts are categorized according to their
					 * type with use of summay items. The categories have names like in the IPart object */ 
					case eTemplateType.kSummaryList:	// 6000
					case eTemplateType.kSummaryTypesList:		// 9000
					{
						// One summary category per kind. Beams, compound beams and bent beams
						// share the beam summary, and folded plates are left out.
						BomLogicGroup all;
						all = createGroup(LogicGroupType.kCategAllWithSummaryBeams);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomCompoundBeams));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBentBeams));
						top.AddSubGroup(all);
						all = createGroup(LogicGroupType.kCategAllWithSummaryPlates);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomPlates));
						// ...folded plates are not being output in summary lists
						top.AddSubGroup(all);
						all = createGroup(LogicGroupType.kCategAllWithSummaryGratings);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomGratings));
						top.AddSubGroup(all);
						all = createGroup(LogicGroupType.kCategAllWithSummaryArticles);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomArticles));
						top.AddSubGroup(all);
						all = createGroup(LogicGroupType.kCategAllWithSummaryBolts);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBolts));
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomBoltsSite));
						top.AddSubGroup(all);
						all = createGroup(LogicGroupType.kCategAllWithSummaryConnectors);
						all.AddItems(BomLogicItem.createLogicItems(BomModelExtractRepr.BomConnectors));
						top.AddSubGroup(all);

						break;
					}
					case eTemplateType.kCompoundBeamsList:	// compound beams
					{
						// One group per compound beam whose behavior is not "Separated". Each
						// group is named after the compound and collects the member beams that
						// carry its Id.
						foreach (BomCompoundBeamItem compBeam in BomModelExtractRepr.BomCompoundBeams)
						{
							if (compBeam.behavior == "Separated")
								continue;
							BomLogicGroupCompoundBeam compBeamGroup = (BomLogicGroupCompoundBeam) createGroup(LogicGroupType.kCategCompoundBeam);
							compBeamGroup.setNameForClass(compBeam.Name);
							compBeamGroup.CompoundBeam = compBeam;
							foreach (BomBeamItem beam in BomModelExtractRepr.BomBeams)
							{
								if (beam.CompoundId != null && beam.CompoundId != "")
								{
									if (beam.CompoundId == compBeam.Id)
									{
										// Each member beam takes the compound's hide flag. This
										// changes the model beam, so the flag also applies
										// wherever else that beam is output.
										beam.bHideFromOutput = compBeam.bHideFromOutput;
										compBeamGroup.AddItem(BomLogicItem.createLogicItem(beam));
									}
								}
							}
							top.AddSubGroup(compBeamGroup);
						}

						break;
					}

					case eTemplateType.kDerivedDocumentsList: // 12000
					{
						// These three flags come from the model's object selection and are shared
						// by the drawing-type test below.
						bool mainpart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kMainPartObject);
						bool singlePart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kSinglePartObject);
						bool overview = BomModelExtractRepr.IsItemPresent(eSteelObjects.kOverviewObject);

						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// only detail drawings for currently selected steelobjekts must be written out
							if ((int.Parse(detail.DrawingType) == 2) && (mainpart != false) ||
								(int.Parse(detail.DrawingType) == 1) && (singlePart != false) ||
								(int.Parse(detail.DrawingType) == 0) && (overview != false))
							{
								// Each qualifying drawing gets its own group holding the drawing
								// itself as the only item, so sortGroups can order the drawings.
								BomLogicGroupDetailDrawing detailGouped = (BomLogicGroupDetailDrawing) createGroup(LogicGroupType.kCategDetailDrawing);
								detailGouped.DetailDrawing = detail;
								detailGouped.AddItem(BomLogicItem.createLogicItem(detail));
								top.AddSubGroup(detailGouped);								
							}
						}
						break;
					}
					case eTemplateType.kDerivedDocumentsSectionsList:  // 13000
					{
						bool mainpart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kMainPartObject);
						bool singlePart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kSinglePartObject);
						bool overview = BomModelExtractRepr.IsItemPresent(eSteelObjects.kOverviewObject);

						// Three AllDetails groups named Mainparts, Singleparts and Overviews are
						// always added. Any that stay empty are dropped when writing.
						BomLogicGroupAllDetails mainpartGroup = (BomLogicGroupAllDetails) createGroup(LogicGroupType.kCategAllDetails);
						mainpartGroup.setNameForXml("Mainparts");
						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// all mainparts are inside the mainpart group 
							// for every drawing in one group seperated by sections
							
							//  set the index of the current detail for the cloned BomDetailDrawing
							//  Note:  BomList data has to be cloned otherwise the data is left in wrong state
							int bomLogicItemIndex = 0;
							// only cloned mainpart sections are written out.
							foreach( BomDetailObject bomItem in detail.DetailObjects)
							{				
								// Each detail object of the matching kind gets its own section
								// group with a copy of its drawing. The index records the object's
								// position among all of the drawing's detail objects.
								if (bomItem.DrawingType == eDrawingType.kMainPart)
								{
									if (mainpart)  // mainpart may not be written out
									{
										BomLogicGroupDetailDrawingWithSections groupingTemp = (BomLogicGroupDetailDrawingWithSections) createGroup(LogicGroupType.kCategDetailDrawingWithSections);
										// Each section group gets its own copy of the drawing, so
										// setting CurrentDetailIndex for one section does not
										// change the drawing seen by the others.
										groupingTemp.DetailDrawing = new BomDetailDrawing(detail);
										groupingTemp.CurrentDetailObjIndex = bomLogicItemIndex;
										groupingTemp.AddItem(BomLogicItem.createLogicItem(bomItem));
										mainpartGroup.AddSubGroup(groupingTemp);
									}
								}
								// Counts every detail object, matching or not. For objects main,
								// single, main, the two main-part sections get indices 0 and 2.
								bomLogicItemIndex++;
							}
						}
						top.AddSubGroup(mainpartGroup);							
					
						// all singleparts are inside the singlepart group 

						BomLogicGroupAllDetails singlepartGroup = (BomLogicGroupAllDetails) createGroup(LogicGroupType.kCategAllDetails);
						singlepartGroup.setNameForXml("Singleparts");
						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// all singleparts are inside the singlepart group 
							// for every drawing in one group seperated by sections
							
							//  set the index of the current detail for the cloned BomDetailDrawing
							//  Note:  BomList data has to be cloned otherwise the data is left in wrong state
							int bomLogicItemIndex = 0;
							// only cloned singlepart sections are written out.
							foreach( BomDetailObject bomItem in detail.DetailObjects)
							{				
								// Same walk as for main parts, filtered to single-part objects.
								// The index again counts every object of the drawing.
								if (bomItem.DrawingType == eDrawingType.kSinglepart)
								{
									if (singlePart)  // singlepart may be written out
									{
										BomLogicGroupDetailDrawingWithSections groupingTemp = (BomLogicGroupDetailDrawingWithSections) createGroup(LogicGroupType.kCategDetailDrawingWithSections);
										groupingTemp.DetailDrawing = new BomDetailDrawing(detail);
										groupingTemp.CurrentDetailObjIndex = bomLogicItemIndex;
										groupingTemp.AddItem(BomLogicItem.createLogicItem(bomItem));
										singlepartGroup.AddSubGroup(groupingTemp);
									}
								}
								bomLogicItemIndex++;
							}
						}
						top.AddSubGroup(singlepartGroup);									

						// all overview drawings are inside the overview group 

						BomLogicGroupAllDetails overviewGroup = (BomLogicGroupAllDetails) createGroup(LogicGroupType.kCategAllDetails);
						overviewGroup.setNameForXml("Overviews");

						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// all overviews are inside the overview group 
							// for every drawing in one group seperated by sections
							
							//  set the index of the current detail for the cloned BomDetailDrawing
							//  Note:  BomList data has to be cloned otherwise the data is left in wrong state
							int bomLogicItemIndex = 0;
							// only cloned overview sections are written out.
							foreach( BomDetailObject bomItem in detail.DetailObjects)
							{				
								// Same walk again for overview objects. Only the group name and
								// the selection flag differ.
								if (bomItem.DrawingType == eDrawingType.kOverview)
								{
									if (overview)  // overviews may be written out
									{
										BomLogicGroupDetailDrawingWithSections groupingTemp = (BomLogicGroupDetailDrawingWithSections) createGroup(LogicGroupType.kCategDetailDrawingWithSections);
										groupingTemp.DetailDrawing = new BomDetailDrawing(detail);
										groupingTemp.CurrentDetailObjIndex = bomLogicItemIndex;
										groupingTemp.AddItem(BomLogicItem.createLogicItem(bomItem));
										overviewGroup.AddSubGroup(groupingTemp);
									}
								}
								bomLogicItemIndex++;
							}
						}
						top.AddSubGroup(overviewGroup);									
						break;
					}

					case eTemplateType.kDerivedDocumentsStructuredList:  // 14000
					{
						bool mainpart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kMainPartObject);
						bool singlePart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kSinglePartObject);
						bool overview = BomModelExtractRepr.IsItemPresent(eSteelObjects.kOverviewObject);

						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// only detail drawings for currently selected steelobjekts must be written out
							if ((int.Parse(detail.DrawingType) == 2) && (mainpart != false) ||
								(int.Parse(detail.DrawingType) == 1) && (singlePart != false) ||
								(int.Parse(detail.DrawingType) == 0) && (overview != false))
							{
								// One group per qualifying drawing holds all of its detail objects
								// as items. The detail-drawing subclass writes the footnote and
								// drawing attributes for it.
								BomLogicGroupDetailDrawingWithMGroup detailGrouped = (BomLogicGroupDetailDrawingWithMGroup) createGroup(LogicGroupType.kCategDetailDrawingWithMGroup);
								detailGrouped.DetailDrawing = detail;
								detailGrouped.AddItems(BomLogicItem.createLogicItems(detail.DetailObjects));
								top.AddSubGroup(detailGrouped);								
							}
						}
						break;
					}
					case eTemplateType.kDerivedDocumentsObjectsList:  // 15000
					{
						bool mainpart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kMainPartObject);
						bool singlePart = BomModelExtractRepr.IsItemPresent(eSteelObjects.kSinglePartObject);
						bool overview = BomModelExtractRepr.IsItemPresent(eSteelObjects.kOverviewObject);

						// One group collects the detail objects of every qualifying drawing, and
						// it is added even when nothing qualifies.
						BomLogicGroupDetailDrawingsForObject detailGroup = (BomLogicGroupDetailDrawingsForObject) 
							createGroup(LogicGroupType.kCategDetailDrawingsForObject);

						foreach(BomDetailDrawing detail in BomModelExtractRepr.DetailDrawings)
						{
							// only detail drawings for currently selected steelobjekts must be written out
							if ((int.Parse(detail.DrawingType) == 2) && (mainpart != false) ||
								(int.Parse(detail.DrawingType) == 1) && (singlePart != false) ||
								(int.Parse(detail.DrawingType) == 0) && (overview != false))
							{
								// Items from different drawings end up side by side in one list,
								// so groupIdenticalChildren can merge equal objects across
								// drawings.
								detailGroup.AddItems(BomLogicItem.createLogicItems(detail.DetailObjects));								
							}
						}

						top.AddSubGroup(detailGroup);	
						break;
					}
				}

				// all done
				return top;

			}
    } // base class BomLogicGroup
} //namespace
