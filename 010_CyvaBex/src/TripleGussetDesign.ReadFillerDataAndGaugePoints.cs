/*
 * Reads every setting of a three-diagonal gusset joint into a JointFillerData structure and works
 * out the default edge distance from a diagonal's gauge lines to the end of its profile.
 * readFillerData takes each value from the joint through Utils.getJointParameter, with a fallback
 * that is a literal, a Utils default, or a value computed from the joint's geometry. For the
 * EdgeDist defaults it calls computeDistToGaugeLines4Angles, which reads the main beam at input
 * index 0 and one diagonal at index 1, 2 or 3. That method moves the diagonal's draft-line points
 * to world coordinates and keeps those beyond a cut plane with splitGaugePoints, which relies on
 * pointsOnSameSideOfPlane. getHighestPt then picks one of them, and the method returns either the
 * offset to that point or half a reference width.
 */
using System;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Loads design data into a structure.
        /// </summary>
        /// <param name="fillerData">Structure to be loaded.</param>
        private void readFillerData(ref JointFillerData fillerData)
        {
            // Loads Gusset distances and dimensions.
            fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
            // The three gusset-to-diagonal distances fall back to 20.0 when the joint stores no
            // value; all three defaults are equal.
            fillerData.dDist2Diag1 = (double)Utils.getJointParameter(m_joint, "Dist2Diag1", 20.0);
            fillerData.dDist2Diag2 = (double)Utils.getJointParameter(m_joint, "Dist2Diag2", 20.0);
            fillerData.dDist2Diag3 = (double)Utils.getJointParameter(m_joint, "Dist2Diag3", 20.0);
            // Shape and centring are integer option codes, and both default to 0.
            fillerData.nShape = (int)Utils.getJointParameter(m_joint, "Shape", 0);
            fillerData.nGussetPlCentered = (int)Utils.getJointParameter(m_joint, "GussetPlCentered", 0);

            // Loads Gusset bolts parameters.
            fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint, "GDDiameter", Utils.getDefaultDBL("C401_Diameter"));
            // The bolt standard, material and set defaults come from the same C401 group as the
            // diameter, so a new joint starts with one consistent bolt definition.
            fillerData.sGDBoltsStandard = (string)Utils.getJointParameter(m_joint, "GDBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sGDBoltsMaterial = (string)Utils.getJointParameter(m_joint, "GDBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sGDBoltsSet = (string)Utils.getJointParameter(m_joint, "GDBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            // Each diagonal starts with a grid of 2 lines by 1 column of gusset bolts.
            fillerData.nGDNoLinesDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag1", 2);
            fillerData.nGDNoColumnsDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag1", 1);
            fillerData.nGDNoLinesDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag2", 2);
            fillerData.nGDNoColumnsDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag2", 1);
            fillerData.nGDNoLinesDiag3 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag3", 2);
            fillerData.nGDNoColumnsDiag3 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag3", 1);

            // Loads Gusset holes positions.
            double minIntermedDistHoles = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            // These three defaults are read once and shared by every hole-distance fallback below,
            // so all three diagonals start with the same spacing rules.
            double dDiameter = Utils.getDefaultDBL("C0_Pattern_Diameter");
            double minEdgeDistHoles = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
            // The fallback is the edge factor times the pattern diameter, passed to
            // Utils.roundValueUp with 5; for example, a factor of 1.5 and a diameter of 20 give a
            // product of 30 before rounding.
            fillerData.dDistBoltDiag1 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag1", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            // Spacing between bolt lines uses the intermediate factor times the pattern diameter,
            // where the line above uses the edge factor.
            fillerData.dIntermedDistLines1 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines1", 
                                                                                Utils.roundValueUp(dDiameter * minIntermedDistHoles, 5));
            fillerData.dDistBoltGusset1 = (double)Utils.getJointParameter(m_joint, "DistBoltGusset1", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            // C# evaluates arguments before the call, so computeDistToGaugeLines4Angles runs even
            // when EdgeDist1 is already stored on the joint. That means the joint needs a diagonal
            // at input index 1 whenever this method runs.
            fillerData.dEdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", computeDistToGaugeLines4Angles(1));
            // This default is twice the gusset bolt diameter, so it depends on dGDDiameter being
            // read earlier in this method; a diameter of 20 gives 40 before rounding.
            fillerData.dIntermedDistCols1 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols1", 
                                                                                Utils.roundValueUp(2 * fillerData.dGDDiameter, 5));

            // Diagonal 2 repeats diagonal 1's defaults, with its own parameter keys.
            fillerData.dDistBoltDiag2 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag2", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            fillerData.dIntermedDistLines2 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines2", 
                                                                                Utils.roundValueUp(dDiameter * minIntermedDistHoles, 5));
            // The key string is read exactly as written, so joints that already store values rely
            // on this spelling.
            fillerData.dDistBoltGusset2 = (double)Utils.getJointParameter(m_joint, "DistBoltGusse2", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            // This evaluates geometry for the diagonal at input index 2 each time the method runs.
            fillerData.dEdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", computeDistToGaugeLines4Angles(2));
            fillerData.dIntermedDistCols2 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols2", 
                                                                                Utils.roundValueUp(2 * fillerData.dGDDiameter, 5));

            // Diagonal 3 uses the same default formulas again.
            fillerData.dDistBoltDiag3 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag3", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            fillerData.dIntermedDistLines3 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines3",
                                                                                Utils.roundValueUp(dDiameter * minIntermedDistHoles, 5));
            fillerData.dDistBoltGusset3 = (double)Utils.getJointParameter(m_joint, "DistBoltGusse3", 
                                                                                Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
            // Any index other than 1 or 2 selects input index 3 inside
            // computeDistToGaugeLines4Angles; here it is 3.
            fillerData.dEdgeDist3 = (double)Utils.getJointParameter(m_joint, "EdgeDist3", computeDistToGaugeLines4Angles(3));
            fillerData.dIntermedDistCols3 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols3", 
                                                                                Utils.roundValueUp(2 * fillerData.dGDDiameter, 5));

            // Projections 1 to 4 default to 0.0, so with no stored value they add no offset.
            fillerData.dProjection1 = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
            fillerData.dProjection2 = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
            fillerData.dProjection3 = (double)Utils.getJointParameter(m_joint, "Projection3", 0.0);
            fillerData.dProjection4 = (double)Utils.getJointParameter(m_joint, "Projection4", 0.0);

            // Loads Parallel plate parameters.
            fillerData.nParallelGussetPlate = (int)Utils.getJointParameter(m_joint, "ParallelGussetPlate", 0);
            // The parallel gusset plate option is a flag read as an int with default 0. Its
            // height, length and projections all default to 0.0.
            fillerData.dHeight = (double)Utils.getJointParameter(m_joint, "Height", 0.0);
            fillerData.dProjection8 = (double)Utils.getJointParameter(m_joint, "Projection8", 0.0);
            fillerData.dProjection9 = (double)Utils.getJointParameter(m_joint, "Projection9", 0.0);
            fillerData.dProjection5 = (double)Utils.getJointParameter(m_joint, "Projection5", 0.0);
            fillerData.dProjection6 = (double)Utils.getJointParameter(m_joint, "Projection6", 0.0);
            fillerData.dProjection7 = (double)Utils.getJointParameter(m_joint, "Projection7", 0.0);
            fillerData.dLength = (double)Utils.getJointParameter(m_joint, "Length", 0.0);

            // Loads 3 Diagonal weld parameters.
            double defaultWeldThickness = Utils.getDefaultDBL("C800_Thickness");
            // One default weld thickness is shared by the beam-gusset weld and all three diagonal
            // welds.
            fillerData.dBeamGussetWeldTh = (double)Utils.getJointParameter(m_joint, "BeamGussetWeldTh", defaultWeldThickness);
            // The beam-gusset weld location defaults to code 2 and the diagonal weld locations
            // default to code 0. Each diagonal weld length defaults to 100.0.
            fillerData.nBeamGussetWeldLocation = (int)Utils.getJointParameter(m_joint, "BeamGussetWeldLocation", 2);
            fillerData.dDiagGussetWeldTh2 = (double)Utils.getJointParameter(m_joint, "Diag2GussetWeldTh", defaultWeldThickness);
            fillerData.nDiagGussetWeldLocation2 = (int)Utils.getJointParameter(m_joint, "Diag2GussetWeldLocation", 0);
            fillerData.dWeldLength2 = (double)Utils.getJointParameter(m_joint, "Diag2WeldLength", 100.0);
            fillerData.dDiagGussetWeldTh1 = (double)Utils.getJointParameter(m_joint, "Diag1GussetWeldTh", defaultWeldThickness);
            fillerData.nDiagGussetWeldLocation1 = (int)Utils.getJointParameter(m_joint, "Diag1GussetWeldLocation", 0);
            fillerData.dWeldLength1 = (double)Utils.getJointParameter(m_joint, "Diag1WeldLength", 100.0);
            fillerData.dDiagGussetWeldTh3 = (double)Utils.getJointParameter(m_joint, "Diag3GussetWeldTh", defaultWeldThickness);
            fillerData.nDiagGussetWeldLocation3 = (int)Utils.getJointParameter(m_joint, "Diag3GussetWeldLocation", 0);
            fillerData.dWeldLength3 = (double)Utils.getJointParameter(m_joint, "Diag3WeldLength", 100.0);

            // The beam-gusset connection type decides whether the bolt block below is read at all.
            fillerData.nBGConnectionType = (int)Utils.getJointParameter(m_joint, "BGConnectionType", 1);
            // For type 1 or lower, none of the BG bolt fields are assigned. Because fillerData is
            // passed by ref, those fields keep whatever values the caller's structure already
            // held.
            if (fillerData.nBGConnectionType > 1)
            {
                // Loads BG bolts parameters
                fillerData.dBGDiameter = (double)Utils.getJointParameter(m_joint, "BGDiameter", Utils.getDefaultDBL("C401_Diameter"));
                fillerData.sBGBoltsStandard = (string)Utils.getJointParameter(m_joint, "BGBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                fillerData.sBGBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BGBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
                fillerData.sBGBoltsSet = (string)Utils.getJointParameter(m_joint, "BGBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
                // Each of the two bolt groups along the beam starts with 2 bolts. Both use the
                // intermediate-hole-distance default for their spacing.
                fillerData.nBoltsInGroup1Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup1Along", 2);
                fillerData.dDist4Gr1 = (double)Utils.getJointParameter(m_joint, "Dist4Gr1",
                                                                        Utils.roundValueUp(minIntermedDistHoles * dDiameter, 5));
                fillerData.nBoltsInGroup2Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup2Along", 2);
                fillerData.dDist4Gr2 = (double)Utils.getJointParameter(m_joint, "Dist4Gr2",
                                                                        Utils.roundValueUp(minIntermedDistHoles * dDiameter, 5));
                fillerData.nBoltsPositionAlong = (int)Utils.getJointParameter(m_joint, "BoltsPositionAlong", 0);
                // The distance between groups defaults to a fixed 100.0 rather than to a hole-rule
                // value.
                fillerData.dDistBtwGroups = (double)Utils.getJointParameter(m_joint, "DistBtwGroups", 100.0);
                fillerData.dDistGussetBoltAlong = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAlong",
                                                                        Utils.roundValueUp(minEdgeDistHoles * dDiameter, 5));
                fillerData.dOffset = (double)Utils.getJointParameter(m_joint, "Offset", 0.0);
                fillerData.nCreateBoltsInside = (int)Utils.getJointParameter(m_joint, "CreateBoltsInside", 1);
                // Receives the gauge distance that Utils.GetGaugeLinesDist reports for the main
                // beam at input index 0.
                double trusq = 0;
                // This call runs whenever the connection type is above 1, even if Trusquinage is
                // already stored on the joint.
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out trusq, false);
                // A reported distance of zero or below falls back to 30.0; for example, trusq = 0
                // gives a default of 30.0, and trusq = 45 gives 45.
                fillerData.dTrusquinage = (double)Utils.getJointParameter(m_joint, "Trusquinage", 
                                                                        trusq > 0 ? trusq : 30.0);
                // Across the gusset there is one bolt by default, at 50.0 spacing and 0.0 gusset
                // distance.
                fillerData.nNoBoltsAcross = (int)Utils.getJointParameter(m_joint, "NoBoltsAcross", 1);
                fillerData.dDistBtwBoltsAcross = (double)Utils.getJointParameter(m_joint, "DistBtwBoltsAcross", 50.0);
                fillerData.dDistGussetBoltAcross = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAcross", 0.0);
            }

            // Loads base plate shape parameters.
            fillerData.nCreateEndPlatePg9 = (int)Utils.getJointParameter(m_joint, "CreateEndPlatePg9", 0);
            fillerData.dThicknessPg9 = (double)Utils.getJointParameter(m_joint, "ThicknessPg9", Utils.getDefaultDBL("C300_Thickness"));
            // Width and height layouts are option codes that default to 0. Their sizes and offsets
            // all default to 0.0.
            fillerData.nWidthLayoutPg9 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPg9", 0);
            fillerData.dWidthPg9 = (double)Utils.getJointParameter(m_joint, "WidthPg9", 0.0);
            fillerData.dWidthOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset1Pg9", 0.0);
            fillerData.dWidthOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset2Pg9", 0.0);
            fillerData.nHeightLayoutPg9 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPg9", 0);
            fillerData.dHeightPg9 = (double)Utils.getJointParameter(m_joint, "HeightPg9", 0.0);
            fillerData.dHeightOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset1Pg9", 0.0);
            fillerData.dHeightOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset2Pg9", 0.0);

            // Loads bolts on base plate parameters.
            fillerData.nBoltLayout = (int)Utils.getJointParameter(m_joint, "BoltLayout", 0);
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
            fillerData.dGauge = (double)Utils.getJointParameter(m_joint, "Gauge", 0.0);
            fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1", Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2", Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dOffset1 = (double)Utils.getJointParameter(m_joint, "Offset1", 0.0);
            // Two bolts by default, with one bolt on each gauge line.
            fillerData.nNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NumberOfBolts", 2);
            fillerData.dIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", Utils.getDefaultDBL("C0_Pattern_Dx"));
            fillerData.dEdgeDistance3 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3", Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dEdgeDistance4 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4", Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dOffset2 = (double)Utils.getJointParameter(m_joint, "Offset2", 0.0);
            // Base plate bolts have their own diameter, standard, material and set keys, but they
            // default to the same C401 values as the gusset bolts.
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sBoltsSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));

            // Loads slotted holes parameters.
            fillerData.nSlottedParts = (int)Utils.getJointParameter(m_joint, "SlottedParts", 0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            // The slot length defaults to twice the default bolt diameter; for example, a diameter
            // of 20 gives 40.0.
            fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2.0 * Utils.getDefaultDBL("C401_Diameter"));

            //Thickness of stiffeners & Stiffener position UI
            fillerData.dStiffThickness = (double)Utils.getJointParameter(m_joint, "Thickness", Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nStiffener = (int)Utils.getJointParameter(m_joint, "Stiffener", 0);     
        }

        /// <summary>
        /// Calculates an edge distance considering a certain diagonal's angles.
        /// </summary>
        /// <param name="nDiagIndex">Index of the diagonal.</param>
        /// <returns>The distance beetween the gauge lines and the end of the profile.</returns>
        private double computeDistToGaugeLines4Angles(int nDiagIndex)
        {
            // If the diagonal's gauge direction runs along the computed offset, the result is that
            // offset length. Otherwise it is half the distance between two reference axis points
            // of the diagonal.
            double dDist2Lines = 0.0;

            //Beam is the main profile - inputObjects(0) - of this joint.
            IBeam iBeam = (IBeam)this.m_joint.InputObjects[0];

            //The other diagonal profiles are the index 1, 2 or 3 of the InputObjects array.
            IBeam iBeamDiag;
            // Indexes 1 and 2 select those inputs. Every other value, including 0 and negatives,
            // selects input index 3, so the joint must hold at least four input objects.
            switch (nDiagIndex)
            {
                case 1:
                    iBeamDiag = (IBeam)this.m_joint.InputObjects[1];
                    break;
                case 2:
                    iBeamDiag = (IBeam)this.m_joint.InputObjects[2];
                    break;
                default:
                    iBeamDiag = (IBeam)this.m_joint.InputObjects[3];
                    break;
            }

            //Get the physical CS of both profiles
            ICS3d csBeamPhysical = iBeam.PhysicalCSStart;
            ICS3d csProfPhysical = iBeamDiag.PhysicalCSStart;

            //Store the X axis of the Beams physical CS
            IVector3d vBeamX = csBeamPhysical.XAxis;

            //Get the X axis of the Diagonal transformed to the beams CS by making vProfX perpendicular with the cut plane normal
            IVector3d vProfX = csProfPhysical.XAxis;

            //The Z axis of the beam
            IVector3d vBeamZAxis;

            // This vector is replaced by a cross product before it is used.
            IVector3d Z = (IVector3d)new Vector3dClass();

            //Store X, Y and Z axes of Diag's physical CS
            IVector3d vProfXAxis = csProfPhysical.XAxis;
            IVector3d vProfYAxis = csProfPhysical.YAxis;
            IVector3d vProfZAxis = csProfPhysical.ZAxis;

            // These are filled by getCutOuterCS. Only the first cut CS and the first end flag are
            // used afterwards.
            ICS3d csCutPlane3 = null, csCutPlane2 = null;
            // Both end flags start at the enum's default value until getCutOuterCS writes them.
            eBeamEnd eEnd = default(eBeamEnd), eEnd2 = default(eBeamEnd);

            //Get the Diagonal Beam's Start Cut CS
            iBeamDiag.getCutOuterCS(false, iBeam, ref csCutPlane3, ref csCutPlane2, ref eEnd, ref eEnd2, true);
            // When the cut lies at the diagonal's end, its X axis is reversed so the direction is
            // measured from the cut end.
            if (eEnd == eBeamEnd.beEnd)
            {
                //Invert X axis as we are concerned about the End Cut CS
                vProfX.Multiply(-1);
            }

            // The cut CS origin is the point through which the projection plane is built.
            IPoint3d ptCutCSOrigin = csCutPlane3.Origin;

            //As the Diagonal profile is cut on the beam, the only X axis that matters is the one projected to the Plane of the web
            Z = vBeamX.CrossProduct(vProfX);
            // Z is normal to the plane spanned by the beam and diagonal axes. Crossing the beam's
            // X axis with Z again gives a vector in that plane perpendicular to the beam's X axis,
            // which removes the diagonal's component along the beam. If the two axes are parallel,
            // both cross products are zero vectors.
            vProfX = vBeamX.CrossProduct(Z);

            // iPlane receives the projection of the beam's Z axis. iPlaneNew is used later to
            // flatten the chosen gauge point.
            IPlane iPlane = (IPlane)new planeClass();
            IPlane iPlaneNew = (IPlane)new planeClass();

            //Create a plane to project upon, given the last X axis of the Diagonal
            iPlane.CreateFromPointAndNormal(ptCutCSOrigin, vProfX);

            //Project the Beam's Z axis to the Plane created above
            vBeamZAxis = csBeamPhysical.ZAxis;
            // Project is called on vBeamZAxis itself, so afterwards the variable holds the
            // projected direction.
            vBeamZAxis.Project(iPlane);

            //Is the Beam's projected Z axis parallel with the Diagonal's X axis
            bool bParallel = vBeamZAxis.IsParallelWith(Z);
            // Reading the axis again gives the else branch below the unprojected Z axis for its
            // plane normal.
            vBeamZAxis = csBeamPhysical.ZAxis; //Restore to its original form

            // The profile type's draft lines give the gauge points in the profile's local
            // coordinates.
            IProfType iProfType = iBeamDiag.getProfType();
            IPoint3dArray ptsGuageIPoint = iProfType.getDraftLines();
            // This empty array is replaced by the one splitGaugePoints creates.
            IPoint3dArray ptsGauge = (IPoint3dArray)new Point3dArrayClass();

            //Go thorugh all the points 
            int iPtCount = (int)ptsGuageIPoint.Count;
            // Each point is moved to world coordinates through the diagonal's system matrix and its
            // mid physical CS. The points are used below as the gauge points of the diagonal.
            for (int i = 0; i < iPtCount; i++)
            {
                // The new point is replaced by the array element on the next line.
                IPoint3d pt = (IPoint3d)new Point3dClass();
                pt = ptsGuageIPoint[i];
                // First the system matrix of the diagonal is applied, then its mid physical CS.
                // The order matters because matrix transforms do not commute.
                IMatrix3d matSysTrans = iBeamDiag.getMatSysAsXY2Sys();
                pt.TransformBy(matSysTrans);
                // Both matrices are fetched again on every iteration, so each point gets the same
                // two transforms.
                IMatrix3d matCSPhysMid = iBeamDiag.PhysicalCSMid.Matrix3d;
                pt.TransformBy(matCSPhysMid);
            }

            // iVect is only an out argument for getRefAxisWCS until it is set to a point
            // difference below.
            IVector3d iVect = (IVector3d)new Vector3dClass();
            IPlane plCutCSPlane = (IPlane)new planeClass();
            IPlane plBeamCSPlane = (IPlane)new planeClass();
            // hbl is the reference point at the start of the diagonal. hbr is reused for several
            // other reference points below.
            IPoint3d hbl = (IPoint3d)new Point3dClass(), hbr = (IPoint3d)new Point3dClass();

            // Every offset and plane below is measured from this start point.
            iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_Beg, ref hbl, ref iVect);

            //Is diagonal parallel with the Beam's Z?
            if (bParallel)
            {
                // In the parallel case, the cut plane passes through the right result-axis point
                // with the diagonal's Z axis as its normal.
                iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_ResAxRight, ref hbr, ref iVect);
                plCutCSPlane.CreateFromPointAndNormal(hbr, vProfZAxis);

                // hbr is then replaced by the end reference point. The beam plane goes through hbl
                // with the diagonal's Y axis as normal.
                iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_End, ref hbr, ref iVect);
                plBeamCSPlane.CreateFromPointAndNormal(hbl, vProfYAxis);
            }
            else
            {
                // In the other case, the cut plane uses the diagonal's Y axis as its normal.
                iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_ResAxRight, ref hbr, ref iVect);
                plCutCSPlane.CreateFromPointAndNormal(hbr, vProfYAxis);

                // hbr becomes the "around" reference point, and the beam plane is normal to the
                // unprojected beam Z axis.
                iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_Around, ref hbr, ref iVect);
                plBeamCSPlane.CreateFromPointAndNormal(hbl, vBeamZAxis);
            }

            // This difference serves as the sort direction for the gauge points. It is also the
            // offset used when the profile has no draft lines.
            iVect = hbr.Subtract(hbl);
            // With no draft-line points, the gauge point search is skipped and the reference
            // offset goes straight to the projection below.
            if (iPtCount > 0)
            {
                // Only points on the opposite side of the cut plane from hbl are kept.
                splitGaugePoints(ptsGuageIPoint, hbl, plCutCSPlane, ref ptsGauge);
                IPoint3d ptFrur2;
                // The point that comes first when sorted along iVect is taken as the reference
                // gauge point.
                getHighestPt(ptsGauge, iVect, out ptFrur2);

                // The plane passes through hbl with the diagonal's X axis as its normal.
                iPlaneNew.CreateFromPointAndNormal(hbl, vProfXAxis);
                // The chosen gauge point is projected along the diagonal onto the plane through hbl, so
                // the offset has no component along the diagonal's X axis.
                ptFrur2.Project(iPlaneNew, vProfXAxis);
                // The offset now points from the flattened gauge point to hbl.
                iVect = hbl.Subtract(ptFrur2);
            }

            // Projecting onto the beam plane keeps only the part of the offset that lies in that
            // plane.
            iVect.Project(plBeamCSPlane);

            // The offset is tested against the same diagonal axis that served as the cut plane
            // normal in the chosen branch.
            bool bDiagsColinearWithBG;
            if (!bParallel)
            { //Is the Diagonal parallel to the Beam's Z axis
                bDiagsColinearWithBG = iVect.IsParallelWith(vProfYAxis);
            }
            else
            {
                bDiagsColinearWithBG = iVect.IsParallelWith(vProfZAxis);
            }

            // If the offset runs along that normal, its length is used directly as the distance to
            // the gauge lines.
            if (bDiagsColinearWithBG)
            {
                // For example, an offset projected to (0, 35, 0) that is parallel to Y gives 35.
                dDist2Lines = iVect.Length;
            }
            else
            {
                // Both branches read the same right result-axis point, so the fallback does not
                // depend on bParallel.
                if (bParallel)
                {
                    iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_ResAxRight, ref hbr, ref iVect);
                }
                else
                {
                    iBeamDiag.getRefAxisWCS(eProfRefAxis.eProfRefAxis_ResAxRight, ref hbr, ref iVect);
                }

                // The fallback is half the distance from the start point to the right result-axis
                // point; for example, 80 between them gives 40.
                iVect = hbr.Subtract(hbl);
                dDist2Lines = iVect.Length;
                dDist2Lines *= 0.5;
            }
            // Returns the chosen distance. readFillerData passes it as the default EdgeDist for
            // that diagonal.
            return dDist2Lines;
        }

        /// <summary>
        /// Collects the gauge points that do not lie on the same side of the plane as the given point.
        /// </summary>
        /// <param name="ptsGauge">Input array of points of the gauge lines of a selected profile</param>
        /// <param name="ptKLowLeft">Reference point</param>
        /// <param name="plSplit">Plane used to split the points</param>
        /// <param name="ptsGaugeSplitted">Output array of points of the gauge lines of the selected profile</param>
        private void splitGaugePoints(IPoint3dArray ptsGauge, IPoint3d ptKLowLeft, IPlane plSplit, ref IPoint3dArray ptsGaugeSplitted)
        {
            // A new array is made on every call, so anything the caller passed in by ref is
            // discarded. Points keep their input order.
            ptsGaugeSplitted = (IPoint3dArray)new Point3dArrayClass();

            int iPtCount = (int)ptsGauge.Count;
            for (int i = 0; i < iPtCount; i++)
            {
                // The kept points are the same objects as those in the input array.
                IPoint3d pt = ptsGauge[i];
                bool bPtsOnSamSide;
                // The reference point is compared against each gauge point in turn.
                pointsOnSameSideOfPlane(plSplit, ptKLowLeft, pt, out bPtsOnSamSide);
                // A point lying exactly on the plane gives a zero offset. Its result depends on
                // how IsCodirectionalWithTol treats a zero vector.
                if (!bPtsOnSamSide)
                {
                    ptsGaugeSplitted.Add(pt);
                }
            }
        }

        /// <summary>
        /// Checks if two given points are on the same side of a plane
        /// </summary>
        /// <param name="plane">Splitting plane</param>
        /// <param name="pt1">Point 1, ptKLowLeft</param>
        /// <param name="pt2">Point 2, pt</param>
        /// <param name="bPointsOnSameSide">Out parameter</param>
        private void pointsOnSameSideOfPlane(IPlane plane, IPoint3d pt1, IPoint3d pt2, out bool bPointsOnSameSide)
        {
            // These initial objects are replaced by the results of Subtract below.
            IVector3d v1 = (IVector3d)new Vector3dClass();
            IVector3d v2 = (IVector3d)new Vector3dClass();
            IPoint3d ptTemp1 = (IPoint3d)new Point3dClass();
            IPoint3d ptTemp2 = (IPoint3d)new Point3dClass();

            // Projection is done on copies, so the caller's points stay where they are.
            ptTemp1.setFrom(pt1);
            ptTemp2.setFrom(pt2);

            // The orthogonal projection gives each point's foot on the plane.
            ptTemp1.orthoProject(plane);
            ptTemp2.orthoProject(plane);

            // Each vector runs from a point's foot on the plane to the point itself, so its
            // direction shows which side of the plane the point lies on.
            v1 = pt1.Subtract(ptTemp1);
            v2 = pt2.Subtract(ptTemp2);

            // The points are on the same side when both offsets point the same way, within a
            // tolerance of 0.001. For example, one point 5 above the plane and another 3 below
            // give opposite vectors, and the result is false.
            bool bCodirectional = v1.IsCodirectionalWithTol(v2, 0.001);

            if (bCodirectional)
            {
                bPointsOnSameSide = true;
                return;
            }
            else
            {
                bPointsOnSameSide = false;
                return;
            }
        }

        /// <summary>
        /// Returns the first point after sorting copies of the points along the given vector.
        /// </summary>
        private void getHighestPt(IPoint3dArray points, IVector3d vector, out IPoint3d ptHighest)
        {
            // This placeholder is overwritten by the first sorted point.
            ptHighest = (IPoint3d)new Point3dClass();

            IPoint3dArray ptsSorted = (IPoint3dArray)new Point3dArrayClass();

            for (int i = 0; i < (int)points.Count; i++)
            {
                // Copying each point with setFrom means the sort can rearrange its own list
                // without touching the caller's array or points.
                IPoint3d pt1_GaugePt = points[i];
                IPoint3d pt2_GaugePt = (IPoint3d)new Point3dClass();
                pt2_GaugePt.setFrom(pt1_GaugePt); //clone to not change reference
                ptsSorted.Add(pt2_GaugePt);
            }

            // Utils.SortPoints orders the copies with respect to the vector.
            Utils.SortPoints(ref ptsSorted, vector);

            // The first entry after sorting is returned as the highest point. It is a copy, so
            // changes the caller makes to it do not reach the input array.
            ptHighest = ptsSorted[0];
        }
    }
}
