using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    public class PresizeTests
    {
        [Theory]
        [InlineData(100.0)]
        [InlineData(150.0)]
        [InlineData(200.0)]
        [InlineData(250.0)]
        [InlineData(300.0)]
        [InlineData(400.0)]
        public void Explore(double v)
        {
            ShearPlateDesign m = new ShearPlateDesign();
            JointModel model = ModuleTests.Model(m, "beam", v);
            m.Joint = model.Joint;
            eJointStatus s = m.PresizeJoint();
            bool exists = false;
            object d = model.Joint.GetJointParam("BoltsDiameter", ref exists);
            object lines = null; try { lines = model.Joint.GetJointParam("Gr1NoLines", ref exists); } catch { }
            object hb = null; try { hb = model.Joint.GetJointParam("HorizNoBolts", ref exists); } catch { }
            bool f; double n = Utils.getNextAvailableBoltDiameter("ISO 4014", "Set1", "8.8", 19.05, out f);
            string rep = System.IO.File.ReadAllText(m.GetLastReportFilename(false));
            int i = rep.IndexOf("Failed verifications");
            Assert.True(false, "next=" + n + " " + f + " " + (i >= 0 ? rep.Substring(i, System.Math.Min(600, rep.Length - i)) : rep.Substring(0, 300)) + " V=" + v + " status=" + s + " dia=" + d + " lines=" + lines + " horiz=" + hb);
        }
    }
}
