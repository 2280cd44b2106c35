/*
 * Sets up the display units for a report and loads bitmaps for beam saw angles. BomUnits.ReadUnits
 * creates the COM unit objects and fills their keys, either from fixed defaults when there is no
 * report node or from the unit elements of the report XML. It then registers each unit with the
 * UnitsManager. writeUnits later reads the manager's units back and stores their keys into the
 * same XML attributes, so ReadUnits must run first. BeamSawBitmaps maps a section name to a
 * profile type class and turns bWeb and two angles into a bitmap, taken from the resource DLL or
 * from disk.
 */
namespace TorviTo {
  using System;
  using System.Data.OleDb;
  using System.Data.SqlClient;
  using System.Xml;
  using System.IO;
  using Microsoft.Win32;
	using DSCROOTSCOMLib;
  using System.Drawing;
  using System.Windows.Forms;

  /// <summary>
  /// This class represents unit information for the current project
  /// </summary>
  public class BomUnits {
    public BomUnits() {
			m_nSuppressLastZeros = 1;
			// TrimLastZeros returns this value from BomDbAccess, which replaces the 1 assigned on
			// the line before.
			m_nSuppressLastZeros = BomDbAccess.C0_BOMSuppressLastZeros;
    }

		/// <summary>
		/// Each call builds fresh COM objects, so units configured by an earlier call are
		/// discarded.
		/// </summary>
		public void ReadUnits(XmlNode ReportTypeNode) {
			astUnitOfDistance = new Unit();
			astUnitOfWeight = new Unit();
			astUnitOfWeightPerDistance = new Unit();
			astUnitOfAreaPerDistance = new Unit();
			astUnitOfAngle = new Unit();
			astUnitOfArea = new Unit();
			astUnit = new Unit();
			astUnitsManager = new UnitsManager();
			astUnitOfDistanceM = new Unit();

			//<setting default units if ReportTypeNode is null
			if (ReportTypeNode == null) {
				// Without a report node, every unit ignores regional settings and gets fixed keys;
				// setUseCosmeticDefaults is not called on this path.
				astUnitsManager.UseRegionalSettings = 0;
				astUnitOfDistance.UseRegionalSettings = 0;
				astUnitOfWeight.UseRegionalSettings = 0;
				astUnitOfAngle.UseRegionalSettings = 0;
				astUnitOfArea.UseRegionalSettings   = 0;
				astUnitOfWeightPerDistance.UseRegionalSettings = 0;
				astUnitOfAreaPerDistance.UseRegionalSettings = 0;
        astUnitOfDistanceM.UseRegionalSettings = 0;
        

				astUnitOfDistance.setKeys(3, 3, 3);
				astUnitOfWeight.setKeys(1002, 1009, 113);
				astUnitOfWeightPerDistance.setKeys(4001, 3, 2);
				astUnitOfAreaPerDistance.setKeys(4100, 3, 2);
				astUnitOfAngle.setKeys(2006, 2006, 82);
				astUnitOfArea.setKeys(3005, 3003, 204);

        // astUnitOfDistanceM receives keys only on this path; the XML path sets no keys on it.
        astUnitOfDistanceM.setKeys(5, 3, 3);
			}
			//>setting default units if ReportTypeNode is null
			else {
				// With a report node, regional settings are on and each unit's keys come from its
				// element, falling back per attribute to the given defaults. The weight precision
				// default here is 111, against 113 on the path above.
				astUnitsManager.UseRegionalSettings = 1;
				astUnitOfDistance.UseRegionalSettings = 1;
				astUnitOfWeight.UseRegionalSettings = 1;
				astUnitOfAngle.UseRegionalSettings = 1;
				astUnitOfArea.UseRegionalSettings   = 1;
				astUnitOfWeightPerDistance.UseRegionalSettings = 1;
				astUnitOfAreaPerDistance.UseRegionalSettings = 1;

				setUnits(ReportTypeNode, astUnitOfDistance, UnitLengthXPath, 3,3,3);
				setUnits(ReportTypeNode, astUnitOfWeight, UnitWeightXPath, 1002, 1009, 111);
				setUnits(ReportTypeNode, astUnitOfWeightPerDistance, UnitWeightPerDistanceXPath, 4001, 3, 2);
				setUnits(ReportTypeNode, astUnitOfAreaPerDistance, UnitAreaPerDistanceXPath, 4100, 3, 2);
				setUnits(ReportTypeNode, astUnitOfAngle, UnitAngleXPath, 2006, 2006, 82);
				setUnits(ReportTypeNode, astUnitOfArea, UnitAreaXPath, 3005, 3003, 204);
			}

			// Each unit is handed to the manager and then refilled from it, so the local object
			// carries what the manager holds.
			astUnitsManager.setUnitOfDistance(astUnitOfDistance);
			astUnitsManager.getUnitOfDistance(astUnitOfDistance);

			astUnitsManager.setUnitOfWeight(astUnitOfWeight);
			astUnitsManager.getUnitOfWeight(astUnitOfWeight);

			astUnitsManager.setUnitOfWeightPerDistance(astUnitOfWeightPerDistance);
			astUnitsManager.getUnitOfWeightPerDistance(astUnitOfWeightPerDistance);

			astUnitsManager.setUnitOfAreaPerDistance(astUnitOfAreaPerDistance);
			astUnitsManager.getUnitOfAreaPerDistance(astUnitOfAreaPerDistance);
			
			astUnitsManager.setUnitOfAngle(astUnitOfAngle);
			astUnitsManager.getUnitOfAngle(astUnitOfAngle);
			
			astUnitsManager.setUnitOfArea(astUnitOfArea);
			astUnitsManager.getUnitOfArea(astUnitOfArea);
			
			// The manager's distance slot is pointed at astUnitOfDistanceM long enough to fill it,
			// then restored to astUnitOfDistance. This restore must stay last, or the manager
			// keeps the second distance unit.
			astUnitsManager.setUnitOfDistance(astUnitOfDistanceM);
			astUnitsManager.getUnitOfDistance(astUnitOfDistanceM);
			astUnitsManager.setUnitOfDistance(astUnitOfDistance);
		}

