// Stand-in for the host's DSCROOTSCOMLib type library: the update request object is also the
// AstSTEELAUTOMATIONLib interface the host application takes it as (one COM object, two type libraries).
namespace DSCROOTSCOMLib
{
    public partial class UpdReqDerivedObjectClass : AstSTEELAUTOMATIONLib.IUpdReqDerivedObject
    {
    }
}
