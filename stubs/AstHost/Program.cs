// Stand-in for the host program (the CAD system that loads the project's plug-ins): it sets up the
// installation as the host's start does, then loads one rule, design module, dialog or menu handler and
// drives it as the host does, from a small model file, printing what the job created and reported.
//
//   AstHost rule    <rule.dll> <class guid> <model file> [--filer] [--export] [--pages[=picture.png]]
//   AstHost design  <module.dll> <class guid> <model file> [--out=<report folder>] [--pages[=picture.png]]
//                   [--situation[=picture.png]]
//   AstHost dialog  <dialog.dll> <class guid or full name> [<model file>] [--picture=picture.png]
//   AstHost handler <handler.dll> <class guid or full name> <model file>
using System;
using System.Reflection;

namespace AstHost
{
    internal sealed class Options
    {
        public bool Filer, Export, Pages, Situation;
        public string Picture, OutputFolder, SituationPicture;
    }

    internal static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            Options options = new Options();
            System.Collections.Generic.List<string> positional = new System.Collections.Generic.List<string>();
            foreach (string arg in args)
            {
                string value = arg.IndexOf('=') > 0 ? arg.Substring(arg.IndexOf('=') + 1) : null;
                if (arg == "--filer") options.Filer = true;
                else if (arg == "--export") options.Export = true;
                else if (arg.StartsWith("--pages")) { options.Pages = true; options.Picture = value; }
                else if (arg.StartsWith("--situation")) { options.Situation = true; options.SituationPicture = value; }
                else if (arg.StartsWith("--picture=")) options.Picture = value;
                else if (arg.StartsWith("--out=")) options.OutputFolder = value;
                else positional.Add(arg);
            }
            string mode = positional.Count > 0 ? positional[0] : "";
            // The COM classes may be named as CreateObject names them (ProgId: the class's full name).
            Guid guid;
            if (positional.Count < (mode == "dialog" ? 3 : 4) || (!Guid.TryParse(positional[2], out guid) && mode != "dialog" && mode != "handler")
                || Array.IndexOf(new[] { "rule", "design", "dialog", "handler" }, mode) < 0)
            {
                Console.Error.WriteLine("usage: AstHost rule|design|dialog|handler <dll> <class guid or name> <model file> [options]");
                return 2;
            }
            try
            {
                // The host's start: its installation settings and its add-in folders. (The managed side
                // of its native joints utility library registers itself when HostTypeLibs loads.)
                Console.WriteLine("data " + DotNetRoots.AstRegistry.registerInstallation());
                new DotNetHelper.AstAddinsLocator10().InstallLocator(DotNetRoots.AstRegistry.InstallationKey);
                string dll = System.IO.Path.GetFullPath(positional[1]);
                Model model = positional.Count > 3 ? Model.Read(positional[3]) : null;
                switch (mode)
                {
                    case "rule": return RuleRun.Run(dll, guid, model, options);
                    case "design": return DesignRun.Run(dll, guid, model, options);
                    case "dialog": return ComRun.Dialog(dll, positional[2], model, options);
                    default: return ComRun.Handler(dll, positional[2], model);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("failed: " + Message(ex));
                Console.Error.WriteLine(ex);
                return 1;
            }
        }

        /// <summary>The exception's own type and text, past the reflection wrappers.</summary>
        public static string Message(Exception ex)
        {
            while (ex is TargetInvocationException && ex.InnerException != null)
                ex = ex.InnerException;
            return ex.GetType().Name + ": " + ex.Message;
        }
    }
}
