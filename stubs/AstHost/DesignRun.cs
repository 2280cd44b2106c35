// Stand-in for the host program: checking a joint with a design module. The module is created through
// the host's .NET loader (AstNetRuleLoader10.GetNSAModule), given a StressModuleJoint filled from the
// model file (input and created objects, joint parameters and override values, the module's data and
// load cases, analysis efforts of the input members' nodes, beam design efforts) and driven in the
// host's order: processing modes, pages, the situation dialog where asked (as the auto-connection window
// asks the host for it), CheckJoint, PresizeJoint where offered, the report files.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

namespace AstHost
{
    internal static class DesignRun
    {
        public static int Run(string dll, Guid guid, Model model, Options options)
        {
            // The joints utility library the module calls: the copy beside it (see JointsUtilities.Host.cs).
            string utilities = Path.Combine(Path.GetDirectoryName(dll), "JointsUtilities9x64.dll");
            if (File.Exists(utilities))
                JointsUtilities.Register(utilities);
            INodeStressAppModule module = (INodeStressAppModule)new DotNetHelper.AstNetRuleLoader10().GetNSAModule(dll, guid);
            Console.WriteLine("module " + module.GetType().FullName);

            HostJoint joint = new HostJoint();
            joint.JointName = model.First("joint") ?? "";
            joint.UseDetailedTorsors = model.First("detailed") == "1";
            if (options.OutputFolder != null)
                joint.OutputFolder = Directory.CreateDirectory(options.OutputFolder).FullName;
            joint.InputObjects = Objects(model, "input");
            joint.CreatedObjects = Objects(model, "created");
            foreach (Model.Word[] p in model.All("param"))
                joint.SetJointParam(Model.Value(p[2]), p[1].Text);
            foreach (Model.Word[] p in model.All("override"))
            {
                joint.SetOvrdJointParam(Model.Value(p[2]), p[1].Text);
                joint.SetOvrdJointParamAttr(p[1].Text, p.Length > 3 ? int.Parse(p[3].Text) : 1);
            }
            foreach (Model.Word[] e in model.All("effort"))
                joint.AddNodeEffortSet(model.Object(e[1].Text), "Node " + e[1].Text, new EffortSetClass
                {
                    LoadingCase = e[2].Text, Fx = Model.Number(e[3].Text), Fz = Model.Number(e[4].Text), My = Model.Number(e[5].Text),
                });
            foreach (Model.Word[] e in model.All("beamefforts"))
                ((StraightBeamClass)model.Object(e[1].Text)).DesignEfforts.Set(e[2].Text,
                    e.Length > 4 && e[4].Text.ToLowerInvariant() == "asd" ? eDesignEffortsStandard.e_Asd : eDesignEffortsStandard.e_Lrfd,
                    Model.Number(e[3].Text));

            module.Joint = joint;
            foreach (Model.Word[] d in model.All("data"))
                joint.SetJointNSAModuleSpecificData(module, Model.Value(d[2]), d[1].Text);
            JointLoadingCases cases = joint.CreateJointLoadingCases();
            foreach (Model.Word[] l in model.All("load"))
            {
                JointLoadingCase loadingCase = joint.CreateJointLoadingCase();
                loadingCase.Name = l[1].Text;
                loadingCase.JointEfforts = joint.CreateJointEfforts();
                string[] names = { "M", "N", "V" };
                for (int i = 0; i < 3; i++)
                {
                    JointEffort effort = joint.CreateJointEffort();
                    effort.Name = names[i];
                    effort.value = Model.Number(l[2 + i].Text);
                    loadingCase.JointEfforts.Add(effort);
                }
                cases.Add(loadingCase);
            }
            if (cases.Count > 0)
                joint.SetJointNSAModuleLoadingCases(module, cases);

            string feature = "";
            module.GetFeatureName(ref feature);
            Console.WriteLine("name " + module.ModuleName + ", standard " + module.Standard + ", feature " + feature
                + ", design engine " + (module.DesignEngineAvailable() ? "available" : "not available"));
            bool check, presize, import, export, loadCases;
            module.GetProcessingModes(out check, out presize, out import, out export, out loadCases);
            Console.WriteLine("modes: check " + check + ", presize " + presize + ", import " + import + ", export " + export + ", load cases " + loadCases);

            Pages(module, joint, options);
            if (options.Situation)
                Situation(module as INodeStressAppAutoConnection, joint, options);

            if (check)
                Report("CheckJoint", module.CheckJoint(), module, joint);
            if (presize)
                Report("PresizeJoint", module.PresizeJoint(), module, joint);
            return 0;
        }

