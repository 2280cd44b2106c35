/*
 * Represents a plate in the bill of materials. The XML constructor reads the plate's thickness,
 * width, two areas, contour length and an optional unwindable flag from the source node's part
 * element, and the copy constructor duplicates them. WriteXml appends these values, converted with
 * the display units, after the base item's elements.
 */
using System;
using System.Xml;

namespace TorviTo
{
    internal class BomPlateItem : BomItem
    {
        public double Thickness;
        public double Width;
        public double Area1;
        public double Area2;
        public double ContourLength;
        public Boolean Unwindable;

        /// <summary>
        /// Read-only view of the public Unwindable field.
        /// </summary>
        public Boolean isUnwindable
        {
            get { return Unwindable; }
        }

        public BomPlateItem()
        {
            m_nType = eSteelObjects.kPlate;
            Unwindable = false;
        }

        /// <summary>
        /// The base constructor runs first with the same node; after it, m_nType is set to kPlate.
        /// </summary>
        public BomPlateItem(XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart) : base(XmlSrc, mainPartQuantity, _MainPart)
        {
            m_nType = eSteelObjects.kPlate;
            Unwindable = false;

            Thickness = 0;
            Width = 0;
            // These five part values are read unconditionally and parsed with Double.Parse, unlike
            // the optional flag below.
            Thickness = Double.Parse(XmlSrc.SelectNodes("part/thickness").Item(0).InnerText);
            Width = Double.Parse(XmlSrc.SelectNodes("part/width").Item(0).InnerText);
            Area1 = Double.Parse(XmlSrc.SelectNodes("part/area1").Item(0).InnerText);
            Area2 = Double.Parse(XmlSrc.SelectNodes("part/area2").Item(0).InnerText);
            ContourLength = Double.Parse(XmlSrc.SelectNodes("part/contourLength").Item(0).InnerText);

            // The element is optional: when it is absent the flag stays false; otherwise any text
            // except "0" sets it, for example "1".
            if (XmlSrc.SelectNodes("part/isUnwidable").Count > 0)
            {
                Unwindable = XmlSrc.SelectNodes("part/isUnwidable").Item(0).InnerText != "0";
            }
        }

        public BomPlateItem(BomPlateItem src) : base(src)
        {
            Thickness = src.Thickness;
            Width = src.Width;
            Area1 = src.Area1;
            Area2 = src.Area2;
            ContourLength = src.ContourLength;
            Unwindable = src.Unwindable;
        }

        /// <summary>
        /// Writes the beam xml including main properties into the <paramref name="writer"/> object.
        /// </summary>
        /// <param name="writer">the xml writer</param>
        /// <param name="bomUnits">the units to use as displaystring for values</param>
        /// <param name="isStructured">Flag if properties have groups or not</param>
        /// <param name="ParentInfo">summary info that the parent passes (child has to calculate and transfer info)</param>
        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
        {
            // The base writes into a fresh summary info, whose totals are added to ParentInfo
            // after the plate's own elements are written.
            LogicSummaryInfo li = new LogicSummaryInfo();
            base.WriteXml(ref writer, ref bomUnits, isStructured, ref li);

            // Thickness is written twice, under IThick and IThickness; distances use the distance
            // unit and areas the area unit, both honoring TrimLastZeros.
            writer.WriteElementString("IThick", bomUnits.astUnitOfDistance.getDisplayString(Thickness, bomUnits.TrimLastZeros));
            writer.WriteElementString("IThickness", bomUnits.astUnitOfDistance.getDisplayString(Thickness, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWidth", bomUnits.astUnitOfDistance.getDisplayString(Width, bomUnits.TrimLastZeros));
            writer.WriteElementString("IArea1", bomUnits.astUnitOfArea.getDisplayString(Area1, bomUnits.TrimLastZeros));
            writer.WriteElementString("IArea2", bomUnits.astUnitOfArea.getDisplayString(Area2, bomUnits.TrimLastZeros));
            writer.WriteElementString("ContourLength", bomUnits.astUnitOfDistance.getDisplayString(ContourLength, bomUnits.TrimLastZeros));


            // own
            ParentInfo.AddValuesFrom(li);

        }
    } // end class


}
