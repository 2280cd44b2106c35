// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part: the
// object array under its coclass name AstObjects, as a design module casts a joint's created objects,
// and the bent beam's system line arc, which a design module asks a bent input member for.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface AstObjects : IAstObjectsArr
    {
    }

    public partial class AstObjectsArrClass : AstObjects
    {
    }

    public partial interface IBentBeam
    {
        IArc3d get_SystemlineArc3d(bool physical);
    }
}
