// Stand-in for the host's DSCGEOMCOMLib type library: ePolyValidity, the state AugPolygon3d.Validity
// reports. The code spells the valid state two ways.
namespace DSCGEOMCOMLib
{
    public enum ePolyValidity
    {
        ePV_Valid = 0,
        eValid = 0,
        // Fewer than three distinct vertices, no area, or edges that cross each other.
        ePV_Invalid = 1,
    }
}
