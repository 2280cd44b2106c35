// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eAstColorMethod as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>How a colour is given: by index or by RGB.</summary>
    public enum eAstColorMethod
    {
        eAstColorMethodIndex = 0,
        eAstColorMethodRGB = 1,
    }
}
