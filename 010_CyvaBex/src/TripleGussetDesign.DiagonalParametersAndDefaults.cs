/*
 * Works out where each gusset plate sits against one of a joint's three diagonals, sets the
 * joint's design defaults and loads, and writes the opening parts of the design report. In the
 * joint's input objects, index 0 is the column and 1 to 3 are the diagonals. GetParametersDiagonal
 * uses only beam geometry, the filler data and the bolt pattern, and returns its points and planes
 * through out parameters. setDefaultValues fills the standard, thread condition, report format,
 * weld strength, per-diagonal load arrays and materials as fields. setInputBeamData reads the
 * standard and materials from those fields, so it must run after setDefaultValues.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using DSCPROFILESACCESSCOMLib;
using DSCROOTSCOMLib;
using DSCGEOMCOMLib;
using DotNetRoots;
using System.Resources;
using System.Reflection;
using AstDocReport;
using System.Drawing.Design;
using ValsaVel;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Security.Cryptography;


[assembly: AssemblyVersion("1.0.0.0")]

namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Gets the gusset points for diagonal nDiagIndex. It finds the diagonal's cut end against
        /// the column and moves back from it by that diagonal's distance. It projects the four
        /// flange reference points and keeps the one farthest along the diagonal. It then
        /// intersects a cross line with the beam body to find the far side. On an early return the
        /// outputs keep the values set so far: ptUpperPlane unmoved, ptStartShortening unprojected,
        /// columnFacePl not yet defined.
        /// </summary>
        private void GetParametersDiagonal(ref JointFillerData fillerData,RectangularBoltPattern BoltPattern, int nDiagIndex,  // inputs
            out IPoint3d ptUpperPlane, out IPlane columnFacePl, out IPoint3d ptStartShortening, // those outputs are deduced from the fillerData parameter
            out IVector3d vZLowerPlane, out IPoint3d ptWidth, out IPoint3d ptLow) // those outputs are not used in the moment
        {
            // ptLow stays a fresh point unless fillerData.nShape is non-zero.
            ptLow = new Point3dClass();

            StraightBeam colBeam = (StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            StraightBeam diagBeam = (StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[nDiagIndex];
            // Flattened onto lastPl near the end; until then it is the diagonal's mid origin.
            ptStartShortening = diagBeam.PhysicalCSMid.Origin;
            
            // Despite its name, colVec is the diagonal's own X axis, not the column's.
            IVector3d colVec = diagBeam.PhysicalCSMid.XAxis;
            columnFacePl = new planeClass();
            ICS3d physCS = null, AxisCS = null;
            eBeamEnd physBE = eBeamEnd.ckBeamEndStart, axisBE = eBeamEnd.ckBeamEndStart;
            // The cut end found here (physBE) decides below whether the diagonal's axis (colVec) is flipped
            // and, in the fallback, which end system the profile outline goes into.
            diagBeam.getCutOuterCS(true, /*Beam aligned on the diagCS's X-axis*/colBeam, ref physCS, ref AxisCS, ref physBE, ref axisBE, true /*Controle matiere assuming that AdvanceSteel considers bolts in the shortening process...*/);
            IVector3d normpl = physCS.ZAxis; // I suppose that the Z-axis of the physical end cs has same direction as the entire beam, :probleme here for exotic profiles !!!
            IPoint3d tmpP = physCS.Origin;
              // Get the plane of the upper gusset's side
            if (eBeamEnd.ckBeamEndStart == physBE )
                colVec.Multiply(-1);
            bool rot;
            // The rotation flag picks the diagonal's local axis that gives the direction of the
            // cross line dirLine.
            Utils.isMainBeamRotated(diagBeam, colBeam, out rot /*by ref*/, true);
            IVector3d vTmp2;
            if (!rot)
            {
                vTmp2 = diagBeam.PhysicalCSMid.ZAxis;
                IVector3d vTmp3 = diagBeam.PhysicalCSMid.YAxis;
            }
            else
            {
                vTmp2 = diagBeam.PhysicalCSMid.YAxis;
                IVector3d vTmp3 = diagBeam.PhysicalCSMid.ZAxis;
            }
            // The gusset plane point starts at the cut end origin and moves back along the end Z
            // axis; for example dDist2Diag1 = 20 moves it 20 against that axis.
            IPoint3d diagPlPt = physCS.Origin;
            IPlane diagPl = new planeClass();
            normpl.Normalize();
            // Index 1 uses dDist2Diag1 and 2 uses dDist2Diag2; any other index, not only 3, uses
            // dDist2Diag3.
            if(1 == nDiagIndex)
                normpl.Multiply(-fillerData.dDist2Diag1);
            else if(2 == nDiagIndex)
                normpl.Multiply(-fillerData.dDist2Diag2);
            else
                normpl.Multiply(-fillerData.dDist2Diag3);
            diagPlPt.Add(normpl);
            // Reverses the scaled offset and normalizes it, giving the unit normal of the gusset
            // plane and of columnFacePl.
            normpl.Multiply(-1);
            normpl.Normalize();
            // For now diagPl is a plane through the column origin, normal to the diagonal's axis. The
            // four flange axis points are projected onto it before it is redefined at the gusset
            // offset.
            diagPl.CreateFromPointAndNormal(colBeam.PhysicalCSMid.Origin, colVec);
            IPoint3d A = new Point3dClass(), B = new Point3dClass(), C = new Point3dClass(), D = new Point3dClass();

            // Only the points are kept; the axis direction written into vTmp is overwritten and
            // not read.
            IVector3d vTmp = null;
            // get the farest vertex in respect to the diag beam's plane
            diagBeam.getRefAxisWCS(eProfRefAxis.ckBottomFlange, ref A, ref vTmp);
            diagBeam.getRefAxisWCS(eProfRefAxis.ckTopFlange, ref B, ref vTmp);
            diagBeam.getRefAxisWCS(eProfRefAxis.ckLeftFlange, ref C, ref vTmp);
            diagBeam.getRefAxisWCS(eProfRefAxis.ckRightFlange, ref D, ref vTmp);
            A.orthoProject(diagPl);
            B.orthoProject(diagPl);
            C.orthoProject(diagPl);
            D.orthoProject(diagPl);
            // From here diagPl is the gusset plane. Each projected flange point is pushed along
            // the diagonal's axis onto it, so each distance below is measured along the diagonal.
            diagPl.CreateFromPointAndNormal(diagPlPt, normpl);
            IPoint3d farestP = new Point3dClass(), farestP1 = new Point3dClass(), farestP2 = new Point3dClass(), farestP3 = new Point3dClass();
            farestP.setFrom(A);
            farestP.Project(diagPl, colVec);
            farestP1.setFrom(B);
            farestP1.Project(diagPl, colVec);
            farestP2.setFrom(C);
            farestP2.Project(diagPl, colVec);
            farestP3.setFrom(D);
            farestP3.Project(diagPl, colVec);
            // meter starts at double.MinValue, so A always becomes the first candidate. The strict
            // comparison keeps the earlier point on ties, in order A, B, C, D. For distances 40,
            // 55, 55 and 30, B's projection farestP1 wins.
            double meter = double.MinValue, yy = A.DistanceTo(farestP);
            if(meter < yy)
            {
                meter = yy;
                // diagPlPt now refers to the winning projected point and no longer to the offset
                // end point.
                diagPlPt = farestP;
            }
            yy = B.DistanceTo(farestP1);
            if(meter < yy )
            {
                meter = yy;
                diagPlPt = farestP1;
            }
            yy = C.DistanceTo(farestP2);
            if (meter < yy)
            {
                meter = yy;
                diagPlPt = farestP2;
            }
            yy = D.DistanceTo(farestP3);
            if (meter < yy)
            {
                meter = yy;
                diagPlPt = farestP3;
            }

            // Get the plane linked to the available length
            ptWidth = new Point3dClass();
            IPoint3d farestPt = new Point3dClass();
            ptUpperPlane = new Point3dClass();
            ptUpperPlane.setFrom(diagPlPt);

            // Plane through the chosen point, normal to the diagonal's axis, onto which the
            // shortening start is flattened.
            IPlane lastPl = new planeClass();
            lastPl.CreateFromPointAndNormal(diagPlPt, colVec);
            ILine3d dirLine = new Line3dClass();
            dirLine.CreateFromVectorAndPoint(diagPlPt, vTmp2);
            vZLowerPlane = new Vector3dClass();
            // Deduce the points for lower plane
            // As the diagonal beam could be curved, it is not easy to get the good points,
            // I want to get the farest point from diagPlPt on the intersection with the line = middle diagonal's line
            try
            {

                // Takes the farther of the first and last intersections of the cross line with the
                // centerline body. For distances of 12 and 80 the last point is kept. With no
                // intersection the method returns early.
                IPoint3dArray pts = diagBeam.getAstModeler(eBodyContext.ckBodyCenterline).intersectWithLine(dirLine);
                if (pts.Count > 0)
                {
                    double dd1 = pts[0].DistanceTo(diagPlPt); double dd2 = pts[pts.Count - 1].DistanceTo(diagPlPt);
                    if (dd1 > dd2)
                        farestPt.setFrom(pts[0]);
                    else
                        farestPt.setFrom(pts[pts.Count - 1]);
                }
                else
                    return;
            }
            catch (Exception)
            {
                // The beam may be exotic.
                AstSTEELAUTOMATIONLib.IProfType profType = diagBeam.getProfType();
                // Fallback: the outer profile outline is placed at the cut end found above and
                // projected onto a plane through diagPlPt normal to the diagonal. It is then
                // intersected with the cross line the same way.
                AstSTEELAUTOMATIONLib.IAugPolygon3d augPolygon = profType.getOuterAugPolygon(true, 0.0001, false, false);
                augPolygon.TransformBy(diagBeam.getMatSysAsXY2Sys());
                if (physBE == eBeamEnd.ckBeamEndStart)
                    augPolygon.TransformBy(diagBeam.PhysicalCSStart.Matrix3d);
                else
                    augPolygon.TransformBy(diagBeam.PhysicalCSEnd.Matrix3d);
                AstSTEELAUTOMATIONLib.IPlane project = new planeClass();
                project.CreateFromPointAndNormal(diagPlPt, diagBeam.PhysicalCSMid.XAxis);
                augPolygon.orthoProject(project);
                AstSTEELAUTOMATIONLib.IPoint3dArray pts = augPolygon.IntersectWithCurve(dirLine);
                if (pts.Count > 0)
                {
                    double dd1 = pts[0].DistanceTo(diagPlPt); double dd2 = pts[pts.Count - 1].DistanceTo(diagPlPt);
                    if (dd1 > dd2)
                        farestPt.setFrom(pts[0]);
                    else
                        farestPt.setFrom(pts[pts.Count - 1]);
                }
                else
                    return;
                // Only the direction of the intersection is kept. farestPt is rebuilt at a profile
                // dimension from diagPlPt: W when the diagonal's Y axis is parallel to the
                // column's Y or Z axis, otherwise B. For example, calc = 200 puts it 200 from
                // diagPlPt.
                IVector3d vecPp = farestPt.Subtract(diagPlPt);
                IVector3d yA = diagBeam.PhysicalCSMid.YAxis;
                IVector3d zA = diagBeam.PhysicalCSMid.ZAxis;
                IVector3d yC = colBeam.PhysicalCSMid.YAxis;
                IVector3d zC = colBeam.PhysicalCSMid.ZAxis;
                bool b1 = yA.IsParallelWith(yC);
                bool b2 = yA.IsParallelWith(zC);
                AstSTEELAUTOMATIONLib.IProfType profType00 = diagBeam.getProfType();
                double calc = 0;
                if (b1 || b2)
                    calc = profType00.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ckProfCommonDataW);
                else
                    calc = profType00.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ckProfCommonDataB);
                farestPt.setFrom(diagPlPt);
                vecPp.Normalize();
                vecPp.Multiply(calc);
                farestPt.Add(vecPp);
            }
            // Shape 0 puts the width point on the upper point itself. Any other shape uses the far
            // point, which also becomes ptLow.
            if(0 == fillerData.nShape)
                ptWidth.setFrom(diagPlPt);
            else
            {
                ptWidth.setFrom(farestPt);
                ptLow.setFrom(farestPt);
            }
            // The shortening start point, the diagonal's mid origin, is flattened onto the plane
            // through diagPlPt normal to the diagonal's axis.
            ptStartShortening.orthoProject(lastPl);
            // The column face plane passes through the cut end origin taken before any offset.
            columnFacePl.CreateFromPointAndNormal(tmpP, normpl);
            // vZLowerPlane points from the upper point to the far side; Dir points back the other
            // way and is used for the projection offset.
            vZLowerPlane = farestPt.Subtract(diagPlPt);
            IVector3d Dir = diagPlPt.Subtract(farestPt);
            double dblTmp = 0;
            
            // With bolts in both directions the upper point moves along the diagonal's axis by the sum
            // of the intermediate row distances; for example rows of 75 and 75 give 150. Otherwise
            // it moves by weld length 1.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    dblTmp += BoltPattern.IntermedDistRows[i];
            }
            else
                dblTmp = fillerData.dWeldLength1;
            // colVec was reversed when the cut end is the start, so the move follows the
            // diagonal's direction as seen from that end.
            colVec.Normalize();
            colVec.Multiply(dblTmp);
            ptUpperPlane.Add(colVec);

            // The offset is projection 1 for diagonal 1 and projection 4 for diagonal 3. Diagonal
            // 2 has no projection of its own, so it stays 0 and the point is not moved.
            double offset = 0.0;
            if(1 == nDiagIndex)
                offset = fillerData.dProjection1;
            else if (3== nDiagIndex)
                    offset = fillerData.dProjection4;
            
            // Offsets within 1e-6 of zero are ignored. With dProjection1 = 10, the upper point
            // moves 10 away from the far side along Dir.
            if(Math.Abs(offset) > 0.000001)
            {
                Dir.Normalize();
                Dir.Multiply(offset);
                ptUpperPlane.Add(Dir);
            }
        }


        /// <summary>
        /// Reads configured defaults first, then overrides each with the value stored on the joint
        /// under its key. Stored integers are mapped to enums, and axial and shear load arrays are
        /// built for each of the three diagonals. The returned bShowLoadCaseName is the value set
        /// by the third diagonal's block, because each block assigns it.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string defaultWeldElectrodeValue;
            int defaultNAValue, defaultBoltThreadValue, defaultMomentValue;
            // Configuration supplies the fallbacks that the per-joint lookups below return when
            // the joint stores nothing.
            Utils.getConfigurationData(out defaultWeldElectrodeValue, out defaultNAValue, out m_nDefaultUniformLoad, out defaultBoltThreadValue, out defaultMomentValue, out m_nBoltCheckMethod);
            
            defaultNAValue = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", defaultNAValue);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            // The "UFLType" lookup falls back to the configured bolt thread value.
            int nIsARozat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", defaultBoltThreadValue);
            defaultWeldElectrodeValue = (String)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", defaultWeldElectrodeValue);
            // Bolt thread condition falls back to 0 and bolt check method to the configured value.
            // A stored 0 gives thread condition N, anything else gives X.
            defaultBoltThreadValue = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            defaultMomentValue = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", defaultMomentValue);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            // The report format falls back to the global default rather than to the configuration
            // read above.
            int nIsHtmlReport = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            if (defaultBoltThreadValue == 0)
                m_BoltThreadCondition = eBoltThreadCondition.N;
            else
                m_BoltThreadCondition = eBoltThreadCondition.X;

            // A stored 0 selects LRFD; any other value selects ASD.
            if (defaultNAValue == 0)
                m_NAStandard = NAStandard.LRFD;
            else
                m_NAStandard = NAStandard.ASD;

            // A stored 0 selects RTF; any other value selects HTML.
            if (nIsHtmlReport == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            // Metric is the starting value; getDesignSystem receives it by reference and may
            // change it.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            // Weld strength is derived from the electrode string chosen above.
            m_dfFEXX = Utils.getFEXXValue(defaultWeldElectrodeValue);

            // The automatic choice defaults to 1 and to 0 when the joint uses detailed torsors.
            // The stored "AutomaticValues" then overrides it for diagonal 1.
            int nTorsorsChoice = 1;
            if (m_joint.UseDetailedTorsors == true)
            {
                 nTorsorsChoice = 0;
            }
            nTorsorsChoice = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nTorsorsChoice);
            double dummy1, dummy2, dummy3;
            // The resistance fields are overwritten by each of the three calls. After the method
            // they hold the values for the column with diagonal 3.
            Utils.getBeamUniformLoadEffort((StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0], (StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1], m_NAStandard,
                                            out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dummy1, out dummy2, out dummy3);
            if (1 == nTorsorsChoice)
            {
                bShowLoadCaseName = false;
                // Automatic mode keeps a single axial load from the last output of the uniform
                // load call. The single shear value stays 0 and the single case name stays null.
                m_dfP1 = new double[1];
                m_dfV1 = new double[1];
                m_sCaseName1 = new string[1];
                m_dfP1[0] = dummy3;
            }
            else
            {
                bShowLoadCaseName = true;
                Double[] awtvrset1;
                // Detailed mode computes loads from the joint's loading cases for diagonal 1.
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors, out awtvrset1, out m_dfP1, out m_dfV1, out m_sCaseName1, 1);
                // A single case whose name starts with "SimpleMax" hides the case name.
                if (m_sCaseName1.Length == 1 && m_sCaseName1[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }

            // Same choice for diagonal 2, keyed by "AutomaticValues2" and computed with input
            // index 2.
            nTorsorsChoice = 1;
            if (m_joint.UseDetailedTorsors == true)
            {
                nTorsorsChoice = 0;
            }
            nTorsorsChoice = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues2", nTorsorsChoice);
            Utils.getBeamUniformLoadEffort((StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0], (StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[2], m_NAStandard,
                                            out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dummy1, out dummy2, out dummy3);
            if (1 == nTorsorsChoice)
            {
                bShowLoadCaseName = false;
                m_dfP2 = new double[1];
                m_dfV2 = new double[1];
                m_sCaseName2 = new string[1];
                m_dfP2[0] = dummy3;
            }
            else
            {
                bShowLoadCaseName = true;
                Double[] awtvrset1;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors, out awtvrset1, out m_dfP2, out m_dfV2, out m_sCaseName2, 2);
                if (m_sCaseName2.Length == 1 && m_sCaseName2[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }

            // Same choice for diagonal 3, keyed by "AutomaticValues3" and computed with input
            // index 3.
            nTorsorsChoice = 1;
            if (m_joint.UseDetailedTorsors == true)
            {
                nTorsorsChoice = 0;
            }
            nTorsorsChoice = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues3", nTorsorsChoice);
            Utils.getBeamUniformLoadEffort((StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0], (StraightBeam)((IAstObjectsArr)m_joint.InputObjects)[3], m_NAStandard,
                                            out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dummy1, out dummy2, out dummy3);
            if (1 == nTorsorsChoice)
            {
                bShowLoadCaseName = false;
                m_dfP3 = new double[1];
                m_dfV3 = new double[1];
                m_sCaseName3 = new string[1];
                m_dfP3[0] = dummy3;
            }
            else
            {
                bShowLoadCaseName = true;
                Double[] awtvrset1;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors, out awtvrset1, out m_dfP3, out m_dfV3, out m_sCaseName3, 3);
                if (m_sCaseName3.Length == 1 && m_sCaseName3[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }
            
            // Each material is built from the name of the matching input object's material.
            m_ColumnMaterial = new Material(((EqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[0]).Material.ToString());
            m_Diagonal1Material = new Material(((EqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[1]).Material.ToString());
            m_Diagonal2Material = new Material(((EqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[2]).Material.ToString());
            m_Diagonal3Material = new Material(((EqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[3]).Material.ToString());
            // When checking an existing joint, the first created object whose role name starts
            // with "Gusset" supplies the plate material. Without one, or when not checking, the
            // C300 default is used.
            if (bUsedForChecking)
            {
                String gusMaterial = Utils.getDefaultSTR("C300_Material");
                for (int n = 0; n < ((IAstObjectsArr)m_joint.CreatedObjects).Count; n++)
                {
                    if (((IAstObjectsArr)m_joint.CreatedObjects)[n].RoleObject.Name.ToString().StartsWith("Gusset"))
                    {
                        gusMaterial = ((EqualPartObject)((IAstObjectsArr)m_joint.CreatedObjects)[n]).Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(gusMaterial);
            }
            else
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
        }

        /// <summary>
        /// Adds a capacity section to chapter 0. It appends a paragraph for MaxP and for MaxV only
        /// when that value is positive and not equal to zero by Utils.Equals. Both paragraphs go
        /// into the last section, which is the one just added.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            string ParagraphInfo;
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                ParagraphInfo = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"],
                    Report.ConnectionCapacity.MaxP,
                    Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(ParagraphInfo, ParagraphStatus.Succeeded);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                ParagraphInfo = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"],
                    Report.ConnectionCapacity.MaxV,
                    Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(ParagraphInfo, ParagraphStatus.Succeeded);
            }
        }

        private void setInputBeamData(JointDesignReport Report)
        {
            // Formatting is bound to the joint's units; this must run before the report formats
            // any values.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

            // The chapter title follows the standard chosen in setDefaultValues.
            if (m_NAStandard == NAStandard.LRFD)
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            else
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            string sTmp = "";
            string Id = "";
            // Writes one section for the column and one for each of the three diagonals, each with
            // the profile run name, object ID and material.
            Id = Utils.GetAstID(m_joint, (Beam)((IAstObjectsArr)m_joint.InputObjects)[0]);
            sTmp = ((Beam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Column"],
                    sTmp, Id, m_ColumnMaterial.MaterialRunName));
            Id = Utils.GetAstID(m_joint, (Beam)((IAstObjectsArr)m_joint.InputObjects)[1]);
            sTmp = ((Beam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"],
                    sTmp, Id, m_Diagonal1Material.MaterialRunName));
            Id = Utils.GetAstID(m_joint, (Beam)((IAstObjectsArr)m_joint.InputObjects)[2]);
            sTmp = ((Beam)((IAstObjectsArr)m_joint.InputObjects)[2]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"],
                    sTmp, Id, m_Diagonal2Material.MaterialRunName));
            Id = Utils.GetAstID(m_joint, (Beam)((IAstObjectsArr)m_joint.InputObjects)[3]);
            sTmp = ((Beam)((IAstObjectsArr)m_joint.InputObjects)[3]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"],
                    sTmp, Id, m_Diagonal3Material.MaterialRunName));

        }
    }
}
