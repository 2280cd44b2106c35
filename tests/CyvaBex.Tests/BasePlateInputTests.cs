using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>Bracing to plate with a base plate as its second input: the report names the plate.</summary>
    public class BasePlateInputTests
    {
        [Fact]
        public void BracingToABasePlateReportsThePlate()
        {
            BracingToPlateDesign module = new BracingToPlateDesign();
            JointModel model = new JointModel("BracingToPlate");
            model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
            CS3d cs = new CS3dClass();
            Point3d origin = new Point3dClass();
            origin.Create(0, 0, 3000);
            cs.Origin = origin;
            PlateClass plate = new PlateClass(600, 400, 25, cs);
            plate.Material = "A36";
            model.Joint.InputObjects.Add(plate);
            model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
            model.Beam("L", "L100x100x10", "A36", new[] { -3000.0, 0, 0 }, new[] { -200.0, 0, 2800 });
            // One bolt line on the angle's gauge line, the rows 40 from the ends.
            model.Param("NumberOfBoltsOblong", 1);
            model.Param("BoltsOnGaugeLine", 1);
            model.Param("EdgeDistance1", 40.0);
            model.Param("EdgeDistanceGusset", 40.0);
            model.Load(module, 1, 0, 10, 60);
            string report;
            model.Check(module, out report);
            Assert.Matches(@"Base plate: \d+ \(ASTM A36\)", report);
            // The largest edge distance is the L100's gauge, 55 from the heel (45 from the toe).
            Assert.Contains(" 55mm ≤ 120mm", report);
        }
    }
}
