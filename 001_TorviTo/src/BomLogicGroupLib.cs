using System;
using System.Collections;
using System.Xml;
using System.Windows.Forms;

namespace TorviTo
{
		/// <summary>
		/// Assembly group. It carries the assembly name and the XSL single-parts flag given by the
		/// builder.
		/// </summary>
		public class BomLogicGroupAssembly : BomLogicGroup
		{
			// member data
			private string m_strAssemblyName;
			private bool m_bXslContainsSingleparts = false;

			public BomLogicGroupAssembly (LogicGroupType nType) : base (nType)
			{										
			}

			public string AssemblyName { get { return m_strAssemblyName; } set { m_strAssemblyName = value; } }
			public bool bGetSetXslContainsSingleparts { get { return m_bXslContainsSingleparts; } set { m_bXslContainsSingleparts = value; } }
		}

		public class BomLogicGroupTop : BomLogicGroup
		{
			public BomLogicGroupTop (LogicGroupType nType) : base (nType)
			{										
			}
		}

		public class BomLogicGroupAllDetails : BomLogicGroup
		{
			public BomLogicGroupAllDetails (LogicGroupType nType) : base (nType)
			{										
				
			}
		}

		/// <summary>
		/// Global category for the 2000 and 3000 templates. The two flags choose the key used for
		/// equality and subgrouping.
		/// </summary>
		public class BomLogicGroupAllCategoryGlobal : BomLogicGroup
		{
			bool m_bGroupByMainPartNumber = false;
			bool m_bGroupByEqualPartNumber = false;
			
			public BomLogicGroupAllCategoryGlobal (LogicGroupType nType) : base (nType)
			{										
			}

			public bool GroupByMainPartNumber
			{
				set { m_bGroupByMainPartNumber = value; }
				get { return m_bGroupByMainPartNumber; }
			}

			public bool GroupBySinglePartNumber
			{
				set { m_bGroupByEqualPartNumber = value; }
				get { return m_bGroupByEqualPartNumber; }
			}
			
			
			/// <summary>
			/// Both flag combinations that include main part grouping use the main part number at
			/// index 1.
			/// </summary>
			public override string getPositionNumberToTestIfEqual (BomLogicItem item)
			{
				// if equal identifiers should be grouped together
				if (this.m_bGroupByEqualPartNumber && !m_bGroupByMainPartNumber)
					return item.m_myItem.NumP;
				else if (!this.m_bGroupByEqualPartNumber && m_bGroupByMainPartNumber)
					return item.m_myItem.m_strMainPartNumbers[1];
				else if (this.m_bGroupByEqualPartNumber && m_bGroupByMainPartNumber)
					return item.m_myItem.m_strMainPartNumbers[1];
				else
				{
					// With no grouping, clearing the compare number and returning null make
					// itemsAreEqual fall back to the sort keys.
					item.m_strTestIfEqualPartNumber = null;		// void group creation
					return null;
				}
			}

