using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>The values the checks are made of: the materials and bolt stresses the modules fall back
    /// to, the gussets' geometry, the moment of an end plate on a column flange and a splice's shear.</summary>
    public class CheckValuesTests
    {
        [Fact]
        public void ClipAngleWithoutCreatedAnglesTakesTheFallbackMaterial()
        {
            ClipAngleDesign m = new ClipAngleDesign();
            string report;
            Assert.Equal(eJointStatus.eJointOK, ModuleTests.Model(m, "beam", 60).Check(m, out report));
            Assert.DoesNotContain("≤ 0kN", report);
        }

        [Fact]
        public void MomentEndPlateBoltsOfTheDefaultTypeHaveAShearStrength()
        {
            MomentEndPlateDesign m = new MomentEndPlateDesign();
            string report;
            Assert.Equal(eJointStatus.SG_OK, ModuleTests.Model(m, "beam", 60).Check(m, out report));
            Assert.DoesNotContain("≤ 0kN", report);
        }

        [Fact]
        public void TripleGussetHasALengthAtTheColumn()
        {
            TripleGussetDesign m = new TripleGussetDesign();
            JointModel model = new JointModel("TripleGusset");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, 2000 }, new[] { 200.0, 0, 200 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2800.0, 0, 0 }, new[] { 200.0, 0, 0 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, -2000 }, new[] { 200.0, 0, -200 });
            for (int i = 1; i <= 3; i++)
            {
                model.Load(m, i, 0, 10 * i, 60);
                if (i > 1)
                    model.Joint.SetJointNSAModuleSpecificData(m, 0, "AutomaticValues" + i);
            }
            string report;
            model.Check(m, out report);
            // Along the column from brace 1's end to brace 3's; the mid-section shear V1 - (V1 + V2 + V3) / 2.
            Assert.Contains("GussetLength = 367.32,", report);
            Assert.Contains("7.07kN ≤ 517.92kN", report);
            Assert.DoesNotContain("Infinity", report);
            // Each brace's edge distance is the L100's gauge, 55 from the heel, 45 from the toe.
            Assert.Equal(3, System.Text.RegularExpressions.Regex.Matches(report, " 55mm ≤ 120mm").Count);
            Assert.DoesNotContain("≤ -", report);
            // Each brace is one connected member, not one of three sharing its force.
            Assert.DoesNotContain("NumberOfIdenticalConnObjs = 3", report);
        }

        [Fact]
        public void TripleGussetBracesInAPlaneAtAnAngleHaveAnEdgeDistance()
        {
            TripleGussetDesign m = new TripleGussetDesign();
            JointModel model = new JointModel("TripleGusset");
            // The braces lie in the vertical plane at 45 degrees to x, the column's flanges face them.
            double c = System.Math.Sqrt(0.5);
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 }, new[] { c, c, 0 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000 * c, 2000 * c, 2000 }, new[] { 200 * c, 200 * c, 200 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2800 * c, 2800 * c, 0 }, new[] { 200 * c, 200 * c, 0 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000 * c, 2000 * c, -2000 }, new[] { 200 * c, 200 * c, -200 });
            for (int i = 1; i <= 3; i++)
                model.Load(m, i, 0, 10, 60);
            string report;
            model.Check(m, out report);
            // Half the span from the angle's corner to its centre, not 0 from the corner to itself.
            Assert.DoesNotContain("≤ 0mm", report);
        }

        [Fact]
        public void SingleGussetWeldAtTheColumnTakesTheMomentAboutTheBraceAxis()
        {
            SingleGussetDesign m = new SingleGussetDesign();
            JointModel model = new JointModel("SingleGusset");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
            model.Load(m, 1, 0, 10, 60);
            string report;
            Assert.Equal(eJointStatus.eJSOk, model.Check(m, out report));
            // H = 7.07 kN, 302 mm from where the brace's axis meets the flange to the middle of the 84.85 mm
            // of gusset at the column (the bolt rows' 120 mm along the brace); not 1135 mm down to the
            // brace's middle (564 N/mm²).
            Assert.Contains("155.6N/mm² ≤ 217.2N/mm²", report);
        }

        [Fact]
        public void FrontPlateSpliceBoltsAndPlateCarryTheShear()
        {
            FrontPlateSpliceDesign m = new FrontPlateSpliceDesign();
            string report;
            ModuleTests.Model(m, "splice", 60).Check(m, out report);
            // V = 60 kN on the bolts' shear and the plate's shear yielding; N = 10 kN on the prying.
            Assert.Contains("60kN ≤ 339.29kN", report);
            Assert.Contains("60kN ≤ 1290.84kN", report);
            Assert.Contains("10kN ≤ 325.79kN", report);
        }

        [Fact]
        public void FrontPlateSpliceOfBeamsMeetingAtAnAngleInPlanCarriesTheShear()
        {
            FrontPlateSpliceDesign m = new FrontPlateSpliceDesign();
            JointModel model = new JointModel("FrontPlateSplice");
            // Two W16X31 with their webs flat, meeting at x = 0 with a 20 degree kink in plan: not
            // collinear, but in the XY plane.
            model.Beam("W", "W16X31", "A992", new[] { -4000.0, 0, 0 }, new[] { 0.0, 0, 0 }, new[] { 0.0, -1, 0 });
            model.Beam("W", "W16X31", "A992", new[] { 3758.77, 1368.08, 0 }, new[] { 0.0, 0, 0 }, new[] { -0.34202, 0.93969, 0 });
            model.Load(m, 1, 0, 10, 60);
            model.Load(m, 2, 0, 10, 60);
            string report;
            model.Check(m, out report);
            // V = 60 kN reaches the bolts as it does on collinear beams, not 10 kN x sin 10 degrees.
            Assert.Contains("60(P) is the maximum load capacity", report);
            Assert.DoesNotContain("1.74kN", report);
        }

        /// <summary>The report of an extended end plate of a W12X26 on a W14X90's flange under a moment in kN·m.</summary>
        static string ExtendedEndPlateOnAColumnFlange(double moment)
        {
            MomentEndPlateDesign m = new MomentEndPlateDesign();
            JointModel model = new JointModel("MomentEndPlate");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Beam("W", "W12X26", "A992", new[] { 4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
            model.Param("OutsideBolts", 1);
            model.Load(m, 1, moment, 10, 60);
            string report;
            model.Check(m, out report);
            return report;
        }

        [Fact]
        public void ExtendedEndPlateOnAColumnFlangeTakesTheMoment()
        {
            string report = ExtendedEndPlateOnAColumnFlange(30);
            // The flange force M / (d - tf) + N / 2 of 30 kN·m on a W12X26: 30000 / 300.75 + 5.
            Assert.Contains("104.75kN ≤", report);
            Assert.Contains("3.93kNm ≤", report);
            // A W shape is an I section, not an angle: the plate is welded to both flanges.
            Assert.DoesNotContain("≤ 0kN", report);
        }

        [Fact]
        public void MomentEndPlateBoltsFullyInTensionAddNoShearStrength()
        {
            string report = ExtendedEndPlateOnAColumnFlange(400);
            // 400 kN·m leaves the tension bolts no shear strength: V meets the shear bolts' alone.
            Assert.Contains("60kN ≤ 271.43kN", report);
        }

        [Fact]
        public void BracingToPlateBoltsOnTheBeamBearTheShearTheirStrengthCheckTakes()
        {
            BracingToPlateDesign m = new BracingToPlateDesign();
            JointModel model = new JointModel("BracingToPlate");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
            model.Beam("W", "W16X31", "A992", new[] { 0.0, 0, 3000 }, new[] { 5000.0, 0, 3000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
            model.Param("NumberOfBoltsOblong", 1);
            model.Param("BoltsOnGaugeLine", 1);
            model.Param("ConnectionAtMember1", 1);
            model.Param("ConnectionAtMember2", 3);
            model.Load(m, 1, 0, 150, 0);
            string report;
            model.Check(m, out report);
            // The bolts through the cleat into the beam take V = 71.8 kN of the 150 kN in shear and bear it as
            // the column's bolts bear theirs; H = 42.77 kN is the force that pries them.
            string bolts = report.Substring(report.IndexOf("\nBase pl connection"));
            bolts = bolts.Substring(0, bolts.IndexOf("Angle or end plate"));
            Assert.Contains("71.8kN ≤ 339.29kN", bolts);
            Assert.Contains("71.8kN ≤ 676.71kN", bolts);
        }

        [Fact]
        public void MomentEndPlateColumnStiffenersTakeTheForceAboveTheGoverningLocalStrength()
        {
            MomentEndPlateDesign m = new MomentEndPlateDesign();
            JointModel model = new JointModel("MomentEndPlate");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Beam("W", "W12X26", "A992", new[] { 4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
            model.Param("OutsideBolts", 1);
            model.Param("StiffenerTop", 1);
            model.Param("StiffenerBottom", 1);
            model.Load(m, 1, 200, 10, 60);
            string report;
            model.Check(m, out report);
            // 670 kN exceeds only the flange local bending strength of 628.22 kN: the stiffeners take the
            // 41.79 kN above it, not the 242.61 kN between P and the largest strength, web crippling's.
            Assert.Contains("670kN ≤ 628.22kN", report);
            Assert.Contains("41.79kN ≤", report);
            Assert.DoesNotContain("242.61kN", report);
        }

        /// <summary>Two L100 braces on a W14X90 (100 kN tension, 60 kN compression), the gusset on an end plate
        /// bolted to the column (five rows) or welded to the braces.</summary>
        static string DoubleGussetReport(double[] columnHeightAxis, bool welded)
        {
            DoubleGussetDesign m = new DoubleGussetDesign();
            JointModel model = new JointModel("DoubleGusset");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 }, columnHeightAxis);
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, 2000 }, new[] { 200.0, 0, 200 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, -2000 }, new[] { 200.0, 0, -200 });
            if (welded)
            {
                foreach (string key in new[] { "GDNoLinesDiag1", "GDNoLinesDiag2" })
                    model.Param(key, 0);
                foreach (string key in new[] { "Diag1GussetWeldLocation", "Diag2GussetWeldLocation" })
                    model.Param(key, 1);
            }
            else
            {
                model.Param("CreateEndPlatePg9", 2);
                model.Param("HeightLayoutPg9", 3);
                model.Param("NumberOfBolts", 5);
                model.Param("ThicknessPg9", 12.0);
            }
            model.Load(m, 1, 0, 100, 0);
            model.Load(m, 2, 0, -60, 0);
            model.Joint.SetJointNSAModuleSpecificData(m, 0, "AutomaticValues2");
            string report;
            model.Check(m, out report);
            return report;
        }

        [Fact]
        public void DoubleGussetEndPlateBoltsBearOnTheColumnFlangeOrWeb()
        {
            // A bolt's bearing on the column's 18 mm flange, not its 355.6 mm depth, and with its web facing
            // the braces on its 11.2 mm web, not on nothing.
            Assert.Contains("≤ 387.24kN", DoubleGussetReport(null, false));
            string web = DoubleGussetReport(new[] { 0.0, 1, 0 }, false);
            Assert.Contains("≤ 240.95kN", web);
            Assert.DoesNotContain("≤ 0kN", web);
        }

        [Fact]
        public void DoubleGussetWeldAtABraceTakesTheBraceThickness()
        {
            // The L100's 10 mm leg, not its 100 mm length.
            Assert.Contains("100kN ≤ 360kN", DoubleGussetReport(null, true));
        }
    }
}
