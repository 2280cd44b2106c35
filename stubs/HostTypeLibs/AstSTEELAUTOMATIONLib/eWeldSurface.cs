// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eWeldSurface as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Surface shape of a weld seam.</summary>
    public enum eWeldSurface
    {
        kWeldSurfaceNone = 0,
        kWeldSurfaceFlat = 1,
        kWeldSurfaceConvex = 2,
        kWeldSurfaceConcave = 3,
    }
}
