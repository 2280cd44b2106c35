// Stand-in for the host's native joints utility library (JointsUtilities9x64.dll), the host program's
// part: the host loads one library for all its design modules, but here each module's folder holds its
// own copy of the C shim, and mono loads the copy beside the module that calls it. The host program
// therefore hands the managed side's entry points to that copy as well, by its path.
using System;
using System.Runtime.InteropServices;

namespace AstSTEELAUTOMATIONLib
{
    public static partial class JointsUtilities
    {
        private delegate void RegisterFn(SortPointsFn sortPoints, GaugeLinesDistFn gaugeLinesDist,
            DistPlFromUpperFlFn distPlFromUpperFl, AutocopeFn autocope);

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlopen(string file, int mode);

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlsym(IntPtr handle, string name);

        /// <summary>Registers the managed side with the shim at that path; false when it can't be loaded.</summary>
        public static bool Register(string library)
        {
            const int RTLD_NOW = 2;
            IntPtr handle = dlopen(library, RTLD_NOW);
            IntPtr entry = handle == IntPtr.Zero ? IntPtr.Zero : dlsym(handle, "JointsUtilities_Register");
            if (entry == IntPtr.Zero)
                return false;
            RegisterFn register = (RegisterFn)Marshal.GetDelegateForFunctionPointer(entry, typeof(RegisterFn));
            register(s_sortPoints, s_gaugeLinesDist, s_distPlFromUpperFl, s_autocope);
            return true;
        }
    }
}
