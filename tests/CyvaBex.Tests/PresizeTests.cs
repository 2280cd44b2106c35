using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>Presize of an overloaded joint: the bolts step up through the bolt catalogue.</summary>
    public class PresizeTests
    {
        [Fact]
        public void PresizeTakesTheNextLargerBoltWhenTheBoltsFail()
        {
            // The settings start the W12X26 with 3/4 in bolts, which carry about 340 kN here; the next
            // bolt of the default set (ISO 4014, Set1, 8.8) is 20 mm, which carries 360 kN.
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = ModuleTests.Model(m, "beam", 360);
            model.CreatedPlate("LugPlate#1", "A36", 115, 230, 9.525, new[] { 2.92, 3.5 + 57.5, 0 }, new[] { 0.0, 1, 0 }, new[] { 1.0, 0, 0 });
            model.Param("HorizEdgeDistStart", 60.0);
            model.Param("HorizEdgeDistEnd", 45.0);
            m.Joint = model.Joint;
            m.PresizeJoint();
            bool exists = false;
            Assert.Equal(20.0, (double)model.Joint.GetJointParam("BoltsDiameter", ref exists));
        }
    }
}
