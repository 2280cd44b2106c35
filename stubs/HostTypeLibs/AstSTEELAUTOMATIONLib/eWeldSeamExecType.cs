// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eWeldSeamExecType as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Preparation of a weld seam.</summary>
    public enum eWeldSeamExecType
    {
        kWeldSeamExecNone = 0,
        kWeldSeamExecFull = 1,
    }
}
