/*
 * These tests check two DotNetHelper loaders. AstNetRuleLoader10 builds an object of the type in a
 * given assembly file whose GUID matches. AstAddinsLocator10 lets Assembly.Load find an assembly
 * in the directories listed under a registry key.
 */
using System;
using System.IO;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using DotNetHelper;
using Xunit;

namespace DotNetHelper.Tests
{
    /// <summary>
    /// The fixed GUIDs let the loader find these two types inside this test assembly's own file.
    /// </summary>
    [Guid("0F1E2D3C-4B5A-4978-8695-A4B3C2D1E0F9")]
    public class LoadedRule { }

    [Guid("1A2B3C4D-5E6F-4071-8293-A4B5C6D7E8F9")]
    public class LoadedModule { }

    public class LoaderTests
    {
        private static readonly string ThisDll = typeof(LoaderTests).Assembly.Location;

        [Fact]
        public void GetRuleAndGetNSAModuleCreateTheTypeWithTheGuid()
        {
            IAstNetRuleLoader10 loader = new AstNetRuleLoader10();

            object rule = loader.GetRule(ThisDll, typeof(LoadedRule).GUID);
            object module = loader.GetNSAModule(ThisDll, typeof(LoadedModule).GUID);

            Assert.IsType<LoadedRule>(rule);
            Assert.IsType<LoadedModule>(module);
            // A second GetRule call returns a new object, not the one from the first call.
            Assert.NotSame(rule, loader.GetRule(ThisDll, typeof(LoadedRule).GUID));
        }

        [Fact]
        public void InstallLocatorResolvesAnAssemblyFromTheRegisteredAddinsPath()
        {
            string dir = Path.Combine(Path.GetTempPath(), "addins" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string name = "Addin" + Guid.NewGuid().ToString("N");
            // The assembly is generated and saved as a file in a fresh directory, so the locator
            // has a file there to find under that name.
            AssemblyBuilder ab = AppDomain.CurrentDomain.DefineDynamicAssembly(
                new AssemblyName(name), AssemblyBuilderAccess.Save, dir);
            ab.DefineDynamicModule(name, name + ".dll").DefineType("AddinType", TypeAttributes.Public).CreateType();
            ab.Save(name + ".dll");

            // A unique key name for each run keeps runs apart. Writing under HKEY_LOCAL_MACHINE
            // needs rights to that hive.
            string regBase = @"SOFTWARE\LocatorTest" + Guid.NewGuid().ToString("N");
            // NETAddinsPath holds directories separated by ';'. The first one does not exist, so
            // the name can only be resolved from the second.
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\" + regBase + @"\Environment", "NETAddinsPath", "/nonexistent;" + dir);

            // The locator is given the base key without its hive.
            new AstAddinsLocator10().InstallLocator(regBase);
            Assembly resolved = Assembly.Load(name);

            Assert.Equal(name, resolved.GetName().Name);
            Assert.NotNull(resolved.GetType("AddinType"));
        }
    }
}
