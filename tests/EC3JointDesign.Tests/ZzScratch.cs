using System;
using System.IO;
using System.Reflection;
using AstSTEELAUTOMATIONLib;
using Xunit;
namespace EC3JointDesign.Tests
{
    public class ZzScratch
    {
        [Fact]
        public void Dump()
        {
            var module = new MomentEndPlateDesign();
            JointModel model = new JointModel("MomentEndPlate");
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -2000 }, new[] { 0.0, 0, 2000 });
            model.Beam("IPE", "IPE300", "S235", new[] { 4000.0, 0, 0 }, new[] { 150.0, 0, 0 });
            model.Load(module, "SimpleMaxTorsor", 30, 0, 60);
            string report; model.Check(module, out report);
            using (var w = new StreamWriter("/tmp/fixer-scratch/out.txt"))
            {
                foreach (var f in typeof(MomentEndPlateDesign).GetFields(BindingFlags.NonPublic | BindingFlags.Instance))
                {
                    object v = f.GetValue(module);
                    if (v is Array a) { w.Write(f.Name + " = ["); foreach (var x in a) w.Write(x + " "); w.WriteLine("]"); }
                    else w.WriteLine(f.Name + " = " + v);
                }
            }
        }
    }
}
