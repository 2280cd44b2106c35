using System;
using AstSTEELAUTOMATIONLib;
using Xunit;
using Xunit.Abstractions;

namespace CyvaBex.Tests
{
    public class Explore
    {
        readonly ITestOutputHelper o;
        public Explore(ITestOutputHelper output) { o = output; }

        JointModel Model(INodeStressAppModule m, int kind)
        {
            JointModel model = new JointModel(m.GetType().Name);
            if (kind == 0) { // beam to girder
                model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            } else if (kind == 1) { // girder + two beams
                model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, -4000, 0 }, new[] { 0.0, 0, 0 });
            } else if (kind == 2) { // collinear beams
                model.Beam("W", "W16X31", "A992", new[] { -4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
                model.Beam("W", "W16X31", "A992", new[] { 4000.0, 0, 0 }, new[] { 0.0, 0, 0 });
            } else { // column, beam, braces
                model.Beam("W", "W14X90", "A992", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4000 });
                model.Beam("W", "W16X31", "A992", new[] { 0.0, 0, 3000 }, new[] { 5000.0, 0, 3000 });
                model.Beam("L", "L100x100x10", "A36", new[] { 3000.0, 0, 0 }, new[] { 200.0, 0, 2800 });
                model.Beam("L", "L100x100x10", "A36", new[] { -3000.0, 0, 0 }, new[] { -200.0, 0, 2800 });
            }
            model.Load(m, 1, 0, 10, 60);
            model.Load(m, 2, 0, 10, 60);
            return model;
        }

        void Run(INodeStressAppModule m, int kind)
        {
            foreach (bool presize in new[] { false, true })
            {
                try
                {
                    JointModel model = Model(m, kind);
                    m.Joint = model.Joint;
                    eJointStatus s = presize ? m.PresizeJoint() : m.CheckJoint();
                    o.WriteLine(m.GetType().Name + (presize ? " presize " : " check ") + s + " " + System.IO.File.Exists(m.GetLastReportFilename(false)));
                }
                catch (Exception e)
                {
                    o.WriteLine(m.GetType().Name + (presize ? " presize " : " check ") + "EXC " + e.GetType().Name + ": " + e.Message + "\n" + e.StackTrace);
                }
            }
        }

        [Fact]
        public void All()
        {
            Run(new ClipAngleDesign(), 0); return;
            Run(new ShearPlateNewDesign(), 0); Run(new SingleSideEndPlateDesign(), 0); Run(new GableWallEPDesign(), 0);
            Run(new MomentEndPlateDesign(), 0); Run(new FrontPlateSpliceDesign(), 2); Run(new SpliceJointDesign(), 2);
            Run(new DoubleSideClipAngleDesign(), 1); Run(new DoubleSideEndPlateDesign(), 1); Run(new ThroughPlateDesign(), 1);
            Run(new SingleGussetDesign(), 3); Run(new BracingToPlateDesign(), 3); Run(new DoubleGussetDesign(), 3);
            Run(new TripleGussetDesign(), 3); Run(new FitterJointDesign(), 0);
        }
    }
}
