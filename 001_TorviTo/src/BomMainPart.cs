/*
 * Builds one assembly record (a main part) from an XML node and then writes it back out as XML.
 * The constructor reads the quantities, ids, denotation, collision size and base part. It then
 * turns each singlepart, connector pattern and bolt pattern child into an item object, filtered by
 * BomModelExtractRepr.IsItemPresent, and appends it to that class's shared static item arrays.
 * TotalizeSubParts then sums every item in those arrays whose MainPartId equals BasePart. WriteXml
 * emits the main part element with an SItem child for each matching item and merges the summary
 * values into the caller's LogicSummaryInfo. BuildMPLexSortingString fills per-instance sort keys
 * from the shared static MPSorting, which must be assigned first.
 */
using System;
using System.Collections;
using System.Xml;

namespace TorviTo
{
	/// <summary>
	/// Non XML Object containing BOM information stored in the IMPORTED format
	/// </summary>
	public class BomMainPart
	{
		/// <summary>
		/// Id, Num and NCFile default to "" and keep that value when the matching attribute (id,
		/// num, ncFile) is missing.
		/// </summary>
		public string		Id="";
		public string		Num="";
		public string		NCFile="";
		public string		AssemblyName="";

		/// <summary>
		/// BasePart is the key that ties items to this main part: every item built here gets
		/// MainPartId = BasePart, and totals and output select items by that equality. It stays "?"
		/// when there is no proxy or no basepart attribute.
		/// </summary>
		public string		BasePart;
		public string		BasePartName;
		public string		BasePartType;
		/// <summary>
		/// Starts at 1, is replaced by the quantity attribute, then by the explicitQuantity child
		/// when one exists; every total in TotalizeSubParts is multiplied by it.
		/// </summary>
		public long			Quantity;			//quantity of mainpart
		public long			XQuantity;			//explicitQuantity of mainpart - to be written to standard xml output
		/// <summary>
		/// Accumulated only in TotalizeSubParts, from item bolt counts and, for connectors and
		/// bolts, from the item quantities times Quantity.
		/// </summary>
		public long			AmountBolts;
		public long			AmountOfGratingConnectors;
		/// <summary>
		/// A value of 1 makes WriteXml return without writing anything; any other value, including
		/// the default 0, lets the part be written.
		/// </summary>
		public int	displayRestriction;

		/// <summary>
		/// Collision size read from the x, y and z attributes of proxy/collisionSize; an axis stays
		/// 0 when its attribute is absent, and the values are written as MX, MY and MZ.
		/// </summary>
		public double	xCollision;
		public double	yCollision;
		public double	zCollision;

		/// <summary>
		/// Total* values include this part's Quantity as a factor, while Unit* values describe a
		/// single assembly; TotalizeSubParts computes both.
		/// </summary>
		public double		TotalWeight;
		public double		TotalExactWeight;
		public double		TotalPaint;

		public double		UnitWeight;
		public double		UnitPaint;							
		public double		TotalPrice;  
		public double		UnitPrice;

		public long			TotalAmount;			//sum of all Positions regarding their Quantity
		public long			UnitAmount;				//sum of all positions
		public long			UnitTotalAmount;		//sum of all single unit positions

		/// <summary>
		/// Set by the constructor only when the compound beam whose Id equals BasePart has behavior
		/// "OneBeam". It then hides the base beam and bent beam, and excludes all beams and bent
		/// beams from totals and output.
		/// </summary>
		public bool			bBeamsAreInvisible; // true if part is one beam, so that beams are invisible

		/// <summary>
		/// Copied from the first proxy/denotation node and also into AssemblyName, which WriteXml
		/// compares when writing the heap main part.
		/// </summary>
		public string		denotation = "";

		//Needed for post processing parts
		private bool		bIsCategory;
		/// <summary>
		/// Exposed as IsImmaterial. It must be set before the singlepart scan in the constructor,
		/// which reads it to choose a base part.
		/// </summary>
		private bool		bHasDenotationNode;	//true if this mainpart is denotation only
		/// <summary>
		/// Holds the Num values of accepted items, filled by AddAttachedPart and sorted in place by
		/// getAttachedPartsString. Only the XML constructor creates this list; the copy and
		/// category constructors leave it null.
		/// </summary>
		private ArrayList	m_strAttachedParts;

		/// <summary>
		/// Equal-part ids come first from the proxy id, if any, and then from each equalpart
		/// element. The quantities list runs in parallel and can hold int, string or long entries.
		/// </summary>
		public ArrayList	m_strEqualPartIDs;
		public ArrayList	m_strEqualPartQuantities;		
		/// <summary>
		/// Holds each accepted item's Id once, in insertion order; only the XML constructor creates
		/// it.
		/// </summary>
		public ArrayList	m_strAttachedPartsIDs;

		/// <summary>
		/// Sort keys for ordering main parts. After construction it has one entry: Num for XML
		/// parts and BasePart for category dummies. BuildMPLexSortingString rebuilds it with one
		/// entry per sort column.
		/// </summary>
		public string[]		m_strMPLexSort;
		/// <summary>
		/// Shared by every instance; BuildMPLexSortingString reads its Sort columns and also writes
		/// their SortType, so all instances see the same sort types.
		/// </summary>
		public static	BomSorting MPSorting;

