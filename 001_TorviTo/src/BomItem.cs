/*
 * Holds one bill-of-materials row for a part, read from an XML node or copied from another row,
 * and turns it into sort keys and XML output elements. The XML constructor reads the attributes of
 * the node and of its first "part" child. It sets unit values, copies them into the totals, and
 * multiplies them by Quantity into the global values. BuildLexSortingString fills strLexSort from
 * whichever static sorting setup is chosen, and it also writes each key's sort type back into that
 * shared setup. AddAllEqualParts adds the quantities and global values of rows with the same Num
 * into this row. WriteXml emits the row and changes Quantity and the global values in place, so
 * any sort string built before it shows the unscaled numbers.
 */
using System;
using System.Xml;
using System.Collections;
using System.Windows.Forms;
using DotNetRoots;
using DSCROOTSCOMLib;

namespace TorviTo
{
	/// <summary>
	/// A single row of the list. Subclasses such as BomPlateItem, BomBeamItem, BomBoltItem and
	/// BomDetailDrawing are reached by casting this in BuildLexSortingString, based on m_nType.
	/// </summary>
	public class BomItem
	{
		//--------------------------------------------------------------------------
		// Variables / Constructors
		//--------------------------------------------------------------------------
		public BomMainPart	MainPart;
		/// <summary>
		/// Number of main parts this row belongs to. GetMainpartQuantity treats 0 as 1, but
		/// WriteXml multiplies the global values by this raw value.
		/// </summary>
		public long		    m_mainPartQuantity;
		/// <summary>
		/// Defaults to kLast, which matches none of the type checks in IsBolt, IsConnectorPattern
		/// or BuildLexSortingString. The XML constructor does not set it; the copy constructor
		/// copies it.
		/// </summary>
		public eSteelObjects m_nType = eSteelObjects.kLast;
		/// <summary>
		/// Taken from the "explicitQuantity" element when one exists, otherwise equal to Quantity.
		/// </summary>
		public long         ExplicitQuantity;
		/// <summary>
		/// Parsed from "part/numHoles"; stays 0 when the element is missing or its text does not
		/// parse.
		/// </summary>
		public long         NumHoles;
		protected long      DStVIndex;

		/// <summary>
		/// Comes from the "id" attribute of the first "part" child. Together with MainPartId it
		/// decides IsMainPart and forms the "SortId" sort key.
		/// </summary>
		public string		Id = "";
		public string       CompoundId = "";
		public string		Num = "";
		public string       ItemClass = "";
		/// <summary>
		/// Starts as a copy of Num in the XML constructor and is the value behind the "IPNum" sort
		/// key and output element.
		/// </summary>
		public string		NumP = "";
		protected string    NumS = "";
		public string		NCFile = "";
		/// <summary>
		/// Parsed from the node's "quantity" attribute. long.TryParse leaves it 0 when the text is
		/// not a whole number, and every total and global value computed from it is then 0 too.
		/// </summary>
		public long		    Quantity;
		/// <summary>
		/// Not read from XML; it is only copied and summed by AddAllEqualParts.
		/// </summary>
		public long		    XQuantity;
		public string       MainPartId = "";
		public string       MainPartNum = "";
		public string		Summary = "";
		public string		Name = "";
		public string		DStV = "";
		protected string    PartId = "";
		protected string    Type = "";
		protected string    MaterialKey = "";
		public string		MaterialName = "";
		protected string    RoleKey = "";
		public string		RoleName = "";
		public string		DrawingName = "";
		protected string    CoatingKey = "";
		public string		CoatingName = "";
		public string		Annotation = "";
		public string       Commodity = "";
		public string		Denotation = "";
		public string       Supplier = "";
        public string strXslAssemblyName = "";

        protected string[]  EqualParts;

		/// <summary>
		/// Four slots, filled from the "name" attribute of up to four "part/externalName" elements.
		/// A slot stays null when its element has no name attribute or does not exist.
		/// </summary>
		public string[]     External = new string[4];
		public string coatingOutside = "";
		public string coatingInside = "";
		/// <summary>
		/// One string per sort key, in the order of the chosen BomSorting.Sort array. It is null
		/// until BuildLexSortingString runs, and entries whose key matches no case stay null.
		/// </summary>
		public string[] strLexSort;
		/// <summary>
		/// Inner text of every "part/ElementID" element in document order; null when there are
		/// none.
		/// </summary>
		public string[] m_ElementID;
		/// <summary>
		/// The XML constructor always adds ten entries, where index 0 is UserAttribute1 and index 9
		/// is UserAttribute10. Each entry is a string[] of that element's values, or null when the
		/// element is absent.
		/// </summary>
		public ArrayList    m_userAttr = new ArrayList();
		/// <summary>
		/// Set only when the part's "displayRestriction" attribute is exactly "1"; usedForList
		/// returns its negation.
		/// </summary>
		public bool         bHideFromOutput;
		/// <summary>
		/// Set by AddAllEqualParts on rows whose quantities were absorbed into another row with the
		/// same Num.
		/// </summary>
		public bool         bInVis;

