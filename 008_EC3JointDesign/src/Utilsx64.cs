/*
 * Declares P/Invoke entry points in the 64-bit joint utilities library. The signatures match
 * Utilsx86 and only the DLL name differs. A process can load only a DLL of its own bitness, so
 * which of the two classes works depends on the process.
 */
namespace EC3JointDesign
{
  using AstSTEELAUTOMATIONLib;
  using DotNetRoots;
  using System;
  using System.Runtime.InteropServices;

  class Utilsx64
  {
    /// <summary>
    /// The DLL is located and loaded by name when one of these methods is first called. A missing
    /// DLL therefore surfaces as DllNotFoundException at that call, not at startup.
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

    private const string strJointUtilitiesDLL = "JointsUtilities9x64.dll";
  }
}
