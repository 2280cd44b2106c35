using System;
using System.IO;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>
    /// Each design module as the host runs it: the joint with its beams and loads, CheckJoint, then the short
    /// report (.txt) and the detailed one (.rtf by default) that GetLastReportFilename names.
    /// </summary>
    public class ModuleTests
    {
        static readonly double[] O = { 0.0, 0, 0 };

        /// <summary>An IPE300 framing into the web of an HEB300 (at an angle when skewed).</summary>
        static JointModel BeamToBeam(string name, bool skewed = false)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("IPE", "IPE300", "S235", skewed ? new[] { 2000.0, 3464, 0 } : new[] { 0.0, 4000, 0 }, O);
            return model;
        }

        /// <summary>An IPE300 rafter against the flange of an HEB300 column.</summary>
        static JointModel BeamToColumn(string name)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -2000 }, new[] { 0.0, 0, 2000 });
            model.Beam("IPE", "IPE300", "S235", new[] { 4000.0, 0, 0 }, new[] { 150.0, 0, 0 });
            return model;
        }

        /// <summary>An HEB300 column with bracing diagonals (L100x100x10) at 45 degrees meeting it.</summary>
        static JointModel Bracing(string name, int diagonals)
        {
            JointModel model = new JointModel(name);
            model.Beam("HEB", "HEB300", "S355", new[] { 0.0, 0, -3000 }, new[] { 0.0, 0, 3000 });
            double[][] ends = { new[] { 2000.0, 0, 2000 }, new[] { 2800.0, 0, 0 }, new[] { 2000.0, 0, -2000 } };
            for (int i = 0; i < diagonals; i++)
            {
                double[] end = diagonals == 2 ? ends[2 * i] : ends[i];
                model.Beam("L", "L100x100x10", "S235", end, new[] { 150.0 * end[0] / 2000.0 * 0 + 150.0, 0, end[2] * 150.0 / 2000.0 });
            }
            return model;
        }

        static string Run(JointModel model, INodeStressAppModule module, out eJointStatus status)
        {
            string report;
            status = model.Check(module, out report);
            Console.WriteLine(report);
            Assert.True(new FileInfo(module.GetLastReportFilename(false)).Length > 0);
            return report;
        }

        [Fact]
        public void ShearPlate()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = BeamToBeam("ShearPlate");
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            eJointStatus status;
            string report = Run(model, module, out status);
        }

        [Fact]
        public void ClipAngle()
        {
            ClipAngleDesign module = new ClipAngleDesign();
            JointModel model = BeamToBeam("ClipAngle");
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void ClipAngleSkewed()
        {
            ClipAngleSkewedDesign module = new ClipAngleSkewedDesign();
            JointModel model = BeamToBeam("ClipAngleSkewed", true);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void SingleSideEndPlate()
        {
            SingleSideEndPlateDesign module = new SingleSideEndPlateDesign();
            JointModel model = BeamToBeam("SingleSideEndPlate");
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void MomentEndPlate()
        {
            MomentEndPlateDesign module = new MomentEndPlateDesign();
            JointModel model = BeamToColumn("MomentEndPlate");
            model.Load(module, "SimpleMaxTorsor", 30000, 0, 60);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void FlangeHaunch()
        {
            FlangeHaunchDesign module = new FlangeHaunchDesign();
            JointModel model = BeamToColumn("FlangeHaunch");
            model.Load(module, "SimpleMaxTorsor", 60000, 20, 80);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void SingleGusset()
        {
            SingleGussetDesign module = new SingleGussetDesign();
            JointModel model = Bracing("SingleGusset", 1);
            model.Load(module, "SimpleMaxTorsor", 0, 80, 0);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void DoubleGusset()
        {
            DoubleGussetDesign module = new DoubleGussetDesign();
            JointModel model = Bracing("DoubleGusset", 2);
            model.Load(module, "SimpleMaxTorsor", 0, 80, 0);
            model.Load(module, "SimpleMaxTorsor2", 0, -60, 0);
            eJointStatus status;
            Run(model, module, out status);
        }

        [Fact]
        public void TripleGusset()
        {
            TripleGussetDesign module = new TripleGussetDesign();
            JointModel model = Bracing("TripleGusset", 3);
            model.Load(module, "Beam 1 #@#@#-", 0, 80, 0);
            model.Load(module, "Beam 2 #@#@#-", 0, 50, 0);
            model.Load(module, "Beam 3 #@#@#-", 0, -60, 0);
            eJointStatus status;
            Run(model, module, out status);
        }
    }
}