			/// <summary>
			/// Attaches matching later items as subitems of the first one and removes them. It runs
			/// after sorting, so matches come next to each other.
			/// </summary>
			public override void createSubGroups()
			{
				if (!m_bGroupByEqualPartNumber && !m_bGroupByMainPartNumber)
					return;

				// i is reset before the main part pass. When both flags are set, the main part
				// pass starts again at the beginning of the list.
				int i = 0;
				ArrayList groupList = new ArrayList();


				// create group for equalPartNumber
				if (this.m_bGroupByEqualPartNumber)
				{
					while(i < childItems.Count - 1)
					{
						BomLogicItem item = (BomLogicItem) childItems[i];
						item.SubgrouCalculationWeight = item.nettWeight;

						// Later items match when their number begins with this number after
						// leading zeros are trimmed. For example, with NumP "12", "12" and "120"
						// (giving "12") match, and "0120" matches too, because "01" trims to "1".
						int stiredSinglePartLength = item.m_myItem.NumP.Length;
						for (int j=i+1; j<childItems.Count; j++)
						{
							BomLogicItem item1 = (BomLogicItem) childItems[j];
							// min length should be equal and
							//  substrings should be equal
							if (item1.m_myItem.NumP.Length >= stiredSinglePartLength)
							{	
								string cmp = "";
								cmp = item1.m_myItem.NumP.Substring(0, stiredSinglePartLength);
								cmp = cmp.TrimStart(new char[]{'0'});
								if (cmp == item.m_myItem.NumP)
								{
									// group matches
									item1.SubgrouCalculationWeight = item1.nettWeight;
									item.AddSubItem(item1);
									childItems.RemoveAt(j);
									j--;
								}
								else
								{
									// as sorting has already taken place we
									// break for performance but this does not treat
									//  all missing cases
									if (item1.m_myItem.NumP.CompareTo(item.m_myItem.NumP) > 0)
										break;
								}
							}
							else	// let's break anyway as sorting has already taken place and led us to numbers
								// that are shorter than the string we have to compare
								break;
						}
						// next action is getting the next item as current item
						i++;
					}
				}

				// create group for mainpart and sorting type 3000
				if (this.m_bGroupByMainPartNumber)
				{
					i = 0;
					// Matches exact compare numbers across the rest of the list without stopping
					// early.
					while(i < childItems.Count - 1)
					{
						BomLogicItem item = (BomLogicItem) childItems[i];

						item.SubgrouCalculationWeight = item.nettWeight;
						
						for (int j=i+1; j<childItems.Count; j++)
						{
							BomLogicItem item1 = (BomLogicItem) childItems[j];
							if (item1.m_strTestIfEqualPartNumber == item.m_strTestIfEqualPartNumber)
							{
								// group matches
								item1.SubgrouCalculationWeight = item1.nettWeight;
								item.AddSubItem(item1);
								childItems.RemoveAt(j);
								j--;
							}
						}
						// next action is getting the next item as current item
						i++;
					}
				}
			}
		}

		/// <summary>
		/// Bolt category. Bolts are grouped by set name.
		/// </summary>
		public class BomLogicGroupAllCategoryBolts : BomLogicGroup
		{
			public BomLogicGroupAllCategoryBolts (LogicGroupType nType) : base (nType)
			{										
			}

			public override void setGroupingMembersForItem(ref BomLogicItem item)
			{
				// Only the first grouping member is set; the others keep their earlier values.
				item.m_myItem.m_GroupingMember[0] = item.m_myItem.m_strSetName;
			}

		}

		/// <summary>
		/// Summary category. Items without identifiers are grouped under their summary string so
		/// they merge into a sum item.
		/// </summary>
		public class BomLogicGroupAllCategoryWithSummary : BomLogicGroup
		{
			public BomLogicGroupAllCategoryWithSummary (LogicGroupType nType) : base (nType)
			{										
			}
		
			public override void setGroupingMembersForItem(ref BomLogicItem item)
			{
				// Set grouping members depending on output mode (visible items without
				// identifiers in sorting key and also in identifers are hidden amongst
				// a group).
				if (!BomModelExtractRepr.m_bIdentifiersOutput || !BomModelExtractRepr.ShowEntityPropVisible)
				{
					switch (item.getType())
					{
						case LogicItemType.kBeam : 
						{	
							if (!((BomItemBeam) item.m_myItem).m_bIsIdentifier && 
								!((BomBeamItem) item.m_myItem).IsSortingMemberIdentifier && 
								((BomLogicItemBeam) item).IsNoSortingMemberModifier)
							{
								item.m_myItem.m_GroupingMember[0] = item.m_strSummaryString;
							}
							return;
						}
						case LogicItemType.kBentBeam : 
						{	
							if (!((BomItemBentBeam) item.m_myItem).m_bIsIdentifier && 
								!((BomBentBeamItem) item.m_myItem).IsSortingMemberIdentifier)
							{
								item.m_myItem.m_GroupingMember[0] = item.m_strSummaryString;
							}
							return;
						}
						case LogicItemType.kPlate : 
						{	
							if (!((BomItemPlate) item.m_myItem).m_bIsIdentifier)
							{
								bool bIdentifier = false;
								// A plate whose first sorting key makes it a sorting member keeps
								// its own grouping.
								if (BomModelExtractRepr.SortingKeys != null && BomModelExtractRepr.SortingKeys[0] != null)
								{
									if (((BomPlateItem) item.m_myItem).IsSortingMember(BomModelExtractRepr.SortingKeys[0]))
										bIdentifier = true;
								}

								if (!bIdentifier)
									item.m_myItem.m_GroupingMember[0] = item.m_strSummaryString;
							}
							return;
						}
						case LogicItemType.kGrating:
						{	
							// a grating is not an ordinary plate, because a different
							// sorting member is checked here
							if (((BomItemGrating) item.m_myItem).m_bIsIdentifier == false &&
								((BomLogicItemGrating) item).IsNoSortingMemberModifier)
							{
								// reasoning: We want to know, if an item has a sorting
								// member: Then we don't add this item into the sum-item.
								// Otherwise there'll be problems with different finishings:
								// we want to have a sum item for chequered plate and one
								// for punched plate independently if it has a sorting
								// member or not.
								item.m_myItem.m_GroupingMember[0] = item.m_strSummaryString;
								return;
							}
							// Gratings with an identifier or a sorting member modifier fall out of
							// the switch and keep their grouping.
							break;
						}
						
					}
				}
			}
		
