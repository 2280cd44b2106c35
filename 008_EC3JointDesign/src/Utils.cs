/*
 * Provides stateless helpers for steel joint design: tolerance and rounding arithmetic,
 * unit-system detection, per-joint stored parameters read with a default fallback, cross-section
 * properties computed by building outline polygons and asking the geometry library for area,
 * centroid and inertia, geometric relations between a main and a secondary beam, force projection
 * onto a connection frame, and ODBC lookups of tabulated design values. Several geometry routines
 * build on each other: getOffsetDistBtwSecBeamTopAndMainBeamTop calls getAngleDirections, which
 * relies on getHighestPt and isMainBeamRotated, and both depend on SortPoints ordering
 * intersection points so that element 0 can be taken. Many methods swallow exceptions and return a
 * preset default such as 0, an empty string or a fixed constant, so a missing table row or a
 * failed COM call yields a fallback value instead of an error. The class holds no mutable state;
 * its only shared values are its three constants.
 */
namespace EC3JointDesign
{
    using System;
    using System.Collections;
    using System.Data;
    using System.Data.Odbc;

    using AstSTEELAUTOMATIONLib;

    using DSCGEOMCOMLib;
    using DSCROOTSCOMLib;
    using DotNetRoots;

    using IPoint3d = AstSTEELAUTOMATIONLib.IPoint3d;
    using IVector3d = AstSTEELAUTOMATIONLib.IVector3d;
    using IPlane = AstSTEELAUTOMATIONLib.IPlane;
    using ICS3d = AstSTEELAUTOMATIONLib.ICS3d;
    using ILine3d = AstSTEELAUTOMATIONLib.ILine3d;
    using IArc3d = AstSTEELAUTOMATIONLib.IArc3d;
    using IMatrix3d = AstSTEELAUTOMATIONLib.IMatrix3d;
    using IPoint3dArray = AstSTEELAUTOMATIONLib.IPoint3dArray;
    using IAugPolygon3d = AstSTEELAUTOMATIONLib.IAugPolygon3d;
    using IUnit = AstSTEELAUTOMATIONLib.IUnit;
    using IUnitsManager = AstSTEELAUTOMATIONLib.IUnitsManager;
    using IAugPolygonsArray = DSCGEOMCOMLib.IAugPolygonsArray;
    using Point3d = DSCGEOMCOMLib.Point3d;
    using Vector3d = DSCGEOMCOMLib.Vector3d;
    using CS3d = DSCGEOMCOMLib.CS3d;
    using AugPolygon3d = DSCGEOMCOMLib.AugPolygon3d;
    using AugPolyline3d = DSCGEOMCOMLib.AugPolyline3d;
    using AugPolygonsArray = DSCGEOMCOMLib.AugPolygonsArray;
    using Point3dArray = DSCGEOMCOMLib.Point3dArray;
    using ePolyValidity = DSCGEOMCOMLib.ePolyValidity;
    using eDSN = DSCROOTSCOMLib.eDSN;

    /// <summary>
    /// Declared static and non-nested because it hosts the extension methods getJointParameter and
    /// getJointNSAModuleSpecificData, which C# allows only in such a class.
    /// </summary>
    internal static class Utils
    {
        // Values

        public const double INCH = 25.4;
        /// <summary>
        /// Seven-decimal approximation of pi, used for angle thresholds such as 90 * PI / 180 and
        /// for folding angles; it differs from Math.PI by about 3.6e-8, so angle tests carry that
        /// small offset.
        /// </summary>
        public const double PI = 3.1415927;
        /// <summary>
        /// Absolute tolerance shared by every comparison in this class, whether the values are
        /// lengths, angles, forces or table results; Equals, the rounding methods and the
        /// vertex-coincidence checks all test against it.
        /// </summary>
        public const double Epsilon = 1.0e-6;

        // Common methods

        public static void SortPoints(ref IPoint3dArray points, IVector3d vector)
        {
            // Methods using a class defined with coclass does not work with int64 without specific compilation.
            // So it is necessary according to the platform to call the right dll
            if (IntPtr.Size == 4)
            {
                // IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The array is
                // reordered through the ref parameter, and callers in this class read element 0
                // after sorting along a direction.
                Utilsx86.SortPoints(ref points, vector);
            }
            else
            {
                Utilsx64.SortPoints(ref points, vector);
            }
        }

        /// <summary>
        /// Same bitness dispatch; gaugeDist is an out value filled entirely by the chosen helper,
        /// and bLargestDist is passed through unchanged.
        /// </summary>
        public static void GetGaugeLinesDist(IBeam beam, out double gaugeDist, bool bLargestDist)
        {
            // Methods using a class defined with coclass does not work with int64 without specific compilation.
            // So it is necessary according to the platform to call the right dll
            if (IntPtr.Size == 4)
            {
                Utilsx86.GetGaugeLinesDist(beam, out gaugeDist, bLargestDist);
            }
            else
            {
                Utilsx64.GetGaugeLinesDist(beam, out gaugeDist, bLargestDist);
            }
        }

        /// <summary>
        /// Same bitness dispatch; dDistPlFromUpperFl is passed by ref, so the helper can both read
        /// the caller's value and overwrite it.
        /// </summary>
        public static void getDistPlFromUpperFl_SSEndPLate(IStressModuleJoint pCurSMJoint, IStraightBeam mainBeam, IStraightBeam secBeam, ref double dDistPlFromUpperFl)
        {
            // Methods using a class defined with coclass does not work with int64 without specific compilation. 
            // So it is necessary according to the platform to call the right dll
            if (IntPtr.Size == 4)
            {
                Utilsx86.getDistPlFromUpperFl_SSEndPLate(pCurSMJoint, mainBeam, secBeam, ref dDistPlFromUpperFl);
            }
            else
            {
                Utilsx64.getDistPlFromUpperFl_SSEndPLate(pCurSMJoint, mainBeam, secBeam, ref dDistPlFromUpperFl);
            }
        }

        /// <summary>
        /// Same bitness dispatch; isTop and isBottom are by-ref flags that the helper sets for the
        /// given connection type and beam pair.
        /// </summary>
        public static void checkIfAutocopeIsEnabled(ref int isTop, ref int isBottom, int nConnType, IBeam mainBeam, IBeam secBeam)
        {
            // Methods using a class defined with coclass does not work with int64 without specific compilation. 
            // So it is necessary according to the platform to call the right dll
            if (IntPtr.Size == 4)
            {
                Utilsx86.checkIfAutocopeIsEnabled(ref isTop, ref isBottom, nConnType, mainBeam, secBeam);
            }
            else
            {
                Utilsx64.checkIfAutocopeIsEnabled(ref isTop, ref isBottom, nConnType, mainBeam, secBeam);
            }
        }

        /// <summary>
        /// Absolute-tolerance comparison: 1.0000005 and 1.0 count as equal (difference 5e-7),
        /// 1.000002 and 1.0 do not. Calls in this class such as Equals(val.W1, 0) bind to this
        /// overload, with the int widened to double, rather than to object.Equals.
        /// </summary>
        public static bool Equals(double dVal1, double dVal2)
        {
            return Math.Abs(dVal1 - dVal2) < Epsilon;
        }

        public static double roundValueDown(double dfVal, double dfRoundFactor)
        {
            // A factor within Epsilon of zero means no rounding; returning early also keeps the
            // division below from dividing by zero.
            if (Math.Abs(dfRoundFactor) < Epsilon)
            {
                return dfVal;
            }
            double result;
            // Flooring rounds toward negative infinity: 23 with factor 5 gives floor(4.6) = 4, so
            // 20; -3 with factor 5 gives floor(-0.6) = -1, so -5. The quotient passes through an
            // int, so it must fit int range.
            int iNb = (int)Math.Floor(dfVal / dfRoundFactor);
            result = iNb * dfRoundFactor;
            return result;
        }

        public static double roundValueUp(double dfVal, double dfRoundFactor)
        {
            if (Math.Abs(dfRoundFactor) < Epsilon)
            {
                return dfVal;
            }
            double result;
            // Adding one factor before flooring gives the step just above dfVal: for 23 with
            // factor 5, floor(28 / 5) = 5.
            int iNb = (int)Math.Floor((dfVal + dfRoundFactor) / dfRoundFactor);
            // if shifting the round occured, it means the current value is one step below required rounding
            if (Math.Abs((iNb - 1) * dfRoundFactor - dfVal) > Epsilon)
            {
                result = iNb * dfRoundFactor;
            }
            else
            {
                result = dfVal;
            }
            return result;
        }

        /// <summary>
        /// Same rounding as the two-argument roundValueUp, except that the step comes from
        /// getUnitDependentValue, so the metric factor applies unless the joint's distance unit is
        /// detected as imperial.
        /// </summary>
        public static double roundValueUp(IStressModuleJoint joint, double dfVal, double dfRoundFactorMetric, double dfRoundFactorImperial)
        {
            double result;
            double dfRoundFactor = getUnitDependentValue(joint, dfRoundFactorMetric, dfRoundFactorImperial);
            if (Math.Abs(dfRoundFactor) < Epsilon)
            {
                return dfVal;
            }
            int iNb = (int)Math.Floor((dfVal + dfRoundFactor) / dfRoundFactor);
            // if shifting the round occured, it means the current value is one step below required rounding
            if (Math.Abs((iNb - 1) * dfRoundFactor - dfVal) > Epsilon)
            {
                result = iNb * dfRoundFactor;
            }
            else
            {
                result = dfVal;
            }
            return result;
        }

        /// <summary>
        /// Chooses between two caller-supplied values by the joint's unit system; any failure
        /// inside getDesignSystem leaves Metric, so the metric value is the fallback.
        /// </summary>
        public static double getUnitDependentValue(IStressModuleJoint joint, double dfMetricVal, double dfImperialVal)
        {
            double result;
            DesignSystem system = DesignSystem.Metric;
            getDesignSystem(joint, ref system);
            if (system == DesignSystem.Metric)
            {
                result = dfMetricVal;
            }
            else
            {
                result = dfImperialVal;
            }
            return result;
        }

