/*
 * Declares the same four native entry points as Utilsx64, bound to the 32-bit joint utilities
 * library. The native code writes the out parameter and may change the ref parameters.
 */
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
using DotNetRoots;

namespace EC3JointDesign
{
  class Utilsx86
  {
    /// <summary>
    /// None of the imports sets a calling convention or character set, so the platform defaults
    /// apply to each.
    /// </summary>
    [DllImport(strJointUtilitiesDLL)]
    public static extern void SortPoints(ref IPoint3dArray points, IVector3d vector);

    [DllImport(strJointUtilitiesDLL)]
    public static extern void GetGaugeLinesDist(IBeam beam, out double gaugeDist, bool bLargestDist);

    [DllImport(strJointUtilitiesDLL)]
    public static extern void getDistPlFromUpperFl_SSEndPLate(IStressModuleJoint pCurSMJoint,
        IStraightBeam mainBeam, IStraightBeam secBeam, ref Double dDistPlFromUpperFl);

    [DllImport(strJointUtilitiesDLL)]
    public static extern void checkIfAutocopeIsEnabled(ref int isTop, ref int isBottom, int nConnType, IBeam mainBeam, IBeam secBeam);

    private const string strJointUtilitiesDLL = "JointsUtilities9x86.dll";
  }
}
