// Stand-in for the host program: placing a joint with a rule. The rule is created through the host's
// .NET loader (DotNetHelper.AstNetRuleLoader10) and driven through IRule as the host does: Query with the
// model file's answers, CreateObjects; then, as asked, property values set the way the pages set them
// (Joint.SaveData, UpdateDrivenConstruction), the joint data saved and read back into a new rule
// (OutField/InField), the export data, and the property sheet from GetUserPages.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using AstSTEELAUTOMATIONLib;
using Microsoft.VisualBasic.CompilerServices;

namespace AstHost
{
    internal static class RuleRun
    {
        public static int Run(string dll, Guid guid, Model model, Options options)
        {
            DotNetHelper.AstNetRuleLoader10 loader = new DotNetHelper.AstNetRuleLoader10();
            IRule rule = (IRule)loader.GetRule(dll, guid);
            Console.WriteLine("rule " + rule.GetType().FullName);
            string feature = "";
            if (rule.GetFeatureName(ref feature))
                Console.WriteLine("feature " + feature);

            JointClass joint = new JointClass();
            joint.Rule = rule;
            rule.Joint = joint;
            List<object> answers = new List<object>();
            foreach (Model.Word[] pick in model.All("pick"))
                answers.Add(model.Answer(pick[1].Text));
            AstUIClass ui = new AstUIClass(answers);
            try
            {
                rule.Query(ui);
            }
            finally
            {
                foreach (int prompt in ui.Prompts)
                    Console.WriteLine("prompt " + prompt + ": " + HostWindow.Prompt(prompt));
            }
            Console.WriteLine("input objects:");
            foreach (object input in joint.InputObjects)
                Console.WriteLine("  " + Listing.Describe((IAstObject)input));

            joint.Build();
            Console.WriteLine("created (" + joint.CreatedObjects.Count + " handed back):");
            Console.Write(Listing.Construction(joint));

            bool changed = false;
            foreach (Model.Word[] set in model.All("set"))
            {
                object value = Model.Value(set[2]);
                try
                {
                    object property = NewLateBinding.LateIndexGet(rule, new object[] { set[1].Text }, null);
                    NewLateBinding.LateSet(property, null, "Value", new[] { value }, null, null);
                    Console.WriteLine("set " + set[1].Text + " = " + NewLateBinding.LateGet(property, null, "Value", new object[0], null, null, null));
                    changed = true;
                }
                catch (Exception ex)
                {
                    Console.WriteLine("set " + set[1].Text + " refused: " + Program.Message(ex));
                }
            }
            if (changed)
            {
                joint.SaveData(rule);
                joint.UpdateDrivenConstruction();
                Console.WriteLine("rebuilt (" + joint.CreatedObjects.Count + " handed back):");
                Console.Write(Listing.Construction(joint));
            }

            if (options.Filer)
            {
                joint.SaveData(rule);
                FilerClass data = joint.SavedData;
                Console.Write("joint data: version " + data.readVersion() + ",");
                for (int i = 0; i < data.Length(); i++)
                    Console.Write(" " + data.getData(i));
                Console.WriteLine();
                string before = WithoutIds(Listing.Construction(joint));
                IRule reloaded = (IRule)loader.GetRule(dll, guid);
                joint.Rule = reloaded;
                reloaded.Joint = joint;
                joint.LoadData(reloaded);
                joint.Build();
                string after = WithoutIds(Listing.Construction(joint));
                Console.WriteLine(before == after ? "reloaded into a new rule: the same objects" : "reloaded into a new rule, now:\n" + Listing.Construction(joint));
                rule = reloaded;
            }

            if (options.Export)
            {
                RuleExportFilerClass export = new RuleExportFilerClass();
                rule.GetExportData(export);
                foreach (KeyValuePair<object, eRuleExportDataType> item in export.Items)
                    Console.WriteLine("export " + item.Value + " " + item.Key);
            }

            if (options.Pages)
            {
                RulePageArrayClass pages = new RulePageArrayClass();
                PropertySheetDataClass sheet = new PropertySheetDataClass();
                rule.GetUserPages(pages, sheet);
                Console.WriteLine("property sheet " + HostWindow.Prompt(sheet.SheetPrompt) + ", first page bitmap " + sheet.FirstPageBitmap);
                List<RulePage> list = new List<RulePage>();
                foreach (RulePage page in pages)
                {
                    Console.WriteLine("  page " + HostWindow.Prompt(page.title));
                    list.Add(page);
                }
                int builds = joint.BuildCount;
                HostWindow.ShowPages(HostWindow.Prompt(sheet.SheetPrompt), list, rule, options.Picture);
                if (joint.BuildCount > builds)
                {
                    Console.WriteLine("after the property sheet (" + joint.CreatedObjects.Count + " handed back):");
                    Console.Write(Listing.Construction(joint));
                }
            }
            return 0;
        }

        static string WithoutIds(string listing)
        {
            return Regex.Replace(listing, "#[0-9]+", "#");
        }
    }
}
