// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eWeldType as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Type of a weld: 0 none, 9 fillet, others as named.</summary>
    public enum eWeldType
    {
        kWeldTypeNone = 0,
        kFillet = 9,
        eBuildup = 10,
        eSimpleFilletWeld = 9,
        ewtConstruction = 11,
        fFillet = 9,
        FilletStitchedStaggered = 9,
        kFullLengthFillet = 9,
        WELD_TYPE_ANG = 9,
        WELD_TYPE_NONE = 0,
        WeldTypeNONE = 0,
        WeldTypeWELD = 9,
    }
}