        static AstObjectsArr Objects(Model model, string keyword)
        {
            AstObjectsArrClass objects = new AstObjectsArrClass();
            foreach (Model.Word[] words in model.All(keyword))
                for (int i = 1; i < words.Length; i++)
                    objects.Add(model.Object(words[i].Text));
            return objects;
        }

        /// <summary>The module's pages as the host asks for them: the torsors page, the pages behind
        /// "More", the settings pages; shown when asked, then handed back.</summary>
        static void Pages(INodeStressAppModule module, StressModuleJoint joint, Options options)
        {
            List<RulePage> shown = new List<RulePage>();
            RulePage torsors = joint.CreateRulePage();
            module.GetUserTorsorsPage(torsors);
            if (torsors.hWnd != 0)
            {
                Console.WriteLine("torsors page");
                shown.Add(torsors);
            }
            RulePageArrayClass pages = new RulePageArrayClass();
            module.GetUserPages(pages, new PropertySheetDataClass());
            RulePageArrayClass settings = new RulePageArrayClass();
            PropertySheetDataClass settingsSheet = new PropertySheetDataClass();
            module.GetUserSettingsPages(settings, settingsSheet);
            foreach (RulePage page in pages) shown.Add(page);
            foreach (RulePage page in settings) shown.Add(page);
            foreach (RulePage page in shown)
                if (page != torsors)
                    Console.WriteLine("page " + HostWindow.Prompt(page.title));
            if (options.Pages)
                HostWindow.ShowPages(module.ModuleName, shown, null, options.Picture);
            module.FreeUserTorsorsPage();
            module.FreeUserPages();
        }

        /// <summary>The module's situation dialog (with a picture file: saved once shown, then closed);
        /// then the override parameters it wrote to the joint.</summary>
        static void Situation(INodeStressAppAutoConnection module, HostJoint joint, Options options)
        {
            if (module == null)
            {
                Console.WriteLine("no situation pages");
                return;
            }
            Timer timer = new Timer { Interval = 1500 };
            timer.Tick += delegate
            {
                timer.Stop();
                Form dialog = Application.OpenForms[0];
                HostWindow.Save(dialog, options.SituationPicture);
                dialog.Close();
            };
            if (options.SituationPicture != null)
                timer.Start();
            joint.Written.Clear();
            module.ShowAutoConnectionSituationPages(false);
            Console.WriteLine("situation dialog wrote" + (joint.Written.Count == 0 ? " nothing" : ":"));
            foreach (string key in joint.Written)
                Console.WriteLine("  override " + key + " = " + joint.GetOvrdJointParam(key) + " (attribute " + joint.GetOvrdJointParamAttr(key) + ")");
        }

        /// <summary>The joint, noting the override parameters the module writes.</summary>
        sealed class HostJoint : StressModuleJointClass, IStressModuleJoint
        {
            public readonly List<string> Written = new List<string>();

            void IStressModuleJoint.SetOvrdJointParam(object value, string key)
            {
                SetOvrdJointParam(value, key);
                if (!Written.Contains(key))
                    Written.Add(key);
            }
        }

        static void Report(string call, eJointStatus status, INodeStressAppModule module, StressModuleJoint joint)
        {
            int value = (int)status;
            Console.WriteLine(call + ": status " + value + " (" + (status == eJointStatus.eOK ? "passed" : (status & eJointStatus.eFailed) != 0 ? "failed" : "not checked") + ")");
            foreach (string key in new[] { "ConnectionCapacityErrorsNumber", "ConnectionCapacityMaxRatio", "ConnectionCapacityMinRatio" })
            {
                try
                {
                    Console.WriteLine("  " + key + " " + joint.GetJointNSAModuleSpecificData(module, key));
                }
                catch (ArgumentException)
                {
                }
            }
            INodeStressAppModuleExtension extension = module as INodeStressAppModuleExtension;
            if (extension != null)
            {
                Array used = new string[0];
                extension.GetUsedParameters(ref used);
                foreach (object key in used)
                {
                    bool exists = false;
                    try
                    {
                        Console.WriteLine("  parameter " + key + " = " + joint.GetJointParam((string)key, ref exists));
                    }
                    catch (ArgumentException)
                    {
                    }
                }
            }
            foreach (bool quick in new[] { true, false })
            {
                string file = module.GetLastReportFilename(quick);
                FileInfo info = string.IsNullOrEmpty(file) ? null : new FileInfo(file);
                Console.WriteLine("  " + (quick ? "short" : "detailed") + " report " + file
                    + (info == null ? "" : info.Exists ? " (" + info.Length + " bytes)" : " (not written)"));
            }
        }
    }
}