		private const string TypeAttributeName = "type";
		private const string RepreAttributeName = "repre";
		private const string PrecAttributeName = "prec";
		
		private const string UnitLengthXPath		= "//UnitLength";
		private const string UnitWeightXPath		= "//UnitWeight";
		private const string UnitWeightPerDistanceXPath	= "//UnitWeightPerDistance";
		private const string UnitAreaPerDistanceXPath = "//UnitAreaPerDistance";
		private const string UnitAngleXPath			= "//UnitAngle";
		private const string UnitAreaXPath			= "//UnitArea";
		/// <summary>
		/// A leading // in XPath searches the whole document of ReportTypeNode, so the first
		/// matching element anywhere is used. type, repre and prec each fall back to their default
		/// independently: &lt;UnitLength type="5"/&gt; with defaults 3,3,3 gives keys (5,3,3).
		/// </summary>
		private void setUnits(XmlNode ReportTypeNode, DSCROOTSCOMLib.Unit unit, string unitXMLPath, int typeDefault, int repreDefault, int precDefault) {
			int type, repre, prec;

			int n;
			XmlNode node;
			XmlAttribute attr;
			node = ReportTypeNode.SelectSingleNode(unitXMLPath);
			if(node != null) {
				//<Type
				attr = BomUtils.FindAttributeByName(node.Attributes, TypeAttributeName);
				if(attr != null && int.TryParse(attr.Value, out n))
					type = n;
				else
					type = typeDefault;

				attr = BomUtils.FindAttributeByName(node.Attributes, RepreAttributeName);
				//<Repre
				if(attr != null && int.TryParse(attr.Value, out n))
					repre = n;
				else
					repre = repreDefault;

				//<Prec
				attr = BomUtils.FindAttributeByName(node.Attributes, PrecAttributeName);
				if(attr != null && int.TryParse(attr.Value, out n))
					prec = n;
				else
					prec = precDefault;
				//>Prec
			}
			else {
				type = typeDefault;
				repre = repreDefault;
				prec = precDefault;
			}

			// Cosmetic defaults are switched on for every unit set through here, whatever the XML
			// holds.
			unit.setKeys(type, repre, prec);
			//<cosmetic
			unit.setUseCosmeticDefaults(1);//cosmetic on by default - no xml settings
			//>cosmetic
		}