			/// <summary>
			/// True means the item is a sum item to suppress. Items that are sorting member
			/// identifiers are never removed.
			/// </summary>
			public override bool itemShouldBeRemoved(ref BomLogicItem item)
			{
				// suppress sum-items

				// do that only in the non extended mode: They cannot
				// have sort-boms, even if userdefined sorting keys would

				// be present.

				if (!item.m_myItem.IsSortingMemberIdentifier)
					switch (item.getType())
					{
						case LogicItemType.kBeam: return ((BomLogicItemBeam) item).IsNoSortingMemberModifier;
						// moved identifier check to plate and folded plate: otherwise bentbeams and gratings
						// would lead to error when exporting because they don't implement IPlate
						case LogicItemType.kPlate:
						{
							bool plate = ((BomItemPlate) item.m_myItem).m_bIsIdentifier == false;
							return plate && ((BomLogicItemPlate) item).IsNoSortingMemberModifier;
						}
						case LogicItemType.kFoldedPlate:
						{	
							// a folded plate is handled like an ordinary plate
							bool plate = ((BomItemPlate) item.m_myItem).m_bIsIdentifier == false;
							return plate && ((BomLogicItemPlate) (BomLogicItemFoldedPlate) item).IsNoSortingMemberModifier;
						}

						case LogicItemType.kGrating:        // dito
						{
							bool grat = ((BomItemGrating)item.m_myItem).m_bIsIdentifier == false;
							return grat && ((BomLogicItemGrating)item).IsNoSortingMemberModifier;
						}
					}
				
				return false;
			}
		}

		public class BomLogicGroupAllCategoryWithSummaryDstv : BomLogicGroup
		{
			public BomLogicGroupAllCategoryWithSummaryDstv (LogicGroupType nType) : base (nType)
			{										
			
			}
			
			override public void writeGroupAttributesDstv(ref string writer, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
			{
			}
		}

		/// <summary>
		/// Beam DSTV summary group. It removes nothing and uses the base behavior.
		/// </summary>
		public class BomLogicGroupAllCategoryWithSummaryDstvBeam : BomLogicGroup
		{
			public BomLogicGroupAllCategoryWithSummaryDstvBeam (LogicGroupType nType) : base (nType)
			{										
			}
		}

		/// <summary>
		/// DSTV plate summary group. Only plates and folded plates can be suppressed here.
		/// </summary>
		public class BomLogicGroupAllCategoryWithSummaryDstvPlate : BomLogicGroup
		{
			public BomLogicGroupAllCategoryWithSummaryDstvPlate (LogicGroupType nType) : base (nType)
			{										
			}

