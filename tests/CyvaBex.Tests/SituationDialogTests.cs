/*
 * These tests run a ShearPlateDesign module in two ways. One runs the AstHost program's entry
 * point in design mode on a small text model and reads what it prints. The other calls the
 * module's user torsor page directly on a joint built with JointModel. Both run in the "Host"
 * collection, which xUnit never runs in parallel with other tests.
 */
using System;
using System.IO;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace CyvaBex.Tests
{
    /// <summary>The host program's windows run alone, after the tests that may run side by side.</summary>
    [CollectionDefinition("Host", DisableParallelization = true)]
    public class HostCollection { }

    /// <summary>A module's situation dialog, opened by the host program (AstHost's design mode).</summary>
    [Collection("Host")]
    public class SituationDialogTests
    {
        [Fact]
        public void HostOpensTheSituationDialogAndListsWhatItWrote()
        {
            // The temporary file is the joint that the host reads: two beams with class, section,
            // material and end points, the order of the input beams, a parameter override, a data
            // value and a simple torsor load.
            string model = Path.GetTempFileName();
            File.WriteAllLines(model, new[]
            {
                "beam girder class=W section=W16X31 material=A992 start=-1500,0,0 end=1500,0,0",
                "beam beam class=W section=W12X26 material=A992 start=0,4000,0 end=0,0,0",
                "input girder beam",
                "override BoltsDiameter 22.0",
                "data AutomaticValues 0",
                "load SimpleMaxTorsor 0.0 0.0 60.0",
            });
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            // Console.SetOut swaps the writer for the whole process, so everything the host prints
            // lands in output. The finally block puts the original writer back even if the
            // invocation throws.
            Console.SetOut(output);
            try
            {
                // The host assembly is loaded by name and its static entry point is called with
                // null as the target. Its one argument is the string array that Main would get:
                // the mode, the module's assembly path and GUID, the model file, and a situation
                // option naming a .png beside the model.
                System.Reflection.Assembly.Load("AstHost").EntryPoint.Invoke(null, new object[] { new[] { "design",
                    typeof(ShearPlateDesign).Assembly.Location, typeof(ShearPlateDesign).GUID.ToString(), model, "--situation=" + model + ".png" } });
            }
            finally { Console.SetOut(console); }
            // Its bolt box, checked for the overridden diameter, writes the whole bolt.
            Assert.Contains("override BoltsDiameter = 22 (attribute 1)", output.ToString());
            Assert.Contains("override BoltsStandard = ISO 4014 (attribute 1)", output.ToString());
        }

        [Fact]
        public void SimpleTorsorPageStoresItsCaseWhenTheJointHoldsNoLoadingCases()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = new JointModel("ShearPlate");
            model.Beam("W", "W16X31", "A992", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("W", "W12X26", "A992", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            module.Joint = model.Joint;
            // Passing null leaves the joint with no loading cases for this module, so any case
            // read back afterwards must have been stored by the page itself.
            model.Joint.SetJointNSAModuleLoadingCases(module, null);
            RulePage page = new RulePageClass();
            module.GetUserTorsorsPage(page);
            module.FreeUserTorsorsPage();
            // The torsor page is got and then freed, and only then is its stored case checked; its
            // first case must be named SimpleMaxTorsor.
            Assert.Equal("SimpleMaxTorsor", model.Joint.GetJointNSAModuleLoadingCases(module)[0].Name);
        }
    }
}
