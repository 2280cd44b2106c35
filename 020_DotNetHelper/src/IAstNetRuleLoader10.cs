/*
 * COM-visible contract for creating rule and NSA-module objects from an assembly file path and a
 * type GUID.
 */
using System;
using System.Runtime.InteropServices;


namespace DotNetHelper
{
    [ComVisible(true)]
    [Guid("1DCE032D-0BB1-4785-822F-40D620FD8BBC")]
    public interface IAstNetRuleLoader10
    {
        object GetRule(string ruleFullPathDllName, Guid ruleGuid);
        object GetNSAModule(string nsaModuleFullPathDllName, Guid nsaModuleGuid);
    }
}
