// Stand-in for the CAD platform's application object: the system variables it holds and the
// command queue its ads_queueexpr entry fills (the entry itself is the C shim stubs/native/acad.c).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static class Application
    {
        private static readonly Dictionary<string, object> s_SystemVariables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        [DllImport("acad.exe")]
        private static extern int queued_count();

        [DllImport("acad.exe")]
        private static extern IntPtr queued_expression(int index);

        [DllImport("acad.exe")]
        private static extern void queued_clear();

        /// <summary>Value of a system variable, or null when the platform does not hold it.</summary>
        public static object GetSystemVariable(string name)
        {
            object value;
            s_SystemVariables.TryGetValue(name, out value);
            return value;
        }

        public static void SetSystemVariable(string name, object value)
        {
            s_SystemVariables[name] = value;
        }

        /// <summary>
        /// The expressions queued through ads_queueexpr since the last call, oldest first; the
        /// platform would run them once it is idle, so the host takes them off the queue here.
        /// </summary>
        public static string[] TakeQueuedExpressions()
        {
            string[] expressions = new string[queued_count()];
            for (int i = 0; i < expressions.Length; i++)
                expressions[i] = Marshal.PtrToStringUni(queued_expression(i));
            queued_clear();
            return expressions;
        }
    }
}
