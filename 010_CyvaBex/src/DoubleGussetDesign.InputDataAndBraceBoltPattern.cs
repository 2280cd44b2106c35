/*
 * Reads a double-gusset joint's stored settings and turns them into report text and bolt patterns.
 * setInputBeamData adds a chapter for the design standard and one section for each of three input
 * members. It treats input object 0 as the column and objects 1 and 2 as the two diagonals.
 * readFillerData fills a JointFillerData from named joint parameters, using a default wherever a
 * value has not been stored. getBoltPattern then builds one diagonal's RectangularBoltPattern from
 * that structure, so the structure must be filled before it is called. The two methods share the
 * joint, the design system and the material fields of this partial class.
 */
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using MsgBox = System.Windows.Forms.MessageBox;

namespace CyvaBex
{
    public partial class DoubleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Writes the input-member part of the design report. It assumes the joint holds at least
        /// three input objects, each castable to IBeam.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            // Rebuilds the unit formatter from the joint's units on every call, so any later
            // formatting matches the joint's current unit setting.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

            // Only the LRFD standard gets the LRFD chapter; any other m_NAStandard value is
            // reported as ASD.
            if (m_NAStandard == NAStandard.NASTANDARD_LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }

            string sID = "";
            string sMainBeamID = "";

            // Input object 0 is reported as the column. The format arguments are passed in this
            // order: profile run name, the ID from Utils.GetAstID, then the column material's run
            // name.
            sMainBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            sID = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["Column"], sID, sMainBeamID, m_ColumnMaterial.MaterialRunName));

            // The two reads below reuse sMainBeamID and sID, so each section must be added before
            // the variables are overwritten.
            sMainBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            sID = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();

            // Both diagonals use the same "Diagonal" prompt; only the arguments differ, with the
            // material taken from m_Diagonal1Material or m_Diagonal2Material.
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"], sID, sMainBeamID, m_Diagonal1Material.MaterialRunName));

            sMainBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[2]);
            sID = ((IBeam)m_joint.InputObjects[2]).getProfType().getRunname();

            // This reads the second diagonal from the fixed index 2, while getBoltPattern reads it
            // as the last input object; the two match only when there are exactly three inputs.
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"], sID, sMainBeamID, m_Diagonal2Material.MaterialRunName));
        }

        /// <summary>
		/// Method to read all of the data for the GD design and fill it into datafields of the JointFillerData structure
		/// </summary>
		/// <param name="fillerData"> OUT passed Datastructure for the JointFillerData  </param>
		private void readFillerData(ref JointFillerData fillerData)
		{
			// GD specific Data
			fillerData.dPlateThickness	= (double) Utils.getJointParameter(m_joint, "PlateThickness"	, Utils.getDefaultDBL("C300_Thickness"));
			// Each call returns the parameter stored under the given key, or else the default
			// passed as the last argument. The defaults are written as (double) or (int) literals
			// so that their types match the cast applied to the result.
			fillerData.dDist2Diag1		= (double) Utils.getJointParameter(m_joint, "Dist2Diag1"		, (double) 20);
			fillerData.dDist2Diag2		= (double) Utils.getJointParameter(m_joint, "Dist2Diag2"		, (double) 20);
			fillerData.dGap				= (double) Utils.getJointParameter(m_joint, "Gap"				, (double) 0);
			fillerData.nChamfer			= (int) Utils.getJointParameter(m_joint, "Chamfer"				, (int) 2);
			fillerData.nShape             = (int)Utils.getJointParameter(m_joint, "Shape"                     , (int)0);
            fillerData.nGussetPlCentered  = (int)Utils.getJointParameter(m_joint, "GussetPlCentered"          , (int) 0);
			
			// Joint Data
			fillerData.dGDDiameter			= (double) Utils.getJointParameter(m_joint, "GDDiameter"		, Utils.getDefaultDBL("C401_Diameter"));
			fillerData.sGDBoltsStandard		= (string) Utils.getJointParameter(m_joint, "GDBoltsStandard"	, Utils.getDefaultSTR("C401_Norm"));
			fillerData.sGDBoltsMaterial		= (string) Utils.getJointParameter(m_joint, "GDBoltsMaterial"	, Utils.getDefaultSTR("C401_Material"));
			fillerData.sGDBoltsSet			= (string) Utils.getJointParameter(m_joint, "GDBoltsSet"		, Utils.getDefaultSTR("C401_Garnitur"));
			fillerData.nGDNoLinesDiag1		= (int) Utils.getJointParameter(m_joint, "GDNoLinesDiag1"		, 2);
			fillerData.nGDNoColumnsDiag1	= (int) Utils.getJointParameter(m_joint, "GDNoColumnsDiag1"		, 1);
			fillerData.nGDNoLinesDiag2		= (int) Utils.getJointParameter(m_joint, "GDNoLinesDiag2"		, 2);
			fillerData.nGDNoColumnsDiag2	= (int) Utils.getJointParameter(m_joint, "GDNoColumnsDiag2"		, 1);

			// These three defaults are products of a factor and a diameter. For example, a
			// diameter of 20 and an edge factor of 1.5 give 30, which is passed with 5 to
			// Utils.roundValueUp.
			double intermediateDistance	 = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
			double diameter				 = Utils.getDefaultDBL("C0_Pattern_Diameter");
			double edgeDistance			 = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
			fillerData.dDistBoltDiag1		= (double) Utils.getJointParameter(m_joint, "DistBoltDiag1"		, Utils.roundValueUp(edgeDistance * diameter, 5));
			fillerData.dIntermedDistLines1	= (double) Utils.getJointParameter(m_joint, "IntermedDistLines1", Utils.roundValueUp(diameter * intermediateDistance, 5));
			fillerData.dDistBoltGusset1		= (double) Utils.getJointParameter(m_joint, "DistBoltGusset1"	, Utils.roundValueUp(edgeDistance * diameter, 5));
			// The default comes from computeDistToGaugeLines4Angles for diagonal 1, or for
			// diagonal 2 below. C# evaluates arguments before the call, so that method runs even
			// when EdgeDist1 is already stored.
			fillerData.dEdgeDist1			= (double) Utils.getJointParameter(m_joint, "EdgeDist1"			, computeDistToGaugeLines4Angles(1));
			// The column spacing default depends on dGDDiameter, which is read above, so that read
			// must stay before this line. A diameter of 20 passes 40 to roundValueUp.
			fillerData.dIntermedDistCols1	= (double) Utils.getJointParameter(m_joint, "IntermedDistCols1"	, Utils.roundValueUp(2 * fillerData.dGDDiameter, 5));
			fillerData.dDistBoltDiag2		= (double) Utils.getJointParameter(m_joint, "DistBoltDiag2"		, Utils.roundValueUp(edgeDistance * diameter, 5));
			fillerData.dIntermedDistLines2	= (double) Utils.getJointParameter(m_joint, "IntermedDistLines2", Utils.roundValueUp(diameter * intermediateDistance, 5));
			fillerData.dDistBoltGusset2		= (double) Utils.getJointParameter(m_joint, "DistBoltGusse2"	, Utils.roundValueUp(edgeDistance * diameter, 5));
			fillerData.dEdgeDist2			= (double) Utils.getJointParameter(m_joint, "EdgeDist2"			, computeDistToGaugeLines4Angles(2));
			fillerData.dIntermedDistCols2	= (double) Utils.getJointParameter(m_joint, "IntermedDistCols2"	, Utils.roundValueUp(2 * fillerData.dGDDiameter, 5));
			fillerData.dProjection1			= (double) Utils.getJointParameter(m_joint, "Projection1"		, (double) 0);
			fillerData.dProjection2			= (double) Utils.getJointParameter(m_joint, "Projection2"		, (double) 0);
			fillerData.dProjection3			= (double) Utils.getJointParameter(m_joint, "Projection3"		, (double) 0);
			fillerData.dProjection4			= (double) Utils.getJointParameter(m_joint, "Projection4"		, (double) 0);
            fillerData.nParallelGussetPlate = (int)Utils.getJointParameter(m_joint, "ParallelGussetPlate"   , (int)0);
			fillerData.dHeight				= (double) Utils.getJointParameter(m_joint, "Height"			, (double) 0);
			fillerData.dProjection5			= (double) Utils.getJointParameter(m_joint, "Projection5"		, (double) 0);
			fillerData.dProjection6			= (double) Utils.getJointParameter(m_joint, "Projection6"		, (double) 0);
			fillerData.dProjection7			= (double) Utils.getJointParameter(m_joint, "Projection7"		, (double) 0);
			fillerData.dLength				= (double) Utils.getJointParameter(m_joint, "Length"			, (double) 0);
			double gussetWeldThickness		= Utils.getDefaultDBL("C800_Thickness");
			// One default weld thickness, C800_Thickness, serves the beam-to-gusset weld and both
			// diagonal-to-gusset welds unless each is stored separately.
			fillerData.dBeamGussetWeldTh		= (double) Utils.getJointParameter(m_joint, "BeamGussetWeldTh"	, gussetWeldThickness);
			fillerData.nBeamGussetWeldLocation	= (int) Utils.getJointParameter(m_joint, "BeamGussetWeldLocation"	, (int) 2);
			fillerData.dDiagGussetWeldTh1		= (double) Utils.getJointParameter(m_joint, "Diag1GussetWeldTh"		, gussetWeldThickness);
			fillerData.nDiagGussetWeldLocation1	= (int) Utils.getJointParameter(m_joint, "Diag1GussetWeldLocation"	, (int) 0);
			fillerData.dWeldLength1				= (double) Utils.getJointParameter(m_joint, "Diag1WeldLength"		, (double) 100);
			fillerData.dDiagGussetWeldTh2		= (double) Utils.getJointParameter(m_joint, "Diag2GussetWeldTh"		, gussetWeldThickness);
			fillerData.nDiagGussetWeldLocation2	= (int) Utils.getJointParameter(m_joint, "Diag2GussetWeldLocation"	, (int) 0);
			fillerData.dWeldLength2				= (double) Utils.getJointParameter(m_joint, "Diag2WeldLength"		, (double) 100);
			fillerData.dStiffThickness			= (double) Utils.getJointParameter(m_joint, "Thickness"				, Utils.getDefaultDBL("C300_Thickness"));
			fillerData.nStiffener				= (int) Utils.getJointParameter(m_joint, "Stiffener"				, (int) 0);
			fillerData.width1					= (double) Utils.getJointParameter(m_joint, "Stiffener1Width"		, (double) 0);
			fillerData.width2					= (double) Utils.getJointParameter(m_joint, "Stiffener2Width"		, (double) 0);
			fillerData.nCreateEndPlatePg9		= (int) Utils.getJointParameter(m_joint, "CreateEndPlatePg9"		, (int) 0);
			fillerData.dThicknessPg9			= (double) Utils.getJointParameter(m_joint, "ThicknessPg9"			, Utils.getDefaultDBL("C300_Thickness"));
			fillerData.nWidthLayoutPg9			= (int) Utils.getJointParameter(m_joint, "WidthLayoutPg9"			, (int) 0);
			fillerData.dWidthPg9				= (double) Utils.getJointParameter(m_joint, "WidthPg9"				, (double) 0);
			fillerData.dWidthOffset1Pg9			= (double) Utils.getJointParameter(m_joint, "WidthOffset1Pg9"		, (double) 0);
			fillerData.dWidthOffset2Pg9			= (double) Utils.getJointParameter(m_joint, "WidthOffset2Pg9"		, (double) 0);
			fillerData.nHeightLayoutPg9			= (int) Utils.getJointParameter(m_joint, "HeightLayoutPg9"			, (int) 0);
			fillerData.dHeightPg9				= (double) Utils.getJointParameter(m_joint, "HeightPg9"				, (double) 0);
			fillerData.dHeightOffset1Pg9		= (double) Utils.getJointParameter(m_joint, "HeightOffset1Pg9"		, (double) 0);
			fillerData.dHeightOffset2Pg9		= (double) Utils.getJointParameter(m_joint, "HeightOffset2Pg9"		, (double) 0);
			fillerData.nBoltLayout				= (int) Utils.getJointParameter(m_joint, "BoltLayout"				, (int) 0);
            fillerData.nBoltsOnGaugeLine        = (int) Utils.getJointParameter(m_joint, "BoltsOnGaugeLine"         , (int)1);
            fillerData.dGauge					= (double) Utils.getJointParameter(m_joint, "Gauge"					, (double) 0);
			fillerData.dEdgeDistance1			= (double) Utils.getJointParameter(m_joint, "EdgeDistance1"			, Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dEdgeDistance2			= (double) Utils.getJointParameter(m_joint, "EdgeDistance2"			, Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dOffset1					= (double) Utils.getJointParameter(m_joint, "Offset1"				, (double) 0);
			fillerData.nNumberOfBolts			= (int) Utils.getJointParameter(m_joint, "NumberOfBolts"			, 2);
			fillerData.dIntermediateDistance	= (double) Utils.getJointParameter(m_joint, "IntermediateDistance"	, Utils.getDefaultDBL("C0_Pattern_Dx"));
			fillerData.dEdgeDistance3			= (double) Utils.getJointParameter(m_joint, "EdgeDistance3"			, Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dEdgeDistance4			= (double) Utils.getJointParameter(m_joint, "EdgeDistance4"			, Utils.getDefaultDBL("C0_Pattern_Wy"));
			fillerData.dOffset2					= (double) Utils.getJointParameter(m_joint, "Offset2"				, (double) 0);
			fillerData.dBoltsDiameter			= (double) Utils.getJointParameter(m_joint, "BoltsDiameter"			, Utils.getDefaultDBL("C401_Diameter"));
			fillerData.sBoltsStandard			= (string) Utils.getJointParameter(m_joint, "BoltsStandard"			, Utils.getDefaultSTR("C401_Norm"));
			fillerData.sBoltsMaterial			= (string) Utils.getJointParameter(m_joint, "BoltsMaterial"			, Utils.getDefaultSTR("C401_Material"));
			fillerData.sBoltsSet				= (string) Utils.getJointParameter(m_joint, "BoltsSet"				, Utils.getDefaultSTR("C401_Garnitur"));
			fillerData.nSlottedParts			= (int) Utils.getJointParameter(m_joint, "SlottedParts"				, (int) 0);
			fillerData.nSlotDirection			= (int) Utils.getJointParameter(m_joint, "SlotDirection"			, (int) 0);
			fillerData.dSlotOffset				= (double) Utils.getJointParameter(m_joint, "SlotOffset"			, (double) 0);
			// The slot length default is twice the C401_Diameter default. It does not use the
			// BoltsDiameter value read above.
			fillerData.dSlotLength				= (double) Utils.getJointParameter(m_joint, "SlotLength"			, (double) 2 * Utils.getDefaultDBL("C401_Diameter"));
			fillerData.nBGConnectionType		= (int) Utils.getJointParameter(m_joint, "BGConnectionType"			, (int) 1);
			// The second bolt group is read only when BGConnectionType is greater than 1. For
			// types 0 and 1, these fields keep whatever values the caller's struct already held,
			// because it is passed by ref.
			if (fillerData.nBGConnectionType > 1)
			{
				fillerData.dBGDiameter				= (double) Utils.getJointParameter(m_joint, "BGDiameter"		, Utils.getDefaultDBL("C401_Diameter"));
				fillerData.sBGBoltsStandard			= (string) Utils.getJointParameter(m_joint, "BGBoltsStandard"	, Utils.getDefaultSTR("C401_Norm"));
				fillerData.sBGBoltsMaterial			= (string) Utils.getJointParameter(m_joint, "BGBoltsMaterial"	, Utils.getDefaultSTR("C401_Material"));
				fillerData.sBGBoltsSet				= (string) Utils.getJointParameter(m_joint, "BGBoltsSet"		, Utils.getDefaultSTR("C401_Garnitur"));
				fillerData.nBoltsInGroup1Along		= (int) Utils.getJointParameter(m_joint, "BoltsInGroup1Along"	, (int) 2);
				fillerData.dDist4Gr1				= (double) Utils.getJointParameter(m_joint, "Dist4Gr1"			, Utils.roundValueUp(intermediateDistance * diameter, 5));
				fillerData.nBoltsInGroup2Along		= (int) Utils.getJointParameter(m_joint, "BoltsInGroup2Along"	, (int) 2);
				fillerData.dDist4Gr2				= (double) Utils.getJointParameter(m_joint, "Dist4Gr2"			, Utils.roundValueUp(intermediateDistance * diameter, 5));
				fillerData.nBoltsPositionAlong		= (int) Utils.getJointParameter(m_joint, "BoltsPositionAlong"	, (int) 0);
				fillerData.dDistBtwGroups			= (double) Utils.getJointParameter(m_joint, "DistBtwGroups"		, (double) 100);
				fillerData.dDistGussetBoltAlong		= (double) Utils.getJointParameter(m_joint, "DistGussetBoltAlong"	, Utils.roundValueUp(edgeDistance * diameter, 5));
				fillerData.dOffset					= (double) Utils.getJointParameter(m_joint, "Offset"			, (double) 0);
				// Unlike most integer defaults here, this one is 1, so bolts are created inside
				// unless the joint stores otherwise.
				fillerData.nCreateBoltsInside		= (int) Utils.getJointParameter(m_joint, "CreateBoltsInside"	, 1);
				// Trusquinage
				double lMin = 0;
				// Gauge-line distance of the column (input 0). It is computed only inside this
				// branch, because only Trusquinage needs it.
				Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out lMin, false);
				// A positive gauge distance from the column becomes the default. A zero or
				// negative result falls back to 30. For example, lMin 55 gives 55, and lMin 0
				// gives 30.
				fillerData.dTrusquinage				= (double) Utils.getJointParameter(m_joint, "Trusquinage"		, lMin > 0 ? lMin : 30);
				fillerData.nNoBoltsAcross			= (int) Utils.getJointParameter(m_joint, "NoBoltsAcross"		, (int) 1);
				fillerData.dDistBtwBoltsAcross		= (double) Utils.getJointParameter(m_joint, "DistBtwBoltsAcross", (double) 50);
				fillerData.dDistGussetBoltAcross	= (double) Utils.getJointParameter(m_joint, "DistGussetBoltAcross"	, (double) 0);
			}
		}
		
		/// <summary>
		/// Builds the bolt pattern for one diagonal from values already loaded into fillerData.
		/// nDiagIndex 1 selects diagonal 1 and InputObjects[1]; any other value selects diagonal 2
		/// and the last input object.
		/// </summary>
		private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern, int nDiagIndex)
		{
			IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
			IBeam diagBeam;
			int nNumberOfLines;
			int nNumberOfCols;
			double distBoltLine;
			double distBoltGusset;
			double edgeDistance;
			double intermedLinesDist;
			double intermedGaugesDist;

			if (nDiagIndex == 1)
			{
				diagBeam = (IBeam)m_joint.InputObjects[1];

				nNumberOfLines		= fillerData.nGDNoLinesDiag1;
				nNumberOfCols		= fillerData.nGDNoColumnsDiag1;
				distBoltLine		= fillerData.dDistBoltDiag1;
				edgeDistance		= fillerData.dEdgeDist1;
				intermedLinesDist	= fillerData.dIntermedDistLines1;
				intermedGaugesDist	= fillerData.dIntermedDistCols1;
				distBoltGusset		= fillerData.dDistBoltGusset1;
			}
			else
			{
				// The last input object is used here rather than index 2, so the result depends on
				// the count of input objects.
				diagBeam = (IBeam)m_joint.InputObjects[m_joint.InputObjects.Count - 1];

				nNumberOfLines		= fillerData.nGDNoLinesDiag2;
				nNumberOfCols		= fillerData.nGDNoColumnsDiag2;
				distBoltLine		= fillerData.dDistBoltDiag2;
				edgeDistance		= fillerData.dEdgeDist2;
				intermedLinesDist	= fillerData.dIntermedDistLines2;
				intermedGaugesDist	= fillerData.dIntermedDistCols2;
				distBoltGusset		= fillerData.dDistBoltGusset2;
			}

			// With zero lines or zero columns, the pattern is created empty with the GD diameter
			// and the method returns at once. Row gaps, column gaps and hole sizes are not set in
			// that case.
			if ((nNumberOfLines == 0) || (nNumberOfCols == 0))
			{
				BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);
				return;
			}
			
			// Row gaps are written at indices 0 to nNumberOfLines. The first is the distance to
			// the diagonal end, the middle ones are line spacings, and the last is the distance to
			// the gusset. For example, 2 lines give [DistBoltDiag, IntermedDistLines,
			// DistBoltGusset].
			BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNumberOfLines, nNumberOfCols, fillerData.dGDDiameter, 2);
			BoltPattern.IntermedDistRows[0] = distBoltLine;
			for (int i = 1; i < nNumberOfLines; i++)
			{
				BoltPattern.IntermedDistRows[i] = intermedLinesDist;
			}
			BoltPattern.IntermedDistRows[nNumberOfLines] = distBoltGusset;

			bool isRotated;
			// The rotation check between diagonal and main beam decides which profile dimension
			// bounds the columns: ePD_Ea when rotated, ePD_B otherwise.
			Utils.isMainBeamRotated(diagBeam, mainBeam, out isRotated, true);
            double dim = 0;
			if (isRotated)
			{
				dim = diagBeam.getProfType().getGeometricalData(eProfCommonData.ePD_Ea);
			}
			else
			{
				dim = diagBeam.getProfType().getGeometricalData(eProfCommonData.ePD_B); 
			}

			// Column gaps follow the same layout as the rows: the edge distance first, then
			// nNumberOfCols − 1 gauge spacings, then a closing remainder.
			BoltPattern.IntermedDistCols[0] = edgeDistance;
			for (int i = 1; i < nNumberOfCols; i++)
			{
				BoltPattern.IntermedDistCols[i] = intermedGaugesDist;
			}
			// The last gap is whatever remains of dim, so all gaps add up to the profile
			// dimension. For example, dim 100, edge 30, 2 columns and gauge 40 give [30, 40, 30].
			// If the edge distance and gauges exceed dim, the value becomes negative.
			BoltPattern.IntermedDistCols[nNumberOfCols] = dim - edgeDistance - (nNumberOfCols - 1) * intermedGaugesDist;


			// The hole tolerance is added to the GD bolt diameter in both directions. For example,
			// a diameter of 20 and a tolerance of 2 give 22 by 22.
			double holeTolerance = (double) Utils.getDefaultDBL("C401_HoleTolerance");
			// Sets both hole entries, indices 0 and 1, to the same size with zero offsets. This
			// matches the 2 passed to the pattern constructor above.
			for (int i = 0; i < 2; i++)
			{
				BoltPattern.Hole.HorizLength[i] = fillerData.dGDDiameter + holeTolerance;
				BoltPattern.Hole.VertLength[i] = fillerData.dGDDiameter + holeTolerance;
				BoltPattern.Hole.HorizOffset[i] = 0;
				BoltPattern.Hole.VertOffset[i] = 0;
			}
		}
    }
}
