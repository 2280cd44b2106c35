// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum BeamEnd as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Beam end as some rules name it (same values as eBeamEnd).</summary>
    public enum BeamEnd
    {
        eSTART = 1,
        eFINISH = 2,
    }
}
