using System;
using System.Drawing;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCROOTSCOMLib;
using DotNetRoots;
using System.Collections;
using System.Data.Odbc;
using IPoint3d = AstSTEELAUTOMATIONLib.IPoint3d;
using IVector3d = AstSTEELAUTOMATIONLib.IVector3d;
using ICS3d = AstSTEELAUTOMATIONLib.ICS3d;
using IPlane = AstSTEELAUTOMATIONLib.IPlane;
using ILine3d = AstSTEELAUTOMATIONLib.ILine3d;
using IPoint3dArray = AstSTEELAUTOMATIONLib.IPoint3dArray;
using IMatrix3d = AstSTEELAUTOMATIONLib.IMatrix3d;
using IAugPolygon3d = AstSTEELAUTOMATIONLib.IAugPolygon3d;
using IUnit = AstSTEELAUTOMATIONLib.IUnit;
using Point3d = DSCGEOMCOMLib.Point3d;
using Vector3d = DSCGEOMCOMLib.Vector3d;
using CS3d = DSCGEOMCOMLib.CS3d;
using AugPolygon3d = DSCGEOMCOMLib.AugPolygon3d;
using AugPolygonsArray = DSCGEOMCOMLib.AugPolygonsArray;
using Line3d = DSCGEOMCOMLib.Line3d;
using Unit = DSCROOTSCOMLib.Unit;

namespace CyvaBex
{
	/// <summary>
	/// This class is a toolkit that contains useful methods like rounding or geometric calculations
	/// </summary>
	internal class Utils
	{
		#region Constants
		public const double INCH = 25.4;	// in mm
		public const double PI = 3.1415927;
		public const double PoissonCoeff = 0.3;
		public const double Epsilon = 0.000001;
		#endregion Constants

		#region UTILS_DLL_Imports
		#region SortPoints
		public static void SortPoints(ref IPoint3dArray points, IVector3d vector) 
		{
			// IntPtr.Size is 4 in a 32-bit process, and the native helper must match the process
			// bitness. The same dispatch is repeated in the three wrappers below.
			if ((IntPtr.Size == (4))) 
			{
				Utilsx86.SortPoints(ref points, vector);
			}
			else 
			{
				Utilsx64.SortPoints(ref points, vector);
			}
		}
		#endregion SortPoints

		#region getGaugeLinesDist
		public static void GetGaugeLinesDist(IBeam beam, out double gaugeDist, bool bLargestDist)
		{
			if ((IntPtr.Size == (4))) 
			{
				Utilsx86.GetGaugeLinesDist(beam, out gaugeDist, bLargestDist);
			}
			else 
			{
				Utilsx64.GetGaugeLinesDist(beam, out gaugeDist, bLargestDist);
			}
		}
		#endregion getGaugeLinesDist

		#region getDistPlFromUpperFl_SSEndPLate
		public static void getDistPlFromUpperFl_SSEndPLate(IStressModuleJoint pCurSMJoint, IStraightBeam mainBeam, IStraightBeam secBeam,
			ref double dDistPlFromUpperFl)
		{
			if ((IntPtr.Size == (4))) 
			{
				Utilsx86.getDistPlFromUpperFl_SSEndPLate(pCurSMJoint, mainBeam, secBeam, ref dDistPlFromUpperFl);
			}
			else 
			{
				Utilsx64.getDistPlFromUpperFl_SSEndPLate(pCurSMJoint, mainBeam, secBeam, ref dDistPlFromUpperFl);
			}	
		}
		#endregion getDistPlFromUpperFl_SSEndPLate
		
		#region checkIfAutocopeIsEnabled
		public static void checkIfAutocopeIsEnabled(ref int isTop, ref int isBottom, int nConnType, IBeam mainBeam, IBeam secBeam)
		{
			if ((IntPtr.Size == (4))) 
			{
				Utilsx86.checkIfAutocopeIsEnabled(ref isTop, ref isBottom, nConnType, mainBeam, secBeam);
			}
			else 
			{
				Utilsx64.checkIfAutocopeIsEnabled(ref isTop, ref isBottom, nConnType, mainBeam, secBeam);
			}	
		}
		#endregion checkIfAutocopeIsEnabled
		#endregion UTILS_DLL_Imports

		#region Double_Equals
		/// <summary>
		/// Returns true if the input values are separated less than Epsilon. Returns false otherwise.
		/// </summary>
		/// <param name="dVal1"> The first input value </param>
		/// <param name="dVal2"> The second input value </param>
		public static bool Equals(double dVal1, double dVal2)
		{
			// Inside this class, calls with two doubles bind to this overload rather than
			// object.Equals. The tolerance is absolute, so it suits only values of moderate size.
			return Math.Abs(dVal1 - dVal2) < Utils.Epsilon;
		}
		#endregion Double_Equals

		#region roundValueDown
		/// <summary>
		/// Computes the biggest number, multiple of dfRoundFactor, lesser or equal than dfVal
		/// </summary>
		/// <param name="dfVal"> the input value to round </param>
		/// <param name="dfRoundFactor"> the number to take as divisor for rounding operation </param>
		public static double roundValueDown(double dfVal, double dfRoundFactor)
		{
			// A factor within Epsilon of zero returns the value unrounded, which avoids dividing
			// by zero.
			if (Math.Abs(dfRoundFactor) < Epsilon)
				return dfVal;
			double dfResultVal;
			// Math.Floor rounds toward negative infinity, so negative values move away from zero.
			// For example, 7 with factor 5 gives 5, and -7 gives -10.
			int nFactor = (int)Math.Floor(dfVal / dfRoundFactor);
			dfResultVal = nFactor * dfRoundFactor;
			return dfResultVal;
		}
		#endregion roundValueDown

		#region roundValueUp
		/// <summary>
		/// Computes the smallest number, multiple of dfRoundFactor, greater or equal than dfVal
		/// </summary>
		/// <param name="dfVal"> the input value to round </param>
		/// <param name="dfRoundFactor"> the number to take as divisor for rounding operation </param>
		public static double roundValueUp(double dfVal, double dfRoundFactor)
		{
			if (Math.Abs(dfRoundFactor) < Epsilon)
				return dfVal;
			double dfResultVal;
			// Adding one factor before flooring, then testing the multiple just below, keeps exact
			// multiples unchanged. For example, with factor 5, 7 gives floor(12/5)=2 and then 10.
			// With 10, the test finds (3-1)*5=10 and returns 10.
			int nFactor = (int)Math.Floor((dfVal + dfRoundFactor) / dfRoundFactor);
			if (Math.Abs((nFactor - 1) * dfRoundFactor - dfVal) < Epsilon)
				dfResultVal = dfVal;
			else
				dfResultVal = nFactor * dfRoundFactor;
			return dfResultVal;
		}
		/// <summary>
		/// Same behaviour as the method above, but the rounding factor is a function of the joint's unit
		/// </summary>
		/// <param name="joint"> the current joint </param>
		/// <param name="dfVal"> the input value to round </param>
		/// <param name="dfRoundFactorMetric"> the number to use if joint is using Metric Units </param>
		/// <param name="dfRoundFactorImperial"> the number to use if joint is using Imperial Units </param>
		public static double roundValueUp(IStressModuleJoint joint, double dfVal, double dfRoundFactorMetric, double dfRoundFactorImperial)
		{
			// The factor is picked from the joint's units before rounding. The rounding then
			// follows the same rule as the two-argument overload.
			double dfRoundFactor = getUnitDependentValue(joint, dfRoundFactorMetric, dfRoundFactorImperial);
			if (Math.Abs(dfRoundFactor) < Epsilon)
				return dfVal;
			double dfResultVal;
			int nFactor = (int)Math.Floor((dfVal + dfRoundFactor) / dfRoundFactor);
			if (Math.Abs((nFactor - 1) * dfRoundFactor - dfVal) < Epsilon)
				dfResultVal = dfVal;
			else
				dfResultVal = nFactor * dfRoundFactor;
			return dfResultVal;
		}
		#endregion roundValueUp

		#region getUnitDependentValue
		/// <summary>
		/// Returns the metric or the imperial value, depending on the joint's units
		/// </summary>
		/// <param name="joint"> the current joint </param>
		/// <param name="dfMetricVal"> the value to use if joint is using Metric Units </param>
		/// <param name="dfImperialVal"> the value to use if joint is using Imperial Units </param>
		public static double getUnitDependentValue(IStressModuleJoint joint, double dfMetricVal, double dfImperialVal)
		{
			double dfResultVal;
			DesignSystem system = DesignSystem.Metric;
			getDesignSystem(joint, ref system);
			if (system == DesignSystem.Metric)
				dfResultVal = dfMetricVal;
			else
				dfResultVal = dfImperialVal;
			return dfResultVal;
		}
		#endregion getUnitDependentValue

		#region getConfigurationData
		/// <summary>
		/// get Config Data from AISC_ConfigXML.mdb via ODBC connection.
		/// </summary>
		/// <param name="sDefaultFexx">out: the default fexx type</param>
		/// <param name="nDefaultNAStandard">out: the default NA standard (ASD / LRFD)</param>
		/// <param name="nDefaultUniformLoad">out: the default design option: Uniform load ? M R TR L TL</param>
		/// <param name="nUFLType">out: the UFL Option</param>
		/// <param name="nMomentType">out: Moment type (elastic or plastic)</param>
		/// <param name="nBoltCheckMethod">out: bolt check method (metod, normal, simpl.)</param>
		public static void getConfigurationData(out string sDefaultFexx, out int nDefaultNAStandard, out int nDefaultUniformLoad,
			out int nUFLType, out int nMomentType, out int nBoltCheckMethod)
		{
			// default values
			sDefaultFexx = "FEXX70";
			// These defaults survive when the database cannot be opened or has no row with key 1.
			// If several rows match, the last one read wins.
			nDefaultNAStandard = (int)(NAStandard.LRFD);
			nDefaultUniformLoad = (int)(DesignOption.M);
			nUFLType = (int)(UFLType.AutomaticPerPair);
			nMomentType = 0;
			nBoltCheckMethod = 0;			

			string sTableName = "AISC_Configuration";
			string strSqlSelect = "SELECT " + sTableName + ".FEXX_ElectrodeStrength, " + sTableName + ".Index_VR_Cat, " + sTableName + ".Index_LRFD_ASD, " +
				sTableName + ".UFL_Options, " + sTableName + ".Moment_Type, " + sTableName + ".BoltCheck_Method" +
				" FROM " + sTableName + " WHERE " + sTableName + ".Key = " + 1;
			
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						sDefaultFexx = objReader.GetString(0);
						nDefaultUniformLoad = objReader.GetInt32(1);
						nDefaultNAStandard = objReader.GetInt32(2);
						nUFLType = objReader.GetInt32(3);
						nMomentType = objReader.GetInt32(4);
						nBoltCheckMethod = objReader.GetInt32(5);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
		}
		#endregion getConfigurationData

		#region getSectionalArea
		/// <summary>
		/// return the sectional area of a beam
		/// </summary>
		/// <param name="beamProfType">The beam's profile type</param>
		public static double getSectionalArea(IProfType beamProfType)
		{
			double dSectionArea = 0.0;
			string sSectionClass = null, sSectionDescriptionKeyword = null, sSectionLabel = null;
			beamProfType.getSectionClass(ref sSectionClass, ref sSectionDescriptionKeyword, ref sSectionLabel);
			string sSectionName = beamProfType.getSectionName();
			string sTableName = "";
			string sMasterTable = "ProfileMasterTable";

			string strSqlSelect = "SELECT " + sMasterTable + ".TableName FROM " + sMasterTable + " WHERE " + sMasterTable +
				".TypeNameText = ?";

			// Two lookups run in order: the first finds the property table for the section class,
			// and the second reads the area from it. If the first finds nothing, the table name
			// stays empty, the second query fails silently and the area is 0.0.
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.ProfileMasterTable)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@TypeNameText", sSectionLabel ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						sTableName = objReader.GetString(0);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}

			strSqlSelect = "SELECT " + sTableName + ".[A = Sectional Area] FROM " + sTableName + " WHERE " + sTableName +
				".SectionName = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.ProfileMasterTable)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@SectionName", sSectionName ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						dSectionArea = objReader.GetDouble(0);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return dSectionArea;
		}
		#endregion getSectionalArea

