/*
 * Builds joints for the design modules and drives the modules the way the host does. Most tests
 * build a JointModel from input members, loads and sometimes created plates or parameters, then
 * hand it to a module and run CheckJoint or PresizeJoint. They then assert on the returned status,
 * on the report files and their text, or on the parameters the module wrote back into the joint.
 * The remaining tests open a module's situation dialogs and property pages as Windows Forms
 * controls, change one control, and check what lands in the joint. Theories name modules and
 * dialogs as strings, and Create or reflection turns each name into an instance.
 */
using System;
using System.IO;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>The design modules as the host drives them: check, presize, situation dialogs and pages.</summary>
    public class ModuleTests
    {
        /// <summary>A joint of the module's kind: a beam on a girder's web, a girder with a beam on each side,
        /// two collinear beams, or a column with a beam and two diagonals.</summary>
        internal static JointModel Model(INodeStressAppModule module, string kind, double V)
        {
            // The joint is named after the module's class. JointModel gives every model its own
            // random output folder, so runs of different tests never read each other's reports.
            JointModel model = new JointModel(module.GetType().Name);
            switch (kind)
            {
                // The girder W16X31 spans x from -1500 to 1500, so it is 3000 mm long and centred
                // on the origin. The secondary W12X26 runs along y from 4000 to the origin and so
                // ends on the girder's axis. Beam adds members in call order, and the modules
                // receive them in that order.
                case "beam":
                    model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                    model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
                    break;
                // This is the "beam" joint with a mirrored W12X26 coming in from y = -4000. The
                // girder therefore carries one secondary beam on each side.
                case "twoBeams":
                    model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                    model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
                    model.Beam("W", "W12X26", "A992", new[] { 0.0, -4000, 0 }, new[] { 0.0, 0, 0 });
                    break;
                // Two collinear W16X31 meet end to end at the origin from opposite sides. The
                // second call is the member at InputObjects[1], which
                // SpliceChecksTheSecondBeamWithItsOwnMaterial changes to A36.
                case "splice":
                    model.Beam("W", "W16X31", "A992", new[] { -4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
                    model.Beam("W", "W16X31", "A992", new[] { 4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
                    break;
                // This branch covers "bracing" and any unknown kind. It builds a vertical W14X90
                // column from 0 to 4000, which Beam orients with its height along x. It adds a
                // W16X31 beam at z = 3000 reaching x = 5000. Two A36 angles rise from x = ±3000 on
                // the ground to 200 mm off the column's axis at z = 2800.
                default:
                    model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
                    model.Beam("W", "W16X31", "A992", new[] { 0.0, 0, 3000 }, new[] { 5000.0, 0, 3000 });
                    model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
                    model.Beam("L", "L100x100x10", "A36", new[] { -3000.0, 0, 0 }, new[] { -200.0, 0, 2800 });
                    break;
            }
            // Both load cases get M = 0 and N = 10 kN, with the given V, even for kinds with a
            // single secondary member. Load names them SimpleMaxTorsor and SimpleMaxTorsor2 and
            // switches AutomaticValues off for each.
            model.Load(module, 1, 0, 10, V);
            model.Load(module, 2, 0, 10, V);
            return model;
        }

        static INodeStressAppModule Create(string name)
        {
            // The class is looked up as CyvaBex.<name> in the assembly that holds ClipAngleDesign.
            // It is then built through its public parameterless constructor and cast to the host
            // interface.
            return (INodeStressAppModule)Activator.CreateInstance(typeof(ClipAngleDesign).Assembly.GetType("CyvaBex." + name));
        }

        /// <summary>
        /// Every module is checked under 60 kN of shear. The test reads the full report with
        /// GetLastReportFilename(false), while the short report that Run returns comes from the
        /// (true) call. With no DefaultNAStandard set, the short report is expected to say LRFD.
        /// </summary>
        [Theory]
        [InlineData("ClipAngleDesign", "beam", "Clip Angle")]
        [InlineData("ClipAngleSkewedDesign", "beam", "Skewed Clip Angle")]
        [InlineData("ShearPlateDesign", "beam", "Shear Plate")]
        [InlineData("ShearPlateNewDesign", "beam", "Shear Plate")]
        [InlineData("SingleSideEndPlateDesign", "beam", "Single-Side End Plate")]
        [InlineData("GableWallEPDesign", "beam", "Gable Wall")]
        [InlineData("MomentEndPlateDesign", "beam", "Moment End Plate")]
        [InlineData("FrontPlateSpliceDesign", "splice", "Front-Plate Splice")]
        [InlineData("SpliceJointDesign", "splice", "Splice")]
        [InlineData("DoubleSideClipAngleDesign", "twoBeams", "Double-Side Clip Angle")]
        [InlineData("DoubleSideEndPlateDesign", "twoBeams", "Double-Side End Plate")]
        [InlineData("ThroughPlateDesign", "twoBeams", "Through Plate")]
        [InlineData("SingleGussetDesign", "bracing", "Single Gusset")]
        [InlineData("BracingToPlateDesign", "bracing", "Bracing to Plate")]
        [InlineData("DoubleGussetDesign", "bracing", "Double Gusset")]
        public void CheckJointWritesTheReports(string module, string kind, string title)
        {
            INodeStressAppModule m = Create(module);
            string report;
            Model(m, kind, 60).Check(m, out report);
            Assert.True(File.Exists(m.GetLastReportFilename(false)));
            // The title is matched case-insensitively. "LRFD" must match exactly.
            Assert.Contains(title, report, StringComparison.OrdinalIgnoreCase);
            Assert.Contains("LRFD", report);
        }

        /// <summary>A W12X26 on the web of a W16X31 girder with a 3/8 in shear plate of A36 beside its web.</summary>
        static eJointStatus ShearPlate(double V, out string report)
        {
            // This adds the created plate LugPlate#1, 9.525 mm (3/8 in) thick along x. Its 115 mm
            // length runs along y. Centred at y = 3.5 + 57.5 = 61, the plate spans y 3.5 to 118.5.
            // HorizEdgeDistEnd is then set to 45 before the check.
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = Model(m, "beam", V);
            model.CreatedPlate("LugPlate#1", "A36", 115, 230, 9.525, new[] { 2.92, 3.5 + 57.5, 0 }, new[] { 0.0, 1, 0 }, new[] { 1.0, 0, 0 });
            model.Param("HorizEdgeDistEnd", 45.0);
            return model.Check(m, out report);
        }

        [Fact]
        public void CheckJointFailsUnderTooLargeAShear()
        {
            string report;
            // At 60 kN the check passes with eJointChecked, and the report lists the main beam's
            // weld as the governing Max-V.
            Assert.Equal(eJointStatus.eJointChecked, ShearPlate(60, out report));
            Assert.Contains("[Check]Max-V : ", report);
            Assert.Contains("kN (Weld checking on main beam)", report);
            // At 400 kN the status turns to eJointFailed. Only the text from "Failed
            // verifications" onward is searched, so both chapters must be listed as failures and
            // not merely appear in the report. If that heading were missing, IndexOf would return
            // -1 and Substring would throw.
            Assert.Equal(eJointStatus.eJointFailed, ShearPlate(400, out report));
            string failed = report.Substring(report.IndexOf("Failed verifications"));
            Assert.Contains("Bolt Strength Verification", failed);
            Assert.Contains("Weld checking on main beam", failed);
        }

        /// <summary>The gusset's block shear of each diagonal: the tension plane between the two gauge lines loses
        /// one hole, and one gusset carries one diagonal's share.</summary>
        [Fact]
        public void DoubleGussetBlockShearTakesTheHolesOutOfTheTensionArea()
        {
            DoubleGussetDesign m = new DoubleGussetDesign();
            string report;
            // The "10kN" on the left of the asserted line is the axial N of 10 kN that Model loads
            // on each diagonal. The 88.33 kN on the right is the value worked in the comment
            // below.
            Model(m, "bracing", 60).Check(m, out report);
            // Diagonal 1's gusset: 0.75 * min(0.6 * 0.36 * 125.82 + 0.36 * 251.64, 0.6 * 0.24 * 209.7 + 0.36 * 251.64).
            Assert.Contains("10kN ≤ 88.33kN", report);
        }

        [Fact]
        public void SettingsChooseAsdAndTheHtmlReport()
        {
            ClipAngleDesign m = new ClipAngleDesign();
            JointModel model = Model(m, "beam", 60);
            // Value 1 in DefaultNAStandard switches the design to ASD, and value 1 in ReportFormat
            // switches the report to HTML. Both are set on the module's specific data after the
            // loads and before the check.
            model.Joint.SetJointNSAModuleSpecificData(m, 1, "DefaultNAStandard");
            model.Joint.SetJointNSAModuleSpecificData(m, 1, "ReportFormat");
            string report;
            model.Check(m, out report);
            Assert.EndsWith(".html", m.GetLastReportFilename(false));
            Assert.True(File.Exists(m.GetLastReportFilename(false)));
            Assert.Contains("ASD", report);
            Assert.DoesNotContain("LRFD", report);
        }

        [Theory]
        [InlineData("ShearPlateDesign", "beam", "BoltsDiameter")]
        [InlineData("ShearPlateNewDesign", "beam", "BoltsDiameter")]
        [InlineData("GableWallEPDesign", "beam", "PlateThickness")]
        [InlineData("MomentEndPlateDesign", "beam", "PlateThickness")]
        [InlineData("FrontPlateSpliceDesign", "splice", "PlateThickness")]
        [InlineData("SpliceJointDesign", "splice", null)]
        [InlineData("DoubleSideEndPlateDesign", "twoBeams", null)]
        [InlineData("ThroughPlateDesign", "twoBeams", null)]
        [InlineData("BracingToPlateDesign", "bracing", null)]
        [InlineData("DoubleGussetDesign", "bracing", null)]
        [InlineData("SingleGussetDesign", "bracing", "BeamGussetWeldTh")]
        public void PresizeJointWritesTheReports(string module, string kind, string sizedParameter)
        {
            // A null sizedParameter only requires presize to write its report. Otherwise the named
            // joint parameter must exist afterwards, which GetJointParam reports through its ref
            // flag.
            INodeStressAppModule m = Create(module);
            JointModel model = Model(m, kind, 60);
            // The module gets the joint directly because the report text is not needed here;
            // JointModel.Presize would read it as well.
            m.Joint = model.Joint;
            m.PresizeJoint();
            Assert.True(File.Exists(m.GetLastReportFilename(false)));
            bool exists = false;
            if (sizedParameter != null)
            {
                model.Joint.GetJointParam(sizedParameter, ref exists);
                Assert.True(exists);
            }
        }

        /// <summary>Two L100 diagonals on a W14X90 with the gusset bolted to the column through a 12 mm end
        /// plate of five rows: presize tries the gusset's weld on the end plate and keeps the 6 mm that passes.</summary>
        [Fact]
        public void DoubleGussetOnAnEndPlatePresizesTheGussetWeld()
        {
            // The column W14X90 runs from z = -3000 to 3000. The two diagonals come from (2000, 0,
            // ±2000) down to 200 mm off its axis, one above and one below.
            DoubleGussetDesign m = new DoubleGussetDesign();
            JointModel model = new JointModel("DoubleGusset");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, 2000 }, new[] { 200.0, 0, 200 });
            model.Beam("L", "L100x100x10", "A36", new[] { 2000.0, 0, -2000 }, new[] { 200.0, 0, -200 });
            // These page-9 parameters give the gusset its bolted end plate: five rows of bolts on
            // a 12 mm plate.
            model.Param("CreateEndPlatePg9", 2);
            model.Param("HeightLayoutPg9", 3);
            model.Param("NumberOfBolts", 5);
            model.Param("ThicknessPg9", 12.0);
            // Diagonal 1 carries 100 kN and diagonal 2 carries -60 kN, both with no moment or
            // shear.
            model.Load(m, 1, 0, 100, 0);
            model.Load(m, 2, 0, -60, 0);
            // Load sets only AutomaticValues to 0. This line sets AutomaticValues2 to 0 as well.
            model.Joint.SetJointNSAModuleSpecificData(m, 0, "AutomaticValues2");
            string report;
            model.Presize(m, out report);
            // The search starts at "Column guss 2", so the 5 mm against 6 mm weld line must come
            // from that chapter or after it.
            Assert.Contains("5mm ≤ 6mm", report.Substring(report.IndexOf("Column guss 2")));
        }

        /// <summary>An L100 brace welded to the gusset with 3 mm welds under 150 kN of compression: presize
        /// checks the weld that the force needs, 5.9 mm, and keeps it.</summary>
        [Fact]
        public void BracingToPlatePresizesTheWeldAtTheBrace()
        {
            BracingToPlateDesign m = new BracingToPlateDesign();
            JointModel model = new JointModel("BracingToPlate");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
            model.Beam("W", "W16X31", "A992", new[] { 0.0, 0, 3000 }, new[] { 5000.0, 0, 3000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
            // The brace is welded without bolts along it, starting from 3 mm welds.
            model.Param("DiagonalGusset", 1);
            model.Param("NumberOfBoltsAlong", 0);
            model.Param("WeldThicknessDiagonalGusset", 3.0);
            // Here N = -150 kN, which is the compression named in the summary.
            model.Load(m, 1, 0, -150, 0);
            string report;
            // Presize must return eJntStatusOK rather than a failure. It must raise the weld from
            // 3 mm to 5.9 mm after rounding to one decimal, which is above the 5 mm shown on the
            // left of the report line.
            Assert.Equal(eJointStatus.eJntStatusOK, model.Presize(m, out report));
            bool exists = false;
            double weld = (double)model.Joint.GetJointParam("WeldThicknessDiagonalGusset", ref exists);
            Assert.Equal(5.9, Math.Round(weld, 1));
            Assert.Contains("5mm ≤ 5.9mm", report);
        }

        /// <summary>A single gusset under 40 kN whose weld at the column (straight on it, or on the bolted end
        /// plate) no size up to 16 mm makes pass: presize keeps the 6 mm, and its report checks that weld.</summary>
        [Theory]
        [InlineData(0)]
        [InlineData(2)]
        public void SingleGussetPresizeReportsTheColumnWeldThatItKeeps(int endPlate)
        {
            SingleGussetDesign m = new SingleGussetDesign();
            JointModel model = new JointModel("SingleGusset");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
            model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
            // 0 puts the gusset straight on the column and 2 puts it on the bolted end plate. Both
            // cases expect the same weld and report lines.
            model.Param("CreateEndPlatePg9", endPlate);
            model.Load(m, 1, 0, 40, 60);
            string report;
            model.Presize(m, out report);
            bool exists = false;
            // GetJointParam returns an object, so 6.0 is compared as a boxed double.
            Assert.Equal(6.0, model.Joint.GetJointParam("BeamGussetWeldTh", ref exists));
            Assert.Contains("5mm ≤ 6mm", report);
            // The stress line reads 622.5 against 217.2 N/mm², so the report shows the kept 6 mm
            // weld still failing.
            Assert.Contains("622.5N/mm² ≤ 217.2N/mm²", report);
        }

        /// <summary>Two W16X31 spliced with 3 mm welds: connection type 1 bolts the main beam's side and welds the
        /// second beam's, type 2 the other way round, as the check reads it. Presize sizes the welds of the welded
        /// side alone, at the flanges and at the web.</summary>
        [Theory]
        [InlineData(1)]
        [InlineData(2)]
        public void SplicePresizeSizesTheWeldsOfTheWeldedSide(int type)
        {
            // All three plate connections use the same type. All six welds start at 3 mm, so any
            // weld at 5 mm afterwards was written by presize.
            SpliceJointDesign m = new SpliceJointDesign();
            JointModel model = Model(m, "splice", 60);
            model.Param("FlangePlateConnectionTypeTop", type);
            model.Param("FlangePlateConnectionTypeBottom", type);
            model.Param("WebPlateConnectionType", type);
            string[] welds = { "WeldsTopFlangePlate", "WeldsBottomFlangePlate", "WeldsWebPlate" };
            foreach (string weld in welds)
            {
                model.Param(weld + "1stBeam", 3.0);
                model.Param(weld + "2ndBeam", 3.0);
            }
            string report;
            model.Presize(m, out report);
            bool exists = false;
            foreach (string weld in welds)
            {
                // Type 2 welds the main beam's side, so its three welds must become 5 mm. Type 1
                // leaves them at 3 mm.
                Assert.Equal(type == 2 ? 5.0 : 3.0, model.Joint.GetJointParam(weld + "1stBeam", ref exists));
                // Type 1 welds the second beam's side, so its welds rise to 5 mm while type 2
                // leaves them at 3 mm.
                Assert.Equal(type == 1 ? 5.0 : 3.0, model.Joint.GetJointParam(weld + "2ndBeam", ref exists));
            }
        }

        /// <summary>A W16X31 of A992 spliced to one of A36, bolted: the bolts bear on the second beam's web and
        /// flange with the A36's Fu of 400 N/mm², 400 / 448.2 of the main beam's, in check and presize.</summary>
        [Theory]
        [InlineData(false, "Bolt checking on web", "142.86kN ≤ 150.38kN", "127.5kN ≤ 134.21kN")]
        [InlineData(true, "Bolt checking on web", "146.43kN ≤ 143.24kN", "130.69kN ≤ 127.83kN")]
        [InlineData(false, "Bolt checking on flange (top side)", "228.9kN ≤ 240.95kN", "204.29kN ≤ 215.04kN")]
        [InlineData(true, "Bolt checking on flange (top side)", "234.63kN ≤ 229.51kN", "209.4kN ≤ 204.83kN")]
        public void SpliceChecksTheSecondBeamWithItsOwnMaterial(bool presize, string chapter, string mainBearing, string secondBearing)
        {
            SpliceJointDesign m = new SpliceJointDesign();
            JointModel model = Model(m, "splice", 60);
            ((StraightBeamClass)model.Joint.InputObjects[1]).Material = "A36";
            // Type 0 bolts every plate, which is the case the bearing lines below come from.
            model.Param("FlangePlateConnectionTypeTop", 0);
            model.Param("FlangePlateConnectionTypeBottom", 0);
            model.Param("WebPlateConnectionType", 0);
            string report;
            if (presize) model.Presize(m, out report); else model.Check(m, out report);
            // "main" runs from the chapter's first occurrence, which is taken as the main beam's.
            string main = report.Substring(report.IndexOf(chapter));
            // Searching from index 1 skips the match at the start of main and finds the chapter's
            // next occurrence, taken as the second beam's.
            string second = main.Substring(main.IndexOf(chapter, 1));
            // The bearing line is the third line after "(Spacing)(beam)", trimmed.
            Func<string, string> beamBearing = text => text.Substring(text.IndexOf("(Spacing)(beam)")).Split('\n')[2].Trim();
            // Each expected pair keeps the ratio 448.2 / 400 = 1.1205. For example, 127.5 × 1.1205
            // = 142.86 kN and 134.21 × 1.1205 = 150.38 kN.
            Assert.Equal(mainBearing, beamBearing(main));
            Assert.Equal(secondBearing, beamBearing(second));
        }

        /// <summary>Two W16X31 spliced with welded web plates (type 3) of 270 by 575 mm under 10 kN axial force and
        /// 60 kN shear: the weld group's polar moment takes the plate's full 570 mm beside the gap.</summary>
        [Fact]
        public void SpliceWebWeldSpansTheWholePlate()
        {
            SpliceJointDesign m = new SpliceJointDesign();
            JointModel model = Model(m, "splice", 60);
            // Type 3 gives welded web plates on both beams.
            model.Param("WebPlateConnectionType", 3);
            string report;
            model.Check(m, out report);
            // The assertion only searches text from "Weld checking on web" onward.
            Assert.Contains("41.7N/mm² ≤ 217.2N/mm²", report.Substring(report.IndexOf("Weld checking on web")));
        }

        [Fact]
        public void FitterJointPresizeTakesTheSituationGap()
        {
            FitterJointDesign m = new FitterJointDesign();
            JointModel model = Model(m, "beam", 60);
            m.Joint = model.Joint;
            // GapBetMems is overridden to 12 mm with attribute 1, which is the same attribute the
            // situation dialogs set when their check box is ticked.
            model.Joint.SetOvrdJointParam(12.0, "GapBetMems");
            model.Joint.SetOvrdJointParamAttr("GapBetMems", 1);
            // Presize returns eJointImplicitCheck, keeps the overridden 12 mm, and leaves the
            // report filename empty.
            Assert.Equal(eJointStatus.eJointImplicitCheck, m.PresizeJoint());
            bool exists = false;
            Assert.Equal(12.0, model.Joint.GetJointParam("GapBetMems", ref exists));
            Assert.Equal("", m.GetLastReportFilename(false));
        }

        [Theory]
        [InlineData("ShearPlateParametersDlg", "axCheckBolts", "BoltsDiameter")]
        [InlineData("ShearPlateNewParametersDlg", "axCheckBolts", "BoltsDiameter")]
        [InlineData("ClipAngleParametersDlg", "axCheckBolts", "BoltsDiameter")]
        [InlineData("ClipAngleSkewedParametersDlg", "axCheckBolts", "BoltsDiameter")]
        [InlineData("DoubleSideClipAngleParametersDlg", "axCheckLongLegSide", "LongLegSideSide1")]
        [InlineData("DoubleSideEndPlateParametersDlg", "axCheckClearance", "PlateClearance1")]
        [InlineData("SingleSideEndPlateParametersDlg", "axCheckClearance", "PlateClearance")]
        [InlineData("MomentEndPlateParametersDlg", "axCheckClearance", "PlateClearance")]
        [InlineData("GableWallEPParametersDlg", "axCheckBolts", "BoltDiameter")]
        [InlineData("FrontPlateSpliceParametersDlg", "axCheckBolts", "BoltsDiameter")]
        [InlineData("ThroughPlateParametersDlg", "axCheckCutBack1", "CutBack1")]
        [InlineData("SpliceJointParametersDlg", "axCheckClearance", "GapTo1stBeam")]
        [InlineData("FitterJointParametersDlg", "axCheckGap", "GapBetMems")]
        [InlineData("SingleGussetParametersDlg", "axCheckCutBack", "DistBtwBeams")]
        [InlineData("BracingToPlateParametersDlg", "axCheckCutBack", "CutBack")]
        [InlineData("DoubleGussetParametersDlg", "axCheckCutBack1", "Dist2Diag1")]
        [InlineData("TripleGussetParametersDlg", "axCheckCutBack3", "Dist2Diag3")]
        public void SituationDialogWritesTheOverride(string dialog, string checkBox, string key)
        {
            // Every dialog is driven with a ShearPlateDesign and its "beam" joint, whatever module
            // the dialog belongs to.
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = Model(m, "beam", 60);
            m.Joint = model.Joint;
            // The dialog is created by name from the module's assembly, and the using block
            // disposes it once the test finishes.
            using (Form form = (Form)Activator.CreateInstance(typeof(ClipAngleDesign).Assembly.GetType("CyvaBex." + dialog)))
            {
                // setJoint is reached by reflection with the module and false, and has to run
                // before the form is shown.
                form.GetType().GetMethod("setJoint").Invoke(form, new object[] { m, false });
                form.Show();
                ((CheckBox)form.Controls[checkBox]).Checked = true;
                Assert.Equal(1, model.Joint.GetOvrdJointParamAttr(key));
                Assert.NotNull(model.Joint.GetOvrdJointParam(key));
                form.Close();
            }
        }

        [Fact]
        public void SettingsPageStoresTheDesignStandard()
        {
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = Model(m, "beam", 60);
            m.Joint = model.Joint;
            RulePageArrayClass pages = new RulePageArrayClass();
            PropertySheetData sheet = new PropertySheetDataClass();
            // Both calls fill the same array. The user page comes first and the settings page
            // follows at index 1.
            m.GetUserPages(pages, sheet);
            m.GetUserSettingsPages(pages, sheet);
            RulePage torsors = new RulePageClass();
            m.GetUserTorsorsPage(torsors);
            Assert.Equal(88140, sheet.SheetPrompt);
            NAStandardDlg settings = (NAStandardDlg)Control.FromHandle((IntPtr)pages[1].hWnd);
            ((ComboBox)settings.Controls["gbReport"].Controls["cbDesignStandard"]).SelectedIndex = 1;
            Assert.Equal(1, model.Joint.GetJointNSAModuleSpecificData(m, "DefaultNAStandard"));
            // The pages and the torsors page are released once the assertions are done.
            m.FreeUserPages();
            m.FreeUserTorsorsPage();
        }
    

        [Fact]
        public void LoadsPageAddsALoadingCase()
        {
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = Model(m, "beam", 60);
            m.Joint = model.Joint;
            RulePageArrayClass pages = new RulePageArrayClass();
            m.GetUserPages(pages, new PropertySheetDataClass());
            Assert.Equal(88136, pages[0].title);
            // Model has already added two loading cases, so the click must bring the count to
            // before + 1.
            int before = model.Joint.GetJointNSAModuleLoadingCases(m).Count;
            TorsorsDlg torsors = (TorsorsDlg)Control.FromHandle((IntPtr)pages[0].hWnd);
            using (Form sheet = new Form())
            {
                // The host shows the page in its property sheet.
                sheet.Controls.Add(torsors);
                torsors.Visible = true;
                sheet.Show();
                ((Button)torsors.Controls["btnAddLoading"]).PerformClick();
                Assert.Equal(before + 1, model.Joint.GetJointNSAModuleLoadingCases(m).Count);
                // The page is taken out before the form is disposed, because disposing a form also
                // disposes its child controls; FreeUserPages then releases the page itself.
                sheet.Controls.Remove(torsors);
            }
            m.FreeUserPages();
        }
    }
}
