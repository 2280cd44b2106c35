/*
 * Loads bolt-set and profile-section tables from XML into keyed lookups for weights, components
 * and name mappings, and defines the main-part group node of a bill-of-materials logic tree.
 * BomTable is built once from a tables node and then answers queries by key, returning zero or
 * null for unknown keys. BomLogicGroupMp wraps one main part, and its MainPart must be set before
 * output because attribute writing dereferences it. evaluateTokens stores per-group mapping values
 * that writeGroupAttributes later emits. writeXml and writeDstv walk the tree depth first, items
 * before child groups, handing attributes down to the children.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using System.Windows.Forms;

using System.Data.Odbc;
using DotNetRoots;



namespace TorviTo
{
    /// <summary>
    /// One entry of a bolt set as read from an item node; the weight stays 0 and the text fields
    /// stay empty when the matching child node is absent.
    /// </summary>
    class BoltSetComponent
    {
        public String m_denotation;
        public double m_weight;
        public String m_class;

        public BoltSetComponent()
        {
            m_weight = 0;
            m_denotation = "";
            m_class = "";
        }
    }

    /// <summary>
    /// externalName has four slots, filled from externalName nodes whose index attribute is 1 to 4;
    /// slots the XML does not name stay null.
    /// </summary>
    public class MappingItem
    {
        public String name;
        public String[] externalName;
        
        public MappingItem()
        {
            name = "";
            externalName = new String[4];
        }
    }
    /// <summary>
    /// Per-bolt-set record: the three weights are sums over components of class Bolt, Washer or
    /// Nut, while m_components keeps every component that has a class attribute, including other
    /// classes.
    /// </summary>
    class BoltTableInfo
    {    
        bool bExplodable;
        public double m_dfBoltWeight;
        public double m_dfWasherWeight;
        public double m_dfNutWeight;
        public System.Collections.ArrayList m_components;
        public System.Collections.ArrayList m_Mappings;

        public bool explodable
        {
            set { this.bExplodable = value; }
            get { return this.bExplodable; }
        }

        public BoltTableInfo()
        {
            m_dfBoltWeight = 0;
            m_dfWasherWeight = 0;
            m_dfNutWeight = 0;
            m_components = new System.Collections.ArrayList();
            m_Mappings = new System.Collections.ArrayList();
        }
    }

    /// <summary>
    /// Per-meter figures for a profile section, stored only when both child values are present.
    /// </summary>
    class BeamTableInfo
    {
        public double m_dfWeightPerMeter;
        public double m_dfPaintAreaPerMeter;

        public BeamTableInfo()
        {
            m_dfWeightPerMeter = 0;
            m_dfPaintAreaPerMeter = 0;
        }
    }

    class BomTable
    {
        /// <summary>
        /// Keyed by the key attribute of each boltSet node.
        /// </summary>
        private System.Collections.Generic.Dictionary<String, BoltTableInfo> m_BoltInfo;
        /// <summary>
        /// Keyed by the key attribute of each profileSection node.
        /// </summary>
        private System.Collections.Generic.Dictionary<String, BeamTableInfo> m_BeamInfo;

        public BomTable(XmlNode tables)
        {
            m_BoltInfo = new System.Collections.Generic.Dictionary<String, BoltTableInfo>();
            m_BeamInfo = new System.Collections.Generic.Dictionary<String, BeamTableInfo>();
            // A null tables node leaves both lookups empty, so every later query returns the empty
            // result.
            if (tables == null)
            {
                return;
            }
            // The boltSets variable first holds the profileSection nodes and is reassigned to the
            // real bolt sets further down.
            XmlNodeList boltSets = tables.SelectNodes("profileSection");
            String key;
            XmlAttribute attr;
            BeamTableInfo beamInfo;
            XmlNode node;
            XmlNode node1;

            foreach (XmlNode boltSet in boltSets)
            {
                attr = BomUtils.FindAttributeByName(boltSet.Attributes, "key");
                if (attr != null)
                {
                    key = attr.InnerXml;
                    beamInfo = new BeamTableInfo();
                    node = boltSet.SelectSingleNode("weightPerMeter");
                    node1 = boltSet.SelectSingleNode("paintAreaPerMeter");
                    // A section missing either value is dropped entirely rather than stored with a
                    // zero; an unparsable value, by contrast, is stored as 0 because TryParse
                    // writes 0 on failure.
                    if (node != null && node1 != null)
                    {
                        double.TryParse(node.InnerXml, out beamInfo.m_dfWeightPerMeter);
                        double.TryParse(node1.InnerXml, out beamInfo.m_dfPaintAreaPerMeter);
                        // Dictionary.Add throws ArgumentException if two profileSection nodes
                        // share a key, which aborts construction.
                        m_BeamInfo.Add(key, beamInfo);
                    }
                }
            }

            boltSets = tables.SelectNodes("boltSet");
            foreach (XmlNode boltSet in boltSets)
            {
                attr = BomUtils.FindAttributeByName(boltSet.Attributes, "key");
                if (attr != null)
                {
                    key = attr.InnerXml;
                    bool bExplodable=false;
                    XmlNode explodable=boltSet.SelectSingleNode("explodeAble");
                    if(explodable!=null)
                    {
                        // Only the exact text "1" turns explodability on; "true", " 1" or any
                        // other value leaves it false.
                        bExplodable=(explodable.InnerXml == "1");
                    }
                    XmlNodeList components = boltSet.SelectNodes("item");
                    BoltTableInfo TableInfoForBolt = new BoltTableInfo();
                    TableInfoForBolt.explodable = bExplodable;
                    foreach (XmlNode component in components)
                    {
                        XmlAttribute compAttr = BomUtils.FindAttributeByName(component.Attributes, "class");
                        if (compAttr != null)
                        {
                            BoltSetComponent boltSetComp = new BoltSetComponent();
                            boltSetComp.m_class = compAttr.Value;
                            XmlNode weigth = component.SelectSingleNode("weight");
                            if (weigth != null)
                            {
                                // On a parse failure TryParse sets the weight to 0, so a bad value
                                // adds nothing to the sums below.
                                double.TryParse(weigth.InnerXml, out boltSetComp.m_weight);
                            }
                            XmlNode denotation = component.SelectSingleNode("denotation");
                            if (denotation != null)
                            {
                                boltSetComp.m_denotation = denotation.InnerText;
                            }
                            // Classes are compared case-sensitively; a component such as "bolt" or
                            // "Pin" is still kept in m_components but adds to none of the three
                            // weight totals.
                            if (compAttr.Value == "Bolt")
                            {
                                TableInfoForBolt.m_dfBoltWeight += boltSetComp.m_weight;
                            }
                            else if (compAttr.Value == "Washer")
                            {
                                TableInfoForBolt.m_dfWasherWeight += boltSetComp.m_weight;
                            }
                            else if (compAttr.Value == "Nut")
                            {
                                TableInfoForBolt.m_dfNutWeight += boltSetComp.m_weight;
                            }

                            TableInfoForBolt.m_components.Add(boltSetComp);
                        }                    
                    }
            
                    XmlNodeList mappings = boltSet.SelectNodes("MappingItem");
                    foreach(XmlNode mpi in mappings)
                    {
                        // A mapping without a name attribute is still added, with an empty name.
                        MappingItem mapobj = new MappingItem();
                        XmlAttribute mapAttr = BomUtils.FindAttributeByName(mpi.Attributes, "name");
                        if (mapAttr != null)
                        {
                            mapobj.name = mapAttr.InnerXml;
                        }
                        XmlNodeList externalNames = mpi.SelectNodes("externalName");
                        foreach (XmlNode exname in externalNames)
                        {
                            String name = "";
                            int index = -1;
                            mapAttr = BomUtils.FindAttributeByName(exname.Attributes, "index");
                            if (mapAttr != null)
                            {
                                // A missing index leaves -1 and an unparsable one leaves 0; both
                                // fail the range check below, so that external name is ignored.
                                int.TryParse(mapAttr.InnerXml, out index);
                            }
                            mapAttr = BomUtils.FindAttributeByName(exname.Attributes, "name");
                            if (mapAttr != null)
                            {
                                name = mapAttr.InnerXml;
                            }
                            // Converts the 1-based index to a slot: index 2 goes to
                            // externalName[1], while index 0 or 5 is skipped. Repeated indices
                            // overwrite, so the last one wins.
                            if (0 < index && index < 5)
                                mapobj.externalName[index - 1] = name;
                        }
                        TableInfoForBolt.m_Mappings.Add(mapobj);
                    }

                    // As with profile sections, a duplicate boltSet key throws here.
                    m_BoltInfo.Add(key, TableInfoForBolt);
                }
            }
        }
        /// <summary>
        /// Returns null for an unknown key, because TryGetValue leaves the out value at its
        /// default.
        /// </summary>
        public BoltTableInfo getBoltTableInfo(String strKey)
        {
            BoltTableInfo bInfo;
            m_BoltInfo.TryGetValue(strKey, out bInfo);

            return bInfo;
        }
        /// <summary>
        /// Example: bolt 0.12, nut 0.03 and washer 0.01 give 0.16; an unknown key gives 0, which
        /// looks the same as a set whose weights are all zero.
        /// </summary>
        public double getBoltSetWeight(String strKey)
        {
            double dfResult = 0;
            BoltTableInfo bInfo;
            if (m_BoltInfo.TryGetValue(strKey, out bInfo))
            {
                dfResult = bInfo.m_dfBoltWeight + bInfo.m_dfNutWeight + bInfo.m_dfWasherWeight;
            }
            return dfResult;
        }

        /// <summary>
        /// Returns only the summed weight of Bolt-class components, without nuts and washers.
        /// </summary>
        public double getBoltWeight(String strKey)
        {
            double dfResult = 0;
            BoltTableInfo bInfo;
            if (m_BoltInfo.TryGetValue(strKey, out bInfo))
            {
                dfResult = bInfo.m_dfBoltWeight;
            }
            return dfResult;
        }
    }


    /// <summary>
    /// Group node for one main part in the logic tree; it relies on the child lists, totals and
    /// parent link declared on BomLogicGroup.
    /// </summary>
    class BomLogicGroupMp : BomLogicGroup
    {
        private String m_strBasePartName = "";
        private String m_id = "";
        private String m_num = "";
        private String m_assembly = "";
        private String m_strBasePart = "";
        private long m_quantity;
        private BomMainPart m_myItem;
        private BomLogicAttributeSet m_EvaluatedMappingAttrs;
        private String m_NCFile = "";

        public BomLogicGroupMp(LogicGroupType nType) : base(nType)
        {
            m_EvaluatedMappingAttrs = new BomLogicAttributeSet();
            m_strBasePart = "";
            m_strBasePartName = "";
            m_id = "";
            m_num = "";
            m_assembly = "";
        }

        public BomMainPart MainPart
        {
            set { this.m_myItem = value; }
            get { return m_myItem; }
        }

        /// <summary>
        /// Setting the quantity also updates the inherited m_mainAmount, so the two stay equal as
        /// long as changes go through this property.
        /// </summary>
        public long Quantity
        {
            set
            {
                this.m_quantity = value;
                this.m_mainAmount = value;
            }
            get { return m_quantity; }
        }

        public String Assembly
        {
            set { this.m_assembly = value; }
            get { return m_assembly; }
        }

        public String Num
        {
            set { this.m_num = value; }
            get { return m_num; }
        }

        public String BasePart
        {
            set { this.m_strBasePart = value; }
            get { return m_strBasePart; }
        }

        public String Id
        {
            set { this.m_id = value; }
            get { return m_id; }
        }

        public String NCFile
        {
            set { this.m_NCFile = value; }
            get { return m_NCFile; }
        }

        public String BasePartName
        {
            set { this.m_strBasePartName = value; }
            get { return m_strBasePartName; }
        }

        /*!
        Depth first search recursive global search of the entire Bom logic tree structure to write xml of group.
        Writes attributes via writeGroupAttributes function.
        \param *writer[out] xml writer.
        \param ParentInfo[in] parent information need to write attributes (like parent quantity).
        */
        public override void writeXml(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            // An empty group writes nothing at all, not even its own element, so its attributes
            // never reach the output.
            if (childGroups.Count == 0 && childItems.Count == 0)
            {
                return; // no need to add entry for this leaf group.
            }

            writer.WriteStartElement(m_strNameForXml); // Main part name
            writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
            // Items come before child groups; hidden items are skipped, and the element name
            // depends on whether the template is structured.
            for (int ind = 0; ind < childItems.Count; ind++)
            {
                BomLogicItem pItem = (BomLogicItem)childItems[ind];
                if (!(pItem.m_myItem.bHideFromOutput))
                {
                    if (BomModelExtractRepr.isTemplateStructured())
                        writer.WriteStartElement("SItem");
                    else
                        writer.WriteStartElement("item");
                    pItem.writeXml(ref writer, ref bomUnits, ref ParentInfo);
                    writer.WriteEndElement();
                }
            }
            for (int ind = 0; ind < childGroups.Count; ind++)
            {
                BomLogicGroup pGroup = (BomLogicGroup)childGroups[ind];
                // Child groups get the same ParentInfo unchanged and decide for themselves whether
                // to emit anything.
                pGroup.writeXml(ref writer, ref bomUnits, ref ParentInfo);
            }
            writer.WriteEndElement();
        }

        /// <summary>
        /// Builds the attribute set from the main part's own figures (number, weights, paint,
        /// amounts, prices), unlike writeGroupAttributes, which writes the group's totals and
        /// m_num. The flag picks astUnitOfDistanceM over astUnitOfDistance for the collision
        /// coordinates; writeDstv passes true and fillAttributes passes false.
        /// </summary>
        void addAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits, bool bUseDstvSpecialUnit)
        {
            attrSet.AddAttr("MName", m_strBasePartName);
            attrSet.AddAttr("MNote", "");
            attrSet.AddAttr("MAttachedParts", m_myItem.getAttachedPartsString());
            attrSet.AddAttr("MId", m_id);
            // MGroup joins id and assembly with no separator, e.g. "A" and "12" give "A12".
            attrSet.AddAttr("MGroup", m_id + m_assembly);
            attrSet.AddAttr("MNum", m_myItem.Num);
            attrSet.AddAttr("MQuantity", m_quantity);
            attrSet.AddAttr("MUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.UnitWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("MUnitPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.UnitPaint, bomUnits.TrimLastZeros));
            attrSet.AddAttr("MUnitAmount", m_myItem.UnitAmount);
            attrSet.AddAttr("MTotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.TotalWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("MTotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_myItem.TotalExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("MTotalPaint", bomUnits.astUnitOfArea.getDisplayString(m_myItem.TotalPaint, bomUnits.TrimLastZeros));
            attrSet.AddAttr("MTotalAmount", m_myItem.TotalAmount);
            attrSet.AddAttr("MUnitPrice", m_myItem.UnitPrice);
            attrSet.AddAttr("MTotalPrice", m_myItem.TotalPrice);
            if (bUseDstvSpecialUnit)
            {
                attrSet.AddAttr("MX", bomUnits.astUnitOfDistanceM.getDisplayString(m_myItem.xCollision, bomUnits.TrimLastZeros));
                attrSet.AddAttr("MY", bomUnits.astUnitOfDistanceM.getDisplayString(m_myItem.yCollision, bomUnits.TrimLastZeros));
                attrSet.AddAttr("MZ", bomUnits.astUnitOfDistanceM.getDisplayString(m_myItem.zCollision, bomUnits.TrimLastZeros));
            }
            else
            {
                attrSet.AddAttr("MX", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.xCollision, bomUnits.TrimLastZeros));
                attrSet.AddAttr("MY", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.yCollision, bomUnits.TrimLastZeros));
                attrSet.AddAttr("MZ", bomUnits.astUnitOfDistance.getDisplayString(m_myItem.zCollision, bomUnits.TrimLastZeros));
            }
            attrSet.AddAttr("MAssembly", m_myItem.AssemblyName);
        }

        /*!
        Fills the attribute set with the group's own attributes and completes empty tokens.
        \param *attrSet[out] attribute to fill.
        */
        public virtual void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            addAttributes(ref attrSet, ref bomUnits, false);
            // Runs after the group's own attributes are in place, so it fills only the tokens
            // still missing.
            BomDbAccess.FillEmptyTokens(ref attrSet, false);
        }

        /*!
        Modeler Extracted field is readed from modeled attributes, here. #MMod_.
        Modeler extracted Mappings are processed and stored in m_EvaluatedMappingAttrs.
        */
        public override void evaluateTokens(String[] mappingList, ref BomUnits bomUnits)
        {
            // With no mapping list nothing is evaluated here, and the recursion into children is
            // skipped as well.
            if (mappingList == null)
            {
                return;
            }
            BomLogicAttributeSet attrSet = new BomLogicAttributeSet();
            fillAttributes(ref attrSet, ref bomUnits);

            DSCROOTSCOMLib.GenericString pGenericString;
            // The generic string is built once from this group's attributes and reused to evaluate
            // every mapping.
            attrSet.FillTokens(out pGenericString);

            for (int ind = 0; ind < mappingList.Length; ind++)
            {
                int nCanEvaluateSuccess = 0;
                Object itemObject = null;
                // A mapping without a value is skipped and leaves no entry.
                String strValue = TemplateMapping.FindMappingValue(mappingList[ind], 0);
                if (strValue == null)
                {
                    continue;
                }

                DSCROOTSCOMLib.StringWrap wrapString = new DSCROOTSCOMLib.StringWrap();
                wrapString.text = strValue;
                try
                {
                    pGenericString.create(wrapString);
                    // The text is read back after create, which may have replaced the raw mapping
                    // value with the evaluated result.
                    itemObject = wrapString.text;
                    nCanEvaluateSuccess = 1;//if no exception thrown, result is successful.
                }
                catch (System.SystemException)
                {
                    // a temporary creating GenericString for MappingValue string
                    // if Set variable referenced in a non-existing template, exception thrown.
                }
                // A failed evaluation leaves the mapping out entirely rather than storing an empty
                // value.
                if (1 == nCanEvaluateSuccess)
                    m_EvaluatedMappingAttrs.AddAttr(mappingList[ind], itemObject);

            }
            // Children evaluate the same list against their own attributes.
            for (int ind = 0; ind < childItems.Count; ind++)
            {
                BomLogicItem pLogicItem = (BomLogicItem)childItems[ind];
                pLogicItem.evaluateTokens(mappingList, ref bomUnits);
            }

            for (int ind = 0; ind < childGroups.Count; ind++)
            {
                BomLogicGroup pLogicGroup = (BomLogicGroup)childGroups[ind];
                pLogicGroup.evaluateTokens(mappingList, ref bomUnits);
            }
        }

        /// <summary>
        /// Writes the group's own summary elements, then the parent's unit figures, then the
        /// evaluated mappings; it needs MainPart and the inherited parent to be set.
        /// </summary>
        public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            String strItems = "";
            int maxSize = childItems.Count;
            for (int ind = 0; ind < maxSize; ind++)
            {
                strItems += ((BomLogicItem)childItems[ind]).m_myItem.Num;
                if (ind < (maxSize - 1))
                    strItems += ",";
            }
            // Table-of-contents label of number, dash and base part name, e.g. "12" and "Column"
            // give "12-Column".
            String strTOC = m_num;
            strTOC += "-";
            strTOC += m_strBasePartName;
            writer.WriteElementString("MName", m_strBasePartName);
            writer.WriteElementString("MNote", "");
            writer.WriteElementString("MAttachedParts", m_myItem.getAttachedPartsString());
            writer.WriteElementString("MId", m_id);
            writer.WriteElementString("MGroup", m_id + m_assembly);
            writer.WriteElementString("MClass", m_strBasePartName);
            writer.WriteElementString("MTOC", strTOC);
            writer.WriteElementString("MNum", m_num);
            writer.WriteElementString("MQuantity", m_quantity.ToString());

            writer.WriteElementString("MUnitWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MUnitExactWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MUnitPaint", 
                bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint, bomUnits.TrimLastZeros));
           
            writer.WriteElementString("MUnitAmount", m_nUnitAmount.ToString());
            writer.WriteElementString("MTotalWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MTotalExactWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MTotalPaint", 
                bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint, bomUnits.TrimLastZeros));
            
            writer.WriteElementString("MTotalAmount", m_nTotalAmount.ToString());
            writer.WriteElementString("MUnitPrice", m_dfUnitPrice.ToString());
            writer.WriteElementString("MTotalPrice", m_dfTotalPrice.ToString());
            writer.WriteElementString("MX", 
                bomUnits.astUnitOfDistance.getDisplayString(m_myItem.xCollision, bomUnits.TrimLastZeros));
            writer.WriteElementString("MY", 
                bomUnits.astUnitOfDistance.getDisplayString(m_myItem.yCollision, bomUnits.TrimLastZeros));
            writer.WriteElementString("MZ", 
                bomUnits.astUnitOfDistance.getDisplayString(m_myItem.zCollision, bomUnits.TrimLastZeros));
            writer.WriteElementString("MAssembly", m_assembly);
            // The MA elements take the parent group's unit figures rather than this group's.
            writer.WriteElementString("MAWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(parent.m_dfUnitWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MAExactWeight", 
                bomUnits.astUnitOfWeight.getDisplayString(parent.m_dfUnitExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("MAPaint", 
                bomUnits.astUnitOfArea.getDisplayString(parent.m_dfUnitPaint, bomUnits.TrimLastZeros));
            
            writer.WriteElementString("MAAmount", parent.m_nUnitAmount.ToString());
            writer.WriteElementString("MAPrice", 
                bomUnits.astUnitOfWeight.getDisplayString(parent.m_dfUnitPrice, bomUnits.TrimLastZeros));

            String strKey;
            foreach (KeyValuePair<String, Object> currObj in m_EvaluatedMappingAttrs.getDictionary())
            {
                strKey = currObj.Key;
                // '#' cannot appear in an XML element name, so it is replaced: "#MMod_Len" becomes
                // "XXXMMod_Len".
                strKey = strKey.Replace("#", "XXX");

                // Values are written with ToString; they are the evaluated strings stored by
                // evaluateTokens.
                writer.WriteElementString(strKey, currObj.Value.ToString());
            }
        }

        /*!
        Depth first search recursive global search of the entire Bom logic tree structure to write to Dstv file.
        \param writer[out] dstv output text.
        \param parentAttrs[in] attrs read from parent.
        \param *bomUnits[in] bomUnits.
        \param *_dstvTemplate[in] dstvTemplate.
        */
        public override void writeDstv(ref String writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
        {
            // A group counts as immaterial when it is the unconnected-parts group numbered "60000"
            // or when its main part carries the immaterial flag.
            bool bIsImmaterial = ((this.BasePartName == "Unconnected parts") && this.Num == "60000") || MainPart.IsImmaterial;
            // Only the "60000" group is renamed, and the rename stays on the object, so later
            // reads of BasePartName return the template's Z part name.
            if (bIsImmaterial && this.Num == "60000")
                this.BasePartName = _dstvTemplate.ZPart;
            // Built on parentAttrs with this group's attributes added, so child items see both;
            // addAttributes runs after the rename, so MName carries the new name.
            BomLogicAttributeSet attrSet = new BomLogicAttributeSet(parentAttrs);
            addAttributes(ref attrSet, ref bomUnits, true);

            if (bIsImmaterial)
            {
                // write Z part
                DSCROOTSCOMLib.GenericString pGenericString;
                attrSet.FillTokens(out pGenericString);
                // A Z record is a newline, then "Z", then each Z header tag's evaluated value
                // preceded by the template separator.
                writer += "\n" + "Z";
                DstvTag[] ZHeaderTagList = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagZ_Header);
                for (int j = 0; j < ZHeaderTagList.Length; j++)
                {
                    String strE = attrSet.EvaluateDstvTagItem(ref pGenericString, ref ZHeaderTagList[j], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + strE;
                }
            }

            // first find Main Item
            BomDstvGlobalItemTracker.resetOrder();
            // Order numbers are reset just before this loop, so the main part gets the first
            // number and the other items follow in child order.
            for (int ind = 0; ind < childItems.Count; ind++)
            {
                BomLogicItem pLogicItem = (BomLogicItem)childItems[ind];
                if (pLogicItem.m_myItem.IsMainPart && !pLogicItem.m_myItem.bHideFromOutput
                            && _dstvTemplate.IsInRange(pLogicItem.m_myItem.Num))
                {
                    pLogicItem.m_nDstvItemOrder = BomDstvGlobalItemTracker.getNextOrder();
                    pLogicItem.writeDstv(ref writer, attrSet, ref bomUnits, ref _dstvTemplate);
                    // The break writes at most one main part; because the loop below excludes main
                    // parts, any further main part in this group is not written.
                    break;
                }
            }

            //write the other parts
            for (int ind = 0; ind < childItems.Count; ind++)
            {
                BomLogicItem pLogicItem = (BomLogicItem)childItems[ind];
                // Every visible, in-range item that is not a main part follows, each getting the
                // next order number.
                if (!(pLogicItem.m_myItem.IsMainPart) && !pLogicItem.m_myItem.bHideFromOutput
                               && _dstvTemplate.IsInRange(pLogicItem.m_myItem.Num))
                {
                    pLogicItem.m_nDstvItemOrder = BomDstvGlobalItemTracker.getNextOrder();
                    pLogicItem.writeDstv(ref writer, attrSet, ref bomUnits, ref _dstvTemplate);
                }
            }
        }
    }
}