			public override bool itemShouldBeRemoved(ref BomLogicItem item)
			{
				// suppress sum-items

				// do that only in the non extended mode: They cannot
				// have sort-boms, even if userdefined sorting keys would

				// be present.

				if (!item.m_myItem.IsSortingMemberIdentifier)
					switch (item.getType())
				{
					case LogicItemType.kPlate:
					{
						bool plate = ((BomItemPlate) item.m_myItem).m_bIsIdentifier == false;
						return plate
								&& ((BomLogicItemPlate) item).IsNoSortingMemberModifier;
					}
					case LogicItemType.kFoldedPlate:
					{
						// a folded plate is handled like an ordinary plate
						bool plate = ((BomItemPlate) item.m_myItem).m_bIsIdentifier == false;
						return plate
								&& ((BomLogicItemPlate) (BomLogicItemFoldedPlate) item).IsNoSortingMemberModifier;
					}
				}
				
				return false;
			}

		}

		/// <summary>
		/// DSTV grating summary group. Only gratings can be suppressed here.
		/// </summary>
		public class BomLogicGroupAllCategoryWithSummaryDstvGrating : BomLogicGroup
		{
			public BomLogicGroupAllCategoryWithSummaryDstvGrating (LogicGroupType nType) : base (nType)
			{										
			}

			public override bool itemShouldBeRemoved(ref BomLogicItem item)
			{
				// suppress sum-items

				// do that only in the non extended mode: They cannot
				// have sort-boms, even if userdefined sorting keys would

				// be present.

				if (!item.m_myItem.IsSortingMemberIdentifier)
				{
					switch (item.getType())
					{
						case LogicItemType.kGrating:
						{
							bool grat = ((BomItemGrating) item.m_myItem).m_bIsIdentifier == false;
							return grat
								&& ((BomLogicItemGrating) item).IsNoSortingMemberModifier;
						}
					}
				}
				return false;
			}
		}

		/// <summary>
		/// Compound beam group. Only beams with the name "Single Part" count in it.
		/// </summary>
		public class BomLogicGroupCompoundBeam : BomLogicGroup
		{
			private BomCompoundBeamItem m_compoundBeam;

			public BomLogicGroupCompoundBeam (LogicGroupType nType) : base (nType)
			{										
			}

			public BomCompoundBeamItem CompoundBeam { get { return m_compoundBeam; } set { m_compoundBeam = value; } }
				
			public override void setGroupingMembersForItem(ref BomLogicItem item)
			{
				// Set grouping members depending on output mode (visible items without
				// identifiers in sorting key and also in identifers are hidden amongst
				// a group).
				if (!BomModelExtractRepr.m_bIdentifiersOutput || !BomModelExtractRepr.ShowEntityPropVisible)
				{
					if (item.getType() != LogicItemType.kBeam)
						return;
					BomLogicItemBeam beam = (BomLogicItemBeam) item;
					// we just need single part objects here
					if (beam.m_myItem.Name != "Single Part")
						return;

					if (!beam.m_myItem.m_bIsIdentifier && !beam.m_myItem.IsSortingMemberIdentifier && beam.IsNoSortingMemberModifier)
						beam.m_myItem.m_GroupingMember[0] = beam.m_strSummaryString;
				}
			}

			/// <summary>
			/// Every other item type and non-single-part beam returns true.
			/// </summary>
			public override bool itemShouldBeRemoved(ref BomLogicItem item)
			{
				// suppress sum-items

				// do that only in the non extended mode: They cannot
				// have sort-boms, even if userdefined sorting keys would

				// be present.

				if (item.getType() != LogicItemType.kBeam)
					return true;

				BomLogicItemBeam beam = (BomLogicItemBeam) item;

				// we just need single part objects here
				if (beam.m_myItem.Name != "Single Part")
					return true;

				if (!beam.m_myItem.IsSortingMemberIdentifier)
					return beam.IsNoSortingMemberModifier;
				return false;
			}
		}

		/// <summary>
		/// Group for one detail drawing. With a drawing and detail objects it writes drawing
		/// attributes instead of totals.
		/// </summary>
		public class BomLogicGroupDetailDrawing : BomLogicGroup
		{
			protected BomDetailDrawing detailDrawing;

			public BomLogicGroupDetailDrawing (LogicGroupType nType) : base (nType)
			{										
			}

