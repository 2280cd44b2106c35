using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using Xunit;
using Xunit.Abstractions;

namespace CyvaBex.Tests
{
    public class Explore2
    {
        readonly ITestOutputHelper o;
        public Explore2(ITestOutputHelper output) { o = output; }

        void Dlg(INodeStressAppModule m, Func<Form> make, Action<Form> init)
        {
            try
            {
                JointModel model = new JointModel("x");
                model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
                m.Joint = model.Joint;
                Form f = make();
                init(f);
                f.Show(); Application.DoEvents();
                CheckBox c = null;
                foreach (Control k in f.Controls) if (k is CheckBox && c == null) c = (CheckBox)k;
                if (c != null) c.Checked = !c.Checked;
                f.Close();
                o.WriteLine(f.GetType().Name + " ok " + f.Text + " " + (c != null ? c.Name : ""));
            }
            catch (Exception e) { o.WriteLine(make.Method.Name + " EXC " + e.GetType().Name + ": " + e.Message + "\n" + e.StackTrace); }
        }

        void Page(INodeStressAppModule m)
        {
            try
            {
                JointModel model = new JointModel("x");
                model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
                model.Beam("W", "W12X26", "A992", new[] { 0.0, -4000, 0 }, new[] { 0.0, 0, 0 });
                m.Joint = model.Joint;
                RulePageArray pages = new RulePageArrayClass();
                PropertySheetData psd = new PropertySheetDataClass();
                m.GetUserPages(pages, psd);
                m.GetUserSettingsPages(pages, psd);
                RulePage p = new RulePageClass();
                m.GetUserTorsorsPage(p);
                m.FreeUserPages(); m.FreeUserTorsorsPage();
                o.WriteLine(m.GetType().Name + " pages ok");
            }
            catch (Exception e) { o.WriteLine(m.GetType().Name + " pages EXC " + e.GetType().Name + ": " + e.Message + "\n" + e.StackTrace); }
        }

        [Fact]
        public void All()
        {
            var sp = new ShearPlateDesign();
            Dlg(sp, () => new ShearPlateParametersDlg(), f => ((ShearPlateParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new ClipAngleParametersDlg(), f => ((ClipAngleParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new ClipAngleSkewedParametersDlg(), f => ((ClipAngleSkewedParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new DoubleSideClipAngleParametersDlg(), f => ((DoubleSideClipAngleParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new DoubleSideEndPlateParametersDlg(), f => ((DoubleSideEndPlateParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new FitterJointParametersDlg(), f => ((FitterJointParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new FrontPlateSpliceParametersDlg(), f => ((FrontPlateSpliceParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new GableWallEPParametersDlg(), f => ((GableWallEPParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new MomentEndPlateParametersDlg(), f => ((MomentEndPlateParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new ShearPlateNewParametersDlg(), f => ((ShearPlateNewParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new SpliceJointParametersDlg(), f => ((SpliceJointParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new SingleSideEndPlateParametersDlg(), f => ((SingleSideEndPlateParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new SingleGussetParametersDlg(), f => ((SingleGussetParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new BracingToPlateParametersDlg(), f => ((BracingToPlateParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new DoubleGussetParametersDlg(), f => ((DoubleGussetParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new TripleGussetParametersDlg(), f => ((TripleGussetParametersDlg)f).setJoint(sp, false));
            Dlg(sp, () => new ThroughPlateParametersDlg(), f => ((ThroughPlateParametersDlg)f).setJoint(sp, false));
            foreach (INodeStressAppModule m in new INodeStressAppModule[] { new ClipAngleDesign(), new ClipAngleSkewedDesign(), new ShearPlateDesign(),
                new ShearPlateNewDesign(), new SingleSideEndPlateDesign(), new GableWallEPDesign(), new MomentEndPlateDesign(), new FrontPlateSpliceDesign(),
                new SpliceJointDesign(), new DoubleSideClipAngleDesign(), new DoubleSideEndPlateDesign(), new ThroughPlateDesign(), new SingleGussetDesign(),
                new BracingToPlateDesign(), new DoubleGussetDesign(), new TripleGussetDesign(), new FitterJointDesign() })
                Page(m);
        }
    }
}
