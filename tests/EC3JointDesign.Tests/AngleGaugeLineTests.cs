using System.Text.RegularExpressions;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>The bolts of a large angle diagonal lie on its gauge line: the single gusset takes its default
    /// edge distance from it (60 mm on an L150 leg, beyond the middle of the leg).</summary>
    public class AngleGaugeLineTests
    {
        [Fact]
        public void SingleGussetOnAnL150TakesItsGaugeLine()
        {
            SingleGussetDesign module = new SingleGussetDesign();
            JointModel model = new JointModel("SingleGusset");
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            model.Beam("L", "L150x150x15", "S235", new[] { 2000.0, 0, 2000 }, new[] { 150.0, 0, 150 });
            model.Load(module, "SimpleMaxTorsor", 0, 60, 0);
            string report;
            model.Check(module, out report);
            Assert.Matches(new Regex("Bolts conditions2\n *Bolts conditions2\n *30mm ≤ 60mm\n"), report.Replace("\r", ""));
        }
    }
}