			public BomDetailDrawing DetailDrawing
			{
				get
				{
					return detailDrawing;
				}
				set
				{
					detailDrawing = value;
				}
			}

			public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
			{	
				if (this.detailDrawing!=null && this.detailDrawing.DetailObjects != null)
				{
					// Each detail object with a main part writes its own NC file and part number,
					// so these elements can repeat.
					foreach(BomDetailObject detObject in this.detailDrawing.DetailObjects)
					
					{
						BomMainPart mainpart = detObject.GetMainPart();
						if (mainpart != null)
						{
							writer.WriteElementString("MNCFile", mainpart.NCFile);
							writer.WriteElementString("MPartNumber", mainpart.MainObjectNumber);
						}
					}
					writer.WriteElementString("MNetSurface", bomUnits.astUnitOfArea.getDisplayString(detailDrawing.CutSurfaceArea,bomUnits.TrimLastZeros));
					writer.WriteElementString("MDWSGroupSurfaceLength", detailDrawing.CutSawingLength.ToString());

					// output footnote information
					string print = "";
					string[][] mappingList = new string[][]
					{ 
						new string[] {"[[-N-]]",this.detailDrawing.FootnoteNumber},
						new string[] {"[[-I-]]",this.detailDrawing.FootnoteIdentifier},
						new string[] {"[[-T-]]",this.detailDrawing.FootnoteText},
						new string[] {"[[-C-]]",this.detailDrawing.FootnoteComment}
					};
					// A non-empty global footnote text replaces the drawing's own text before the
					// tokens are replaced.
					if (BomModelExtractRepr.AddFootnoteText!="")
						print = BomModelExtractRepr.AddFootnoteText.ToString();
					else
						print = this.detailDrawing.FootnoteText;

					// evaluate tokens for mapping values
					if (print!= "" && mappingList != null)
						foreach (string[] tokenMapPair in mappingList)
						{
							// we access the replacing string only if the sourc e is non
							//  empty string.
							//  In the other case we ignore the token as we are not looking
							//  for empty tokens.
							if (tokenMapPair != null && tokenMapPair.Length >1 && 
								tokenMapPair[0] != "" && tokenMapPair[0] != null)
								print = print.Replace(tokenMapPair[0], tokenMapPair[1]);
						}
					writer.WriteElementString("MFootnote", print);
					writer.WriteElementString("MFootnoteN", this.detailDrawing.FootnoteNumber);
					writer.WriteElementString("MFootnoteI", this.detailDrawing.FootnoteIdentifier);
					writer.WriteElementString("MFootnoteT", this.detailDrawing.FootnoteText);
					writer.WriteElementString("MFootnoteC", this.detailDrawing.FootnoteComment);
					

					writer.WriteElementString("MDrawingName", this.detailDrawing.DrawingName);
					writer.WriteElementString("MDrawingNumber", this.detailDrawing.DrawingNumber);

					writer.WriteElementString("MClass", "Drawing");
					writer.WriteElementString("MTOC", "Drawing");
				}
				else
					base.writeGroupAttributes (ref writer, ref bomUnits, ref ParentInfo);
			}
		}

		
		/// <summary>
		/// Structured drawing group. It adds substitutes, quantity, area and type to the footnote
		/// tokens and the output.
		/// </summary>
		public class BomLogicGroupDetailDrawingWithMGroup : BomLogicGroupDetailDrawing
		{
			public BomLogicGroupDetailDrawingWithMGroup (LogicGroupType nType) : base (nType)
			{										
			}
			
