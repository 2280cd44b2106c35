/*
 * COM-visible contract for installing assembly probing directories read under a registry base
 * path.
 */
using System;
using System.Runtime.InteropServices;

namespace DotNetHelper
{
    [ComVisible(true)]
    [Guid("A3A4F03C-F8ED-4d67-8A21-09C2020FB80E")]
    public interface IAddinsLocator10
    {
        void InstallLocator(string strASRegPathBase);
    }
}
