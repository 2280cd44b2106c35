/*
 * Creates an object of a type chosen by GUID from an assembly loaded from a file path, for COM
 * callers. GetRule and GetNSAModule take identical steps: load the file, scan every type for the
 * GUID, call the public parameterless constructor and return the instance untyped.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection;


namespace DotNetHelper
{
    [ComVisible(true)]
    [Guid("9733C846-9672-4e55-856E-F38D1995ED20")]
    public class AstNetRuleLoader10 : DotNetHelper.IAstNetRuleLoader10
    {
        public AstNetRuleLoader10()
        {

        }

        /// <summary>
        /// Load, lookup and constructor failures reach the caller as exceptions; no null is
        /// returned for a missing type.
        /// </summary>
        public object GetRule(string ruleFullPathDllName, Guid ruleGuid)
        {
            object rule = null;
            try
            {
                Assembly asm = Assembly.LoadFrom(ruleFullPathDllName);

                Type type = GetTypeWithGuid(asm.GetTypes(), ruleGuid);

                ConstructorInfo ctor = type.GetConstructor(new Type[] { });

                Object[] constructorParams = new Object[] { };

                rule = ctor.Invoke(constructorParams);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            
            return rule;
        }

        public object GetNSAModule(string nsaModuleFullPathDllName, Guid nsaModuleGuid)
        {
            object nsaModule = null;
            try
            {
                Assembly asm = Assembly.LoadFrom(nsaModuleFullPathDllName);

                Type type = GetTypeWithGuid(asm.GetTypes(), nsaModuleGuid);
                ConstructorInfo ctor = type.GetConstructor(new Type[] { });

                Object[] constructorParams = new Object[] { };

                nsaModule = ctor.Invoke(constructorParams);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            
            return nsaModule;
        }

        #region Helper Methods

        /// <summary>
        /// Type.GUID comes from the type's GuidAttribute when present, otherwise the runtime
        /// generates one.
        /// </summary>
        private Type GetTypeWithGuid(Type[] types, Guid guidToSearch)
        {
            // When no type matches, a TypeLoadException is thrown; with several
            // matches the last one wins.
            Type match = null;
            foreach (Type type in types)
            {
                if (type.GUID == guidToSearch)
                    match = type;
            }
            if (match == null)
                throw new TypeLoadException("No type with GUID " + guidToSearch + " was found.");
            return match;
        }

        #endregion
    }
}
