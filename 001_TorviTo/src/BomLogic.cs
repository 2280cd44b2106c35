using System;
using System.Xml;
using System.Collections.Generic;   // List and Dictionary

namespace TorviTo
{
    /// <summary>
    /// Process-wide cache from beam name to a one-character profile class. Entries are never
    /// removed, and the first class stored for a name wins.
    /// </summary>
    internal class ProfileTypeClass
    {
        // Never change this, because it is used in the global DSTV export templates
        // this string cannot appear within a SecIntName as the first times 
        // for example: /dstv/ torsional tube/R 152.4.00.24.03 wall 11
        private const string SEPARATOR = "#@§@#";

        // empty class
        private ProfileTypeClass()
        { }

        public static void add(string _beamName, string sectionInternalName)
        {
            string sClass;
            string sSecIntName;
            // Nothing is stored when the name is already cached, when the separator is missing, or
            // when the lookup does not return exactly one character.
            if (!m_ProfTypeClassDictionary.ContainsKey(_beamName) && splitSectionInternalName(sectionInternalName, out sClass, out sSecIntName))
            {
                string temp = BomDbAccess.getProfileTypeClass(sSecIntName);
                if (temp.Length == 1)
                    m_ProfTypeClassDictionary.Add(_beamName, temp[0]);
            }
        }

        /// <summary>
        /// Adds the class directly, without a lookup. An existing entry for the beam is not
        /// overwritten.
        /// </summary>
        public static void add(string _beamName, char _Cls)
        {
            if (!m_ProfTypeClassDictionary.ContainsKey(_beamName))
            {
                m_ProfTypeClassDictionary.Add(_beamName, _Cls);
            }
        }

        /// <summary>
        /// Returns the class of the beam with the specified beam name
        /// </summary>
        /// <param name="_beamName"></param>
        /// <returns></returns>
        public static string getClass(string _beamName)
        {
            // Returns an empty string for beams that were never added.
            string rv = "";
            char cls;
            if (m_ProfTypeClassDictionary.ContainsKey(_beamName) && m_ProfTypeClassDictionary.TryGetValue(_beamName, out cls))
                rv = cls.ToString();
            return rv;
        }

        public static bool splitSectionInternalName(string sectionInternalName, out string secIntClass, out string secIntName)
        {
            secIntClass = "";
            secIntName = "";
            // Splits at the first occurrence of the separator. For example, "A#@§@#B" gives class
            // "A" and name "B". Without the separator, both outputs are empty and the method
            // returns false.
            int nIndex = sectionInternalName.IndexOf(SEPARATOR);
            if (nIndex > -1)    // found the seperator
            {
                secIntClass = sectionInternalName.Substring(0, nIndex);
                secIntName = sectionInternalName.Substring(nIndex + SEPARATOR.Length);
                return true;
            }
            return false;
        }

        private static Dictionary<string, char> m_ProfTypeClassDictionary = new Dictionary<string, char>();
    };

    /// <summary>
    /// provides summary calculation info for a group
    /// </summary>
    public class LogicSummaryInfo
    {
        /// <summary>
        /// Quantity
        /// </summary>
        public long Quantity;  //Quantity

        /// <summary>
        /// exploded quantity
        /// </summary>
        public long XQuantity; //ExplodedQuantity

        /// <summary>
        /// Quantity of the main part as it is in the model
        /// </summary>
        public long ExplicitQuantity;  //Quantity from model (may be different from quantity)

        /// <summary>
        /// Weight property also exist in beam
        /// </summary>
        public double Weight; //Weight

        /// <summary>
        /// Total weight
        /// </summary>
        public double TotalWeight; //Total Weight

        /// <summary>
        /// Total exact weight
        /// </summary>
        public double TotalExactWeight; //Total Exact Weight

        /// <summary>
        /// total Paint
        /// </summary>
        public double TotalPaint; //Total Paint

        /// <summary>
        /// unit weight
        /// </summary>
        public double UnitWeight; //Unit Weight

        /// <summary>
        /// unit exact weight
        /// </summary>
        public double UnitExactWeight; //Unit Exact Weight