			public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
			{	
				// As in the base class, detailDrawing is checked for null here.
				if (this.detailDrawing != null && this.detailDrawing.DetailObjects != null)
				{
					foreach(BomDetailObject detailObject in this.detailDrawing.DetailObjects)
					{	
						// output additional mainpart information attributs
						BomMainPart mainpart = detailObject.GetMainPart();
						if (mainpart != null)
						{
							writer.WriteElementString("MNCFile", mainpart.NCFile);
							writer.WriteElementString("MPartNumber", mainpart.MainObjectNumber);
						}

						// The non-short-circuit & evaluates both sides, but the cast only runs
						// when the object is a BomItemAssyPart.
						if ((detailObject.NameOfClass == "MainPart" || detailObject.NameOfClass == "Single Part") & detailObject is BomItemAssyPart)
						{
							BomItemAssyPart item = (BomItemAssyPart) detailObject;
							writer.WriteElementString("MUnitPaint", item.UnitSurfArea.ToString());
						}

					}
					writer.WriteElementString("MNetSurface", bomUnits.astUnitOfArea.getDisplayString(detailDrawing.CutSurfaceArea,bomUnits.TrimLastZeros));
					writer.WriteElementString("MDWSGroupSurfaceLength", detailDrawing.CutSawingLength.ToString());

					string print = "";

					// we add the P.Block keyword to enable template matching 
					//  that is independant from incouming keyword format name,
					//  because the template has to be created separately from the 
					//  Drawin.dll and therefore it cannot use its keyword format name.

					// the substitute is given from BomDrawingPostprocessor.cs
					string[][] mappingList = new string[][]
					{ 
						new string[] {"[[-SUB-]]",this.detailDrawing.FootnoteSubstitute},
						new string[] {"[[-SAS-]]",this.detailDrawing.SingleAdditionalSubstitute},
						new string[] {"[[-N-]]" ,this.detailDrawing.FootnoteNumber},
						new string[] {"[[-I-]]" ,this.detailDrawing.FootnoteIdentifier},
						new string[] {"[[-T-]]" ,this.detailDrawing.FootnoteText},
						new string[] {"[[-C-]]" ,this.detailDrawing.FootnoteComment},
						new string[] {"[[-D-]]" ,this.detailDrawing.DrawingName},
						new string[] {"[[-Q-]]" ,this.detailDrawing.DrawingQuantity},
						new string[] {"[[-DA-]]" ,this.detailDrawing.DrawingArea},
						new string[] {"[[-R-]]" ,this.detailDrawing.DrawingMaketyp},
						new string[] {"[[-LUMP-]]" ,this.detailDrawing.DrawingSpiralDrilling},
						new string[] {"[[-NPR-]]" ,this.detailDrawing.NumberScan}
					};
					
					if (BomModelExtractRepr.AddFootnoteText!="")
						print = BomModelExtractRepr.AddFootnoteText.ToString();
					else
						print = this.detailDrawing.FootnoteText;

					// evaluate tokens for mapping values
					if (print!= "" && mappingList != null)
						foreach (string[] tokenMapPair in mappingList)
						{
							// we access the replacing string only if the sourc e is non
							//  empty string.
							//  In the other case we ignore the token as we are not looking
							//  for empty tokens.
							if (tokenMapPair != null && tokenMapPair.Length >1 && 
								tokenMapPair[0] != "" && tokenMapPair[0] != null)
								print = print.Replace(tokenMapPair[0], tokenMapPair[1]);
						}
					writer.WriteElementString("MFootnote", print);
					writer.WriteElementString("MFootnoteSub", this.detailDrawing.FootnoteSubstitute);
					writer.WriteElementString("MFootnoteSas", this.detailDrawing.SingleAdditionalSubstitute);
					writer.WriteElementString("MFootnoteN", this.detailDrawing.FootnoteNumber);
					writer.WriteElementString("MFootnoteI", this.detailDrawing.FootnoteIdentifier);
					writer.WriteElementString("MFootnoteT", this.detailDrawing.FootnoteText);
					writer.WriteElementString("MFootnoteC", this.detailDrawing.FootnoteComment);
					writer.WriteElementString("MDrawingName", this.detailDrawing.DrawingName);
					writer.WriteElementString("MDrawingNumber", this.detailDrawing.DrawingNumber);
					writer.WriteElementString("MDrawingNumberScan", this.detailDrawing.NumberScan);
					writer.WriteElementString("MDrawingQuantity", this.detailDrawing.DrawingQuantity);
					writer.WriteElementString("MDrawingArea", this.detailDrawing.DrawingArea);
					writer.WriteElementString("MDrawingTyp", this.detailDrawing.DrawingMaketyp);
					writer.WriteElementString("MDrawingSpiralDrilling", this.detailDrawing.DrawingSpiralDrilling);
				}
				else
					base.writeGroupAttributes (ref writer, ref bomUnits, ref ParentInfo);
			}
		}