		/// <summary>
		/// Parsed from the inner XML of "part/length"; no format provider is given, so the current
		/// culture's decimal separator applies.
		/// </summary>
		public double       Length;
		/// <summary>
		/// Set equal to UnitWeight in the XML constructor, not multiplied by Quantity; GlobalWeight
		/// holds the multiplied value.
		/// </summary>
		public double		TotalWeight;
		public double		TotalExactWeight;
		public double		TotalPaint;
		public double       UnitWeight;
		public double       UnitExactWeight;
		public double       UnitPaint;
		public double		GlobalWeight;
		public double		GlobalExactWeight;
		public double		GlobalPaint;
		/// <summary>
		/// A double that starts equal to Quantity and is increased by AddAllEqualParts.
		/// </summary>
		public double		GlobalQuantity;
		public double       Price;
		public double       TotalPrice;
		public double		GlobalPrice;

		public long unitNumberOfBolts;
		public long totalNumberOfBolts;

		public long unitNumberOfGratingConnectors;
		public long totalNumberOfGratingConnectors;

		/// <summary>
		/// Shared by every BomItem. BuildLexSortingString reads the key list from one of these and
		/// writes each key's sort type into it, so all rows built with the same flag set the same
		/// shared SortType array.
		/// </summary>
		public static BomSorting SPSorting;
		public static BomSorting DSorting;

		/// <summary>
		/// False after construction; WriteXml sets it to true exactly when it has multiplied
		/// Quantity by the main-part quantity, which happens when the output is not structured.
		/// </summary>
		public bool m_bQuantityIsUsedAsSPQuantInModel;

        /// <summary>
        /// Begins with the part id and gains ",id" for each "equalpart" child. For example "12"
        /// becomes "12,15,18" after equal parts 15 and 18. If the part has no id but equal parts
        /// exist, the list starts with a comma.
        /// </summary>
        public string UpdReqUsedIds;  // comma-separated list of ids

		public BomItem() 
		{
			m_bQuantityIsUsedAsSPQuantInModel = false;
            UpdReqUsedIds = "";
		}

		/// <summary>
		/// Fills the row from an XML node. The node's own attributes give num, ncFile and quantity,
		/// and its "part" child gives identity, geometry, weight, paint, material, coating, role
		/// and user attributes. Missing elements leave the field initializers in place. Totals are
		/// derived only after the values they depend on have been read.
		/// </summary>
		public BomItem(XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart) 
        {
			MainPart = _MainPart;
			m_mainPartQuantity = mainPartQuantity;
			m_bQuantityIsUsedAsSPQuantInModel = false;

			XmlAttribute XmlAtPt;
			// Only the first "part" child is used for the attributes read below; any further
			// "part" children are ignored.
			XmlNodeList XmlNodes = XmlSrc.SelectNodes("part");
			if (XmlNodes.Count > 0)
			{
				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "id");
                if (XmlAtPt != null) {
                    Id = XmlAtPt.Value;
                    UpdReqUsedIds = XmlAtPt.Value;
                }

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "CompoundId");
				if (XmlAtPt != null)
				{
					CompoundId = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "name");
				if (XmlAtPt != null)
				{
					Name = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "displayRestriction");
				if (XmlAtPt != null)
				{
					// Any value other than "1", including "0" or "true", leaves the row visible.
					bHideFromOutput = (XmlAtPt.Value == "1");
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "dstvName");
				if (XmlAtPt != null)
				{
					DStV = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "class");
				if (XmlAtPt != null)
				{
					ItemClass = XmlAtPt.Value;
				}   
			}