        /// <summary>
        /// unit paint
        /// </summary>
        public double UnitPaint;    //Unit Paint

        /// <summary>
        /// global weight
        /// </summary>
        public double GlobalWeight; //Global Weight

        /// <summary>
        /// global excat weight
        /// </summary>
        public double GlobalExactWeight; //Global Exact Weight

        /// <summary>
        /// global paint
        /// </summary>
        public double GlobalPaint; //Global Paint

        /// <summary>
        /// global quantity
        /// </summary>
        public double GlobalQuantity; //Global Quantity

        /// <summary>
        /// Price
        /// </summary>
        public double Price; //Price

        /// <summary>
        /// total price
        /// </summary>
        public double TotalPrice; //Total Price

        /// <summary>
        /// global price
        /// </summary>
        public double GlobalPrice; //Global Price

        /// <summary>
        /// Constructor
        /// </summary>
        public LogicSummaryInfo()
        {
            Quantity = 0;
            XQuantity = 0;
            ExplicitQuantity = 0;
            Weight = 0;
            TotalWeight = 0;
            TotalExactWeight = 0;
            TotalPaint = 0;    //Total Paint
            UnitWeight = 0;
            UnitExactWeight = 0;
            UnitPaint = 0;     //Unit Paint
            GlobalWeight = 0;
            GlobalExactWeight = 0;
            GlobalPaint = 0;   //Global Paint
            GlobalQuantity = 0;
            Price = 0;         //Price
            TotalPrice = 0;    //Total Price
            GlobalPrice = 0;   //Global Price
        }

        /// <summary>
        /// adds the values from a logic summary info to this summary info
        /// </summary>
        /// <param name="lsInfo"></param>
        public void AddValuesFrom(LogicSummaryInfo lsInfo)
        {
            Quantity += lsInfo.Quantity;  //Quantity
            XQuantity += lsInfo.XQuantity; //ExplodedQuantity
            ExplicitQuantity += lsInfo.ExplicitQuantity;  //Quantity from model (may be different from quantity)

            Weight += lsInfo.Weight; //Weight
            TotalWeight += lsInfo.TotalWeight; //Total Weight
            TotalExactWeight += lsInfo.TotalExactWeight; //Total Exact Weight
            TotalPaint += lsInfo.TotalPaint; //Total Paint
            UnitWeight += lsInfo.UnitWeight; //Unit Weight
            UnitExactWeight += lsInfo.UnitExactWeight; //Unit Exact Weight
            UnitPaint += lsInfo.UnitPaint;     //Unit Paint
            GlobalWeight += lsInfo.GlobalWeight; //Global Weight
            GlobalExactWeight += lsInfo.GlobalExactWeight; //Global Exact Weight
            GlobalPaint += lsInfo.GlobalPaint; //Global Paint
            GlobalQuantity += lsInfo.GlobalQuantity; //Global Quantity
            Price += lsInfo.Price;         //Price
            TotalPrice += lsInfo.TotalPrice;    //Total Price
            GlobalPrice += lsInfo.GlobalPrice;   //Global Price
        }

