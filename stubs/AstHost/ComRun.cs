// Stand-in for the host program: the COM classes it starts by class id, the .NET dialogs (through their
// start interfaces, owned by the host's main window, with the host's kernel object) and the CAD platform's
// menu and ribbon handlers (the platform, stubs/CadPlatform, set up from the model file: system variables,
// the main customization file and its partial menus, the ribbon's buttons), and the classes it creates by
// name (ProgId). Members are called by name on the interface that declares them, else on the class (as
// through IDispatch).
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using Platform = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;

namespace AstHost
{
    internal static class ComRun
    {
        /// <summary>Creates the class of the DLL whose GUID is the class id, or whose full name is the
        /// ProgId (a class without a class id of its own, which the host creates by name).</summary>
        static object Create(string dll, string id)
        {
            Guid clsid;
            bool byId = Guid.TryParse(id, out clsid);
            foreach (Type type in Assembly.LoadFrom(dll).GetTypes())
                if (type.IsClass && (byId ? type.GUID == clsid : type.FullName == id))
                {
                    Console.WriteLine("class " + type.FullName);
                    return Activator.CreateInstance(type);
                }
            throw new ArgumentException("No class " + id + " in " + dll + ".");
        }

        /// <summary>The member of that name (and number of arguments, where given).</summary>
        static MethodInfo Method(object target, string name, int count = -1)
        {
            List<Type> types = new List<Type>(target.GetType().GetInterfaces());
            types.Add(target.GetType());
            foreach (Type type in types)
                foreach (MethodInfo method in type.GetMethods())
                    if (method.Name == name && (count < 0 || method.GetParameters().Length == count))
                        return method;
            return null;
        }

        static PropertyInfo Property(object target, string name)
        {
            foreach (Type face in target.GetType().GetInterfaces())
            {
                PropertyInfo property = face.GetProperty(name);
                if (property != null)
                    return property;
            }
            return target.GetType().GetProperty(name);
        }

        /// <summary>Calls a member with the arguments converted to its parameter types; out values
        /// come back in the array.</summary>
        static object Call(object target, MethodInfo method, object[] args)
        {
            ParameterInfo[] parameters = method.GetParameters();
            for (int i = 0; i < parameters.Length && i < args.Length; i++)
            {
                Type type = parameters[i].ParameterType.IsByRef ? parameters[i].ParameterType.GetElementType() : parameters[i].ParameterType;
                if (args[i] != null && !type.IsInstanceOfType(args[i]))
                    args[i] = type == typeof(IntPtr) ? new IntPtr(Convert.ToInt64(args[i])) : Convert.ChangeType(args[i], type, System.Globalization.CultureInfo.InvariantCulture);
            }
            try
            {
                return method.Invoke(target, args);
            }
            catch (TargetInvocationException ex)
            {
                throw ex.InnerException;
            }
        }

        /// <summary>Starts a dialog as the host does: the kernel object and the drawing handed over,
        /// then RunDialog / RunConnectionManagerDialog with the main window's handle.</summary>
        public static int Dialog(string dll, string clsid, Model model, Options options)
        {
            object start = Create(dll, clsid);
            AstDotNetExchangeUtilitiesClass kernel = new AstDotNetExchangeUtilitiesClass();
            Form main = new Form { Text = "Host", StartPosition = FormStartPosition.Manual, Location = new System.Drawing.Point(0, 0), Size = new System.Drawing.Size(900, 700) };
            bool started = false;
            main.Shown += delegate
            {
                PropertyInfo property = Property(start, "KernelEvent");
                if (property != null)
                    property.SetValue(start, kernel, null);
                property = Property(start, "DwgFullPathName");
                if (property != null)
                    property.SetValue(start, model != null ? model.First("drawing") ?? "" : "", null);
                MethodInfo manager = Method(start, "RunConnectionManagerDialog");
                if (manager != null)
                {
                    object[] args = { main.Handle.ToInt64(), IntPtr.Zero };
                    Call(start, manager, args);
                    Console.WriteLine("dialog window " + args[1]);
                    Call(start, Method(start, "SetKernelEvents"), new object[] { kernel });
                }
                else
                    Call(start, Method(start, "RunDialog"), new object[] { main.Handle.ToInt64() });
                started = true;
            };
            // The host stays until the dialogs it started are closed.
            Timer watch = new Timer { Interval = 300 };
            watch.Tick += delegate
            {
                int open = 0;
                foreach (Form form in Application.OpenForms)
                    if (form.TopLevel && form != main)
                        open++;
                if (started && open == 0)
                {
                    watch.Stop();
                    main.Close();
                }
            };
            watch.Start();
            HostWindow.Show(main, options.Picture);
            foreach (string request in kernel.Requests)
                Console.WriteLine("host asked: " + request);
            return 0;
        }

