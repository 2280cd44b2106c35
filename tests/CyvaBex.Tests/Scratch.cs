using System;
using AstSTEELAUTOMATIONLib;
using Xunit;
using Xunit.Abstractions;
namespace CyvaBex.Tests
{
    public class Scratch
    {
        readonly ITestOutputHelper o;
        public Scratch(ITestOutputHelper output) { o = output; }
        [Fact]
        public void SectionModulus()
        {
            JointModel model = new JointModel("x");
            var b = model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            var poly = (DSCGEOMCOMLib.AugPolygon3d)b.getProfType().getOuterAugPolygon(true, 0, false, false);
            o.WriteLine("ext " + poly.Extents.MinPoint.x + " " + poly.Extents.MinPoint.y + " " + poly.Extents.MaxPoint.x + " " + poly.Extents.MaxPoint.y+ " n=" + poly.Vertices.Count);
            var m = typeof(CyvaBex.ClipAngleDesign).Assembly.GetType("CyvaBex.Utils").GetMethod("getSectionModulus");
            foreach (var cut in new[] { 0.0, 30.0, 100.0 })
            {
                try { o.WriteLine(cut + " -> " + m.Invoke(null, new object[] { b, cut, 0.0 })); }
                catch (Exception e) { o.WriteLine(cut + " EXC " + e.InnerException.Message); }
            }
        }
    }
}
