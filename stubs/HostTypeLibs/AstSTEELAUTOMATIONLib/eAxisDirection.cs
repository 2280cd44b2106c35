// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eAxisDirection as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Axis a hole or slot follows: 0 x (longitudinal), 1 y, 2 z, 3 from the gauge line outwards.</summary>
    public enum eAxisDirection
    {
        kXAxis = 0,
        kYAxis = 1,
        kZAxis = 2,
        AD_ZDIR = 2,
        eHDA_PlusX = 0,
        eLongitudinalAxis = 0,
        eXAxis = 0,
        eY = 1,
        GPlusToGMinus = 3,
    }
}
