using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>
    /// The checks the modules rest on, through the shear plate module: an IPE300 on the web of an HEB300
    /// with 2 x 2 bolts M20 8.8 (threads in the shear plane unless the settings say otherwise).
    /// </summary>
    public class ShearPlateDesignTests
    {
        static JointModel Model(ShearPlateDesign module, double V)
        {
            JointModel model = new JointModel("ShearPlate");
            model.Beam("HEB", "HEB300", "S355", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("IPE", "IPE300", "S235", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            model.CreatedPlate("LugPlate#1", "S235", 10);
            model.Param("TopCope", 2);
            model.Param("BottomCope", 2);
            model.Load(module, "SimpleMaxTorsor", 0, 0, V);
            return model;
        }

        /// <summary>The result line ([OK] or [FAILED]) of the first verification under the section.</summary>
        static string Result(string report, string section)
        {
            return Section(report, section).Split('\n').Select(l => l.Trim()).First(l => l.StartsWith("[OK]") || l.StartsWith("[FAILED]"));
        }

        // A bolt takes V/4 plus its share of the moment V * e (e = 81 mm from the main web to the bolt
        // group, bolts at +-45 x +-50): 0.504 * V in all.
        [Theory]
        [InlineData(150.0, "[OK]")]      // 75.6 kN a bolt against Fv,Rd = 0.6 * 800 * 245 / 1.25 = 94.1 kN
        [InlineData(200.0, "[FAILED]")]  // 100.8 kN a bolt
        public void BoltShearIsCheckedAgainstTheTensileStressArea(double V, string expected)
        {
            ShearPlateDesign module = new ShearPlateDesign();
            string report;
            Model(module, V).Check(module, out report);
            Assert.StartsWith(expected, Result(report, "Bolt shear checking"));
            Assert.Contains("Av = 245mm²", report);
        }

        [Fact]
        public void UnthreadedShearPlaneUsesTheShankArea()
        {
            // 100.8 kN a bolt against 0.6 * 800 * 314 / 1.25 = 120.6 kN through the shank.
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module, 200);
            model.Joint.SetJointNSAModuleSpecificData(module, 1, "BoltThreadCondition");
            string report;
            model.Check(module, out report);
            Assert.StartsWith("[OK]", Result(report, "Bolt shear checking"));
            Assert.Contains("Av = 314.2mm²", report);
        }

        /// <summary>The lines of the report's section, up to the next line as little indented as its title.</summary>
        static string Section(string report, string section)
        {
            string[] lines = report.Replace("\r", "").Split('\n');
            int start = Array.FindIndex(lines, l => l.Trim() == section);
            Assert.True(start >= 0, section + " not in the report");
            int indent = lines[start].Length - lines[start].TrimStart().Length;
            return string.Join("\n", lines.Skip(start).TakeWhile((l, i) => i == 0 || l.Length - l.TrimStart().Length > indent));
        }

        /// <summary>The plate of two bolt rows, 50 + 90 + 50 = 190 high and 10 thick (holes of 22), with 40 kN.</summary>
        static readonly Lazy<string> s_plateOfTwoRows = new Lazy<string>(CheckPlateOfTwoRows);

        static string PlateOfTwoRows()
        {
            return s_plateOfTwoRows.Value;
        }

        static string CheckPlateOfTwoRows()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module, 40);
            model.Param("PlateHeight", 190.0);
            model.Param("Gr1VertStartDist", 50.0);
            model.Param("Gr1VertIntermedDist", 90.0);
            model.Param("VertEndDist", 50.0);
            string report;
            model.Check(module, out report);
            return report;
        }

        [Fact]
        public void BlockTearingOfThePlateShearsItsNetArea()
        {
            // A_nv = t (e1 + p1 - 1.5 d0) = 10 (50 + 90 - 33) = 1070 mm², less than the plate's net section.
            string plate = Section(Section(PlateOfTwoRows(), "Plate shear checking"), "Block tearing (EN 1993-1-8 3.10.2)");
            Assert.Contains("A_nv = 1070mm²", plate);
        }

        [Fact]
        public void WeldOnTheMainWebResistsFuOverRootThreeBetaGammaAnArea()
        {
            // One seam of a = 6 over the plate height less 2a: 360 / (sqrt 3 x 0.8 x 1.25) x 6 x 178 = 221.98 kN.
            Assert.Contains("40kN ≤ 221.98kN", Section(PlateOfTwoRows(), "Weld main"));
        }

        [Fact]
        public void FailedChecksAreCountedForTheHostAndListed()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module, 400);
            string report;
            eJointStatus status = model.Check(module, out report);
            Assert.NotEqual(eJointStatus.NoFailure, status);
            Assert.True((int)model.Joint.GetJointNSAModuleSpecificData(module, "ConnectionCapacityErrorsNumber") > 0);
            Assert.True((double)model.Joint.GetJointNSAModuleSpecificData(module, "ConnectionCapacityMaxRatio") > 100.0);
            Assert.Contains("Bolt verification - Bolt shear checking", report);
        }

        [Fact]
        public void MaterialRowWithoutStrengthsStopsTheCheck()
        {
            // A copy of the materials database with a grade whose strengths and modulus are empty.
            string materials = DotNetRoots.DataSources.getDBFilePath(DSCROOTSCOMLib.eDSN.DSN_MATERIALS);
            string copy = Path.Combine(Path.GetTempPath(), "ec3-" + Path.GetRandomFileName() + ".sqlite");
            File.Copy(materials, copy);
            using (OdbcConnection connection = new OdbcConnection("Driver=SQLite3;Database=" + copy + ";NoCreat=1;"))
            {
                connection.Open();
                new OdbcCommand("INSERT INTO Material ([Key], RunName) VALUES ('S235E', 'S235E')", connection).ExecuteNonQuery();
            }
            DotNetRoots.DataSources.registerDBFile(DSCROOTSCOMLib.eDSN.DSN_MATERIALS, copy);
            try
            {
                ShearPlateDesign module = new ShearPlateDesign();
                JointModel model = Model(module, 40);
                ((IEqualPartObject)model.Joint.InputObjects[1]).Material = "S235E";
                string report;
                Assert.Throws<InvalidCastException>(() => model.Check(module, out report));
            }
            finally
            {
                DotNetRoots.DataSources.registerDBFile(DSCROOTSCOMLib.eDSN.DSN_MATERIALS, materials);
            }
        }

        [Fact]
        public void HtmlReportWhenTheSettingsAskForIt()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module, 40);
            model.Joint.SetJointNSAModuleSpecificData(module, 1, "ReportFormat");
            module.Joint = model.Joint;
            string detailed = module.GetLastReportFilename(false);
            string report;
            model.Check(module, out report);
            Assert.EndsWith(".html", detailed);
            Assert.Contains("Bolt shear checking", File.ReadAllText(detailed));
        }
    }
}
