/*
 * Calls the modules' check classes directly, without a joint in the host. Internal classes are
 * built and called by name through reflection in New and Call, while the public BoltStrengthCheck
 * and RectangularBoltPattern are used as they stand. Each check writes into a report from
 * Report(), opened with a chapter. Tests compare the returned CheckState against cases picked on
 * either side of a limit, several of them worked out in comments.
 */
using System;
using System.Reflection;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>The AISC rules the modules rest on: eccentric bolt groups, weld sizes and strength,
    /// LRFD against ASD, coped beam webs.</summary>
    public class RuleTests
    {
        static readonly Assembly s_module = typeof(ClipAngleDesign).Assembly;

        // The check classes are internal to the module: reached by reflection.
        static object New(string type, params object[] args)
        {
            // NonPublic lets CreateInstance reach internal constructors, and it matches the
            // arguments by their runtime types.
            return Activator.CreateInstance(s_module.GetType("CyvaBex." + type), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, args, null);
        }

        static object Call(object target, string method, params object[] args)
        {
            // GetMethod(string) searches only public methods by name. An overloaded name would
            // throw AmbiguousMatchException.
            return target.GetType().GetMethod(method).Invoke(target, args);
        }

        static JointDesignReport Report()
        {
            // The installation is registered before any joint object is created here, as
            // JointModel's constructor also does.
            DotNetRoots.AstRegistry.registerInstallation();
            JointDesignReport report = new JointDesignReport(new UnitsManager(new StressModuleJointClass().Units));
            // The report is given a chapter named "Rules" through its non-public AddChapter
            // method.
            typeof(JointDesignReport).GetMethod("AddChapter", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(report, new object[] { "Rules" });
            return report;
        }

        /// <summary>
        /// Each call builds a new check for a ShearPlate joint, so tests share no state apart from
        /// the report.
        /// </summary>
        static object Weld(JointDesignReport report, NAStandard standard, DesignSystem system, double length, double size, double[] thicknesses)
        {
            // FEXX70 in kN/mm2, one seam, the Fu of A36 in kN/mm2
            return New("WeldStrengthCheck", NAJoints.ShearPlate, new UnitsManager(new StressModuleJointClass().Units), report, standard, system,
                length, size, 0.482633, 1, thicknesses, new[] { 0.4, 0.4 }, false);
        }

        [Fact]
        public void EccentricBoltCoefficientIsInterpolatedBetweenEccentricities()
        {
            object tools = New("DBEccentricallyLoadedBoltsTools");
            // The name is built from 1 column, 0 spacing and a 0° load angle.
            string table = (string)Call(tools, "getRelatedTableName", 1, 0.0, 0.0);
            Assert.Equal("AISC_CoeffEccBolts_1C_0S_0A", table);
            double c76 = (double)Call(tools, "getEccentricLoadCoeff", table, 3, 76.2, 76.2);
            double c101 = (double)Call(tools, "getEccentricLoadCoeff", table, 3, 76.2, 101.6);
            // 88.9 mm lies halfway between 76.2 and 101.6. A linear interpolation between the two
            // eccentricities therefore returns their mean, compared to 6 decimals.
            double mid = (double)Call(tools, "getEccentricLoadCoeff", table, 3, 76.2, 88.9);
            Assert.True(c76 > c101 && c101 > 0, c76 + " " + c101);
            Assert.Equal((c76 + c101) / 2, mid, 6);
            // Beyond the table the last eccentricity holds; more rows carry more.
            Assert.Equal((double)Call(tools, "getEccentricLoadCoeff", table, 3, 76.2, 914.4), (double)Call(tools, "getEccentricLoadCoeff", table, 3, 76.2, 2000.0), 6);
            Assert.True((double)Call(tools, "getEccentricLoadCoeff", table, 6, 76.2, 76.2) > c76);
        }

        [Fact]
        public void EccentricBoltTableFollowsColumnsSpacingAndLoadAngle()
        {
            // These four cases fix the table picks. An angle of -20° gives 30A and 45° gives 60A.
            // Two columns at 76.2 mm give 76S, and 100 mm moves up to the 140S table.
            object tools = New("DBEccentricallyLoadedBoltsTools");
            Assert.Equal("AISC_CoeffEccBolts_1C_0S_30A", Call(tools, "getRelatedTableName", 1, 0.0, -20.0));
            Assert.Equal("AISC_CoeffEccBolts_1C_0S_60A", Call(tools, "getRelatedTableName", 1, 0.0, 45.0));
            Assert.Equal("AISC_CoeffEccBolts_2C_76S_0A", Call(tools, "getRelatedTableName", 2, 76.2, 0.0));
            Assert.Equal("AISC_CoeffEccBolts_2C_140S_0A", Call(tools, "getRelatedTableName", 2, 100.0, 0.0));
        }

        [Fact]
        public void MinimumWeldSizeFollowsTheThinnerPart()
        {
            JointDesignReport report = Report();
            // With parts of 25 and 22 mm, 6 mm fails and 8 mm passes.
            Assert.Equal(CheckState.kNotOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 6, new[] { 25.0, 22.0 }), "CheckMinWeldSize"));
            Assert.Equal(CheckState.kOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 8, new[] { 25.0, 22.0 }), "CheckMinWeldSize"));
            // When the thinner part drops to 10 mm, 5 mm passes.
            Assert.Equal(CheckState.kOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 5, new[] { 25.0, 10.0 }), "CheckMinWeldSize"));
            // Imperial: a 1/2 in part needs 3/16 in.
            Assert.Equal(CheckState.kNotOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Imperial, 200, 4.5, new[] { 12.7, 25.0 }), "CheckMinWeldSize"));
        }

        [Fact]
        public void MaximumWeldSizeStaysBelowTheEdgeThickness()
        {
            JointDesignReport report = Report();
            // On a 10 mm edge, 8 mm passes and 9 mm fails.
            Assert.Equal(CheckState.kOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 8, new[] { 10.0, 20.0 }), "CheckMaxWeldSize"));
            Assert.Equal(CheckState.kNotOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 9, new[] { 10.0, 20.0 }), "CheckMaxWeldSize"));
        }

        [Fact]
        public void WeldStrengthUsesPhiUnderLrfdAndOmegaUnderAsd()
        {
            // Rn = 0.6 FEXX x 0.707 x 6 x 200 = 245.7 kN; LRFD 0.75 Rn = 184.3 kN, ASD Rn / 2 = 122.8 kN.
            JointDesignReport report = Report();
            // 150 kN lies between ASD's 122.8 kN and LRFD's 184.3 kN, so only LRFD passes.
            Assert.Equal(CheckState.kOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 6, new[] { 20.0, 20.0 }), "CheckWeldStrength", 150.0));
            Assert.Equal(CheckState.kNotOK, Call(Weld(report, NAStandard.ASD, DesignSystem.Metric, 200, 6, new[] { 20.0, 20.0 }), "CheckWeldStrength", 150.0));
            // 120 kN is below both limits, and 190 kN is above LRFD's.
            Assert.Equal(CheckState.kOK, Call(Weld(report, NAStandard.ASD, DesignSystem.Metric, 200, 6, new[] { 20.0, 20.0 }), "CheckWeldStrength", 120.0));
            Assert.Equal(CheckState.kNotOK, Call(Weld(report, NAStandard.LRFD, DesignSystem.Metric, 200, 6, new[] { 20.0, 20.0 }), "CheckWeldStrength", 190.0));
        }

        [Fact]
        public void LongerCopeLowersTheCopedWebStrength()
        {
            Func<double, CheckState> check = copeLength =>
            {
                // Only the cope length varies between calls. Snet is set to 80000 before each
                // check at 150 kN.
                object cope = New("CopedBeamWebStrengthCheck", new UnitsManager(new StressModuleJointClass().Units), Report(), NAStandard.LRFD, "A992",
                    12.7, copeLength, 0.0, 40.0, 0.0, 310.4, 5.84);
                cope.GetType().GetProperty("Snet").SetValue(cope, 80000.0);
                return (CheckState)Call(cope, "Check", 150.0);
            };
            // A 60 mm cope passes, while a 400 mm cope must not return kOK.
            Assert.Equal(CheckState.kOK, check(60.0));
            Assert.NotEqual(CheckState.kOK, check(400.0));
        }
    

        [Fact]
        public void WhitmoreSectionSpreadsTheWeldAtThirtyDegrees()
        {
            // Welded brace (no bolts): Lw = 2 x 200 x tan 30 + 100 = 330.9 mm of a 10 mm A36 gusset;
            // LRFD 0.75 Lw t Fy = 616 kN, ASD Lw t Fy / 2 = 411 kN.
            Func<NAStandard, double, CheckState> check = (standard, weldLength) =>
            {
                // The gusset is 10 mm of A36 and carries a 100 × 100 × 10 angle. Each call sets
                // WeldLength and then checks 500 kN.
                object gusset = New("GussetStrengthCheck", NAJoints.SingleGusset, new UnitsManager(new StressModuleJointClass().Units), Report(), standard,
                    DesignSystem.Metric, new RectangularBoltPattern(DesignSystem.Metric), New("ProfileData", 100.0, 100.0, 10.0, 10.0, 20.0, "L"),
                    New("Material", "A36"), 10.0);
                gusset.GetType().GetProperty("WeldLength").SetValue(gusset, weldLength);
                return (CheckState)Call(gusset, "Check", 500.0);
            };
            Assert.Equal(CheckState.kOK, check(NAStandard.LRFD, 200.0));
            Assert.NotEqual(CheckState.kOK, check(NAStandard.ASD, 200.0));
            // With 100 mm welds, Lw = 2 × 100 × tan 30 + 100 = 215.5 mm. Under LRFD that gives
            // 0.75 × 215.5 × 10 × 0.248 = 400.8 kN, below 500 kN.
            Assert.NotEqual(CheckState.kOK, check(NAStandard.LRFD, 100.0));
        }

        [Fact]
        public void BoltBearingFollowsThePlyThickness()
        {
            // Three 3/4 in bolts in one line at 76.2 mm, 38 mm edges, eccentricity coefficient 3.
            Func<double, CheckState> bearing = thickness =>
            {
                // This pattern is 3 rows by 1 column of 19.05 mm bolts. The row distances run
                // edge, spacing, spacing, edge.
                RectangularBoltPattern pattern = new RectangularBoltPattern(DesignSystem.Metric, 3, 1, 19.05, 2);
                pattern.IntermedDistRows = new[] { 38.0, 76.2, 76.2, 38.0 };
                pattern.IntermedDistCols = new[] { 38.0, 38.0 };
                BoltStrengthCheck bolts = new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(new StressModuleJointClass().Units), Report(),
                    NAStandard.LRFD, DesignSystem.Metric, pattern, new[] { 0.4, 0.4482 }, new[] { thickness, 20.0 }, false, 0.0);
                bolts.BoltStandard = "A325";
                return bolts.BoltBearingVerification(200.0, 3.0, 0.0, 200.0, 200.0);
            };
            // A 4 mm first ply fails in bearing under 200 kN, while a 12 mm ply passes.
            Assert.NotEqual(CheckState.kOK, bearing(4.0));
            Assert.Equal(CheckState.kOK, bearing(12.0));
        }

        [Fact]
        public void BracingBoltsRateTheSameForceInShearAndBearing()
        {
            // The same three bolts on 20 mm plies: 300 kN exceeds their shear, 0.75 x 3 x 106 kN, though
            // not their bearing, whatever smaller force is projected.
            RectangularBoltPattern pattern = new RectangularBoltPattern(DesignSystem.Metric, 3, 1, 19.05, 2);
            pattern.IntermedDistRows = new[] { 38.0, 76.2, 76.2, 38.0 };
            pattern.IntermedDistCols = new[] { 38.0, 38.0 };
            BoltStrengthCheck bolts = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(new StressModuleJointClass().Units), Report(),
                NAStandard.LRFD, DesignSystem.Metric, pattern, new[] { 0.4482, 0.4482 }, new[] { 20.0, 20.0 }, false, 0.0);
            bolts.BoltStandard = "A325";
            bolts.VerfiyConditions = false;
            // This is the same pattern as in the bearing test, on two 20 mm plies. A shear
            // capacity of 0.75 × 3 × 106 = 238.5 kN is below 300 kN, so Check must not return kOK.
            Assert.NotEqual(CheckState.kOK, bolts.Check(300.0, 100.0, 0.0, 0.0));
        }
    }
}
