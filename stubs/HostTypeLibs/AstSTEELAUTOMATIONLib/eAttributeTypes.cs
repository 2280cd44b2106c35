// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eAttributeTypes as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Kinds of attribute sets.</summary>
    public enum eAttributeTypes
    {
        eDatabase_Roles = 0,
    }
}
