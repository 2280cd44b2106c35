/*
 * Holds a grating part's thickness, width, two areas, contour length and connector name, read from
 * a part's XML node or copied from another grating. It writes them as display strings after the
 * base item's report elements. The grating's own summary totals are gathered separately and then
 * merged into the parent's.
 */
using DSCROOTSCOMLib;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Xml;

namespace TorviTo
{
    class BomGratingItem:BomItem
    {
        public double Thickness;
        public double Width;
        public double Area1;
        public double Area2;
        public double ContourLength;
        public string ConnectorName;

        public BomGratingItem():base()
        {
            m_nType=eSteelObjects.kGrating;
        }

        /// <summary>
        /// Every part/thickness, width, area1, area2, contourLength and ConnectorName element must
        /// exist, since Item(0) of an empty match is null and InnerText then throws; the numbers
        /// parse in the current culture.
        /// </summary>
        public BomGratingItem(System.Xml.XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart):base(XmlSrc, mainPartQuantity, _MainPart) 
        {
            m_nType=eSteelObjects.kGrating;

            Thickness = 0.0;
            Width = 0.0;
            Thickness =  double.Parse(XmlSrc.SelectNodes("part/thickness").Item(0).InnerText);
            Width =  double.Parse(XmlSrc.SelectNodes("part/width").Item(0).InnerText);
            Area1 =  double.Parse(XmlSrc.SelectNodes("part/area1").Item(0).InnerText);
            Area2 =  double.Parse(XmlSrc.SelectNodes("part/area2").Item(0).InnerText);
            ContourLength =  double.Parse(XmlSrc.SelectNodes("part/contourLength").Item(0).InnerText);
            ConnectorName =  XmlSrc.SelectNodes("part/ConnectorName").Item(0).InnerText;
        }

        public BomGratingItem(BomGratingItem src):base(src)
        {
            Thickness=src.Thickness;
            Width=src.Width;
            Area1=src.Area1;
            Area2=src.Area2;
            ContourLength=src.ContourLength;
            ConnectorName=src.ConnectorName;
        }

        /// <summary>
        /// The base writes into a fresh gratingInfo, not ParentInfo, so the grating's totals reach
        /// the parent only once, through AddValuesFrom at the end; IThick and IThickness carry the
        /// same value, lengths use the distance unit and areas the area unit.
        /// </summary>
        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo) {
			LogicSummaryInfo gratingInfo=new LogicSummaryInfo();

			base.WriteXml(ref writer, ref bomUnits, isStructured, ref gratingInfo);
			
			// Add grating specific attributes
			writer.WriteElementString("IThick", bomUnits.astUnitOfDistance.getDisplayString(Thickness, bomUnits.TrimLastZeros));
			writer.WriteElementString("IThickness", bomUnits.astUnitOfDistance.getDisplayString(Thickness, bomUnits.TrimLastZeros));
			writer.WriteElementString("IWidth", bomUnits.astUnitOfDistance.getDisplayString(Width, bomUnits.TrimLastZeros));
			writer.WriteElementString("IArea1", bomUnits.astUnitOfArea.getDisplayString(Area1, bomUnits.TrimLastZeros));
            writer.WriteElementString("IArea2", bomUnits.astUnitOfArea.getDisplayString(Area2, bomUnits.TrimLastZeros));
			writer.WriteElementString("ContourLength", bomUnits.astUnitOfDistance.getDisplayString(ContourLength, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGratingConnectorName", ConnectorName);
			writer.WriteElementString("IGratingConnectorQuantity", totalNumberOfGratingConnectors.ToString());

			ParentInfo.AddValuesFrom(gratingInfo);
		}
	}
}
