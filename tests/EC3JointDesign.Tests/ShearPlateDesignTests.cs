using System.IO;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    public class ShearPlateDesignTests
    {
        /// <summary>An IPE300 framing into the web of an HEB300 with a 10 mm plate of S235.</summary>
        static JointModel Model(ShearPlateDesign module, double V)
        {
            JointModel model = new JointModel("ShearPlate");
            model.Beam("HEB", "HEB300", "S355", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("IPE", "IPE300", "S235", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            model.CreatedPlate("LugPlate#1", "S235", 10);
            // A top cope 40 deep and 60 long, set by the user (no depth rule).
            model.Param("TopCope", 1);
            model.Param("TopCopeSetting4Depth", 2);
            model.Param("TopCopeDepth", 40.0);
            model.Param("TopCopeSetting4Length", 0);
            model.Param("TopCopeLength", 60.0);
            model.Param("BottomCope", 2);
            model.Load(module, "SimpleMaxTorsor", 0, 0, V);
            return model;
        }

        [Fact]
        public void CheckJointWritesTheReports()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            string report;
            eJointStatus status = Model(module, 40).Check(module, out report);
            System.Console.WriteLine(report);
            Assert.True(File.Exists(module.GetLastReportFilename(false)));
        }
    }
}