        public static void getDesignSystem(IStressModuleJoint pCurJoint, ref DesignSystem system)
        {
            // Set before the try so that an exception from the units manager still leaves a
            // defined Metric result.
            system = DesignSystem.Metric;
            // default value

            try
            {
                IUnitsManager uManager = pCurJoint.Units;
                // A fresh Unit object is created, filled by getUnitOfDistance with the joint's
                // distance unit, and then its keys are read back.
                IUnit uDist = (IUnit)new DSCROOTSCOMLib.Unit();
                uManager.getUnitOfDistance(uDist);
                int entity = 0;
                int key = 0;
                int section = 0;
                // Only key decides the system; entity and section are read alongside it because
                // getKeys fills all three.
                uDist.getKeys(ref key, ref entity, ref section);

                // Any of these seven distance units counts as imperial; every other key, including
                // ones not listed, is treated as metric.
                if ((key == (int)eUnitSystems.eUSDInch) || (key == (int)eUnitSystems.eUSDFoot) || (key == (int)eUnitSystems.eUSDYard) || (key == (int)eUnitSystems.eUSDMile) || (key == (int)eUnitSystems.eUSDMil) || (key == (int)eUnitSystems.eUSDNauticalmile) || (key == (int)eUnitSystems.eUSDUSSurveyfoot))
                {
                    system = DesignSystem.Imperial;
                }
                else
                {
                    system = DesignSystem.Metric;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Extension method that reads a stored joint parameter by key. If the read throws,
        /// defaultValue is returned and also written under sKey so a later call can find it; errors
        /// from that write are ignored as well.
        /// </summary>
        public static object getJointParameter(this StressModuleJoint pCurJoint, string sKey, object defaultValue)
        {
            object result = defaultValue;
            bool bIsKeyAlreadyExisting = false;
            // default value
            try
            {
                // Only a thrown exception leads to the default-writing branch; a call that returns
                // normally replaces defaultValue with whatever it returns.
                result = ((IStressModuleJoint)pCurJoint).GetJointParam(sKey, ref bIsKeyAlreadyExisting);
            }
            catch (Exception)
            {
                // probably first execution...
                try
                {
                    ((IStressModuleJoint)pCurJoint).SetJointParam(defaultValue, sKey);
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static double getGyrationRadiusAndBucklingArea(double dBucklingHeight, double dThicknessGusset, double dStiff1Width, double dStiff2Width, double dStiffThickness, out double dBucklingArea)
        {
            // The out area starts as the plain gusset strip, thickness times buckling height, and
            // is replaced by the polygon area only when the stiffened outline below is valid.
            dBucklingArea = dThicknessGusset * dBucklingHeight;

            // Case with no stiffeners
            if (dStiff1Width < Epsilon && dStiff2Width < Epsilon)
            {
                // With neither stiffener wider than Epsilon the section is a t-by-h rectangle,
                // whose radius of gyration about the axis along its height is t / sqrt(12); for t
                // = 12 that is about 3.46.
                return dThicknessGusset / Math.Sqrt(12);
            }

            double dGyrationRadius = 0;

            // The twelve points trace a cross outline: the gusset strip from x = 0 to x = t over y
            // = 0 to h, a notch of width dStiff1Width on the +x face and one of width dStiff2Width
            // on the -x face, each dStiffThickness thick and centred at y = h / 2.
            Point3d pt1 = new DSCGEOMCOMLib.Point3d();
            Point3d pt2 = new DSCGEOMCOMLib.Point3d();
            Point3d pt3 = new DSCGEOMCOMLib.Point3d();
            Point3d pt4 = new DSCGEOMCOMLib.Point3d();
            Point3d pt5 = new DSCGEOMCOMLib.Point3d();
            Point3d pt6 = new DSCGEOMCOMLib.Point3d();
            Point3d pt7 = new DSCGEOMCOMLib.Point3d();
            Point3d pt8 = new DSCGEOMCOMLib.Point3d();
            Point3d pt9 = new DSCGEOMCOMLib.Point3d();
            Point3d pt10 = new DSCGEOMCOMLib.Point3d();
            Point3d pt11 = new DSCGEOMCOMLib.Point3d();
            Point3d pt12 = new DSCGEOMCOMLib.Point3d();
            AugPolygon3d spPolygon = new DSCGEOMCOMLib.AugPolygon3d();
            pt1.Create(0, 0, 0);
            pt2.Create(dThicknessGusset, 0, 0);
            pt3.Create(dThicknessGusset, (dBucklingHeight - dStiffThickness) / 2, 0);
            pt4.Create(dThicknessGusset + dStiff1Width, (dBucklingHeight - dStiffThickness) / 2, 0);
            pt5.Create(dThicknessGusset + dStiff1Width, (dBucklingHeight + dStiffThickness) / 2, 0);
            pt6.Create(dThicknessGusset, (dBucklingHeight + dStiffThickness) / 2, 0);
            pt7.Create(dThicknessGusset, dBucklingHeight, 0);
            pt8.Create(0, dBucklingHeight, 0);
            pt9.Create(0, (dBucklingHeight + dStiffThickness) / 2, 0);
            pt10.Create(-dStiff2Width, (dBucklingHeight + dStiffThickness) / 2, 0);
            pt11.Create(-dStiff2Width, (dBucklingHeight - dStiffThickness) / 2, 0);
            pt12.Create(0, (dBucklingHeight - dStiffThickness) / 2, 0);
            // Both stiffeners present: all twelve vertices in counter-clockwise order, giving
            // notches on both faces.
            if (dStiff1Width > Epsilon && dStiff2Width > Epsilon)
            {
                spPolygon.AppendNewVertex(pt1, null, false);
                spPolygon.AppendNewVertex(pt2, null, false);
                spPolygon.AppendNewVertex(pt3, null, false);
                spPolygon.AppendNewVertex(pt4, null, false);
                spPolygon.AppendNewVertex(pt5, null, false);
                spPolygon.AppendNewVertex(pt6, null, false);
                spPolygon.AppendNewVertex(pt7, null, false);
                spPolygon.AppendNewVertex(pt8, null, false);
                spPolygon.AppendNewVertex(pt9, null, false);
                spPolygon.AppendNewVertex(pt10, null, false);
                spPolygon.AppendNewVertex(pt11, null, false);
                spPolygon.AppendNewVertex(pt12, null, false);
            }
            else
            {
                // Only the +x stiffener: pt1 to pt8 include the right-hand notch, and the left
                // edge runs straight from pt8 back to pt1.
                if (dStiff1Width > Epsilon)
                {
                    spPolygon.AppendNewVertex(pt1, null, false);
                    spPolygon.AppendNewVertex(pt2, null, false);
                    spPolygon.AppendNewVertex(pt3, null, false);
                    spPolygon.AppendNewVertex(pt4, null, false);
                    spPolygon.AppendNewVertex(pt5, null, false);
                    spPolygon.AppendNewVertex(pt6, null, false);
                    spPolygon.AppendNewVertex(pt7, null, false);
                    spPolygon.AppendNewVertex(pt8, null, false);
                }
                else
                {
                    // Otherwise only the -x stiffener is drawn: the right edge goes straight from
                    // pt2 to pt7, and pt9 to pt12 add the left-hand notch.
                    spPolygon.AppendNewVertex(pt1, null, false);
                    spPolygon.AppendNewVertex(pt2, null, false);
                    spPolygon.AppendNewVertex(pt7, null, false);
                    spPolygon.AppendNewVertex(pt8, null, false);
                    spPolygon.AppendNewVertex(pt9, null, false);
                    spPolygon.AppendNewVertex(pt10, null, false);
                    spPolygon.AppendNewVertex(pt11, null, false);
                    spPolygon.AppendNewVertex(pt12, null, false);
                }
            }
            // The outline is finalized with Reinitialize before its validity and moments are
            // queried, as in the other hand-built polygons in this class.
            spPolygon.Reinitialize(true);

            if (spPolygon.Validity == ePolyValidity.ePV_Valid)
            {
                Point3d ptGyration = new DSCGEOMCOMLib.Point3d();
                // Only the second output of GetMomentsOfInertia and the polygon area are used; the
                // returned value is that second output divided by the area, and it stays 0 when
                // the outline is invalid.
                spPolygon.GetMomentsOfInertia(out _, out dGyrationRadius, out _, out ptGyration);
                dBucklingArea = spPolygon.Area;
            }
            return dGyrationRadius / dBucklingArea;
        }

        public static double getVerticalMiddleOffset(IBeam mainBeam, IBeam secBeam, IVector3d vTopDir)
        {
            double dfOffset = 0.0;
            ICS3d secMainCS = null, secOtherCS = null;
            eBeamEnd endSecMain = default(eBeamEnd), endSecOther = default(eBeamEnd);
            // secMainCS is the secondary beam's cut frame at the main beam; only its origin and Z
            // axis are used below.
            secBeam.getCutOuterCS(false, mainBeam, ref secMainCS, ref secOtherCS, ref endSecMain, ref endSecOther, true);
            IPoint3d secBeamOrigin = secBeam.PhysicalCSMid.Origin;
            IPoint3d mainBeamOrigin = mainBeam.PhysicalCSMid.Origin;
            {
                // First plane: through the cut origin, normal to the cut Z axis. The secondary
                // midpoint slides along its own axis onto it, while the main midpoint is dropped
                // perpendicularly.
                IPlane tmpPlane = (IPlane)new DSCGEOMCOMLib.plane();
                tmpPlane.CreateFromPointAndNormal(secMainCS.Origin, secMainCS.ZAxis);

                IVector3d vDir = secBeam.PhysicalCSMid.XAxis;
                secBeamOrigin.Project(tmpPlane, vDir);
                mainBeamOrigin.orthoProject(tmpPlane);
            }

            {
                // Second plane: normal to the main beam's axis through its mid origin, so both
                // points are brought into one cross-section of the main beam.
                IPlane tmpPlane = (IPlane)new DSCGEOMCOMLib.plane();
                tmpPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, mainBeam.PhysicalCSMid.XAxis);
                secBeamOrigin.orthoProject(tmpPlane);
                mainBeamOrigin.orthoProject(tmpPlane);
            }

            {
                // Third plane: through the main mid origin with the cut Z normal, so both points
                // share one position along that normal before they are compared.
                IPlane tmpPlane = (IPlane)new DSCGEOMCOMLib.plane();
                tmpPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, secMainCS.ZAxis);
                secBeamOrigin.orthoProject(tmpPlane);
                mainBeamOrigin.orthoProject(tmpPlane);
            }

            // The distance is positive when the vector from the secondary point to the main point
            // is codirectional with vTopDir within 0.1, or makes an angle strictly between 0 and
            // 90 degrees with it, and negative otherwise.
            IVector3d vDirOffset = mainBeamOrigin.Subtract(secBeamOrigin);
            double dAngle = vTopDir.GetAngle(vDirOffset);
            if (vDirOffset.IsCodirectionalWithTol(vTopDir, 0.1) || (dAngle > 0 && dAngle < PI / 2))
            {
                dfOffset = secBeamOrigin.DistanceTo(mainBeamOrigin);
            }
            else
            {
                dfOffset = -secBeamOrigin.DistanceTo(mainBeamOrigin);
            }
            return dfOffset;
        }

        public static void getMiddlePoint(IPoint3d ptStart, IPoint3d ptEnd, out IPoint3d ptMiddle)
        {
            ptMiddle = (IPoint3d)new DSCGEOMCOMLib.Point3d();
            // vDist runs from ptEnd to ptStart; scaling its unit vector by -dDist / 2 turns it
            // halfway back toward ptEnd. For ptStart (0,0,0) and ptEnd (10,0,0): vDist =
            // (-10,0,0), the step is (5,0,0) and the middle is (5,0,0). ptMiddle is a new point,
            // so the inputs are not moved.
            IVector3d vDist = ptStart.Subtract(ptEnd);
            double dDist = vDist.Length;
            ptMiddle.setFrom(ptStart);
            vDist.Normalize();
            vDist.Multiply(-dDist / 2);
            ptMiddle.Add(vDist);
        }

        public static void isMainBeamRotated(IBeam mainBeam, IBeam secBeam, out bool bSecBeamFacesMainsWeb, bool bOnMinAngleSide = true)
        {
            ICS3d secMainCs = null, secOtherCs = null;
            eBeamEnd secMainEnd = default(eBeamEnd), secOtherEnd = default(eBeamEnd);
            // Only the origin of the secondary's cut frame at the main beam is used: both beams'
            // frames are sampled at that one point.
            secBeam.getCutOuterCS(false, mainBeam, ref secMainCs, ref secOtherCs, ref secMainEnd, ref secOtherEnd, true);
            IPoint3d ptCut = secMainCs.Origin;

            ICS3d mainCs = mainBeam.getCSAtPoint(ptCut);
            ICS3d secCs = secBeam.getCSAtPoint(ptCut);

            // The secondary beam's axis is compared with the main frame's Y and Z axes at the cut
            // point.
            IVector3d mainWebNorm = mainCs.YAxis;
            IVector3d mainFaceNorm = mainCs.ZAxis;
            IVector3d secXAxis = secCs.XAxis;
            double dAngleWeb = mainWebNorm.GetAngle(secXAxis);
            double dAngleFace = mainFaceNorm.GetAngle(secXAxis);
            // Angles above 90 degrees are folded to PI minus the angle, so a reversed axis counts
            // the same: 120 degrees becomes 60.
            if (dAngleWeb > 90 * PI / 180)
            {
                dAngleWeb = Utils.PI - dAngleWeb;
            }
            if (dAngleFace > 90 * PI / 180)
            {
                dAngleFace = Utils.PI - dAngleFace;
            }

            // In the default mode the result is true when the Y-axis angle is not larger than the
            // Z-axis angle; in the other mode the comparison is reversed. Ties give true in both.
            // Example: an axis along main Y gives 0 against 90 degrees, so true in the default
            // mode and false in the other.
            if (bOnMinAngleSide)
            {
                if (dAngleWeb > dAngleFace)
                {
                    bSecBeamFacesMainsWeb = false;
                }
                else
                {
                    bSecBeamFacesMainsWeb = true;
                }
            }
            else
            {
                if (dAngleWeb < dAngleFace)
                {
                    bSecBeamFacesMainsWeb = false;
                }
                else
                {
                    bSecBeamFacesMainsWeb = true;
                }
            }
        }

        public static double getDefaultDBL(string sKey)
        {
            double result = 0.0;
            string table = "Default_DBL";
            // OdbcCommand binds '?' markers by position, so only the count and order of added
            // parameters matter, not the name "@Key".
            string cmdText = "SELECT " + table + ".Value FROM " + table + " WHERE " + table + ".Key = ?";

            // The connection string comes from the named data source; the using block closes the
            // connection even when the query throws inside the try.
            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3JD)))
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Key", sKey);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();

                    // Every returned row overwrites result, so with duplicate keys the last row
                    // read wins; with no row, 0.0 stays.
                    while (dataReader.Read())
                    {
                        result = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static int getDefaultINT(string sKey)
        {
            int result = 0;
            string table = "Default_INT";
            // Same lookup as getDefaultDBL against the integer table; a missing key or any error,
            // including a value GetInt32 cannot read, yields 0.
            string cmdText = "SELECT " + table + ".Value FROM " + table + " WHERE " + table + ".Key = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3JD)))
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Key", sKey);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();

                    while (dataReader.Read())
                    {
                        result = dataReader.GetInt32(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static string getDefaultSTR(string sKey)
        {
            string result = "";
            string table = "Default_STR";
            // Same lookup against the string table; a missing key or any error yields an empty
            // string.
            string cmdText = "SELECT " + table + ".Value FROM " + table + " WHERE " + table + ".Key = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3JD)))
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Key", sKey);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();

                    while (dataReader.Read())
                    {
                        result = dataReader.GetString(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static String getBeamInternalName(IBeam beam)
        {
            string sFullInternal;
            string sClassInternal = null, sSectInternal = null, sCountrySectIntenal = null;

            IProfType beamProfType = beam.getProfType();
            beamProfType.getSectionClass(ref sClassInternal, ref sSectInternal, ref sCountrySectIntenal);
            // Joins the third output of getSectionClass and the section name with the separator
            // "#@§@#"; splitBeamsInternalName reverses this, so both must use the same separator
            // text.
            sFullInternal = sCountrySectIntenal + "#@§@#" + beamProfType.getSectionName();
            return sFullInternal;
        }

        public static void splitBeamsInternalName(string fullInternal, out string classInternal, out string sectionInternal)
        {
            classInternal = "";
            sectionInternal = "";
            int index = -1;
            // The separator must be found past index 0: a missing separator (-1) or an empty first
            // part leaves both outputs empty. Substring(index + 5) skips the five separator
            // characters, so "ABC#@§@#DEF" gives index 3, "ABC" and "DEF".
            index = fullInternal.IndexOf("#@§@#", 0);
            if (index > 0)
            {
                classInternal = fullInternal.Substring(0, index);
                sectionInternal = fullInternal.Substring(index + 5);
            }
        }

        public static string getBeamType(IBeam beam)
        {
            string sSectInternal = null, sClassInternal = null, sCountrySectInternal = null;
            // Returns the first output of getSectionClass; getBeamInternalName receives that same
            // position into sClassInternal, so the local names here sit in a different order from
            // there.
            beam.getProfType().getSectionClass(ref sSectInternal, ref sClassInternal, ref sCountrySectInternal);
            return sSectInternal;
        }

        public static int getSecBeamIndex(string strLoadingName)
        {
            int result = 0;
            // Names longer than five characters are read at position 5: "Beam 2 #@#@#-" yields 2.
            // A non-digit there makes TryParse leave 0, and a name of five characters or fewer
            // counts as beam 1.
            if (strLoadingName.Length > 5)
            {
                // Correct writting
                try
                {
                    int.TryParse(strLoadingName[5].ToString(), out result);
                }
                catch (Exception)
                {
                }
            }
            else
            {
                return 1;
            }
            return result;
        }

        public static void setProfileData(IBeam beam, ref ProfileData profData)
        {
            IProfType type = beam.getProfType();
            profData.H = type.getGeometricalData(eProfCommonData.ePCD_FullSectionHeight_Profile);
            profData.W = type.getGeometricalData(eProfCommonData.ePCD_FullSectionWidth_Profile);
            profData.R = type.getGeometricalData(eProfCommonData.ePCD_RootRadius);
            profData.tw = type.getGeometricalData(eProfCommonData.ePCD_WebThickness);
            profData.tf = type.getGeometricalData(eProfCommonData.ePCD_FlangeThickness);
            // k is flange thickness plus root radius, e.g. tf 10.2 and R 18 give 28.2.
            profData.k = type.getGeometricalData(eProfCommonData.ePCD_FlangeThickness) + type.getGeometricalData(eProfCommonData.ePCD_RootRadius);
            // SectionType comes from getBeamType, the first output of getSectionClass.
            profData.SectionType = getBeamType(beam);
        }

        public static double MinDoubleValue(double[] array)
        {
            // array[0] is read without a check, so the array must hold at least one element; a
            // single-element array returns that element.
            double a = array[0];
            for (int i = 1; i < array.Length; i++)
            {
                a = Math.Min(a, array[i]);
            }
            return a;
        }

        public static double MaxDoubleValue(double[] array)
        {
            // Same contract as MinDoubleValue: at least one element is required; {3, 7, 5} gives
            // 7.
            double a = array[0];
            for (int i = 1; i < array.Length; i++)
            {
                a = Math.Max(a, array[i]);
            }
            return a;
        }

        /// <summary>
        /// Module-scoped counterpart of getJointParameter: the stored value is keyed by both the
        /// stress module and sKey; on a failed read defaultValue is returned and also written under
        /// that pair, ignoring any error from the write.
        /// </summary>
        public static object getJointNSAModuleSpecificData(this StressModuleJoint pCurJoint, INodeStressAppModule NSAModule, string sKey, object defaultValue)
        {
            object result = defaultValue;
            // default value
            try
            {
                result = ((IStressModuleJoint)pCurJoint).GetJointNSAModuleSpecificData(NSAModule, sKey);
            }
            catch (Exception)
            {
                // probably first execution...
                try
                {
                    ((IStressModuleJoint)pCurJoint).SetJointNSAModuleSpecificData(NSAModule, defaultValue, sKey);
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static double getSectionPlasticModulus(IBeam beam, double dfTopCut, double dfBottomCut)
        {
            double result = 0.0;
            AugPolygonsArray tmpArray;

            // The outline's x extents span the section width and its y extents its height, as the
            // cuts below use them.
            AugPolygon3d profPoly = (AugPolygon3d)beam.getProfType().getOuterAugPolygon(true, 0.0, false, false);
            AugPolygon3d cutPolyTop = new AugPolygon3d();
            AugPolygon3d cutPolyBottom = new AugPolygon3d();
            Point3dArray arrayProfile = profPoly.Vertices;
            Point3d cutMaxPt = new Point3d();
            Point3d cutMinPt = new Point3d();
            Point3d cutCorner1 = new Point3d();
            Point3d cutCorner2 = new Point3d();

            // A top cut removes a rectangle one unit wider than the outline on each side, from one
            // unit above the top down to top minus dfTopCut; a cut of 0 or within Epsilon of it is
            // skipped. Example: top at y = 150 and dfTopCut 20 removes everything above y = 130.
            if (dfTopCut > 0.0 && !Utils.Equals(dfTopCut, 0.0))
            {
                cutMaxPt.Create(profPoly.Extents.MaxPoint.x + 1, profPoly.Extents.MaxPoint.y + 1, 0.0);
                cutMinPt.Create(profPoly.Extents.MinPoint.x - 1, profPoly.Extents.MaxPoint.y + 1, 0.0);
                cutCorner1.Create(profPoly.Extents.MinPoint.x - 1, profPoly.Extents.MaxPoint.y - dfTopCut, 0.0);
                cutCorner2.Create(profPoly.Extents.MaxPoint.x + 1, profPoly.Extents.MaxPoint.y - dfTopCut, 0.0);
                cutPolyTop.AppendVertex(cutMaxPt);
                cutPolyTop.AppendVertex(cutMinPt);
                cutPolyTop.AppendVertex(cutCorner1);
                cutPolyTop.AppendVertex(cutCorner2);
                tmpArray = profPoly.Subtract(cutPolyTop, 0.0);
                // Only the first polygon returned by Subtract is kept; any further pieces are not
                // used.
                profPoly = tmpArray[0];
            }
            if (dfBottomCut > 0.0 && !Utils.Equals(dfBottomCut, 0.0))
            {
                // The bottom cut uses the extents of the already top-cut outline and removes from
                // one unit below the bottom up to bottom plus dfBottomCut; both cut rectangles
                // list their corners counter-clockwise.
                cutMaxPt.Create(profPoly.Extents.MinPoint.x - 1, profPoly.Extents.MinPoint.y - 1, 0.0);
                cutMinPt.Create(profPoly.Extents.MaxPoint.x + 1, profPoly.Extents.MinPoint.y - 1, 0.0);
                cutCorner1.Create(profPoly.Extents.MaxPoint.x + 1, profPoly.Extents.MinPoint.y + dfBottomCut, 0.0);
                cutCorner2.Create(profPoly.Extents.MinPoint.x - 1, profPoly.Extents.MinPoint.y + dfBottomCut, 0.0);
                cutPolyBottom.AppendVertex(cutMaxPt);
                cutPolyBottom.AppendVertex(cutMinPt);
                cutPolyBottom.AppendVertex(cutCorner1);
                cutPolyBottom.AppendVertex(cutCorner2);
                tmpArray = profPoly.Subtract(cutPolyBottom, 0.0);
                profPoly = tmpArray[0];
            }

            Point3d ptCenter = new Point3d();
            // From the whole section only the fourth output, its centroid, is used as the
            // reference point.
            profPoly.GetMomentsOfInertia(out double yaai, out double zaax, out double yaaz, out ptCenter);

            Point3dArray arrayPolyVertices = profPoly.Vertices;
            Vector3d vDistPlastic = new Vector3d();
            // A horizontal segment through the centroid extends half the width plus one unit each
            // way, enough to cross the whole outline: for a section 200 wide it runs from
            // centroid.x - 101 to centroid.x + 101.
            double dDist = Math.Abs(profPoly.Extents.MinPoint.x - profPoly.Extents.MaxPoint.x);
            vDistPlastic.Create(1, 0, 0);

            Point3d PlasticPointMax = new Point3d();
            Point3d PlasticPointMin = new Point3d();
            PlasticPointMax.setFrom(ptCenter);
            PlasticPointMin.setFrom(ptCenter);
            vDistPlastic.Multiply((dDist / 2) + 1);
            PlasticPointMax.Add(vDistPlastic);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(-((dDist / 2) + 1));
            PlasticPointMin.Add(vDistPlastic);

            AugPolyline3d plasticModulusLine = new AugPolyline3d();
            plasticModulusLine.AppendVertex(PlasticPointMax);
            plasticModulusLine.AppendVertex(PlasticPointMin);

            // The outline is split along that segment into the parts on either side of the
            // centroid line.
            IAugPolygonsArray plasticPolyArray = profPoly.SeparateByPolyline(plasticModulusLine, 0.0);

            for (int i = 0; i < (int)plasticPolyArray.Count; i++)
            {
                arrayPolyVertices.Clear();
                arrayPolyVertices = plasticPolyArray[i].Vertices;
                plasticPolyArray[i].GetMomentsOfInertia(out yaai, out zaax, out yaaz, out Point3d tmpCenter);
                // Each part contributes its area times the distance from its centroid to the
                // section centroid. For a 10 by 20 rectangle: two parts of area 100 at distance 5
                // give 1000, which equals b h^2 / 4.
                result = result + tmpCenter.DistanceTo(ptCenter) * plasticPolyArray[i].Area;
            }
            return result;
        }

        public static double getInertialMoment4Buckling(double dColumnHeight, double dColumnWeb, double dBeamFlange, double dWebPlThick, int nNoWebPl, double dStiffWidth, double dStiffThickness, int nNoStiff, double dFy_stiffener)
        {
            double result = 0.0;
            AugPolygon3d augPolygon = new DSCGEOMCOMLib.AugPolygon3d();

            if (nNoStiff == 0)
            {
                // Without stiffeners the section is a rectangle: the web plus nNoWebPl plates
                // wide, beam flange plus column height tall. Example: web 10 with two 8 mm plates,
                // flange 15 and height 300 give 26 by 315.
                double dWidth = dColumnWeb + (nNoWebPl * dWebPlThick);
                double dHeight = dBeamFlange + dColumnHeight;
                Point3d p1 = new DSCGEOMCOMLib.Point3d();
                Point3d p2 = new DSCGEOMCOMLib.Point3d();
                Point3d p3 = new DSCGEOMCOMLib.Point3d();
                Point3d p4 = new DSCGEOMCOMLib.Point3d();
                p1.Create(0, 0, 0);
                p2.Create(dWidth, 0, 0);
                p3.Create(dWidth, dHeight, 0);
                p4.Create(0, dHeight, 0);
                augPolygon.AppendNewVertex(p1, null, false);
                augPolygon.AppendNewVertex(p2, null, false);
                augPolygon.AppendNewVertex(p3, null, false);
                augPolygon.AppendNewVertex(p4, null, false);
            }
            else
            {
                double dWidth = dColumnWeb + (nNoWebPl * dWebPlThick);
                // With stiffeners the height is 30 * sqrt(235 / fy) plus the stiffener thickness:
                // fy 235 gives 30 + ts, fy 355 about 24.4 + ts.
                double dHeight = 30 * Math.Sqrt(235 / dFy_stiffener) + dStiffThickness;

                double dStiffWDef = dStiffWidth;
                double dStiffTDef = dStiffThickness;

                Point3d p1 = new DSCGEOMCOMLib.Point3d();
                Point3d p2 = new DSCGEOMCOMLib.Point3d();
                Point3d p3 = new DSCGEOMCOMLib.Point3d();
                Point3d p4 = new DSCGEOMCOMLib.Point3d();
                Point3d p5 = new DSCGEOMCOMLib.Point3d();
                Point3d p6 = new DSCGEOMCOMLib.Point3d();
                Point3d p7 = new DSCGEOMCOMLib.Point3d();
                Point3d p8 = new DSCGEOMCOMLib.Point3d();
                Point3d p9 = new DSCGEOMCOMLib.Point3d();
                Point3d p10 = new DSCGEOMCOMLib.Point3d();
                Point3d p11 = new DSCGEOMCOMLib.Point3d();
                Point3d p12 = new DSCGEOMCOMLib.Point3d();

                p1.Create(0, 0, 0);
                p2.Create(dWidth, 0, 0);
                // Stiffener notches are centred at mid-height and extend dStiffWidth to +x (p3 to
                // p6) and to -x (p9 to p12).
                p3.Create(dWidth, (dHeight - dStiffTDef) / 2, 0);
                p4.Create(dWidth + dStiffWidth, (dHeight - dStiffTDef) / 2, 0);
                p5.Create(dWidth + dStiffWDef, (dHeight - dStiffTDef) / 2 + dStiffTDef, 0);
                p6.Create(dWidth, (dHeight - dStiffTDef) / 2 + dStiffTDef, 0);
                p7.Create(dWidth, dHeight, 0);
                p8.Create(0, dHeight, 0);
                p9.Create(0, (dHeight - dStiffTDef) / 2 + dStiffTDef, 0);
                p10.Create(-dStiffWDef, (dHeight - dStiffTDef) / 2 + dStiffTDef, 0);
                p11.Create(-dStiffWDef, (dHeight - dStiffTDef) / 2, 0);
                p12.Create(0, (dHeight - dStiffTDef) / 2, 0);

                // nNoStiff == 2 draws both notches; any other non-zero count draws only the -x
                // notch, with a straight right edge from p2 to p7.
                if (nNoStiff == 2)
                {
                    augPolygon.AppendNewVertex(p1, null, false);
                    augPolygon.AppendNewVertex(p2, null, false);
                    augPolygon.AppendNewVertex(p3, null, false);
                    augPolygon.AppendNewVertex(p4, null, false);
                    augPolygon.AppendNewVertex(p5, null, false);
                    augPolygon.AppendNewVertex(p6, null, false);
                    augPolygon.AppendNewVertex(p7, null, false);
                    augPolygon.AppendNewVertex(p8, null, false);
                    augPolygon.AppendNewVertex(p9, null, false);
                    augPolygon.AppendNewVertex(p10, null, false);
                    augPolygon.AppendNewVertex(p11, null, false);
                    augPolygon.AppendNewVertex(p12, null, false);
                }
                else
                {
                    augPolygon.AppendNewVertex(p1, null, false);
                    augPolygon.AppendNewVertex(p2, null, false);
                    augPolygon.AppendNewVertex(p7, null, false);
                    augPolygon.AppendNewVertex(p8, null, false);
                    augPolygon.AppendNewVertex(p9, null, false);
                    augPolygon.AppendNewVertex(p10, null, false);
                    augPolygon.AppendNewVertex(p11, null, false);
                    augPolygon.AppendNewVertex(p12, null, false);
                }
            }

            augPolygon.Reinitialize(true);
            if (augPolygon.Validity == ePolyValidity.ePV_Valid)
            {
                // The second output of GetMomentsOfInertia is returned; an invalid outline leaves
                // 0.
                augPolygon.GetMomentsOfInertia(out _, out result, out _, out Point3d ptCenter);
            }
            return result;
        }

        public static double getSectionPlasticModulus4Haunch(double dRafterFlange, double dRafterWeb, double dRafterHeight, double dRafterWidth, double dHaunchFlange, double dHaunchWeb, double dHaunchHeight, double dHaunchWidth)
        {
            double result = 0.0;
            AugPolygon3d profPoly = new AugPolygon3d();

            Vector3d vDistPlastic = new Vector3d();

            vDistPlastic.Create(1, 0, 0);

            Vector3d vVertical = new Vector3d();
            vVertical.Create(0, 1, 0);

            Point3d p1 = new Point3d();
            Point3d p2 = new Point3d();
            Point3d p3 = new Point3d();
            Point3d p4 = new Point3d();
            Point3d p5 = new Point3d();
            Point3d p6 = new Point3d();
            Point3d p7 = new Point3d();
            Point3d p8 = new Point3d();
            Point3d p9 = new Point3d();
            Point3d p10 = new Point3d();
            Point3d p11 = new Point3d();
            Point3d p12 = new Point3d();
            Point3d p13 = new Point3d();
            Point3d p14 = new Point3d();
            Point3d p15 = new Point3d();
            Point3d p16 = new Point3d();

            // Each step normalizes a direction vector before rescaling it, so only the sign left
            // by earlier Multiply calls carries over; x runs across the section and y up its
            // height.
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dRafterWidth);
            // p2 lies the rafter width along +x from p1; p3 to p5 then climb the right side: up
            // the flange thickness, in by half the flange overhang, then up the remaining rafter
            // height.
            p2.Add(vDistPlastic);

            p3.setFrom(p2);
            vVertical.Normalize();
            vVertical.Multiply(dRafterFlange);
            p3.Add(vVertical);

            p4.setFrom(p3);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(-(dRafterWidth - dRafterWeb) / 2);
            p4.Add(vDistPlastic);
            vDistPlastic.Multiply(-1);

            p5.setFrom(p4);
            vVertical.Normalize();
            vVertical.Multiply(dRafterHeight - dRafterFlange);
            p5.Add(vVertical);

            p6.setFrom(p5);
            vDistPlastic.Normalize();
            // When the haunch web thickness differs from the rafter web's, p6 steps sideways by
            // half the difference; multiplying twice by the same factor leaves the vector along +x
            // after the next Normalize, whatever the sign of the difference.
            if (Math.Abs(dHaunchWeb - dRafterWeb) > Utils.Epsilon)
            {
                vDistPlastic.Multiply((dHaunchWeb - dRafterWeb) / 2);
                p6.Add(vDistPlastic);
                vDistPlastic.Multiply((dHaunchWeb - dRafterWeb) / 2);
            }

            // p7 rises by the haunch height minus its flange, p8 moves out by half the rafter
            // overhang, and p9 rises by the haunch flange thickness to the top.
            p7.setFrom(p6);
            vVertical.Normalize();
            vVertical.Multiply(dHaunchHeight - dHaunchFlange);
            p7.Add(vVertical);

            p8.setFrom(p7);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply((dRafterWidth - dRafterWeb) / 2);
            p8.Add(vDistPlastic);

            p9.setFrom(p8);
            vVertical.Normalize();
            vVertical.Multiply(dHaunchFlange);
            p9.Add(vVertical);
            // Flipping to -x makes p10 run back across the full haunch width; vVertical is then
            // flipped so p11 drops by the haunch flange thickness.
            vDistPlastic.Multiply(-1);

            p10.setFrom(p9);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dHaunchWidth);
            p10.Add(vDistPlastic);
            vVertical.Multiply(-1);

            p11.setFrom(p10);
            vVertical.Normalize();
            vVertical.Multiply(dHaunchFlange);
            p11.Add(vVertical);

            // p12 to p16 trace the left side downward, each offset in -x from its right-side
            // partner by the haunch web (p12, p13), the rafter web (p14, p15) or the rafter width
            // (p16), which closes the outline back toward p1.
            p12.setFrom(p7);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dHaunchWeb);
            p12.Add(vDistPlastic);

            p13.setFrom(p6);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dHaunchWeb);
            p13.Add(vDistPlastic);

            p14.setFrom(p5);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dRafterWeb);
            p14.Add(vDistPlastic);

            p15.setFrom(p4);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dRafterWeb);
            p15.Add(vDistPlastic);

            p16.setFrom(p3);
            vDistPlastic.Normalize();
            vDistPlastic.Multiply(dRafterWidth);
            p16.Add(vDistPlastic);

            profPoly.AppendNewVertex(p1, null, false);
            profPoly.AppendNewVertex(p2, null, false);
            profPoly.AppendNewVertex(p3, null, false);
            profPoly.AppendNewVertex(p4, null, false);
            profPoly.AppendNewVertex(p5, null, false);
            // When the web thicknesses match, p6 coincides with p5 and p14 with p13; skipping them
            // keeps coincident vertices out of the outline.
            if (p5.DistanceTo(p6) > Epsilon)
                profPoly.AppendNewVertex(p6, null, false);
            profPoly.AppendNewVertex(p7, null, false);
            profPoly.AppendNewVertex(p8, null, false);
            profPoly.AppendNewVertex(p9, null, false);
            profPoly.AppendNewVertex(p10, null, false);
            profPoly.AppendNewVertex(p11, null, false);
            profPoly.AppendNewVertex(p12, null, false);
            profPoly.AppendNewVertex(p13, null, false);
            if (p13.DistanceTo(p14) > Epsilon)
                profPoly.AppendNewVertex(p14, null, false);
            profPoly.AppendNewVertex(p15, null, false);
            profPoly.AppendNewVertex(p16, null, false);

            profPoly.Reinitialize(true);
            if (profPoly.Validity == ePolyValidity.ePV_Valid)
            {
                profPoly.GetMomentsOfInertia(out _, out double yaai, out _, out Point3d ptCenter);

                Point3dArray arrayPolyVertices = profPoly.Vertices;
                Vector3d vDistPlastic1 = new Vector3d();
                // From here the value is taken as in getSectionPlasticModulus: split along a
                // horizontal segment through the centroid and sum each part's area times its
                // centroid distance; an invalid outline returns 0.
                double dDist = Math.Abs(profPoly.Extents.MinPoint.x - profPoly.Extents.MaxPoint.x);
                vDistPlastic1.Create(1, 0, 0);

                Point3d PlasticPointMax = new Point3d();
                Point3d PlasticPointMin = new Point3d();
                PlasticPointMax.setFrom(ptCenter);
                PlasticPointMin.setFrom(ptCenter);
                vDistPlastic1.Multiply((dDist / 2) + 1);
                PlasticPointMax.Add(vDistPlastic1);
                vDistPlastic1.Normalize();
                vDistPlastic1.Multiply(-((dDist / 2) + 1));
                PlasticPointMin.Add(vDistPlastic1);

                AugPolyline3d plasticModulusLine = new AugPolyline3d();
                plasticModulusLine.AppendVertex(PlasticPointMax);
                plasticModulusLine.AppendVertex(PlasticPointMin);

                IAugPolygonsArray plasticPolyArray = profPoly.SeparateByPolyline(plasticModulusLine, 0.0);

                for (int i = 0; i < (int)plasticPolyArray.Count; i++)
                {
                    arrayPolyVertices.Clear();
                    arrayPolyVertices = plasticPolyArray[i].Vertices;
                    plasticPolyArray[i].GetMomentsOfInertia(out _, out yaai, out _, out Point3d ptCenter1);
                    result = result + ptCenter1.DistanceTo(ptCenter) * plasticPolyArray[i].Area;
                }
            }
            return result;
        }

        public static void getCombinedForcesDataAtMain(IBeam mainBeam, IBeam secBeam1, IBeam secBeam2, double dNu1, double dVu1, double dNu2, double dVu2, out double dNuProj1, out double dVuProj1, out double dNuProj2, out double dVuProj2, out double dNuCombined, out double dVuCombined)
        {
            dVuCombined = 0.0;
            dVuProj1 = 0.0;
            dVuProj2 = 0.0;
            dNuCombined = 0.0;
            dNuProj1 = 0.0;
            dNuProj2 = 0.0;

            ICS3d mainCutCS1 = null, otherCutCS1 = null;
            eBeamEnd eMain = default(eBeamEnd), eOther = default(eBeamEnd);
            // Secondary beam 1's cut frame at the main beam defines the projection frame; eMain
            // reports which end of beam 1 is connected.
            secBeam1.getCutOuterCS(false, mainBeam, ref mainCutCS1, ref otherCutCS1, ref eMain, ref eOther, true);

            IPlane spPlaneTmp0 = (IPlane)new DSCGEOMCOMLib.plane();
            IPlane spPlaneTmp1 = (IPlane)new DSCGEOMCOMLib.plane();
            IPlane spPlaneTmp2 = (IPlane)new DSCGEOMCOMLib.plane();

            // Three planes through the cut origin, normal to the frame's Z, X and Y axes.
            // Projecting a vector onto two of them leaves only its part along the third axis: Z
            // then X keeps the Y part, Y then X keeps the Z part.
            spPlaneTmp0.CreateFromPointAndNormal(mainCutCS1.Origin, mainCutCS1.ZAxis);
            spPlaneTmp1.CreateFromPointAndNormal(mainCutCS1.Origin, mainCutCS1.XAxis);
            spPlaneTmp2.CreateFromPointAndNormal(mainCutCS1.Origin, mainCutCS1.YAxis);

            // The shear direction is beam 1's Z axis, flipped if needed so its global z is not
            // positive, then scaled by dVu1. setFrom copies the scaled vector into proj2 before
            // proj1 is projected, so both projections start from the same shear.
            IVector3d proj1 = secBeam1.PhysicalCSMid.ZAxis;
            IVector3d proj2 = secBeam1.PhysicalCSMid.ZAxis;
            proj1.Normalize();
            if (proj1.z > 0)
            {
                proj1.Multiply(-1.0);
            }
            proj1.Multiply(dVu1);
            proj2.setFrom(proj1);
            proj1.Project(spPlaneTmp0);
            proj1.Project(spPlaneTmp1);
            proj2.Project(spPlaneTmp2);
            proj2.Project(spPlaneTmp1);

            // The axial direction is beam 1's X axis, reversed when the connected end is the end,
            // then scaled by dNu1; normProj3 keeps the unscaled, equally reversed axis and is
            // reduced to its Z part to serve as the sign reference.
            IVector3d normProj1 = secBeam1.PhysicalCSMid.XAxis;
            IVector3d normProj2 = secBeam1.PhysicalCSMid.XAxis;
            IVector3d normProj3 = secBeam1.PhysicalCSMid.XAxis;
            normProj1.Normalize();
            if (eMain == eBeamEnd.eBeamEnd_End)
            {
                normProj1.Multiply(-1.0);
                normProj3.Multiply(-1.0);
            }
            normProj1.Multiply(dNu1);
            normProj2.setFrom(normProj1);
            normProj1.Project(spPlaneTmp0);
            normProj1.Project(spPlaneTmp1);
            normProj2.Project(spPlaneTmp2);
            normProj2.Project(spPlaneTmp1);
            normProj3.Project(spPlaneTmp2);
            normProj3.Project(spPlaneTmp1);

            // For a second secondary beam, its cut frame only updates eMain; the planes built from
            // beam 1's frame stay in use, so both beams' forces are expressed in beam 1's cut
            // frame.
            if (secBeam2 != null)
            {
                secBeam2.getCutOuterCS(false, mainBeam, ref mainCutCS1, ref otherCutCS1, ref eMain, ref eOther, true);

                IVector3d proj3 = secBeam2.PhysicalCSMid.ZAxis;
                IVector3d proj4 = secBeam2.PhysicalCSMid.ZAxis;
                proj3.Normalize();
                if (proj3.z > 0)
                {
                    proj3.Multiply(-1.0);
                }
                proj3.Multiply(dVu2);
                proj4.setFrom(proj3);
                proj3.Project(spPlaneTmp0);
                proj3.Project(spPlaneTmp1);
                proj4.Project(spPlaneTmp2);
                proj4.Project(spPlaneTmp1);

                IVector3d normProj4 = secBeam2.PhysicalCSMid.XAxis;
                IVector3d normProj5 = secBeam2.PhysicalCSMid.XAxis;
                normProj4.Normalize();
                if (eMain == eBeamEnd.eBeamEnd_End)
                {
                    normProj4.Multiply(-1.0);
                }
                normProj4.Multiply(dNu2);
                normProj5.setFrom(normProj4);
                normProj4.Project(spPlaneTmp0);
                normProj4.Project(spPlaneTmp1);
                normProj5.Project(spPlaneTmp2);
                normProj5.Project(spPlaneTmp1);

                // Per beam, dVuProj is the length of the summed shear and axial Y parts and
                // dNuProj the length of the summed Z parts; the combined values are lengths of the
                // two beams' vector sums, so Y parts of 30 and -10 along one axis combine to 20.
                IVector3d sumProj1 = proj1.Add(normProj1);
                IVector3d sumProj2 = proj2.Add(normProj2);
                dVuProj1 = sumProj1.Length;
                dNuProj1 = sumProj2.Length;
                IVector3d sumProj3 = proj3.Add(normProj4);
                IVector3d sumProj4 = proj4.Add(normProj5);
                dVuProj2 = sumProj3.Length;
                dNuProj2 = sumProj4.Length;

                IVector3d combProj1 = sumProj1.Add(sumProj3);
                IVector3d combProj2 = sumProj2.Add(sumProj4);
                dVuCombined = combProj1.Length;
                dNuCombined = combProj2.Length;

                // Lengths are never negative, so signs are restored here: beam 1's axial value is
                // negated when its Z sum does not point along beam 1's reference axis, beam 2's
                // when it does.
                if (!normProj3.IsCodirectionalWithTol(sumProj2, 0.1))
                {
                    dNuProj1 = dNuProj1 * -1.0; // important for fatigue case and the sign of resulting moment of the joint
                }
                if (normProj3.IsCodirectionalWithTol(sumProj4, 0.1))
                {
                    dNuProj2 = dNuProj2 * -1.0; // important for fatigue case and the sign of resulting moment of the joint
                }
            }
            else
            {
                // Single-beam case: only beam 1's projections are set, and both combined outputs
                // stay 0.
                IVector3d sumProj1 = proj1.Add(normProj1);
                IVector3d sumProj2 = proj2.Add(normProj2);
                dVuProj1 = sumProj1.Length;
                dNuProj1 = sumProj2.Length;
                if (!normProj3.IsCodirectionalWithTol(sumProj2, 0.1))
                {
                    dNuProj1 = dNuProj1 * -1.0;
                }
            }
        }

        /// <summary>
        /// The joint's creator is cast to IAstCreator, which throws if it does not implement that
        /// interface; the identifier it gives for the beam's Id is returned as text.
        /// </summary>
        public static String GetAstID(IStressModuleJoint joint, IBeam beam)
        {
            return ((IAstCreator)joint.GetCreator()).GetAstID(beam.Id).ToString();
        }

        /// <summary>
        /// Counts the DSTV gauge distances W1, W2 and W3 that are positive beyond Epsilon: W1 = 55,
        /// W2 = 0, W3 = 0 gives 1.
        /// </summary>
        public static int getNumberOfGaugeLines(IBeam beam)
        {
            int nResult = 0;

            IProfTypeDSTVValues val = beam.getProfType().getDSTVValues();

            if (val.W1 > 0 && !Equals(val.W1, 0))
            {
                nResult++;
            }
            if (val.W2 > 0 && !Equals(val.W2, 0))
            {
                nResult++;
            }
            if (val.W3 > 0 && !Equals(val.W3, 0))
            {
                nResult++;
            }
            return nResult;
        }

        /// <summary>
        /// Returns a new point copied from whichever input lies further along vector: pt2 when (pt2
        /// - pt1) · vector is positive, otherwise pt1, so ties go to pt1.
        /// </summary>
        public static void getHighestPt(IPoint3d pt1, IPoint3d pt2, IVector3d vector, out IPoint3d ptHighest)
        {
            ptHighest = (IPoint3d)new DSCGEOMCOMLib.Point3d();
            Vector3d vTmp = new DSCGEOMCOMLib.Vector3d();
            vTmp.setFrom((Vector3d)vector);
            IVector3d vDist = pt2.Subtract(pt1);
            double dProj = (double)vDist.DotProduct((IVector3d)vTmp);
            if (dProj > 0)
            {
                ptHighest.setFrom(pt2);
            }
            else
            {
                ptHighest.setFrom(pt1);
            }
        }

        public static double getOffsetDistBtwSecBeamTopAndMainBeamTop(IBeam mainBeam, IBeam secBeam, double dfSecBeamCutBack)
        {
            double dfOffset = 0.0;
            getAngleDirections(mainBeam, secBeam, out IVector3d vTopDir, out IVector3d vAngleNorm, out IVector3d vAngleSideDir);
            // When the top direction is parallel to the main beam's axis, no offset is measured
            // and 0 is returned.
            bool bParal = vTopDir.IsParallelWith(mainBeam.PhysicalCSMid.XAxis);
            if (bParal)
            {
                return dfOffset;
            }
            try
            {
                IAstModeler mainModeler = mainBeam.getAstModeler(eBodyContext.eBC_MainBody);
                IAstModeler mainOuterModeler = mainBeam.getAstModeler(eBodyContext.eBC_OuterBody);
                IAstModeler secModeler = secBeam.getAstModeler(eBodyContext.eBC_CutOuterBody);

                ILine3d spLineTmp = (ILine3d)new DSCGEOMCOMLib.Line3d();
                spLineTmp.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, vTopDir);
                // mainPoint is where a line through the main beam's mid origin along vTopDir
                // crosses its body, taking the first point after sorting along that direction.
                IPoint3dArray spPointsArray = mainModeler.intersectWithLine(spLineTmp);
                double distTmp = 0;
                // With no crossing, distTmp stays 0 and the offset returned is 0.
                if ((int)spPointsArray.Count > 0)
                {
                    SortPoints(ref spPointsArray, vTopDir);

                    IPoint3d mainPoint = spPointsArray[0];
                    IPoint3d secPoint;

                    ICS3d mainCS = null, otherCS = null;
                    eBeamEnd end = default(eBeamEnd), otherEnd = default(eBeamEnd);
                    // secPoint starts at the secondary's physical origin at whichever end
                    // getCutOuterCS reports as connected to the main beam.
                    secBeam.getCutOuterCS(true, mainBeam, ref mainCS, ref otherCS, ref end, ref otherEnd, true);
                    if (end == eBeamEnd.eBeamEnd_Start)
                        secPoint = secBeam.PhysicalCSStart.Origin;
                    else
                        secPoint = secBeam.PhysicalCSEnd.Origin;

                    spLineTmp.CreateFromVectorAndPoint(secPoint, secBeam.PhysicalCSMid.XAxis);
                    // A line along the secondary axis from that end meets the main beam's outer
                    // body; the first point after sorting along vAngleNorm becomes the reference.
                    spPointsArray = mainOuterModeler.intersectWithLine(spLineTmp);
                    SortPoints(ref spPointsArray, vAngleNorm);
                    secPoint = spPointsArray[0];
                    IVector3d vDir = (IVector3d)new DSCGEOMCOMLib.Vector3d();
                    vDir.setFrom(vAngleNorm);
                    vDir.Normalize();
                    // The reference point is shifted along the angle normal by the cutback, so the
                    // section is measured where the secondary beam actually ends.
                    vDir.Multiply(dfSecBeamCutBack);
                    secPoint.Add(vDir);
                    spLineTmp.CreateFromVectorAndPoint(secPoint, vTopDir);
                    // A line along vTopDir through the shifted point meets the secondary's cut
                    // body; its first point after sorting along vTopDir is the secondary
                    // reference.
                    spPointsArray = secModeler.intersectWithLine(spLineTmp);
                    if ((int)spPointsArray.Count > 0)
                    {
                        SortPoints(ref spPointsArray, vTopDir);
                        IPoint3d secPoint1 = spPointsArray[0];
                        // secPoint1 is brought level with mainPoint along vAngleSideDir and then
                        // along vAngleNorm before the distance is measured.
                        IPlane proj = (IPlane)new DSCGEOMCOMLib.plane();
                        proj.CreateFromPointAndNormal(mainPoint, vAngleSideDir);
                        secPoint1.Project(proj, vAngleSideDir);
                        proj.CreateFromPointAndNormal(mainPoint, vAngleNorm);
                        secPoint1.Project(proj, vAngleNorm);
                        distTmp = mainPoint.DistanceTo(secPoint1);
                        // The distance is negated when the secondary point is the higher one along
                        // vTopDir; coordinates are compared with the Epsilon tolerance because
                        // getHighestPt returns a copy, not the same object.
                        getHighestPt(mainPoint, secPoint1, vTopDir, out IPoint3d ptHighest);
                        if (Equals(ptHighest.x, secPoint1.x) && Equals(ptHighest.y, secPoint1.y) && Equals(ptHighest.z, secPoint1.z))
                        {
                            distTmp *= -1;
                        }
                    }
                }
                dfOffset = distTmp;
            }
            catch (Exception)
            {
                // Reached when any step above throws: top points come from each beam's profile
                // outline placed in model space by getMatSysAsXY2Sys, again taking element 0 after
                // sorting along vTopDir; an empty outline returns 0.
                IProfType profType = secBeam.getProfType();
                IAugPolygon3d profPoly = profType.getOuterAugPolygon(false, 0.0001, false, false);
                IMatrix3d matTransfo = secBeam.getMatSysAsXY2Sys();
                profPoly.TransformBy(matTransfo);
                IPoint3dArray vertices = profPoly.Vertices;
                SortPoints(ref vertices, vTopDir);
                if ((int)vertices.Count == 0)
                {
                    return 0.0;
                }
                IPoint3d secTopPoint = vertices[0];

                profType = mainBeam.getProfType();
                profPoly = profType.getOuterAugPolygon(false, 0.0001, false, false);
                matTransfo = mainBeam.getMatSysAsXY2Sys();
                profPoly.TransformBy(matTransfo);
                vertices = profPoly.Vertices;
                SortPoints(ref vertices, vTopDir);
                if ((int)vertices.Count == 0)
                {
                    return 0.0;
                }
                IPoint3d mainTopPoint = vertices[0];

                ICS3d cutCS = null, cutOtherCS = null;
                eBeamEnd cutEnd = default(eBeamEnd), cutOtherEnd = default(eBeamEnd);
                // The main top point is dropped onto the secondary's cut plane, moved back by the
                // cutback along the cut Z axis.
                secBeam.getCutOuterCS(true, mainBeam, ref cutCS, ref cutOtherCS, ref cutEnd, ref cutOtherEnd, true);
                IPoint3d cutPoint = cutCS.Origin;
                IVector3d vCutBack = (IVector3d)new DSCGEOMCOMLib.Vector3d();
                vCutBack.setFrom(cutCS.ZAxis);
                vCutBack.Normalize();
                vCutBack.Multiply(dfSecBeamCutBack);
                cutPoint.Add(vCutBack);
                IPlane cutPlane = (IPlane)new DSCGEOMCOMLib.plane();
                cutPlane.CreateFromPointAndNormal(cutPoint, cutCS.ZAxis);
                mainTopPoint.orthoProject(cutPlane);

                IPlane projPlane = (IPlane)new DSCGEOMCOMLib.plane();
                projPlane.CreateFromPointAndNormal(mainTopPoint, vAngleSideDir);
                // The secondary top point is brought onto planes through the main top point, first
                // along vAngleSideDir, then along the secondary axis, and the offset is signed by
                // the same highest-point rule; exceptions here are not caught in this method.
                secTopPoint.Project(projPlane, vAngleSideDir);
                projPlane.CreateFromPointAndNormal(mainTopPoint, vAngleNorm);
                secTopPoint.Project(projPlane, secBeam.PhysicalCSMid.XAxis);
                dfOffset = mainTopPoint.DistanceTo(secTopPoint);
                getHighestPt(mainTopPoint, secTopPoint, vTopDir, out IPoint3d ptHighestTop);
                if (Equals(ptHighestTop.x, secTopPoint.x) && Equals(ptHighestTop.y, secTopPoint.y) && Equals(ptHighestTop.z, secTopPoint.z))
                {
                    dfOffset *= -1;
                }
            }
            return dfOffset;
        }

        public static void getAngleDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vAngleTopDir, out IVector3d vAngleNorm, out IVector3d vAngleSideDir)
        {
            vAngleTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3d();
            vAngleNorm = (IVector3d)new DSCGEOMCOMLib.Vector3d();
            vAngleSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3d();

            Vector3d vVertical = new DSCGEOMCOMLib.Vector3d();
            vVertical.Create(0, 0, 1);
            ICS3d angleCS = (ICS3d)new DSCGEOMCOMLib.CS3d();
            IVector3d vXAxis;
            IVector3d vZAxis;
            IPoint3d ptStart = mainBeam.StartPoint;
            IPoint3d ptEnd = mainBeam.EndPoint;
            ICS3d mainCs = null, otherCs = null;
            eBeamEnd mainEnd = default(eBeamEnd), otherEnd = default(eBeamEnd);

            // A main beam whose end heights differ is treated as sloped: X runs from its lower to
            // its higher end point.
            if (!Equals(ptStart.z, ptEnd.z))
            {
                getHighestPt(ptStart, ptEnd, (IVector3d)vVertical, out IPoint3d ptHighest);
                // getHighestPt with the reversed vertical returns the lower end point; the
                // vertical is then restored.
                vVertical.Multiply(-1);
                getHighestPt(ptStart, ptEnd, (IVector3d)vVertical, out IPoint3d ptLowest);
                vVertical.Multiply(-1);
                vXAxis = ptHighest.Subtract(ptLowest);
                secBeam.getCutOuterCS(true, mainBeam, ref mainCs, ref otherCs, ref mainEnd, ref otherEnd, true);
                // In both branches Z is the reverse of the secondary's cut frame Z axis at the
                // main beam.
                vZAxis = mainCs.ZAxis;
                vZAxis.Multiply(-1);
            }
            else
            {
                // Level main beam: X starts along the beam, but unless Z is vertical it is
                // replaced by up × Z, a horizontal direction perpendicular to Z; either way X is
                // then reversed.
                vXAxis = ptEnd.Subtract(ptStart);
                secBeam.getCutOuterCS(true, mainBeam, ref mainCs, ref otherCs, ref mainEnd, ref otherEnd, true);
                vZAxis = mainCs.ZAxis;
                vZAxis.Multiply(-1);
                bool bParal = ((IVector3d)vVertical).IsParallelWith(vZAxis);
                if (!bParal)
                {
                    vXAxis = ((IVector3d)vVertical).CrossProduct(vZAxis);
                }
                vXAxis.Multiply(-1);
            }

            // Y completes the frame as Z × X.
            IVector3d vYAxis = vZAxis.CrossProduct(vXAxis);
            angleCS.Origin = mainCs.Origin;
            angleCS.XAxis = vXAxis;
            angleCS.YAxis = vYAxis;
            angleCS.ZAxis = vZAxis;

            // The beams are passed in swapped roles, so the test compares the main beam's axis
            // with the secondary's Y and Z axes; when true, the frame turns a quarter turn about
            // Z, exchanging the top and side directions up to sign.
            isMainBeamRotated(secBeam, mainBeam, out bool bRotated, true);
            if (bRotated)
            {
                angleCS.RotateCSAroundZ(-PI / 2);
            }
            // Outputs: the frame's X is the top direction, Z the normal and Y the side direction.
            vAngleTopDir.setFrom(angleCS.XAxis);
            vAngleNorm.setFrom(angleCS.ZAxis);
            vAngleSideDir.setFrom(angleCS.YAxis);
        }

        public static void computeTheEfforts(IJointLoadingCases spJointLoadingCases, bool bUseDetailedTorsors, ref double dfEffM, ref double dfEffN, ref double dfEffT, int nBeamIndex)
        {
            string sMaxLoadingName = "SimpleMaxTorsor";
            try
            {
                // First pass: the summary case named "SimpleMaxTorsor", or "SimpleMaxTorsor2" for
                // beam index 2, supplies M, N and T from efforts 0, 1 and 2 when it has exactly
                // three efforts; cases with any other count are ignored.
                if (spJointLoadingCases != null && (int)spJointLoadingCases.Count > 0)
                {
                    for (int caseIx = 0; caseIx < (int)spJointLoadingCases.Count; caseIx++)
                    {
                        IJointLoadingCase jointLoadingCase = ((IJointLoadingCase)spJointLoadingCases[caseIx]);
                        IJointEfforts jointEfforts = jointLoadingCase.JointEfforts;
                        string strCaseName = jointLoadingCase.Name;
                        // The name switch sits inside the loop but depends only on nBeamIndex, so
                        // every case is compared with the same name.
                        if (nBeamIndex == 2)
                            sMaxLoadingName = "SimpleMaxTorsor2";
                        if (jointEfforts != null && strCaseName == sMaxLoadingName && (int)jointEfforts.Count == 3)
                        {
                            dfEffM = (double)((IJointEffort)(jointEfforts[0])).value;
                            dfEffN = (double)((IJointEffort)(jointEfforts[1])).value;
                            dfEffT = (double)((IJointEffort)(jointEfforts[2])).value;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            // Each pass has its own try, so a failure in the first pass still lets the detailed
            // pass run.
            try
            {
                // Detailed pass: every other case whose name carries nBeamIndex at position 5
                // overwrites the values, so the last matching case wins over the summary case.
                // When nothing matches, the ref values keep what the caller passed.
                if (bUseDetailedTorsors && spJointLoadingCases != null && (int)spJointLoadingCases.Count > 0)
                {
                    string sFirstLoadingName = "SimpleMaxTorsor";
                    string sSecondLoadingName = "SimpleMaxTorsor2";
                    for (int caseIx = 0; caseIx < (int)spJointLoadingCases.Count; caseIx++)
                    {
                        IJointLoadingCase jointLoadingCase = ((IJointLoadingCase)spJointLoadingCases[caseIx]);
                        IJointEfforts jointEfforts = jointLoadingCase.JointEfforts;
                        string strCaseName = jointLoadingCase.Name;
                        int sIndex = getSecBeamIndex(strCaseName);
                        if (jointEfforts != null && sIndex == nBeamIndex && strCaseName != sFirstLoadingName && strCaseName != sSecondLoadingName && (int)jointEfforts.Count == 3)
                        {
                            dfEffM = (double)((IJointEffort)(jointEfforts[0])).value;
                            dfEffN = (double)((IJointEffort)(jointEfforts[1])).value;
                            dfEffT = (double)((IJointEffort)(jointEfforts[2])).value;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        public static void computeTheEfforts(StressModuleJoint pCurJoint, IJointLoadingCases spJointLoadingCases, bool bUseDetailedTorsors, out double[] dfEffM, out double[] dfEffN, out double[] dfEffT, out String[] sCaseName, int nBeamIndex)
        {
            string sloadingCase = "";
            string sLoadingName = "";
            long lNbEffortCases = 0;
            // The four lists grow together so index k refers to the same case in each; the output
            // arrays are sized from alEffM.Count.
            ArrayList alEffM = new ArrayList();
            ArrayList alEffN = new ArrayList();
            ArrayList alEffT = new ArrayList();
            ArrayList alName = new ArrayList();

            // Detailed Torsors
            try
            {
                if (bUseDetailedTorsors)
                {
                    // Detailed mode first asks for node effort sets of the input object at
                    // position nBeamIndex; when at least one exists, every set at that id is
                    // appended, with Fx as N, Fz as T and My as M.
                    lNbEffortCases = ((IStressModuleJoint)pCurJoint).GetNodeInputObjectIds((IAstObject)((IAstObjectsArr)((IStressModuleJoint)pCurJoint).InputObjects)[nBeamIndex], ref sloadingCase, ref sLoadingName);
                    if (lNbEffortCases >= 1)
                    {
                        int nbCases = ((IStressModuleJoint)pCurJoint).GetNodeEffortSetsLengthAtId(sloadingCase);
                        for (int i = 0; i < nbCases; i++)
                        {
                            EffortSet set = ((IStressModuleJoint)pCurJoint).GetNodeEffortSetAtId(sloadingCase, i);
                            alName.Add(set.LoadingCase);
                            alEffN.Add(set.Fx);
                            alEffT.Add(set.Fz);
                            alEffM.Add(set.My);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // Non-Detailed Torsor
            try
            {
                // Summary mode looks for one named case per beam: "Beam n #@#@#-" for joints whose
                // lowered name starts with "triplegusset", "SimpleMaxTorsor2" for beam 2 unless
                // the name starts with "bracing", and "SimpleMaxTorsor" otherwise.
                if (spJointLoadingCases != null && !bUseDetailedTorsors && (int)spJointLoadingCases.Count > 0)
                {
                    for (int caseIx = 0; caseIx < (int)spJointLoadingCases.Count; caseIx++)
                    {
                        IJointLoadingCase jointLoadingCase = ((IJointLoadingCase)spJointLoadingCases[caseIx]);
                        IJointEfforts jointEfforts = jointLoadingCase.JointEfforts;
                        string strCaseName = jointLoadingCase.Name;
                        string sMaxLoadingName = "SimpleMaxTorsor";
                        if ((((IStressModuleJoint)pCurJoint).JointName as string).ToLower().StartsWith("triplegusset"))
                        {
                            sMaxLoadingName = "Beam " + nBeamIndex + " #@#@#-";
                        }
                        else if (nBeamIndex == 2)
                        {
                            if (!(((IStressModuleJoint)pCurJoint).JointName as string).ToLower().StartsWith("bracing"))
                                sMaxLoadingName = "SimpleMaxTorsor2";
                        }
                        if (jointEfforts != null && strCaseName == sMaxLoadingName && (int)jointEfforts.Count == 3)
                        {
                            alName.Add(jointLoadingCase.Name);
                            alEffM.Add((double)((IJointEffort)(jointEfforts[0])).value);
                            alEffN.Add((double)((IJointEffort)(jointEfforts[1])).value);
                            alEffT.Add((double)((IJointEffort)(jointEfforts[2])).value);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            try
            {
                // Detailed mode also appends this beam's joint loading cases, excluding the
                // summary cases. For "bracing" joints every case counts as beam 2; for
                // "triplegusset" joints the per-beam "Beam n #@#@#-" name replaces the first
                // excluded name.
                if (bUseDetailedTorsors && spJointLoadingCases != null && (int)spJointLoadingCases.Count > 0)
                {
                    string sFirstLoadingName = "SimpleMaxTorsor";
                    string sSecondLoadingName = "SimpleMaxTorsor2";

                    for (int caseIx = 0; caseIx < (int)spJointLoadingCases.Count; caseIx++)
                    {
                        IJointLoadingCase jointLoadingCase = ((IJointLoadingCase)spJointLoadingCases[caseIx]);
                        IJointEfforts jointEfforts = jointLoadingCase.JointEfforts;
                        string strCaseName = jointLoadingCase.Name;
                        int sIndex = getSecBeamIndex(strCaseName);
                        if ((((IStressModuleJoint)pCurJoint).JointName as string).ToLower().StartsWith("bracing"))
                        {
                            sIndex = 2;
                        }
                        else if ((((IStressModuleJoint)pCurJoint).JointName as string).ToLower().StartsWith("triplegusset"))
                        {
                            sFirstLoadingName = "Beam " + nBeamIndex + " #@#@#-";
                        }

                        if (jointEfforts != null && sIndex == nBeamIndex && strCaseName != sFirstLoadingName && strCaseName != sSecondLoadingName && (int)jointEfforts.Count == 3)
                        {
                            // Only the text after the last '#' or '@' is kept as the case name:
                            // "Beam 1 #@#@#-ULS" splits into six pieces and gives "-ULS".
                            string[] loadingcase = jointLoadingCase.Name.Split('#', '@');
                            alName.Add(loadingcase[loadingcase.Length - 1]);
                            alEffM.Add((double)((IJointEffort)(jointEfforts[0])).value);
                            alEffN.Add((double)((IJointEffort)(jointEfforts[1])).value);
                            alEffT.Add((double)((IJointEffort)(jointEfforts[2])).value);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // Values were boxed into the lists and are converted back with ToString and
            // double.Parse, both using the current culture. A failure part-way leaves the
            // remaining entries at 0 or null.
            dfEffM = new double[alEffM.Count];
            dfEffN = new double[alEffM.Count];
            dfEffT = new double[alEffM.Count];
            sCaseName = new string[alEffM.Count];
            try
            {
                for (int k = 0; k < alEffM.Count; k++)
                {
                    sCaseName[k] = alName[k].ToString();
                    dfEffM[k] = double.Parse(alEffM[k].ToString());
                    dfEffN[k] = double.Parse(alEffN[k].ToString());
                    dfEffT[k] = double.Parse(alEffT[k].ToString());
                }
            }
            catch (Exception)
            {
            }
        }

        public static void getBoltNominalUltimateTensileStrength(string sBoltType, string sBoltGrade, out double boltNominalUltimateTensileStrength)
        {
            boltNominalUltimateTensileStrength = 0;
            string tableEC3_BoltsUltimateStrength = "EC3_BoltsUltimateStrength";
            // First lookup matches both the bolt standard and the strength class, with the '?'
            // markers bound in the order the parameters are added; the stored value is multiplied
            // by 0.001.
            string cmdText = "SELECT " + tableEC3_BoltsUltimateStrength + ".NominalUltimateTensileStrength FROM " + tableEC3_BoltsUltimateStrength
                                + " WHERE " + tableEC3_BoltsUltimateStrength + ".Standard = ? AND "
                                + tableEC3_BoltsUltimateStrength + ".BoltClassStrength = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sBoltType);
                    command.Parameters.AddWithValue("@BoltClassStrength", sBoltGrade);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        boltNominalUltimateTensileStrength = dataReader.GetDouble(0) * 0.001;
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            // If nothing matched (value still 0 within Epsilon), the class alone is tried,
            // ignoring the standard; again the last row read wins.
            if (Utils.Equals(boltNominalUltimateTensileStrength, 0.0))
            {
                cmdText = "SELECT " + tableEC3_BoltsUltimateStrength + ".NominalUltimateTensileStrength FROM " + tableEC3_BoltsUltimateStrength
                              + " WHERE " + tableEC3_BoltsUltimateStrength + ".BoltClassStrength = ?";
                using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
                {
                    try
                    {
                        OdbcCommand command = new OdbcCommand(cmdText, connection);
                        command.Parameters.AddWithValue("@BoltClassStrength", sBoltGrade);
                        connection.Open();
                        OdbcDataReader dataReader = command.ExecuteReader();
                        while (dataReader.Read())
                        {
                            boltNominalUltimateTensileStrength = dataReader.GetDouble(0) * 0.001;
                        }
                        dataReader.Close();
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        public static void getBoltTensileStressArea(string sBoltType, double dBoltDiameter, out double boltTensileStressArea)
        {
            boltTensileStressArea = 0;
            string tableEC3_BoltsTensileStressArea = "EC3_BoltsTensileStressArea";
            // Same two-step pattern as getBoltNominalUltimateTensileStrength: standard and
            // diameter first, then diameter alone when the first query gave 0; the area is used as
            // stored, without scaling.
            string cmdText = "SELECT " + tableEC3_BoltsTensileStressArea + ".BoltTensileStressArea FROM " + tableEC3_BoltsTensileStressArea
                                + " WHERE " + tableEC3_BoltsTensileStressArea + ".Standard = ? AND "
                                + tableEC3_BoltsTensileStressArea + ".BoltDiameter = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sBoltType);
                    command.Parameters.AddWithValue("@BoltDiameter", dBoltDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        boltTensileStressArea = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            if (Utils.Equals(boltTensileStressArea, 0.0))
            {
                cmdText = "SELECT " + tableEC3_BoltsTensileStressArea + ".BoltTensileStressArea FROM " + tableEC3_BoltsTensileStressArea
                          + " WHERE " + tableEC3_BoltsTensileStressArea + ".BoltDiameter = ?";

                using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
                {
                    try
                    {
                        OdbcCommand command = new OdbcCommand(cmdText, connection);
                        command.Parameters.AddWithValue("@BoltDiameter", dBoltDiameter);
                        connection.Open();
                        OdbcDataReader dataReader = command.ExecuteReader();
                        while (dataReader.Read())
                        {
                            boltTensileStressArea = dataReader.GetDouble(0);
                        }
                        dataReader.Close();
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        public static void getPartialSafetyFactors(string sName, out double gamma)
        {
            // gamma starts at 1.25 and is replaced only when a row matches sName; a failed query
            // also leaves 1.25.
            gamma = 1.25;
            string strTable = "EC3_PartialSafetyFactors";
            string cmdText = "SELECT " + strTable + ".Value FROM " + strTable
                            + " WHERE " + strTable + ".SafteyFactor = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@SafteyFactor", sName);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        gamma = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static void getImperfectionFactorAlpha(string sFactorName, out double dFactorValue)
        {
            // dFactorValue starts at 0.49 and stays there when the buckling curve name has no row
            // or the query fails.
            dFactorValue = 0.49;
            string strTable = "EC3_ImperfectionFactorsBucklingCurves";
            string cmdText = "SELECT " + strTable + ".ImperfectionFactorAlpha FROM " + strTable
                            + " WHERE " + strTable + ".BucklingCurve = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@BucklingCurve", sFactorName);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        dFactorValue = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static double getMomentOfInertia(IProfType beamProfType)
        {
            double result = 0;

            string sectClass = null, sectInternal = null, typeName = null;
            beamProfType.getSectionClass(ref sectClass, ref sectInternal, ref typeName);
            string sectionName = beamProfType.getSectionName();
            string table = "";
            // Two-step lookup: ProfileMasterTable maps the profile's type name, the third output
            // of getSectionClass, to the name of the table holding its sections.
            string cmdText = "SELECT " + "ProfileMasterTable" + ".TableName FROM " + "ProfileMasterTable" + " WHERE " + "ProfileMasterTable" + ".TypeNameText = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EUSection))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@TypeNameText", typeName);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        table = dataReader.GetString(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }

            // Table names cannot be bound as '?' parameters, so the name is placed in the SQL
            // text, and the column is bracketed because its name holds spaces and '='. If the
            // first lookup found nothing, the query fails, the error is swallowed and 0 is
            // returned.
            cmdText = "SELECT " + table + ".[Iy = y - Moment of inertia] FROM " + table + " WHERE " + table + ".SectionName = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EUSection))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@SectionName", sectionName);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        result = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }

            return result;
        }

        public static void getOversizedHoleDiameter(double dBoltDiameter, out double dOversizedHoleDiameter)
        {
            // dOversizedHoleDiameter starts at 12 and stays there when no row matches
            // dBoltDiameter or the query fails.
            dOversizedHoleDiameter = 12;

            string strTable = "EC3_OversizedHoles";
            string cmdText = "SELECT " + strTable + ".OversizedHoleDiameter FROM " + strTable
                            + " WHERE " + strTable + ".BoltDiameter = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@BoltDiameter", dBoltDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        dOversizedHoleDiameter = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static void getFilletWeldCorrelationFactorBeta(string sMaterial, out double dBeta)
        {
            // dBeta stays 0 when the material has no row or the query fails, so callers get 0
            // rather than an error.
            dBeta = 0;

            string strTable = "EC3_FilletWeldCorrelationFactorBeta";
            string cmdText = "SELECT " + strTable + ".Beta FROM " + strTable
                            + " WHERE " + strTable + ".Material = ?";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Material", sMaterial);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        dBeta = dataReader.GetDouble(0);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static double getBoltHeadWidth(string sStandard, string sMaterial, double dDiameter)
        {
            double result = 0;

            // Only the first matching row is read because of the break; 0 is returned when none
            // matches.
            string strTable = "SetBolts";
            string cmdText = "SELECT " + strTable + ".AussendurchmesserKopf FROM " + strTable
                            + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                            + " AND " + strTable + ".Diameter = ? ";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sStandard);
                    command.Parameters.AddWithValue("@Material", sMaterial);
                    command.Parameters.AddWithValue("@Diameter", dDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        result = dataReader.GetDouble(0);
                        break;
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static double getNutHeadWidth(string sStandard, string sMaterial, double dDiameter)
        {
            double result = 0;

            string strTable = "SetOfBolts";
            // Each bolt set row lists up to four components, each with a standard, diameter,
            // material and position; the sixteen columns are read as four groups in that order.
            string cmdText = "SELECT " + strTable + ".DIN1, " + strTable + ".[Diameter1 (mm)], " + strTable + ".Material1, " + strTable + ".Position1" + ", "
                            + strTable + ".DIN2, " + strTable + ".[Diameter2 (mm)], " + strTable + ".Material2, " + strTable + ".Position2" + ", "
                            + strTable + ".DIN3, " + strTable + ".[Diameter3 (mm)], " + strTable + ".Material3, " + strTable + ".Position3" + ", "
                            + strTable + ".DIN4, " + strTable + ".[Diameter4 (mm)], " + strTable + ".Material4, " + strTable + ".Position4"  + " FROM " + strTable
                            + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                            + " AND " + strTable + ".Diameter = ? ";
            
            int[] pos = new int[4];
            double[] dia = new double[4];
            string[] STD = new string[4];
            string[] mat = new string[4];
            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sStandard);
                    command.Parameters.AddWithValue("@Material", sMaterial);
                    command.Parameters.AddWithValue("@Diameter", dDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    // A NULL column makes GetString, GetDouble or GetInt32 throw, which ends the
                    // read with later slots unset; with several rows, the last row read fills the
                    // arrays.
                    while (dataReader.Read())
                    {
                        STD[0] = dataReader.GetString(0);
                        dia[0] = dataReader.GetDouble(1);
                        mat[0] = dataReader.GetString(2);
                        pos[0] = dataReader.GetInt32(3);
                        STD[1] = dataReader.GetString(4);
                        dia[1] = dataReader.GetDouble(5);
                        mat[1] = dataReader.GetString(6);
                        pos[1] = dataReader.GetInt32(7);
                        STD[2] = dataReader.GetString(8);
                        dia[2] = dataReader.GetDouble(9);
                        mat[2] = dataReader.GetString(10);
                        pos[2] = dataReader.GetInt32(11);
                        STD[3] = dataReader.GetString(12);
                        dia[3] = dataReader.GetDouble(13);
                        mat[3] = dataReader.GetString(14);
                        pos[3] = dataReader.GetInt32(15);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            // Slot 0 is the starting choice, kept when no slot passes the test below.
            string sNutMat = mat[0];
            string sNutSTD = STD[0];
            double dNDia = dia[0];

            // The nut is the complete slot with the smallest non-zero position below 100:
            // positions {3, 0, 1, 2} select slot 2.
            int mini = 100;
            for (int j = 0; j < 4; j++)
            {
                if (pos[j] != 0 && pos[j] < mini && STD[j] != null && mat[j] != null && dia[j] != 0)
                {
                    sNutSTD = STD[j];
                    sNutMat = mat[j];
                    dNDia = dia[j];
                    mini = pos[j];

                }
            }
            strTable = "SetNutsBolts";
            // Its outer width comes from SetNutsBolts for that component's standard, material and
            // diameter, first row only; 0 when none matches.
            cmdText = "SELECT " + strTable + ".Aussendurchmesser FROM " + strTable
                            + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                            + " AND " + strTable + ".Diameter = ? ";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sNutSTD);
                    command.Parameters.AddWithValue("@Material", sNutMat);
                    command.Parameters.AddWithValue("@Diameter", dNDia);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        result = dataReader.GetDouble(0);
                        break;
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return result;
        }

        public static void getBoltThicknesses(string sStandard, string sMaterial, double dDiameter, out double dWaserThicknes, out double dNutThickness, out double dBoltHeadThickness)
        {
            dWaserThicknes = 0;
            dNutThickness = 0;
            dBoltHeadThickness = 0;

            string strTable = "SetOfBolts";
            string cmdText = "SELECT " + strTable + ".DIN1, " + strTable + ".[Diameter1 (mm)], " + strTable + ".Material1, " + strTable + ".Position1" + ", "
                            + strTable + ".DIN2, " + strTable + ".[Diameter2 (mm)], " + strTable + ".Material2, " + strTable + ".Position2" + ", "
                            + strTable + ".DIN3, " + strTable + ".[Diameter3 (mm)], " + strTable + ".Material3, " + strTable + ".Position3" + ", "
                            + strTable + ".DIN4, " + strTable + ".[Diameter4 (mm)], " + strTable + ".Material4, " + strTable + ".Position4" + " FROM " + strTable
                            + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                            + " AND " + strTable + ".Diameter = ? ";

            int[] pos = new int[4];
            double[] dia = new double[4];
            string[] STD = new string[4];
            string[] mat = new string[4];

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sStandard);
                    command.Parameters.AddWithValue("@Material", sMaterial);
                    command.Parameters.AddWithValue("@Diameter", dDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        STD[0] = dataReader.GetString(0);
                        dia[0] = dataReader.GetDouble(1);
                        mat[0] = dataReader.GetString(2);
                        pos[0] = dataReader.GetInt32(3);
                        STD[1] = dataReader.GetString(4);
                        dia[1] = dataReader.GetDouble(5);
                        mat[1] = dataReader.GetString(6);
                        pos[1] = dataReader.GetInt32(7);
                        STD[2] = dataReader.GetString(8);
                        dia[2] = dataReader.GetDouble(9);
                        mat[2] = dataReader.GetString(10);
                        pos[2] = dataReader.GetInt32(11);
                        STD[3] = dataReader.GetString(12);
                        dia[3] = dataReader.GetDouble(13);
                        mat[3] = dataReader.GetString(14);
                        pos[3] = dataReader.GetInt32(15);
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            
            // The same component rows and smallest-position rule as getNutHeadWidth pick the nut
            // slot; nut stays 0 when no slot qualifies.
            int mini = 100;
            int nut = 0;
            for (int j = 0; j < 4; j++)
            {
                if (pos[j] != 0 && pos[j] < mini && STD[j] != null && mat[j] != null && dia[j] != 0)
                {
                    nut = j;
                    mini = pos[j];
                }
            }

            // Each complete slot is looked up by its own standard, material and diameter: the nut
            // slot sets dNutThickness and every other complete slot adds its height to
            // dWaserThicknes. Example: complete slots at positions 1 and 2 give the nut from
            // position 1 and one washer height.
            for (int j = 0; j < 4; j++)
            {
                if (pos[j] != 0 && STD[j] != null && mat[j] != null && dia[j] != 0)
                {
                    strTable = "SetNutsBolts";
                    cmdText = "SELECT " + strTable + ".Hoehe FROM " + strTable
                                    + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                                    + " AND " + strTable + ".Diameter = ? ";

                    using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
                    {
                        try
                        {
                            OdbcCommand command = new OdbcCommand(cmdText, connection);
                            command.Parameters.AddWithValue("@Standard", STD[j]);
                            command.Parameters.AddWithValue("@Material", mat[j]);
                            command.Parameters.AddWithValue("@Diameter", dia[j]);
                            connection.Open();
                            OdbcDataReader dataReader = command.ExecuteReader();
                            while (dataReader.Read())
                            {
                                if (j == nut)
                                {
                                    dNutThickness = dataReader.GetDouble(0);
                                }
                                else
                                {
                                    dWaserThicknes += dataReader.GetDouble(0);
                                }
                                break;
                            }
                            dataReader.Close();
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }

            // The bolt head height is read for the requested bolt itself, first matching row only.
            strTable = "SetBolts";
            cmdText = "SELECT " + strTable + ".HoeheKopf FROM " + strTable
                            + " WHERE " + strTable + ".Standard = ?" + " AND " + strTable + ".Material = ?"
                            + " AND " + strTable + ".Diameter = ? ";

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_EC3StdConnAccess))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    command.Parameters.AddWithValue("@Standard", sStandard);
                    command.Parameters.AddWithValue("@Material", sMaterial);
                    command.Parameters.AddWithValue("@Diameter", dDiameter);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();
                    while (dataReader.Read())
                    {
                        dBoltHeadThickness = dataReader.GetDouble(0);
                        break;
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static void getCoordSystemForTopOfSecondary(IBeam mainBeam, IBeam secBeam, out CS3d cs)
        {
            cs = new DSCGEOMCOMLib.CS3d();
            Vector3d vecYAxisCS = new DSCGEOMCOMLib.Vector3d();
            Vector3d vecZAxisCS = new DSCGEOMCOMLib.Vector3d();
            Vector3d vecInvYAxisCS = new DSCGEOMCOMLib.Vector3d();
            Vector3d vecX = new DSCGEOMCOMLib.Vector3d();
            Vector3d vecY = new DSCGEOMCOMLib.Vector3d();
            Vector3d vecZ = new DSCGEOMCOMLib.Vector3d();
            vecX.Create(1, 0, 0);
            vecY.Create(0, 1, 0);
            vecZ.Create(0, 0, 1);

            ICS3d mainCutCS = null, otherCutCS = null;
            eBeamEnd eCut = default(eBeamEnd), eOtherCut = default(eBeamEnd);
            secBeam.getCutOuterCS(true, mainBeam, ref mainCutCS, ref otherCutCS, ref eCut, ref eOtherCut, true);
            // The secondary's physical frame at the connected end supplies the origin and the axes
            // that are reoriented below.
            ICS3d secCS = secBeam.get_PhysicalCSAt(eCut);
            IVector3d vecAxis = secCS.ZAxis;

            double dfXComp = vecAxis.x;
            double dfYComp = vecAxis.y;
            double dfZComp = vecAxis.z;
            double dfRefValue = 0.0;
            bool isPerpX = vecX.IsPerpendicularTo((Vector3d)vecAxis);
            bool isPerpY = vecY.IsPerpendicularTo((Vector3d)vecAxis);
            bool isPerpZ = vecZ.IsPerpendicularTo((Vector3d)vecAxis);

            // The sign reference is the first global axis, in the order Z, Y, X, that the
            // secondary Z axis is not perpendicular to; a negative component there flips the axis,
            // so (0, 0, -1) becomes (0, 0, 1) and (0, -1, 0) becomes (0, 1, 0).
            if (isPerpZ == false)
                dfRefValue = dfZComp;
            else if (isPerpY == false)
                dfRefValue = dfYComp;
            else
                dfRefValue = dfXComp;

            if (dfRefValue < -1e-8) // epsilon
                vecAxis.Multiply(-1);

            vecAxis.Normalize();
            vecZAxisCS.setFrom((Vector3d)vecAxis);

            // The result's X axis is the secondary's X axis, reversed when the connected end is
            // the end; the result's Y is then Z × X.
            IVector3d vecSecXAxis = secCS.XAxis;
            if (eCut == eBeamEnd.eBeamEnd_End)
                vecSecXAxis.Multiply(-1);
            vecSecXAxis.Normalize();
            vecYAxisCS.setFrom((Vector3d)vecSecXAxis);

            vecInvYAxisCS = vecZAxisCS.CrossProduct(vecYAxisCS);
            vecInvYAxisCS.Normalize();
            // setFrom copies the secondary frame, including its origin, before the three axes are
            // overwritten.
            cs.setFrom((CS3d)secCS);
            cs.XAxis = vecYAxisCS;
            cs.YAxis = vecInvYAxisCS;
            cs.ZAxis = vecZAxisCS;
        }

        public static double getAlpha(double dLambda1, double dLambda2)
        {
            double alpha = 8.0;

            string tableEC3_AlphaCoeffParamForEffLength = "EC3_AlphaCoeffParamForEffLength";
            // Every row is read: for each, c + a·λ2 / (1 + (b·λ2)^k)^(1/k) is computed, and the
            // alpha of the row whose value lies closest to dLambda1 is kept.
            string cmdText = "SELECT " + tableEC3_AlphaCoeffParamForEffLength + ".Alpha, " + tableEC3_AlphaCoeffParamForEffLength + ".K, " + tableEC3_AlphaCoeffParamForEffLength + ".A, " + tableEC3_AlphaCoeffParamForEffLength + ".B, " + tableEC3_AlphaCoeffParamForEffLength + ".C FROM " + tableEC3_AlphaCoeffParamForEffLength + "";

            double dist = double.MaxValue;

            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(eDSN.eDSN_SteelUnits))) // for the connection data base
            {
                try
                {
                    OdbcCommand command = new OdbcCommand(cmdText, connection);
                    connection.Open();
                    OdbcDataReader dataReader = command.ExecuteReader();

                    while (dataReader.Read())
                    {
                        double alphaTmp, cTmp, aTmp, bTmp, kTmp;
                        double distTmp;
                        alphaTmp = dataReader.GetDouble(0);
                        kTmp = dataReader.GetDouble(1);
                        aTmp = dataReader.GetDouble(2);
                        bTmp = dataReader.GetDouble(3);
                        cTmp = dataReader.GetDouble(4);
                        // Example: a = 1, b = 1, k = 1, c = 0 and λ2 = 1 give 1 / 2 = 0.5, so that
                        // row wins for λ1 near 0.5. The strict < keeps the earlier row on ties;
                        // with no rows or an error, 8.0 is returned.
                        distTmp = cTmp + aTmp * dLambda2 / Math.Pow((1 + Math.Pow(bTmp * dLambda2, kTmp)), 1 / kTmp);
                        if (Math.Abs(dLambda1 - (distTmp)) < dist)
                        {
                            dist = Math.Abs(dLambda1 - distTmp);
                            alpha = alphaTmp;
                        }
                    }
                    dataReader.Close();
                }
                catch (Exception)
                {
                }
            }
            return alpha;
        }

        public static string doubleToString(double d)
        {
            // Formats with the current culture and then turns any comma into a dot, so 1.5 is
            // written "1.5" even in cultures that use a decimal comma.
            return d.ToString().Replace(",", ".");
        }
        
        /// <summary>
        /// Stores the report's error count and its max and min ratios as percentages (a ratio of
        /// 0.85 is stored as 85) under fixed keys for this module; exceptions from these calls
        /// reach the caller.
        /// </summary>
        public static void SetParametersConnectionCapacity(StressModuleJoint pCurJoint, INodeStressAppModule NSAModule, JointDesignReport Report)
        {
            ((IStressModuleJoint)pCurJoint).SetJointNSAModuleSpecificData(NSAModule, Report.ConnectionCapacity.NumberOfErrors, "ConnectionCapacityErrorsNumber");
            ((IStressModuleJoint)pCurJoint).SetJointNSAModuleSpecificData(NSAModule, Report.ConnectionCapacity.RatioMax * 100, "ConnectionCapacityMaxRatio");
            ((IStressModuleJoint)pCurJoint).SetJointNSAModuleSpecificData(NSAModule, Report.ConnectionCapacity.RatioMin * 100, "ConnectionCapacityMinRatio");
        }

        public static void projectAlongBeam(IBeam spBeam, IPlane spPlane, IPoint3d spReference, ref IPoint3d spToProject)
        {
            IVector3d vNorm = spPlane.Normal;
            vNorm.Normalize();
            bool bIsBentBeam = false;
            // Bent beams project along their arc and straight beams along their axis; in either
            // case spToProject is left unchanged when no projection is made.
            bIsBentBeam = spBeam.IsKindOf(eClassType.eClassType_BentBeam);
            if (bIsBentBeam)
            {
                IArc3d spArc3d = ((IBentBeam)spBeam).get_SystemlineArc3d(true);
                IVector3d spArcNormal = spArc3d.Normal;
                spArcNormal.Normalize();
                bool bParal = false;
                // When the arc normal is parallel to the plane normal, spToProject is returned
                // unchanged.
                bParal = spArcNormal.IsParallelWith(vNorm);
                if (bParal)
                {
                    return;
                }
                IPlane spPlaneTmp = (IPlane)new DSCGEOMCOMLib.plane();
                // A circle is built in the plane through spToProject normal to the arc's axis,
                // centred on the arc centre dropped onto that plane, with radius equal to the
                // point's distance from that centre, so it passes through spToProject and follows
                // the beam's curvature.
                spPlaneTmp.CreateFromPointAndNormal(spToProject, spArcNormal);
                IPoint3d spPointProject = spArc3d.Center;
                spPointProject.orthoProject(spPlaneTmp);
                double radiusTmp = 10.0;
                radiusTmp = spToProject.DistanceTo(spPointProject);
                IArc3d spArcTmp = (IArc3d)new DSCGEOMCOMLib.Arc3d();
                spArcTmp.CreateFromPointAndNormal(spPointProject, spArcNormal, radiusTmp);
                
                IPoint3d intPt = (IPoint3d)new DSCGEOMCOMLib.Point3d();
                IPoint3d intPt2 = (IPoint3d)new DSCGEOMCOMLib.Point3d();
                bool bRes = false;
                int number = 0;
                // With two intersections the one nearer spReference is chosen, with one that one
                // is used, and when the call reports none the point is not moved.
                bRes = spPlane.intersectWithArc(spArcTmp, ref number, ref intPt, ref intPt2);

                if (bRes)
                {
                    if (number > 1)
                    {
                        double d1 = 0.0;
                        double d2 = 0.0;
                        d1 = intPt.DistanceTo(spReference);
                        d2 = intPt2.DistanceTo(spReference);
                        if (d1 < d2)
                        {
                            spToProject.setFrom(intPt);
                        }
                        else
                        {
                            spToProject.setFrom(intPt2);
                        }
                    }
                    else
                    {
                        spToProject.setFrom(intPt);
                    }
                }
            }
            else
            {
                // Straight beams use the mid frame's X axis as the projection direction; if it is
                // perpendicular to the plane normal the beam runs parallel to the plane, and the
                // point is left unchanged.
                ICS3d spBeamCS = spBeam.PhysicalCSMid;
                IVector3d vBeamnormal = spBeamCS.XAxis;
                vBeamnormal.Normalize();
                bool bPerp = false;
                bPerp = vBeamnormal.IsPerpendicularTo(vNorm);
                if (bPerp)
                {
                    return;
                }
                spToProject.Project(spPlane, vBeamnormal);
            }
        }

        public static void getBeamCSAtPoint(IBeam spBeam, IPoint3d spPoint, ref ICS3d spCS)
        {
            ICS3d beamCS = spBeam.getSysCSAt(eBeamEnd.eBeamEnd_Start);

            IMatrix3d spTransfo;
            // The frame is taken at the system-line point closest to spPoint, and its origin is
            // then shifted from the system line to the physical position.
            IPoint3d spPointTmp = spBeam.getClosestPointToSystemline(spPoint);
            spCS = spBeam.getCSAtPoint(spPointTmp);
            // The matrix from SetToAlignCS, from the start system frame to spCS, is applied to the
            // beam's system-to-physical offset, so that offset is expressed in the local frame
            // before it is added to the origin.
            spTransfo = beamCS.SetToAlignCS(spCS);
            spPointTmp = spCS.Origin;
            IVector3d spVectorTmp = spBeam.GetCurrentSys2Phys3dOffset();
            spVectorTmp.TransformBy(spTransfo);
            spPointTmp.Add(spVectorTmp);
            spCS.Origin = spPointTmp;
        }
    }
}
