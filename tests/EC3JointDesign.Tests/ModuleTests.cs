using System;
using System.IO;
using System.Text.RegularExpressions;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>
    /// Each design module as the host runs it: the joint with its beams and loads, CheckJoint, then the short
    /// report (.txt) and the detailed one (.rtf by default) that GetLastReportFilename names.
    /// </summary>
    public class ModuleTests
    {
        static readonly double[] O = { 0.0, 0, 0 };

        /// <summary>An IPE300 framing into the web of an HEB300 (at an angle when skewed).</summary>
        static JointModel BeamToBeam(string name, bool skewed = false)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("IPE", "IPE300", "S235", skewed ? new[] { 2000.0, 3464, 0 } : new[] { 0.0, 4000, 0 }, O);
            return model;
        }

        /// <summary>A top cope 40 deep and 60 long as the user gives it, and no bottom cope (the parameter names
        /// of the shear plate and clip angles, or those of the end plate with their suffix).</summary>
        static void UserCopes(JointModel model, bool endPlate = false)
        {
            string n = endPlate ? "1" : "";
            model.Param("TopCope" + n, 1);
            model.Param(endPlate ? "TopCopeSettingVert1" : "TopCopeSetting4Depth", 2);
            model.Param(endPlate ? "TopCopeSettingHoriz1" : "TopCopeSetting4Length", 0);
            model.Param("TopCopeDepth" + n, 40.0);
            model.Param("TopCopeLength" + n, 60.0);
            model.Param("BottomCope" + n, 2);
        }

        /// <summary>An IPE300 rafter against the flange of an HEB300 column.</summary>
        static JointModel BeamToColumn(string name)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -2000 }, new[] { 0.0, 0, 2000 });
            model.Beam("IPE", "IPE300", "S235", new[] { 4000.0, 0, 0 }, new[] { 150.0, 0, 0 });
            return model;
        }

        /// <summary>An HEB300 column with bracing diagonals (IPE200) at 45 degrees meeting it.</summary>
        static JointModel Bracing(string name, int diagonals)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            double[][] ends = { new[] { 2000.0, 0, 2000 }, new[] { 2800.0, 0, 0 }, new[] { 2000.0, 0, -2000 } };
            for (int i = 0; i < diagonals; i++)
            {
                double[] end = diagonals == 2 ? ends[2 * i] : ends[i];
                model.Beam("IPE", "IPE200", "S235", end, new[] { 150.0, 0, end[2] * 0.075 });
            }
            return model;
        }

        /// <summary>Runs CheckJoint: the short report carries the module's title and its checks, the detailed
        /// report is written.</summary>
        static string Run(JointModel model, INodeStressAppModule module, string title, string check)
        {
            string report;
            model.Check(module, out report);
            Assert.StartsWith("\uFEFF" + title, report);
            Assert.Contains(check, report);
            Assert.True(new FileInfo(module.GetLastReportFilename(false)).Length > 0);
            return report;
        }

        /// <summary>The effective length of the gusset's weld on the column, as the report gives it.</summary>
        static double GussetWeldLength(string report)
        {
            return JointModel.Value(report.Replace("\r", ""), "Weld min weld length\n *36mm ≤ (-?[0-9.]+)mm\n");
        }

        [Fact]
        public void ShearPlate()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = BeamToBeam("ShearPlate");
            UserCopes(model);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            Run(model, module, "Shear plate joint - EN 1993-1-8 verification", "Bolt shear checking");
        }

        [Fact]
        public void ClipAngle()
        {
            ClipAngleDesign module = new ClipAngleDesign();
            JointModel model = BeamToBeam("ClipAngle");
            UserCopes(model);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            Run(model, module, "Clip angle joint - EN 1993-1-8 verification", "Bolt shear checking");
        }

        [Fact]
        public void ClipAngleSkewed()
        {
            ClipAngleSkewedDesign module = new ClipAngleSkewedDesign();
            JointModel model = BeamToBeam("ClipAngleSkewed", true);
            UserCopes(model);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            Run(model, module, "Skewed clip angle joint - EN 1993-1-8 verification", "Bolt shear checking");
        }

        [Fact]
        public void SingleSideEndPlate()
        {
            SingleSideEndPlateDesign module = new SingleSideEndPlateDesign();
            JointModel model = BeamToBeam("SingleSideEndPlate");
            UserCopes(model, true);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            Run(model, module, "Single side end plate joint - EN 1993-1-8 verification", "Bolt shear checking");
        }

        [Fact]
        public void MomentEndPlate()
        {
            MomentEndPlateDesign module = new MomentEndPlateDesign();
            JointModel model = BeamToColumn("MomentEndPlate");
            model.Param("OutsideBolts", 1);
            model.Load(module, "SimpleMaxTorsor", 30, 0, 60);
            Run(model, module, "Moment end plate joint - EN 1993-1-8 verification", "Rotational stiffness");
        }

        [Fact]
        public void FlangeHaunch()
        {
            FlangeHaunchDesign module = new FlangeHaunchDesign();
            JointModel model = BeamToColumn("FlangeHaunch");
            model.Load(module, "SimpleMaxTorsor", 60, 20, 80);
            Run(model, module, "Haunched end plate joint - EN 1993-1-8 verification", "Bolt shear checking");
        }

        [Fact]
        public void SingleGusset()
        {
            SingleGussetDesign module = new SingleGussetDesign();
            JointModel model = Bracing("SingleGusset", 1);
            model.Load(module, "SimpleMaxTorsor", 0, 80, 0);
            string report = Run(model, module, "Single gusset joint - EN 1993-1-8 verification", "Bracing");
            // The gusset reaches along the diagonal over its bolt rows (30 + 60 + 30 mm at 45 degrees).
            Assert.True(GussetWeldLength(report) > 120 / Math.Sqrt(2));
        }

        [Fact]
        public void DoubleGusset()
        {
            DoubleGussetDesign module = new DoubleGussetDesign();
            JointModel model = Bracing("DoubleGusset", 2);
            model.Load(module, "SimpleMaxTorsor", 0, 80, 0);
            model.Load(module, "SimpleMaxTorsor2", 0, -60, 0);
            string report = Run(model, module, "Double gusset joint - EN 1993-1-8 verification", "Bracing");
            // The diagonals meet the column 300 mm apart, and the gusset reaches along each over its bolt rows.
            Assert.True(GussetWeldLength(report) > 2 * (150 + 120 / Math.Sqrt(2)) - 12);
        }

        [Fact]
        public void TripleGusset()
        {
            TripleGussetDesign module = new TripleGussetDesign();
            JointModel model = Bracing("TripleGusset", 3);
            model.Load(module, "Beam 1 #@#@#-", 0, 80, 0);
            model.Load(module, "Beam 2 #@#@#-", 0, 50, 0);
            model.Load(module, "Beam 3 #@#@#-", 0, -60, 0);
            Run(model, module, "Triple gusset joint - EN 1993-1-8 verification", "Bracing");
        }

        /// <summary>The default edge distance of an angle diagonal is taken from its gauge line, whatever its slope:
        /// the rising, the level and the falling angle get the same distance (e2), never one across the diagonal's
        /// length.</summary>
        static string TripleGussetOfAngles(string columnClass = "HEB", string column = "HEB300", int endPlate = 0)
        {
            TripleGussetDesign module = new TripleGussetDesign();
            JointModel model = new JointModel("TripleGusset");
            model.Beam(columnClass, column, "S355", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Param("CreateEndPlatePg9", endPlate);
            model.Beam("L", "L100x100x10", "S235", new[] { 2000.0, 0, 2000 }, new[] { 150.0, 0, 150 });
            model.Beam("L", "L100x100x10", "S235", new[] { 2800.0, 0, 0 }, new[] { 150.0, 0, 0 });
            model.Beam("L", "L100x100x10", "S235", new[] { 2000.0, 0, -2000 }, new[] { 150.0, 0, -150 });
            model.Load(module, "Beam 1 #@#@#-", 0, 60, 0);
            model.Load(module, "Beam 2 #@#@#-", 0, 40, 0);
            model.Load(module, "Beam 3 #@#@#-", 0, -40, 0);
            string report;
            model.Check(module, out report);
            return report;
        }

        [Fact]
        public void TripleGussetEdgeDistanceOfAnglesIsSlopeFree()
        {
            string report = TripleGussetOfAngles();
            MatchCollection e2 = Regex.Matches(report.Replace("\r", ""), "Bolts conditions2\n *Bolts conditions2\n *(.*)\n");
            Assert.Equal(3, e2.Count);
            Assert.DoesNotContain("-", e2[0].Groups[1].Value);
            Assert.Equal(e2[0].Groups[1].Value, e2[1].Groups[1].Value);
            Assert.Equal(e2[0].Groups[1].Value, e2[2].Groups[1].Value);
        }

        /// <summary>The gusset reaches along each outer diagonal over its connection (20 mm gap and 120 mm of
        /// bolt rows), so its edge on the column runs between those far corners: 2 x (150 + (50 + 140) / sqrt 2)
        /// = 568.7 mm, less 2 x 6 mm of weld ends.</summary>
        [Fact]
        public void TripleGussetReachesOverTheOuterConnections()
        {
            string report = TripleGussetOfAngles().Replace("\r", "");
            Assert.Contains("Weld min weld length\n      36mm ≤ 556.7mm\n", report);
        }

        /// <summary>A bolted end plate on the flange of an HEA300 column (290 deep, 300 wide) spans the flange: with
        /// the 150 mm gauge its bolts lie (300 - 150) / 2 = 75 mm from the plate's sides.</summary>
        [Fact]
        public void TripleGussetEndPlateOnAColumnFlangeSpansTheFlangeWidth()
        {
            string report = TripleGussetOfAngles("HEA", "HEA300", 2).Replace("\r", "");
            report = report.Substring(report.IndexOf("Column guss connection ep"));
            Assert.Contains("Bolts conditions2\n      30mm ≤ 75mm\n", report);
        }
    }
}