		#region getUseAutomaticValuesDefault
		/// <summary>
		/// get Config Data from AISC_ConfigXML.mdb via ODBC connection.
		/// </summary>
		/// <param name="nUseAutomaticValuesByDefault">out: the default for the automatically computed parameters. 0=yes, 1=no</param>
		public static void getUseAutomaticValuesDefault(out int nUseAutomaticValuesByDefault)
		{
			nUseAutomaticValuesByDefault = 0;
	
			string sTableName = "AISC_Configuration";
			string strSqlSelect = "SELECT " + sTableName + ".UseAutomaticValues" +
				" FROM " + sTableName + " WHERE " + sTableName + ".Key = " + 1;
			
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						nUseAutomaticValuesByDefault = objReader.GetInt32(0);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}		
		}
		#endregion getUseAutomaticValuesDefault

        #region initializeDefaultUseOfValues
        /// <summary>
        /// initializes configuration variables, based on DB settings
        /// </summary>
        /// <param name="pCurJoint">The current loaded joint</param>
        /// <param name="NSAModule">The application's NSA module</param>
        public static void initializeDefaultUseOfValues(StressModuleJoint pCurJoint, INodeStressAppModule NSAModule, IBeam secBeam)
        {
            //the user can use its own parameters or the automatic values. 
            //Automatically if effort data generated
            int UseAutomaticValues = -1;
			
            //in this case, check if it has been already set, as the joint may have been copied from another joint
            UseAutomaticValues = (int)getJointNSAModuleSpecificData(pCurJoint, NSAModule, "AutomaticValues", UseAutomaticValues);

            // -1 marks a joint that never stored the flag, whereas a value copied from another
            // joint is kept as is. In the stored flag, 0 means automatic values and 1 means user
            // values.
            if (UseAutomaticValues == -1)
            {
                int nUseAutomaticValuesByDefault = 0;
                getUseAutomaticValuesDefault(out nUseAutomaticValuesByDefault);

                if (nUseAutomaticValuesByDefault == 0)
                {
                    //if the user has set the default to automatic, then check if effort data exists. If yes, then use automatic values...
                    bool bEffortDataExists = false;
                    string dfEffortObjectId = "";
                    string dfEffortObjectName = "";

                    long NbEffortsSets = 0;
					
                    try
                    {
                        // A failure while reading efforts counts as "no effort data", so the joint
                        // falls back to user values.
                        NbEffortsSets = pCurJoint.GetNodeInputObjectIds(secBeam, ref dfEffortObjectId, ref dfEffortObjectName);
                        if (NbEffortsSets >= 1)
                        {
                            int iNbSet = pCurJoint.GetNodeEffortSetsLengthAtId(dfEffortObjectId);
                            if (iNbSet > 0)
                                bEffortDataExists = true;
                        }
                    }
                    catch(Exception)
                    {
                    }

                    if (bEffortDataExists)
                    {
                        pCurJoint.SetJointNSAModuleSpecificData(NSAModule, 0, "AutomaticValues");
                        // Detailed torsors are switched on only when automatic values are chosen
                        // because effort data exists.
                        pCurJoint.UseDetailedTorsors = true;//by default
                    }
                    else
                    {
                        //...but if effort data do not exist, then use non-automatic values
                        pCurJoint.SetJointNSAModuleSpecificData(NSAModule, 1, "AutomaticValues");
                    }
                }
                else
                {
                    //if the user selected to set up his own values
                    pCurJoint.SetJointNSAModuleSpecificData(NSAModule, 1, "AutomaticValues");
                }
            }
        }
		#endregion initializeDefaultUseOfValues

		#region getFEXXValue
		/// <summary>
		/// get the value of FEXX (Nominal Stress) as !!!N/MPa!!! from the database. 
		/// </summary>
		/// <param name="sFexx">the default fexx type, e.g. FEXX70</param>
		public static double getFEXXValue(string sFexx)
		{
			double dfFexx = 413.685;

			string sTableName = "AISC_WeldElectrodeStress";
			string strSqlSelect = "SELECT " + sTableName + ".NominalStress" + 
				" FROM " + sTableName + " WHERE " + sTableName + ".Key = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				objCommand.Parameters.AddWithValue("@Key", sFexx ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						dfFexx = objReader.GetDouble(0);
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
		
			// Both the database value and the fallback are multiplied by 0.001 before being
			// returned.
			dfFexx = dfFexx * 0.001; //ask N/mm^2 and convert newton in kN

			return dfFexx;
		}
		#endregion getFEXXValue
		
		#region getDesignSystem
		/// <summary>
		/// return the current joint's units
		/// </summary>
		/// <param name="pCurJoint">the current joint</param>
		/// <param name="system">pass out the current value</param>
		public static void getDesignSystem(IStressModuleJoint pCurJoint, ref DesignSystem system)
		{
			// On any failure the caller's value is left as it was, so the initial value acts as
			// the default. getUnitDependentValue starts from Metric.
			try
			{
				IUnitsManager pProjUnitMgr = pCurJoint.Units;
				IUnit pUnit = (IUnit)new Unit();
				pProjUnitMgr.getUnitOfDistance(pUnit);
				int UnitName = 0, CategoryName = 0, GroupName = 0;
				pUnit.getKeys(ref UnitName, ref CategoryName, ref GroupName);
				
				// For unit Name see astrSTEELAUTOMATIONLib.eUnit 

				if ((UnitName == (int)eUnit.cmInch) || (((int)eUnit.cmFractionnalInch <= UnitName) && (UnitName <= (int)eUnit.cmFoot)) ||
					(((int)eUnit.cm_Inch_2 <= UnitName) && (UnitName <= (int)eUnit.cm_Inch_1)))
				{
					system = DesignSystem.Imperial;
				}
				else
				{
					system = DesignSystem.Metric;
				}
			}
			catch(Exception)
			{
			}
		}
		#endregion getDesignSystem

		#region getJointParameter
		/// <summary>
		/// try to find if the parameter exists in joint. If yes, then get it. Else, set it with default and return it
		/// </summary>
		/// <param name="pCurJoint">The current connection joint</param>
		/// <param name="sKey">the parameter's name</param>
		/// <param name="defaultValue">the parameter's type and default value</param>
		public static object getJointParameter(StressModuleJoint pCurJoint, string sKey, object defaultValue)
		{
			object retVal = defaultValue;
			bool bParamExists = false;
			try
			{
				// If the read succeeds, its result is returned even when bParamExists comes back
				// false. The default is returned and written to the joint only when the read
				// throws.
				retVal = pCurJoint.GetJointParam(sKey, ref bParamExists);
			}
			catch(Exception)
			{
				try
				{
					// A failure while writing the default is ignored, so the caller still receives
					// the default.
					pCurJoint.SetJointParam(defaultValue, sKey);
				}
				catch(Exception)
				{
				}
			}
			return retVal;
		}
		#endregion getJointParameter

		#region getJointNSAModuleSpecificData
		/// <summary>
		/// try to find if the parameter exists in joint. If yes, then get it. Else, set it with default and return it
		/// </summary>
		/// <param name="pCurJoint">The current connection joint</param>
		/// <param name="NSAModule">The current NSA module</param>
		/// <param name="sKey">the parameter's name</param>
		/// <param name="defaultValue">the parameter's type and default value</param>
		public static object getJointNSAModuleSpecificData(StressModuleJoint pCurJoint, INodeStressAppModule NSAModule, string sKey, object defaultValue)
		{
			object retVal = defaultValue;
			try
			{
				// If the read throws, the default is stored on the joint for this module and
				// returned. A second failure is ignored.
				retVal = pCurJoint.GetJointNSAModuleSpecificData(NSAModule, sKey);
			}
			catch(Exception)
			{
				try
				{
					pCurJoint.SetJointNSAModuleSpecificData(NSAModule, defaultValue, sKey);
				}
				catch(Exception)
				{
				}
			}
			return retVal;
		}
		#endregion getJointNSAModuleSpecificData
		
		#region getOvrdJointParameter
		/// <summary>
		/// read the joint parameter's Override value
		/// </summary>
		/// <param name="pCurSMRule">The Current Design Rule</param>
		/// <param name="atStr">The Current Attribute Name</param>
		/// <param name="param">The Current Attribute's value</param>
		public static bool getOvrdJointParameter(INodeStressAppModule pCurSMRule, string atStr, ref object param)
		{
			bool retVal = true;
			try
			{
				// The out value is left untouched on failure, and the method then returns false.
				param = pCurSMRule.Joint.GetOvrdJointParam(atStr);
			}
			catch(Exception)
			{
				retVal = false;
			}
			return retVal;
		}
		#endregion getOvrdJointParameter

		#region getOvrdJointAttribute
		public static bool getOvrdJointAttribute(INodeStressAppModule pCurSMRule, string atStr)
		{
			bool bOvr = false;
			try
			{
				// Only an attribute equal to 1 counts as overridden. Errors count as not
				// overridden.
				bOvr = pCurSMRule.Joint.GetOvrdJointParamAttr(atStr) == 1;
			}
			catch(Exception)
			{
			}
			return bOvr;
		}
		#endregion getOvrdJointAttribute

		#region getBeamUniformLoadEffort
		/// <summary>
		/// Overload of method to get the uniform load effort on beam's free end, only for matching std.(ASD/LRFD) 
		/// </summary>
		/// <param name="mainBeam">the column</param>
		/// <param name="secBeam">the beam</param>
		/// <param name="designStandard">pass out the current value</param>
		/// <param name="TRPlastic">Plastic shear</param>
		/// <param name="TRElastic">Elastic shear</param>
		/// <param name="VR">Normal force</param>
		/// <param name="MPlastic">Plastic Moment</param>
		/// <param name="MElastic">Elastic Moment</param>
        public static void getBeamUniformLoadEffort(IStraightBeam mainBeam, IStraightBeam secBeam, NAStandard designStandard, out double TRPlastic, out double TRElastic, out double VR, out double MPlastic, out double MElastic)
        {
            eBeamEnd secBeamEnd = default(eBeamEnd);
            secBeam.GetOuterCS((StraightBeam)mainBeam, ref secBeamEnd);
            IDesignEfforts secBeamEfforts = (IDesignEfforts)secBeam;

            // Any standard other than ASD reads the LRFD efforts.
            eDesignEffortsStandard standard = eDesignEffortsStandard.e_Lrfd;
            if (designStandard == NAStandard.ASD)
                standard = eDesignEffortsStandard.e_Asd;

            MPlastic = secBeamEfforts.get_MPlastic(standard);
            MElastic = secBeamEfforts.get_MElastic(standard);
            TRPlastic = secBeamEfforts.get_TRPlastic(standard);
            TRElastic = secBeamEfforts.get_TRElastic(standard);
            VR = secBeamEfforts.get_VR(standard);

            // The joint end is the secondary's end that meets the main beam. The stored
            // percentages run from 0 to 100, so for example 40 keeps 40% of the full-beam value.
            if (secBeamEnd == eBeamEnd.eBeamEnd_Start)
            {
                MPlastic = MPlastic * (secBeamEfforts.get_MPlasticStartPercentage(standard) / 100);
                MElastic = MElastic * (secBeamEfforts.get_MElasticStartPercentage(standard) / 100);
                TRPlastic = TRPlastic * (secBeamEfforts.get_TRPlasticStartPercentage(standard) / 100);
                TRElastic = TRElastic * (secBeamEfforts.get_TRElasticStartPercentage(standard) / 100);
                VR = VR * (secBeamEfforts.get_VRStartPercentage(standard) / 100);
            }
            else
            {
                MPlastic = MPlastic * (secBeamEfforts.get_MPlasticEndPercentage(standard) / 100);
                MElastic = MElastic * (secBeamEfforts.get_MElasticEndPercentage(standard) / 100);
                TRPlastic = TRPlastic * (secBeamEfforts.get_TRPlasticEndPercentage(standard) / 100);
                TRElastic = TRElastic * (secBeamEfforts.get_TRElasticEndPercentage(standard) / 100);
                VR = VR * (secBeamEfforts.get_VREndPercentage(standard) / 100);
            }
        }
        #endregion getBeamUniformLoadEffort
		
        #region getBeamUniformLoadEffort with Py
        /// <summary>
        /// Overload of method to get the uniform load effort on beam's free end, only for matching std.(ASD/LRFD) 
        /// </summary>
        /// <param name="mainBeam">the column</param>
        /// <param name="secBeam">the beam</param>
        /// <param name="designStandard">pass out the current value</param>
        /// <param name="TRPlastic">Plastic shear</param>
        /// <param name="TRElastic">Elastic shear</param>
        /// <param name="VR">Normal force</param>
        /// <param name="MPlastic">Plastic Moment</param>
        /// <param name="MElastic">Elastic Moment</param>
		/// <param name="PYielding">Yielding Force</param>
        public static void getBeamUniformLoadEffort(IStraightBeam mainBeam, IStraightBeam secBeam, NAStandard designStandard,
			out double TRPlastic, out double TRElastic, out double VR, out double MPlastic, out double MElastic,
			out double PYielding)
        {
            eBeamEnd secBeamEnd = default(eBeamEnd);
            secBeam.GetOuterCS((StraightBeam)mainBeam, ref secBeamEnd);
            IDesignEfforts secBeamEfforts = (IDesignEfforts)secBeam;

            eDesignEffortsStandard standard = eDesignEffortsStandard.e_Lrfd;
            if (designStandard == NAStandard.ASD)
                standard = eDesignEffortsStandard.e_Asd;

            MPlastic = secBeamEfforts.get_MPlastic(standard);
            MElastic = secBeamEfforts.get_MElastic(standard);
            TRPlastic = secBeamEfforts.get_TRPlastic(standard);
            TRElastic = secBeamEfforts.get_TRElastic(standard);
            VR = secBeamEfforts.get_VR(standard);
			PYielding = secBeamEfforts.get_PYielding(standard);

            // Same end selection as the overload above, with the yielding force scaled by its own
            // percentage.
            if (secBeamEnd == eBeamEnd.eBeamEnd_Start)
            {
				MPlastic = MPlastic * (secBeamEfforts.get_MPlasticStartPercentage(standard) / 100);
                MElastic = MElastic * (secBeamEfforts.get_MElasticStartPercentage(standard) / 100);
                TRPlastic = TRPlastic * (secBeamEfforts.get_TRPlasticStartPercentage(standard) / 100);
                TRElastic = TRElastic * (secBeamEfforts.get_TRElasticStartPercentage(standard) / 100);
                VR = VR * (secBeamEfforts.get_VRStartPercentage(standard) / 100);
                PYielding = PYielding * (secBeamEfforts.get_PYieldingStartPercentage(standard) / 100);
			}
            else
            {
                MPlastic = MPlastic * (secBeamEfforts.get_MPlasticEndPercentage(standard) / 100);
                MElastic = MElastic * (secBeamEfforts.get_MElasticEndPercentage(standard) / 100);
                TRPlastic = TRPlastic * (secBeamEfforts.get_TRPlasticEndPercentage(standard) / 100);
                TRElastic = TRElastic * (secBeamEfforts.get_TRElasticEndPercentage(standard) / 100);
                VR = VR * (secBeamEfforts.get_VREndPercentage(standard) / 100);
                PYielding = PYielding * (secBeamEfforts.get_PYieldingEndPercentage(standard) / 100);
			}
        }
        #endregion getBeamUniformLoadEffort with Py

		#region isMainBeamRotated
		/// <summary>
		/// Check if the beam core's direction is parallel to the column's flange's direction. If false then the beam is rotated 90
		/// </summary>
		/// <param name="mainBeam">The connection column</param>
		/// <param name="secBeam">The connection beam</param>
		/// <param name="bSecBeamFacesMainsWeb">flag raised if beam's web is parallel to the column's web direction</param>
		/// <param name="bOnMinAngleSide">flag raised in the case of clip angles where only the min angles is taken into account</param>
		public static void isMainBeamRotated(IBeam mainBeam, IBeam secBeam, out bool bSecBeamFacesMainsWeb, bool bOnMinAngleSide)
		{
			ICS3d csStart = null, csEnd = null;
			eBeamEnd start = default(eBeamEnd), end = default(eBeamEnd);
			// The origin of the secondary's cut at the main beam is the point where both local
			// frames are sampled. Frames taken elsewhere could differ on curved or twisted
			// members.
			secBeam.getCutOuterCS(false, mainBeam, ref csStart, ref csEnd, ref start, ref end, true);
			IPoint3d ptOnBeam = csStart.Origin;
			ICS3d mainBeamCS = mainBeam.getCSAtPoint(ptOnBeam);
			ICS3d secBeamCS = secBeam.getCSAtPoint(ptOnBeam);

			IVector3d vMainYAxis = mainBeamCS.YAxis;
			IVector3d vMainZAxis = mainBeamCS.ZAxis;
			IVector3d vSecXAxis = secBeamCS.XAxis;

			double dAngleY = vMainYAxis.GetAngle(vSecXAxis);
			double dAngleZ = vMainZAxis.GetAngle(vSecXAxis);
			// GetAngle returns values from 0 to PI. Folding them into 0 to PI/2 makes the test
			// ignore the axis sense, so opposite axes count as aligned.
			if (dAngleY > (PI / 2))
				dAngleY = PI - dAngleY;
			if (dAngleZ > (PI / 2))
				dAngleZ = PI - dAngleZ;

			// The two branches use opposite comparisons. With bOnMinAngleSide the flag is raised
			// when the secondary is closer to the main's Z axis, and otherwise when it is closer
			// to the Y axis. Equal angles raise the flag in both branches.
			if (bOnMinAngleSide)
			{
				//Smaller angle must be smaller than 45 deg. No matter got clip(s) on web or flange(s)
				if (dAngleY > dAngleZ)
					bSecBeamFacesMainsWeb = false;
				else
					bSecBeamFacesMainsWeb = true;
			}
			else
			{
				//Smaller angle must be smaller than 45 deg. No matter got clip(s) on web or flange(s)
				if (dAngleY < dAngleZ)
					bSecBeamFacesMainsWeb = false;
				else
					bSecBeamFacesMainsWeb = true;
			}
		}
		#endregion isMainBeamRotated

		#region getMiddlePoint
		/// <summary>
		/// Computes intersection point between stiffener plate's axis and main beam's outer surface
		/// </summary>
		/// <param name="ptStart">Starting point of stiffener plate</param>
		/// <param name="ptEnd">End point of stiffener plate</param>
		/// <param name="ptMiddle">Middle point pass out</param>
		public static void getMiddlePoint(IPoint3d ptStart, IPoint3d ptEnd, out IPoint3d ptMiddle)
		{
			ptMiddle = (IPoint3d)new Point3d();

			IVector3d vStartEnd = ptStart.Subtract(ptEnd);
			double dLength = vStartEnd.Length;

			ptMiddle.setFrom(ptStart);
			vStartEnd.Normalize();
			// Start minus end points back toward the end, so moving by minus half its length from
			// the start lands on the midpoint. Zero-length input relies on Normalize of a zero
			// vector.
			vStartEnd.Multiply(-dLength / 2);
			ptMiddle.Add(vStartEnd);
		}
		#endregion getMiddlePoint

		#region getCoordSystemForTopOfSecondary
		/// <summary>
		/// Computes a coordinate system based on physical one of secondary.
		/// First axis is along secondary
		/// Third axis is top outer surface's normal
		/// Second axis is along cross product of third with first
		/// This is usefull due to mixed up ins/out flag of secondary coordinate systems
		/// </summary>
		/// <param name="mainBeam">the main beam</param>
		/// <param name="secBeam">the secondary beam</param>
		/// <param name="cs">the coordinate system</param>
		public static void getCoordSystemForTopOfSecondary(IBeam mainBeam, IBeam secBeam, out CS3d cs)
		{
			cs = new CS3d();
			Vector3d xAxis = new Vector3d();
			Vector3d yAxis = new Vector3d();
			Vector3d zAxis = new Vector3d();
			Vector3d xDir = new Vector3d();
			Vector3d yDir = new Vector3d();
			Vector3d zDir = new Vector3d();

			xDir.Create(1.0, 0.0, 0.0);
			yDir.Create(0.0, 1.0, 0.0);
			zDir.Create(0.0, 0.0, 1.0);

			ICS3d csStart = null, csEnd = null;
			eBeamEnd start = default(eBeamEnd), end = default(eBeamEnd);
			secBeam.getCutOuterCS(true, mainBeam, ref csStart, ref csEnd, ref start, ref end, true);
			ICS3d secBeamPhysicalCS = secBeam.get_PhysicalCSAt(start);

			IVector3d vsecBeamPhysicalZAxis = secBeamPhysicalCS.ZAxis;

			double x = 0.0;
			double y = 0.0;
			double z = 0.0;
			double payload = 0.0;

			x = vsecBeamPhysicalZAxis.x;
			y = vsecBeamPhysicalZAxis.y;
			z = vsecBeamPhysicalZAxis.z;

			bool bPerpendicularToX = xDir.IsPerpendicularTo((Vector3d)vsecBeamPhysicalZAxis);
			bool bPerpendicularToY = yDir.IsPerpendicularTo((Vector3d)vsecBeamPhysicalZAxis);
			bool bPerpendicularToZ = zDir.IsPerpendicularTo((Vector3d)vsecBeamPhysicalZAxis);
			// The sign reference is the first global axis, checked in the order Z, Y, X, that is
			// not perpendicular to the profile's Z. Flipping the axis to make that component
			// positive gives a consistent "top" side regardless of the profile's own orientation.
			if (bPerpendicularToZ == false)
				payload = z;
			else if (bPerpendicularToY == false)
				payload = y;
			else
				payload = x;


			// The small negative threshold keeps components that are zero up to rounding from
			// flipping the axis.
			if (payload < -1e-8)
				vsecBeamPhysicalZAxis.Multiply(-1.0);

			vsecBeamPhysicalZAxis.Normalize();
			zAxis.setFrom((Vector3d)vsecBeamPhysicalZAxis);

			IVector3d vsecBeamPhysicalXAxis = secBeamPhysicalCS.XAxis;

			// At the Start end X is reversed so that it points the same way relative to the cut
			// for either end.
			if (start == eBeamEnd.eBeamEnd_Start)
				vsecBeamPhysicalXAxis.Multiply(-1.0);

			vsecBeamPhysicalXAxis.Normalize();
			xAxis.setFrom((Vector3d)vsecBeamPhysicalXAxis);

			// Y is built as Z cross X so the frame stays right-handed after any of the flips
			// above.
			yAxis = zAxis.CrossProduct(xAxis);
			yAxis.Normalize();

			// The origin and any other data come from the physical frame, and the three axes are
			// then replaced.
			cs.setFrom((CS3d)secBeamPhysicalCS);
			cs.XAxis = xAxis;
			cs.YAxis = yAxis;
			cs.ZAxis = zAxis;
		}
		#endregion getCoordSystemForTopOfSecondary

		#region getDefaultDBL
		/// <summary>
		/// Get default double value, based on db connectivity
		/// </summary>
		/// <param name="sKey">The default name</param>
		public static double getDefaultDBL(string sKey)
		{
			double defaultDBL = 0;
			string sTableName = "Default_DBL";
			string strSqlSelect = "SELECT " + sTableName + ".Value FROM " + sTableName + 
				" WHERE " + sTableName + ".Key = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.DEFAULT_DBL)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@Key", sKey ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						defaultDBL = objReader.GetDouble(0);
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return defaultDBL;
		}
	
		public static int getDefaultINT(string sKey)
		{
			int defaultINT = 0;
			string sTableName = "Default_INT";
			string strSqlSelect = "SELECT " + sTableName + ".Value FROM " + sTableName + 
				" WHERE " + sTableName + ".Key = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.DEFAULT_DBL)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@Key", sKey ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						defaultINT = objReader.GetInt32(0);
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return defaultINT;
		}

		public static string getDefaultSTR(string sKey)
		{
			string defaultSTR = "";
			string sTableName = "Default_STR";
			string strSqlSelect = "SELECT " + sTableName + ".Value FROM " + sTableName + 
				" WHERE " + sTableName + ".Key = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.DEFAULT_DBL)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@Key", sKey ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						defaultSTR = objReader.GetString(0);
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return defaultSTR;
		}
		#endregion getDefaultDBL

		#region beam infos getters
		#region getBeamInternalName
		/// <summary>
		/// build a concatenation of profile Type and Section. Will fill the database for mapping
		/// </summary>
		/// <param name="beam">current beam</param>
		public static string getBeamInternalName(IBeam beam)
		{
			string fullInternal, sSectionClass = null, sSectionName = null, sSectionDescriptionKeyword = null;
			IProfType profType = beam.getProfType();
			profType.getSectionClass(ref sSectionClass, ref sSectionDescriptionKeyword, ref sSectionName);
			// The separator must match the one searched for in splitBeamsInternalName.
			fullInternal = sSectionName + "#@§@#" + profType.getSectionName();
			return fullInternal;
		}
		#endregion getBeamInternalName
		
		/// <summary>
		/// split fullInternal into classInternal and sectionInternal
		/// </summary>
		/// <param name="fullInternal">double concatenation</param>
		/// <param name="classInternal">first item</param>
		/// <param name="sectionInternal">second</param>
		public static void splitBeamsInternalName(string fullInternal, out string classInternal, out string sectionInternal)
		{
			classInternal = "";
			sectionInternal = "";
			int nPos = -1;
			// The +5 below skips the five-character separator. A separator at position 0, or none
			// at all, leaves both outputs empty.
			nPos = fullInternal.IndexOf("#@§@#", 0);
			if (nPos > 0)
			{
				classInternal = fullInternal.Substring(0, nPos);
				sectionInternal = fullInternal.Substring(nPos + 5);
			}
		}

		/// <summary>
		/// get the beam's type: I, U, C, T, W (angle) etc.
		/// </summary>
		/// <param name="beam">the current beam</param>
		public static string getBeamType(IBeam beam)
		{
			string sSectionClass = null, sSectionDescriptionKeyword = null, sBeamType = null;
			IProfType profType = beam.getProfType();
			profType.getSectionClass(ref sBeamType, ref sSectionDescriptionKeyword, ref sSectionClass);
			return sBeamType;
		}
		#endregion beam infos getters

		#region getNextAvailableBoltDiameter
		/// <summary>
		/// get next available bolt diameter if dDiameter is not available
		/// </summary>
		/// <param name="sStandard">the std</param>
		/// <param name="sSet">the set</param>
		/// <param name="sMaterial">the material</param>
		/// <param name="dDiameter">the diameter to check</param>
		/// <param name="bFoundNewDiameter">pass out the fact that a new diameter was found</param>
		public static double getNextAvailableBoltDiameter(string sStandard, string sSet, string sMaterial, double dDiameter, out bool bFoundNewDiameter)
		{
			bFoundNewDiameter = false;
			double diameter = dDiameter;
			string sTableName = "SetOfBolts";
			string strSqlSelect = "SELECT " + sTableName + ".Diameter FROM " + sTableName + 
				" WHERE " + sTableName + ".Standard = ? And "
				+ sTableName + ".Set = ? And "
				+ sTableName + ".Material = ? And "
				+ sTableName + ".Diameter > " + doubleToString(dDiameter);

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.SETSOFBOLTS)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@Standard", sStandard ?? "");
				odbcCmd.Parameters.AddWithValue("@Set", sSet ?? "");
				odbcCmd.Parameters.AddWithValue("@Material", sMaterial ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					// Only the first row returned is used. When no larger diameter exists, the
					// input diameter comes back and the flag stays false.
					while (objReader.Read())
					{
						diameter = objReader.GetDouble(0);
						bFoundNewDiameter = true;
						break;
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return diameter;
		}
		#endregion getNextAvailableBoltDiameter

		#region useSituationParameter
		/// <summary>
		/// check if the parameter at Situation level is activated and if so use it
		/// </summary>
		/// <param name="pCurJoint">The current Join</param>
		/// <param name="atKey">the parameter's key</param>
		public static void useSituationParameter(StressModuleJoint pCurJoint, string atKey)
		{
			try
			{
				// The situation-level value is copied into the joint parameter only when its
				// override attribute is 1. Any failure leaves the joint parameter unchanged.
				if (pCurJoint.GetOvrdJointParamAttr(atKey) == 1)
				{
					pCurJoint.SetJointParam(pCurJoint.GetOvrdJointParam(atKey), atKey);
				}
			}
			catch (Exception)
			{
			}
		}
		#endregion useSituationParameter

		#region getMappedNominalDepth
		/// <summary>
		/// get the beam's profile nominal depth from AISC_Configuration_XML
		/// to show up in parameters dialogs, as IPE80 actual depth may be 79.7
		/// </summary>
		/// <param name="beam">the current beam</param>
		public static double getMappedNominalDepth(IBeam beam, DesignSystem currDesignSystem)
		{
			double dBeamDepthImp, dBeamDepthMet, dBeamDepth;
			string sBeamProfileInternalName = getBeamInternalName(beam);
			// The internal name is the same class#@§@#section key that the mapping table is
			// searched by.
			dBeamDepthImp = beam.getProfType().getGeometricalData(eProfCommonData.ProfCommonData_d);
			dBeamDepthMet = dBeamDepthImp;
			string sTableName = "AISC_MapProfileNameToNominalDepth";
			string strSqlSelect = "SELECT " + sTableName + ".NominalDepth_Imperial, " + sTableName + ".NominalDepth_Metric" + 
				" FROM " + sTableName + " WHERE " + sTableName + ".ProfileInternalName = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand odbcCmd = new OdbcCommand(strSqlSelect, odbcConn);
				odbcCmd.Parameters.AddWithValue("@ProfileInternalName", sBeamProfileInternalName ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = odbcCmd.ExecuteReader();
					while (objReader.Read())
					{
						dBeamDepthImp = objReader.GetDouble(0);
						dBeamDepthMet = objReader.GetDouble(1);
						break;
					}
				 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}

			// The nominal depths come from the mapping table. When no row matches, both fall back
			// to the profile's actual depth.
			if (currDesignSystem == DesignSystem.Imperial)
				dBeamDepth = dBeamDepthImp;
			else
				dBeamDepth = dBeamDepthMet;
			
			return dBeamDepth;
		}
		#endregion getMappedNominalDepth

		#region getSecBeamIndex
		/// <summary>
		/// reads the secondary beam index from the character at position 5 of the loading name
		/// </summary>
		/// <param name="strLoadingName">the combination of effort set and loading name</param>
		/// <returns>the secondary beam index, 1 if the name is too short</returns>
		public static int getSecBeamIndex(string strLoadingName)
		{
			int nIndex = 0;
			// Names of five characters or fewer, such as "ESN_1", fall back to beam 1 without
			// reading any digit.
			if (strLoadingName.Length > 5)
			{
				try
				{
					// Only the single character at index 5 is read. A non-digit there leaves
					// nIndex at 0, and a multi-digit index is cut to its first digit.
					Int32.TryParse(strLoadingName[5].ToString(), out nIndex);
				}
				catch(Exception)
				{
				}
			}
			else
				return 1; //if the format is not as ESN_1 etc. return 1 for first beam
			return nIndex;
		}
		#endregion

		#region computeTheEfforts
		/// <summary>
		/// read the uniform load types torsors for bending and thrust forces
		/// </summary>
		/// <param name="dfEffT">shear force</param>
		/// <param name="dfEffN">normal force</param>
		/// <param name="dfEffM">bending moment</param>
		/// <param name="nBeamIndex">the secondary beam index, as in ESN_BeamIndex</param>
		public static void computeTheEfforts(StressModuleJoint pCurJoint, IJointLoadingCases spJointLoadingCases,
			bool bUseDetailedTorsors, ref double dfEffM, ref double dfEffN, ref double dfEffT, int nBeamIndex)
		{
			string dfEffortObjectId = "";
			string dfEffortObjectName = "";

			long NbEffortsSets = 0;
			try
			{
				NbEffortsSets = pCurJoint.GetNodeInputObjectIds(pCurJoint.InputObjects[nBeamIndex], ref dfEffortObjectId, ref dfEffortObjectName);
				if (NbEffortsSets >= 1)
				{
					int iNbSet = pCurJoint.GetNodeEffortSetsLengthAtId(dfEffortObjectId);
					// Every effort set overwrites the same three outputs, so only the last set of
					// the node survives this loop. Fx maps to the normal force, Fz to shear and My
					// to moment.
					for (int i = 0; i <  iNbSet; i++)
					{
						EffortSet pEffortSet = pCurJoint.GetNodeEffortSetAtId(dfEffortObjectId, i);
						dfEffN = pEffortSet.Fx;
						dfEffT = pEffortSet.Fz;
						dfEffM = pEffortSet.My;
					}
				}
			}
			catch(Exception)
			{
			}
			
			//now, process the jointLoadingCases reading the jointEfforts
			try
			{
				if ((spJointLoadingCases != null) && (spJointLoadingCases.Count > 0))
				{
					for (int i = 0; i < spJointLoadingCases.Count; i++)
					{
						IJointLoadingCase pJointLoadingCase = spJointLoadingCases[i];
						IJointEfforts pJointEffortsCollection = pJointLoadingCase.JointEfforts;
						string jointLoadingCaseName =  pJointLoadingCase.Name;

						string jointEffortNameForMaxTorsor = "SimpleMaxTorsor";

						// Beam index 2 or 3 selects the max torsor case suffixed with that index.
						// Any other index keeps the unsuffixed name.
						if (nBeamIndex == 2)
							jointEffortNameForMaxTorsor = "SimpleMaxTorsor2";
						if (nBeamIndex == 3)
							jointEffortNameForMaxTorsor = "SimpleMaxTorsor3";

						if (pJointEffortsCollection != null)
						{
							// Cases are scanned in collection order, and each match overwrites the
							// outputs, so the last matching case wins. A match here also overrides
							// whatever the node effort sets wrote above.
							if ((jointLoadingCaseName == jointEffortNameForMaxTorsor) && (pJointEffortsCollection.Count == 3))
							{
								// Each SimpleMaxTorsor case holds exactly three efforts in the
								// order moment, normal, shear. A collection of any other size is
								// skipped, so the earlier values stay.
								dfEffM = (double)(pJointEffortsCollection[0]).value; //see ASTModel_V5_R17_SE _FR.pdf
								dfEffN = (double)(pJointEffortsCollection[1]).value;
								dfEffT = (double)(pJointEffortsCollection[2]).value;
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}

			//if checkbox pDetailedTorsorsCheck is enabled and the value of AutomaticValues is 0 ( = no = detailed torsors not computed)
			//in this case, get EffortsSets specifically for this beamIndex
			try
			{
				// This third pass runs last, so when detailed torsors are on, a per-beam case
				// replaces both the node effort set and the SimpleMaxTorsor values.
				if (bUseDetailedTorsors)
				{
					if ((spJointLoadingCases != null) && (spJointLoadingCases.Count > 0))
					{
						for (int i = 0; i < spJointLoadingCases.Count; i++)
						{
							IJointLoadingCase pJointLoadingCase = spJointLoadingCases[i];
							IJointEfforts pJointEffortsCollection = pJointLoadingCase.JointEfforts;
							string jointLoadingCaseName =  pJointLoadingCase.Name;

							string jointEffortNameForMaxTorsor = "SimpleMaxTorsor";
							string jointEffortNameForMaxTorsor2 = "SimpleMaxTorsor2";
							string jointEffortNameForMaxTorsor3 = "SimpleMaxTorsor3";

							int nBeamIndexInPlrs = getSecBeamIndex(jointLoadingCaseName);
							if (pJointEffortsCollection != null)
							{
								// Per-beam cases are recognised by the digit read from the case
								// name. The three SimpleMaxTorsor names are excluded explicitly,
								// because their own digit can collide with a beam index.
								if ((nBeamIndexInPlrs == nBeamIndex) && (jointLoadingCaseName != jointEffortNameForMaxTorsor) && 
									(jointLoadingCaseName != jointEffortNameForMaxTorsor2) && (jointLoadingCaseName != jointEffortNameForMaxTorsor3)
									&& (pJointEffortsCollection.Count == 3))
								{
									dfEffM = (double)(pJointEffortsCollection[0]).value; //see ASTModel_V5_R17_SE _FR.pdf
									dfEffN = (double)(pJointEffortsCollection[1]).value;
									dfEffT = (double)(pJointEffortsCollection[2]).value;
								}
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// overload to return array of efforts
		/// </summary>
		/// <param name="pCurJoint"></param>
		/// <param name="spJointLoadingCases"></param>
		/// <param name="bUseDetailedTorsors"></param>
		/// <param name="dfEffT"></param>
		/// <param name="dfEffN"></param>
		/// <param name="dfEffM"></param>
		/// <param name="sCaseName"></param>
		/// <param name="nBeamIndex"></param>
		public static void computeTheEfforts(StressModuleJoint pCurJoint, IJointLoadingCases spJointLoadingCases,
			bool bUseDetailedTorsors, out double[] dfEffM, out double[] dfEffN, out double[] dfEffT, out string[] sCaseName,
			int nBeamIndex)
		{
			string dfEffortObjectId = "";
			string dfEffortObjectName = "";

			long NbEffortsSets = 0;
			ArrayList TorsorMx = new ArrayList();
			ArrayList TorsorFx = new ArrayList();
			ArrayList TorsorFz = new ArrayList();
			ArrayList TorsorName = new ArrayList();

			try
			{
				if (bUseDetailedTorsors)
				{
					NbEffortsSets = pCurJoint.GetNodeInputObjectIds(pCurJoint.InputObjects[nBeamIndex], ref dfEffortObjectId, ref dfEffortObjectName);
					if (NbEffortsSets >= 1)
					{
						int iNbSet = pCurJoint.GetNodeEffortSetsLengthAtId(dfEffortObjectId);
						for (int i = 0; i <  iNbSet; i++)
						{
							EffortSet pEffortSet = pCurJoint.GetNodeEffortSetAtId(dfEffortObjectId, i);
							TorsorName.Add(pEffortSet.LoadingCase);
							TorsorFx.Add(pEffortSet.Fx);
							TorsorFz.Add(pEffortSet.Fz);
							TorsorMx.Add(pEffortSet.My);
						}
					}
				}
			}
			catch(Exception)
			{
			}
			
			//now, process the jointLoadingCases reading the jointEfforts
			try
			{
				// The max torsor cases are collected only when detailed torsors are off. The node
				// effort sets and the per-beam cases are collected only when they are on, so each
				// result list comes from one source family.
				if ((spJointLoadingCases != null) && (bUseDetailedTorsors == false) && (spJointLoadingCases.Count > 0))
				{
					for (int i = 0; i < spJointLoadingCases.Count; i++)
					{
						IJointLoadingCase pJointLoadingCase = spJointLoadingCases[i];
						IJointEfforts pJointEffortsCollection = pJointLoadingCase.JointEfforts;
						string jointLoadingCaseName =  pJointLoadingCase.Name;

						string jointEffortNameForMaxTorsor = "SimpleMaxTorsor";

						// Bracing joints keep the unsuffixed SimpleMaxTorsor for beam index 2. The
						// name check is case-insensitive because of ToLower.
						if (nBeamIndex == 2 && !pCurJoint.JointName.ToLower().StartsWith("bracing"))
							jointEffortNameForMaxTorsor = "SimpleMaxTorsor2";
						if (nBeamIndex == 3)
							jointEffortNameForMaxTorsor = "SimpleMaxTorsor3";

						if (pJointEffortsCollection != null)
						{
							if ((jointLoadingCaseName == jointEffortNameForMaxTorsor) && (pJointEffortsCollection.Count == 3))
							{
								TorsorName.Add(pJointLoadingCase.Name);
								TorsorMx.Add((double)(pJointEffortsCollection[0]).value);
								TorsorFx.Add((double)(pJointEffortsCollection[1]).value);
								TorsorFz.Add((double)(pJointEffortsCollection[2]).value);
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}

			//if checkbox pDetailedTorsorsCheck is enabled and the value of AutomaticValues is 0 ( = no = detailed torsors not computed)
			//in this case, get EffortsSets specifically for this beamIndex
			try
			{
				char[] chSeparators = {'#', '@'};
				if (bUseDetailedTorsors)
				{
					if ((spJointLoadingCases != null) && (spJointLoadingCases.Count > 0))
					{
						for (int i = 0; i < spJointLoadingCases.Count; i++)
						{
							IJointLoadingCase pJointLoadingCase = spJointLoadingCases[i];
							IJointEfforts pJointEffortsCollection = pJointLoadingCase.JointEfforts;
							string jointLoadingCaseName =  pJointLoadingCase.Name;

							string jointEffortNameForMaxTorsor = "SimpleMaxTorsor";
							string jointEffortNameForMaxTorsor2 = "SimpleMaxTorsor2";
							string jointEffortNameForMaxTorsor3 = "SimpleMaxTorsor3";

							int nBeamIndexInPlrs = getSecBeamIndex(jointLoadingCaseName);
							
							// For bracing joints every per-beam case is treated as belonging to
							// beam index 2, whatever digit its name carries.
							if (pCurJoint.JointName.ToLower().StartsWith("bracing"))
								nBeamIndexInPlrs = 2;
							if (pJointEffortsCollection != null)
							{
								if ((nBeamIndexInPlrs == nBeamIndex) && (jointLoadingCaseName != jointEffortNameForMaxTorsor) && 
									(jointLoadingCaseName != jointEffortNameForMaxTorsor2) && (jointLoadingCaseName != jointEffortNameForMaxTorsor3)
									&& (pJointEffortsCollection.Count == 3))
								{
									// The reported case name is the last token after splitting on
									// '#' and '@'. For example, "ESN_2#@Dead" gives "Dead". A name
									// without separators is used whole.
									string[] words = pJointLoadingCase.Name.Split(chSeparators);
									TorsorName.Add(words[words.Length - 1]);
									TorsorMx.Add((double)(pJointEffortsCollection[0]).value);
									TorsorFx.Add((double)(pJointEffortsCollection[1]).value);
									TorsorFz.Add((double)(pJointEffortsCollection[2]).value);
								}
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}

			// All four arrays take the moment list's length. Every collection step adds to the
			// four lists together, so the lengths match.
			dfEffM = new double[TorsorMx.Count];
			dfEffN = new double[TorsorMx.Count];
			dfEffT = new double[TorsorMx.Count];
			sCaseName = new string[TorsorMx.Count];

			// If parsing fails partway, the remaining entries stay 0.0, or null for names, and the
			// arrays keep their full length.
			try
			{
				for (int i = 0; i < TorsorMx.Count; i++)
				{
					sCaseName[i] = TorsorName[i].ToString();
					dfEffM[i] = double.Parse(TorsorMx[i].ToString());
					dfEffN[i] = double.Parse(TorsorFx[i].ToString());
					dfEffT[i] = double.Parse(TorsorFz[i].ToString());
				}
			}
			catch(Exception)
			{
			}
		}
		#endregion computeTheEfforts

		#region setProfileData
		public static void setProfileData(IBeam beam, ref ProfileData profData)
		{
			IProfType profType = beam.getProfType();

			profData.H = profType.getGeometricalData(eProfCommonData.ProfCommonData_d);
			profData.W = profType.getGeometricalData(eProfCommonData.ProfCommonData_bf);
			profData.tw = profType.getGeometricalData(eProfCommonData.ProfCommonData_tw);
			profData.tf = profType.getGeometricalData(eProfCommonData.ProfCommonData_tf);
			// k is taken as flange thickness plus root radius.
			profData.k = profType.getGeometricalData(eProfCommonData.ProfCommonData_tf) + profType.getGeometricalData(eProfCommonData.ProfCommonData_r);

			//get profile types
			profData.SectionType = Utils.getBeamType(beam);
		}
		#endregion setProfileData

		#region getBoltTensileStress
		/// <summary>
		/// Gets Nominal Stress based on bolt std chosen
		/// </summary>
		/// <param name="sBoltStandard"> A325/A490 etc. </param>
		/// <param name="boltTensileStress"> Nominal Tensile Stress out value </param>
		public static void getBoltTensileStress(string sBoltStandard, out double boltTensileStress)
		{
			boltTensileStress = 0.620528;
			string sTableName = "AISC_BoltTensileStress";
			string strSqlSelect = "SELECT " + sTableName + ".NominalTensileStress" + 
				" FROM " + sTableName + " WHERE " + sTableName + ".Standard = ?";

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				objCommand.Parameters.AddWithValue("@Standard", sBoltStandard ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						// The tensile stress is scaled by 0.001 only when a row is found. The
						// fallback value is returned as it stands.
						boltTensileStress = objReader.GetDouble(0) * 0.001; // in kN/mm^2
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
		}
		#endregion getBoltTensileStress

		#region math_functions
		/// <summary>
		/// returns the minimal value of an array
		/// </summary>
		/// <param name="array">The array of double that to look into</param>
		public static double MinDoubleValue(double[] array)
		{
			// The array must hold at least one element, because an empty array throws here.
			double minProfRadius = array[0];
			for (int i = 1; i < array.Length; i++)
			{
				minProfRadius = Math.Min(minProfRadius, array[i]);
			}
			return minProfRadius;
		}

		/// <summary>
		/// returns the maximal value of an array
		/// </summary>
		/// <param name="array">The array of double that to look into</param>
		public static double MaxDoubleValue(double[] array)
		{
			// The array must hold at least one element, because an empty array throws here.
			double maxProfRadius = array[0];
			for (int i = 1; i < array.Length; i++)
			{
				maxProfRadius = Math.Max(maxProfRadius, array[i]);
			}
			return maxProfRadius;
		}

		public static double getSectionModulus(IBeam beam, double dfTopCut, double dfBottomCut)
		{
			IProfType profType = beam.getProfType() as IProfType;
			AugPolygon3d pPolyGon = (AugPolygon3d)profType.getOuterAugPolygon(true, 0, false, false);

			//create 2 clip boxes to cut off upper/lower parts according to the stiff/shoe vertical cuts
			//of the section. If there are none, don't bother.
			AugPolygon3d pClipPolyTop = new AugPolygon3d();
			AugPolygon3d pClipPolyBottom = new AugPolygon3d();
			AugPolygonsArray aSubtractResult;
			var sectionPoints = pPolyGon.Vertices;


			//clip top polygon
			if ((dfTopCut > 0) && (Equals(dfTopCut, 0) == false))
			{
				Point3d pPointT1 = new Point3d();
				Point3d pPointT2 = new Point3d();
				Point3d pPointT3 = new Point3d();
				Point3d pPointT4 = new Point3d();
				// The clip box overhangs the profile by 1.0 on three sides so the subtraction cuts
				// cleanly through the outline. Its lower edge sits dfTopCut below the top. For
				// example, a 300 deep section with a 50 cut keeps the lower 250.
				pPointT1.Create((pPolyGon.Extents.MaxPoint).x + 1.0, (pPolyGon.Extents.MaxPoint).y + 1.0, 0.0);
				pPointT2.Create((pPolyGon.Extents.MinPoint).x - 1.0, (pPolyGon.Extents.MaxPoint).y + 1.0, 0.0);
				pPointT3.Create((pPolyGon.Extents.MinPoint).x - 1.0, (pPolyGon.Extents.MaxPoint).y - dfTopCut, 0.0);
				pPointT4.Create((pPolyGon.Extents.MaxPoint).x + 1.0, (pPolyGon.Extents.MaxPoint).y - dfTopCut, 0.0);
				pClipPolyTop.AppendVertex(pPointT1);
				pClipPolyTop.AppendVertex(pPointT2);
				pClipPolyTop.AppendVertex(pPointT3);
				pClipPolyTop.AppendVertex(pPointT4);
				aSubtractResult = (AugPolygonsArray)pPolyGon.Subtract(pClipPolyTop, 0.0);
				// Only the first resulting polygon is kept. A cut that split the section into
				// several pieces would drop the rest.
				pPolyGon = (AugPolygon3d)aSubtractResult[0];
			}

			//clip bottom polygon
			if ((dfBottomCut > 0) && (Equals(dfBottomCut, 0) == false))
			{
				Point3d pPointB1 = new Point3d();
				Point3d pPointB2 = new Point3d();
				Point3d pPointB3 = new Point3d();
				Point3d pPointB4 = new Point3d();
				// The bottom box is built from the already top-clipped extents, so the two cuts
				// are measured from the current top and bottom edges in turn.
				pPointB1.Create((pPolyGon.Extents.MinPoint).x - 1.0, (pPolyGon.Extents.MinPoint).y - 1.0, 0.0);
				pPointB2.Create((pPolyGon.Extents.MaxPoint).x + 1.0, (pPolyGon.Extents.MinPoint).y - 1.0, 0.0);
				pPointB3.Create((pPolyGon.Extents.MaxPoint).x + 1.0, (pPolyGon.Extents.MinPoint).y + dfBottomCut, 0.0);
				pPointB4.Create((pPolyGon.Extents.MinPoint).x - 1.0, (pPolyGon.Extents.MinPoint).y + dfBottomCut, 0.0);
				pClipPolyBottom.AppendVertex(pPointB1);
				pClipPolyBottom.AppendVertex(pPointB2);
				pClipPolyBottom.AppendVertex(pPointB3);
				pClipPolyBottom.AppendVertex(pPointB4);
				aSubtractResult = (AugPolygonsArray)pPolyGon.Subtract(pClipPolyBottom, 0.0);
				pPolyGon = (AugPolygon3d)aSubtractResult[0];
			}

			double Ix, Iy, J;
			Point3d ptCenterOfMass;
			pPolyGon.GetMomentsOfInertia(out Ix, out Iy, out J, out ptCenterOfMass);
			// The section modulus divides Ix by the larger distance from the centroid to an outer
			// fibre, so the extreme fibre governs. For example, Ix=1000 with fibre distances 12
			// and 8 gives 1000/12.
			double dfMaxHalfNeutralFiber = Math.Max((pPolyGon.Extents.MaxPoint).y - ptCenterOfMass.y, ptCenterOfMass.y - (pPolyGon.Extents.MinPoint).y);

			return (Ix / dfMaxHalfNeutralFiber);
		}
		#endregion math_functions

		#region vertical_bracing_functions
		/// <summary>
		/// function to compute the inertial moment with whitmore line and gusset plate
		/// </summary>
		/// <returns>The inertial moment</returns>
		public static double getInertialMoment4Bracing(double dWhitmoreLength, double dWhitmoreOffset, 
			double dStiff1Length, double dStiff2Length, double dThicknessGusset, double dStiffThickness)
		{
			double dfReturnVal = 0;
			#region definition_of_x_coords
			Point3d ppt0 = new Point3d();
			Point3d ppt1 = new Point3d();
			Point3d ppt2 = new Point3d();
			Point3d ppt3 = new Point3d();
			Point3d ppt0_offset = new Point3d();
			Point3d ppt1_offset = new Point3d();
			Point3d ppt2_s1 = new Point3d(); 
			Point3d ppt3_s1 = new Point3d();
			Point3d ppt0_offset_s2 = new Point3d();
			Point3d ppt1_offset_s2 = new Point3d();
			Point3d ppt2_s2 = new Point3d(); 
			Point3d ppt3_s2 = new Point3d();
			AugPolygon3d pPolyGon = new AugPolygon3d();
			#endregion definition_of_x_coords

			//coordinates
			ppt0.Create(dThicknessGusset, 0.0, 0.0); //x = right max
			ppt1.Create(0.0, 0.0, 0.0); //x = left max zero
			ppt2.Create(0.0, dWhitmoreLength, 0.0); //x = left max
			ppt3.Create(dThicknessGusset, dWhitmoreLength, 0.0); //x = right max
			ppt0_offset.Create(dThicknessGusset, dWhitmoreOffset, 0.0);         //x = right min
			ppt1_offset.Create(dThicknessGusset, dWhitmoreOffset + dStiffThickness, 0.0); //x = right min

			//stiffner 1
			ppt2_s1.Create(dThicknessGusset + dStiff1Length, dWhitmoreOffset, 0.0); //x = right max
			ppt3_s1.Create(dThicknessGusset + dStiff1Length, dWhitmoreOffset + dStiffThickness, 0.0); //x = right max
			ppt0_offset_s2.Create(0.0, dWhitmoreOffset, 0.0);         //x = left max
			ppt1_offset_s2.Create(0.0, dWhitmoreOffset + dStiffThickness, 0.0); //x = left max

			//stiffner 2
			ppt2_s2.Create(-dStiff2Length, dWhitmoreOffset, 0.0); //x = left min
			ppt3_s2.Create(-dStiff2Length, dWhitmoreOffset + dStiffThickness, 0.0); //x = left min

			//define the polygon so it's like 
			//   __          __
			//  |  |________|  |
			//  |______________|
			//     '-offset'

			//strategy: create polygon, always going counterclockwise, starting from whitmore geometry.
			//don't reset or destroy to aug polygon, as reaffect shape not updating the object. 
			if ((dStiff1Length < Epsilon) && (dStiff2Length < Epsilon))
			{
				pPolyGon.AppendNewVertex(ppt0, null, false);
				pPolyGon.AppendNewVertex(ppt1, null, false);
				pPolyGon.AppendNewVertex(ppt2, null, false);
				pPolyGon.AppendNewVertex(ppt3, null, false);
			}
			else if (dStiff2Length < Epsilon)
			{
				pPolyGon.AppendNewVertex(ppt0, null, false);
				pPolyGon.AppendNewVertex(ppt1, null, false);
				pPolyGon.AppendNewVertex(ppt2, null, false);
				pPolyGon.AppendNewVertex(ppt3, null, false);
				pPolyGon.AppendNewVertex(ppt1_offset, null, false);
				pPolyGon.AppendNewVertex(ppt3_s1, null, false);
				pPolyGon.AppendNewVertex(ppt2_s1, null, false);
				pPolyGon.AppendNewVertex(ppt0_offset, null, false);
			}
			else if (dStiff1Length < Epsilon)
			{
				pPolyGon.AppendNewVertex(ppt1, null, false);
				pPolyGon.AppendNewVertex(ppt0, null, false);
				pPolyGon.AppendNewVertex(ppt3, null, false);
				pPolyGon.AppendNewVertex(ppt2, null, false);
				pPolyGon.AppendNewVertex(ppt1_offset_s2, null, false);
				pPolyGon.AppendNewVertex(ppt3_s2, null, false);
				pPolyGon.AppendNewVertex(ppt2_s2, null, false);
				pPolyGon.AppendNewVertex(ppt0_offset_s2, null, false);
			}
			else
			{
				pPolyGon.AppendNewVertex(ppt0, null, false);
				pPolyGon.AppendNewVertex(ppt1, null, false);
				pPolyGon.AppendNewVertex(ppt0_offset_s2, null, false);
				pPolyGon.AppendNewVertex(ppt2_s2, null, false);
				pPolyGon.AppendNewVertex(ppt3_s2, null, false);
				pPolyGon.AppendNewVertex(ppt1_offset_s2, null, false);
				pPolyGon.AppendNewVertex(ppt2, null, false);
				pPolyGon.AppendNewVertex(ppt3, null, false);
				pPolyGon.AppendNewVertex(ppt1_offset, null, false);
				pPolyGon.AppendNewVertex(ppt3_s1, null, false);
				pPolyGon.AppendNewVertex(ppt2_s1, null, false);
				pPolyGon.AppendNewVertex(ppt0_offset, null, false);
			}
			// Reinitialize must run after the vertices are appended, before validity and inertia
			// are queried.
			pPolyGon.Reinitialize(true);

			// An invalid polygon returns 0.0. The value returned is the second inertia output of
			// GetMomentsOfInertia.
			if (pPolyGon.Validity == ePolyValidity.eValid)
			{
				Point3d pCG;
				double J, dMin;
				pPolyGon.GetMomentsOfInertia(out J, out dfReturnVal, out dMin, out pCG);
			}

			return dfReturnVal;
		}
		#endregion vertical_bracing_functions

		/// <summary>
		/// Get ClipAngle Gauge-values
		/// </summary>
		/// <param name="nGaugeType">The Gauge Type - eClipAngleGaugeTypes</param>
		public static void GetGaugeValues4ClipAngles(int nGaugeType, out string sAngleClass,  out string sAngleSize, out int nLongLegSide,
			out int nWeldedAt, out int nUseColumnGaugeLines, out double dfGaugeDistAtMain, out double dfGaugeDistAtSec, 
			out int nBoltColumnsOnMain, out int nBoltColumnsOnSec, out double dfSpacingOnMain, out double dfSpacingOnSec)
		{
			 //default values:
			sAngleClass = "AISC Angle equal";
			sAngleSize = "L6X6X1/2";
			nLongLegSide = 1;
			nWeldedAt = 0;
			nUseColumnGaugeLines = 1;
			dfGaugeDistAtMain = 76.2;
			dfGaugeDistAtSec = 76.2;
			nBoltColumnsOnMain = 2;
			nBoltColumnsOnSec = 2;
			dfSpacingOnMain = 76.2;
			dfSpacingOnSec = 76.2;

			string sTableName = "AISC_GaugeSettingsForClipAngle";
			string strSqlSelect = "SELECT " + sTableName + ".AngleClass, " + sTableName + ".AngleSize, " +
				sTableName + ".LongLegSide, " + sTableName + ".WeldedAt, " +
				sTableName + ".UseColumnGaugeLines, " + sTableName + ".GaugeDistanceAtMain, " +
				sTableName + ".GaugeDistanceAtSec, " + sTableName + ".BoltColumnsPerCleatAtMain, " +
				sTableName + ".BoltColumnsPerCleatAtSec, " + sTableName + ".IntermDistOnMain, " + sTableName + ".IntermDistOnSec" +
				" FROM " + sTableName + " WHERE " + sTableName + ".Key = " + nGaugeType;
			
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						sAngleClass = objReader.GetString(0);
						sAngleSize = objReader.GetString(1);
						// These columns are read as 16-bit integers and widened to int.
						nLongLegSide = objReader.GetInt16(2);
						nWeldedAt = objReader.GetInt16(3);
						nUseColumnGaugeLines = objReader.GetInt16(4);
						dfGaugeDistAtMain = objReader.GetDouble(5);
						dfGaugeDistAtSec = objReader.GetDouble(6);
						nBoltColumnsOnMain = objReader.GetInt16(7);
						nBoltColumnsOnSec = objReader.GetInt16(8);
						dfSpacingOnMain = objReader.GetDouble(9);
						dfSpacingOnSec = objReader.GetDouble(10);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
		}

		/// <summary>
		/// Get ClipAngle GaugeType as !!!Int ID from string Mapping!!! from the database.
		/// </summary>
		/// <param name="bColumnBeamPosition">Parameter is switching between picking positions "column-starts-with" or "beam-on-beam-starts-with". true = columnbeam, false = beamtobeam</param>
		public static int GetGaugeType4ClipAngles(bool bColumnBeamPosition)
		{
			 //default values:
			string strPosition = "ColumnBeamPositionStartsWith";
			if (!bColumnBeamPosition)
				strPosition = "BeamBeamPositionStartsWith";
			int nGaugeTypeIndex = 0;

			string sTableName = "AISC_SettingsForClipAngle_PositionDefaults";
			// Key 0 is the single defaults row, and the column name is chosen from the position
			// flag.
			string strSqlSelect = "SELECT " + sTableName + "." + strPosition + " FROM " + sTableName + " WHERE " + sTableName + ".Key = " + 0;
			
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						nGaugeTypeIndex = objReader.GetInt32(0);
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}

			return nGaugeTypeIndex;
		}

		#region combined_forces
		/// <summary>
		/// Computes the angle (in degrees) between the combined shear/axial force of the secondary beam and the shear direction
		/// </summary>
		/// <param name="mainBeam">the main beam</param>
		/// <param name="secBeam">the secondary beam</param>
		/// <param name="bBoltsDirSameAsSecBeamZ">true if the bolts direction is the secondary's Z axis</param>
		/// <param name="dPu">axial force</param>
		/// <param name="dVu">shear force</param>
		/// <param name="dAlpha">pass out the angle in degrees</param>
		public static void getCombinedForcesAngleAtSecondary(IBeam mainBeam, IBeam secBeam, bool bBoltsDirSameAsSecBeamZ, double dPu, double dVu, out double dAlpha)
		{
			dAlpha = 0.0;
			ICS3d csSecCutA = null, csSecCutB = null;
			eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
			secBeam.getCutOuterCS(false, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);

			// shear force, pointing downwards
			IVector3d vShear = secBeam.PhysicalCSMid.ZAxis;
			vShear.Normalize();
			// The shear is flipped to point downward in global Z, so a positive dVu acts downward
			// whatever way the profile's Z axis points.
			if (vShear.z > 0)
				vShear.Multiply(-1.0);
			vShear.Multiply(dVu);

			// axial force
			IVector3d vAxial = secBeam.PhysicalCSMid.XAxis;
			vAxial.Normalize();
			// At the Start end the beam's X axis points away from the main beam, so it is reversed
			// to give the axial force an outward sense.
			if (beamEndSecA == eBeamEnd.eBeamEnd_Start)
				vAxial.Multiply(-1.0);
			vAxial.Multiply(dPu);

			IVector3d vCombined = (IVector3d)new Vector3d();
			// A zero axial force would add a zero vector, so the shear is copied directly. The
			// angle is then 0 degrees.
			if (!Equals(dPu, 0.0))
				vCombined = vShear.Add(vAxial);
			else
				vCombined.setFrom(vShear);

			if (bBoltsDirSameAsSecBeamZ)
			{
				// When the bolts already run along the secondary's Z axis, the angle is measured
				// against the full shear vector without projecting onto the cut.
				dAlpha = vCombined.GetAngle(vShear);
				dAlpha = dAlpha * (180.0 / PI);
				return;
			}

			// project the shear direction on the cut plane
			IPlane pCutPlane = (IPlane)new plane();
			pCutPlane.CreateFromPointAndNormal(csSecCutA.Origin, csSecCutA.ZAxis);
			IVector3d vShearOnPlane = (IVector3d)new Vector3d();
			vShearOnPlane.setFrom(vShear);
			// The shear is projected onto the cut plane so the angle is measured within the plate
			// face. The result is converted from radians using the class PI.
			vShearOnPlane.Project(pCutPlane);
			dAlpha = vCombined.GetAngle(vShearOnPlane);
			dAlpha = dAlpha * (180.0 / PI);
		}

		/// <summary>
		/// Projects the secondary beam's shear and axial forces on the front plate of a splice
		/// </summary>
		/// <param name="mainBeam">the main beam</param>
		/// <param name="secBeam">the secondary beam</param>
		/// <param name="csPlate">the plate's coordinate system</param>
		/// <param name="dVu">shear force</param>
		/// <param name="dPu">axial force</param>
		/// <param name="dVuProj">pass out the projected shear force</param>
		/// <param name="dPuProj">pass out the projected axial force</param>
		public static void getCombinedForcesDataForFrontPlSplice(IBeam mainBeam, IBeam secBeam, ICS3d csPlate, double dVu, double dPu, out double dVuProj, out double dPuProj)
		{
			IPlane pPlaneZ = (IPlane)new plane();
			IPlane pPlaneY = (IPlane)new plane();
			IPlane pPlaneX = (IPlane)new plane();
			pPlaneZ.CreateFromPointAndNormal(csPlate.Origin, csPlate.ZAxis);
			pPlaneY.CreateFromPointAndNormal(csPlate.Origin, csPlate.YAxis);
			pPlaneX.CreateFromPointAndNormal(csPlate.Origin, csPlate.XAxis);

			bool bSecBeamFacesMainsWeb;
			isMainBeamRotated(mainBeam, secBeam, out bSecBeamFacesMainsWeb, true);

			// shear force
			IVector3d vShear;
			IVector3d vShearAxial = (IVector3d)new Vector3d();
			if (!bSecBeamFacesMainsWeb)
				vShear = secBeam.PhysicalCSMid.YAxis;
			else
				vShear = secBeam.PhysicalCSMid.ZAxis;
			// This first copy is overwritten two lines below by the scaled, sign-corrected vector,
			// so the axial-direction shear starts from the same vector as the in-plane shear.
			vShearAxial.setFrom(vShear);
			vShear.Normalize();
			// Shear is forced to point downward in global Z before scaling, so a positive dVu
			// always acts downward.
			if (vShear.z > 0)
				vShear.Multiply(-1.0);
			vShear.Multiply(dVu);
			vShearAxial.setFrom(vShear);
			// Projecting onto the plate's Z plane and then its Y plane keeps only the component
			// along plate X. The second pair of projections, onto X then Y, keeps the component
			// along plate Z.
			vShear.Project(pPlaneZ);
			vShear.Project(pPlaneY);
			vShearAxial.Project(pPlaneX);
			vShearAxial.Project(pPlaneY);

			// axial force
			IVector3d vAxial = secBeam.PhysicalCSMid.XAxis;
			IVector3d vAxialAxial = secBeam.PhysicalCSMid.XAxis;
			IVector3d vAxialDir = secBeam.PhysicalCSMid.XAxis;
			vAxial.Normalize();
			ICS3d csSecCutA = null, csSecCutB = null;
			eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
			secBeam.getCutOuterCS(false, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);
			// At the Start end the physical X axis points into the beam, so it is reversed to
			// point toward the main beam. The reference direction is reversed with it so the sign
			// test stays consistent.
			if (beamEndSecA == eBeamEnd.eBeamEnd_Start)
			{
				vAxial.Multiply(-1.0);
				vAxialDir.Multiply(-1.0);
			}
			vAxial.Multiply(dPu);
			vAxialAxial.setFrom(vAxial);
			vAxial.Project(pPlaneZ);
			vAxial.Project(pPlaneY);
			vAxialAxial.Project(pPlaneX);
			vAxialAxial.Project(pPlaneY);
			vAxialDir.Project(pPlaneX);
			vAxialDir.Project(pPlaneY);

			IVector3d vShearTotal = vShear.Add(vAxial);
			IVector3d vAxialTotal = vShearAxial.Add(vAxialAxial);
			dVuProj = vShearTotal.Length;
			dPuProj = vAxialTotal.Length;
			// The axial direction reference is reduced to the same plate Z component as the axial
			// total. The magnitude is made negative when the total does not run along the beam's
			// outward axis, within the 0.1 tolerance.
			if (!vAxialDir.IsCodirectionalWithTol(vAxialTotal, 0.1))
				dPuProj = dPuProj * -1.0;
		}

		/// <summary>
		/// Projects the shear and axial forces of one or two secondary beams on the main beam and combines them
		/// </summary>
		public static void getCombinedForcesDataAtMain(IBeam mainBeam, IBeam secBeam1, IBeam secBeam2, double dPu1, double dVu1, double dPu2, double dVu2,
			out double dPuProj1, out double dVuProj1, out double dPuProj2, out double dVuProj2, out double dPuCombined, out double dVuCombined)
		{
			dVuCombined = 0.0;
			dVuProj1 = 0.0;
			dVuProj2 = 0.0;
			dPuCombined = 0.0;
			dPuProj1 = 0.0;
			dPuProj2 = 0.0;

			ICS3d csSecCutA = null, csSecCutB = null;
			eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
			secBeam1.getCutOuterCS(false, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);

			IPlane pPlaneZ = (IPlane)new plane();
			IPlane pPlaneX = (IPlane)new plane();
			IPlane pPlaneY = (IPlane)new plane();
			// All three planes come from the first secondary's cut. The later getCutOuterCS call
			// for the second beam only updates the beam-end flag, so both beams are projected onto
			// the first beam's cut frame.
			pPlaneZ.CreateFromPointAndNormal(csSecCutA.Origin, csSecCutA.ZAxis);
			pPlaneX.CreateFromPointAndNormal(csSecCutA.Origin, csSecCutA.XAxis);
			pPlaneY.CreateFromPointAndNormal(csSecCutA.Origin, csSecCutA.YAxis);

			// first secondary: shear force
			IVector3d vShear1 = secBeam1.PhysicalCSMid.ZAxis;
			IVector3d vShearAxial1 = secBeam1.PhysicalCSMid.ZAxis;
			vShear1.Normalize();
			if (vShear1.z > 0)
				vShear1.Multiply(-1.0);
			vShear1.Multiply(dVu1);
			vShearAxial1.setFrom(vShear1);
			// Projecting onto the cut's Z plane and then its X plane keeps the component along cut
			// Y as the shear. The Y-then-X pair keeps the component along cut Z as the axial
			// force.
			vShear1.Project(pPlaneZ);
			vShear1.Project(pPlaneX);
			vShearAxial1.Project(pPlaneY);
			vShearAxial1.Project(pPlaneX);

			// first secondary: axial force
			IVector3d vAxial1 = secBeam1.PhysicalCSMid.XAxis;
			IVector3d vAxialAxial1 = secBeam1.PhysicalCSMid.XAxis;
			IVector3d vAxialDir = secBeam1.PhysicalCSMid.XAxis;
			vAxial1.Normalize();
			if (beamEndSecA == eBeamEnd.eBeamEnd_Start)
			{
				vAxial1.Multiply(-1.0);
				vAxialDir.Multiply(-1.0);
			}
			vAxial1.Multiply(dPu1);
			vAxialAxial1.setFrom(vAxial1);
			vAxial1.Project(pPlaneZ);
			vAxial1.Project(pPlaneX);
			vAxialAxial1.Project(pPlaneY);
			vAxialAxial1.Project(pPlaneX);
			vAxialDir.Project(pPlaneY);
			vAxialDir.Project(pPlaneX);

			if (secBeam2 != null)
			{
				secBeam2.getCutOuterCS(false, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);

				// second secondary: shear force
				IVector3d vShear2 = secBeam2.PhysicalCSMid.ZAxis;
				IVector3d vShearAxial2 = secBeam2.PhysicalCSMid.ZAxis;
				vShear2.Normalize();
				if (vShear2.z > 0)
					vShear2.Multiply(-1.0);
				vShear2.Multiply(dVu2);
				vShearAxial2.setFrom(vShear2);
				vShear2.Project(pPlaneZ);
				vShear2.Project(pPlaneX);
				vShearAxial2.Project(pPlaneY);
				vShearAxial2.Project(pPlaneX);

				// second secondary: axial force
				IVector3d vAxial2 = secBeam2.PhysicalCSMid.XAxis;
				IVector3d vAxialAxial2 = secBeam2.PhysicalCSMid.XAxis;
				vAxial2.Normalize();
				// This flag now comes from the second beam's cut, so its axial vector is oriented
				// toward the main beam from its own end.
				if (beamEndSecA == eBeamEnd.eBeamEnd_Start)
					vAxial2.Multiply(-1.0);
				vAxial2.Multiply(dPu2);
				vAxialAxial2.setFrom(vAxial2);
				vAxial2.Project(pPlaneZ);
				vAxial2.Project(pPlaneX);
				vAxialAxial2.Project(pPlaneY);
				vAxialAxial2.Project(pPlaneX);

				IVector3d vShearTotal1 = vShear1.Add(vAxial1);
				IVector3d vAxialTotal1 = vShearAxial1.Add(vAxialAxial1);
				dVuProj1 = vShearTotal1.Length;
				dPuProj1 = vAxialTotal1.Length;

				IVector3d vShearTotal2 = vShear2.Add(vAxial2);
				IVector3d vAxialTotal2 = vShearAxial2.Add(vAxialAxial2);
				dVuProj2 = vShearTotal2.Length;
				dPuProj2 = vAxialTotal2.Length;

				// Combined values are magnitudes of vector sums, so they carry no sign. Two equal,
				// opposite axial forces combine to zero.
				IVector3d vShearCombined = vShearTotal1.Add(vShearTotal2);
				IVector3d vAxialCombined = vAxialTotal1.Add(vAxialTotal2);
				dVuCombined = vShearCombined.Length;
				dPuCombined = vAxialCombined.Length;

				// The first beam's axial value is negated when it does not run along its own
				// outward axis. The second beam's value is negated in the opposite case, when it
				// does run along the first beam's direction.
				if (!vAxialDir.IsCodirectionalWithTol(vAxialTotal1, 0.1))
					dPuProj1 = dPuProj1 * -1.0;
				if (vAxialDir.IsCodirectionalWithTol(vAxialTotal2, 0.1))
					dPuProj2 = dPuProj2 * -1.0;
			}
			else
			{
				// With a single secondary only its own projected values are set, and the combined
				// and second-beam outputs keep their initial 0.0.
				IVector3d vShearTotal1 = vShear1.Add(vAxial1);
				IVector3d vAxialTotal1 = vShearAxial1.Add(vAxialAxial1);
				dVuProj1 = vShearTotal1.Length;
				dPuProj1 = vAxialTotal1.Length;
				if (!vAxialDir.IsCodirectionalWithTol(vAxialTotal1, 0.1))
					dPuProj1 = dPuProj1 * -1.0;
			}
		}

		/// <summary>
		/// Projects the beam's shear and axial forces for a gable wall end plate connected to a rafter
		/// </summary>
		/// <param name="beam">the beam</param>
		/// <param name="rafter">the rafter</param>
		/// <param name="dVu">shear force</param>
		/// <param name="dPu">axial force</param>
		/// <param name="dVu_proj">pass out the projected shear force</param>
		/// <param name="dPu_proj">pass out the projected axial force</param>
		public static void getCombinedForcesForGableWallEP(IBeam beam, IBeam rafter, double dVu, double dPu, out double dVu_proj, out double dPu_proj)
		{
			dVu_proj = 0.0;
			dPu_proj = 0.0;

			IVector3d vAxial = beam.PhysicalCSMid.XAxis;
			bool bSecBeamFacesMainsWeb;
			isMainBeamRotated(beam, rafter, out bSecBeamFacesMainsWeb, true);
			IVector3d vShear;
			// The shear axis depends on which face the rafter meets. When the beam faces the
			// rafter's web it is the beam's Y axis, otherwise its Z axis.
			if (bSecBeamFacesMainsWeb)
				vShear = beam.PhysicalCSMid.YAxis;
			else
				vShear = beam.PhysicalCSMid.ZAxis;
			vShear.Normalize();
			vShear.Multiply(dVu);
			vAxial.Normalize();
			vAxial.Multiply(dPu);

			ICS3d csCutA = null, csCutB = null;
			eBeamEnd beamEndA = default(eBeamEnd), beamEndB = default(eBeamEnd);
			beam.getCutOuterCS(false, rafter, ref csCutA, ref csCutB, ref beamEndA, ref beamEndB, true);

			IPlane pCutPlane = (IPlane)new plane();
			pCutPlane.CreateFromPointAndNormal(csCutA.Origin, csCutA.ZAxis);
			IPlane pRafterPlane = (IPlane)new plane();
			pRafterPlane.CreateFromPointAndNormal(csCutA.Origin, rafter.PhysicalCSMid.XAxis);

			IVector3d vShearOnRafter = (IVector3d)new Vector3d();
			IVector3d vAxialOnRafter = (IVector3d)new Vector3d();
			IVector3d vShearOnCut = (IVector3d)new Vector3d();
			IVector3d vAxialOnCut = (IVector3d)new Vector3d();
			vShearOnRafter.setFrom(vShear);
			vAxialOnRafter.setFrom(vAxial);
			vShearOnCut.setFrom(vShear);
			vAxialOnCut.setFrom(vAxial);
			vShearOnRafter.Project(pRafterPlane);
			vAxialOnRafter.Project(pRafterPlane);
			vShearOnCut.Project(pCutPlane);
			vAxialOnCut.Project(pCutPlane);

			double dShearOnRafter = vShearOnRafter.Length;
			double dAxialOnRafter = vAxialOnRafter.Length;
			double dShearOnCut = vShearOnCut.Length;
			double dAxialOnCut = vAxialOnCut.Length;
			// Projected lengths are always non-negative, so the input signs are reapplied
			// afterward.
			if (dVu < 0)
			{
				dShearOnRafter *= -1.0;
				dShearOnCut *= -1.0;
			}
			if (dPu < 0)
			{
				dAxialOnRafter *= -1.0;
				dAxialOnCut *= -1.0;
			}
			// Shear at the cut sums both projected components, while the force along the rafter
			// subtracts the shear's projection from the axial one.
			dVu_proj = dShearOnCut + dAxialOnCut;
			dPu_proj = dAxialOnRafter - dShearOnRafter;
		}
		#endregion combined_forces

		/// <summary>
		/// returns the identifier of the beam as known by the joint's creator
		/// </summary>
		/// <param name="joint">the current joint</param>
		/// <param name="beam">the beam</param>
		public static string GetAstID(IStressModuleJoint joint, IBeam beam)
		{
			// The creator must implement IAstCreator, otherwise the cast throws.
			return ((IAstCreator)joint.GetCreator()).GetAstID(beam.Id).ToString();
		}

		/// <summary>
		/// Get EndPlate Gauge-values
		/// </summary>
		/// <param name="nGaugeType">The Gauge Type</param>
		public static void GetGaugeValues4EndPlateJoints(int nGaugeType, out double dfEndPlateThickness, out int nUseColumnGaugeLines,
			out double dfGaugeDistAtMain, out int nBoltColumnsOnMain, out double dfSpacingOnMain)
		{
			//default values:
			dfEndPlateThickness = 12.7;
			nUseColumnGaugeLines = 1;
			dfGaugeDistAtMain = 127.0;
			nBoltColumnsOnMain = 1;
			dfSpacingOnMain = 76.2;

			string sTableName = "AISC_GaugeSettingsForEndPlate";
			string strSqlSelect = "SELECT " + sTableName + ".EndPlateThickness, " + sTableName + ".UseColumnGaugeLines, " +
				sTableName + ".GaugeDistanceAtMain, " + sTableName + ".BoltColumnsPerSidetAtMain, " + sTableName + ".SpacingOnMain" +
				" FROM " + sTableName + " WHERE " + sTableName + ".Key = " + nGaugeType;

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						dfEndPlateThickness = objReader.GetDouble(0);
						nUseColumnGaugeLines = objReader.GetInt16(1);
						dfGaugeDistAtMain = objReader.GetDouble(2);
						nBoltColumnsOnMain = objReader.GetInt16(3);
						dfSpacingOnMain = objReader.GetDouble(4);
					}

					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
		}

		/// <summary>
		/// Get EndPlate GaugeType as !!!Int ID from string Mapping!!! from the database.
		/// </summary>
		/// <param name="bColumnBeamPosition">Parameter is switching between picking positions "column-starts-with" or "beam-on-beam-starts-with". true = columnbeam, false = beamtobeam</param>
		public static int GetGaugeType4EndPlateJoints(bool bColumnBeamPosition)
		{
			//default values:
			string strPosition = "ColumnBeamPositionStartsWith";
			if (!bColumnBeamPosition)
				strPosition = "BeamBeamPositionStartsWith";
			int nGaugeTypeIndex = 0;

			string sTableName = "AISC_SettingsForEndPlate_PositionDefaults";
			string strSqlSelect = "SELECT " + sTableName + "." + strPosition + " FROM " + sTableName + " WHERE " + sTableName + ".Key = " + 0;

			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						nGaugeTypeIndex = objReader.GetInt32(0);
					}

					objReader.Close();
				}
				catch(Exception)
				{
				}
			}

			return nGaugeTypeIndex;
		}

		/// <summary>
		/// Counts the number of columns of bolts in the current secondary beam section, after having started it, somewhere
		/// else via W1 input. since this Aab file is not regenerated, the correct number is not yet present.
		/// </summary>
		/// <param name="beam">The current secondary beam</param>
		public static int getNumberOfGaugeLines(IBeam beam)
		{
			int nColumns = 0;
			IProfTypeDSTVValues theDSTVValues = beam.getProfType().getDSTVValues();
			// Each of W1 to W3 that is positive and not within Epsilon of zero counts as one gauge
			// line, so the result runs from 0 to 3.
			if ((theDSTVValues.W1 > 0) && (Equals(theDSTVValues.W1, 0) == false))
			{
				nColumns++;
			}
			if ((theDSTVValues.W2 > 0) && (Equals(theDSTVValues.W2, 0) == false))
			{
				nColumns++;
			}
			if ((theDSTVValues.W3 > 0) && (Equals(theDSTVValues.W3, 0) == false))
			{
				nColumns++;
			}
			return nColumns;
		}
		
		#region computation_of_levels
		#region getHighestPt
		public static void getHighestPt(IPoint3d pt1, IPoint3d pt2, IVector3d vector, out IPoint3d ptHighest)
		{
			ptHighest = (IPoint3d)new Point3d();
					
			//vector includes vSecDir and vector(0,0,1)
			Vector3d vTemp = new Vector3d();
			vTemp.setFrom((Vector3d)vector);
			IVector3d vPt1Pt2 = pt2.Subtract(pt1);

			// The point further along the given vector is returned. On a tie, or a perpendicular
			// vector, pt1 is returned.
			double dValue = vPt1Pt2.DotProduct((IVector3d)vTemp);
			if (dValue > 0)
				ptHighest.setFrom(pt2);
			else
				ptHighest.setFrom(pt1);
		}
		#endregion getHighestPt

		#region getOffsetDist
		public static double getOffsetDistBtwSecBeamTopAndMainBeamTop(IBeam mainBeam, IBeam secBeam, double dfSecBeamCutBack)
		{
			double dOffset = 0.0;
			// Check angle's directions
			IVector3d vAngleTopDir;
			IVector3d vAngleNorm;
			IVector3d vAngleSideDir;
			getAngleDirections(mainBeam, secBeam, out vAngleTopDir, out vAngleNorm, out vAngleSideDir);

			//***	when main and sec beams are parallel, return 0.0 offset
			bool bParallel = vAngleTopDir.IsParallelWith(mainBeam.PhysicalCSMid.XAxis);
			if (bParallel == true)
				return dOffset;

			try
			{
				#region atComputePoints
				IAstModeler mainLegAstModeler = mainBeam.getAstModeler(eBodyContext.eBodyContext_VirtualCAD);
				IAstModeler mainBeamAstModeler = mainBeam.getAstModeler(eBodyContext.eBodyContext_Real);
				IAstModeler secLegAstModeler = secBeam.getAstModeler(eBodyContext.eBodyContext_IFC);

				ILine3d pLineOnMainBeam = (ILine3d)new Line3d();
				pLineOnMainBeam.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin,vAngleTopDir);
				IPoint3dArray ptArrayOnMainBeam = mainLegAstModeler.intersectWithLine(pLineOnMainBeam);

				// Offset
				double dOffsetTemp = 0.0;
				// The main beam's top point is the first hit along the top direction after
				// sorting, taken on the main beam's VirtualCAD body.
				if (ptArrayOnMainBeam.Count > 0)
				{
					SortPoints(ref ptArrayOnMainBeam, vAngleTopDir);
					IPoint3d ptOnMainBeam = ptArrayOnMainBeam[0];
					// Compute the starting point on the secBeam CS
					IPoint3d ptStartOnSecBeamCS = (IPoint3d)new Point3d();
					ICS3d csSecCutA = null, csSecCutB = null;
					eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
					secBeam.getCutOuterCS(true, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);

					if (beamEndSecA == eBeamEnd.eBeamEnd_Start)
						ptStartOnSecBeamCS = secBeam.PhysicalCSStart.Origin;
					else
						ptStartOnSecBeamCS = secBeam.PhysicalCSEnd.Origin;
					// Compute the ptOnSTopBisector
					ILine3d pLineOnSBisector = (ILine3d)new Line3d();
					pLineOnSBisector.CreateFromVectorAndPoint(ptStartOnSecBeamCS, secBeam.PhysicalCSMid.XAxis);
					ptArrayOnMainBeam = mainBeamAstModeler.intersectWithLine(pLineOnSBisector);
					SortPoints(ref ptArrayOnMainBeam, vAngleNorm);
					// This index [0] assumes the bisector line meets the real main body. An empty
					// result throws here and sends control to the profile-outline fallback below.
					ptStartOnSecBeamCS = ptArrayOnMainBeam[0];
					IVector3d vsCutBack = (IVector3d)new Vector3d();
					vsCutBack.setFrom(vAngleNorm);
					vsCutBack.Normalize();
					// The start point is pushed away from the main beam face by the cut-back
					// distance along the angle normal before the secondary's top is searched.
					vsCutBack.Multiply(dfSecBeamCutBack);
					ptStartOnSecBeamCS.Add(vsCutBack);

					// Find new ptOnSecTop
					pLineOnSBisector.CreateFromVectorAndPoint(ptStartOnSecBeamCS, vAngleTopDir);
					ptArrayOnMainBeam = secLegAstModeler.intersectWithLine(pLineOnSBisector);

					if (ptArrayOnMainBeam.Count > 0)
					{
						//get secondary beam coordinates
						SortPoints(ref ptArrayOnMainBeam, vAngleTopDir);
						IPoint3d ptOnSecBeam = ptArrayOnMainBeam[0];
						IPlane pPlaneOnMBTopPt = (IPlane)new plane();
						pPlaneOnMBTopPt.CreateFromPointAndNormal(ptOnMainBeam, vAngleSideDir);
						// The secondary's top point is flattened onto the main point's side and
						// normal planes, so the remaining distance is purely along the top
						// direction.
						ptOnSecBeam.Project(pPlaneOnMBTopPt, vAngleSideDir);
						pPlaneOnMBTopPt.CreateFromPointAndNormal(ptOnMainBeam, vAngleNorm);
						ptOnSecBeam.Project(pPlaneOnMBTopPt, vAngleNorm);

						dOffsetTemp = ptOnMainBeam.DistanceTo(ptOnSecBeam);


						IPoint3d ptHighest;
						getHighestPt(ptOnMainBeam, ptOnSecBeam, vAngleTopDir, out ptHighest);
						// When the secondary's point is the higher one, the offset turns negative.
						// A positive result therefore means the secondary's top lies below the
						// main's top.
						if (Equals(ptHighest.x, ptOnSecBeam.x) && Equals(ptHighest.y, ptOnSecBeam.y) && Equals(ptHighest.z, ptOnSecBeam.z))
						{
							// It is above   
							dOffsetTemp = dOffsetTemp * (-1);
						}										
					}
				}
				#endregion atComputePoints
				dOffset = dOffsetTemp;
			}
			catch(Exception)
			{
				// Secondary beam
				IProfType pProfType = secBeam.getProfType();
				IAugPolygon3d pAugPoly = pProfType.getOuterAugPolygon(false, 0.0001, false, false);
				IMatrix3d imatrix3d= secBeam.getMatSysAsXY2Sys();
				pAugPoly.TransformBy(imatrix3d);

				IPoint3dArray pointArray = pAugPoly.Vertices;
				SortPoints(ref pointArray, vAngleTopDir);
				if (pointArray.Count == 0)
					return 0;

				IPoint3d ipSecBeam = pointArray[0];
				// Main Beam
				pProfType = mainBeam.getProfType();
				pAugPoly = pProfType.getOuterAugPolygon(false, 0.0001, false, false);
				imatrix3d= mainBeam.getMatSysAsXY2Sys();
				pAugPoly.TransformBy(imatrix3d);

				pointArray = pAugPoly.Vertices;
				SortPoints(ref pointArray, vAngleTopDir);
				if (pointArray.Count == 0)
					return 0;

				IPoint3d ipMainBeam = pointArray[0];

				// Main Beam's bisector
				ICS3d csSecCutA = null, csSecCutB = null;
				eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
				secBeam.getCutOuterCS(true, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);
				IPoint3d ipStart = csSecCutA.Origin; 
				IVector3d ivCutBack = (IVector3d)new Vector3d();
				ivCutBack.setFrom(csSecCutA.ZAxis);
				ivCutBack.Normalize();
				ivCutBack.Multiply(dfSecBeamCutBack);
				ipStart.Add(ivCutBack);

				// Sec beam's bisector
				IPlane pPlaneInSecCS = (IPlane)new plane();
				pPlaneInSecCS.CreateFromPointAndNormal(ipStart, csSecCutA.ZAxis);
				ipMainBeam.orthoProject(pPlaneInSecCS);

				pPlaneInSecCS = (IPlane)new plane();
				pPlaneInSecCS.CreateFromPointAndNormal(ipMainBeam, vAngleSideDir);
				ipSecBeam.Project(pPlaneInSecCS, vAngleSideDir);
				pPlaneInSecCS.CreateFromPointAndNormal(ipMainBeam, vAngleNorm);
				ipSecBeam.Project(pPlaneInSecCS, secBeam.PhysicalCSMid.XAxis);

				dOffset = ipMainBeam.DistanceTo(ipSecBeam);

				// It is above
				IPoint3d ipHighest;
				getHighestPt(ipMainBeam, ipSecBeam, vAngleTopDir, out ipHighest);
				if (Equals(ipHighest.x, ipSecBeam.x) && Equals(ipHighest.y, ipSecBeam.y) && Equals(ipHighest.z, ipSecBeam.z))
					dOffset = dOffset * (-1);
			}
			return dOffset;
		}
		#endregion getOffsetDist

		private static void getAngleDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vAngleTopDir, 
			out IVector3d vAngleNorm, out IVector3d vAngleSideDir)
		{
			vAngleTopDir = (IVector3d)new Vector3d();
			vAngleNorm = (IVector3d)new Vector3d();
			vAngleSideDir = (IVector3d)new Vector3d();

			ICS3d pCS = new CS3d() as ICS3d;

			Vector3d vGlobalZ = new Vector3d();
			vGlobalZ.Create(0.0, 0.0, 1.0);

			ICS3d pCutMCS2 = null, pCutMCS4 = null;
			eBeamEnd nCutMCS2 = default(eBeamEnd), nCutMCS4 = default(eBeamEnd);

			// Get the origin of the end of the column
			IPoint3d pStart = mainBeam.StartPoint;
			IPoint3d pEnd = mainBeam.EndPoint;

			// Get the angle directions
			if (Equals(pStart.z, pEnd.z) == false)  // Inclined main beam
			{
				// Get the end of the main beam with higher z value
				IPoint3d pHighest;

				getHighestPt(pStart, pEnd, (IVector3d)vGlobalZ, out pHighest);
				// The vector is negated to find the lower end, then restored, because vGlobalZ is
				// reused below.
				vGlobalZ.Multiply(-1);
				IPoint3d pLowest;
				getHighestPt(pStart, pEnd, (IVector3d)vGlobalZ, out pLowest);
				vGlobalZ.Multiply(-1);
				// vAngleTopDir
				vAngleTopDir = pHighest.Subtract(pLowest);

								
				#region atComputeNormals
				secBeam.getCutOuterCS(true, mainBeam, ref pCutMCS2, ref pCutMCS4, ref nCutMCS2, ref nCutMCS4, true);
				vAngleNorm = pCutMCS2.ZAxis;
				vAngleNorm.Multiply(-1);
				#endregion atComputeNormals
			}
			else // Horizontal main beam
			{
				vAngleTopDir = pEnd.Subtract(pStart);

				#region atComputeNormal
				bool bMainBeamRotated;
				isMainBeamRotated(mainBeam, secBeam, out bMainBeamRotated, true);
				if (bMainBeamRotated == true) 
					vAngleNorm = mainBeam.PhysicalCSStart.YAxis;
				else
					vAngleNorm = mainBeam.PhysicalCSStart.ZAxis;

				secBeam.getCutOuterCS(true, mainBeam, ref pCutMCS2, ref pCutMCS4, ref nCutMCS2, ref nCutMCS4, true);
				// The normal always ends up as the reversed Z axis of the secondary's cut at the
				// main beam, replacing the value chosen from the rotation test just above.
				vAngleNorm = pCutMCS2.ZAxis;
				vAngleNorm.Multiply(-1);
				#endregion atComputeNormal

				// When the normal is vertical the top direction stays the main beam's axis, start
				// to end, and is still reversed by the next line.
				bool bSameDir = ((IVector3d)vGlobalZ).IsParallelWith(vAngleNorm);
				if (bSameDir == false)
					vAngleTopDir = ((IVector3d)vGlobalZ).CrossProduct(vAngleNorm);
				vAngleTopDir.Multiply(-1);
			}

			// Get the third coordinate axis
			vAngleSideDir = vAngleNorm.CrossProduct(vAngleTopDir);

			// Write it at pCS 
			// Origin
			pCS.Origin = pCutMCS2.Origin;
			pCS.XAxis = vAngleTopDir;
			pCS.YAxis = vAngleSideDir;
			pCS.ZAxis = vAngleNorm;

            // If MainBeam is rotated then rotate the CS around Z axis with -90 degree. Set angle leg on Main beam
			bool bSecRotated = false;
			// The rotation test runs with the beams swapped. When it raises the flag, the frame is
			// turned -90 degrees about its Z axis so that the angle leg lies on the main beam.
			isMainBeamRotated(secBeam, mainBeam, out bSecRotated, true);
			if (bSecRotated == true)
				pCS.RotateCSAroundZ(-PI / 2);

			// The output vectors are read back from the frame so that any rotation above is
			// reflected in all three.
			vAngleTopDir.setFrom(pCS.XAxis);
			vAngleNorm.setFrom(pCS.ZAxis);
			vAngleSideDir.setFrom(pCS.YAxis);
		}
		#endregion computation_of_levels

		#region Convert_Double_2_String

		public static string doubleToString(double d)
		{
			string sValue = d.ToString();
			// A culture with a decimal comma would produce "1,5". The comma is swapped for a dot
			// so the number can be inlined as an SQL literal.
			string sReplValue = sValue.Replace(",", ".");
			return sReplValue;
		}
		#endregion Convert_Double_2_String


		public static bool GetNominalShearStressFor(string Standard, eBoltThreadCondition ThreadCondition, out double DesignStress)
		{
			bool noErr = false;
			DesignStress = 0.0;
			// Threads in or across the shear plane map to condition "N", and any other condition
			// maps to "X".
			string sCondition = (ThreadCondition == eBoltThreadCondition.eBoltThreadsInOrAcross) ? "N" : "X";
			string strSqlSelect = "SELECT AISC_BoltsShearStress.NominalShearStress FROM AISC_BoltsShearStress WHERE AISC_BoltsShearStress.Standard = ?" +
				" AND AISC_BoltsShearStress.ThreadCondition = '" + sCondition + "'";
			
			using (OdbcConnection odbcConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.AISC_DataSource)))
			{
				OdbcCommand objCommand = new OdbcCommand(strSqlSelect, odbcConn);
				objCommand.Parameters.AddWithValue("@Standard", Standard ?? "");
				try
				{
					odbcConn.Open();
					OdbcDataReader objReader = objCommand.ExecuteReader();
					while (objReader.Read())
					{
						// The stress column is read as an integer and scaled by 0.001. The method
						// returns true only when a row was read.
						DesignStress = objReader.GetInt32(0) * 0.001;
						noErr = true;
						break;
					}
					 
					objReader.Close();
				}
				catch(Exception)
				{
				}
			}
			return noErr;
		}

        #region getVerticalMiddleOffset
        /// <summary>
        /// compute the vertical offset between main and secondary beam's middle points
        /// </summary>
        /// <param name="mainBeam">The connection column</param>
        /// <param name="secBeam">The connection beam</param>
        /// <param name="vTopDir">The top direction of the joint</param>
        /// <returns></returns>
        public static double getVerticalMiddleOffset(IBeam mainBeam, IBeam secBeam, IVector3d vTopDir)
        {
            double dOffset = 0.0;

            ICS3d csSecCutA = null, csSecCutB = null;
            eBeamEnd beamEndSecA = default(eBeamEnd), beamEndSecB = default(eBeamEnd);
            secBeam.getCutOuterCS(false, mainBeam, ref csSecCutA, ref csSecCutB, ref beamEndSecA, ref beamEndSecB, true);

            // Get Points Of Interest
            IPoint3d ipSecBeam = secBeam.PhysicalCSMid.Origin;
            IPoint3d ipMainBeam = mainBeam.PhysicalCSMid.Origin;

            IPlane pPlaneInSecCS = (IPlane)new plane();
            pPlaneInSecCS.CreateFromPointAndNormal(csSecCutA.Origin, csSecCutA.ZAxis);

            // The secondary's middle point is moved along its own axis onto the cut plane, while
            // the main's middle point is projected perpendicularly onto the same plane.
            ipSecBeam.Project(pPlaneInSecCS, secBeam.PhysicalCSMid.XAxis);
            ipMainBeam.orthoProject(pPlaneInSecCS);

            IPlane pToTopProjPlane = (IPlane)new plane();
            pToTopProjPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, mainBeam.PhysicalCSMid.XAxis);

            //ELIMINATE AXIS X
            ipSecBeam.orthoProject(pToTopProjPlane);
            ipMainBeam.orthoProject(pToTopProjPlane);

            pToTopProjPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, csSecCutA.ZAxis);

            ipSecBeam.orthoProject(pToTopProjPlane);
            ipMainBeam.orthoProject(pToTopProjPlane);

            IVector3d vMainSecDir = ipMainBeam.Subtract(ipSecBeam);
            double dInnerAngle = vTopDir.GetAngle(vMainSecDir);
            // The offset is positive when the main's middle point lies on the top side of the
            // secondary's, by direction within 0.1 or by an angle under 90 degrees, and negative
            // otherwise. Coincident points give 0 either way.
            if (vMainSecDir.IsCodirectionalWithTol(vTopDir, 0.1) || (dInnerAngle > 0 && dInnerAngle < Math.PI / 2))
            {
                dOffset = ipSecBeam.DistanceTo(ipMainBeam);
            }
            else
            {
                dOffset = (-1) * ipSecBeam.DistanceTo(ipMainBeam);
            }

            return dOffset;
        }
		#endregion getVerticalMiddleOffset

		#region SetParametersConnectionCapacity
		/// <summary>
		/// set to Connection Capacity JointParameters to use in -HtmlReporterTV.vb
		/// </summary>
		/// <param name="pCurJoint">The connections joint</param>
		/// <param name="NSAModule">The current NSA module</param>
		/// <param name="Report">The current report structure containing Connection Capacity</param>
		public static void SetParametersConnectionCapacity(StressModuleJoint pCurJoint, INodeStressAppModule NSAModule, JointDesignReport Report)
		{
			pCurJoint.SetJointNSAModuleSpecificData(NSAModule, Report.ConnectionCapacity.NumberOfErrors, "ConnectionCapacityErrorsNumber");
			// The ratios are stored as percentages, so for example 0.85 is stored as 85.
			pCurJoint.SetJointNSAModuleSpecificData(NSAModule, (Report.ConnectionCapacity.RatioMax * 100.0), "ConnectionCapacityMaxRatio");
			pCurJoint.SetJointNSAModuleSpecificData(NSAModule, (Report.ConnectionCapacity.RatioMin * 100.0), "ConnectionCapacityMinRatio");
		}
		#endregion SetParametersConnectionCapacity
	}		// end class Utils
}
