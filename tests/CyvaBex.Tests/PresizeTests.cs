using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    public class PresizeTests
    {
        [Theory]
        
        
        
        
        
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
            bool f; double n = (double)typeof(ShearPlateDesign).Assembly.GetType("CyvaBex.Utils").GetMethod("getNextAvailableBoltDiameter").Invoke(null, new object[] { "ISO 4014", "Set1", "8.8", 19.05, false }); f = false; // ("ISO 4014", "Set1", "8.8", 19.05, out f);
            string rep = System.IO.File.ReadAllText(m.GetLastReportFilename(false));
            rep = System.Text.RegularExpressions.Regex.Replace(rep, @"\\[a-z]+-?\d* ?|[{}]", ""); int i = rep.IndexOf("Bolt Strength Verification"); int cnt = 0; for (int k = i; k >= 0; k = rep.IndexOf("Bolt Strength Verification", k + 1)) { cnt++; i = k; }
            Assert.True(false, "count=" + cnt + " next=" + n + " " + f + " " + (i >= 0 ? rep.Substring(i, System.Math.Min(1200, rep.Length - i)) : rep.Substring(0, 300)) + " V=" + v + " status=" + s + " dia=" + d + " lines=" + lines + " horiz=" + hb);
        }
    }
}
