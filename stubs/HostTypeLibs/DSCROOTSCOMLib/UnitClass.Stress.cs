// Stand-in for the host's DSCROOTSCOMLib Unit, seen through AstSTEELAUTOMATIONLib.IUnit by the design
// modules (stress area's part of the class; the unit itself is in Unit.cs).
namespace DSCROOTSCOMLib
{
    public partial class UnitClass : AstSTEELAUTOMATIONLib.IUnit
    {
        void AstSTEELAUTOMATIONLib.IUnit.getKeys(ref int unitKey, ref int reprKey, ref int precKey)
        {
            getKeys(out unitKey, out reprKey, out precKey);
        }
    }
}
