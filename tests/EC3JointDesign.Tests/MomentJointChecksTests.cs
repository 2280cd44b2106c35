using System;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>
    /// The checks of the moment joints, through the haunched end plate: an IPE300 rafter with a haunch 300 x 900
    /// cut from IPE300 against the flange of an HEB300 column (S355) that runs on above the joint, the end plate 20
    /// thick (S235) reaching 100 above the rafter, bolts M16 8.8 in holes of 18; M = 60 kN m, N = 20 kN, V = 80 kN.
    /// </summary>
    public class MomentJointChecksTests
    {
        static readonly Lazy<string> s_report = new Lazy<string>(() => RunJoint(20));

        static string Report()
        {
            return s_report.Value;
        }

        static string RunJoint(double n)
        {
            FlangeHaunchDesign module = new FlangeHaunchDesign();
            string report;
            Joint(module, n).Check(module, out report);
            return report.Replace("\r", "");
        }

        static JointModel Joint(FlangeHaunchDesign module, double n)
        {
            JointModel model = new JointModel("FlangeHaunch");
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -2000 }, new[] { 0.0, 0, 2000 });
            model.Beam("IPE", "IPE300", "S235", new[] { 4000.0, 0, 0 }, new[] { 150.0, 0, 0 });
            model.Param("HaunchClass", "IPE");
            model.Param("HaunchSection", "IPE300");
            model.Param("CalculatedHaunchHeight", 300.0);
            model.Param("CalculatedHaunchLength", 900.0);
            model.Param("EndPlateProjTop", 100.0);
            model.Param("ContinuousColumn", 1);
            model.Load(module, "SimpleMaxTorsor", 60, n, 80);
            return model;
        }

        [Fact]
        public void MomentRotationDiagramThatCannotBeSavedIsNotPassedOver()
        {
            // A folder stands where the diagram's picture is to be written.
            FlangeHaunchDesign module = new FlangeHaunchDesign();
            JointModel model = Joint(module, 20);
            module.Joint = model.Joint;
            Directory.CreateDirectory(model.Joint.GetModuleOutputFileName(module) + ".jpg");
            string report;
            Assert.Throws<UnauthorizedAccessException>(() => model.Check(module, out report));
        }

        [Fact]
        public void BoltBearingInNormalHolesIsNotReduced()
        {
            // k1 = 2.5 and alpha_b = 1: 2.5 x 360 x 16 x 20 / 1.25 = 230.4 kN a bolt (10 kN of shear on each of 8).
            Assert.Matches("Bolt bearing on plate\n(.*\n){3} *10kN ≤ 230.4kN\n", Report());
        }

        [Fact]
        public void HaunchFlangeInCompressionResistsWithItsSquashLoad()
        {
            // With N = -20 kN the haunch flange takes 1000 M / z - N / 2 = 60000 / 586.74 + 10 = 112.26 kN of compression
            // (z = 300 - 10.7 / 2 + 300 - 15.81 / 2): F_c = min(M_c,Rd / (h - t_f), (t_f + t_p) b f_y), where the
            // squash load 15.8 x 150 x 235 = 557.35 kN governs over M_c,Rd (kN m) / lever arm (mm) x 1000.
            Assert.Matches("Haunch compression extended1: .*\n *112.26kN ≤ 557.35kN\n", RunJoint(-20));
        }

        [Fact]
        public void ColumnWebPanelTakesTheFlangeForceAgainstItsShearResistance()
        {
            // V_wp,Ed = M / z + N / 2 against V_wp,Rd = 0.9 fy A_vc / (sqrt 3 gamma_M0) = 0.9 x 355 x 300 x 11 / sqrt 3.
            string report = Report();
            double z = JointModel.Value(report, "Column shear: M = 60kNm, dh = ([0-9.]+)mm, N = 20kN");
            Match check = Regex.Match(report, "Column shear: .*\n *([0-9.]+)kN ≤ ([0-9.]+)kN\n");
            Assert.Equal(60000 / z + 10, double.Parse(check.Groups[1].Value, CultureInfo.InvariantCulture), 1);
            Assert.Equal("608.73", check.Groups[2].Value);
        }

        [Fact]
        public void InitialRotationalStiffnessSumsTheFlexibilitiesAndClassifiesTheJoint()
        {
            // S_j,ini = E z² / (1/k1 + 1/k2 + 1/k_eq) (EN 1993-1-8 6.27, mu = 1), against 8 E I_b / L_b = 8 x 210 x
            // 8356e4 / 3850 = 36462.5 kN m/rad for a rigid joint in a braced frame.
            string report = Report();
            Match terms = Regex.Match(report, "Init rot stiff: E = 210, ([0-9.]+)mm, 1, K1 = ([0-9.]+), K2 = ([0-9.]+), Keff_d0 = ([0-9.]+)mm");
            Assert.True(terms.Success);
            double[] v = new double[5];
            for (int i = 1; i < 5; i++)
                v[i] = double.Parse(terms.Groups[i].Value, CultureInfo.InvariantCulture);
            double expected = 210 * v[1] / (1 / v[2] + 1 / v[3] + 1 / v[4]) / 1000;
            // k_eq is printed to 0.1 mm, so the sum is 2 % exact at best.
            Assert.InRange(JointModel.Value(report, "Sj_ini = ([0-9.]+)kNm/rad") / expected, 0.98, 1.02);
            Assert.Contains("Stiff clasification zi: 1\n", report);
            Assert.Contains("values2: 36462.5", report);
        }
    }
}
