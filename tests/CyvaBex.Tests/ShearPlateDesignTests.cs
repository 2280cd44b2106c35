using System.IO;
using AstSTEELAUTOMATIONLib;
using Xunit;
using Xunit.Abstractions;

namespace CyvaBex.Tests
{
    public class ShearPlateDesignTests
    {
        readonly ITestOutputHelper m_output;
        public ShearPlateDesignTests(ITestOutputHelper output) { m_output = output; }

        /// <summary>A W12X26 framing into the web of a W16X31 girder with a 3/8 in plate of A36.</summary>
        static JointModel Model(INodeStressAppModule module, double V)
        {
            JointModel model = new JointModel("ShearPlate");
            model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            // The plate beside the secondary web (x > 0), from the girder's web face (y = 3.5) along the beam.
            model.CreatedPlate("LugPlate#1", "A36", 115, 230, 9.525, new[] { 2.92, 3.5 + 57.5, 0 }, new[] { 0.0, 1, 0 }, new[] { 1.0, 0, 0 });
            model.Load(module, 1, 0, 0, V);
            return model;
        }

        [Fact]
        public void CheckJointWritesTheReports()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            string report;
            eJointStatus status = Model(module, 60).Check(module, out report);
            m_output.WriteLine(status + "\n" + report);
            Assert.True(File.Exists(module.GetLastReportFilename(false)));
        }
    }
}
