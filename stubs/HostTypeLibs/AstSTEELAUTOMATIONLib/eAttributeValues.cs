// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eAttributeValues as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Values of some role attributes.</summary>
    public enum eAttributeValues
    {
        eClearance = 0,
        eFlushed = 1,
        eWeldBySize = 2,
    }
}