		//##############################################################
		///Construction / Destruction
		public BomMainPart(XmlNode XmlMainParts )
		{
			//##################################################
			//Storage of all given parts
            m_strAttachedParts = new System.Collections.ArrayList();
			// All lists are created before any parsing, because the proxy and equal-part steps
			// below add to them straight away.
			m_strEqualPartIDs = new System.Collections.ArrayList();
			m_strEqualPartQuantities = new System.Collections.ArrayList();
			m_strAttachedPartsIDs = new System.Collections.ArrayList();

			// Add quantity X to all contained positions
			Quantity = 1;
			XmlNodeList l_XmlNodeList;
			
			// ATT: do not add quantity of denotation
			XmlAttribute XmlAttrib = BomUtils.FindAttributeByName(XmlMainParts.Attributes, "quantity");
			// Int32.Parse throws on a non-numeric quantity attribute; with no attribute the
			// quantity stays 1.
			if (XmlAttrib != null)
			{
				Quantity = Int32.Parse(XmlAttrib.InnerXml);
			}

			XQuantity = Quantity; // Default XQuantity to quantity

			// An explicitQuantity child overrides both values. Example: quantity="3" with
			// <explicitQuantity>5</explicitQuantity> gives Quantity 5 and XQuantity 5; without the
			// child both are 3.
			l_XmlNodeList = XmlMainParts.SelectNodes("explicitQuantity");
			if (l_XmlNodeList.Count>0)
			{
				XQuantity = Int64.Parse(l_XmlNodeList[0].InnerXml);
				Quantity = XQuantity;
			}
			else
			{
				// Keeps XQuantity equal to Quantity when there is no explicitQuantity child.
				XQuantity = Quantity;
			}

			XmlAttrib = BomUtils.FindAttributeByName(XmlMainParts.Attributes, "id");
			if (XmlAttrib != null)
			{
				Id = XmlAttrib.InnerXml;
			}

			XmlAttrib = BomUtils.FindAttributeByName(XmlMainParts.Attributes, "num");
			if (XmlAttrib != null)
			{
				Num = XmlAttrib.InnerXml;
			}

			XmlAttrib = BomUtils.FindAttributeByName(XmlMainParts.Attributes, "ncFile");
			if (XmlAttrib != null) 
			{
				NCFile = XmlAttrib.InnerXml;
			}
			
			// displayRestriction is parsed as an integer when present and reset to 0 otherwise;
			// WriteXml only acts on the value 1.
			XmlAttrib = BomUtils.FindAttributeByName(XmlMainParts.Attributes, "displayRestriction");

			if (XmlAttrib != null) 
			{
				displayRestriction = System.Int32.Parse(XmlAttrib.InnerXml);
			}
			else
			{
				displayRestriction = 0;
			}
			// These "?" placeholders survive when the proxy is missing or has no basepart
			// attribute; the singlepart scan below tests BasePart against "?".
			BasePart = "?";
			BasePartName = "?";

			l_XmlNodeList = XmlMainParts.SelectNodes("proxy");

			// Only the first proxy node's attributes are read, although the XPath queries below
			// match children of every proxy node.
			if (l_XmlNodeList.Count>0)
			{
				//##################################################
				//Storage of the Denotation

				XmlNodeList l_XmlNodeListDenotation = XmlMainParts.SelectNodes("proxy/denotation");
				
				// A denotation child marks the part as immaterial, which lets the singlepart scan
				// adopt the first part as the base part.
				if (l_XmlNodeListDenotation.Count>0) {
					bHasDenotationNode = true;
					denotation = l_XmlNodeListDenotation[0].InnerXml;
					AssemblyName = denotation;
				}

				//Collisions size
				XmlNodeList l_XmlNodeListCollisionsSize = XmlMainParts.SelectNodes("proxy/collisionSize");
			
				// Double.Parse uses the current culture, so the decimal separator in these
				// attributes has to match it.
				if (l_XmlNodeListCollisionsSize.Count>0)
				{
					XmlAttribute XmlAttribX = BomUtils.FindAttributeByName(l_XmlNodeListCollisionsSize[0].Attributes, "x");
					if (XmlAttribX != null)
					{
						xCollision = System.Double.Parse(XmlAttribX.Value);
					}
					XmlAttribute XmlAttribY = BomUtils.FindAttributeByName(l_XmlNodeListCollisionsSize[0].Attributes, "y");
					if (XmlAttribY != null)
					{
						yCollision = System.Double.Parse(XmlAttribY.Value);
					}
					XmlAttribute XmlAttribZ = BomUtils.FindAttributeByName(l_XmlNodeListCollisionsSize[0].Attributes, "z");
					if (XmlAttribZ != null)
					{
						zCollision = System.Double.Parse(XmlAttribZ.Value);
					}
				}

				// The basepart attribute of the first proxy gives the id of the part that
				// represents the whole assembly.
				XmlAttribute XmlAttribProxy = BomUtils.FindAttributeByName(l_XmlNodeList[0].Attributes, "basepart");
				
				// Compute some base part information (ie Id, Number and Type)
				
				if (XmlAttribProxy != null)
				{
					BasePart = XmlAttribProxy.Value;
				}

				XmlAttribProxy = BomUtils.FindAttributeByName(l_XmlNodeList[0].Attributes, "id");
				
				if (XmlAttribProxy != null)
				{
					// The proxy id becomes equal-part entry 0 with placeholder quantity 1; that
					// quantity is overwritten once all equal parts have been summed.
					m_strEqualPartIDs.Add(XmlAttribProxy.Value);
					m_strEqualPartQuantities.Add(1);
				}
				
				XmlNodeList XmlSingleParts = XmlMainParts.SelectNodes("proxy/singlepart");
				
				// Looks for the singlepart whose part id equals BasePart to take its name and
				// class. If several singleparts share that id, the last one wins.
				for (int i=0; i < XmlSingleParts.Count; i++)
				{
					l_XmlNodeList = ((XmlNode)XmlSingleParts[i]).SelectNodes("part");
					
					if (l_XmlNodeList.Count>0)
					{
						XmlAttribProxy = BomUtils.FindAttributeByName(l_XmlNodeList[0].Attributes, "id");
						
						if (XmlAttribProxy != null)
						{
							// For an immaterial part that still has no base part, the first part
							// with an id becomes the base part, so the equality test below matches
							// it at once.
							if (IsImmaterial && BasePart=="?") {
								// Construction site stuff, so take first part as such
								BasePart = XmlAttribProxy.Value;
							}
							if (BasePart == XmlAttribProxy.Value)
							{
								XmlAttribProxy = BomUtils.FindAttributeByName(l_XmlNodeList[0].Attributes, "name");
								if (XmlAttribProxy != null)
								{
									BasePartName = XmlAttribProxy.Value;
								}

								XmlAttribProxy = BomUtils.FindAttributeByName(l_XmlNodeList[0].Attributes, "class");
								if (XmlAttribProxy != null)
								{
									BasePartType = XmlAttribProxy.Value;
								}
							}
						}
					}
				}

			}
			

			//##################################################
			//Equal Parts

			l_XmlNodeList = XmlMainParts.SelectNodes("equalpart");
			// nSum totals the quantities of all equalpart entries, so that entry 0 can receive the
			// remainder of Quantity.
			long nSum=0;
			if (l_XmlNodeList.Count>0)
			{
				for (int i=0; i< l_XmlNodeList.Count; i++) 
				{
					XmlAttribute XmlAttribId = BomUtils.FindAttributeByName(l_XmlNodeList[i].Attributes, "id");
					if (XmlAttribId != null)
					{
						m_strEqualPartIDs.Add(XmlAttribId.Value);
						// An explicitQuantity attribute is stored as its string, but parsed with
						// Int32.Parse for the sum; without the attribute the entry counts as 1.
						XmlAttribute XmlAttribQuantity = BomUtils.FindAttributeByName(l_XmlNodeList[i].Attributes, "explicitQuantity");
						if (XmlAttribQuantity != null)
						{
							m_strEqualPartQuantities.Add(XmlAttribQuantity.Value);
							nSum+=Int32.Parse(XmlAttribQuantity.Value.ToString());
						}
						else
						{
							m_strEqualPartQuantities.Add(1);
							nSum++;
						}
					}
				}
			}

			// Entry 0 gets Quantity minus the equal-part sum. Example: Quantity 5 with equal parts
			// of explicitQuantity 2 and of no attribute gives nSum 3, so entry 0 becomes 2. Entry
			// 0 is the proxy's entry only when the proxy had an id.
			if (m_strEqualPartQuantities.Count>0)
			{
				m_strEqualPartQuantities[0] = Quantity - nSum;
			}

			#region Parts				
			///////////////////////////////////////////
			//Parts 
			///////////////////////////////////////////

			l_XmlNodeList = XmlMainParts.SelectNodes("proxy/singlepart");

			// Walks the same singlepart nodes again, now to build item objects; BasePart is
			// settled by this point, so every item can be linked to it.
			foreach (XmlNode cTmpNode in l_XmlNodeList)
			{

				XmlNodeList XmlPart = cTmpNode.SelectNodes("part");
				// XmlPart[0] is read without checking the count, so each singlepart must contain a
				// part element.
				XmlAttrib = BomUtils.FindAttributeByName(XmlPart[0].Attributes, "class");
				string partType="";
				if (XmlAttrib != null)
				{
					partType = XmlAttrib.Value;
				}

				// Unknown or missing class values fall through the switch, and those parts produce
				// no item.
				switch (partType)
				{
					case "Beam":
					
						// A beam item is built when any of the four beam-related options is
						// selected; which beams are then kept depends on the finer test further
						// down.
						if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeam)
							|| BomModelExtractRepr.IsItemPresent(eSteelObjects.kCompoundBeam)
							|| BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeamWithSawCuts) || BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeamWithHoles)
							)
						{
							BomBeamItem NewBeam = new BomBeamItem((XmlNode) cTmpNode, Quantity, this);
							//Standard values
							NewBeam.MainPartId = BasePart;
							NewBeam.MainPartNum = Num;
							if ((BasePart == NewBeam.Id) && BomModelExtractRepr.isNumPFromMPNum())
							{
								NewBeam.NumP = Num;
							}

							bool added=true;
							// Without kBeam, a beam is kept only if it has a valid saw cut (when
							// kBeamWithSawCuts is set) or holes (when kBeamWithHoles is set).
							// Example: with only kCompoundBeam selected, beams are built but none
							// is kept.
							if (!BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeam) ) 
							{// only add beams with saw cuts or holes
								added=false;
								if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeamWithSawCuts))
								{
									if (NewBeam.HasValidSawCut) added=true;
								}
								if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeamWithHoles))
								{
									if (NewBeam.hasHoles()) added=true;
								}
							}

							// Accepted beams are recorded as attached parts and appended to the
							// shared array, which grows by one slot per item and keeps its input
							// order.
							if ((NewBeam.usedForList()) && (added)) 
							{
								AddAttachedPart(NewBeam.Num, NewBeam.NumP, NewBeam.Id);
								Array.Resize(ref BomModelExtractRepr.BomBeams, BomModelExtractRepr.BomBeams.Length + 1);
								BomModelExtractRepr.BomBeams.SetValue(NewBeam, BomModelExtractRepr.BomBeams.Length - 1);
							}
						}
					
						break;

					case "BentBeam":
					
						// Bent beams are built only when kBentBeam is selected and are kept
						// whenever usedForList is true.
						if ( BomModelExtractRepr.IsItemPresent(eSteelObjects.kBentBeam)) 
						{
							BomBentBeamItem NewBentBeam = new BomBentBeamItem((XmlNode) cTmpNode, Quantity, this);
							NewBentBeam.MainPartId = BasePart;
							NewBentBeam.MainPartNum = Num;
							if ((BasePart == NewBentBeam.Id) && BomModelExtractRepr.isNumPFromMPNum())
							{
								NewBentBeam.NumP = Num;
							}

							if (NewBentBeam.usedForList())
							{
								AddAttachedPart(NewBentBeam.Num, NewBentBeam.NumP, NewBentBeam.Id);
								Array.Resize(ref BomModelExtractRepr.BomBentBeams, BomModelExtractRepr.BomBentBeams.Length + 1);
								BomModelExtractRepr.BomBentBeams.SetValue(NewBentBeam, BomModelExtractRepr.BomBentBeams.Length - 1);
							}
						}
						break;

					// Both spellings of the class name are treated as a compound beam.
					case "CoumpoundBeam":
					case "CompoundBeam":
					
						if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeam) || BomModelExtractRepr.IsItemPresent(eSteelObjects.kCompoundBeam))
						{
							BomCompoundBeamItem NewCompoundBeam = new BomCompoundBeamItem((XmlNode) cTmpNode, Quantity, this);
							NewCompoundBeam.MainPartId = BasePart;
							NewCompoundBeam.MainPartNum = Num;
							if ((BasePart == NewCompoundBeam.Id))
							{
								if (BomModelExtractRepr.isNumPFromMPNum())
								{
									NewCompoundBeam.NumP = Num;
								}
								// A base compound beam that behaves as one beam hides its member
								// beams; this flag is applied after all items are built and also
								// drives TotalizeSubParts and WriteXml.
								if (NewCompoundBeam.behavior=="OneBeam")
								{
									bBeamsAreInvisible = true;
								}
							}

							if (NewCompoundBeam.usedForList())
							{
								AddAttachedPart(NewCompoundBeam.Num, NewCompoundBeam.NumP, NewCompoundBeam.Id);
								Array.Resize(ref BomModelExtractRepr.BomCompoundBeams, BomModelExtractRepr.BomCompoundBeams.Length + 1);
								BomModelExtractRepr.BomCompoundBeams.SetValue(NewCompoundBeam, BomModelExtractRepr.BomCompoundBeams.Length - 1);
							}
						}
						break;

					case "Plate":

						// Plates follow the same pattern: build the item, link it to BasePart,
						// then keep it if usedForList is true.
						if ((BomModelExtractRepr.IsItemPresent(eSteelObjects.kPlate)))
						{
							
							BomPlateItem NewPlate = new BomPlateItem((XmlNode) cTmpNode, Quantity, this);
							NewPlate.MainPartId = BasePart;
							NewPlate.MainPartNum = Num;
					
							if ((BasePart == NewPlate.Id) && BomModelExtractRepr.isNumPFromMPNum())
							{
								NewPlate.NumP = Num;
							}
					
							if (NewPlate.usedForList())
							{
								AddAttachedPart(NewPlate.Num, NewPlate.NumP, NewPlate.Id);
								Array.Resize(ref BomModelExtractRepr.BomPlates, BomModelExtractRepr.BomPlates.Length + 1);
								BomModelExtractRepr.BomPlates.SetValue(NewPlate, BomModelExtractRepr.BomPlates.Length - 1);
							}
						}
						break;

					case "Grating":

						// Gratings follow the same pattern, and their connector counts are summed
						// later in TotalizeSubParts.
						if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kGrating))
						{
							BomGratingItem NewGrating = new BomGratingItem((XmlNode) cTmpNode, Quantity, this);
							NewGrating.MainPartId = BasePart;
							NewGrating.MainPartNum = Num;
					
							if ((BasePart == NewGrating.Id) && BomModelExtractRepr.isNumPFromMPNum())
							{
								NewGrating.NumP = Num;
							}
					
							if (NewGrating.usedForList())
							{
								AddAttachedPart(NewGrating.Num, NewGrating.NumP, NewGrating.Id);
								Array.Resize(ref BomModelExtractRepr.BomGratings, BomModelExtractRepr.BomGratings.Length + 1);
								BomModelExtractRepr.BomGratings.SetValue(NewGrating, BomModelExtractRepr.BomGratings.Length - 1);
							}
						}
						break;

					case "SpecialPart":
					
						// The SpecialPart class is turned into an article item, which is only
						// built when kArticle is selected.
						if ( BomModelExtractRepr.IsItemPresent( eSteelObjects.kArticle) ) {
							BomArticleItem NewArticle = new BomArticleItem(cTmpNode, Quantity,this);
							NewArticle.MainPartId = BasePart;
							NewArticle.MainPartNum = Num;

							if ((BasePart == NewArticle.Id) && BomModelExtractRepr.isNumPFromMPNum())
							{
								NewArticle.NumP = Num;
							}

							if (NewArticle.usedForList())
							{
								AddAttachedPart(NewArticle.Num, NewArticle.NumP, NewArticle.Id);
								Array.Resize(ref BomModelExtractRepr.BomArticles, BomModelExtractRepr.BomArticles.Length + 1);
								BomModelExtractRepr.BomArticles.SetValue(NewArticle, BomModelExtractRepr.BomArticles.Length - 1);
							}
						}
						break;
				}

			}
			#endregion

			#region Connectors
			///////////////////////////////////////////
			//Connectors 
			///////////////////////////////////////////
			if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kConnectorPattern))
			{
				// Connector patterns inside the proxy and top-level connectorPatternOnSite nodes
				// both go into the same BomConnectors array.
				l_XmlNodeList = XmlMainParts.SelectNodes("proxy/connectorPattern");
				
				foreach (XmlNode tmpNode in l_XmlNodeList)
				{
					// Unlike the part items, connector items are built without a reference to this
					// main part.
					BomConnectorPatternItem NewConnector = new BomConnectorPatternItem(tmpNode, Quantity);
					NewConnector.MainPartId = BasePart;
					NewConnector.MainPartNum = Num;

					if ((BasePart == NewConnector.Id) && BomModelExtractRepr.isNumPFromMPNum())
					{
						NewConnector.NumP = Num;
					}

					if (NewConnector.usedForList())
					{
						AddAttachedPart(NewConnector.Num, NewConnector.NumP, NewConnector.Id);
						Array.Resize(ref BomModelExtractRepr.BomConnectors, BomModelExtractRepr.BomConnectors.Length + 1);
						BomModelExtractRepr.BomConnectors.SetValue(NewConnector, BomModelExtractRepr.BomConnectors.Length - 1);
					}
				}

				l_XmlNodeList = XmlMainParts.SelectNodes("connectorPatternOnSite");

				foreach (XmlNode tmpNode2 in l_XmlNodeList)
				{
					BomConnectorPatternItem NewConnector = new BomConnectorPatternItem(tmpNode2, Quantity);
					NewConnector.MainPartId = BasePart;
					NewConnector.MainPartNum = Num;

					if ((BasePart == NewConnector.Id) && BomModelExtractRepr.isNumPFromMPNum())
					{
						NewConnector.NumP = Num;
					}

					if (NewConnector.usedForList())
					{
						AddAttachedPart(NewConnector.Num, NewConnector.NumP, NewConnector.Id);
						Array.Resize(ref BomModelExtractRepr.BomConnectors, BomModelExtractRepr.BomConnectors.Length + 1);
						BomModelExtractRepr.BomConnectors.SetValue(NewConnector, BomModelExtractRepr.BomConnectors.Length - 1);
					}
				}
			}
			#endregion

			#region Bolts
			///////////////////////////////////////////
			//Bolts
			///////////////////////////////////////////
			if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBoltPattern)
				|| BomModelExtractRepr.IsItemPresent(eSteelObjects.kTieBoltPatternOnSite) 
				)
			{
				// Bolt patterns inside the proxy go into BomBolts; the outer condition only
				// decides whether they are read at all.
				l_XmlNodeList = XmlMainParts.SelectNodes("proxy/boltPattern");
				
				foreach (XmlNode tmpNode in l_XmlNodeList)
				{
					BomBoltItem NewBolt = new BomBoltItem( tmpNode, Quantity);

					if (NewBolt.usedForList())
					{
						// Per-bolt filter: tie bolts need kTieBoltPatternOnSite and other bolts
						// need kBoltPattern. Example: with only kTieBoltPatternOnSite selected,
						// only the tie bolts from the proxy are kept.
						if ((!BomModelExtractRepr.IsItemPresent(eSteelObjects.kTieBoltPatternOnSite)) && (NewBolt.isTieBolt)) {
							// do not add
						}
						else
						{
							if ((!BomModelExtractRepr.IsItemPresent(eSteelObjects.kBoltPattern)) && (!NewBolt.isTieBolt)) {
								// do not add
							}
							else
							{
								NewBolt.MainPartId = BasePart;
								NewBolt.MainPartNum = Num;

								if ((BasePart == NewBolt.Id) && BomModelExtractRepr.isNumPFromMPNum())
								{
									NewBolt.NumP = Num;
								}

								AddAttachedPart(NewBolt.Num, NewBolt.NumP, NewBolt.Id);
								// ShopBolt is cleared for every bolt kept from the proxy; the
								// on-site loop below does not touch it.
								NewBolt.ShopBolt=false;

								//Check of exploded Bolt Option and/or template writes exploded bolts
								if (
									BomModelExtractRepr.ExplodedBoltsPresent() || (
									BomModelExtractRepr.IsDstvTemplate() && BomModelExtractRepr.MappingBoltsPresent())
									)
								{
									if (NewBolt.isExplodable()) {
										
										// Only the first boltvalue components of the set are
										// appended, and the bolt object itself is not; boltvalue
										// must not exceed b.Length. Example: 4 components with
										// boltvalue 3 append b[0]..b[2].
										BomBoltItem [] b = NewBolt.getAllFromBoltSet();
										int boltvalue = BomModelExtractRepr.getNumberOfNeccessaryBoltComponents(NewBolt,b.Length);
										int beforeNr = BomModelExtractRepr.BomBolts.Length;

										Array.Resize(ref BomModelExtractRepr.BomBolts, beforeNr + boltvalue);
										
										for (int i=0;i<boltvalue;i++) {
											BomModelExtractRepr.BomBolts.SetValue(
												b[i],
												beforeNr+i
												);
										}
									}
									else {
										// A bolt that cannot be split is appended whole, just as
										// when exploding is not requested.
										Array.Resize(ref BomModelExtractRepr.BomBolts, BomModelExtractRepr.BomBolts.Length + 1);
										BomModelExtractRepr.BomBolts.SetValue(NewBolt, BomModelExtractRepr.BomBolts.Length - 1);
									}
								}
								else {
									Array.Resize(ref BomModelExtractRepr.BomBolts, BomModelExtractRepr.BomBolts.Length + 1);
									BomModelExtractRepr.BomBolts.SetValue(NewBolt, BomModelExtractRepr.BomBolts.Length - 1);
								}
							}
						}
					}
				}
			}

			// Top-level boltPatternOnSite nodes go into BomBoltsSite, using the same tie-bolt
			// filter but keyed on kBoltPatternOnSite for the non-tie bolts.
			if (BomModelExtractRepr.IsItemPresent(eSteelObjects.kBoltPatternOnSite) 
				|| BomModelExtractRepr.IsItemPresent(eSteelObjects.kTieBoltPatternOnSite)
				)
			{
				l_XmlNodeList = XmlMainParts.SelectNodes("boltPatternOnSite");
				
				foreach (XmlNode tmpNode in l_XmlNodeList)
				{
					
					BomBoltItem NewBoltOnSite = new BomBoltItem(tmpNode, Quantity);

					if (NewBoltOnSite.usedForList())
					{
						if ((!BomModelExtractRepr.IsItemPresent(eSteelObjects.kTieBoltPatternOnSite)) && (NewBoltOnSite.isTieBolt)) {
							//agboltpatternonsite not selected and tiebolt type-> do not add
						}
						else
						{
							if ((!BomModelExtractRepr.IsItemPresent(eSteelObjects.kBoltPatternOnSite)) && (!NewBoltOnSite.isTieBolt)) {
								// do not add
							}
							else
							{
								NewBoltOnSite.MainPartId = BasePart;
								NewBoltOnSite.MainPartNum = Num;

								if ((BasePart == NewBoltOnSite.Id) && BomModelExtractRepr.isNumPFromMPNum())
								{
									NewBoltOnSite.NumP = Num;
								}

								AddAttachedPart(NewBoltOnSite.Num, NewBoltOnSite.NumP, NewBoltOnSite.Id);

								//Check of exploded Bolt Option and/or template writes exploded bolts
								if (
									BomModelExtractRepr.ExplodedBoltsPresent() || (
									BomModelExtractRepr.IsDstvTemplate() && BomModelExtractRepr.MappingBoltsPresent())
									)
								{
									// The on-site path splits bolts exactly like the shop path,
									// but appends to BomBoltsSite.
									if (NewBoltOnSite.isExplodable()) {
										
										BomBoltItem [] b = NewBoltOnSite.getAllFromBoltSet();
										int boltvalue = BomModelExtractRepr.getNumberOfNeccessaryBoltComponents(NewBoltOnSite,b.Length);

										int beforeNr = BomModelExtractRepr.BomBoltsSite.Length;
										Array.Resize(ref BomModelExtractRepr.BomBoltsSite, beforeNr + boltvalue);
										for (int i=0;i<boltvalue;i++) {
											
											BomModelExtractRepr.BomBoltsSite.SetValue(
												b[i],
												beforeNr+i
												);
										}
									}
									else {
										Array.Resize(ref BomModelExtractRepr.BomBoltsSite, BomModelExtractRepr.BomBoltsSite.Length + 1);
										BomModelExtractRepr.BomBoltsSite.SetValue(NewBoltOnSite, BomModelExtractRepr.BomBoltsSite.Length - 1);
									}
								}
								else {
									Array.Resize(ref BomModelExtractRepr.BomBoltsSite, BomModelExtractRepr.BomBoltsSite.Length + 1);
									BomModelExtractRepr.BomBoltsSite.SetValue(NewBoltOnSite, BomModelExtractRepr.BomBoltsSite.Length - 1);
								}
							}
						}
					}
				}
			}
			#endregion

			// Only beams and bent beams whose Id equals BasePart are marked invisible; compound
			// beams keep their visibility.
			if (bBeamsAreInvisible) {
				// So only the denotation beam is gone
				foreach (BomBeamItem match in BomModelExtractRepr.BomBeams) {
					if (BasePart == match.Id) {
						match.bInVis = true;
					}
				}
				
				foreach (BomBentBeamItem match in BomModelExtractRepr.BomBentBeams) {
					if (BasePart == match.Id) {
						match.bInVis = true;
					}
				}
			}

			// The default sort key is the main part number until BuildMPLexSortingString replaces
			// it.
			m_strMPLexSort = new string[1];
			m_strMPLexSort[0] = Num;

			// Totals are computed last, because TotalizeSubParts reads the shared arrays that now
			// hold this part's items.
			TotalizeSubParts(); // Summarize all the subparts
		}

		public BomMainPart(BomMainPart src)
		{
			// Copies identity, quantities, totals and prices. Collision sizes, NCFile,
			// BasePartType, denotation, displayRestriction, bolt counts and the invisibility and
			// denotation flags keep their defaults, and both attached-part lists stay null.
			Id = src.Id;
			Num = src.Num;
			AssemblyName = src.AssemblyName;
			Quantity = src.Quantity;
			XQuantity = src.XQuantity;
			BasePart = src.BasePart;
			BasePartName = src.BasePartName;
			UnitWeight = src.UnitWeight;
			UnitPaint = src.UnitPaint;
			TotalWeight = src.TotalWeight;
			TotalExactWeight = src.TotalExactWeight;
			TotalAmount = src.TotalAmount;   
			TotalPaint = src.TotalPaint;   
			UnitAmount = src.UnitAmount;   
			UnitTotalAmount = src.UnitTotalAmount;
			TotalPrice = src.TotalPrice;   
			UnitPrice  = src.UnitPrice; 
			bIsCategory = src.bIsCategory;
			m_strEqualPartIDs = new System.Collections.ArrayList();
			// ArrayList.Clone is shallow: it copies the entry references into a new list, so
			// adding to or removing from either list does not affect the other.
			m_strEqualPartIDs = (ArrayList) src.m_strEqualPartIDs.Clone();
			m_strEqualPartQuantities = new System.Collections.ArrayList();
			m_strEqualPartQuantities = (ArrayList) src.m_strEqualPartQuantities.Clone();
			
			// The sort keys are copied element by element, so rebuilding them on one object leaves
			// the other unchanged.
			m_strMPLexSort = null;
			
			if (src.m_strMPLexSort != null)
			{
				m_strMPLexSort = new string[src.m_strMPLexSort.Length];
				src.m_strMPLexSort.CopyTo(m_strMPLexSort,0);
			}
		}

		///constructor which generates a dummy object out of a category entry
		public BomMainPart(string strSummary)
		{
			// Marks the object as a category dummy (IsDummy); BasePart, BasePartName and the sort
			// key all hold the summary text, and every amount is zero.
			bIsCategory = true;
			m_strEqualPartIDs = new System.Collections.ArrayList();
			m_strEqualPartQuantities = new System.Collections.ArrayList();

			Quantity = 0;
			XQuantity = 0;
			BasePart = strSummary;
			BasePartName = strSummary;
			UnitWeight = 0.0;
			UnitPaint = 0.0;    
			TotalWeight = 0.0;  
			TotalExactWeight = 0.0;  
			TotalAmount = 0;   
			TotalPaint = 0.0;   
			UnitAmount = 0;   
			UnitTotalAmount = 0;
			TotalPrice = 0.0;   
			UnitPrice  = 0.0; 

			m_strMPLexSort = new string[1];
			m_strMPLexSort[0] = BasePart;
		}
		//##############################################################
		///Public Methods
		//##############################################################
		///Accessor Methods
		//##############################################################
		public ArrayList getAttachedParts() {
			// Returns the live list rather than a copy; it is null for objects made by the copy or
			// category constructors.
			return m_strAttachedParts;
            
		}

		public string getAttachedPartsString() {
			string Result="";

            
			// The copy and category constructors never create this list, so they produce an empty
			// string here.
			if (m_strAttachedParts==null) {
				return "";
			}

			// Sorting happens in place with the default comparer, so the stored list order
			// changes. Example: B2, A1, C3 becomes "A1, B2, C3".
			m_strAttachedParts.Sort();

			for (int i=0;i<m_strAttachedParts.Count;i++) {
				Result+=(String) m_strAttachedParts[i];
				if (i<(m_strAttachedParts.Count-1)) {
					Result+=", ";
				}
			}
			return Result;
		}

		//##############################################################
		///Public Methods
		//##############################################################


		public void TotalizeSubParts()
		{
			// Adds to the running totals without resetting them first, so each call after the
			// constructor's call counts the items again. Only items whose MainPartId equals
			// BasePart take part.
			foreach( BomBeamItem elem in BomModelExtractRepr.BomBeams) 
			{
				if (elem.MainPartId != BasePart) continue;
				
				if (bBeamsAreInvisible) continue; // in case of one beam -> every beam belongs to denotation part
				
				// Example: Quantity 2, a beam with Quantity 3 and TotalWeight 10 adds 6 to
				// TotalAmount, 60 to TotalWeight, 3 to UnitAmount and 10 to UnitWeight. For beams,
				// UnitWeight takes the item TotalWeight without multiplying by the item quantity.
				TotalAmount += (Quantity * elem.Quantity);
				TotalWeight += Quantity * elem.Quantity * (elem.TotalWeight);
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += Quantity * elem.Quantity * (elem.TotalPaint);
				UnitAmount += elem.Quantity;
				UnitTotalAmount += elem.Quantity;
				TotalPrice += (Quantity * elem.Quantity * (elem.Price));
				// UnitPrice accumulates the item price for one assembly. Example: two beams priced
				// 10 and 20 with Quantity 1 give TotalPrice 30 and UnitPrice 10 + 20 = 30.
				UnitPrice += (elem.Quantity * (elem.Price));
				UnitWeight += elem.TotalWeight;
				UnitPaint += elem.TotalPaint;
				AmountBolts += elem.totalNumberOfBolts;
			}
			
			// Compound beams are counted even when bBeamsAreInvisible is set; they and the two
			// beam kinds are the only items that add to the prices.
			foreach( BomCompoundBeamItem elem in BomModelExtractRepr.BomCompoundBeams) 
			{
				if (elem.MainPartId != BasePart) continue;

				TotalAmount += (Quantity * elem.Quantity);
				TotalWeight += Quantity * elem.Quantity * (elem.TotalWeight);
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += Quantity * elem.Quantity * (elem.TotalPaint);
				UnitAmount += elem.Quantity;
				UnitTotalAmount += elem.Quantity;
				TotalPrice += (Quantity * elem.Quantity * (elem.Price));
				UnitPrice += (elem.Quantity * (elem.Price));
				UnitWeight += elem.TotalWeight;
				UnitPaint += elem.TotalPaint;
				AmountBolts += elem.totalNumberOfBolts;
			}

			foreach( BomBentBeamItem elem in BomModelExtractRepr.BomBentBeams) 
			{
				if (elem.MainPartId != BasePart) continue;
				
				if (bBeamsAreInvisible) continue; // in case of one beam -> every beam belongs to denotation part

				TotalAmount += (Quantity * elem.Quantity);
				TotalWeight += Quantity * elem.Quantity * (elem.TotalWeight);
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += Quantity * elem.Quantity * (elem.TotalPaint);
				UnitAmount += elem.Quantity;
				UnitTotalAmount += elem.Quantity;
				TotalPrice += (Quantity * elem.Quantity * (elem.Price));
				UnitPrice += (elem.Quantity * (elem.Price));
				UnitWeight += elem.TotalWeight;
				UnitPaint += elem.TotalPaint;
				AmountBolts += elem.totalNumberOfBolts;
			}

			// Plates, gratings, connectors, bolts and articles build UnitWeight and UnitPaint as
			// item quantity times the item's unit value.
			foreach( BomPlateItem elem in BomModelExtractRepr.BomPlates) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);  
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				AmountBolts += elem.totalNumberOfBolts;
			}

			foreach( BomGratingItem elem in BomModelExtractRepr.BomGratings) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);   
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				AmountBolts += elem.totalNumberOfBolts;
				// Only gratings contribute to AmountOfGratingConnectors.
				AmountOfGratingConnectors += elem.totalNumberOfGratingConnectors;
			}

			foreach( BomConnectorPatternItem elem in BomModelExtractRepr.BomConnectors) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);   
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				// Connectors and both bolt arrays count their own quantity times Quantity as
				// bolts, plus any bolts the item reports. Example: Quantity 2 and item Quantity 4
				// with totalNumberOfBolts 0 add 8.
				AmountBolts += (Quantity * elem.Quantity);
				AmountBolts += elem.totalNumberOfBolts;
			}

			foreach( BomBoltItem elem in BomModelExtractRepr.BomBolts ) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);   
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				AmountBolts += (Quantity * elem.Quantity);
				AmountBolts += elem.totalNumberOfBolts;
			}

			foreach( BomBoltItem elem in BomModelExtractRepr.BomBoltsSite ) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);   
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				AmountBolts += (Quantity * elem.Quantity);
				AmountBolts += elem.totalNumberOfBolts;
			}

			foreach( BomArticleItem elem in BomModelExtractRepr.BomArticles) 
			{
				if (elem.MainPartId != BasePart) continue;
				TotalAmount += (Quantity * elem.Quantity);   
				UnitWeight += (elem.Quantity * elem.UnitWeight);   
				UnitPaint += (elem.Quantity * elem.UnitPaint);
				TotalWeight += (Quantity * elem.Quantity * (elem.TotalWeight));
				TotalExactWeight += Quantity * elem.Quantity * (elem.TotalExactWeight);
				TotalPaint += (Quantity * elem.Quantity * (elem.TotalPaint));
				UnitAmount += (elem.Quantity);   
				UnitTotalAmount += elem.Quantity;
				AmountBolts += elem.totalNumberOfBolts;
			}
		}

		public void WriteXml(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits,string MainPartTag, ref LogicSummaryInfo ParentInfo) 
		{	
			// A main part flagged with restriction 1 writes no element and adds nothing to
			// ParentInfo.
			if (displayRestriction==1 /*BOM_ADHOC_DISPLAY_RESTRICTION_MAINPART*/)
			{
				return;
			}
			
			/// This flag is true if a given Main Part is the common Heap Main Part
			/// for the Keyword Summary
			bool bIsHeapMainPart=false;
			// When this object is written under the heap main part tag, only items whose
			// strXslAssemblyName equals this part's AssemblyName are written.
			if (MainPartTag==BomModelExtractRepr.m_XslHeapMainpartName) {
				// Article over all mainparts
				bIsHeapMainPart = true;
			}

			// Collects the values of this part's items during writing, and is merged into
			// ParentInfo only after the element is closed.
			LogicSummaryInfo SummaryInfo = new LogicSummaryInfo();

			writer.WriteStartElement(MainPartTag);			
			writer.WriteElementString("BasePart", BasePart);
			writer.WriteElementString("MNum", Num);
			writer.WriteElementString("MName", BasePartName);
			writer.WriteElementString("MGroup", BasePart);
			writer.WriteElementString("MClass", BasePartType);
			// MGroup and SSummary both carry BasePart, while MToc joins BasePart and BasePartName
			// with no separator.
			writer.WriteElementString("MToc", BasePart + BasePartName);
			writer.WriteElementString("SSummary", BasePart);
			writer.WriteElementString("MAssembly", AssemblyName);  
			writer.WriteElementString("MQuantity",Quantity.ToString());
			// Weights, areas and distances are formatted through the selected display units;
			// counts and quantity are written with ToString.
			writer.WriteElementString("MUnitWeight",  bomUnits.astUnitOfWeight.getDisplayString(UnitWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MUnitPaint",  bomUnits.astUnitOfArea.getDisplayString(UnitPaint, bomUnits.TrimLastZeros));
			writer.WriteElementString("MTotalWeight",  bomUnits.astUnitOfWeight.getDisplayString(TotalWeight,  bomUnits.TrimLastZeros));
			writer.WriteElementString("MTotalExactWeight",  bomUnits.astUnitOfWeight.getDisplayString(TotalExactWeight,  bomUnits.TrimLastZeros));
			writer.WriteElementString("MTotalAmount",   TotalAmount.ToString()); 
			writer.WriteElementString("MTotalPaint",  bomUnits.astUnitOfArea.getDisplayString(TotalPaint,  bomUnits.TrimLastZeros));   
			writer.WriteElementString("MUnitAmount",UnitAmount.ToString());
			writer.WriteElementString("MUnitTotalAmount",UnitTotalAmount.ToString());
			writer.WriteElementString("MX", bomUnits.astUnitOfDistance.getDisplayString(xCollision,  bomUnits.TrimLastZeros));    
			writer.WriteElementString("MY", bomUnits.astUnitOfDistance.getDisplayString(yCollision,  bomUnits.TrimLastZeros));    
			writer.WriteElementString("MZ", bomUnits.astUnitOfDistance.getDisplayString(zCollision,  bomUnits.TrimLastZeros));    

			//Standard Mainpart Tripel
			foreach( BomBeamItem elem in BomModelExtractRepr.BomBeams) 
			{

				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
                    // these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				// When the base compound beam acts as one beam, no beams or bent beams are written
				// at all, matching how they are left out of the totals.
				if ((this.bBeamsAreInvisible)) continue;

				// writeSubPart does the per-item MainPartId check, so these loops pass every item
				// of the shared arrays to it.
				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write bent beams
			foreach( BomBentBeamItem elem in BomModelExtractRepr.BomBentBeams) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				if ((this.bBeamsAreInvisible)) continue;

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write compound beams
			foreach( BomCompoundBeamItem elem in BomModelExtractRepr.BomCompoundBeams) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write plates
			foreach( BomPlateItem elem in BomModelExtractRepr.BomPlates) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}
				
				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write gratings
			foreach( BomGratingItem elem in BomModelExtractRepr.BomGratings) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write connectors
			foreach( BomConnectorPatternItem elem in BomModelExtractRepr.BomConnectors) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write bolts
			foreach( BomBoltItem elem in BomModelExtractRepr.BomBolts ) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write boltsOnSite
			foreach( BomBoltItem elem in BomModelExtractRepr.BomBoltsSite ) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}

			///Write Article
			foreach( BomArticleItem elem in BomModelExtractRepr.BomArticles) 
			{
				if (bIsHeapMainPart==true) {
					// If the masterinfo string does contain something
					// these object are written to the global article section
					if (elem.strXslAssemblyName!=AssemblyName) continue;
				}

				writeSubPart(elem, ref writer, ref bomUnits, true, ref SummaryInfo);
			}
			// The attached-parts list is written after all SItem children, as the last child of
			// the main part element.
			writer.WriteElementString("MAttachedParts",  getAttachedPartsString());

			writer.WriteEndElement();


			// The parent summary receives this part's values only after the whole element has been
			// written.
			ParentInfo.AddValuesFrom(SummaryInfo);
		}

		/// <summary>
		/// Generates an XML bom entry for a single BOM item 
		/// </summary>
		/// <param name="item"></param>
		/// <param name="writer"></param>
		/// <param name="bomUnits"></param>
		/// <param name="isStructured"></param>
		/// <param name="myInfo"></param>
		private void writeSubPart(BomItem item, ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo myInfo)
		{
			// Only items linked to this main part are written, each in its own SItem element;
			// items flagged bHideFromOutput are skipped.
			if (this.BasePart == item.MainPartId)  
			{
				if (item.bHideFromOutput) return;

				writer.WriteStartElement("SItem");		
				item.WriteXml(ref writer, ref bomUnits, true, ref myInfo);
				writer.WriteEndElement();
			}
		}

		private void AddAttachedPart(string strToAdd, string strMainPartNum, string id) 
		{   
			// Each Id is recorded once, even for items whose Num equals the main part's own Num.
			if (!m_strAttachedPartsIDs.Contains(id))
			{
				m_strAttachedPartsIDs.Add(id);
			}

			// An item carrying the main part's own number is not listed as attached; strToAdd must
			// not be null because Trim is called on it next.
			if (strToAdd == this.Num) return;

			// Blank numbers are dropped, but repeated numbers are kept. Example: two items both
			// numbered P1 appear as "P1, P1".
			if (strToAdd.Trim() != "")
			{
				m_strAttachedParts.Add(strToAdd);
			}
		}

		/// <summary>
		/// MPSorting must be assigned before this is called; its SortType array needs at least as
		/// many entries as Sort.
		/// </summary>
		public void BuildMPLexSortingString()
		{
			// handle special cases....

			m_strMPLexSort = new string[MPSorting.Sort.Length];

			for (int i=0;i<MPSorting.Sort.Length;i++)
			{
				switch (MPSorting.Sort[i])
				{
					// Numeric columns store the value's ToString text, which follows the current
					// culture, and mark the shared column type as numeric-only.
					case "MX":			m_strMPLexSort[i] = this.xCollision.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MY":			m_strMPLexSort[i] = this.yCollision.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MZ":			m_strMPLexSort[i] = this.zCollision.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MUnitWeight":	m_strMPLexSort[i] = this.UnitWeight.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MUnitPaint":	m_strMPLexSort[i] = this.UnitPaint.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MUnitAmount":	m_strMPLexSort[i] = this.UnitAmount.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalWeight":m_strMPLexSort[i] = this.TotalWeight.ToString();		
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalPrice":	m_strMPLexSort[i] = this.TotalPrice.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalPaint":	m_strMPLexSort[i] = this.TotalPaint.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalExactWeight":m_strMPLexSort[i] = this.TotalExactWeight.ToString();		
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalBoltsAmount":		m_strMPLexSort[i] = this.AmountBolts.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MGratingConnectorTotalAmount":m_strMPLexSort[i] = this.AmountOfGratingConnectors.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MTotalAmount":m_strMPLexSort[i] = this.TotalAmount.ToString();		
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					case "MQuantity":	m_strMPLexSort[i] = this.Quantity.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					// MPrice sorts by UnitPrice, and MTotalBoltsAmount sorts by AmountBolts.
					case "MPrice":		m_strMPLexSort[i] = this.UnitPrice.ToString();			
										MPSorting.SortType[i] = eSortType.kNumericOnly;
						break;
					// MNum sets alphanumeric sorting, while MName, MAssembly and SortId store
					// their text and leave the column type unchanged.
					case "MNum":		m_strMPLexSort[i] = this.Num;					
										MPSorting.SortType[i] = eSortType.kAlphaNumeric;
						break;
					case "MName":		m_strMPLexSort[i] = BasePartName;					
						break;
					case "MAssembly":	m_strMPLexSort[i] = AssemblyName;					
						break;
					case "SortId":		m_strMPLexSort[i] = Id;
						break;
					// For any other column, category dummies sort by BasePart and leave the column
					// type alone; normal parts fall back to Num with alphanumeric sorting.
					default:			if (IsDummy)
										{
											m_strMPLexSort[i] = BasePart;		
											continue;
										}
										m_strMPLexSort[i] = Num;					
										MPSorting.SortType[i] = eSortType.kAlphaNumeric;
						break;
				}
			}
		}


		/// <summary>
		/// True when the proxy had a denotation child; the constructor uses it to pick the first
		/// part as the base part.
		/// </summary>
		public bool IsImmaterial
		{
			get { return this.bHasDenotationNode; }
		}

		/// <summary>
		/// True only for objects made by the category constructor, where BasePart holds the summary
		/// text.
		/// </summary>
		public bool IsDummy
		{
			get { return this.bIsCategory; }
		}

	}
}
