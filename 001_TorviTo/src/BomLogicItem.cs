/*
 * Wraps one BomItem read from the bill-of-materials data with its own quantity, weight, exact
 * weight, paint, price and length figures, at unit, total and group level, and turns them into XML
 * elements, token attributes and lexical sort keys. The static factory maps the item's
 * eSteelObjects type to a LogicItemType and builds the matching subclass, or returns null when no
 * logic item exists for that type. calculateValues reads the explicit and group quantities that
 * calculateQuantities settles, so it has to run after it. cumulate sums totals that
 * calculateValues produced. The wrapped BomItem is shared state: cumulate rewrites its
 * UpdReqUsedIds, and BuildLexSortingString fills its strLexSort and the SortType array of the
 * static sorting object.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using DSCROOTSCOMLib;

#pragma warning disable 1591 // Missing XML comment for publicly visible type or member - disabled for Report!

namespace TorviTo
{
  /// <summary>
  /// Base logic item; the subclasses built in createLogicItem override the virtual methods. Any
  /// field left unchanged by a subclass keeps the values set up here.
  /// </summary>
  public class BomLogicItem
  {
    /// <summary>
    /// Logic type chosen by createLogicItem; set once in the constructor and only read back through
    /// getType.
    /// </summary>
    private LogicItemType m_nType;
    /// <summary>
    /// Source record read by every output method; cumulate appends to its UpdReqUsedIds and
    /// BuildLexSortingString replaces its strLexSort, so those changes are visible to every holder
    /// of the same BomItem.
    /// </summary>
    public BomItem m_myItem;
    /// <summary>
    /// Not assigned in this class; BuildLexSortingString reads it only for kDetail items and casts
    /// it to BomLogicGroupDetailDrawing.
    /// </summary>
    public BomLogicGroup m_ParentGroup;
    /// <summary>
    /// Filled by evaluateTokens with one entry per mapping that resolved; writeXml emits its
    /// entries after all fixed elements.
    /// </summary>
    protected BomLogicAttributeSet m_EvaluatedMappingAttrs;

    /// <summary>
    /// Taken from GetMainpartQuantity at construction; calculateQuantities multiplies the item
    /// quantity by it to get m_nGroupQuantity, and cumulate does not add it up.
    /// </summary>
    public long m_nMainPartQuantity; //nb of time m_nQuantity Items have been added

    /// <summary>
    /// Starts as the BomItem quantity, but calculateQuantities overwrites it with the explicit
    /// quantity, so after that call both hold the same number until cumulate adds to them.
    /// </summary>
    public long m_nQuantity; //global quantity of this particular item
    //"normal" quantity from BOM DB (when no connected parts, no repeated parts, no disaggregated parts)
    public long m_nExplicitQuantity;

    //property only needed in group files  (whose siblings are saved here),
    //because of different quanties of the items passed to the group
    public long m_nGroupQuantity;

    //weiht of single element
    public double m_dfWeight;
    /// <summary>
    /// Per-unit exact weight from UnitExactWeight; calculateValues scales it by the explicit
    /// quantity for the total and by the group quantity for the group value, just as it does for
    /// m_dfWeight.
    /// </summary>
    public double m_dfExactWeight;
    //paint of single element
    public double m_dfPaint;

    //weight of global element
    public double m_dfTotalWeight;
    /// <summary>
    /// Equals m_dfExactWeight times m_nExplicitQuantity after calculateValues, and becomes a sum
    /// when cumulate merges a duplicate.
    /// </summary>
    public double m_dfTotalExactWeight;
    //paint of global element
    public double m_dfTotalPaint;
    ////weight, paint and price of global group element
    public double m_dfGroupWeight;
    /// <summary>
    /// Group exact weight and group paint are the unit values times m_nGroupQuantity, set by
    /// calculateValues.
    /// </summary>
    public double m_dfGroupExactWeight;
    public double m_dfGroupPaint;

    /// <summary>
    /// Handled as a per-unit value: calculateValues multiplies it by the explicit and the group
    /// quantity, and the outputs write all three prices with plain ToString, without unit
    /// formatting.
    /// </summary>
    public double m_dfPrice;
    public double m_dfTotalPrice;
    public double m_dfGroupPrice;

    //needed for PTLists
    ////weight, paint and price of global group element
    public double m_length;
    /// <summary>
    /// m_area and m_sawLength start at zero in the constructor, so m_GroupArea and m_GroupSawLength
    /// stay zero unless a subclass or caller sets the unit values before calculateValues.
    /// </summary>
    public double m_area;
    public double m_sawLength;

    /// <summary>
    /// Group lengths are the unit values times m_nGroupQuantity (calculateValues), and cumulate
    /// adds the other item's group values to them.
    /// </summary>
    public double m_GroupLength;
    public double m_GroupArea;
    public double m_GroupSawLength;

    /// <summary>
    /// Zero unless set elsewhere; fillAttributes exposes it as the IOrder token in string form.
    /// </summary>
    public int m_nDstvItemOrder;

    /// <summary>
    /// Copies the unit figures and quantities from the BomItem and zeroes every derived figure.
    /// Totals and group values only get meaning after calculateQuantities and calculateValues have
    /// run.
    /// </summary>
    public BomLogicItem(LogicItemType nType, BomItem bomItem)
    {
      m_nType = nType;
      m_myItem = bomItem;
      // A fresh attribute set for each item, so evaluated mappings are never shared between items.
      m_EvaluatedMappingAttrs = new BomLogicAttributeSet();

      this.m_nQuantity = bomItem.Quantity;
      this.m_nExplicitQuantity = bomItem.ExplicitQuantity;
      // The main-part multiplier is read once here; a later change in the BomItem does not reach
      // m_nMainPartQuantity.
      this.m_nMainPartQuantity = bomItem.GetMainpartQuantity();
      this.m_dfWeight = bomItem.UnitWeight;
      this.m_dfExactWeight = bomItem.UnitExactWeight;
      this.m_dfPaint = bomItem.UnitPaint;
      this.m_dfPrice = bomItem.Price;
      this.m_length = bomItem.Length;
      // Area and saw length are not taken from the BomItem here.
      this.m_area = 0.0;
      this.m_sawLength = 0.0;

      //initializations
      this.m_nGroupQuantity = 0;
      // Totals and group figures are filled by calculateValues; until then writeXml would emit
      // zeros for them.
      this.m_dfTotalWeight = 0.0;
      this.m_dfTotalExactWeight = 0.0;
      this.m_dfGroupWeight = 0.0;
      this.m_dfGroupExactWeight = 0.0;
      this.m_dfTotalPaint = 0.0;
      this.m_dfGroupPaint = 0.0;
      this.m_dfTotalPrice = 0.0;
      this.m_dfGroupPrice = 0.0;
      this.m_GroupLength = 0.0;
      this.m_GroupArea = 0.0;
      this.m_GroupSawLength = 0.0;
      this.m_nDstvItemOrder = 0;
    }

    //calculates quantity and cumulates other values
    virtual public void calculateQuantities()
    {
      // A zero explicit quantity counts as "not given", and the overall quantity is used instead.
      // Example: Quantity 6, ExplicitQuantity 0 and main-part quantity 3 give explicit 6, quantity
      // 6 and group 18.
      if (m_nExplicitQuantity == 0)
        m_nExplicitQuantity = m_nQuantity;

      // The explicit quantity always wins. Example: Quantity 6 and ExplicitQuantity 2 leave
      // m_nQuantity at 2.
      m_nQuantity = m_nExplicitQuantity;
      // Group quantity is item quantity times main-part count, e.g. 2 × 3 = 6; calculateValues
      // uses it for every group figure.
      m_nGroupQuantity = m_nQuantity * m_nMainPartQuantity;
    }

    //occurs only if two parts with same id are added to the group
    //(i.e. both part and connected parts are added as separate objects to BomLogicGroup). In
    //this case BomDbAccess retrieves the same object twice and the two parts cumulate.
    //Cumulates also the cuts' id of the second one to the first one.
    //If you call this function on a BomLogicItem which is not a BomLogicItemBeam, you
    //should check (outside) what happens to your m_myItem field (for example if you try
    //to find out if an item was hidden in a conditional building).
    virtual public void cumulate(BomLogicItem other)
    {
      // Only totals, quantities and group figures are summed; unit weight, paint, price and length
      // stay those of this item, and the main-part quantity is not combined.
      this.m_dfTotalWeight += other.m_dfTotalWeight;
      this.m_dfTotalExactWeight += other.m_dfTotalExactWeight;
      this.m_dfTotalPaint += other.m_dfTotalPaint;
      this.m_dfTotalPrice += other.m_dfTotalPrice;

      // m_nQuantity and m_nExplicitQuantity are both summed. calculateQuantities would reset the
      // quantity to the explicit one, so running it after cumulate still gives the summed value.
      this.m_nQuantity += other.m_nQuantity;
      this.m_nExplicitQuantity += other.m_nExplicitQuantity;
      this.m_nGroupQuantity += other.m_nGroupQuantity;
      this.m_dfGroupWeight += other.m_dfGroupWeight;
      this.m_dfGroupExactWeight += other.m_dfGroupExactWeight;
      this.m_dfGroupPaint += other.m_dfGroupPaint;
      this.m_dfGroupPrice += other.m_dfGroupPrice;
      this.m_GroupLength += other.m_GroupLength;
      this.m_GroupArea += other.m_GroupArea;
      this.m_GroupSawLength += other.m_GroupSawLength;


      // Merges the other item's comma-separated UpdReqUsedIds into this item's list, appending
      // only ids not already present, so "a,b" merged with "b,c" gives "a,b,c".
      string[] cutsTable = other.m_myItem.UpdReqUsedIds.Split(',');

      foreach (string cutCode in cutsTable)
      {
        // The list is split again on every pass, so an id appended earlier in this loop counts as
        // present and a repeat inside the other list is appended once.
        if (Array.IndexOf(m_myItem.UpdReqUsedIds.Split(','), cutCode) < 0)
          m_myItem.UpdReqUsedIds += "," + cutCode;
      }
    }

    /// <summary>
    /// Writes a flat run of elements into whatever element the caller has open; the caller writes
    /// the enclosing start and end tags. Element names match the token names used in
    /// fillAttributes.
    /// </summary>
    virtual public void writeXml(
      ref XmlTextWriter writer,
      ref BomUnits bomUnits,
      ref LogicSummaryInfo ParentInfo)
    {
      // The BomItem string fields are written as they are, with no unit conversion.
      writer.WriteElementString("id", m_myItem.Id);

      writer.WriteElementString("IName", m_myItem.Name);
      writer.WriteElementString("IClass", m_myItem.ItemClass);

      writer.WriteElementString("INum", m_myItem.Num);
      writer.WriteElementString("IPNum", m_myItem.NumP);
      // Element IDs joined with C40_MainpartMarkSeparator; empty when the item has none.
      writer.WriteElementString("IElementID", getElementIDList());

      // Always writes exactly ten elements, IUserAttr1 to IUserAttr10, and an empty string when
      // the item has fewer user attribute lists.
      for (int i = 1; i <= 10; i++)
      {
        string val = "IUserAttr" + i.ToString();
        writer.WriteElementString(val, getUserAttrList(i));
      }

      writer.WriteElementString("INc", m_myItem.NCFile);
      writer.WriteElementString("IMainPartNum", m_myItem.MainPartNum);
      writer.WriteElementString("IDStV", m_myItem.DStV);


      // Distances, areas and weights go through the display formatter of their unit, with the
      // shared TrimLastZeros setting.
      writer.WriteElementString("ILength", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.Length, bomUnits.TrimLastZeros));
      writer.WriteElementString("IMaterial", m_myItem.MaterialName);
      writer.WriteElementString("IHoles", m_myItem.NumHoles.ToString());

      // IPaintMetre and IUnitPaint both carry the BomItem's UnitPaint, not the m_dfPaint field.
      writer.WriteElementString("IPaintMetre", bomUnits.astUnitOfArea.getDisplayString(m_myItem.UnitPaint, bomUnits.TrimLastZeros));
      writer.WriteElementString("IUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.UnitPaint, bomUnits.TrimLastZeros));

      writer.WriteElementString("ICoating", m_myItem.CoatingName);
      writer.WriteElementString("IAnnotation", m_myItem.Annotation);
      writer.WriteElementString("IRole", m_myItem.RoleName);
      writer.WriteElementString("ICommodity", m_myItem.Commodity);
      writer.WriteElementString("IDenotation", m_myItem.Denotation);
      writer.WriteElementString("ISupplier", m_myItem.Supplier);

      // IQuantity is the settled item quantity; IGlobalQuantity is the quantity multiplied by the
      // main-part count.
      writer.WriteElementString("IQuantity", this.m_nQuantity.ToString());
      writer.WriteElementString("IGlobalQuantity", this.m_nGroupQuantity.ToString());


      // IWeight and IUnitWeight carry the same unit weight, and IExactWeight and IUnitExactWeight
      // the same exact weight.
      writer.WriteElementString("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
      writer.WriteElementString("IExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));

      writer.WriteElementString("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
      writer.WriteElementString("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));

      writer.WriteElementString("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
      writer.WriteElementString("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));

      writer.WriteElementString("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
      writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));

      writer.WriteElementString("ITotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint, bomUnits.TrimLastZeros));
      writer.WriteElementString("IPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfPaint, bomUnits.TrimLastZeros));
      writer.WriteElementString("IGlobalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfGroupPaint, bomUnits.TrimLastZeros));

      // Prices use double.ToString, so their format follows the current culture and not BomUnits.
      writer.WriteElementString("IPrice", m_dfPrice.ToString());
      writer.WriteElementString("ITotalPrice", m_dfTotalPrice.ToString());
      writer.WriteElementString("IGlobalPrice", m_dfGroupPrice.ToString());

      // Requires External to hold at least four entries; indices 0 to 3 become IExternal1 to
      // IExternal4.
      writer.WriteElementString("IExternal1", m_myItem.External[0]);
      writer.WriteElementString("IExternal2", m_myItem.External[1]);
      writer.WriteElementString("IExternal3", m_myItem.External[2]);
      writer.WriteElementString("IExternal4", m_myItem.External[3]);

      writer.WriteElementString("ICoatingOutside", m_myItem.coatingOutside);
      writer.WriteElementString("ICoatingInside", m_myItem.coatingInside);

      writer.WriteElementString("INumberOfBolts", m_myItem.unitNumberOfBolts.ToString());

      // The id list written here includes any ids merged in by cumulate.
      writer.WriteElementString("UpdReqUsedIds", m_myItem.UpdReqUsedIds);

      // Adds summary and main-part elements only when the static template type is kNormal.
      writeXml_TemplateSpecificData(ref writer, ref bomUnits);

      //evaluated mapping attributes

      foreach (KeyValuePair<string, object> mappingAttr in m_EvaluatedMappingAttrs.getDictionary())
      {
        // '#' cannot appear in an XML element name, so it is replaced, e.g. "#Mark" becomes
        // "XXXMark". Other characters of the key are used unchanged and must form a valid name.
        string key = mappingAttr.Key.Replace("#", "XXX");
        writer.WriteElementString(key, mappingAttr.Value.ToString());
      }
    }

    /// <summary>
    /// Empty here, so a base item contributes nothing to DSTV output unless a subclass overrides
    /// this.
    /// </summary>
    virtual public void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs,
      ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
    {

    }

    /// <summary>
    /// Loads the token set that evaluateTokens resolves mapping expressions against, under the same
    /// names as the XML elements. Unlike writeXml it adds IOrder and leaves out the exact unit
    /// weight element, the coatings, the bolt count, UpdReqUsedIds and the template data.
    /// </summary>
    virtual public void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
    {
      attrSet.AddAttr("id", m_myItem.Id);
      attrSet.AddAttr("IName", m_myItem.Name);
      attrSet.AddAttr("IClass", m_myItem.ItemClass);

      attrSet.AddAttr("INum", m_myItem.Num);
      attrSet.AddAttr("IPNum", m_myItem.NumP);
      // Same joined strings as in writeXml, so a token and its XML element agree.
      attrSet.AddAttr("IElementID", getElementIDList());
      for (int i = 1; i <= 10; i++)
      {
        string val = "IUserAttr" + i.ToString();
        attrSet.AddAttr(val, getUserAttrList(i));
      }

      attrSet.AddAttr("INc", m_myItem.NCFile);
      attrSet.AddAttr("IMainPartNum", m_myItem.MainPartNum);
      attrSet.AddAttr("IDStV", m_myItem.DStV);

      attrSet.AddAttr("ILength", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.Length, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IMaterial", m_myItem.MaterialName);
      // Hole count, quantities and prices are stored as raw numbers, while weights, paint and
      // length are stored as formatted display strings.
      attrSet.AddAttr("IHoles", m_myItem.NumHoles);

      attrSet.AddAttr("IPaintMetre", bomUnits.astUnitOfArea.getDisplayString(m_myItem.UnitPaint, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.UnitPaint, bomUnits.TrimLastZeros));

      attrSet.AddAttr("ICoating", m_myItem.CoatingName);
      attrSet.AddAttr("IAnnotation", m_myItem.Annotation);
      attrSet.AddAttr("IRole", m_myItem.RoleName);
      attrSet.AddAttr("ICommodity", m_myItem.Commodity);
      attrSet.AddAttr("IDenotation", m_myItem.Denotation);
      attrSet.AddAttr("ISupplier", m_myItem.Supplier);

      // Like writeXml, this needs at least four External entries.
      attrSet.AddAttr("IExternal1", m_myItem.External[0]);
      attrSet.AddAttr("IExternal2", m_myItem.External[1]);
      attrSet.AddAttr("IExternal3", m_myItem.External[2]);
      attrSet.AddAttr("IExternal4", m_myItem.External[3]);


      // These read the current field values, so tokens evaluated before calculateQuantities and
      // calculateValues see the raw constructor values.
      attrSet.AddAttr("IQuantity", m_nQuantity);
      attrSet.AddAttr("IGlobalQuantity", m_nGroupQuantity);

      //unit weight, unit exact weight
      attrSet.AddAttr("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));

      //total (unit * explicit quantity), total exact weight
      attrSet.AddAttr("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
      attrSet.AddAttr("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));

      //group (unit * group quantity), group exact weight
      attrSet.AddAttr("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));

      //paint
      attrSet.AddAttr("ITotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfPaint, bomUnits.TrimLastZeros));
      attrSet.AddAttr("IGlobalPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfGroupPaint, bomUnits.TrimLastZeros));

      //price
      attrSet.AddAttr("IPrice", m_dfPrice);
      attrSet.AddAttr("ITotalPrice", m_dfTotalPrice);
      attrSet.AddAttr("IGlobalPrice", m_dfGroupPrice);

      // Order is added as a string, unlike the numeric quantities above.
      attrSet.AddAttr("IOrder", m_nDstvItemOrder.ToString());
    }

    /// <summary>
    /// Resolves each named mapping into a value and stores it in m_EvaluatedMappingAttrs under the
    /// mapping name, so writeXml can later emit it.
    /// </summary>
    virtual public void evaluateTokens(string[] mappingList, ref BomUnits bomUnits)
    {
      // A null mapping list leaves the evaluated attributes untouched.
      if (mappingList == null)
        return;

      // The token set is rebuilt from the current field values on every call and discarded
      // afterwards; only the evaluated results are kept.
      BomLogicAttributeSet localTokensSet = new BomLogicAttributeSet();
      fillAttributes(ref localTokensSet, ref bomUnits);
      GenericString genTokens;
      // The attributes become a GenericString that expands token references inside the mapping
      // text.
      localTokensSet.FillTokens(out genTokens);

      for (int i = 0; i < mappingList.Length; i++)
      {
        int err = 0;
        object outVal = null;
        // A name with no mapping value (null) is skipped and gets no entry.
        string mappedVal = TemplateMapping.FindMappingValue(mappingList[i], 0);
        if (mappedVal != null)
        {
          // The wrapper carries the text in and out: create rewrites val.text in place, and the
          // rewritten text becomes the attribute value.
          StringWrap val = new StringWrapClass();
          val.text = mappedVal;
          try
          {
            // err acts as a success flag: it becomes 1 only after create returns, so a mapping
            // whose evaluation throws a SystemException is dropped and the loop goes on with the
            // next name.
            genTokens.create(val);
            outVal = val.text;
            err = 1;
          }
          catch (SystemException)
          {
          }
        }

        // Only successfully evaluated mappings are added.
        if (err == 1)
        {
          m_EvaluatedMappingAttrs.AddAttr(mappingList[i], outVal);
        }
      }
    }

    /// <summary>
    /// Plain accessors for the type chosen at construction and for the wrapped BomItem.
    /// </summary>
    public LogicItemType getType()
    { return m_nType; }

    public BomItem getItem()
    { return m_myItem; }

    /// <summary>
    /// Derives all totals from m_nExplicitQuantity and all group figures from m_nGroupQuantity.
    /// Example: unit weight 12.5 with explicit 2 and group 6 gives total 25 and group 75, and
    /// length 3000 gives group length 18000. Calling it again overwrites any sums made by cumulate.
    /// </summary>
    public void calculateValues()
    {
      //update extra fields
      m_dfTotalWeight = m_dfWeight * m_nExplicitQuantity;
      m_dfTotalExactWeight = m_dfExactWeight * m_nExplicitQuantity;
      m_dfTotalPaint = m_dfPaint * m_nExplicitQuantity;
      m_dfTotalPrice = m_dfPrice * m_nExplicitQuantity;

      // Group weight, paint and price scale by the group quantity, i.e. item quantity times
      // main-part count.
      m_dfGroupWeight = m_dfWeight * m_nGroupQuantity;
      m_dfGroupExactWeight = m_dfExactWeight * m_nGroupQuantity;
      m_dfGroupPaint = m_dfPaint * m_nGroupQuantity;
      m_dfGroupPrice = m_dfPrice * m_nGroupQuantity;

      // Only lengths have group values and no totals.
      m_GroupLength = m_length * m_nGroupQuantity;
      m_GroupArea = m_area * m_nGroupQuantity;
      m_GroupSawLength = m_sawLength * m_nGroupQuantity;
    }

    /// <summary>
    /// Joins the element IDs with C40_MainpartMarkSeparator, with no separator after the last one.
    /// Example: A, B, C give "A", separator, "B", separator, "C". A null array gives "".
    /// </summary>
    public string getElementIDList()
    {
      string retString = "";
      string id_sep = BomDbAccess.C40_MainpartMarkSeparator;

      // A null ID array is treated as empty.
      if (m_myItem.m_ElementID != null)
      {
        for (int i = 0; i < m_myItem.m_ElementID.Length; i++)
        {
          retString += m_myItem.m_ElementID[i];
          // The separator goes only between entries.
          if (i < m_myItem.m_ElementID.Length - 1)//last element
            retString += id_sep;
        }
      }

      return retString;
    }

    /// <summary>
    /// idx is 1-based: index 1 reads m_userAttr[0]. A null list, or one with fewer than idx
    /// entries, gives "". idx must be at least 1, since 0 would pass the Count check and then read
    /// index -1.
    /// </summary>
    public string getUserAttrList(int idx)
    {
      string retString = "";

      // The Count check stops an out-of-range read when an item has fewer than ten lists.
      if (this.m_myItem.m_userAttr != null
        && this.m_myItem.m_userAttr.Count >= idx)
      {
        string id_sep = BomDbAccess.C40_MainpartMarkSeparator;

        string[] userAttr;

        // Each entry must be a string array or null; a null entry gives "" just like a missing
        // one.
        userAttr = (string[])m_myItem.m_userAttr[idx - 1];

        if (userAttr != null)
        {
          for (int i = 0; i < userAttr.Length; i++)
          {
            retString += userAttr[i];
            if (i < userAttr.Length - 1)//last element
              retString += id_sep;
          }
        }
      }

      return retString;
    }

    /// <summary>
    /// Maps the BomItem's eSteelObjects type to a LogicItemType in a first switch, then builds the
    /// matching subclass in a second. Types with no mapping keep kUnknown, and the result is then
    /// null, so callers have to check for null.
    /// </summary>
    public static BomLogicItem createLogicItem(BomItem bomItem)
    {
      BomLogicItem logicItem = null;
      LogicItemType itemType = LogicItemType.kUnknown;

      // Only the type decides the subclass; no other field of the BomItem is looked at.
      eSteelObjects typeAST = bomItem.getType();

      //write custom code - or use callback if you want to provide a logic item class entirely from outside
      switch (typeAST)
      {
        case eSteelObjects.kArticle: itemType = LogicItemType.kArticle; break;

        // All three beam variants become the same kBeam logic item.
        case eSteelObjects.kBeam:
        case eSteelObjects.kBeamWithSawCuts:
        case eSteelObjects.kBeamWithHoles:
          itemType = LogicItemType.kBeam;
          break;

        case eSteelObjects.kBentBeam: itemType = LogicItemType.kBeamBent; break;
        case eSteelObjects.kCompoundBeam: itemType = LogicItemType.kBeamCompound; break;
        case eSteelObjects.kBoltPattern: itemType = LogicItemType.kBoltShop; break;
        case eSteelObjects.kBoltPatternOnSite: itemType = LogicItemType.kBoltSite; break;
        case eSteelObjects.kConnectorPattern: itemType = LogicItemType.kConnectorPattern; break;
        case eSteelObjects.kPlate: itemType = LogicItemType.kPlate; break;
        case eSteelObjects.kGrating: itemType = LogicItemType.kGrating; break;
        case eSteelObjects.kDetailDrawing: itemType = LogicItemType.kDetailDrawing; break;
        case eSteelObjects.kDetail: itemType = LogicItemType.kDetail; break;

        // Nuts, bolts and washers are cast to BomBoltItem and split by their ShopBolt flag into
        // shop or site bolts; kBoltPattern always maps to a shop bolt item.
        case eSteelObjects.kNut:
        case eSteelObjects.kBolt:
        case eSteelObjects.kWasher:
          {
            BomBoltItem myBolt = (BomBoltItem)bomItem;
            if (myBolt.ShopBolt == true)
            {
              itemType = LogicItemType.kBoltShop;
            }
            else
            {
              itemType = LogicItemType.kBoltSite;
            }
            break;
          }

        // These types, and any value not listed, leave itemType at kUnknown, so no logic item is
        // built for them.
        case eSteelObjects.kExplodedBolt: break;
        case eSteelObjects.kIssuedDrawing: break;
        case eSteelObjects.kNotIssuedDrawings: break;
        case eSteelObjects.kSinglePartObject: break;
        case eSteelObjects.kMainPartObject: break;
        case eSteelObjects.kOverviewObject: break;
        case eSteelObjects.kTieBoltPatternOnSite: break;
        case eSteelObjects.kFoldedElement: break;
        case eSteelObjects.kLastFromTable: break;
      }

      // Each LogicItemType the first switch can produce has its own subclass here.
      if (itemType != LogicItemType.kUnknown)
      {
        switch (itemType)
        {
          case LogicItemType.kArticle:
            logicItem = new BomLogicItemArticle(itemType, bomItem);
            break;

          case LogicItemType.kBeam:
            logicItem = new BomLogicItemBeam(itemType, bomItem);
            break;

          case LogicItemType.kBeamBent:
            logicItem = new BomLogicItemBeamBent(itemType, bomItem);
            break;

          case LogicItemType.kBeamCompound:
            logicItem = new BomLogicItemBeamCompound(itemType, bomItem);
            break;

          case LogicItemType.kBoltShop:
            logicItem = new BomLogicItemBoltShop(itemType, bomItem);
            break;

          case LogicItemType.kBoltSite:
            logicItem = new BomLogicItemBoltSite(itemType, bomItem);
            break;

          case LogicItemType.kConnectorPattern:
            logicItem = new BomLogicItemConnectorPattern(itemType, bomItem);
            break;

          case LogicItemType.kPlate:
            logicItem = new BomLogicItemPlate(itemType, bomItem);
            break;

          case LogicItemType.kDetailDrawing:
            logicItem = new BomLogicItemDetailDrawing(itemType, bomItem);
            break;

          case LogicItemType.kDetail:
            logicItem = new BomLogicItemDetail(itemType, bomItem);
            break;

          case LogicItemType.kGrating:
            logicItem = new BomLogicItemGrating(itemType, bomItem);
            break;

          // Reached only for a LogicItemType the first switch never assigns.
          default: logicItem = null; break;
        }
      }

      return logicItem;
    }

    /// <summary>
    /// Returns an array the same length and order as the input, with null in every slot whose item
    /// got no logic item.
    /// </summary>
    public static BomLogicItem[] createLogicItems(BomItem[] bomItems)
    {
      BomLogicItem[] retVal = new BomLogicItem[0];

      for (int i = 0; i < bomItems.Length; i++)
      {
        // The array grows by one element for each item, so every item copies the array built so
        // far.
        Array.Resize<BomLogicItem>(ref retVal, retVal.Length + 1);
        retVal[retVal.Length - 1] = createLogicItem(bomItems[i]);
      }

      return retVal;
    }

    /// <summary>
    /// Writes extra elements only when the static BomModelExtractRepr.m_BomTemplateType is kNormal:
    /// the summary, the quantity per main part, main-part details when present, and finally IGroup,
    /// the SteelObjectNames entry found by casting the item's eSteelObjects type to int.
    /// </summary>
    public void writeXml_TemplateSpecificData(ref XmlTextWriter writer, ref BomUnits bomUnits)
    {
      //templatespecific data

      //NOT in base class
      if (BomModelExtractRepr.m_BomTemplateType != eTemplateType.kNormal)
        return;

      //summary
      writer.WriteElementString("ISummary", this.m_myItem.Summary);

      // Whole-number division: quantity 7 with main-part quantity 2 gives 3. It needs a main-part
      // quantity other than zero.
      writer.WriteElementString("IQuantityInMP", (m_nQuantity / m_myItem.GetMainpartQuantity()).ToString());

      // Main-part elements are left out entirely for items with no main part, so the element set
      // differs between items.
      if (m_myItem.MainPart != null)
      {
        writer.WriteElementString("IMNum", m_myItem.MainPart.Num);
        writer.WriteElementString("IMName", m_myItem.MainPart.BasePartName);
        writer.WriteElementString("IMAssembly", m_myItem.MainPart.AssemblyName);
        writer.WriteElementString("IMQuantity", m_myItem.MainPart.Quantity.ToString());
        writer.WriteElementString("IMUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.MainPart.UnitWeight, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.MainPart.UnitPaint, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMTotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.MainPart.TotalWeight, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMTotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.MainPart.TotalExactWeight, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMTotalAmount", m_myItem.MainPart.TotalAmount.ToString());
        writer.WriteElementString("IMTotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.MainPart.TotalPaint, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMUnitAmount", m_myItem.MainPart.UnitAmount.ToString());
        writer.WriteElementString("IMX", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.MainPart.xCollision, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMY", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.MainPart.yCollision, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMZ", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.MainPart.zCollision, bomUnits.TrimLastZeros));
        writer.WriteElementString("IMAttachedParts", m_myItem.MainPart.getAttachedPartsString());
      }

      //pre-group up name
      writer.WriteElementString("IGroup", BomDbAccess.SteelObjectNames[(int)m_myItem.getType()]);
    }

    /// <summary>
    /// Fills m_myItem.strLexSort with one string key per column of the chosen sort definition, in
    /// column order. It also sets the shared SortType of each column, so the last item processed
    /// decides a column's type where a branch sets it. Columns that match no case keep a null key.
    /// </summary>
    public void BuildLexSortingString(bool bUseSPSort)
    {
      // SPSorting or DSorting is a static object shared by all items; its Sort and SortType arrays
      // must be of equal length.
      BomSorting sorting = null;

      if (bUseSPSort)
        sorting = BomItem.SPSorting;
      else
        sorting = BomItem.DSorting;

      // A new key array replaces the old one, so keys from an earlier call are not kept.
      m_myItem.strLexSort = new string[sorting.Sort.Length];


      // Drawing columns read a detail drawing: the item itself for kDetailDrawing, or the parent
      // group's drawing for kDetail, which requires the parent group to be a
      // BomLogicGroupDetailDrawing. For any other type, or a kDetail without a parent, these
      // columns stay null.
      BomDetailDrawing myDD = null;
      if (m_myItem.m_nType == eSteelObjects.kDetailDrawing)
        myDD = (BomDetailDrawing)m_myItem;
      else if (m_myItem.m_nType == eSteelObjects.kDetail)
        if (m_ParentGroup != null)
          myDD = ((BomLogicGroupDetailDrawing)m_ParentGroup).DetailDrawing;


      // Column names may carry a "../" prefix; both forms give the same key.
      for (int i = 0; i < sorting.Sort.Length; i++)
      {
        BomDetailObject myDetObj;
        switch (sorting.Sort[i])
        {
          // Number columns sort alphanumerically; weight, quantity and length columns sort
          // numerically.
          case "IPNum":
            m_myItem.strLexSort[i] = m_myItem.NumP;
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            break;
          case "INum":
            m_myItem.strLexSort[i] = m_myItem.Num;
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            break;

          case "IMainPartNum":
            m_myItem.strLexSort[i] = m_myItem.MainPartNum;
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            break;

          case "IWeight":
            m_myItem.strLexSort[i] = this.m_dfWeight.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IQuantity":
            m_myItem.strLexSort[i] = this.m_nQuantity.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          // Name and material set no SortType, so the column keeps whatever type it already had.
          case "IName":
            m_myItem.strLexSort[i] = m_myItem.Name;
            break;

          // Bolts sort by their BoltLength, other items by the BomItem length; both as numbers in
          // string form.
          case "ILength":
            if (m_myItem.IsBolt)
            {
              BomBoltItem myBolt = (BomBoltItem)m_myItem;
              m_myItem.strLexSort[i] = myBolt.BoltLength.ToString();
            }
            else
              m_myItem.strLexSort[i] = m_myItem.Length.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMaterial":
            m_myItem.strLexSort[i] = m_myItem.MaterialName;
            break;

          case "IGlobalWeight":
            m_myItem.strLexSort[i] = this.m_dfGroupWeight.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          // Drawing and revision columns fill a key only when a drawing was found; date, drawing
          // number and revision date also switch the column to alphanumeric.
          case "DDrawingName":
          case "../DDrawingName":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.FileName;
            break;

          case "DDrawingPath":
          case "../DDrawingPath":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.FileLocation;
            break;

          case "DDrawingType":
          case "../DDrawingType":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.DrawingTypeName;
            break;

          case "DDrawingNumber":
          case "../DDrawingNumber":
            if (myDD != null)
            {
              m_myItem.strLexSort[i] = myDD.DrawingNumber;
              sorting.SortType[i] = eSortType.kAlphaNumeric;
            }
            break;

          case "DPrototypeName":
          case "../DPrototypeName":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.PrototypeName;
            break;

          case "DDrawingDate":
          case "../DDrawingDate":
            if (myDD != null)
            {
              m_myItem.strLexSort[i] = myDD.FileDate;
              sorting.SortType[i] = eSortType.kAlphaNumeric;
            }
            break;

          case "DDrawingUpdateStatus":
          case "../DDrawingUpdateStatus":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.UpdateStatus;
            break;

          case "DRevisionMark":
          case "../DRevisionMark":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.RevisionMark;
            break;

          case "DRevisionDate":
          case "../DRevisionDate":
            if (myDD != null)
            {
              m_myItem.strLexSort[i] = myDD.RevisionDate;
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            }
            break;

          case "DRevisionAuthor":
          case "../DRevisionAuthor":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.RevisionAuthor;
            break;

          case "DRevisionDescription":
          case "../DRevisionDescription":
            if (myDD != null)
              m_myItem.strLexSort[i] = myDD.RevisionDescription;
            break;


          // Detailed-object columns apply only to kDetail items; other types leave the key null.
          case "DDetailedObject":
          case "../DDetailedObject":
            if (m_myItem.m_nType == eSteelObjects.kDetail)
            {
              myDetObj = (BomDetailObject)m_myItem;

              string tmpString;

              // The single-part number is preferred, and the main-part number is used when it is
              // null.
              if (myDetObj.ObjectSPNum != null)
                tmpString = myDetObj.ObjectSPNum;
              else
                tmpString = myDetObj.ObjectMPNum;

 
              m_myItem.strLexSort[i] = tmpString;

              sorting.SortType[i] = eSortType.kAlphaNumeric;

            }
            break;

          case "DDetailChangedOn":
          case "../DDetailChangedOn":
            if (m_myItem.m_nType == eSteelObjects.kDetail)
            {
              myDetObj = (BomDetailObject)m_myItem;
              m_myItem.strLexSort[i] = myDetObj.ChangedOn;
            }
            break;

          case "DDetailedObjectType":
          case "../DDetailedObjectType":
            if (m_myItem.m_nType == eSteelObjects.kDetail)
            {
              myDetObj = (BomDetailObject)m_myItem;
              m_myItem.strLexSort[i] = myDetObj.DrawingTypeName;
            }
            break;

          case "DDetailTitle":
          case "../DDetailTitle":
            if (m_myItem.m_nType == eSteelObjects.kDetail)
            {
              myDetObj = (BomDetailObject)m_myItem;
              m_myItem.strLexSort[i] = myDetObj.Title;
            }
            break;

          case "DDetailScale":
          case "../DDetailScale":
            if (m_myItem.m_nType == eSteelObjects.kDetail)
            {
              myDetObj = (BomDetailObject)m_myItem;
              m_myItem.strLexSort[i] = myDetObj.DetailScale;
            }
            break;


          case "IExternal1":
            m_myItem.strLexSort[i] = m_myItem.External[0];
            break;

          case "IExternal2":
            m_myItem.strLexSort[i] = m_myItem.External[1];
            break;

          case "IExternal3":
            m_myItem.strLexSort[i] = m_myItem.External[2];
            break;

          case "IExternal4":
            m_myItem.strLexSort[i] = m_myItem.External[3];
            break;

          // Standard and screw name exist only for kBoltPattern items; other types get "" so they
          // still have a non-null key.
          case "IStandard":
            if (m_myItem.m_nType == eSteelObjects.kBoltPattern)
              m_myItem.strLexSort[i] = ((BomBoltItem)m_myItem).Standard;
            else
              m_myItem.strLexSort[i] = "";
            break;

          case "IScrewName":
            if (m_myItem.m_nType == eSteelObjects.kBoltPattern)
              m_myItem.strLexSort[i] = ((BomBoltItem)m_myItem).NameBolt;
            else
              m_myItem.strLexSort[i] = "";
            break;

          case "ISummary":
            m_myItem.strLexSort[i] = m_myItem.Summary;
            break;

          // Same whole-number division as IQuantityInMP in the XML output; it needs a non-zero
          // main-part quantity.
          case "IQuantityInMP":
            m_myItem.strLexSort[i] = (m_nQuantity / m_myItem.GetMainpartQuantity()).ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          // The main-part columns read MainPart with no null check, so they require every sorted
          // item to have a main part.
          case "IMNum":
            m_myItem.strLexSort[i] = m_myItem.MainPart.Num;
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            break;

          case "IMName":
            m_myItem.strLexSort[i] = m_myItem.MainPart.BasePartName;
            break;

          case "IMAssembly":
            m_myItem.strLexSort[i] = m_myItem.MainPart.AssemblyName;
            break;

          case "IMQuantity":
            m_myItem.strLexSort[i] = m_myItem.MainPart.Quantity.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMUnitWeight":
            m_myItem.strLexSort[i] = m_myItem.MainPart.UnitWeight.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMUnitPaint":
            m_myItem.strLexSort[i] = m_myItem.MainPart.UnitPaint.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMTotalWeight":
            m_myItem.strLexSort[i] = m_myItem.MainPart.TotalWeight.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMTotalExactWeight":
            m_myItem.strLexSort[i] = m_myItem.MainPart.TotalExactWeight.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMTotalAmount":
            m_myItem.strLexSort[i] = m_myItem.MainPart.TotalAmount.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMTotalPaint":
            m_myItem.strLexSort[i] = m_myItem.MainPart.TotalPaint.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMUnitAmount":
            m_myItem.strLexSort[i] = m_myItem.MainPart.UnitAmount.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMX":
            m_myItem.strLexSort[i] = m_myItem.MainPart.xCollision.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMY":
            m_myItem.strLexSort[i] = m_myItem.MainPart.yCollision.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMZ":
            m_myItem.strLexSort[i] = m_myItem.MainPart.zCollision.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          // Items that are neither plate nor grating get "0", so the numeric sort still has a
          // number to compare.
          case "IThick":
            if (m_myItem.m_nType == eSteelObjects.kPlate)
              m_myItem.strLexSort[i] = ((BomPlateItem)m_myItem).Thickness.ToString();
            else if (m_myItem.m_nType == eSteelObjects.kGrating)
              m_myItem.strLexSort[i] = ((BomGratingItem)m_myItem).Thickness.ToString();
            else
              m_myItem.strLexSort[i] = "0";

            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IWidth":
            if (m_myItem.m_nType == eSteelObjects.kPlate)
              m_myItem.strLexSort[i] = ((BomPlateItem)m_myItem).Width.ToString();
            else if (m_myItem.m_nType == eSteelObjects.kGrating)
              m_myItem.strLexSort[i] = ((BomGratingItem)m_myItem).Width.ToString();
            else
              m_myItem.strLexSort[i] = "0";

            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IGlobalPaint":
            m_myItem.strLexSort[i] = this.m_dfGroupPaint.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IPaint":
            m_myItem.strLexSort[i] = this.m_dfPaint.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "ISawLength":
            // continue skips to the next column, leaving the key null and the SortType unchanged
            // for items of other types; the bolt column below does the same.
            if (m_myItem.m_nType != eSteelObjects.kBeam)
              continue;
            BomBeamItem tmpBeam = (BomBeamItem)m_myItem;
            m_myItem.strLexSort[i] = tmpBeam.SawLength.ToString();
            sorting.SortType[i] = eSortType.kNumericOnly;
            break;

          case "IMNumConnOnSite":
            if (m_myItem.m_nType != eSteelObjects.kBoltPatternOnSite)
              continue;
            BomBoltItem OSItem = (BomBoltItem)m_myItem;
            m_myItem.strLexSort[i] = OSItem.AllSiteConnMPs.ToString();
            sorting.SortType[i] = eSortType.kAlphaNumeric;
            break;

          // Combines main-part id and item id, e.g. "12_34", so items sort by main part first.
          case "SortId":
            m_myItem.strLexSort[i] = this.m_myItem.MainPartId + "_" + this.m_myItem.Id;
            break;

          // Unknown column names leave a null key.
          default:
            break;
        }
      }


      // Assigns the same sorting object back to the static field it came from; its SortType
      // changes were already made in place.
      if (bUseSPSort)
        BomItem.SPSorting = sorting;
      else
        BomItem.DSorting = sorting;
    }

  }
}
