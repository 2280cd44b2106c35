// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part: the
// part objects under their coclass name, as the design modules cast the joint's inputs to it.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface EqualPartObject : IEqualPartObject
    {
    }

    public abstract partial class EqualPartObjectClass : EqualPartObject
    {
    }
}
