/*
 * Builds the compound-beam bill-of-materials item on top of the beam item. It adds the 'behavior'
 * attribute of the first 'part' child, can drop itself from logic lists, and writes behavior after
 * the beam's XML.
 */
using System.Xml;

namespace TorviTo
{
    public class BomCompoundBeamItem : BomBeamItem
    {
        public string behavior = null;

        public BomCompoundBeamItem() 
        { 
            m_nType = eSteelObjects.kCompoundBeam; 
            // Default construction gets four empty external slots.
            this.External = new string[4];
        }
        public BomCompoundBeamItem( XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart ) : base( XmlSrc, mainPartQuantity, _MainPart ) 
        { 
            m_nType = eSteelObjects.kCompoundBeam;
            XmlNodeList nodeList = XmlSrc.SelectNodes("part");
            if (nodeList.Count > 0)
            {
                XmlAttribute attr = BomUtils.FindAttributeByName(nodeList.Item(0).Attributes, "behavior");
                if (attr != null) { behavior = attr.Value; }
            }
        }

        public BomCompoundBeamItem( BomCompoundBeamItem src ) : base( src )
        {
            behavior = src.behavior;
        }

        public override bool usedForList() // this item in memeber of LogicItem list
        {
            bool retVal = (!bHideFromOutput);
            // Besides hidden items, a 'Separated' compound beam is excluded when the list holds
            // beams but no compound beams.
            if (!BomModelExtractRepr.IsItemPresent(eSteelObjects.kCompoundBeam) && BomModelExtractRepr.IsItemPresent(eSteelObjects.kBeam))
            {
                if(behavior == "Separated") { retVal = false; }// as it will be taken from separate beam part
            }
            return retVal;
        }
        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
        {
            LogicSummaryInfo iInfo = new LogicSummaryInfo();
            // The base writes into a local summary, whose values reach ParentInfo once through the
            // merge below.
            base.WriteXml(ref writer, ref bomUnits, isStructured, ref iInfo /*pass the child value*/);
            writer.WriteElementString("behavior", behavior);
			//  iInfo is not used with this object, bypass value
            ParentInfo.AddValuesFrom(iInfo);
        }
    }
}
