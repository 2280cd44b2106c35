/*
 * Turns a bolt-pattern XML node into a bill-of-materials item, and can split that item into one
 * item per bolt-set component. The XML constructor reads attributes and child elements, then looks
 * up the unit weight in the shared bolt table BomModelExtractRepr.m_Table under BoltTableKey.
 * isExplodable, getAllFromBoltSet and makeMappingReplacements use the same key for their table
 * lookups. Template switches in BomModelExtractRepr decide which externals and connection IDs are
 * filled: the DSTV template, the template tag, exploded bolts and mapped bolts. WriteXml emits the
 * item's values and adds its numbers to the parent summary. setAllSiteConnMPs turns the connected
 * part IDs into sorted main-part numbers.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Collections;

namespace TorviTo
{
    // BomBoltItem is created for 'boltPattern' and 'boltPatternOnSite' XML node,
    // and is made of any bolt components.
    public class BomBoltItem : BomItem
    {
        public double Diameter = 0.0;		
        /// <summary>
        /// Half of Diameter, set in the XML constructor right after Diameter is parsed; a pattern
        /// without a diameter element gets 0 for both.
        /// </summary>
        public double Radius = 0.0;		
        public double BoltLength = 0.0;
        public double FitLength = 0.0;
        /// <summary>
        /// True for a 'boltPattern' node and false for 'boltPatternOnSite'; setAllSiteConnMPs
        /// leaves AllSiteConnMPs empty for shop bolts.
        /// </summary>
        public bool ShopBolt;
        private double FitLengthIncrement = 0.0;
        private double HoleTolerance = 0.0;
        private long MountLocation = 0;
        public string SetName = "";
        public string Standard = "";
        public string NameBolt = "";
        /// <summary>
        /// Read from the 'setkey' attribute; it is the key for every bolt table lookup here,
        /// covering weight, explodability, components and mappings.
        /// </summary>
        public string BoltTableKey = "";
        private string SetKey = "";
        private string StandardKey = "";
        public string FirstConnObjId = ""; // A-50713 tag("firstConnObjIds"). collection MainPart two objects for bolt - first connection and current ConnObjId. 
        public string AllConnObjIds = ""; // E-0049578 List of IDs of 'Part' XML nodes - all possible objects, are connected by this bolt pattern. 
        /// <summary>
        /// Main-part numbers separated by comma and space, built by setAllSiteConnMPs and written
        /// as IMNumConnOnSite; empty until that method runs.
        /// </summary>
        public string AllSiteConnMPs = "";
        /// <summary>
        /// Stays kBolt unless the 'setBoltsType' attribute parses as an integer.
        /// </summary>
        private eBoltType SetBoltsType = eBoltType.kBolt;
        /// <summary>
        /// Prompt text cached in a static field shared by all instances, filled on first use by
        /// getFalseDenotation.
        /// </summary>
        private static string m_sFalseDenotation = null;
        public bool isTieBolt { get { return (SetBoltsType == eBoltType.kTieBolt); } }
        /// <summary>
        /// IDs of 'equalPart' child nodes, filled only under the 'UseAllConnObjIds' template tag;
        /// null after the default constructor.
        /// </summary>
        public ArrayList m_strEqualPartIds = null;
        /// <summary>
        /// Inner text of each equalPart's first 'AllConnObjIds' child, in node order. An equalPart
        /// lacking either an id or that child adds to one list only, so indexes in the two lists
        /// line up only when every equalPart has both.
        /// </summary>
        public ArrayList m_strEqualPartAllConnObsIds = null;

        /// <summary>
        /// Leaves both equal-part lists null, while the copy constructor calls Clone on its
        /// source's lists.
        /// </summary>
        public BomBoltItem() { m_nType = eSteelObjects.kBoltPattern; }
        /// <summary>
        /// Absent attributes or elements leave the field defaults, and only the first child element
        /// of each name is read. mainPartQuantity is kept in m_mainPartQuantity.
        /// </summary>
        public BomBoltItem( XmlNode XmlSrc, long mainPartQuantity ) // A-47415, set quantity of bolt pattern
        {
            m_nType = eSteelObjects.kBoltPattern;
            ShopBolt = true;
            m_strEqualPartIds = new ArrayList();
            m_strEqualPartAllConnObsIds = new ArrayList();

            // Any other node name keeps the shop-bolt settings made above.
            if (XmlSrc.Name == "boltPatternOnSite") 
            { 
                m_nType = eSteelObjects.kBoltPatternOnSite;
                ShopBolt = false; 
            }

            m_mainPartQuantity = mainPartQuantity;

            XmlAttribute attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "id");
            if (attr != null)
            { 
                Id = attr.Value; 
                // The id also seeds UpdReqUsedIds, which WriteXml writes out.
                UpdReqUsedIds = attr.Value;
            }

            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "name");
            if (attr != null) { Name = attr.Value; }

            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "nameBolt");
            if (attr != null) { NameBolt = attr.InnerXml; }

            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "class");
            if (attr != null) { ItemClass = attr.Value; }

            // The 'set' child supplies SetKey and SetName; the 'setkey' attribute read below is a
            // separate value and becomes BoltTableKey.
            XmlNodeList list = XmlSrc.SelectNodes("set");
            if (list.Count > 0)
            {
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "key");
                if (attr != null) { SetKey = attr.Value; }
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "name");
                if (attr != null) { SetName = attr.Value; }
            }

            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "setkey");
            if (attr != null) { BoltTableKey = attr.Value; }

            list = XmlSrc.SelectNodes("standard");
            if (list.Count > 0)
            {
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "key");
                if (attr != null) { StandardKey = attr.Value; }
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "name");
                if (attr != null) { Standard = attr.Value; }
            }

            list = XmlSrc.SelectNodes("material");
            if (list.Count > 0)
            {
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "key");
                if (attr != null) { MaterialKey = attr.Value; }
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "name");
                if (attr != null) { MaterialName = attr.Value; }
            }

            list = XmlSrc.SelectNodes("coating");
            if (list.Count > 0)
            {
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "key");
                if (attr != null) { CoatingKey = attr.Value; }
                attr = BomUtils.FindAttributeByName(list.Item(0).Attributes, "name");
                if (attr != null) { CoatingName = attr.Value; }
            }

            list = XmlSrc.SelectNodes("annotation");
            if (list.Count > 0) { Annotation = list.Item(0).InnerXml; }

            list = XmlSrc.SelectNodes("diameter");
            // A failed parse sets Diameter to 0; for a diameter of '20', Radius becomes 10.
            if (list.Count > 0) { double.TryParse(list.Item(0).InnerXml, out Diameter); }
            Radius = Diameter / 2.0;

            list = XmlSrc.SelectNodes("boltLength");
            if (list.Count > 0) { double.TryParse(list.Item(0).InnerXml, out BoltLength); }

            list = XmlSrc.SelectNodes("fitLength");
            if (list.Count > 0) { double.TryParse(list.Item(0).InnerXml, out FitLength); }

            list = XmlSrc.SelectNodes("fitLengthIncrement");
            if (list.Count > 0) { double.TryParse(list.Item(0).InnerXml, out FitLengthIncrement); }

            list = XmlSrc.SelectNodes("holeTolerance");
            if (list.Count > 0) { double.TryParse(list.Item(0).InnerXml, out HoleTolerance); }

            list = XmlSrc.SelectNodes("mountLocation");
            if (list.Count > 0) { long.TryParse(list.Item(0).InnerXml, out MountLocation); }

            list = XmlSrc.SelectNodes("numBolts");
            // numBolts becomes Quantity; an unparsable value sets it to 0.
            if (list.Count > 0) { long.TryParse(list.Item(0).InnerXml, out Quantity); }

            // Without an explicitQuantity element, ExplicitQuantity copies Quantity, so this step
            // must come after numBolts is read.
            list = XmlSrc.SelectNodes("explicitQuantity");
            if (list.Count > 0) { long.TryParse(list.Item(0).InnerXml, out ExplicitQuantity); }
            else { ExplicitQuantity = Quantity; }

            list = XmlSrc.SelectNodes("externalName");
            if (list.Count > 0)
            {
                // At most four names are taken, one per External slot. Six externalName nodes fill
                // External[0] to [3] and the rest are ignored; two nodes fill External[0] and [1]
                // and leave the other slots as they were.
                int nMaxExtNames = 4;
                if (list.Count < nMaxExtNames )
                { nMaxExtNames = list.Count; }

                for (int ii = 0; ii < nMaxExtNames; ii++)
                {
                    attr = BomUtils.FindAttributeByName(list.Item(ii).Attributes, "name");
                    string extName = "";
                    if (attr != null) { extName = attr.Value; }
                    External[ii] = extName;
                }
            }
            else if (BomModelExtractRepr.IsDstvTemplate())
            {
                // With a DSTV template and no externalName nodes, the first external falls back to
                // DStV, or to the Name read above when DStV is empty.
                if (!string.IsNullOrEmpty(DStV)) 
                {
                    External[0] = DStV;
                }
                else 
                {
                    External[0] = Name; 
                }
            }

            bHideFromOutput = false;
            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "displayRestriction");
            if (attr != null)
            {
                // Only the exact value '1' hides the item; any other value, or no attribute, keeps
                // it visible.
                bHideFromOutput = (attr.Value == "1");
            }

            attr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "setBoltsType");
            if (attr != null)
            {
                int tempType = 1;
                // A non-numeric value leaves SetBoltsType at kBolt.
                if (int.TryParse(attr.Value, out tempType))
                {
                    SetBoltsType = (eBoltType)tempType;
                }
            }

            // get firstConnObjId for this connection (joint)
            list = XmlSrc.SelectNodes("firstConnObjId");
            if (list.Count > 0) { FirstConnObjId = list.Item(0).InnerXml; }

            // AllConnObjIds and the equal-part lists are read only under this template tag;
            // otherwise AllConnObjIds stays empty, and setAllSiteConnMPs returns early for it.
            if (BomModelExtractRepr.m_strTemplateTag == "UseAllConnObjIds")
            {
                list = XmlSrc.SelectNodes("AllConnObjIds");
                if (list.Count > 0) { AllConnObjIds = list.Item(0).InnerXml; }

                // get allConnObjIds and ids for all joints  
                XmlNodeList equalPartNode = null;
                list = XmlSrc.SelectNodes("equalPart");
                if (list.Count > 0)
                {
                    for (int n = 0; n < list.Count; n++)
                    {   
                        attr = BomUtils.FindAttributeByName(list[n].Attributes, "id");

                        if (attr != null) 
                        { m_strEqualPartIds.Add(attr.Value); }

                        equalPartNode = list[n].SelectNodes("AllConnObjIds");
                        
                        if (equalPartNode.Count > 0) 
                        { m_strEqualPartAllConnObsIds.Add(equalPartNode.Item(0).InnerXml); }
                    }
                }
            }

            // Total weight is Quantity times the table weight: 8 bolts with a set weight of 0.25
            // give a TotalWeight of 2.0, which is copied to GlobalWeight and to the exact-weight
            // fields.
            UnitWeight = BomModelExtractRepr.m_Table.getBoltSetWeight(BoltTableKey); // For weight we need bolt table
            TotalWeight = Quantity * UnitWeight;
            GlobalWeight = TotalWeight;

            UnitExactWeight = UnitWeight;
            TotalExactWeight = TotalWeight;
            GlobalExactWeight = GlobalWeight;
        }
        /// <summary>
        /// Copies the bolt fields after base(src) has run; AllSiteConnMPs is not copied and starts
        /// empty. The source's equal-part lists must be non-null, because Clone is called on them
        /// to give this copy its own lists.
        /// </summary>
        public BomBoltItem( BomBoltItem src ) : base( src )
        {
            SetName = src.SetName;
            Standard = src.Standard;
            NameBolt = src.NameBolt;
            Diameter = src.Diameter;
            Radius = src.Radius;
            BoltLength = src.BoltLength;
            FitLength = src.FitLength;
            ShopBolt = src.ShopBolt;
            BoltTableKey = src.BoltTableKey;
            SetKey = src.SetKey;
            StandardKey = src.StandardKey;
            FirstConnObjId = src.FirstConnObjId;
            AllConnObjIds = src.AllConnObjIds;
            FitLengthIncrement = src.FitLengthIncrement;
            HoleTolerance = src.HoleTolerance;
            MountLocation = src.MountLocation;
            SetBoltsType = src.SetBoltsType;
            m_strEqualPartIds = new ArrayList(); 
            m_strEqualPartIds = (ArrayList)src.m_strEqualPartIds.Clone();
            m_strEqualPartAllConnObsIds = new ArrayList(); 
            m_strEqualPartAllConnObsIds = (ArrayList)src.m_strEqualPartAllConnObsIds.Clone();
        }

        public bool isExplodable()
        {
            // Reads the explodable flag of this pattern's bolt table entry; a key with no entry
            // counts as not explodable.
            BoltTableInfo boltTableInfo = BomModelExtractRepr.m_Table.getBoltTableInfo(BoltTableKey);
            if(null == boltTableInfo)
                return false;
            return boltTableInfo.explodable;
        }

        /// <summary>
        /// Returns one item per component of the bolt set under BoltTableKey, in table order, or an
        /// empty array when the key has no entry. Each item is a member-wise copy of this pattern
        /// with its own denotation, unit weight and type, and with Quantity unchanged. For Quantity
        /// 8 and a nut weighing 0.05, the nut's TotalWeight is 0.4.
        /// </summary>
        public BomBoltItem[] getAllFromBoltSet()
        {
            BomBoltItem[] a_bolts = new BomBoltItem[0];

            BoltTableInfo boltTableInfo = BomModelExtractRepr.m_Table.getBoltTableInfo(BoltTableKey);
            if (null != boltTableInfo)
            {
                int nComponentsCount = boltTableInfo.m_components.Count;
                a_bolts = new BomBoltItem[nComponentsCount];

                for (int ii = 0; ii < nComponentsCount; ii++)
                {
                    BoltSetComponent curSetComponent = (BoltSetComponent)boltTableInfo.m_components[ii];
                    // MemberwiseClone copies references, so the equal-part lists stay shared with
                    // this pattern.
                    BomBoltItem bolt = (BomBoltItem)this.MemberwiseClone();
                    // The denotation replaces Name unless the set is explodable and the denotation
                    // equals the cached text from getFalseDenotation; Denotation itself is set in
                    // every case.
                    if(!bolt.isExplodable() || (curSetComponent.m_denotation !=getFalseDenotation()))
                        bolt.Name = curSetComponent.m_denotation;
                    bolt.Denotation = curSetComponent.m_denotation;
                    bolt.UnitWeight = curSetComponent.m_weight;
                    bolt.TotalWeight = bolt.Quantity * bolt.UnitWeight;
                    bolt.GlobalWeight = bolt.TotalWeight;
                    // The clone shares this pattern's External array, so a new array is needed;
                    // without it, one component's external edits would reach the pattern and every
                    // other component.
                    bolt.External = new string[4]; // initialize...
                    bolt.External[0] = External[0];
                    bolt.External[1] = External[1];
                    bolt.External[2] = External[2];
                    bolt.External[3] = External[3];

                    // Nuts and washers get BoltLength -1 and null standard data. A component of
                    // any other class keeps the pattern's type, kBoltPattern or
                    // kBoltPatternOnSite, and its cloned values.
                    if (curSetComponent.m_class == "Bolt")
                    {
                        bolt.m_nType = eSteelObjects.kBolt;
                        bolt.BoltLength = this.BoltLength;
                        bolt.StandardKey = this.StandardKey;
                        bolt.Standard = this.Standard;
                    }
                    else if (curSetComponent.m_class == "Nut")
                    {
                        bolt.m_nType = eSteelObjects.kNut;
                        bolt.BoltLength = -1.0;
                        bolt.StandardKey = null;
                        bolt.Standard = null;
                    }
                    else if (curSetComponent.m_class == "Washer")
                    {
                        bolt.m_nType = eSteelObjects.kWasher;
                        bolt.BoltLength = -1.0;
                        bolt.StandardKey = null;
                        bolt.Standard = null;
                    }

                    // Outside the DSTV template, the first external is the component's denotation.
                    if (!BomModelExtractRepr.IsDstvTemplate())
                    {
                        bolt.External[0] = curSetComponent.m_denotation;
                    }
                    // In the DSTV template the externals copied from the pattern stay unless the
                    // set is explodable. Then exploded bolts reset them to the denotation and
                    // three blanks, and mapping, applied afterwards, overrides both.
                    if (BomModelExtractRepr.IsDstvTemplate() && bolt.isExplodable())
                    {
                        //explodable bolt set
                        if (BomModelExtractRepr.ExplodedBoltsPresent())
                        {
                            bolt.External[0] = curSetComponent.m_denotation;
                            bolt.External[1] = "";
                            bolt.External[2] = "";
                            bolt.External[3] = "";
                        }
                        //mapped bolt set
                        if (BomModelExtractRepr.MappingBoltsPresent())
                        {
                            // The component index ii doubles as the mapping index.
                            makeMappingReplacements(bolt, ii);
                        }

                    }
                    a_bolts[ii] = bolt;
                }
            }
            return a_bolts;
        }

        /// <summary>
        /// Records quantity, weight and paint values in a local summary, which is merged into
        /// ParentInfo at the end.
        /// </summary>
        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
        {
            LogicSummaryInfo iInfo = new LogicSummaryInfo();

            writer.WriteElementString("IName", Name);
            writer.WriteElementString("IClass", ItemClass);
            writer.WriteElementString("ISet", SetName);
            writer.WriteElementString("IStandard", Standard);
            writer.WriteElementString("IScrewName", NameBolt);
            writer.WriteElementString("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(Diameter, bomUnits.TrimLastZeros));
            writer.WriteElementString("ILength", bomUnits.astUnitOfDistance.getDisplayString(BoltLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(Radius, bomUnits.TrimLastZeros));

            // For unstructured output, the Quantity field itself is multiplied by the main-part
            // quantity: 8 bolts on a main part used 3 times write 24 and the field keeps 24, so a
            // further unstructured call multiplies it again. Weights are written as stored and are
            // not rescaled here.
            if (!isStructured) { Quantity *= GetMainpartQuantity(); }
            // Records whether Quantity now includes the main-part multiplier.
            m_bQuantityIsUsedAsSPQuantInModel = (!isStructured);

            writer.WriteElementString("IQuantity", Quantity.ToString());
            iInfo.AddChildValue("IQuantity", Quantity);

            // IWeight and IUnitWeight both carry UnitWeight.
            writer.WriteElementString("IWeight", bomUnits.astUnitOfWeight.getDisplayString(UnitWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IWeight", UnitWeight);

            writer.WriteElementString("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(TotalWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("ITotalWeight", TotalWeight);

            writer.WriteElementString("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(TotalExactWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("ITotalExactWeight", TotalExactWeight);

            writer.WriteElementString("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(UnitWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IUnitWeight", UnitWeight);

            writer.WriteElementString("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(UnitExactWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IUnitExactWeight", UnitExactWeight);

            writer.WriteElementString("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(GlobalWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IGlobalWeight", GlobalWeight);

            writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(GlobalExactWeight, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IGlobalExactWeight", GlobalExactWeight);

            writer.WriteElementString("IGlobalPaint", bomUnits.astUnitOfArea.getDisplayString(GlobalPaint, bomUnits.TrimLastZeros));
            iInfo.AddChildValue("IGlobalPaint", GlobalPaint);

            writer.WriteElementString("IGlobalQuantity", GlobalQuantity.ToString());
            iInfo.AddChildValue("IGlobalQuantity", GlobalQuantity);

            writer.WriteElementString("UpdReqUsedIds", UpdReqUsedIds);

            writer.WriteElementString("IMNumConnOnSite", AllSiteConnMPs);

            // Template-specific elements follow the common ones and come before the summary merge.
            writeXml_TemplateSpecificData(ref writer, ref bomUnits);

            ParentInfo.AddValuesFrom(iInfo);
        }
        /// <summary>
        /// Two patterns match when set, standard, bolt name, diameter, radius, length, shop flag,
        /// keys, mount location and connected-object IDs are equal. Name, quantities, weights, fit
        /// values, hole tolerance, FirstConnObjId and externals are not compared. Doubles are
        /// compared exactly, so 20.0 and 20.000001 differ.
        /// </summary>
        public bool isEqualTo(BomBoltItem bolt)
        {
            bool bRet = true;
            if (SetName != bolt.SetName ||
                Standard != bolt.Standard ||
                NameBolt != bolt.NameBolt ||
                Diameter != bolt.Diameter ||
                Radius != bolt.Radius ||
                BoltLength != bolt.BoltLength ||
                ShopBolt != bolt.ShopBolt ||
                BoltTableKey != bolt.BoltTableKey ||
                SetKey != bolt.SetKey ||
                StandardKey != bolt.StandardKey ||
                MountLocation != bolt.MountLocation ||
                AllConnObjIds != bolt.AllConnObjIds)
                //externals should be considered by dstvTemplate as they may differ 
            {
                bRet = false;
            }
            return bRet;
        }
        /// <summary>
        /// Takes the mapping at the component's index and replaces Name and all four externals.
        /// When the table has no entry, or fewer mappings than components, the bolt keeps its name
        /// and externals.
        /// </summary>
        private void makeMappingReplacements(BomBoltItem bolt, int nMappingIdx)
        {
            BoltTableInfo boltTableInfo = BomModelExtractRepr.m_Table.getBoltTableInfo(bolt.BoltTableKey);
            if (null != boltTableInfo && boltTableInfo.m_Mappings.Count > nMappingIdx)
            {
                MappingItem mapping = (MappingItem)boltTableInfo.m_Mappings[nMappingIdx];
                bolt.Name = mapping.name;
                for (int i = 0; i < 4; ++i)
                { 
                    bolt.External[i] = mapping.externalName[i]; 
                }
            }
        }

        /// <summary>
        /// The prompt is fetched once and cached in the static field for every instance; an empty
        /// result is fetched again on the next call.
        /// </summary>
        private string getFalseDenotation()
        {
            if (string.IsNullOrEmpty(m_sFalseDenotation))
            {
                m_sFalseDenotation = BomDbAccess.getUPSPrompt(10235);
            }
            return m_sFalseDenotation;
        }

        //E-049136.2 method for getting list of field numbers (Mark Number) separated by comma and space (", ")    
        public void setAllSiteConnMPs()
        {
            // Reset first, so shop bolts and patterns with no connected IDs end with an empty
            // string.
            AllSiteConnMPs = "";
            if (ShopBolt || AllConnObjIds == "") { return; } // bolt has no field holes
          
            ArrayList ar = new ArrayList();

            // Each comma-separated ID maps to the first main part whose Id, with any '#Split'
            // suffix removed, equals it, or whose equal-part IDs contain it. Unmatched IDs are
            // skipped, and two IDs on one main part add its number twice. Entries are compared as
            // split, without trimming.
            string[] strArr = AllConnObjIds.Split(',');       
            for( int ii=0; ii<strArr.Length; ii++ )
            {  
                for( int jj=0; jj<BomModelExtractRepr.MainParts.Length; jj++ )
                {
                    string id = BomModelExtractRepr.MainParts[jj].Id;
                    // The suffix is cut only when it starts after the first character, so
                    // '77#Split2' becomes '77'.
                    if( id != null && id.IndexOf("#Split") > 0 )
                    {
                        id = id.Substring(0, id.IndexOf("#Split"));
                    }
                    
                    // find MainPArt with this "AllConnObjIds" node
                    if (strArr[ii] == id || BomModelExtractRepr.MainParts[jj].m_strEqualPartIDs.Contains(strArr[ii]) )
                    {  
                        ar.Add(BomModelExtractRepr.MainParts[jj].Num);  
                        break;
                    }
                }
            }
            
            // The numbers are sorted and joined with ', ': IDs that match main parts numbered 4
            // and 2 give '2, 4'.
            ar.Sort();
            for (int ii = 0; ii < ar.Count; ii++ )
            {
                AllSiteConnMPs += ar[ii]; 
                if( ii+1 != ar.Count ) {AllSiteConnMPs += ", " ;}
            }
        }
    }


}