			XmlAtPt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "num");
			if (XmlAtPt != null)
			{
				Num = XmlAtPt.Value;
			}
			// NumP mirrors Num here; the copy constructor is the only other place shown that sets
			// it.
			NumP = Num;

			XmlAtPt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "ncFile");
			if (XmlAtPt != null)
			{
				NCFile = XmlAtPt.Value;
			}

			XmlAtPt = BomUtils.FindAttributeByName(XmlSrc.Attributes, "quantity");
			if (XmlAtPt != null)
			{
				long.TryParse(XmlAtPt.Value, out Quantity);
			}

			XmlNodes = XmlSrc.SelectNodes("explicitQuantity");
			if ( XmlNodes.Count > 0 )
			{
				// An "explicitQuantity" element whose text does not parse gives 0, not the
				// Quantity fallback used when the element is missing.
				long.TryParse(XmlNodes.Item(0).InnerText, out ExplicitQuantity);
			}
			else
			{
				ExplicitQuantity = Quantity;
			}

			GlobalQuantity = Quantity;

			XmlNodes = XmlSrc.SelectNodes("part/denotation");
			if (XmlNodes.Count > 0)
			{
				Denotation = XmlNodes.Item(0).InnerText;
			}

			XmlNodes = XmlSrc.SelectNodes("part/annotation");
			if (XmlNodes.Count > 0)
			{
				Annotation = XmlNodes.Item(0).InnerText;
			}

			XmlNodes = XmlSrc.SelectNodes("part/commodity");
			if (XmlNodes.Count > 0)
			{
				Commodity = XmlNodes.Item(0).InnerText;
			}

			XmlNodes = XmlSrc.SelectNodes("part/numberOfBolts");
			if (XmlNodes.Count > 0)
			{
				long.TryParse(XmlNodes.Item(0).InnerText, out unitNumberOfBolts);
			}
			// Needs Quantity to be parsed first. For example, 4 bolts per unit with Quantity 3
			// gives 12; with no "numberOfBolts" element the unit count and total are 0.
			totalNumberOfBolts = unitNumberOfBolts * Quantity;

			XmlNodes = XmlSrc.SelectNodes("part/ConnectorQuantity");
			if (XmlNodes.Count > 0)
			{
				long.TryParse(XmlNodes.Item(0).InnerText, out unitNumberOfGratingConnectors);
			}
			totalNumberOfGratingConnectors = unitNumberOfGratingConnectors * Quantity;


			XmlNodes = XmlSrc.SelectNodes("part/coatingInside");
			if (XmlNodes.Count > 0)
			{
				coatingInside = XmlNodes.Item(0).InnerText;
			}

			XmlNodes = XmlSrc.SelectNodes("part/coatingOutside");
			if (XmlNodes.Count > 0)
			{
				coatingOutside = XmlNodes.Item(0).InnerText;
			}								

			XmlNodes = XmlSrc.SelectNodes("part/length");
			if (XmlNodes.Count > 0)
			{
				double.TryParse(XmlNodes.Item(0).InnerXml, out Length);
			}

			XmlNodes = XmlSrc.SelectNodes("part/paintArea");
			if (XmlNodes.Count > 0)
			{
				// "paintArea" is the painted area of one part, read through InnerXml with
				// current-culture parsing like Length.
				double.TryParse(XmlNodes.Item(0).InnerXml, out UnitPaint);
			}
			// TotalPaint is the per-part value; the quantity-scaled value is GlobalPaint below.
			TotalPaint = UnitPaint;

			XmlNodes = XmlSrc.SelectNodes("part/externalName");
			if (XmlNodes.Count > 0)
			{
				// No more than four "externalName" elements are read because External has four
				// slots; any extra ones are ignored.
				int nExt = 4;
				if (XmlNodes.Count < 4)
				{
					nExt = XmlNodes.Count;
				}
				for(int iExt = 0; iExt < nExt; iExt++)
				{
					XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(iExt).Attributes, "name");
					if (XmlAtPt != null)
					{
						External[iExt] = XmlAtPt.Value;
					}
				}
			}
			else if (BomModelExtractRepr.IsDstvTemplate())
			{
				// Used only when there are no "externalName" elements and the template is a DStV
				// one: the first external slot gets the DStV name, or the part name when the DStV
				// name is empty.
				if ( !string.IsNullOrEmpty(DStV) )
				{
					External[0] = DStV;
				}
				else
				{
					External[0] = Name;
				}
			}

			XmlNodes = XmlSrc.SelectNodes("part/weight");
			if (XmlNodes.Count > 0)
			{
				double.TryParse(XmlNodes.Item(0).InnerText, out UnitWeight);
			}

			XmlNodes = XmlSrc.SelectNodes("part/exactWeight");
			if ( XmlNodes.Count > 0 )
			{
				double.TryParse(XmlNodes.Item(0).InnerText, out UnitExactWeight);
			}
			else
			{
				// With no "exactWeight" element, the exact weight is the same as the ordinary unit
				// weight.
				UnitExactWeight = UnitWeight;
			}

			TotalWeight = UnitWeight;
			TotalExactWeight = UnitExactWeight;

			// GlobalWeight is the unit weight times the parsed quantity; for example 12.5 × 4
			// gives 50. WriteXml later scales it again by m_mainPartQuantity.
			GlobalWeight    = TotalWeight * Quantity;

			GlobalExactWeight = TotalExactWeight * Quantity;

			GlobalPaint = TotalPaint * Quantity;


			XmlNodes = XmlSrc.SelectNodes("part/material");
			if (XmlNodes.Count > 0)
			{
				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "key");
				if (XmlAtPt != null)
				{
					MaterialKey = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "name");
				if (XmlAtPt != null)
				{
					MaterialName = XmlAtPt.Value;
				}
			}

			XmlNodes = XmlSrc.SelectNodes("part/coating");
			if (XmlNodes.Count > 0)
			{
				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "key");
				if (XmlAtPt != null)
				{
					CoatingKey = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "name");
				if (XmlAtPt != null)
				{
					CoatingName = XmlAtPt.Value;
				}
			}

			XmlNodes = XmlSrc.SelectNodes("part/role");
			if (XmlNodes.Count > 0)
			{
				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "key");
				if (XmlAtPt != null)
				{
					RoleKey = XmlAtPt.Value;
				}

				XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(0).Attributes, "name");
				if (XmlAtPt != null)
				{
					RoleName = XmlAtPt.Value;	
				}
			}

			XmlNodes = XmlSrc.SelectNodes("part/ElementID");
			if (XmlNodes.Count > 0)
			{
				// The array is sized to the number of elements found, so it is never empty: it is
				// either null or holds at least one id.
				m_ElementID = new string[XmlNodes.Count];
				for (int ii = 0; ii < XmlNodes.Count; ii++)
				{
					m_ElementID[ii] = XmlNodes.Item(ii).InnerText;
				}
			}

			// UserAttribute1 through UserAttribute10 are probed one by one as separate element
			// names.
			for( int userAttrIndex = 1; userAttrIndex <= 10; userAttrIndex++ )
			{
				string[] userAttrVals = null;
				string xPath = "part/UserAttribute";
				xPath += userAttrIndex.ToString();
				XmlNodes = XmlSrc.SelectNodes(xPath);
				if (XmlNodes.Count > 0)
				{
					userAttrVals = new string[XmlNodes.Count];
					for (int ii = 0; ii < XmlNodes.Count; ii++)
					{
						userAttrVals[ii] = XmlNodes.Item(ii).InnerText;
					}
				}
				// A null is added when the attribute is missing, so the list always keeps ten
				// entries and each position matches its attribute number.
				m_userAttr.Add(userAttrVals);
			}

			XmlNodes = XmlSrc.SelectNodes("equalpart");
			if (XmlNodes.Count > 0)
			{
				for (int ii = 0; ii < XmlNodes.Count; ii++)
				{
					XmlAtPt = BomUtils.FindAttributeByName(XmlNodes.Item(ii).Attributes, "id");
					if (XmlAtPt != null)
					{
                        // The list is built by repeated concatenation, with each equal part's id
                        // appended after a comma; equal parts without an "id" attribute are
                        // skipped.
                        UpdReqUsedIds = UpdReqUsedIds + "," + XmlAtPt.Value;
					}
				}
			}

			XmlNodes = XmlSrc.SelectNodes("part/numHoles");
			if (XmlNodes.Count > 0 )
			{
				long.TryParse(XmlNodes.Item(0).InnerText, out NumHoles);
			}
		}

		/// <summary>
		/// Copies another row. Scalars and strings are assigned, and the string arrays are copied
		/// into new arrays. m_bQuantityIsUsedAsSPQuantInModel is reset to false rather than copied,
		/// and m_userAttr gets a new list that holds the same inner string[] objects as the source.
		/// </summary>
		public BomItem(BomItem src) 
        {
			MainPart = src.MainPart;

            UpdReqUsedIds = src.UpdReqUsedIds;

			m_bQuantityIsUsedAsSPQuantInModel = false;

			// Simple variables
			m_nType = src.m_nType;
			m_mainPartQuantity = src.m_mainPartQuantity;

			ExplicitQuantity = src.ExplicitQuantity;
			NumHoles = src.NumHoles;
			DStVIndex = src.DStVIndex;

			Id = src.Id;
			CompoundId = src.CompoundId;
			Num = src.Num;
			ItemClass = src.ItemClass;
			NumP = src.NumP;
			NumS = src.NumS;
			NCFile = src.NCFile;
			Quantity = src.Quantity;
			XQuantity = src.XQuantity;
			MainPartId = src.MainPartId;
			MainPartNum = src.MainPartNum;
			Summary = src.Summary;
			Name = src.Name;
			DStV = src.DStV;
			PartId = src.PartId;
			Type = src.Type;
			MaterialKey = src.MaterialKey;
			MaterialName = src.MaterialName;
			RoleKey = src.RoleKey;
			RoleName = src.RoleName;
			DrawingName = src.DrawingName;
			CoatingKey = src.CoatingKey;
			CoatingName = src.CoatingName;
			Annotation = src.Annotation;
			Commodity = src.Commodity;
			Denotation = src.Denotation;
			Supplier = src.Supplier;
            strXslAssemblyName = src.strXslAssemblyName;
			bHideFromOutput = src.bHideFromOutput;
			bInVis = src.bInVis;
			Length = src.Length;
			TotalWeight = src.TotalWeight;
			TotalExactWeight = src.TotalExactWeight;
			TotalPaint = src.TotalPaint;
			UnitWeight = src.UnitWeight;
			UnitExactWeight = src.UnitExactWeight;
			UnitPaint = src.UnitPaint;
			GlobalWeight = src.GlobalWeight;
			GlobalExactWeight = src.GlobalExactWeight;
			GlobalPaint = src.GlobalPaint;
			GlobalQuantity = src.GlobalQuantity;
			Price = src.Price;
			TotalPrice = src.TotalPrice;
			GlobalPrice = src.GlobalPrice;
			coatingOutside = src.coatingOutside;
			coatingInside = src.coatingInside;

			unitNumberOfBolts = src.unitNumberOfBolts;
			totalNumberOfBolts = src.totalNumberOfBolts;

			unitNumberOfGratingConnectors = src.unitNumberOfGratingConnectors;
			totalNumberOfGratingConnectors = src.totalNumberOfGratingConnectors;

			// Array variables
			
			m_userAttr = new ArrayList();
			// GetRange and AddRange copy element references, so both rows share the same
			// user-attribute value arrays; changing an element of one of those arrays affects both
			// rows.
			m_userAttr.AddRange(src.m_userAttr.GetRange(0, src.m_userAttr.Count));

			External = new string[4];
			// The new array always has four slots, so a source whose External array is longer than
			// four would make CopyTo throw.
			src.External.CopyTo(External, 0);
			
			// Null arrays in the source stay null here, so later code can keep telling "not set"
			// apart from "empty".
			EqualParts = null;
			if (src.EqualParts != null)
			{
				EqualParts = new string[src.EqualParts.Length];
				src.EqualParts.CopyTo(EqualParts, 0);
			}

			strLexSort = null;
			if (src.strLexSort != null)
			{
				strLexSort = new string[src.strLexSort.Length];
				src.strLexSort.CopyTo(strLexSort, 0);
			}

			m_ElementID = null;
			if (src.m_ElementID != null)
			{
				m_ElementID = new string[src.m_ElementID.Length];
				src.m_ElementID.CopyTo(m_ElementID, 0);
			}
		}

		//--------------------------------------------------------------------------
		#region Class Object Methods
		//--------------------------------------------------------------------------
		public bool IsMainPart
		{
			get
			{
                // A row is the main part when MainPartId equals Id, or when MainPartId starts with
                // Id followed by "#Split". For example, Id "7" with MainPartId "7#Split2" counts
                // as the main part.
                bool bIsMainPart = MainPartId == Id;
                if ( !bIsMainPart )
                {
                    bIsMainPart = MainPartId.StartsWith(Id+"#Split");
                }
                return bIsMainPart;
			}
		}

		public bool IsBolt
		{
			get
			{
				// Five element types count as bolt-related: bolt patterns (in the shop or on
				// site), bolts, nuts and washers.
				return ( m_nType == eSteelObjects.kBoltPattern 
						|| m_nType == eSteelObjects.kBoltPatternOnSite 
						|| m_nType == eSteelObjects.kBolt 
						|| m_nType == eSteelObjects.kNut
						|| m_nType == eSteelObjects.kWasher); 
			}
		}

		public bool IsConnectorPattern
		{
			get
			{
				return ( m_nType == eSteelObjects.kConnectorPattern );
			}
		}

		public eSteelObjects getType()
		{
			return m_nType;
		}

		/// <summary>
		/// Never returns 0: a stored quantity of 0 becomes 1, so it is safe to use as a divisor in
		/// "IQuantityInMP" and as a multiplier in WriteXml.
		/// </summary>
		public long GetMainpartQuantity() //returns number of mainparts in bomitem
		{
			if(m_mainPartQuantity == 0)
				return 1;
			else
				return m_mainPartQuantity;
		}

		/// <summary>
		/// Builds strLexSort from the key names in SPSorting when bUseSPSort is true, otherwise
		/// from DSorting. The chosen static must be set before this is called, because SortArr.Sort
		/// is read without a null check. Keys with no matching case leave their slot null and their
		/// sort type unchanged.
		/// </summary>
		public virtual void BuildLexSortingString(bool bUseSPSort)
		{
			BomSorting SortArr = null;
			if ( bUseSPSort )
			{
				SortArr = SPSorting;
			}
			else
			{
				SortArr = DSorting;
			}

			// The array is recreated on every call, so sort strings from an earlier call, or from
			// the other sorting setup, are discarded.
			strLexSort = new string[SortArr.Sort.Length];
			for (int nn=0; nn<SortArr.Sort.Length; nn++)
			{
				switch (SortArr.Sort[nn])
				{
					//----------------------------------------
					// General
					//----------------------------------------
					case "IPNum":
						strLexSort[nn] = NumP;
						SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						break;
					case "INum":
						strLexSort[nn] = Num;
						SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						break;
					case "IMainPartNum":
						strLexSort[nn] = MainPartNum;
						SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						break;
					case "IWeight":
						// Numbers are turned into strings with current-culture ToString; marking
						// them kNumericOnly tells the sorter to compare them as numbers.
						strLexSort[nn] = TotalWeight.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IQuantity":
						strLexSort[nn] = Quantity.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IName":
						strLexSort[nn] = Name;
						SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						break;
					case "ILength": 
						strLexSort[nn] = Length.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					// IMaterial does not set a sort type, so whatever value the shared SortType
					// slot already holds is kept.
					case "IMaterial":
						strLexSort[nn] = MaterialName;
						break;
					case "IGlobalWeight":
						strLexSort[nn] = GlobalWeight.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;

					//----------------------------------------
					// Detail drawing 
					//----------------------------------------
					case "DDrawingName":
					// The drawing keys also accept a "../" prefixed form that maps to the same
					// value. The cast to BomDetailDrawing relies on m_nType being kDetailDrawing
					// only for that subclass; any other row leaves the slot null.
					case "../DDrawingName":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.FileName;
						}
						break;
					case "DDrawingPath":
					case "../DDrawingPath":
						if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.FileLocation;
						}
						break;
					case "DDrawingType":
					case "../DDrawingType":
						if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.DrawingTypeName;
						}
						break;
					case "DDrawingNumber":
					case "../DDrawingNumber":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.DrawingNumber;
							SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						}
						break;
					case "DPrototypeName":
					case "../DPrototypeName":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.PrototypeName;
						}
						break;
					case "DDrawingDate": 
					case "../DDrawingDate":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.FileDate;
							SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						}
						break;
					case "DDrawingUpdateStatus":
					case "../DDrawingUpdateStatus":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.UpdateStatus;
						}
						break;
					case "DRevisionMark": //Revision mark
					case "../DRevisionMark":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.RevisionMark;
						}
						break;
					case "DRevisionDate":
					case "../DRevisionDate":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.RevisionDate;
							SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						}
						break;
					case "DRevisionAuthor":
					case "../DRevisionAuthor":
						if (m_nType == eSteelObjects.kDetailDrawing) 
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.RevisionAuthor;
						}
						break;
					case "DRevisionDescription": //Revision comment text
					case "../DRevisionDescription":
						if(m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							strLexSort[nn] = drgItem.RevisionDescription;
						}
						break;

					//----------------------------------------
					// Detail drawing OR Detail
					//----------------------------------------
					case "DDetailedObject":
					case "../DDetailedObject":
						if (m_nType == eSteelObjects.kDetail)
						{
							BomDetailObject drgItem = (BomDetailObject)this;
							// The value is the detailed object's SP number, or its MP number when
							// the SP number is null.
							string ss = drgItem.ObjectSPNum != null ? drgItem.ObjectSPNum : drgItem.ObjectMPNum;
							strLexSort[nn] = ss;
							SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						}
						else if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							// For a detail drawing, the value comes from the detail object at
							// CurrentDetailIndex; a drawing with no detail objects leaves the slot
							// null.
							if (drgItem.DetailObjects.Length > 0)
							{
								string ss = drgItem.DetailObjects[drgItem.CurrentDetailIndex].ObjectSPNum != null ? 
									drgItem.DetailObjects[drgItem.CurrentDetailIndex].ObjectSPNum : drgItem.DetailObjects[drgItem.CurrentDetailIndex].ObjectMPNum; 
								strLexSort[nn] = ss;
								SortArr.SortType[nn] = eSortType.kAlphaNumeric;
							}
						}
						break;
					case "DDetailChangedOn":
					case "../DDetailChangedOn":
						if (m_nType == eSteelObjects.kDetail)
						{
							BomDetailObject drgItem = (BomDetailObject)this;
							strLexSort[nn] = drgItem.ChangedOn;
						}
						else if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							if (drgItem.DetailObjects.Length > 0)
							{
								strLexSort[nn] = drgItem.DetailObjects[drgItem.CurrentDetailIndex].ChangedOn;
							}
						}
						break;
					case "DDetailedObjectType":
					case "../DDetailedObjectType":
						if (m_nType == eSteelObjects.kDetail)
						{
							BomDetailObject drgItem = (BomDetailObject)this;
							strLexSort[nn] = drgItem.DrawingTypeName;
						}
						else if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							if (drgItem.DetailObjects.Length > 0)
							{
								strLexSort[nn] = drgItem.DetailObjects[drgItem.CurrentDetailIndex].DrawingTypeName;
							}
						}
						break;
					case "DDetailTitle":
					case "../DDetailTitle":
						if (m_nType == eSteelObjects.kDetail)
						{
							BomDetailObject drgItem = (BomDetailObject)this;
							strLexSort[nn] = drgItem.Title;
						}
						else if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							if (drgItem.DetailObjects.Length > 0)
							{
								strLexSort[nn] = drgItem.DetailObjects[drgItem.CurrentDetailIndex].Title;
							}
						}
						break;
					case "DDetailScale":
					case "../DDetailScale":
						if (m_nType == eSteelObjects.kDetail)
						{
							BomDetailObject drgItem = (BomDetailObject)this;
							strLexSort[nn] = drgItem.DetailScale;
						}
						else if (m_nType == eSteelObjects.kDetailDrawing)
						{
							BomDetailDrawing drgItem = (BomDetailDrawing)this;
							if (drgItem.DetailObjects.Length > 0)
							{
								strLexSort[nn] = drgItem.DetailObjects[drgItem.CurrentDetailIndex].DetailScale;
							}
						}
						break;

					//----------------------------------------
					// External
					//----------------------------------------
					case "IExternal1":
						// External slots that were never filled give null sort strings.
						strLexSort[nn] = External[0];
						break;
					case "IExternal2":
						strLexSort[nn] = External[1];
						break;
					case "IExternal3":
						strLexSort[nn] = External[2];
						break;
					case "IExternal4":
						strLexSort[nn] = External[3];
						break;

					//----------------------------------------
					// Bolt specific
					//----------------------------------------
					case "IStandard":
						// Only bolt patterns have a standard; every other type, including single
						// bolts, nuts and washers, gets an empty string so it sorts before any
						// filled value.
						if ( m_nType == eSteelObjects.kBoltPattern )
						{
							strLexSort[nn] = ( (BomBoltItem) this).Standard;
						}
						else
						{
							strLexSort[nn] = "";
						}
						break;
					case "IScrewName":
						if ( m_nType == eSteelObjects.kBoltPattern )
						{
							strLexSort[nn] = ( (BomBoltItem) this).NameBolt;
						}
						else
						{
							strLexSort[nn] = "";
						}
						break;

					//----------------------------------------
					// Mainpart specific
					//----------------------------------------
					case "ISummary":
						strLexSort[nn] = Summary;
						break;
					case "IQuantityInMP":
						// Integer division: Quantity 10 with a main-part quantity of 4 gives "2".
						// A stored main-part quantity of 0 is read as 1 by GetMainpartQuantity, so
						// there is no division by zero.
						strLexSort[nn] = (Quantity / GetMainpartQuantity()).ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMNum":
						// Every "IM" key reads from MainPart and needs it to be non-null, since
						// none of these cases check for null.
						strLexSort[nn] = MainPart.Num;
						SortArr.SortType[nn] = eSortType.kAlphaNumeric;
						break;
					case "IMName":
						strLexSort[nn] = MainPart.BasePartName;
						break;
					case "IMAssembly":
						strLexSort[nn] = MainPart.AssemblyName;
						break;
					case "IMQuantity":
						strLexSort[nn] = MainPart.Quantity.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMUnitWeight":
						strLexSort[nn] = MainPart.UnitWeight.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMUnitPaint":
						strLexSort[nn] = MainPart.UnitPaint.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMTotalWeight":
						strLexSort[nn] = MainPart.TotalWeight.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMTotalExactWeight":
						strLexSort[nn] = MainPart.TotalExactWeight.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMTotalAmount":
						strLexSort[nn] = MainPart.TotalAmount.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMTotalPaint":
						strLexSort[nn] = MainPart.TotalPaint.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMUnitAmount":
						strLexSort[nn] = MainPart.UnitAmount.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMX":
						strLexSort[nn] = MainPart.xCollision.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMY":
						strLexSort[nn] = MainPart.yCollision.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IMZ":
						strLexSort[nn] = MainPart.zCollision.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;


					//---------------------------------------
					// Plate/grating
					//--------------------------------------- 
					case "IThick":
						// Thickness comes from the plate or grating subclass; every other type
						// sorts as "0", and the key is always numeric.
						if ( m_nType == eSteelObjects.kPlate )
						{
							strLexSort[nn] = ((BomPlateItem) this).Thickness.ToString();
						}
						else
						{
							if ( m_nType == eSteelObjects.kGrating )
							{
								strLexSort[nn] = ((BomGratingItem) this).Thickness.ToString();
							}
							else
							{
								strLexSort[nn] = "0";
							}
						}
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IWidth":
						if ( m_nType == eSteelObjects.kPlate )
						{
							strLexSort[nn] = ((BomPlateItem) this).Width.ToString();
						}
						else
						{
							if ( m_nType == eSteelObjects.kGrating )
							{
								strLexSort[nn] = ((BomGratingItem) this).Width.ToString();
							}
							else
							{
								strLexSort[nn] = "0";
							}
						}
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;

					//----------------------------------------
					// Globals
					//----------------------------------------
					case "IPaint":
						strLexSort[nn] = UnitPaint.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;
					case "IGlobalPaint":
						strLexSort[nn] = GlobalPaint.ToString();
						SortArr.SortType[nn] = eSortType.kNumericOnly;
						break;

					//----------------------------------------
					// Beam
					//----------------------------------------
					case "ISawLength":
						// Only beams get a saw length; for other types the slot stays null and the
						// sort type is not touched.
						if (m_nType == eSteelObjects.kBeam)
						{
							strLexSort[nn] = ((BomBeamItem) this).SawLength.ToString();
							SortArr.SortType[nn] = eSortType.kNumericOnly;
						}
						break;

					//----------------------------------------
					// Misc
					//----------------------------------------
					case "SortId":
						// Combines the main part id and this row's id with an underscore, for
						// example "40_7", so rows group by main part first.
						strLexSort[nn] = this.MainPartId + "_" + Id;
						break;
				} // Switch on what to sort by
			} // Loop thru all keys to sort by

			// SortArr still refers to the same shared object, so the SortType changes made above
			// are already visible through the static field.
			if ( bUseSPSort )
			{
				SPSorting = SortArr;
			}
			else
			{
				DSorting = SortArr;
			}
		}

		public virtual bool usedForList()
		{
			return !bHideFromOutput;
		}

		/// <summary>
		/// For every other row in parts with the same Num, adds its quantities and global values
		/// into this row and marks that row invisible. For example, this Quantity 2 plus a matching
		/// row's 3 gives 5. Unit and total weight and paint are not summed.
		/// </summary>
		public virtual void AddAllEqualParts(ref BomItem[] parts)
		{
			foreach(BomItem item in parts)
			{
				// Compares references, so a different object with equal contents is still merged.
				if(this == item) //skip ourself
					continue;
				else if(Num == item.Num)
				{
					item.bInVis = true;
					Quantity += item.Quantity;
					XQuantity += item.XQuantity;
					ExplicitQuantity += item.ExplicitQuantity;
					GlobalWeight += item.GlobalWeight;
					GlobalExactWeight += item.GlobalExactWeight;
					GlobalPaint += item.GlobalPaint;
					GlobalQuantity += item.GlobalQuantity;
				}
			}                
		}

		/// <summary>
		/// Writes this row's common elements to writer in a fixed order, then the template-specific
		/// part, and collects the numeric values in a new LogicSummaryInfo that is merged into
		/// ParentInfo at the end. It changes Quantity and all four global values in place, so each
		/// call scales them again.
		/// </summary>
		public virtual void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
		{
			LogicSummaryInfo Info = new LogicSummaryInfo();

			writer.WriteElementString("id", Id);
			writer.WriteElementString("IName", Name);
			writer.WriteElementString("IClass", ItemClass);
			writer.WriteElementString("INum", Num);
			writer.WriteElementString("IPNum", NumP);
			writer.WriteElementString("INc", NCFile);
			if (!isStructured)
			{
				// Unstructured output shows the quantity across all main parts: for example,
				// Quantity 3 with a main-part quantity of 2 is written and kept as 6.
				Quantity *= GetMainpartQuantity();
			}
			m_bQuantityIsUsedAsSPQuantInModel = !isStructured;
			// The summary value is taken after the scaling above, so ParentInfo receives the same
			// quantity that was written.
			writer.WriteElementString("IQuantity", Quantity.ToString());
			Info.AddChildValue("IQuantity", Quantity);
			writer.WriteElementString("IMainPartNum", MainPartNum);
			writer.WriteElementString("IDStV", DStV);
			// Length, weight and area values are formatted by the unit objects in bomUnits, and
			// TrimLastZeros controls trailing zeros; the summary keeps the raw numbers.
			writer.WriteElementString("ILength", bomUnits.astUnitOfDistance.getDisplayString(Length, bomUnits.TrimLastZeros));
			writer.WriteElementString("IMaterial", MaterialName);
			writer.WriteElementString("IHoles", NumHoles.ToString());
			writer.WriteElementString("IWeight", bomUnits.astUnitOfWeight.getDisplayString(TotalWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("IWeight", TotalWeight);
			// ITotalWeight is written from the same TotalWeight as IWeight, so the two elements
			// carry identical text.
			writer.WriteElementString("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(TotalWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("ITotalWeight", TotalWeight);
			writer.WriteElementString("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(TotalExactWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("ITotalExactWeight", TotalExactWeight);
			writer.WriteElementString("ITotalPaint", bomUnits.astUnitOfArea.getDisplayString(TotalPaint, bomUnits.TrimLastZeros));
			Info.AddChildValue("ITotalPaint", TotalPaint);
			writer.WriteElementString("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(UnitWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("IUnitWeight", UnitWeight);
			writer.WriteElementString("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(UnitExactWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("IUnitExactWeight", UnitExactWeight);
			writer.WriteElementString("IPaint", bomUnits.astUnitOfArea.getDisplayString(UnitPaint, bomUnits.TrimLastZeros));
			Info.AddChildValue("IPaint", UnitPaint);
			// IPaintMetre and IUnitPaint repeat the IPaint value; only IPaint and IUnitPaint are
			// added to the summary.
			writer.WriteElementString("IPaintMetre", bomUnits.astUnitOfArea.getDisplayString(UnitPaint, bomUnits.TrimLastZeros));
			writer.WriteElementString("IUnitPaint", bomUnits.astUnitOfArea.getDisplayString(UnitPaint, bomUnits.TrimLastZeros));
			Info.AddChildValue("IUnitPaint", UnitPaint);
			// These use the raw m_mainPartQuantity, not GetMainpartQuantity, so a stored 0 sets
			// all four global values to 0. For example, a global weight of 50 with a main-part
			// quantity of 3 becomes 150.
			GlobalWeight *= m_mainPartQuantity;
			GlobalExactWeight *= m_mainPartQuantity;
			GlobalPaint *= m_mainPartQuantity;
			GlobalPrice *= m_mainPartQuantity;
			writer.WriteElementString("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(GlobalWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("IGlobalWeight", GlobalWeight);
			writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(GlobalExactWeight, bomUnits.TrimLastZeros));
			Info.AddChildValue("IGlobalExactWeight", GlobalExactWeight);
			writer.WriteElementString("IGlobalPaint", bomUnits.astUnitOfArea.getDisplayString(GlobalPaint, bomUnits.TrimLastZeros));
			Info.AddChildValue("IGlobalPaint", GlobalPaint);
			// GlobalQuantity is not scaled here, unlike the global weight, paint and price.
			writer.WriteElementString("IGlobalQuantity", GlobalQuantity.ToString());
			Info.AddChildValue("IGlobalQuantity", GlobalQuantity);
			writer.WriteElementString("ICoating", CoatingName);
			writer.WriteElementString("IAnnotation", Annotation);
			writer.WriteElementString("IRole", RoleName);
			writer.WriteElementString("ICommodity", Commodity);
			writer.WriteElementString("IDenotation", Denotation);
			// Prices use default ToString formatting and are not passed through the unit objects.
			writer.WriteElementString("IPrice", Price.ToString());
			Info.AddChildValue("IPrice", Price);
			writer.WriteElementString("ITotalPrice", TotalPrice.ToString());
			Info.AddChildValue("ITotalPrice", TotalPrice);
			writer.WriteElementString("IGlobalPrice", GlobalPrice.ToString());
			Info.AddChildValue("IGlobalPrice", GlobalPrice);
            writer.WriteElementString("ISupplier", Supplier);
            writer.WriteElementString("UpdReqUsedIds", UpdReqUsedIds);

			writeXml_TemplateSpecificData(ref writer, ref bomUnits);

			// The values are merged only after the whole row is written, so ParentInfo receives
			// the scaled global values.
			ParentInfo.AddValuesFrom(Info);
		}

		public void writeXml_TemplateSpecificData(ref XmlTextWriter writer, ref BomUnits bomUnits)
		{
			eTemplateType eTmpl = BomModelExtractRepr.m_BomTemplateType;
		}
		#endregion Class Object Methods
	} // Class BomItem
} // Namespace