		/// <summary>
		/// Drawing group for one detail object. The index picks which object in the copied drawing
		/// this section stands for.
		/// </summary>
		public class BomLogicGroupDetailDrawingWithSections : BomLogicGroupDetailDrawingWithMGroup
		{
			int currentDetailObjIndex = 0;

			public BomLogicGroupDetailDrawingWithSections (LogicGroupType nType) : base (nType)
			{										
			}

			public int CurrentDetailObjIndex
			{
				set {currentDetailObjIndex = value;}
				get {return currentDetailObjIndex;}
			}
	
		    /// <summary>
		    /// Sets the drawing's current index as the last step of groupIdenticalChildren;
		    /// sortGroups in the parent also sets it before sorting.
		    /// </summary>
		    public override void createSubGroups()
			{
				(this.DetailDrawing).CurrentDetailIndex = currentDetailObjIndex;
			}
		}
		
		public class BomLogicGroupDetailDrawingsForObject : BomLogicGroup
		{
			public BomLogicGroupDetailDrawingsForObject (LogicGroupType nType) : base (nType)
			{										
			}
	
		    /// <summary>
		    /// Marks every detail object so its instance reference structure is built.
		    /// </summary>
		    public override void createSubGroups()
			{
				foreach(BomLogicItem item in childItems)
					((BomDetailObject)item.m_myItem).createInstanceReferenceStructure = true;
			}

		}


		/// <summary>
		/// Main part group. Equality uses the main part number, so in non-kNormal templates all
		/// items with non-empty numbers merge into one.
		/// </summary>
		public class BomLogicGroupMp : BomLogicGroup
		{
			// data
			private long m_nId;
			private string m_strNum;
			private string m_strAssembly;
			private string m_strBasePart;
			private string m_strNcFile;
			private string m_strBasePartName;
			private long m_nQuantity;
			private BomMainPart m_mainPart;

			public BomLogicGroupMp (LogicGroupType nType) : base (nType)
			{										
			}
			public long Id { get { return m_nId; } set { m_nId = value; } }
			public string Num { get { return m_strNum; } set { m_strNum = value; } }
			public string Assembly { get { return m_strAssembly; } set { m_strAssembly = value; } }
			public string BasePart { get { return m_strBasePart; } set { m_strBasePart = value; } }
			public string NCFile { get { return m_strNcFile; } set { m_strNcFile = value; } }
			public string BasePartName { get { return m_strBasePartName; } set { m_strBasePartName = value; } }
			public long Quantity { get { return m_nQuantity; } set { m_nQuantity = value; } }
			public BomMainPart MainPart
			{
				get { return m_mainPart; }
				// The setter changes the main part it is given. An empty name becomes the single
				// part title.
				set
				{
					m_mainPart = value; 
					// do some modifications for mainpart empty strings
					if (m_mainPart.Name == "")
						m_mainPart.Name = BomModelExtractRepr.m_strSinglePartTitle;

					// let us see, whether we are in dstv mainpart group mode	
					if (!BomLogicItemNodeDstv.m_labelMainpartItem)
						return;

					// In DSTV main part label mode, the main part is also added as an item of its
					// own. Setting MainPart twice adds it twice.
					BomMainPartItem itemMp= new BomMainPartItem();
					itemMp.NumP = m_mainPart.Num;
					itemMp.Material = (long)m_mainPart.Material;
					itemMp.Profile = (long)m_mainPart.Profile;
					itemMp.Name = m_mainPart.Name;
					this.AddItem(BomLogicItem.createLogicItem(itemMp));
				}
			}

			public override string getPositionNumberToTestIfEqual (BomLogicItem item)
			{
    			// Ignores the item and returns the main part number, so m_mainPart must be set
    			// before items are compared.
    			return m_mainPart.Num;
			}
		}

		public class BomLogicGroupAllCategory : BomLogicGroup
		{
			public BomLogicGroupAllCategory (LogicGroupType nType) : base (nType)
			{										
			}
		}
}
