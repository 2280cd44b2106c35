/*
 * Represents a bent beam in a bill of materials; it can be created empty, built from a part XML
 * node, or copied. It is written as XML with the same base-then-derived pattern as BomBeamItem.
 * The XML constructor reads only the section, system length, bent radius and weight per metre; saw
 * cuts and angles are not handled.
 */
using System.Xml;

using DSCROOTSCOMLib;

namespace TorviTo
{
    internal class BomBentBeamItem : BomItem
    {
        public BomBentBeamItem()
        {
            m_nType = eSteelObjects.kBentBeam;

            External = new string[4];
        }

        /// <summary>
        /// Numeric elements are read with TryParse, so missing or malformed text leaves 0.0 instead
        /// of throwing. MetrePaint is never read and stays 0.0.
        /// </summary>
        public BomBentBeamItem(XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart)
            : base(XmlSrc, mainPartQuantity, _MainPart)
        {
            m_nType = eSteelObjects.kBentBeam;

            BentRadius = 0.0;
            MetreWeight = 0.0;
            MetrePaint = 0.0;

            SectionKey = "";
            SectionName = "";

            // Unlike BomBeamItem, this constructor does not register the section with
            // ProfileTypeClass.
            if (XmlSrc.SelectNodes("part/section").Count > 0)
            {
                XmlAttribute attrs = BomUtils.FindAttributeByName(XmlSrc.SelectNodes("part/section").Item(0).Attributes, "key");
                if (attrs != null)
                {
                    SectionKey = attrs.Value;
                }

                XmlAttribute attrs2 = BomUtils.FindAttributeByName(XmlSrc.SelectNodes("part/section").Item(0).Attributes, "name");
                if (attrs2 != null)
                {
                    SectionName = attrs2.Value;
                }
            }

            if (XmlSrc.SelectNodes("part/sysLength").Count > 0)
            {
                double.TryParse(XmlSrc.SelectNodes("part/sysLength").Item(0).InnerText, out SysLength);
            }

            if (XmlSrc.SelectNodes("part/bentRadius").Count > 0)
            {
                double.TryParse(XmlSrc.SelectNodes("part/bentRadius").Item(0).InnerText, out BentRadius);
            }

            if (XmlSrc.SelectNodes("part/weightPerMeter").Count > 0)
            {
                double.TryParse(XmlSrc.SelectNodes("part/weightPerMeter").Item(0).InnerText, out MetreWeight);
            }
        }

        public BomBentBeamItem(BomBentBeamItem src) : base(src)
        {
            SectionKey = src.SectionKey;
            SectionName = src.SectionName;
            SysLength = src.SysLength;
            BentRadius = src.BentRadius;
            MetreWeight = src.MetreWeight;
            MetrePaint = src.MetrePaint;
        }
        
        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured,
            ref LogicSummaryInfo ParentInfo)
        {
            // Base elements are written first, into a fresh summary that is merged into ParentInfo
            // only after the bent-beam elements.
            LogicSummaryInfo DummyInfo = new LogicSummaryInfo();
            base.WriteXml(ref writer, ref bomUnits, isStructured, ref DummyInfo);

            writer.WriteElementString("ISysLength", bomUnits.astUnitOfDistance.getDisplayString(SysLength, bomUnits.TrimLastZeros));
            // BentRadius is written under IRadius, the same element name BomBeamItem uses for its
            // Radius.
            writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(BentRadius, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWeightMetre", bomUnits.astUnitOfWeight.getDisplayString(MetreWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IMetrePaint", bomUnits.astUnitOfArea.getDisplayString(MetrePaint, bomUnits.TrimLastZeros));
            ParentInfo.AddValuesFrom(DummyInfo);
        }

        /// <summary>
        /// Private; in this class they are only set and copied.
        /// </summary>
        private string SectionKey;
        private string SectionName;

        public double SysLength;
        public double BentRadius;
        public double MetreWeight;
        public double MetrePaint;
    }
}
