// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the role of a part is
// also set from outside, as a rule does when it hands a selected set-out line a role of its own.
// AstObjectClass.RoleObject holds it.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface IEqualPartObject
    {
        new IRole RoleObject { get; set; }
    }
}
