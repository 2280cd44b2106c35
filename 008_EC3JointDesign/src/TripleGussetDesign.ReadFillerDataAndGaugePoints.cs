/*
 * Loads a three-diagonal gusset joint's stored parameters into a JointFillerData and prepares the
 * state a design check needs. Where a parameter is not stored, the default comes from global
 * settings, from bolt-pattern products or from the diagonal profile's geometry. setDefaultValues
 * sets the design system, the bolt thread and report-format choices, the axial efforts for each
 * diagonal and the materials. It also sizes the column-effort arrays that addColumnForcesValues
 * later indexes. computeDistToGaugeLines4Angles turns a diagonal's draft lines and reference axes
 * into a default edge distance, with help from splitGaugePoints, pointsOnSameSideOfPlane and
 * getHighestPt.
 */
using System;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;
using IProfType = AstSTEELAUTOMATIONLib.IProfType;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using AstDocReport;
namespace EC3JointDesign
{
	public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, INodeStressAppModuleExtension
	{

		#region Interface: INodeStressAppModule

		/// <summary>
		/// Fills fillerData field by field from m_joint, each read passing a default for when the
		/// parameter is absent; fields inside the BG block below are left untouched unless that
		/// block runs.
		/// </summary>
		void readFillerData(ref JointFillerData fillerData)
		{
			// Every cast here unboxes the returned object, so the stored value or the default must
			// already be that exact type; this is why double defaults are written as 20.0 or 0.0
			// and not as integer literals.
			fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
			fillerData.dDist2Diag1 = (double)Utils.getJointParameter(m_joint, "Dist2Diag1", (object)20.0);
			fillerData.dDist2Diag2 = (double)Utils.getJointParameter(m_joint, "Dist2Diag2", (object)20.0);
			fillerData.dDist2Diag3 = (double)Utils.getJointParameter(m_joint, "Dist2Diag3", (object)20.0);
			fillerData.dGap = (double)Utils.getJointParameter(m_joint, "Gap", (object)0.0);
			fillerData.nShape = (int)Utils.getJointParameter(m_joint, "Shape", 0);
			fillerData.nGussetPlCentered = (int)Utils.getJointParameter(m_joint, "GussetPlCentered", 0);
			// dGDDiameter has to be read before the IntermedDistCols defaults further down, which
			// are built from it.
			fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint, "GDDiameter", Utils.getDefaultDBL("C401_Diameter"));
			fillerData.sGDBoltsStandard = (string)Utils.getJointParameter(m_joint, "GDBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			fillerData.sGDBoltsMaterial = (string)Utils.getJointParameter(m_joint, "GDBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			fillerData.sGDBoltsSet = (string)Utils.getJointParameter(m_joint, "GDBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));

			fillerData.nGDNoLinesDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag1", (object)2);
			fillerData.nGDNoColumnsDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag1", 1);
			fillerData.nGDNoLinesDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag2", (object)2);
			fillerData.nGDNoColumnsDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag2", 1);
			fillerData.nGDNoLinesDiag3 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag3", (object)2);
			fillerData.nGDNoColumnsDiag3 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag3", 1);
			// These three global settings make up the bolt-spacing defaults below: edge distances
			// use edge factor times pattern diameter, line spacing uses the intermediate factor
			// times pattern diameter, and each product goes through Utils.roundValueUp with step
			// 5.0.
			double dMinInterBolts = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
			double dBoltPatternD = Utils.getDefaultDBL("C0_Pattern_Diameter");
			double dMinEdgeDist = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
			fillerData.dDistBoltDiag1 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag1", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			fillerData.dIntermedDistLines1 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines1", Utils.roundValueUp(dBoltPatternD * dMinInterBolts, 5.0));
			fillerData.dDistBoltGusset1 = (double)Utils.getJointParameter(m_joint, "DistBoltGusset1", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			// The default argument is evaluated before the call, so the gauge-line geometry of
			// diagonal 1 is always computed, even when EdgeDist1 is already stored on the joint.
			fillerData.dEdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", computeDistToGaugeLines4Angles(1));
			// The column spacing default is twice the GD bolt diameter just read, passed through
			// roundValueUp with step 5.0.
			fillerData.dIntermedDistCols1 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols1", Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5.0));
			fillerData.dDistBoltDiag2 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag2", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			fillerData.dIntermedDistLines2 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines2", Utils.roundValueUp(dBoltPatternD * dMinInterBolts, 5.0));
			fillerData.dDistBoltGusset2 = (double)Utils.getJointParameter(m_joint, "DistBoltGusse2", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			fillerData.dEdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", computeDistToGaugeLines4Angles(2));
			fillerData.dIntermedDistCols2 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols2", Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5.0));
			fillerData.dDistBoltDiag3 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag3", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			fillerData.dIntermedDistLines3 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines3", Utils.roundValueUp(dBoltPatternD * dMinInterBolts, 5.0));
			fillerData.dDistBoltGusset3 = (double)Utils.getJointParameter(m_joint, "DistBoltGusse3", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
			fillerData.dEdgeDist3 = (double)Utils.getJointParameter(m_joint, "EdgeDist3", computeDistToGaugeLines4Angles(3));
			fillerData.dIntermedDistCols3 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols3", Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5.0));

			fillerData.dProjection1 = (double)Utils.getJointParameter(m_joint, "Projection1", (object)0.0);
			fillerData.dProjection2 = (double)Utils.getJointParameter(m_joint, "Projection2", (object)0.0);
			fillerData.dProjection3 = (double)Utils.getJointParameter(m_joint, "Projection3", (object)0.0);
			fillerData.dProjection4 = (double)Utils.getJointParameter(m_joint, "Projection4", (object)0.0);
			fillerData.nParallelGussetPlate = (int)Utils.getJointParameter(m_joint, "ParallelGussetPlate", 0);
			fillerData.dHeight = (double)Utils.getJointParameter(m_joint, "Height", (object)0.0);
			fillerData.dProjection8 = (double)Utils.getJointParameter(m_joint, "Projection8", (object)0.0);
			fillerData.dProjection9 = (double)Utils.getJointParameter(m_joint, "Projection9", (object)0.0);
			fillerData.dProjection5 = (double)Utils.getJointParameter(m_joint, "Projection5", (object)0.0);
			fillerData.dProjection6 = (double)Utils.getJointParameter(m_joint, "Projection6", (object)0.0);
			fillerData.dProjection7 = (double)Utils.getJointParameter(m_joint, "Projection7", (object)0.0);
			fillerData.dLength = (double)Utils.getJointParameter(m_joint, "Length", (object)0.0);

			// One global weld thickness is the default for all four gusset weld throats below.
			double dDefaultWeldThickness = Utils.getDefaultDBL("C800_Thickness");
			fillerData.dWeldLength1 = (double)Utils.getJointParameter(m_joint, "Diag1WeldLength", (object)100.0);
			fillerData.dWeldLength2 = (double)Utils.getJointParameter(m_joint, "Diag2WeldLength", (object)100.0);
			fillerData.dWeldLength3 = (double)Utils.getJointParameter(m_joint, "Diag3WeldLength", (object)100.0);
			fillerData.nDiagGussetWeldLocation1 = (int)Utils.getJointParameter(m_joint, "Diag1GussetWeldLocation", 0);
			fillerData.nDiagGussetWeldLocation2 = (int)Utils.getJointParameter(m_joint, "Diag2GussetWeldLocation", 0);
			fillerData.nDiagGussetWeldLocation3 = (int)Utils.getJointParameter(m_joint, "Diag3GussetWeldLocation", 0);
			fillerData.dDiagGussetWeldTh1 = (double)Utils.getJointParameter(m_joint, "Diag1GussetWeldTh", dDefaultWeldThickness);
			fillerData.dDiagGussetWeldTh2 = (double)Utils.getJointParameter(m_joint, "Diag2GussetWeldTh", dDefaultWeldThickness);
			fillerData.dDiagGussetWeldTh3 = (double)Utils.getJointParameter(m_joint, "Diag3GussetWeldTh", dDefaultWeldThickness);
			fillerData.dBeamGussetWeldTh = (double)Utils.getJointParameter(m_joint, "BeamGussetWeldTh", dDefaultWeldThickness);

			// The stiffener thickness falls back to the same C300 thickness setting as the gusset
			// plate.
			fillerData.dStiffThickness = (double)Utils.getJointParameter(m_joint, "Thickness", Utils.getDefaultDBL("C300_Thickness"));
			fillerData.nStiffener = (int)Utils.getJointParameter(m_joint, "Stiffener", 0);

			fillerData.nBGConnectionType = (int)Utils.getJointParameter(m_joint, "BGConnectionType", 1);
			// The gusset-to-chord bolt parameters are read only when the connection type is above
			// 1; with the default of 1 none of them are loaded.
			if (fillerData.nBGConnectionType > 1)
			{
				fillerData.dBGDiameter = (double)Utils.getJointParameter(m_joint, "BGDiameter", Utils.getDefaultDBL("C401_Diameter"));
				fillerData.sBGBoltsStandard = (string)Utils.getJointParameter(m_joint, "BGBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
				fillerData.sBGBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BGBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
				fillerData.sBGBoltsSet = (string)Utils.getJointParameter(m_joint, "BGBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
				fillerData.nBoltsInGroup1Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup1Along", (object)2);
				fillerData.dDist4Gr1 = (double)Utils.getJointParameter(m_joint, "Dist4Gr1", Utils.roundValueUp(dMinInterBolts * dBoltPatternD, 5.0));
				fillerData.nBoltsInGroup2Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup2Along", (object)2);
				fillerData.dDist4Gr2 = (double)Utils.getJointParameter(m_joint, "Dist4Gr2", Utils.roundValueUp(dMinInterBolts * dBoltPatternD, 5.0));
				fillerData.nBoltsPositionAlong = (int)Utils.getJointParameter(m_joint, "BoltsPositionAlong", 0);
				fillerData.dDistBtwGroups = (double)Utils.getJointParameter(m_joint, "DistBtwGroups", (object)100.0);
				fillerData.dDistGussetBoltAlong = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAlong", Utils.roundValueUp(dMinEdgeDist * dBoltPatternD, 5.0));
				fillerData.dOffset = (double)Utils.getJointParameter(m_joint, "Offset", (object)0.0);

				fillerData.nCreateBoltsInside = (int)Utils.getJointParameter(m_joint, "CreateBoltsInside", (object)1);

				double dGrLinesDist = 0;
				// The gauge-line distance comes from InputObjects[0], the chord, not from a
				// diagonal.
				Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dGrLinesDist, false);
				// When the chord reports no positive gauge distance, 30.0 is used as the default;
				// a reported 45.0 would be used as is.
				fillerData.dTrusquinage = (double)Utils.getJointParameter(m_joint, "Trusquinage", dGrLinesDist > 0.0 ? dGrLinesDist : 30.0);
				fillerData.nNoBoltsAcross = (int)Utils.getJointParameter(m_joint, "NoBoltsAcross", (object)1);
				fillerData.dDistBtwBoltsAcross = (double)Utils.getJointParameter(m_joint, "DistBtwBoltsAcross", (object)50.0);
				fillerData.dDistGussetBoltAcross = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAcross", (object)0.0);
			}

			// The end-plate and bolt-layout fields from here on are read whatever the connection
			// type.
			fillerData.nCreateEndPlatePg9 = (int)Utils.getJointParameter(m_joint, "CreateEndPlatePg9", (object)0);
			fillerData.dThicknessPg9 = (double)Utils.getJointParameter(m_joint, "ThicknessPg9", Utils.getDefaultDBL("C300_Thickness"));

			fillerData.nWidthLayoutPg9 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPg9", 0);
			fillerData.dWidthPg9 = (double)Utils.getJointParameter(m_joint, "WidthPg9", (object)0.0);
			fillerData.dWidthOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset1Pg9", (object)0.0);
			fillerData.dWidthOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset2Pg9", (object)0.0);
			fillerData.nHeightLayoutPg9 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPg9", 0);
			fillerData.dHeightPg9 = (double)Utils.getJointParameter(m_joint, "HeightPg9", (object)0.0);
			fillerData.dHeightOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset1Pg9", (object)0.0);
			fillerData.dHeightOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset2Pg9", (object)0.0);

			fillerData.nBoltLayout = (int)Utils.getJointParameter(m_joint, "BoltLayout", 0);
			fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", (object)1);
			fillerData.dGauge = (double)Utils.getJointParameter(m_joint, "Gauge", (object)0.0);
			fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1", Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2", Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dOffset1 = (double)Utils.getJointParameter(m_joint, "Offset1", (object)0.0);
			fillerData.nNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NumberOfBolts", (object)2);
			fillerData.dIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", Utils.getDefaultDBL("C0_Pattern_Dx"));
			fillerData.dEdgeDistance3 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3", Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dEdgeDistance4 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4", Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dOffset2 = (double)Utils.getJointParameter(m_joint, "Offset2", (object)0.0);
			fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
			fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			fillerData.sBoltsSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
			fillerData.nSlottedParts = (int)Utils.getJointParameter(m_joint, "SlottedParts", (object)0);
			fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", (object)0);
			fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", (object)0.0);
			// The slot length default is twice the default bolt diameter; for example, a default
			// diameter of 20 gives 40.
			fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", (object)(2 * Utils.getDefaultDBL("C401_Diameter")));
		}

		/// <summary>
		/// Initialises the check state from the joint. bUsedForChecking decides where the plate
		/// material is taken from, and bShowLoadCaseName reports whether case names are worth
		/// printing.
		/// </summary>
		void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			bShowLoadCaseName = true;

			// Metric is the starting value handed by reference to Utils.getDesignSystem.
			m_DesignSystem = DesignSystem.Metric;

			Utils.getDesignSystem(m_joint, ref m_DesignSystem);

			// A stored 0 means threaded; any other value means unthreaded.
			int nBoltThCond = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (object)0);
			if (nBoltThCond == 0)
				m_BoltThreadCondition = eBoltThreadCondition.Threaded;
			else
				m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;
			// A stored 0 selects RTF; any other value selects HTML.
			int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
			if (nDetailedReportFormat == 0)
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
			else
				m_DetailedReportFormat = eDetailedReportFormat.HTML;

			double[] dfMz1, dfMz2, dfMz3;
			// Each call computes efforts for one diagonal index (1, 2, 3) and keeps its axial
			// array in m_dfN1..m_dfN3; m_sCaseName is overwritten each time, so the names kept are
			// those from the third call.
			Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dfMz1, out m_dfN1, out dfMz2, out m_sCaseName, 1);
			Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dfMz1, out m_dfN2, out dfMz2, out m_sCaseName, 2);
			Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dfMz1, out m_dfN3, out dfMz3, out m_sCaseName, 3);
			if (m_sCaseName.Length < Math.Min(Math.Min(m_dfN1.Length, m_dfN2.Length), m_dfN3.Length))
			{
				int nSmallerArraySize = Math.Min(Math.Min(m_dfN1.Length, m_dfN2.Length), m_dfN3.Length);
				string[] arrOldCaseNames = m_sCaseName;
				m_sCaseName = new string[nSmallerArraySize];
				for (int i = 0; i < nSmallerArraySize; i++)
				{
					m_sCaseName[i] = arrOldCaseNames[i];
				}
			}
			// A single case name matching this prefix and suffix is the only case that hides load
			// case names.
			if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("Beam ") && m_sCaseName[0].EndsWith(" #@#@#-"))
			{
				// load case name is not relevant
				bShowLoadCaseName = false;
			}

			// The column moment, axial and shear arrays get one slot per case name and start at
			// zero; addColumnForcesValues reads them by that same index.
			int nN = m_sCaseName.Length;
			m_dfMc = new double[nN];
			m_dfNc = new double[nN];
			m_dfVc = new double[nN];

			// The chord material comes from InputObjects[0] and the diagonal material from
			// InputObjects[1].
			m_ColumnMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
			m_DiagonalMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
			// When checking, the plate material is taken from the first created object whose role
			// name starts with "Gusset"; if none matches, the C300 default stays.
			if (bUsedForChecking)
			{
				string sMaterial = Utils.getDefaultSTR("C300_Material");
				for (int i = 0; i < (int)m_joint.CreatedObjects.Count; ++i)
				{
					if (m_joint.CreatedObjects[i].RoleObject.Name.ToString().StartsWith("Gusset"))
					{
						sMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
						break;
					}
				}
				m_PlateMaterial = new Material(sMaterial);
			}
			else
				m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
		}

		/// <summary>
		/// Returns a gauge-line distance on the diagonal measured in the diagonal's frame, used as the
		/// default edge distance for that diagonal. Index 1 is the first diagonal, 2 the input at
		/// Count / 2, and any other value the last input. With four inputs (chord plus three
		/// diagonals), index 2 gives InputObjects[2].
		/// </summary>
		double computeDistToGaugeLines4Angles(int nDiagIndex)
		{
			// Result in model units; stays 0 only if every path below leaves it unchanged.
			double dDistL = 0;

			IBeam pColumnBeam = (IBeam)m_joint.InputObjects[0];
			IBeam pDiagOcc = null;
			switch (nDiagIndex)
			{
				case 1:
					pDiagOcc = (IBeam)m_joint.InputObjects[1];
					break;
				case 2:
					pDiagOcc = (IBeam)m_joint.InputObjects[(int)m_joint.InputObjects.Count / 2];
					break;
				default:
					pDiagOcc = (IBeam)m_joint.InputObjects[(int)m_joint.InputObjects.Count - 1];
					break;
			}

			ICS3d pCSBeamStart = pColumnBeam.PhysicalCSStart;
			ICS3d pCSDiagStart = pDiagOcc.PhysicalCSStart;

			IVector3d vectBeamStart = pCSBeamStart.XAxis;
			IVector3d vectDiagStart = pCSDiagStart.XAxis;

			IVector3d vect = (IVector3d)new Vector3dClass();

			// The diagonal's own axes, as in the single gusset: the gauge points are split and
			// carried along the diagonal (vectBeamX), so where on its length they lie does not count.
			IVector3d vectBeamZ = pCSDiagStart.ZAxis;
			IVector3d vectBeamY = pCSDiagStart.YAxis;
			IVector3d vectBeamX = pCSDiagStart.XAxis;

			ICS3d csBeamStartCut = null, csDiagStartCut = null;
			eBeamEnd eBeamCutEnd = default(eBeamEnd), eGussetBeamCutEnd = default(eBeamEnd);
			// Finds the cut coordinate systems between the diagonal and the chord, and which
			// diagonal end is cut; csDiagStartCut supplies the point the reference plane passes
			// through.
			pDiagOcc.getCutOuterCS(false, pColumnBeam, ref csBeamStartCut, ref csDiagStartCut, ref eBeamCutEnd, ref eGussetBeamCutEnd, true);

			// When the cut is at the diagonal's start, its X axis is reversed so the cross
			// products below use the opposite diagonal direction.
			if (eBeamCutEnd == eBeamEnd.beamEnd_Start)
			{
				vectDiagStart.Multiply(-1.0);
			}

			IPoint3d ptDiagCutStart = csDiagStartCut.Origin;

			// vect is normal to the plane holding the chord and diagonal axes; crossing the chord
			// axis with it again gives a direction in that plane perpendicular to the chord, used
			// as the normal of plPlane1.
			vect = vectBeamStart.CrossProduct(vectDiagStart);
			vectDiagStart = vectBeamStart.CrossProduct(vect);
			IPlane plPlane1 = (IPlane)new planeClass();
			IPlane plPlane2 = (IPlane)new planeClass();
			plPlane1.CreateFromPointAndNormal(ptDiagCutStart, vectDiagStart);
			// Project changes vectBeamY in place, so it is read again from the diagonal's coordinate
			// system once the orthogonality test is done.
			vectBeamY.Project(plPlane1);
			// The test asks whether the diagonal's Y axis, once projected, lines up with the
			// chord–diagonal plane normal; this orientation decides whether Y or Z serves as the
			// gauge direction below.
			bool bAreVectorsOrtho = vectBeamY.IsParallelWith(vect);

			vectBeamY = pCSDiagStart.YAxis;

			// The draft lines of the diagonal's profile are the gauge points used to measure the
			// edge distance.
			IProfType pProfInfo = pDiagOcc.getProfType();
			IPoint3dArray aPointsGauge = pProfInfo.getDraftLines();

			IPoint3dArray aPointsTemp = (IPoint3dArray)new Point3dArrayClass();
			for (int nI = 0; nI < (int)aPointsGauge.Count; ++nI)
			{
				IPoint3d ptTemp = (IPoint3d)new Point3dClass();
				ptTemp = aPointsGauge[(object)nI];
				IMatrix3d aMatSys2XY = pDiagOcc.getMatSysAsXY2Sys();
				ptTemp.TransformBy(aMatSys2XY);

				IMatrix3d mat = pDiagOcc.PhysicalCSMid.Matrix3d;
				ptTemp.TransformBy(mat);
			}

			IVector3d vectGLProjDir = (IVector3d)new Vector3dClass();
			IPlane plGLProj1 = (IPlane)new planeClass();
			IPlane plGLProj2 = (IPlane)new planeClass();
			IPoint3d ptLowLLCorner = null, ptHigh = null, ptTemp1 = null;

			// Reference axis 7 gives the corner point that every distance below is measured from.
			pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_7, ref ptLowLLCorner, ref vectGLProjDir);

			// In the orthogonal case ptTemp1 ends at reference axis 9 and plGLProj2 uses the Y
			// normal; otherwise it ends at reference axis 1 and plGLProj2 uses the Z normal, with
			// the roles of Y and Z swapped for plGLProj1.
			if (bAreVectorsOrtho)
			{
				pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_5, ref ptTemp1, ref vectGLProjDir);
				plGLProj1.CreateFromPointAndNormal(ptTemp1, vectBeamZ);
				pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_9, ref ptTemp1, ref vectGLProjDir);
				plGLProj2.CreateFromPointAndNormal(ptLowLLCorner, vectBeamY);
			}
			else
			{
				pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_5, ref ptTemp1, ref vectGLProjDir);
				plGLProj1.CreateFromPointAndNormal(ptTemp1, vectBeamY);
				pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_1, ref ptTemp1, ref vectGLProjDir);
				plGLProj2.CreateFromPointAndNormal(ptLowLLCorner, vectBeamZ);
			}
			// Get projection direction
			vectGLProjDir = ptTemp1.Subtract(ptLowLLCorner);

			// Only gauge points on the far side of plGLProj1 from the corner are kept; the highest
			// of them along the projection direction is moved along the diagonal axis onto a
			// cross-section plane through the corner, and the vector between the two becomes the
			// measured one.
			if ((int)aPointsGauge.Count > 0)
			{
				// get height of the points field
				IPoint3dArray aPointsSplitted = (IPoint3dArray)new Point3dArrayClass();
				splitGaugePoints(aPointsGauge, ptLowLLCorner, plGLProj1, out aPointsSplitted);
				getHighestPt(aPointsSplitted, vectGLProjDir, out ptHigh);
				plPlane1.CreateFromPointAndNormal(ptLowLLCorner, vectBeamX);
				ptHigh.Project(plPlane1, vectBeamX);
				vectGLProjDir = ptLowLLCorner.Subtract(ptHigh);
			}
			// Projecting onto plGLProj2 drops the component along that plane's normal before the
			// parallel test.
			vectGLProjDir.Project(plGLProj2);

			bool bPIsParallel;
			if (bAreVectorsOrtho == false)
				bPIsParallel = vectGLProjDir.IsParallelWith(vectBeamY);
			else
				bPIsParallel = vectGLProjDir.IsParallelWith(vectBeamZ);
			// If the projected vector runs along the gauge direction, its length is the edge
			// distance.
			if (bPIsParallel == true)
			{
				dDistL = vectGLProjDir.Length;
			}
			else
			{
				// Otherwise the distance falls back to half the corner-to-reference-point length;
				// for example, a length of 80 gives 40.
				if (bAreVectorsOrtho)
					pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_9, ref ptTemp1, ref vectGLProjDir);
				else
					pDiagOcc.getRefAxisWCS(eProfRefAxis.eProfRefIndex_1, ref ptTemp1, ref vectGLProjDir);

				vectGLProjDir = ptTemp1.Subtract(ptLowLLCorner);
				dDistL = vectGLProjDir.Length;
				dDistL = dDistL * 0.5;
			}
			return dDistL;
		}

		/// <summary>
		/// Builds a new array of the gauge points lying on the opposite side of plSplit from
		/// ptKLowLeft; the input array is not changed.
		/// </summary>
		void splitGaugePoints(IPoint3dArray ptsGauge, IPoint3d ptKLowLeft, IPlane plSplit, out IPoint3dArray ptsGaugeSplitted)
		{
			ptsGaugeSplitted = (IPoint3dArray)new Point3dArrayClass();
			int nCount = (int)ptsGauge.Count;
			for (int nInd = 0; nInd < nCount; ++nInd)
			{
				IPoint3d ptTemp = ptsGauge[(object)nInd];
				bool bOnSameSide = false;
				pointsOnSameSideOfPlane(plSplit, ptKLowLeft, ptTemp, out bOnSameSide);
				if (bOnSameSide == false)
					ptsGaugeSplitted.Add(ptTemp);
			}
		}

		/// <summary>
		/// Each point is projected orthogonally onto the plane, and the two offsets from their
		/// projections are compared; codirectional offsets, within tolerance 0.001, mean the same
		/// side.
		/// </summary>
		void pointsOnSameSideOfPlane(IPlane plane, IPoint3d pt1, IPoint3d pt2, out bool bPointsOnSameSide)
		{
			IVector3d vect1 = (IVector3d)new Vector3dClass();
			IVector3d vect2 = (IVector3d)new Vector3dClass();
			IPoint3d pt1OnPlane = (IPoint3d)new Point3dClass();
			IPoint3d pt2OnPlane = (IPoint3d)new Point3dClass();
			pt1OnPlane.setFrom(pt1);
			pt2OnPlane.setFrom(pt2);
			pt1OnPlane.orthoProject(plane);
			pt2OnPlane.orthoProject(plane);
			vect1 = pt1.Subtract(pt1OnPlane);
			vect2 = pt2.Subtract(pt2OnPlane);
			bool bPointsSameSide = vect1.IsCodirectionalWithTol(vect2, 0.001);
			if (bPointsSameSide == true)
			{
				bPointsOnSameSide = true;
				return;
			}
			bPointsOnSameSide = false;
		}

		/// <summary>
		/// Copies every point into a new array so that sorting does not reorder the caller's array,
		/// sorts the copy with Utils.SortPoints along vector, and takes the element at index 0 as
		/// the highest.
		/// </summary>
		void getHighestPt(IPoint3dArray points, IVector3d vector, out IPoint3d ptHighest)
		{
			ptHighest = (IPoint3d)new Point3dClass();
			IPoint3dArray aPointsTemp = (IPoint3dArray)new Point3dArrayClass();
			for (int nI = 0; nI < (int)points.Count; ++nI)
			{
				IPoint3d ptTemp = points[(object)nI];
				IPoint3d ptTemp1 = (IPoint3d)new Point3dClass();
				ptTemp1.setFrom(ptTemp);
				aPointsTemp.Add(ptTemp1);
			}
			Utils.SortPoints(ref aPointsTemp, vector);
			ptHighest = aPointsTemp[(object)0];
		}

		/// <summary>
		/// Writes the column moment, axial force and shear for one load case; nTorsorsIndex must be
		/// below the case count used to size m_dfMc, m_dfNc and m_dfVc in setDefaultValues.
		/// </summary>
		void addColumnForcesValues(JointDesignReport Report, int nTorsorsIndex)
		{
			Report.AddSection(Prompts.Instance["JColumnEfforts"]);
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_M"], m_dfMc[nTorsorsIndex]));
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_N"], m_dfNc[nTorsorsIndex]));
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_V"], m_dfVc[nTorsorsIndex]));
		}

		#endregion
	}
}