        /// <summary>
        /// adds a value to the summary info at the specified key
        /// </summary>
        /// <param name="strAtKey"></param>
        /// <param name="dfValue"></param>
        public void AddChildValue(string strAtKey, double dfValue)
        {
            // Keys are report attribute names, and unknown keys are ignored. "IPaint" and
            // "IUnitPaint" both add to UnitPaint.
            switch (strAtKey)
            {
                case "IWeight":
                    Weight += dfValue;
                    break;
                case "ITotalWeight":
                    TotalWeight += dfValue;
                    break;
                case "ITotalExactWeight":
                    TotalExactWeight += dfValue;
                    break;
                case "ITotalPaint":
                    TotalPaint += dfValue;
                    break;
                case "IUnitWeight":
                    UnitWeight += dfValue;
                    break;
                case "IUnitExactWeight":
                    UnitExactWeight += dfValue;
                    break;
                case "IPaint":
                    UnitPaint += dfValue;
                    break;
                case "IUnitPaint":
                    UnitPaint += dfValue;
                    break;
                case "IGlobalWeight":
                    GlobalWeight += dfValue;
                    break;
                case "IGlobalExactWeight":
                    GlobalExactWeight += dfValue;
                    break;
                case "IGlobalPaint":
                    GlobalPaint += dfValue;
                    break;
                case "IGlobalQuantity":
                    GlobalQuantity += dfValue;
                    break;
                case "IPrice":
                    Price += dfValue;
                    break;
                case "ITotalPrice":
                    TotalPrice += dfValue;
                    break;
                case "IGlobalPrice":
                    GlobalPrice += dfValue;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// adds a value to the summary info at the specified key
        /// </summary>
        /// <param name="strAtKey"></param>
        /// <param name="nValue"></param>
        public void AddChildValue(string strAtKey, Int64 nValue)
        {
            // Only "IQuantity" is summed as an integer. Every other key passed with an Int64 is
            // dropped.
            switch (strAtKey)
            {
                case "IQuantity":
                    Quantity += nValue;
                    break;
                default:
                    break;
            }
        }
    };

    public class BomLogicItemBeamCompound : BomLogicItemBeam
    {
        public BomLogicItemBeamCompound(LogicItemType nType, BomItem bomItem) : base(nType, bomItem)
        { }

        public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            // The base element set is written first, and the compound main-part values follow.
            base.writeXml(ref writer, ref bomUnits, ref ParentInfo);
            BomCompoundBeamItem cmpItem = (BomCompoundBeamItem)m_myItem;
            writer.WriteElementString("MNum", cmpItem.Num);
            writer.WriteElementString("MName", cmpItem.Name);
            writer.WriteElementString("MQuantity", cmpItem.Quantity.ToString());
            writer.WriteElementString("behavior", cmpItem.behavior);
        }

        public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            base.fillAttributes(ref attrSet, ref bomUnits);
            BomCompoundBeamItem cmpItem = (BomCompoundBeamItem)m_myItem;
            attrSet.AddAttr("MNum", cmpItem.Num);
            attrSet.AddAttr("MName", cmpItem.Name);
            attrSet.AddAttr("MQuantity", cmpItem.Quantity);
            attrSet.AddAttr("behavior", cmpItem.behavior);

            // Runs last so that tokens the template needs but nothing above set are still filled,
            // including the M attributes just added.
            BomDbAccess.FillEmptyTokens(ref attrSet, false); // oldTokens = false)
            
        }
    };

    public class BomLogicGroupAllCategory : BomLogicGroup
    {
        public BomLogicGroupAllCategory(LogicGroupType nType) : base(nType)
        { }

        public override void calculateQuantitiesForItems()
        {
            // The base calculation must run first. The per-main-part counts it leaves are scaled
            // here by the main-part quantity. For example, 3 per assembly times 4 assemblies gives
            // 12. Calling this again would multiply a second time.
            base.calculateQuantitiesForItems();

            for (int nIndex = 0; nIndex < childItems.Count; nIndex++)
            {
                BomLogicItem logicItem = (BomLogicItem)childItems[nIndex];
                logicItem.m_nExplicitQuantity *= logicItem.m_nMainPartQuantity;
                logicItem.m_nQuantity *= logicItem.m_nMainPartQuantity;

                // Patch for Mantis 35793: AM2008 7.2.1 and higher: The report template "Material summary list by assemblies" gives wrong weights for assemblies in groups
                logicItem.getItem().m_bQuantityIsUsedAsSPQuantInModel = true;
            }
        }
    }

    public class BomLogicGroupAllCategoryWithSummaryDstvGrating : BomLogicGroupAllCategoryWithSummaryDstv
    {
        public BomLogicGroupAllCategoryWithSummaryDstvGrating(LogicGroupType nType) : base(nType)
        { }

        /// <summary>
        /// writes the xml for group attributes (Id, grouping properties and children)
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="bomUnits"></param>
        /// <param name="ParentInfo"></param>
        public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            base.writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
            // The area is appended after the base group attributes and shown in the area unit.
            writer.WriteElementString("SArea", bomUnits.astUnitOfArea.getDisplayString(m_SArea, bomUnits.TrimLastZeros));
        }
    }
}