		//put unit values that were on xml
		public void writeUnits(XmlNode ReportTypeNode) {
			// Needs ReadUnits to have run, since it uses the unit and manager objects that
			// ReadUnits creates. Units are refreshed from the manager first, so what gets written
			// is what the manager holds; astUnitOfDistanceM is not written back.
			astUnitsManager.getUnitOfDistance(astUnitOfDistance);
			astUnitsManager.getUnitOfWeight(astUnitOfWeight);
			astUnitsManager.getUnitOfAngle(astUnitOfAngle);
			astUnitsManager.getUnitOfArea(astUnitOfArea);
			astUnitsManager.getUnitOfWeightPerDistance(astUnitOfWeightPerDistance);
			astUnitsManager.getUnitOfAreaPerDistance(astUnitOfAreaPerDistance);

			// Elements missing from the XML are skipped, not created.
			XmlNode node = ReportTypeNode.SelectSingleNode(UnitLengthXPath);
			if(node != null)
				putUnit(node, astUnitOfDistance);

			node = ReportTypeNode.SelectSingleNode(UnitWeightXPath);
			if(node != null)
				putUnit(node, astUnitOfWeight);

			node = ReportTypeNode.SelectSingleNode(UnitWeightPerDistanceXPath);
			if(node != null)
				putUnit(node, astUnitOfWeightPerDistance);

			node = ReportTypeNode.SelectSingleNode(UnitAreaPerDistanceXPath);
			if(node != null)
				putUnit(node, astUnitOfAreaPerDistance);

			node = ReportTypeNode.SelectSingleNode(UnitAngleXPath);
			if(node != null)
				putUnit(node, astUnitOfAngle);

			node = ReportTypeNode.SelectSingleNode(UnitAreaXPath);
			if(node != null)
				putUnit(node, astUnitOfArea);
		}

		/// <summary>
		/// Only attributes already present are overwritten; a missing type, repre or prec attribute
		/// is not added.
		/// </summary>
		private void putUnit(XmlNode unitNode, DSCROOTSCOMLib.Unit astUnit) {
			int type, repre, prec;
			astUnit.getKeys(out type, out repre, out prec);

			XmlAttribute attr;
			attr = BomUtils.FindAttributeByName(unitNode.Attributes, TypeAttributeName);
			if(attr != null)
				attr.InnerText = type.ToString();

			attr = BomUtils.FindAttributeByName(unitNode.Attributes, RepreAttributeName);
			if(attr != null)
				attr.InnerText = repre.ToString();

			attr = BomUtils.FindAttributeByName(unitNode.Attributes, PrecAttributeName);
			if(attr != null)
				attr.InnerText = prec.ToString();
		}


		public DSCROOTSCOMLib.Unit astUnitOfDistance;
		public DSCROOTSCOMLib.Unit astUnitOfWeight;
		public DSCROOTSCOMLib.Unit astUnitOfWeightPerDistance;
		public DSCROOTSCOMLib.Unit astUnitOfAreaPerDistance;
		public DSCROOTSCOMLib.Unit astUnitOfAngle;
		public DSCROOTSCOMLib.Unit astUnitOfArea;
		public DSCROOTSCOMLib.Unit astUnit;
		public DSCROOTSCOMLib.UnitsManager astUnitsManager;
		public DSCROOTSCOMLib.Unit astUnitOfDistanceM;

    private int m_nSuppressLastZeros;
    public int TrimLastZeros {
      get { return m_nSuppressLastZeros; }
    }
  }
  //---------------------------------------------------------------------------------------------
  //---------------------------------------------------------------------------------------------
  //end of BomUnits
  //========================================================================================

  //------------------------------------
  // saw angle bitmaps
  //------------------------------------
  internal class BeamSawBitmaps 
  {
    private string m_SectionType;

    /// <summary>
    /// The section name is resolved to a profile type class once, and every later lookup through
    /// the instance getBitmap uses that class.
    /// </summary>
    public BeamSawBitmaps(string _sectionName)
    {
      m_SectionType = BomDbAccess.getProfileTypeClass(_sectionName);
    }

    /// <summary>
    /// Returns null for a null or empty name, for a name found neither in the resource DLL nor on
    /// disk, or when the file cannot be loaded.
    /// </summary>
    public static System.Drawing.Bitmap getBitmap(string fileName)
    {
      System.Drawing.Bitmap pImage = null;
      if (!string.IsNullOrEmpty(fileName))
      {
        // The resource DLL is tried first; the name is used as a file path only when that lookup
        // returns null.
        pImage = ResourceAssembly.getBimapFromResourcesDLL(fileName);
        if (pImage == null)
        {
          string strPath = fileName;

          if (File.Exists(strPath))
          {
            try
            {
              pImage = new System.Drawing.Bitmap(strPath);
            }
            catch //File might be locked (used by another process)
            {
              pImage = null;
            }
          }
        }
      }

      return pImage;
    }

    public System.Drawing.Bitmap getBitmap(bool bWeb, double dAngle1, double dAngle2)
    {
      // The file name depends on bWeb, both angles and the section type class resolved in the
      // constructor.
      string fileName =
        BomDbAccess.getBeamSawBitmapFileName(bWeb, dAngle1, dAngle2, m_SectionType);

      return getBitmap(fileName);
    }
  }
}