        /// <summary>Runs a menu or ribbon handler in the CAD platform set up by the model file's
        /// statements, in order ("class" creates another class of the DLL); then lists the platform's
        /// state.</summary>
        public static int Handler(string dll, string clsid, Model model)
        {
            object handler = Create(dll, clsid);
            List<string> partials = new List<string>();
            foreach (Model.Word[] p in model.All("partial"))
                partials.Add(p[1].Text);
            string menu = null;
            if (partials.Count > 0)
            {
                string folder = Path.Combine(Path.GetTempPath(), "AstHost-" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(folder);
                menu = Path.Combine(folder, "main");
                string xml = "<CustomizationSection>";
                foreach (string file in partials)
                    xml += "<PartialCuiFile>" + System.Security.SecurityElement.Escape(file) + "</PartialCuiFile>";
                File.WriteAllText(menu + ".cuix", xml + "</CustomizationSection>");
                Platform.SetSystemVariable("MENUNAME", menu);
            }
            List<RibbonItem> buttons = new List<RibbonItem>();
            foreach (Model.Word[] s in model.Statements)
            {
                switch (s[0].Text.ToLowerInvariant())
                {
                    case "class":
                        handler = Create(dll, s[1].Text);
                        break;
                    case "sysvar":
                        Platform.SetSystemVariable(s[1].Text, s[2].Text);
                        break;
                    case "button":
                        buttons.Add(new RibbonCommandButton
                        {
                            Id = s[1].Text, Text = s[2].Text,
                            ToolTip = new RibbonToolTipBase { Content = s.Length > 3 ? s[3].Text : "" },
                            Macro = s.Length > 4 ? s[4].Text : "",
                        });
                        break;
                    case "ribbon":
                        RibbonPanel panel = new RibbonPanel();
                        panel.Items.AddRange(buttons);
                        RibbonTab tab = new RibbonTab();
                        tab.Panels.Add(panel);
                        RibbonControl ribbon = new RibbonControl();
                        ribbon.Tabs.Add(tab);
                        RibbonServices.CreateRibbonPaletteSet(ribbon);
                        Console.WriteLine("ribbon created");
                        break;
                    case "call":
                        object[] args = new object[s.Length - 2];
                        for (int i = 0; i < args.Length; i++)
                            args[i] = s[i + 2].Text;
                        // A property is set with a value, else read.
                        PropertyInfo property = Property(handler, s[1].Text);
                        MethodInfo method = property == null ? Method(handler, s[1].Text, args.Length)
                            : args.Length > 0 ? property.GetSetMethod() : property.GetGetMethod();
                        if (method == null)
                            throw new ArgumentException("No member " + s[1].Text + ".");
                        object result = Call(handler, method, args);
                        Console.WriteLine("called " + s[1].Text + (method.ReturnType == typeof(void) ? "" : ": " + result));
                        break;
                }
            }
            foreach (RibbonItem item in buttons)
            {
                object tip = item.ToolTip is RibbonToolTipBase ? ((RibbonToolTipBase)item.ToolTip).Content : item.ToolTip;
                Console.WriteLine("button " + item.Id + ": caption \"" + item.Text + "\", tooltip \"" + tip
                    + "\", macro \"" + ((RibbonCommandButton)item).Macro + "\"" + (item.Image != null ? ", image" : ""));
            }
            if (menu != null)
            {
                Console.Write("partial menus left in " + menu + ".cuix:");
                foreach (string file in new CustomizationSection(menu + ".cuix").PartialCuiFiles)
                    Console.Write(" " + file);
                Console.WriteLine();
            }
            foreach (string expression in Platform.TakeQueuedExpressions())
                Console.WriteLine("queued " + expression);
            return 0;
        }
    }
}
